' Stand-in for the tax authority's signing SDK (not served by any registry): signs a UBL 2.1
' invoice (hash, ECDSA signature, certificate, signed properties) and puts its QR in it.
Imports System.Xml
Imports SDKNETFrameWorkLib.GeneralLogic

Namespace BLL
    Public Class EInvoiceSigningLogic

        ''' <summary>The canonical invoice text that the invoice hash is taken over.</summary>
        Public Function TransformXML(ByVal xml As String) As String
            Return Canonical(xml)
        End Function

        ''' <summary>The base64 ECDSA (SHA-256) signature of the given hash text.</summary>
        Public Function GetDigitalSignature(ByVal hash As String, ByVal privateKey As String) As Result
            Dim result As New Result
            Try
                result.ResultedValue = Sign(hash, ReadPrivateKey(privateKey))
            Catch ex As Exception
                result.ErrorMessage = "The private key could not be read: " & ex.Message
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Signs the unsigned invoice at xmlPath with the base64 DER certificate and the PEM private
        ''' key, and returns the signed invoice text with its QR.
        ''' </summary>
        Public Function SignDocument(ByVal xmlPath As String, ByVal certificate As String, ByVal privateKey As String) As Result
            Dim result As New Result
            Dim key As Org.BouncyCastle.Crypto.AsymmetricKeyParameter
            Dim cert As Org.BouncyCastle.X509.X509Certificate
            Try
                key = ReadPrivateKey(privateKey)
            Catch ex As Exception
                result.ErrorMessage = "The private key could not be read: " & ex.Message
                Return result
            End Try
            Try
                cert = ReadCertificate(certificate)
            Catch ex As Exception
                result.ErrorMessage = "The certificate could not be read: " & ex.Message
                Return result
            End Try
            Dim doc As XmlDocument
            Try
                doc = Load(xmlPath)
            Catch ex As Exception
                result.ErrorMessage = "The invoice could not be read: " & ex.Message
                Return result
            End Try
            Dim ns = Namespaces(doc)
            Dim signature = doc.DocumentElement.SelectSingleNode(SignaturePath, ns)
            If signature Is Nothing Then
                result.ErrorMessage = "The invoice has no signature placeholder (" & SignaturePath & ")."
                Return result
            End If

            Dim invoiceHash = Sha256Base64(Canonical(doc.OuterXml))
            Dim certDer = cert.GetEncoded()
            Dim certHash As String
            Using sha = System.Security.Cryptography.SHA256.Create()
                certHash = Convert.ToBase64String(sha.ComputeHash(certDer))
            End Using
            Dim signedProperties = "<xades:SignedProperties xmlns:xades=""http://uri.etsi.org/01903/v1.3.2#"" xmlns:ds=""http://www.w3.org/2000/09/xmldsig#"" Id=""xadesSignedProperties""><xades:SignedSignatureProperties>" &
                "<xades:SigningTime>" & DateTime.UtcNow.ToString("yyyy-MM-dd'T'HH:mm:ss'Z'") & "</xades:SigningTime>" &
                "<xades:SigningCertificate><xades:Cert><xades:CertDigest><ds:DigestMethod Algorithm=""http://www.w3.org/2001/04/xmlenc#sha256"" /><ds:DigestValue>" & certHash & "</ds:DigestValue></xades:CertDigest>" &
                "<xades:IssuerSerial><ds:X509IssuerName>" & Security.SecurityElement.Escape(cert.IssuerDN.ToString()) & "</ds:X509IssuerName><ds:X509SerialNumber>" & cert.SerialNumber.ToString() & "</ds:X509SerialNumber></xades:IssuerSerial>" &
                "</xades:Cert></xades:SigningCertificate></xades:SignedSignatureProperties></xades:SignedProperties>"

            signature.InnerXml = "<ds:SignedInfo><ds:CanonicalizationMethod Algorithm=""http://www.w3.org/TR/2001/REC-xml-c14n-20010315"" />" &
                "<ds:SignatureMethod Algorithm=""http://www.w3.org/2001/04/xmldsig-more#ecdsa-sha256"" />" &
                "<ds:Reference Id=""invoiceSignedData"" URI=""""><ds:DigestMethod Algorithm=""http://www.w3.org/2001/04/xmlenc#sha256"" /><ds:DigestValue>" & invoiceHash & "</ds:DigestValue></ds:Reference>" &
                "<ds:Reference Type=""http://www.w3.org/2000/09/xmldsig#SignatureProperties"" URI=""#xadesSignedProperties""><ds:DigestMethod Algorithm=""http://www.w3.org/2001/04/xmlenc#sha256"" /><ds:DigestValue>" & Sha256Base64(signedProperties) & "</ds:DigestValue></ds:Reference>" &
                "</ds:SignedInfo><ds:SignatureValue>" & Sign(invoiceHash, key) & "</ds:SignatureValue>" &
                "<ds:KeyInfo><ds:X509Data><ds:X509Certificate>" & Convert.ToBase64String(certDer) & "</ds:X509Certificate></ds:X509Data></ds:KeyInfo>" &
                "<ds:Object><xades:QualifyingProperties xmlns:xades=""http://uri.etsi.org/01903/v1.3.2#"" Target=""signature"">" & signedProperties & "</xades:QualifyingProperties></ds:Object>"

            Dim qrNode = doc.DocumentElement.SelectSingleNode("cac:AdditionalDocumentReference[cbc:ID='QR']/cac:Attachment/cbc:EmbeddedDocumentBinaryObject", ns)
            If qrNode IsNot Nothing Then qrNode.InnerText = QR(doc)
            result.ResultedValue = doc.OuterXml
            Return result
        End Function
    End Class
End Namespace
