' Stand-in for the MSXML2 COM library (not to be had on these machines): the DOMDocument class
' that ComClassBILL.DisplatXML makes with CreateObject("MSXML2.DOMDocument") and loads a file into.
Imports System.Runtime.InteropServices

<ProgId("MSXML2.DOMDocument")>
Public Class DOMDocument
    Public Property async As Boolean = True

    ''' <summary>Loads the file as a DOM document would: False when it is missing or not XML.</summary>
    Public Function load(ByVal path As String) As Boolean
        Try
            Call New System.Xml.XmlDocument().Load(path)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
End Class
