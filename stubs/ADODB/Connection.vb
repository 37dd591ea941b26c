' Stand-in for ADO (the ADODB COM library, not to be had on these machines): a Connection that
' hands each statement to a real SQLite database through Mono.Data.Sqlite.
Imports Mono.Data.Sqlite
Imports System.Runtime.InteropServices

<ProgId("ADODB.Connection")>
Public Class Connection
    Private cn As SqliteConnection

    ''' <summary>Opens the database the connection string names, e.g. "Data Source=app.db".</summary>
    Public Sub Open(ByVal ConnectionString As String)
        cn = New SqliteConnection(ConnectionString)
        cn.Open()
    End Sub

    ''' <summary>Runs one statement; a query's rows come back as a Recordset, as in ADO.</summary>
    Public Function Execute(ByVal CommandText As String) As Recordset
        Return Run(CommandText, New List(Of Parameter))
    End Function

    Friend Function Run(ByVal CommandText As String, ByVal parameters As List(Of Parameter)) As Recordset
        SyncLock Me
            Using cmd As New SqliteCommand(CommandText, cn)
                For Each p In parameters
                    cmd.Parameters.Add(New SqliteParameter With {.Value = p.Value})
                Next
                Using reader = cmd.ExecuteReader()
                    Dim rs As New Recordset
                    For i = 0 To reader.FieldCount - 1
                        rs.Fields.Append(reader.GetName(i), DataTypeEnum.adVarChar, 0, FieldAttributeEnum.adFldIsNullable)
                    Next
                    rs.Open()
                    While reader.Read()
                        rs.AddNew()
                        For i = 0 To reader.FieldCount - 1
                            rs.Fields(i).Value = reader.GetValue(i)
                        Next
                    End While
                    If rs.RecordCount > 0 Then rs.MoveFirst()
                    Return rs
                End Using
            End Using
        End SyncLock
    End Function
End Class
