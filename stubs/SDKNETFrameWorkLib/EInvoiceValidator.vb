' Stand-in for the tax authority's signing SDK (not served by any registry): checks a signed
' invoice's hash, its signature against a certificate, and its previous invoice hash (PIH).
Imports SDKNETFrameWorkLib.GeneralLogic

Namespace BLL
    Public Class EInvoiceValidator
        ''' <summary>ResultedValue is PASS or FAIL; ErrorMessage names each check that failed.</summary>
        Public Function ValidateEInvoice(ByVal xmlPath As String, ByVal certificate As String, ByVal pih As String) As Result
            Dim result As New Result
            Dim errors As New List(Of String)
            Try
                Dim doc = Load(xmlPath)
                Dim digest = Text(doc, SignaturePath & "/ds:SignedInfo/ds:Reference/ds:DigestValue")
                If digest = "" OrElse digest <> Sha256Base64(Canonical(doc.OuterXml)) Then errors.Add("HASH: the invoice hash does not match the invoice")
                If Not Verify(digest, Text(doc, SignaturePath & "/ds:SignatureValue"), ReadCertificate(certificate).GetPublicKey()) Then errors.Add("SIGNATURE: the signature does not verify with the certificate")
                If Text(doc, "cac:AdditionalDocumentReference[cbc:ID='PIH']/cac:Attachment/cbc:EmbeddedDocumentBinaryObject") <> pih Then errors.Add("PIH: the previous invoice hash does not match")
            Catch ex As Exception
                errors.Add("The invoice or certificate could not be read: " & ex.Message)
            End Try
            result.ResultedValue = If(errors.Count = 0, "PASS", "FAIL")
            result.ErrorMessage = String.Join("; ", errors)
            Return result
        End Function
    End Class
End Namespace
