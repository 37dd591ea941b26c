Imports System.Xml
Imports zatcaSDK

<Collection("zatca")>
Public Class HelperTests
    ''' <summary>
    ''' The fixture shared across the zatca collection. Its Bill carries the taxpayer folder and
    ''' platform that the other tests depend on, so a test that changes them must put them back.
    ''' </summary>
    Private ReadOnly env As Onboarded

    Public Sub New(ByVal env As Onboarded)
        Me.env = env
    End Sub

    ''' <summary>
    ''' Points Bill at a second folder whose CSR was filled from the simulation template. It then
    ''' checks that the PCSID model path, the platform and the gateway URL are all read from that
    ''' folder, replacing the Core platform the fixture set.
    ''' </summary>
    <Fact>
    Public Sub ConfigureTakesThePlatformFromTheCsrTemplate()
        Dim other As New TaxpayerFolder()
        Try
            ' The serial string fills the template's serial field, and the key and CSR land under
            ' other.Folder/ZATCA/<VAT>.
            other.MakeCsr(Global.zatcaSDK.My.MySettings.Default.CSRTempsimulation, "1-A|2-B|3-C")
            env.Bill.setCertFolderPathe(Onboarded.VAT) = other.Folder & "\"
            ' The trailing backslash given to the setter is not part of the value read back.
            Assert.Equal(other.Folder, env.Bill.setCertFolderPathe(Onboarded.VAT))
            ' fPModel is a module-level path that follows the folder:
            ' <folder>\ZATCA\<VAT>\Pcsid.bin.
            Assert.Equal(other.Folder & "\ZATCA\" & Onboarded.VAT & "\Pcsid.bin", fPModel)
            Assert.Equal(cPlatformType.Test, PlatformType)
            ' The simulation template selects the Test platform, whose URL ends in
            ' /developer-portal.
            Assert.Equal(Global.zatcaSDK.My.MySettings.Default.GatewayURL & "/developer-portal", MainURL)
        Finally
            ' Restores the fixture's folder even if an assertion above fails, so the rest of the
            ' collection keeps the onboarded credentials.
            env.Bill.setCertFolderPathe(Onboarded.VAT) = env.Folder
        End Try
        ' Set directly, dev maps to the /simulation URL, and Core is read back as Core.
        env.Bill.setPlatformType2(cPlatformType.dev)
        Assert.Equal(Global.zatcaSDK.My.MySettings.Default.GatewayURL & "/simulation", MainURL)
        env.Bill.setPlatformType2(cPlatformType.Core)
        Assert.Equal(cPlatformType.Core, PlatformType)
    End Sub

    ''' <summary>
    ''' An empty buyer yields no messages. A buyer with only a five-digit tax number and a name
    ''' yields twelve, and the first two are about the tax number.
    ''' </summary>
    <Fact>
    Public Sub ValidateCustomerListsTheMissingBuyerFields()
        Assert.Equal(0, env.Bill.ValidateCustomer(Buyer()).Count())
        Assert.Equal(0, env.Bill.ValidateCustomer(New clsBuyer).Count())
        Dim messages = env.Bill.ValidateCustomer(New clsBuyer With {.IDTax = "12345", .Name = "Someone"})
        Assert.Equal(12, messages.Count())
        ' The messages are Arabic. The first says the tax number is invalid, and the second says
        ' it has fewer than 15 digits, as "12345" has five.
        Assert.Equal("رقم الضريبة غير صحيح", messages(0))
        Assert.Equal("رقم الضريبة أقل من 15 خانة", messages(1))
    End Sub

    <Fact>
    Public Sub HelpersReadTheTaxpayerFilesAndConvert()
        Assert.Equal("Maximum Speed Tech Supply LTD", env.Bill.GetOrganizationName())
        ' GetSecret_PCSID returns the secret stored in the production model file that the fixture
        ' wrote.
        Assert.Equal(ZATCASDK.ReadFromBinaryFile(fPModel).secret, env.Bill.GetSecret_PCSID(Onboarded.VAT))
        ' EncodeBase64c and DecodeBase64c round-trip Arabic text unchanged.
        Assert.Equal("فاتورة ضريبية", env.Bill.DecodeBase64c(env.Bill.EncodeBase64c("فاتورة ضريبية")))

        Dim json = env.Bill.SerializeObject(New validationResultsModel With {.status = "WARNING"})
        ' A serialized status survives the round trip. Unparsable JSON comes back as a REJECTED
        ' result rather than as an exception.
        Assert.Equal("WARNING", env.Bill.DeserializeValidationResultsModel(json).status)
        Dim broken = "{not json"
        Assert.Equal("REJECTED", env.Bill.DeserializeValidationResultsModel(broken).status)
        Assert.Equal("", broken)

        ' DisplatXML returns nothing; the test only requires it to finish without throwing on a
        ' minimal file.
        Dim file = IO.Path.Combine(env.Folder, "shown.xml")
        IO.File.WriteAllText(file, "<Invoice/>")
        env.Bill.DisplatXML(file)
    End Sub

    ''' <summary>
    ''' genCSR2 reads its compliance credentials from one fixed path. A missing file throws an
    ''' IOException, a serialized ComplianceModelResult leads to exactly one shown message, and a
    ''' file holding another type throws SerializationException.
    ''' </summary>
    <Fact>
    Public Sub GenCSR2ReadsOnlyComplianceCredentialsFromItsFile()
        ' Its fixed Windows path lies under the current folder here (MONO_IOMAP).
        Assert.ThrowsAny(Of IOException)(Sub() env.Bill.genCSR2())
        ' Creates the fixed folder that genCSR2 reads its file from.
        Directory.CreateDirectory("c:/pp/wd")
        Try
            Dim formatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            ' BinaryFormatter writes the format that genCSR2 deserializes; only requestID is set.
            Using f = File.Create("c:/pp/wd/TestZatca.dat")
                formatter.Serialize(f, New ComplianceModelResult With {.requestID = "1234"})
            End Using
            Dim shown As New List(Of String)
            Using FormsTests.Answering("", shown)
                env.Bill.genCSR2()
                Assert.Equal(1, shown.Count)

                ' Overwrites the file with a list of strings, which cannot be read back as
                ' credentials.
                Using f = File.Create("c:/pp/wd/TestZatca.dat")
                    formatter.Serialize(f, New List(Of String) From {"not credentials"})
                End Using
                Assert.Throws(Of Runtime.Serialization.SerializationException)(Sub() env.Bill.genCSR2())
            End Using
        Finally
            Directory.Delete("c:", True)
        End Try
    End Sub

    ''' <summary>
    ''' Writes a UTC timestamp 31 days in the past into the trial marker file in the user profile,
    ''' so that constructing ZATCASDK throws with "trial" in its message. It then restores the
    ''' marker and checks that construction succeeds again.
    ''' </summary>
    <Fact>
    Public Sub GatewayClassRefusesToStartOnceTheXmlLibraryTrialHasEnded()
        Dim trial = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".chilkat_trial")
        ' Keeps the marker's current content; the test needs the file to exist already.
        Dim saved = IO.File.ReadAllText(trial)
        Try
            IO.File.WriteAllText(trial, DateTime.UtcNow.AddDays(-31).ToString("o"))
            ' Assert.Throws matches only the exact Exception type, not a subclass.
            Dim refused = Assert.Throws(Of Exception)(Function() New ZATCASDK())
            Assert.Contains("trial", refused.Message)
        Finally
            ' Restores the marker even on failure, so later ZATCASDK constructions in the run
            ' still work.
            IO.File.WriteAllText(trial, saved)
        End Try
        Assert.NotNull(New ZATCASDK())
    End Sub

    ''' <summary>
    ''' Drives the signing setters by hand on a skeleton invoice and checks that each placeholder
    ''' node was replaced. It then verifies SignatureValue with the public key taken from the QR of
    ''' a SignDocument result.
    ''' </summary>
    <Fact>
    Public Sub SigningPiecesSignACallersDocument()
        ' The certificate file holds encrypted text; Decrypt yields the PEM.
        Dim certificate = Decrypt(IO.File.ReadAllText(fPCert))
        env.Bill.SetCert = certificate
        Dim raw = env.Bill.LoadCertKey("")
        ' LoadCertKey returns the base64 body, which appears in the PEM once the CRLF and LF
        ' breaks are removed.
        Assert.Contains(raw, certificate.Replace(vbCrLf, "").Replace(vbLf, ""))
        ' GenCertHash is base64 of the SHA-256 written as 64 upper-case hex characters, not of the
        ' 32 raw digest bytes.
        Assert.Matches("^[0-9A-F]{64}$", Text.Encoding.Default.GetString(Convert.FromBase64String(env.Bill.GenCertHash())))

        env.Bill.SetprivateKey = IO.File.ReadAllText(fPrivateKey)
        env.Bill.SetXmlNode = "<Item><Name>Laptop</Name></Item>"
        env.Bill.SetSigningTime = "2026-12-15T10:30:00"
        Dim sig = "<Signature><SignedInfo><Reference><DigestValue>d</DigestValue></Reference></SignedInfo><SignatureValue>v</SignatureValue><KeyInfo><X509Data><X509Certificate>c</X509Certificate>" &
            "<X509IssuerSerial><X509IssuerName>i</X509IssuerName><X509SerialNumber>s</X509SerialNumber></X509IssuerSerial></X509Data></KeyInfo><Object><QualifyingProperties><SignedProperties>" &
            "<SignedSignatureProperties><SigningCertificate><Cert><DigestValue>d</DigestValue><CertDigest><DigestValue>d</DigestValue></CertDigest><IssuerSerial><X509IssuerName>i</X509IssuerName>" &
            "</IssuerSerial></Cert></SigningCertificate></SignedSignatureProperties></SignedProperties></QualifyingProperties></Object></Signature>"
        ' The single-letter texts mark the nodes the signing code must overwrite. The element
        ' names carry no namespace prefixes.
        env.Bill.SetInvoiceXML = "<EInvoice><SigningTime>t</SigningTime><UBLExtensions><UBLExtension><ExtensionContent><UBLDocumentSignatures><SignatureInformation>" & sig &
            "</SignatureInformation></UBLDocumentSignatures></ExtensionContent></UBLExtension></UBLExtensions></EInvoice>"

        Dim doc As New XmlDocument
        doc.LoadXml(env.Bill.GetinvXML())
        Dim s = "EInvoice/UBLExtensions/UBLExtension/ExtensionContent/UBLDocumentSignatures/SignatureInformation/Signature/"
        ' The expected digest covers the node's inner XML only; the Item wrapper is not hashed.
        Dim hex As String = New SHA().GenerateSHA256String("<Name>Laptop</Name>")
        ' As with the certificate hash, DigestValue is base64 of the hex text's bytes.
        Assert.Equal(Convert.ToBase64String(Text.Encoding.Default.GetBytes(hex)), doc.SelectSingleNode(s & "SignedInfo/Reference/DigestValue").InnerText)
        Assert.Contains("Stand-in CA", doc.SelectSingleNode(s & "KeyInfo/X509Data/X509IssuerSerial/X509IssuerName").InnerText)
        ' Each value in its own node: the time, the certificate, the issuer, the signature.
        Assert.Equal("2026-12-15T10:30:00", doc.SelectSingleNode("EInvoice/SigningTime").InnerText)
        Assert.Equal(raw, doc.SelectSingleNode(s & "KeyInfo/X509Data/X509Certificate").InnerText)
        Assert.Contains("Stand-in CA", doc.SelectSingleNode(s & "Object/QualifyingProperties/SignedProperties/SignedSignatureProperties/SigningCertificate/Cert/IssuerSerial/X509IssuerName").InnerText)
        ' QR element 8 (index 7) is the signer's public key as base64, taken from an invoice
        ' signed with the same key file.
        Dim key = Org.BouncyCastle.Security.PublicKeyFactory.CreateKey(Convert.FromBase64String(QRValues(env.Bill.GetInvoiceModel(SignedCopy()).QR)(7)))
        Dim verifier = Org.BouncyCastle.Security.SignerUtilities.GetSigner("SHA-256withECDSA")
        verifier.Init(False, key)
        ' The signature covers the UTF-8 bytes of the hex digest string and is checked as SHA-256
        ' with ECDSA.
        Dim data = Text.Encoding.UTF8.GetBytes(hex)
        verifier.BlockUpdate(data, 0, data.Length)
        Assert.True(verifier.VerifySignature(Convert.FromBase64String(doc.SelectSingleNode(s & "SignatureValue").InnerText)))
    End Sub

    ''' <summary>SignDocument on an unsigned invoice, with a certificate file and the key file.</summary>
    Private Function SignedCopy() As String
        Dim path = IO.Path.Combine(env.Folder, "by-signdocument.xml")
        ' CreateXMLInv with a path returns the unsigned XML. That XML is written to the same path,
        ' which SignDocument then signs.
        IO.File.WriteAllText(path, env.Bill.CreateXMLInv(Standard("700"), path))
        Dim certFile = IO.Path.Combine(env.Folder, "PCert-plain.pem")
        ' SignDocument takes a plain PEM file, so the decrypted certificate is written out first.
        IO.File.WriteAllText(certFile, Decrypt(IO.File.ReadAllText(fPCert)))
        Dim result As SDKNETFrameWorkLib.GeneralLogic.Result = env.Bill.SignDocument(path, certFile, fPrivateKey)
        ' An empty ErrorMessage means signing succeeded, and validation against the invoice's PIH
        ' must then PASS.
        Assert.Equal("", result.ErrorMessage)
        Assert.Equal("PASS", env.Bill.ValidateEInvoice(path, Standard().PIH).ResultedValue)
        Return path
    End Function
End Class
