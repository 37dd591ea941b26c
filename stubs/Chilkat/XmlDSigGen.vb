' Stand-in for the Chilkat library's XmlDSigGen (a commercial library no registry serves here):
' it takes the signature settings and references that UBLInvoices.GenerateSignedXML gives it
' (which never signs with it).
Public Class XmlDSigGen
    Public Property SigLocation As String = ""
    Public Property SigLocationMod As Integer
    Public Property SigId As String = ""
    Public Property SigNamespacePrefix As String = ""
    Public Property SigNamespaceUri As String = ""
    Public Property SignedInfoCanonAlg As String = ""
    Public Property SignedInfoDigestMethod As String = ""

    Public Function AddObject(ByVal id As String, ByVal content As String, ByVal mimeType As String, ByVal encoding As String) As Boolean
        Return True
    End Function

    Public Function AddSameDocRef2(ByVal id As String, ByVal digestMethod As String, ByVal canonXml As Xml, ByVal refType As String) As Boolean
        Return True
    End Function

    Public Function SetRefIdAttr(ByVal uri As String, ByVal id As String) As Boolean
        Return True
    End Function

    Public Function AddObjectRef(ByVal id As String, ByVal digestMethod As String, ByVal canonMethod As String, ByVal prefixList As String, ByVal refType As String) As Boolean
        Return True
    End Function
End Class
