Imports System.Xml
Imports zatcaSDK

''' <summary>
''' The "zatca" xUnit collection keeps these tests from running in parallel with others in it, and
''' its shared Onboarded fixture is passed to the constructor.
''' </summary>
<Collection("zatca")>
Public Class SigningTests
    ''' <summary>
    ''' Shared onboarded environment: Folder is where every test writes its XML, and Bill is the
    ''' object that signs, parses and validates.
    ''' </summary>
    Private ReadOnly env As Onboarded

    Public Sub New(ByVal env As Onboarded)
        Me.env = env
    End Sub

    ''' <summary>
    ''' Signs into Folder\&lt;No&gt;.xml and fails the test at once if no signed invoice comes back.
    ''' It returns the path so callers re-read what was actually written.
    ''' </summary>
    Private Function Sign(ByVal inv As clsInvoice, Optional ByVal forCompliance As Boolean = False) As String
        Dim path = IO.Path.Combine(env.Folder, inv.No & ".xml")
        Dim model = env.Bill.GenerateSignedXML(inv, "", path, forCompliance)
        ' On failure the assertion message is the model's ErrorMessage, so the signing error shows
        ' in the test output.
        Assert.True(model.invoice <> "", model.ErrorMessage)
        Return path
    End Function

    <Fact>
    Public Sub SignedInvoiceCarriesHashSignatureAndQR()
        Dim inv = Standard("101")
        Dim path = IO.Path.Combine(env.Folder, "101.xml")
        Dim model = env.Bill.GenerateSignedXML(inv, "", path)

        ' Checks run against the file on disk, not just the returned model.
        Dim doc = Read(File.ReadAllText(path))
        Assert.Equal("SME101", At(doc, "cbc:ID"))
        Assert.Equal(inv.UUID, model.uuid)
        ' The model's invoiceHash must equal the digest the signature references.
        Assert.Equal(At(doc, "//ds:SignedInfo/ds:Reference/ds:DigestValue"), model.invoiceHash)
        ' model.invoice is the Base64 of the file's exact UTF-8 text.
        Assert.Equal(File.ReadAllText(path), Text.Encoding.UTF8.GetString(Convert.FromBase64String(model.invoice)))
        Assert.Equal("01", model.subType)
        Assert.Equal("388", model.invoiceType)
        Dim qr = QRValues(model.QR)
        ' The first six decoded QR values are compared in order, ending with the invoice hash. Two
        ' more values follow, making eight.
        Assert.Equal({"Maximum Speed Tech Supply LTD", Onboarded.VAT, "2026-12-15T10:30:00", "1045.00", "135.00", model.invoiceHash}, qr.Take(6))
        Assert.Equal(8, qr.Count)
        Assert.Equal(inv.PIH, At(doc, "cac:AdditionalDocumentReference[cbc:ID='PIH']/cac:Attachment/cbc:EmbeddedDocumentBinaryObject"))
        ' Validating with the same PIH the invoice was built with must pass.
        Assert.Equal("PASS", env.Bill.ValidateEInvoice(path, inv.PIH).ResultedValue)
    End Sub

    <Fact>
    Public Sub ComplianceSigningUsesTheComplianceCertificate()
        Dim path = Sign(Simplified("102"), True)
        Dim doc = Read(File.ReadAllText(path))
        ' The compliance certificate token is Base64 text. Once decoded, it must appear verbatim
        ' as the signature's X509Certificate.
        Dim compliance = ZATCASDK.ReadFromBinaryFile(fCModel)
        Dim certificate = Text.Encoding.UTF8.GetString(Convert.FromBase64String(compliance.binarySecurityToken))
        Assert.Equal(certificate, At(doc, "//ds:X509Certificate"))
    End Sub

    <Fact>
    Public Sub SigningFailuresComeBackOnTheModel()
        ' A folder that isn't there: nothing is written or signed.
        Dim unwritten = env.Bill.GenerateSignedXML(Simplified("104"), "", IO.Path.Combine(env.Folder, "missing", "104.xml"))
        ' The "missing" subfolder is never created, so the write fails and no invoice is returned.
        Assert.True(String.IsNullOrEmpty(unwritten.invoice))
        Assert.Contains("could not be written", unwritten.ErrorMessage)

        ' A key file that holds no key: the signing error comes back, and the unsigned invoice stays.
        Dim path = IO.Path.Combine(env.Folder, "105.xml")
        ' fPrivateKey is shared across tests, so its value is saved here and restored in Finally.
        ' Without that, later tests would sign with the bad key.
        Dim keyFile = fPrivateKey
        fPrivateKey = IO.Path.Combine(env.Folder, "not-a-key.pem")
        File.WriteAllText(fPrivateKey, "not a key")
        Try
            Dim unsigned = env.Bill.GenerateSignedXML(Simplified("105"), "", path)
            Assert.True(String.IsNullOrEmpty(unsigned.invoice))
            Assert.Contains("private key", unsigned.ErrorMessage)
            ' Signing fails only after the unsigned XML is written, so the file exists and carries
            ' its ID.
            Assert.Equal("SME105", At(Read(File.ReadAllText(path)), "cbc:ID"))
        Finally
            ' Restored even when an assertion above throws.
            fPrivateKey = keyFile
        End Try
    End Sub

    <Fact>
    Public Sub QRTotalFollowsThePayableAmountWithItsLength()
        Dim inv = Simplified("103")
        ' A ten-character amount, to test the QR total with a longer value.
        inv.PayableAmount = "1000046.00"
        ' Parses the signed file back into a model rather than using the model signing returned.
        Dim model = env.Bill.GetInvoiceModel(Sign(inv))
        Dim qr = QRValues(model.QR)
        Assert.Equal("1000046.00", qr(3))
        Assert.Equal("6.00", qr(4))
        Assert.Equal(model.invoiceHash, qr(5))
    End Sub

    <Fact>
    Public Sub ValidationFailsOnAChangedAmountOrAnotherPIH()
        Dim inv = Standard("104")
        Dim path = Sign(inv)
        ' Any PIH other than the one embedded fails, with "PIH" named in the message.
        Dim wrongPih = env.Bill.ValidateEInvoice(path, "another")
        Assert.Equal("FAIL", wrongPih.ResultedValue)
        Assert.Contains("PIH", wrongPih.ErrorMessage)

        ' Editing every 1045.00 value after signing makes the stored hash stale, so the error
        ' names "HASH".
        File.WriteAllText(path, File.ReadAllText(path).Replace(">1045.00<", ">1.00<"))
        Dim changed = env.Bill.ValidateEInvoice(path, inv.PIH)
        Assert.Equal("FAIL", changed.ResultedValue)
        Assert.Contains("HASH", changed.ErrorMessage)
    End Sub

    <Fact>
    Public Sub AddQR2XMLWritesTheQRReferenceOnly()
        Dim inv = Standard("105")
        Dim path = Sign(inv)
        Dim doc = Read(File.ReadAllText(path))
        ' The QR attachment is blanked and saved, so whatever is there afterwards must come from
        ' AddQR2XML.
        doc.DocumentElement.SelectSingleNode("cac:AdditionalDocumentReference[cbc:ID='QR']/cac:Attachment/cbc:EmbeddedDocumentBinaryObject", GetNsMgr(doc)).InnerText = ""
        doc.Save(path)

        Dim qr = env.Bill.AddQR2XML(path)

        doc = Read(File.ReadAllText(path))
        ' The returned QR string is what gets written into the QR reference.
        Assert.Equal(qr, At(doc, "cac:AdditionalDocumentReference[cbc:ID='QR']/cac:Attachment/cbc:EmbeddedDocumentBinaryObject"))
        ' The PIH reference must be left untouched.
        Assert.Equal(inv.PIH, At(doc, "cac:AdditionalDocumentReference[cbc:ID='PIH']/cac:Attachment/cbc:EmbeddedDocumentBinaryObject"))
        Assert.Equal("Maximum Speed Tech Supply LTD", QRValues(qr)(0))
    End Sub

    <Fact>
    Public Sub InvoiceModelReadsFromPathDocumentBase64AndCompressed()
        Dim path = Sign(Standard("106"))
        Dim fromPath = env.Bill.GetInvoiceModel(path)
        Dim doc As New XmlDocument
        doc.Load(path)
        Dim fromDoc = env.Bill.GetInvoiceModel(doc)
        ' False means the string is plain Base64, not compressed.
        Dim fromBase64 = env.Bill.GetInvoiceModel(fromPath.invoice, False)
        Dim zipped As New MemoryStream
        ' Ending the Using closes the gzip stream, flushing its trailer before ToArray reads the
        ' buffer.
        Using gz As New IO.Compression.GZipStream(zipped, IO.Compression.CompressionMode.Compress)
            Dim bytes = Text.Encoding.UTF8.GetBytes(fromPath.invoice)
            gz.Write(bytes, 0, bytes.Length)
        End Using
        Dim fromCompressed = env.Bill.GetInvoiceModel(Convert.ToBase64String(zipped.ToArray()), True)

        ' Each input form must yield the same hash and UUID as reading from the path.
        For Each model In {fromDoc, fromBase64, fromCompressed}
            Assert.Equal(fromPath.invoiceHash, model.invoiceHash)
            Assert.Equal(fromPath.uuid, model.uuid)
        Next
        Assert.Equal(fromPath.QR, fromCompressed.QR)
        Assert.NotEmpty(fromCompressed.SigningTime)

        Dim copy = IO.Path.Combine(env.Folder, "106-copy.xml")
        ' Decoding the Base64 back to a file must reproduce the original text exactly.
        ComClassBILL.SaveInvoice(fromPath.invoice, copy)
        Assert.Equal(File.ReadAllText(path), File.ReadAllText(copy))
        ' SHA-256 of the canonical text, Base64-encoded, must equal invoiceHash. That text
        ' excludes UBLExtensions.
        Dim canonical As String = env.Bill.GetHashInvoice(File.ReadAllText(path))
        Using sha = Security.Cryptography.SHA256.Create()
            Assert.Equal(fromPath.invoiceHash, Convert.ToBase64String(sha.ComputeHash(Text.Encoding.UTF8.GetBytes(canonical))))
        End Using
        Assert.DoesNotContain("UBLExtensions", canonical)
    End Sub
End Class
