Imports System.IO
Imports System.IO.Compression

''' <summary>
''' A string sent compressed: Compressed is the base64 of the GZip of the text's UTF-8 bytes, and
''' UnCompressed reads the text back.
''' </summary>
Public Class clsCompressedString
    Private vCompressed As String = ""

    Public Property Compressed() As String
        Get
            Return vCompressed
        End Get
        Set(ByVal value As String)
            vCompressed = value
        End Set
    End Property

    Public ReadOnly Property UnCompressed() As String
        Get
            Using input As New MemoryStream(Convert.FromBase64String(vCompressed))
                Using zip As New GZipStream(input, CompressionMode.Decompress)
                    Using reader As New StreamReader(zip, System.Text.Encoding.UTF8)
                        Return reader.ReadToEnd()
                    End Using
                End Using
            End Using
        End Get
    End Property
End Class
