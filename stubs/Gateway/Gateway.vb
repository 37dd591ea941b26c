' Stand-in for the tax authority's e-invoicing gateway: the onboarding (certificate) and invoice
' endpoints, with the credentials it has issued kept in memory.
Imports System.Net
Imports System.Text
Imports System.Xml
Imports Newtonsoft.Json.Linq
Imports Org.BouncyCastle.Asn1.X509
Imports Org.BouncyCastle.Crypto
Imports Org.BouncyCastle.Crypto.Generators
Imports Org.BouncyCastle.Crypto.Operators
Imports Org.BouncyCastle.Math
Imports Org.BouncyCastle.Pkcs
Imports Org.BouncyCastle.Security
Imports Org.BouncyCastle.X509

Public Class Gateway
    Private Class Credential
        Public Secret As String
        Public Production As Boolean
        Public RequestID As String
        Public Request As Pkcs10CertificationRequest
    End Class

    Private ReadOnly random As New SecureRandom()
    Private ReadOnly caKey As AsymmetricCipherKeyPair
    Private ReadOnly caName As New X509Name("CN=E-Invoicing Gateway Stand-in CA, O=Stand-in, C=SA")
    Private ReadOnly credentials As New Dictionary(Of String, Credential)

    Public Sub New()
        Dim generator = GeneratorUtilities.GetKeyPairGenerator("EC")
        generator.Init(New Org.BouncyCastle.Crypto.Parameters.ECKeyGenerationParameters(Org.BouncyCastle.Asn1.Sec.SecObjectIdentifiers.SecP256k1, random))
        ' The issuing key is generated anew with each instance and kept only in memory, so
        ' certificates from an earlier instance chain to a key that no longer exists.
        caKey = generator.GenerateKeyPair()
    End Sub

    Public Sub Handle(ByVal context As HttpListenerContext)
        Dim path = context.Request.Url.AbsolutePath.TrimEnd("/"c)
        Dim method = context.Request.HttpMethod
        Dim body As JObject
        Try
            Using reader As New System.IO.StreamReader(context.Request.InputStream, Encoding.UTF8)
                body = JObject.Parse(reader.ReadToEnd())
            End Using
        Catch ex As Exception
            Answer(context, 400, Disposition("The request body is not JSON: " & ex.Message))
            Return
        End Try
        ' A compliance certificate (POST /compliance) or a renewed production one (PATCH, which the
        ' production credentials authorize) for an OTP.
        If (method = "POST" AndAlso path.EndsWith("/compliance")) OrElse (method = "PATCH" AndAlso path.EndsWith("/production/csids")) Then
            ' Any non-empty OTP is accepted, whereas the real gateway accepts only an OTP it has
            ' issued for the taxpayer.
            If String.IsNullOrEmpty(context.Request.Headers("OTP")) Then
                Answer(context, 400, Disposition("The OTP header is missing."))
            ElseIf method = "POST" OrElse Authorized(context, True) IsNot Nothing Then
                Issue(context, ReadCsr(body), method = "PATCH")
            End If
        ElseIf method = "POST" AndAlso path.EndsWith("/production/csids") Then
            Dim user = Authorized(context, False)
            If user Is Nothing Then Return
            If CStr(body("compliance_request_id")) <> user.RequestID Then
                Answer(context, 400, Disposition("The compliance_request_id does not match the compliance credentials."))
            Else
                Issue(context, user.Request, True)
            End If
        ElseIf method = "POST" AndAlso path.EndsWith("/compliance/invoices") Then
            If Authorized(context, False) IsNot Nothing Then CheckInvoice(context, body, "compliance")
        ElseIf method = "POST" AndAlso path.EndsWith("/invoices/reporting/single") Then
            If Authorized(context, True) IsNot Nothing Then CheckInvoice(context, body, "reporting")
        ElseIf method = "POST" AndAlso path.EndsWith("/invoices/clearance/single") Then
            If Authorized(context, True) IsNot Nothing Then CheckInvoice(context, body, "clearance")
        Else
            Answer(context, 404, Disposition("No such endpoint: " & method & " " & path))
        End If
    End Sub

    Private Shared Function Disposition(ByVal message As String) As JObject
        Return New JObject From {{"dispositionMessage", message}}
    End Function

    ''' <summary>The CSR in the body: base64 of its PEM text. Nothing when it can't be read.</summary>
    Private Shared Function ReadCsr(ByVal body As JObject) As Pkcs10CertificationRequest
        Try
            Dim pem = Encoding.UTF8.GetString(Convert.FromBase64String(CStr(body("csr"))))
            Dim csr = TryCast(New Org.BouncyCastle.OpenSsl.PemReader(New System.IO.StringReader(pem)).ReadObject(), Pkcs10CertificationRequest)
            If csr IsNot Nothing AndAlso csr.Verify() Then Return csr
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>Issues a certificate for the CSR's subject and key, and credentials for it.</summary>
    Private Sub Issue(ByVal context As HttpListenerContext, ByVal csr As Pkcs10CertificationRequest, ByVal production As Boolean)
        If csr Is Nothing Then
            Answer(context, 400, Disposition("The csr is missing, not a PEM certificate request, or its signature is invalid."))
            Return
        End If
        Dim generator As New X509V3CertificateGenerator()
        generator.SetSerialNumber(New BigInteger(64, random))
        generator.SetIssuerDN(caName)
        generator.SetSubjectDN(csr.GetCertificationRequestInfo().Subject)
        generator.SetNotBefore(DateTime.UtcNow.AddDays(-1))
        generator.SetNotAfter(DateTime.UtcNow.AddYears(1))
        generator.SetPublicKey(csr.GetPublicKey())
        Dim cert = generator.Generate(New Asn1SignatureFactory("SHA256WITHECDSA", caKey.Private, random))
        Dim token = Convert.ToBase64String(Encoding.ASCII.GetBytes(Convert.ToBase64String(cert.GetEncoded())))
        Dim credential As New Credential With {.Secret = Convert.ToBase64String(SecureRandom.GetNextBytes(random, 24)), .Production = production,
            .RequestID = CStr(DateTime.UtcNow.Ticks Mod 10000000000L), .Request = csr}
        SyncLock credentials
            ' Credentials live only in this dictionary, so none survive the instance, unlike the
            ' real gateway's.
            credentials(token) = credential
        End SyncLock
        Answer(context, 200, New JObject From {{"requestID", credential.RequestID}, {"dispositionMessage", "ISSUED"},
            {"binarySecurityToken", token}, {"secret", credential.Secret}})
    End Sub

    ''' <summary>The credentials of the Basic auth header, or Nothing after a 401.</summary>
    Private Function Authorized(ByVal context As HttpListenerContext, ByVal production As Boolean) As Credential
        Dim header = If(context.Request.Headers("Authorization"), "")
        Dim found As Credential = Nothing
        If header.StartsWith("Basic ") Then
            Dim pair = Encoding.ASCII.GetString(Convert.FromBase64String(header.Substring(6)))
            Dim colon = pair.LastIndexOf(":"c)
            SyncLock credentials
                If colon > 0 AndAlso credentials.TryGetValue(pair.Substring(0, colon), found) AndAlso
                   (found.Secret <> pair.Substring(colon + 1) OrElse found.Production <> production) Then found = Nothing
            End SyncLock
        End If
        If found Is Nothing Then Answer(context, 401, Disposition("Unknown credentials for this endpoint."))
        Return found
    End Function

    ''' <summary>Checks the invoice's UUID, hash and signature and answers as the gateway does.</summary>
    Private Sub CheckInvoice(ByVal context As HttpListenerContext, ByVal body As JObject, ByVal kind As String)
        Dim errors As New JArray
        Dim invoiceText = ""
        Try
            invoiceText = Encoding.UTF8.GetString(Convert.FromBase64String(CStr(body("invoice"))))
            Dim doc As New XmlDocument With {.PreserveWhitespace = True}
            doc.LoadXml(invoiceText)
            Dim ns As New XmlNamespaceManager(doc.NameTable)
            ns.AddNamespace("cbc", "urn:oasis:names:specification:ubl:schema:xsd:CommonBasicComponents-2")
            ns.AddNamespace("cac", "urn:oasis:names:specification:ubl:schema:xsd:CommonAggregateComponents-2")
            ns.AddNamespace("ds", "http://www.w3.org/2000/09/xmldsig#")
            Dim text = Function(xpath As String)
                           Dim node = doc.DocumentElement.SelectSingleNode(xpath, ns)
                           Return If(node Is Nothing, "", node.InnerText)
                       End Function
            ' Only the UUID, the hash and the signature are checked. There is no schema or
            ' business-rule validation, although the reply below always reports the schema check
            ' as passed.
            If text("cbc:UUID") <> CStr(body("uuid")) Then errors.Add(Message("invalid-uuid", "The invoice's UUID does not match the request's uuid."))
            Dim hash As String
            Using sha = System.Security.Cryptography.SHA256.Create()
                hash = Convert.ToBase64String(sha.ComputeHash(Encoding.UTF8.GetBytes(New SDKNETFrameWorkLib.BLL.EInvoiceSigningLogic().TransformXML(invoiceText))))
            End Using
            If hash <> CStr(body("invoiceHash")) Then errors.Add(Message("invalid-invoice-hash", "The invoice hash recomputed over the invoice does not match the request's invoiceHash."))
            Dim file = System.IO.Path.GetTempFileName()
            System.IO.File.WriteAllText(file, invoiceText)
            Dim pih = text("cac:AdditionalDocumentReference[cbc:ID='PIH']/cac:Attachment/cbc:EmbeddedDocumentBinaryObject")
            Dim check = New SDKNETFrameWorkLib.BLL.EInvoiceValidator().ValidateEInvoice(file, text("//ds:X509Certificate"), pih)
            System.IO.File.Delete(file)
            If check.ResultedValue <> "PASS" Then errors.Add(Message("invalid-signature", check.ErrorMessage))
        Catch ex As Exception
            errors.Add(Message("invalid-invoice", "The invoice could not be read: " & ex.Message))
        End Try
        Dim passed = errors.Count = 0
        ' No warnings are ever returned, so the outcome is either a pass with 200 or an error with
        ' 400. The real gateway can also reply that an invoice was accepted with warnings.
        Dim result As New JObject From {{"validationResults", New JObject From {
            {"status", If(passed, "PASS", "ERROR")},
            {"infoMessages", New JArray(New JObject From {{"type", "INFO"}, {"code", "XSD_ZATCA_VALID"}, {"category", "XSD validation"}, {"message", "Checked by the gateway stand-in"}, {"status", "PASS"}})},
            {"warningMessages", New JArray()}, {"errorMessages", errors}}}}
        If kind = "clearance" Then
            result("clearanceStatus") = If(passed, "CLEARED", "NOT_CLEARED")
            If passed Then result("clearedInvoice") = CStr(body("invoice"))
        Else
            result("reportingStatus") = If(passed, "REPORTED", "NOT_REPORTED")
        End If
        Answer(context, If(passed, 200, 400), result)
    End Sub

    Private Shared Function Message(ByVal code As String, ByVal text As String) As JObject
        Return New JObject From {{"type", "ERROR"}, {"code", code}, {"category", "INVOICE_ERRORS"}, {"message", text}, {"status", "ERROR"}}
    End Function
End Class
