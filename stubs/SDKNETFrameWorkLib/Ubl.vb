' Stand-in for the tax authority's signing SDK (not served by any registry): what its signing,
' QR and validation calls share. Keys are EC (secp256k1) in PEM; certificates are base64 DER.
Imports System.Text
Imports System.Xml
Imports Org.BouncyCastle.Crypto
Imports Org.BouncyCastle.Security

Namespace BLL
    Friend Module Ubl
        Public Const SignaturePath As String = "ext:UBLExtensions/ext:UBLExtension/ext:ExtensionContent/sig:UBLDocumentSignatures/sac:SignatureInformation/ds:Signature"

        Public Function Namespaces(ByVal doc As XmlDocument) As XmlNamespaceManager
            Dim ns As New XmlNamespaceManager(doc.NameTable)
            ns.AddNamespace("ext", "urn:oasis:names:specification:ubl:schema:xsd:CommonExtensionComponents-2")
            ns.AddNamespace("sig", "urn:oasis:names:specification:ubl:schema:xsd:CommonSignatureComponents-2")
            ns.AddNamespace("sac", "urn:oasis:names:specification:ubl:schema:xsd:SignatureAggregateComponents-2")
            ns.AddNamespace("cac", "urn:oasis:names:specification:ubl:schema:xsd:CommonAggregateComponents-2")
            ns.AddNamespace("cbc", "urn:oasis:names:specification:ubl:schema:xsd:CommonBasicComponents-2")
            ns.AddNamespace("ds", "http://www.w3.org/2000/09/xmldsig#")
            ns.AddNamespace("xades", "http://uri.etsi.org/01903/v1.3.2#")
            Return ns
        End Function

        Public Function Load(ByVal xmlPath As String) As XmlDocument
            Dim doc As New XmlDocument With {.PreserveWhitespace = True}
            doc.Load(xmlPath)
            Return doc
        End Function

        Public Function Text(ByVal doc As XmlDocument, ByVal path As String) As String
            Dim node = doc.DocumentElement.SelectSingleNode(path, Namespaces(doc))
            Return If(node Is Nothing, "", node.InnerText)
        End Function

        ''' <summary>The invoice without its signature, cac:Signature and QR, canonicalized (C14N).</summary>
        Public Function Canonical(ByVal xml As String) As String
            Dim doc As New XmlDocument With {.PreserveWhitespace = True}
            doc.LoadXml(xml)
            For Each node As XmlNode In doc.DocumentElement.SelectNodes("ext:UBLExtensions | cac:Signature | cac:AdditionalDocumentReference[cbc:ID='QR']", Namespaces(doc))
                node.ParentNode.RemoveChild(node)
            Next
            Dim c14n As New System.Security.Cryptography.Xml.XmlDsigC14NTransform(False)
            c14n.LoadInput(doc)
            Using reader As New System.IO.StreamReader(CType(c14n.GetOutput(GetType(System.IO.Stream)), System.IO.Stream), Encoding.UTF8)
                Return reader.ReadToEnd()
            End Using
        End Function

        Public Function Sha256Base64(ByVal value As String) As String
            Using sha = System.Security.Cryptography.SHA256.Create()
                Return Convert.ToBase64String(sha.ComputeHash(Encoding.UTF8.GetBytes(value)))
            End Using
        End Function

        Public Function ReadPrivateKey(ByVal pem As String) As AsymmetricKeyParameter
            Dim obj = New Org.BouncyCastle.OpenSsl.PemReader(New System.IO.StringReader(pem)).ReadObject()
            If TypeOf obj Is AsymmetricCipherKeyPair Then Return CType(obj, AsymmetricCipherKeyPair).Private
            If TypeOf obj Is AsymmetricKeyParameter AndAlso CType(obj, AsymmetricKeyParameter).IsPrivate Then Return CType(obj, AsymmetricKeyParameter)
            Throw New ArgumentException("the private key is not a PEM private key")
        End Function

        Public Function ReadCertificate(ByVal base64Der As String) As Org.BouncyCastle.X509.X509Certificate
            Dim cert = New Org.BouncyCastle.X509.X509CertificateParser().ReadCertificate(Convert.FromBase64String(base64Der.Trim()))
            If cert Is Nothing Then Throw New ArgumentException("no certificate in the given data")
            Return cert
        End Function

        Public Function Sign(ByVal value As String, ByVal key As AsymmetricKeyParameter) As String
            Dim signer = SignerUtilities.GetSigner("SHA-256withECDSA")
            signer.Init(True, key)
            Dim data = Encoding.UTF8.GetBytes(value)
            signer.BlockUpdate(data, 0, data.Length)
            Return Convert.ToBase64String(signer.GenerateSignature())
        End Function

        Public Function Verify(ByVal value As String, ByVal signature As String, ByVal key As AsymmetricKeyParameter) As Boolean
            Try
                Dim signer = SignerUtilities.GetSigner("SHA-256withECDSA")
                signer.Init(False, key)
                Dim data = Encoding.UTF8.GetBytes(value)
                signer.BlockUpdate(data, 0, data.Length)
                Return signer.VerifySignature(Convert.FromBase64String(signature))
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' The QR as base64 TLV: 1 seller, 2 VAT number, 3 time stamp, 4 total with VAT, 5 VAT total,
        ''' 6 invoice hash, 7 signature, 8 public key, read from a signed invoice.
        ''' </summary>
        Public Function QR(ByVal doc As XmlDocument) As String
            Dim cert = ReadCertificate(Text(doc, SignaturePath & "/ds:KeyInfo/ds:X509Data/ds:X509Certificate"))
            Dim values As New List(Of Byte())
            For Each value In {Text(doc, "cac:AccountingSupplierParty/cac:Party/cac:PartyLegalEntity/cbc:RegistrationName"),
                               Text(doc, "cac:AccountingSupplierParty/cac:Party/cac:PartyTaxScheme/cbc:CompanyID"),
                               Text(doc, "cbc:IssueDate") & "T" & Text(doc, "cbc:IssueTime") & "Z",
                               Text(doc, "cac:LegalMonetaryTotal/cbc:TaxInclusiveAmount"),
                               Text(doc, "cac:TaxTotal/cbc:TaxAmount"),
                               Text(doc, SignaturePath & "/ds:SignedInfo/ds:Reference/ds:DigestValue"),
                               Text(doc, SignaturePath & "/ds:SignatureValue")}
                values.Add(Encoding.UTF8.GetBytes(value))
            Next
            values.Add(Org.BouncyCastle.X509.SubjectPublicKeyInfoFactory.CreateSubjectPublicKeyInfo(cert.GetPublicKey()).GetDerEncoded())
            ' Only tags 1 to 8 go into the TLV in this stub, while the ZATCA QR specification also
            ' has a tag 9 for simplified invoices (the ECDSA signature of the certificate's public
            ' key by the authority's CA), which is never added here.
            Dim tlv As New List(Of Byte)
            For i = 0 To values.Count - 1
                If values(i).Length > 255 Then Throw New ArgumentException("QR element " & (i + 1) & " is longer than 255 bytes")
                tlv.Add(CByte(i + 1))
                tlv.Add(CByte(values(i).Length))
                tlv.AddRange(values(i))
            Next
            Return Convert.ToBase64String(tlv.ToArray())
        End Function
    End Module
End Namespace
