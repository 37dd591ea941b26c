' Stand-in for ADO's Command (the ADODB COM library, not to be had on these machines): a
' statement with "?" placeholders and the parameters that fill them, in order.
Imports System.Runtime.InteropServices

Public Enum ParameterDirectionEnum
    adParamInput = 1
End Enum

<ProgId("ADODB.Command")>
Public Class Command
    Public Property ActiveConnection As Connection
    Public Property CommandText As String = ""
    Public ReadOnly Property Parameters As New Parameters

    Public Function CreateParameter(ByVal Name As String, ByVal Type As DataTypeEnum, ByVal Direction As ParameterDirectionEnum, ByVal Size As Integer, ByVal Value As Object) As Parameter
        Return New Parameter With {.Name = Name, .Value = Value}
    End Function

    Public Function Execute() As Recordset
        Return ActiveConnection.Run(CommandText, Parameters.Items)
    End Function
End Class

Public Class Parameters
    Friend ReadOnly Items As New List(Of Parameter)

    Public Sub Append(ByVal p As Parameter)
        Items.Add(p)
    End Sub
End Class

Public Class Parameter
    Public Property Name As String
    Public Property Value As Object
End Class
