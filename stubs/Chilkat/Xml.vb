' Stand-in for the Chilkat XML library (a commercial library no registry serves here): the Xml
' node tree that UBLInvoices builds the invoice with, addressed by Chilkat-style paths.
Imports System.Text

Public Class Xml
    Public Property Tag As String = ""
    Private content As String = ""
    Private ReadOnly attributes As New List(Of KeyValuePair(Of String, String))
    Private ReadOnly children As New List(Of Xml)

    Public Function AddAttribute(ByVal name As String, ByVal value As String) As Boolean
        attributes.Add(New KeyValuePair(Of String, String)(name, value))
        Return True
    End Function

    ''' <summary>Sets the text of the element at path, creating what is missing.</summary>
    Public Sub UpdateChildContent(ByVal tagPath As String, ByVal value As String)
        Resolve(tagPath, True).content = If(value, "")
    End Sub

    ''' <summary>Sets (or adds) an attribute on the element at path.</summary>
    Public Function UpdateAttrAt(ByVal tagPath As String, ByVal autoCreate As Boolean, ByVal attrName As String, ByVal attrValue As String) As Boolean
        Dim node = Resolve(tagPath, autoCreate)
        If node Is Nothing Then Return False
        Dim i = node.attributes.FindIndex(Function(a) a.Key = attrName)
        Dim pair As New KeyValuePair(Of String, String)(attrName, If(attrValue, ""))
        If i >= 0 Then node.attributes(i) = pair Else node.attributes.Add(pair)
        Return True
    End Function

    ''' <summary>
    ''' "A|B|C" walks down from this node; "tag#n" and "tag[n]" are the sibling with that tag at
    ''' position n from 0. With autoCreate the missing elements are appended.
    ''' </summary>
    Private Function Resolve(ByVal tagPath As String, ByVal autoCreate As Boolean) As Xml
        Dim node As Xml = Me
        If String.IsNullOrEmpty(tagPath) Then Return node
        For Each part In tagPath.Split("|"c)
            Dim tagName = part.Trim()
            Dim index = 0
            Dim mark = tagName.IndexOfAny(New Char() {"#"c, "["c})
            If mark >= 0 Then
                index = CInt(tagName.Substring(mark + 1).TrimEnd("]"c))
                tagName = tagName.Substring(0, mark)
            End If
            Dim same = node.children.FindAll(Function(c) c.Tag = tagName)
            If same.Count <= index Then
                If Not autoCreate Then Return Nothing
                For k = same.Count To index
                    Dim child As New Xml With {.Tag = tagName}
                    node.children.Add(child)
                    same.Add(child)
                Next
            End If
            node = same(index)
        Next
        Return node
    End Function

    Public Function GetXml() As String
        Dim sb As New System.Text.StringBuilder("<?xml version=""1.0"" encoding=""utf-8""?>" & vbCrLf)
        Write(sb, 0)
        Return sb.ToString()
    End Function

    Public Function GetXmlSb(ByVal sb As StringBuilder) As Boolean
        sb.Append(GetXml())
        Return True
    End Function

    Private Sub Write(ByVal sb As System.Text.StringBuilder, ByVal depth As Integer)
        sb.Append(New String(vbTab(0), depth)).Append("<").Append(Tag)
        For Each a In attributes
            sb.Append(" ").Append(a.Key).Append("=""").Append(Escape(a.Value).Replace("""", "&quot;")).Append("""")
        Next
        If children.Count = 0 AndAlso content = "" Then
            sb.Append(" />").Append(vbCrLf)
            Return
        End If
        sb.Append(">").Append(Escape(content))
        If children.Count > 0 Then
            sb.Append(vbCrLf)
            For Each c In children
                c.Write(sb, depth + 1)
            Next
            sb.Append(New String(vbTab(0), depth))
        End If
        sb.Append("</").Append(Tag).Append(">").Append(vbCrLf)
    End Sub

    Private Shared Function Escape(ByVal s As String) As String
        Return s.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
    End Function
End Class
