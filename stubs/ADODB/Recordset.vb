' Stand-in for ADO's Recordset (the ADODB COM library, not to be had on these machines): the
' fields and rows are kept in memory.
Imports System.Runtime.InteropServices

Public Enum DataTypeEnum
    adVarChar = 200
End Enum

Public Enum FieldAttributeEnum
    adFldIsNullable = 32
End Enum

<ProgId("ADODB.Recordset")>
Public Class Recordset
    Private ReadOnly rows As New List(Of Object())
    Private position As Integer = -1
    Public ReadOnly Property Fields As New Fields(Me)

    Public Sub Open()
        position = -1
    End Sub

    ''' <summary>Adds an empty row and makes it the current one.</summary>
    Public Sub AddNew()
        rows.Add(New Object(Fields.Count - 1) {})
        position = rows.Count - 1
    End Sub

    ''' <summary>
    ''' This always gives the number of rows held. In ADO a forward-only recordset reports -1 here.
    ''' </summary>
    Public ReadOnly Property RecordCount As Integer
        Get
            Return rows.Count
        End Get
    End Property

    Public ReadOnly Property EOF As Boolean
        Get
            Return position < 0 OrElse position >= rows.Count
        End Get
    End Property

    Public Sub MoveFirst()
        position = 0
    End Sub

    Public Sub MoveNext()
        position += 1
    End Sub

    Friend Function CurrentRow() As Object()
        If EOF Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.")
        Return rows(position)
    End Function
End Class

Public Class Fields
    Private ReadOnly owner As Recordset
    Private ReadOnly names As New List(Of String)

    Friend Sub New(ByVal rs As Recordset)
        owner = rs
    End Sub

    ''' <summary>
    ''' Only the name is kept; the type, size and attributes are ignored, whereas ADO uses them to
    ''' define the field.
    ''' </summary>
    Public Sub Append(ByVal Name As String, ByVal Type As DataTypeEnum, Optional ByVal DefinedSize As Integer = 0, Optional ByVal Attrib As FieldAttributeEnum = FieldAttributeEnum.adFldIsNullable)
        names.Add(Name)
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return names.Count
        End Get
    End Property

    ''' <summary>A field by its name (any case) or its position from 0.</summary>
    Default Public ReadOnly Property Item(ByVal Index As Object) As Field
        Get
            Dim i As Integer
            If TypeOf Index Is String Then
                i = names.FindIndex(Function(n) String.Equals(n, CStr(Index), StringComparison.OrdinalIgnoreCase))
                If i < 0 Then Throw New IndexOutOfRangeException("Item cannot be found in the collection: " & CStr(Index))
            Else
                i = CInt(Index)
            End If
            Return New Field(owner, i)
        End Get
    End Property
End Class

Public Class Field
    Private ReadOnly owner As Recordset
    Private ReadOnly index As Integer

    Friend Sub New(ByVal rs As Recordset, ByVal i As Integer)
        owner = rs
        index = i
    End Sub

    Public Property Value As Object
        Get
            Return owner.CurrentRow()(index)
        End Get
        Set(ByVal v As Object)
            owner.CurrentRow()(index) = v
        End Set
    End Property
End Class
