' Stand-in for the Chilkat library's XmlDSigGen (a commercial library no registry serves here):
' it keeps the signature settings and references that UBLInvoices.GenerateSignedXML gives it.
Public Class XmlDSigGen
    Public Property SigLocation As String = ""
    Public Property SigLocationMod As Integer
    Public Property SigId As String = ""
    Public Property SigNamespacePrefix As String = ""
    Public Property SigNamespaceUri As String = ""
    Public Property SignedInfoCanonAlg As String = ""
    Public Property SignedInfoDigestMethod As String = ""
    Public ReadOnly Property References As New List(Of String)

    Public Function AddObject(ByVal id As String, ByVal content As String, ByVal mimeType As String, ByVal encoding As String) As Boolean
        References.Add("object:" & id & ":" & content)
        Return True
    End Function

    Public Function AddSameDocRef2(ByVal id As String, ByVal digestMethod As String, ByVal canonXml As Xml, ByVal refType As String) As Boolean
        References.Add("same:" & id & ":" & digestMethod & ":" & canonXml.GetXml())
        Return True
    End Function

    Public Function SetRefIdAttr(ByVal uri As String, ByVal id As String) As Boolean
        References.Add("refid:" & uri & ":" & id)
        Return True
    End Function

    Public Function AddObjectRef(ByVal id As String, ByVal digestMethod As String, ByVal canonMethod As String, ByVal prefixList As String, ByVal refType As String) As Boolean
        References.Add("objref:" & id & ":" & digestMethod & ":" & refType)
        Return True
    End Function
End Class
