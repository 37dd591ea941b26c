' Stand-in for the MSXML2 COM library (not to be had on these machines): the DOMDocument class
' that ComClassBILL.DisplatXML makes with CreateObject("MSXML2.DOMDocument") and loads a file into.
Imports System.Runtime.InteropServices

<ProgId("MSXML2.DOMDocument")>
Public Class DOMDocument
    Public Property async As Boolean = True

    ''' <summary>The loaded document; Nothing until load succeeds.</summary>
    Public Property documentElement As System.Xml.XmlElement

    ''' <summary>Loads the file as a DOM document would: False when it is missing or not XML.</summary>
    Public Function load(ByVal path As String) As Boolean
        Dim doc As New System.Xml.XmlDocument
        Try
            doc.Load(path)
        Catch ex As Exception
            Return False
        End Try
        documentElement = doc.DocumentElement
        Return True
    End Function
End Class
