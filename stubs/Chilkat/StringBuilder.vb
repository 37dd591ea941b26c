' Stand-in for the Chilkat library's StringBuilder (a commercial library no registry serves here).
Public Class StringBuilder
    Private ReadOnly text As New System.Text.StringBuilder

    Public Sub Append(ByVal value As String)
        text.Append(value)
    End Sub

    Public Function GetAsString() As String
        Return text.ToString()
    End Function

    Public Overrides Function ToString() As String
        Return text.ToString()
    End Function

    ''' <summary>Writes the text in the given charset; False on failure instead of a throw.</summary>
    Public Function WriteFile(ByVal path As String, ByVal charset As String, ByVal emitBom As Boolean) As Boolean
        Try
            Dim enc = System.Text.Encoding.GetEncoding(charset)
            If TypeOf enc Is System.Text.UTF8Encoding Then enc = New System.Text.UTF8Encoding(emitBom)
            System.IO.File.WriteAllText(path, text.ToString(), enc)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
