' Builds a UBL invoice as XML with the Chilkat XML API from a clsInvoice, then turns it into a
' signed file on disk. GetInvoiceXML fills the whole tree through pipe-separated paths: first the
' ext:UBLExtensions signature block with empty digest, signature and certificate elements, then
' the header, parties, delivery, payment, allowances, tax totals, monetary totals and invoice
' lines. GenerateSignedXML writes that XML to DocSingedPath and loads the certificate and private
' key. It hands the file path to EInvoiceSigningLogic.SignDocument and overwrites the same file
' with the signed text. It then runs fFixQR2XML on the file and reads the result back with
' fGetInvoiceModel. The file at DocSingedPath is the only state the steps share, so each step must
' follow the one that wrote what it reads.
Imports Chilkat
Imports System.Security.Cryptography.X509Certificates
Imports System.IO
Imports System.Xml
Imports System.Text
Imports SDKNETFrameWorkLib
Imports SDKNETFrameWorkLib.BLL
Imports SDKNETFrameWorkLib.GeneralLogic
''' <summary>
''' The class has no fields. Each call creates its own Chilkat and certificate objects, so separate
''' calls share nothing but the file path the caller passes in.
''' </summary>
Public Class UBLInvoices
    ''' <summary>
    ''' When nothing throws, this returns an InvoiceModel. After a failed write or failed signing,
    ''' the model holds only ErrorMessage; after success, it is whatever fGetInvoiceModel reads from
    ''' the finished file. DocSingedPath is both the unsigned input to the signer and the final
    ''' output, so any file already at that path is replaced.
    ''' </summary>
    Public Function GenerateSignedXML(ByVal Invoice As clsInvoice, CertificationPath As String, CertPass As String, DocSingedPath As String) As InvoiceModel
        Dim objInvoiceModel As New InvoiceModel
        Dim success As Boolean = True

        ' The complete unsigned document, including the empty DigestValue, SignatureValue and
        ' X509Certificate elements, is built in memory before any certificate or key is touched.
        Dim outerSb As Chilkat.StringBuilder = Me.GetInvoiceXML(Invoice, DocSingedPath)
        objInvoiceModel.invoiceHash = ""

        ' This path comes from the module-level mdlSDK and is read as text further down. A missing
        ' file makes File.ReadAllText throw, and the exception leaves this method because nothing
        ' here catches it.
        Dim PrivateKeyPath As String = mdlSDK.fPrivateKey
        Dim signature As Chilkat.XmlDSigGen


        signature = New Chilkat.XmlDSigGen()
        signature.SigLocation = "_QPH_AC_CLIENT_GEN_CERTSTAMP_SignatureInformation_Signature"
        signature.SigLocationMod = 0
        signature.SigId = "signature"
        signature.SigNamespacePrefix = "ds"
        signature.SigNamespaceUri = "http://www.w3.org/2000/09/xmldsig#"
        signature.SignedInfoCanonAlg = "C14N"
        signature.SignedInfoDigestMethod = "sha256"
        Dim keyInfoXml As New Chilkat.Xml()
        keyInfoXml.Tag = "KeyInfo"
        keyInfoXml.AddAttribute("Id", "mykey")
        keyInfoXml.AddAttribute("xmlns", "signature")
        keyInfoXml.UpdateAttrAt("X509Data", True, "Xmlns:ds", "http://www.w3.org/2000/09/xmldsig#")
        keyInfoXml.UpdateChildContent("X509Data|X509Certificate", "")
        keyInfoXml.UpdateAttrAt("KeyValue|RSAKeyValue|Modulus", True, "Algorithm", "http://www.w3.org/2000/09/xmldsig#")
        keyInfoXml.UpdateChildContent("KeyValue|RSAKeyValue|Modulus", "")
        keyInfoXml.UpdateChildContent("KeyValue|RSAKeyValue|Exponent", "")
        keyInfoXml.UpdateChildContent("KeyValue|RSAKeyValue|Exponent", "")
        signature.AddObject("", keyInfoXml.GetXml(), "", "")
        Dim refXml As New Chilkat.Xml()
        refXml.Tag = "Transforms"
        refXml.UpdateAttrAt("Transform", True, "Algorithm", "http://www.w3.org/2000/09/xmldsig#enveloped-signature")
        refXml.UpdateChildContent("Transform", "")
        refXml.UpdateAttrAt("Transform#1", True, "Algorithm", "http://www.w3.org/2000/09/xmldsig#enveloped-signature")
        refXml.UpdateChildContent("Transform#1", "")
        refXml.UpdateAttrAt("", True, "Algorithm", "http://www.w3.org/2000/09/xmldsig#enveloped-signature")
        refXml.UpdateChildContent("", "")
        refXml.UpdateAttrAt("", True, "Algorithm", "")
        signature.AddSameDocRef2("", "sha256", refXml, "")
        signature.SetRefIdAttr("", "myKeyInfoId")
        signature.AddObjectRef("http://www.w3.org/2000/09/xmldsig#", "sha256", "", "", "signature")


        ' SignDocument below takes a path, not a string, so the unsigned XML has to be on disk at
        ' DocSingedPath before signing. WriteFile returns False on failure instead of throwing, and
        ' then nothing is signed: the model carries the error and no invoice.
        success = outerSb.WriteFile(DocSingedPath, "utf-8", False)
        If Not success Then
            objInvoiceModel.ErrorMessage = "The invoice could not be written to " & DocSingedPath
            Return objInvoiceModel
        End If

        Dim objSig As New BLL.EInvoiceSigningLogic
        Dim objResult As New GeneralLogic.Result

        Dim CertText As String
        Dim CertBytes() As Byte
        Dim CertBase64 As String
        Dim mCertificate As X509Certificate2
        Dim PrivateKey As String

        ' The certificate file's text goes through Decrypt and TextToByteArray before
        ' X509Certificate2 parses it with CertPass. A wrong password or malformed bytes raise a
        ' CryptographicException out of this method rather than an ErrorMessage, and by then the
        ' unsigned XML is already on disk at DocSingedPath.
        CertText = Decrypt(File.ReadAllText(CertificationPath))
        CertBytes = TextToByteArray(CertText)

        mCertificate = New X509Certificate2(CertBytes, CertPass)

        PrivateKey = System.IO.File.ReadAllText(PrivateKeyPath)
        ' The certificate's raw encoded bytes in Base64. The signer receives them together with
        ' the private key text read from the mdlSDK.fPrivateKey path.
        CertBase64 = Convert.ToBase64String(mCertificate.RawData)

        ' SignDocument receives the file path, not outerSb, so the write above must come first.
        ' The code treats a non-empty ErrorMessage in the returned Result as failure and otherwise
        ' takes the signed XML text from ResultedValue.
        objResult = objSig.SignDocument(DocSingedPath, CertBase64, PrivateKey)

        ' The message is copied before the check so that a failure returns it. In VB, a Nothing
        ' string compares equal to "", so an ErrorMessage of Nothing counts as success in the test
        ' below.
        objInvoiceModel.ErrorMessage = objResult.ErrorMessage
        ' A failed signing leaves the unsigned file as it is and returns the model with its error.
        If objResult.ErrorMessage <> "" Then Return objInvoiceModel

        ' This replaces the unsigned file with the signed text. File.WriteAllText without an
        ' encoding argument writes UTF-8 without a byte order mark, which matches the False BOM
        ' flag of the earlier WriteFile, so both writes produce the same encoding.
        File.WriteAllText(DocSingedPath, objResult.ResultedValue)

        ' This runs on the signed file in place and receives the issue time and payable amount. If
        ' it ran before the write above, WriteAllText would replace the whole file afterwards.
        fFixQR2XML(DocSingedPath, Invoice.IssueTime, Invoice.PayableAmount)

        ' The returned model is the one built from the file on disk; signing went well, so no
        ' error message is lost with the model it replaces.
        objInvoiceModel = fGetInvoiceModel(DocSingedPath)

        Return objInvoiceModel

    End Function

    ''' <summary>
    ''' Chilkat's UpdateChildContent and UpdateAttrAt with autoCreate True create every missing
    ''' element on the path. Each call therefore both adds and fills nodes, and the order of first
    ''' creation decides where an element sits among its siblings. Nothing is written to disk here;
    ''' the caller serializes the returned StringBuilder.
    ''' </summary>
    Public Function GetInvoiceXML(ByVal Invoice As clsInvoice, DocSingedPath As String) As Chilkat.StringBuilder
        Dim success As Boolean = True
        Dim outerSb As Chilkat.StringBuilder

        ' Tags below are written as literal prefixed names, so every prefix used in a path must
        ' match these root declarations or the ones added deeper for sig, sac, sbc, ds and xades.
        Dim outerXml As New Chilkat.Xml()
        outerXml.Tag = "Invoice"
        outerXml.AddAttribute("xmlns", "urn:oasis:names:specification:ubl:schema:xsd:Invoice-2")
        outerXml.AddAttribute("xmlns:cac", "urn:oasis:names:specification:ubl:schema:xsd:CommonAggregateComponents-2")
        outerXml.AddAttribute("xmlns:cbc", "urn:oasis:names:specification:ubl:schema:xsd:CommonBasicComponents-2")
        outerXml.AddAttribute("xmlns:ext", "urn:oasis:names:specification:ubl:schema:xsd:CommonExtensionComponents-2")

        ' ext:UBLExtensions is created before anything else, so it becomes the root's first child
        ' and everything else follows it.
        outerXml.UpdateChildContent("ext:UBLExtensions|ext:UBLExtension|ext:ExtensionURI", "urn:oasis:names:specification:ubl:dsig:enveloped:xades")
        ' The schemeID attribute is set here, before cbc:ID gets its content further down. Because
        ' the element is auto-created at this point, cbc:ID ends up directly after
        ' ext:UBLExtensions and ahead of cbc:ProfileID and the other header elements created
        ' later.
        outerXml.UpdateAttrAt("cbc:ID", True, "schemeID", "SA:TIN")
        outerXml.UpdateAttrAt("ext:UBLExtensions|ext:UBLExtension|ext:ExtensionContent|sig:UBLDocumentSignatures", True, "xmlns:sig", "urn:oasis:names:specification:ubl:schema:xsd:CommonSignatureComponents-2")
        outerXml.UpdateAttrAt("ext:UBLExtensions|ext:UBLExtension|ext:ExtensionContent|sig:UBLDocumentSignatures", True, "xmlns:sac", "urn:oasis:names:specification:ubl:schema:xsd:SignatureAggregateComponents-2")
        outerXml.UpdateChildContent("ext:UBLExtensions|ext:UBLExtension|ext:ExtensionContent|sig:UBLDocumentSignatures|sac:SignatureInformation|cbc:ID", "urn:oasis:names:specification:ubl:signature:1")
        outerXml.UpdateChildContent("ext:UBLExtensions|ext:UBLExtension|ext:ExtensionContent|sig:UBLDocumentSignatures|sac:SignatureInformation|sbc:ReferencedSignatureID", "urn:oasis:names:specification:ubl:signature:Invoice")
        outerXml.UpdateAttrAt("ext:UBLExtensions|ext:UBLExtension|ext:ExtensionContent|sig:UBLDocumentSignatures|sac:SignatureInformation|ds:Signature", True, "xmlns:ds", "http://www.w3.org/2000/09/xmldsig#")
        outerXml.UpdateAttrAt("ext:UBLExtensions|ext:UBLExtension|ext:ExtensionContent|sig:UBLDocumentSignatures|sac:SignatureInformation|ds:Signature", True, "Id", "signature")
        outerXml.UpdateAttrAt("ext:UBLExtensions|ext:UBLExtension|ext:ExtensionContent|sig:UBLDocumentSignatures|sac:SignatureInformation|ds:Signature|ds:SignedInfo|ds:CanonicalizationMethod", True, "Algorithm", "http://www.w3.org/TR/2001/REC-xml-c14n-20010315")
        outerXml.UpdateAttrAt("ext:UBLExtensions|ext:UBLExtension|ext:ExtensionContent|sig:UBLDocumentSignatures|sac:SignatureInformation|ds:Signature|ds:SignedInfo|ds:SignatureMethod", True, "Algorithm", "http://www.w3.org/2001/04/xmldsig-more#ecdsa-sha256")
        ' An empty URI is the XML-DSig form for a reference to the whole enclosing document; the
        ' Id lets other parts point at this reference.
        outerXml.UpdateAttrAt("ext:UBLExtensions|ext:UBLExtension|ext:ExtensionContent|sig:UBLDocumentSignatures|sac:SignatureInformation|ds:Signature|ds:SignedInfo|ds:Reference", True, "Id", "invoiceSignedData")
        outerXml.UpdateAttrAt("ext:UBLExtensions|ext:UBLExtension|ext:ExtensionContent|sig:UBLDocumentSignatures|sac:SignatureInformation|ds:Signature|ds:SignedInfo|ds:Reference", True, "URI", "")
        outerXml.UpdateAttrAt("ext:UBLExtensions|ext:UBLExtension|ext:ExtensionContent|sig:UBLDocumentSignatures|sac:SignatureInformation|ds:Signature|ds:SignedInfo|ds:Reference|ds:Transforms|ds:Transform", True, "Algorithm", "http://www.w3.org/2000/09/xmldsig#enveloped-signature")
        outerXml.UpdateChildContent("ext:UBLExtensions|ext:UBLExtension|ext:ExtensionContent|sig:UBLDocumentSignatures|sac:SignatureInformation|ds:Signature|ds:SignedInfo|ds:Reference|ds:Transforms|ds:Transform", "")
        outerXml.UpdateAttrAt("ext:UBLExtensions|ext:UBLExtension|ext:ExtensionContent|sig:UBLDocumentSignatures|sac:SignatureInformation|ds:Signature|ds:SignedInfo|ds:Reference|ds:Transforms|ds:Transform#1", True, "Algorithm", "http://www.w3.org/2000/09/xmldsig#enveloped-signature")
        outerXml.UpdateChildContent("ext:UBLExtensions|ext:UBLExtension|ext:ExtensionContent|sig:UBLDocumentSignatures|sac:SignatureInformation|ds:Signature|ds:SignedInfo|ds:Reference|ds:Transforms|ds:Transform#1", "")
        outerXml.UpdateAttrAt("ext:UBLExtensions|ext:UBLExtension|ext:ExtensionContent|sig:UBLDocumentSignatures|sac:SignatureInformation|ds:Signature|ds:SignedInfo|ds:Reference|ds:Transforms|ds:Transform#2", True, "Algorithm", "http://www.w3.org/2000/09/xmldsig#enveloped-signature")
        outerXml.UpdateChildContent("ext:UBLExtensions|ext:UBLExtension|ext:ExtensionContent|sig:UBLDocumentSignatures|sac:SignatureInformation|ds:Signature|ds:SignedInfo|ds:Reference|ds:Transforms|ds:Transform#2", "")
        ' This transform receives only an Algorithm attribute and no UpdateChildContent call; with
        ' autoCreate True, UpdateAttrAt alone creates the element.
        outerXml.UpdateAttrAt("ext:UBLExtensions|ext:UBLExtension|ext:ExtensionContent|sig:UBLDocumentSignatures|sac:SignatureInformation|ds:Signature|ds:SignedInfo|ds:Reference|ds:Transforms|ds:Transform#3", True, "Algorithm", "http://www.w3.org/TR/2001/REC-xml-c14n-20010315")
        outerXml.UpdateAttrAt("ext:UBLExtensions|ext:UBLExtension|ext:ExtensionContent|sig:UBLDocumentSignatures|sac:SignatureInformation|ds:Signature|ds:SignedInfo|ds:Reference|ds:DigestMethod", True, "Algorithm", "http://www.w3.org/2001/04/xmlenc#sha256")
        outerXml.UpdateChildContent("ext:UBLExtensions|ext:UBLExtension|ext:ExtensionContent|sig:UBLDocumentSignatures|sac:SignatureInformation|ds:Signature|ds:SignedInfo|ds:Reference|ds:DigestValue", "")
        outerXml.UpdateAttrAt("ext:UBLExtensions|ext:UBLExtension|ext:ExtensionContent|sig:UBLDocumentSignatures|sac:SignatureInformation|ds:Signature|ds:SignedInfo|ds:Reference#1", True, "URI", "#xadesSignedProperties")
        outerXml.UpdateAttrAt("ext:UBLExtensions|ext:UBLExtension|ext:ExtensionContent|sig:UBLDocumentSignatures|sac:SignatureInformation|ds:Signature|ds:SignedInfo|ds:Reference#1", True, "Type", "http://www.w3.org/2000/09/xmldsig#SignatureProperties")
        outerXml.UpdateAttrAt("ext:UBLExtensions|ext:UBLExtension|ext:ExtensionContent|sig:UBLDocumentSignatures|sac:SignatureInformation|ds:Signature|ds:SignedInfo|ds:Reference#1|ds:DigestMethod", True, "Algorithm", "http://www.w3.org/2001/04/xmlenc#sha256")
        outerXml.UpdateChildContent("ext:UBLExtensions|ext:UBLExtension|ext:ExtensionContent|sig:UBLDocumentSignatures|sac:SignatureInformation|ds:Signature|ds:SignedInfo|ds:Reference#1|ds:DigestValue", "")
        ' SignatureValue and the X509Certificate below are created with empty content. The filled
        ' document later comes from SignDocument's ResultedValue, not from this tree.
        outerXml.UpdateChildContent("ext:UBLExtensions|ext:UBLExtension|ext:ExtensionContent|sig:UBLDocumentSignatures|sac:SignatureInformation|ds:Signature|ds:SignatureValue", "")
        outerXml.UpdateChildContent("ext:UBLExtensions|ext:UBLExtension|ext:ExtensionContent|sig:UBLDocumentSignatures|sac:SignatureInformation|ds:Signature|ds:KeyInfo|ds:X509Data|ds:X509Certificate", "")
        outerXml.UpdateAttrAt("ext:UBLExtensions|ext:UBLExtension|ext:ExtensionContent|sig:UBLDocumentSignatures", True, "xmlns:sbc", "urn:oasis:names:specification:ubl:schema:xsd:SignatureBasicComponents-2")
        outerXml.UpdateAttrAt("ext:UBLExtensions|ext:UBLExtension|ext:ExtensionContent|sig:UBLDocumentSignatures|sac:SignatureInformation|ds:Signature|ds:Object|xades:QualifyingProperties", True, "Target", "signature")
        outerXml.UpdateAttrAt("ext:UBLExtensions|ext:UBLExtension|ext:ExtensionContent|sig:UBLDocumentSignatures|sac:SignatureInformation|ds:Signature|ds:Object|xades:QualifyingProperties", True, "xmlns:xades", "http://uri.etsi.org/01903/v1.3.2#")
        ' The signing time is plain concatenation with no parsing. An IssueTime of 10:30:00 yields
        ' the IssueDate text, then T10:30:00Z. IssueDate and IssueTime must therefore already be
        ' in the form wanted, and Z is appended whatever zone the time was meant in.
        outerXml.UpdateChildContent("ext:UBLExtensions|ext:UBLExtension|ext:ExtensionContent|sig:UBLDocumentSignatures|sac:SignatureInformation|ds:Signature|ds:Object|xades:QualifyingProperties|xades:SignedProperties|xades:SignedSignatureProperties|xades:SigningTime", String.Concat(Invoice.IssueDate, "T", Invoice.IssueTime, "Z"))
        outerXml.UpdateAttrAt("ext:UBLExtensions|ext:UBLExtension|ext:ExtensionContent|sig:UBLDocumentSignatures|sac:SignatureInformation|ds:Signature|ds:Object|xades:QualifyingProperties|xades:SignedProperties|xades:SignedSignatureProperties|xades:SigningCertificate|xades:Cert|xades:CertDigest|ds:DigestMethod", True, "Algorithm", "http://www.w3.org/2001/04/xmlenc#sha256")
        outerXml.UpdateChildContent("ext:UBLExtensions|ext:UBLExtension|ext:ExtensionContent|sig:UBLDocumentSignatures|sac:SignatureInformation|ds:Signature|ds:Object|xades:QualifyingProperties|xades:SignedProperties|xades:SignedSignatureProperties|xades:SigningCertificate|xades:Cert|xades:CertDigest|ds:DigestValue", "")
        outerXml.UpdateChildContent("ext:UBLExtensions|ext:UBLExtension|ext:ExtensionContent|sig:UBLDocumentSignatures|sac:SignatureInformation|ds:Signature|ds:Object|xades:QualifyingProperties|xades:SignedProperties|xades:SignedSignatureProperties|xades:SigningCertificate|xades:Cert|xades:IssuerSerial|ds:X509IssuerName", "")
        outerXml.UpdateChildContent("ext:UBLExtensions|ext:UBLExtension|ext:ExtensionContent|sig:UBLDocumentSignatures|sac:SignatureInformation|ds:Signature|ds:Object|xades:QualifyingProperties|xades:SignedProperties|xades:SignedSignatureProperties|xades:SigningCertificate|xades:Cert|xades:IssuerSerial|ds:X509SerialNumber", "")

        ' ProfileID is fixed text. The header elements from here on appear in the order written,
        ' after ext:UBLExtensions and cbc:ID.
        outerXml.UpdateChildContent("cbc:ProfileID", "reporting:1.0")
        ' This fills the cbc:ID element created earlier, so it keeps both its early position and
        ' its schemeID attribute.
        outerXml.UpdateChildContent("cbc:ID", Invoice.ID)
        outerXml.UpdateChildContent("cbc:UUID", Invoice.UUID)
        outerXml.UpdateChildContent("cbc:IssueDate", Invoice.IssueDate)
        outerXml.UpdateChildContent("cbc:IssueTime", Invoice.IssueTime)
        outerXml.UpdateAttrAt("cbc:InvoiceTypeCode", True, "name", Invoice.InvoiceTypeCodeName)
        outerXml.UpdateChildContent("cbc:InvoiceTypeCode", Invoice.InvoiceTypeCode)
        outerXml.UpdateChildContent("cbc:DocumentCurrencyCode", Invoice.DocumentCurrencyCode)
        outerXml.UpdateChildContent("cbc:TaxCurrencyCode", Invoice.TaxCurrencyCode)

        ' The .Trim call requires BillingReferenceID not to be Nothing. For an ID of 12, the
        ' content becomes SME0001012: followed by BillIssueDate. The trailing empty string in the
        ' concatenation adds nothing.
        If Not Invoice.BillingReferenceID.Trim = "" Then
            outerXml.UpdateChildContent("cac:BillingReference|cac:InvoiceDocumentReference|cbc:ID", String.Concat("SME00010", Invoice.BillingReferenceID, ":", Invoice.BillIssueDate, ""))

        End If

        ' LineCountNumeric is written only when the type code is neither 381 nor 383 and the
        ' prepaid amount is zero under Val. For example, code 388 with PrepaidAmount 0.00 writes
        ' it, code 381 skips it, and code 388 with PrepaidAmount 50 skips it. Val also reads empty
        ' or non-numeric text as 0.
        If Not Invoice.InvoiceTypeCode = "381" And Not Invoice.InvoiceTypeCode = "383" And Val(Invoice.PrepaidAmount) = 0 Then
            outerXml.UpdateChildContent("cbc:LineCountNumeric", Invoice.LineCount)

        End If

        ' Three AdditionalDocumentReference siblings are created in the order ICV, PIH, QR. The
        ' first carries only a UUID; the other two carry an embedded text/plain object.
        outerXml.UpdateChildContent("cac:AdditionalDocumentReference|cbc:ID", "ICV")
        outerXml.UpdateChildContent("cac:AdditionalDocumentReference|cbc:UUID", Invoice.ICVUUID)

        outerXml.UpdateChildContent("cac:AdditionalDocumentReference#1|cbc:ID", "PIH")

        outerXml.UpdateAttrAt("cac:AdditionalDocumentReference#1|cac:Attachment|cbc:EmbeddedDocumentBinaryObject", True, "mimeCode", "text/plain")
        outerXml.UpdateChildContent("cac:AdditionalDocumentReference#1|cac:Attachment|cbc:EmbeddedDocumentBinaryObject", Invoice.PIH)  ' PIH 

        outerXml.UpdateChildContent("cac:AdditionalDocumentReference#2|cbc:ID", "QR")


        outerXml.UpdateAttrAt("cac:AdditionalDocumentReference#2|cac:Attachment|cbc:EmbeddedDocumentBinaryObject", True, "mimeCode", "text/plain")
        ' Invoice.QR is written exactly as received. GenerateSignedXML later calls fFixQR2XML on
        ' the signed file with the issue time and payable amount.
        outerXml.UpdateChildContent("cac:AdditionalDocumentReference#2|cac:Attachment|cbc:EmbeddedDocumentBinaryObject", Invoice.QR)


        ' The seller's IDTax feeds both EndpointID here and PartyTaxScheme CompanyID further down.
        outerXml.UpdateChildContent("cac:AccountingSupplierParty|cac:Party|cbc:EndpointID", Invoice.Seller.IDTax)
        outerXml.UpdateChildContent("", "")
        ' PartyIdentification is created only when NO_ID is non-empty, and its schemeID comes from
        ' typeIDName. A NO_ID of Nothing compares equal to "" and is skipped as well.
        If Invoice.Seller.NO_ID <> "" Then
            outerXml.UpdateAttrAt("cac:AccountingSupplierParty|cac:Party|cac:PartyIdentification|cbc:ID", True, "schemeID", Invoice.Seller.typeIDName)
            outerXml.UpdateChildContent("cac:AccountingSupplierParty|cac:Party|cac:PartyIdentification|cbc:ID", Invoice.Seller.NO_ID)
        End If
        outerXml.UpdateChildContent("cac:AccountingSupplierParty|cac:Party|cac:PostalAddress|cbc:StreetName", Invoice.Seller.Street)
        outerXml.UpdateChildContent("cac:AccountingSupplierParty|cac:Party|cac:PostalAddress|cbc:BuildingNumber", Invoice.Seller.Building)
        outerXml.UpdateChildContent("cac:AccountingSupplierParty|cac:Party|cac:PostalAddress|cbc:PlotIdentification", Invoice.Seller.PlotID)
        outerXml.UpdateChildContent("cac:AccountingSupplierParty|cac:Party|cac:PostalAddress|cbc:CitySubdivisionName", Invoice.Seller.Neighborhood)
        outerXml.UpdateChildContent("cac:AccountingSupplierParty|cac:Party|cac:PostalAddress|cbc:CityName", Invoice.Seller.City)
        outerXml.UpdateChildContent("cac:AccountingSupplierParty|cac:Party|cac:PostalAddress|cbc:PostalZone", Invoice.Seller.Zip)
        outerXml.UpdateChildContent("cac:AccountingSupplierParty|cac:Party|cac:PostalAddress|cbc:CountrySubentity", Invoice.Seller.State)
        outerXml.UpdateChildContent("cac:AccountingSupplierParty|cac:Party|cac:PostalAddress|cac:Country|cbc:IdentificationCode", Invoice.Seller.Country)


        outerXml.UpdateChildContent("cac:AccountingSupplierParty|cac:Party|cac:PartyTaxScheme|cbc:CompanyID", Invoice.Seller.IDTax)

        outerXml.UpdateChildContent("cac:AccountingSupplierParty|cac:Party|cac:PartyTaxScheme|cac:TaxScheme|cbc:ID", "VAT")

        outerXml.UpdateChildContent("cac:AccountingSupplierParty|cac:Party|cac:PartyLegalEntity|cbc:RegistrationName", Invoice.Seller.Name)


        ' The buyer's identification and address depend on the character at index 1 of
        ' InvoiceTypeCodeName. A name of 0100000 writes them; 0200000 skips them. The name must
        ' have at least two characters, or Chars throws IndexOutOfRangeException.
        If Invoice.InvoiceTypeCodeName.Chars(1) = "1"c Then
            If Invoice.Buyer.NO_ID <> "" Then
                outerXml.UpdateAttrAt("cac:AccountingCustomerParty|cac:Party|cac:PartyIdentification|cbc:ID", True, "schemeID", Invoice.Buyer.typeIDName)
                outerXml.UpdateChildContent("cac:AccountingCustomerParty|cac:Party|cac:PartyIdentification|cbc:ID", Invoice.Buyer.NO_ID)
            End If
            outerXml.UpdateChildContent("cac:AccountingCustomerParty|cac:Party|cac:PostalAddress|cbc:StreetName", Invoice.Buyer.Street)
            outerXml.UpdateChildContent("cac:AccountingCustomerParty|cac:Party|cac:PostalAddress|cbc:BuildingNumber", Invoice.Buyer.Building)
            outerXml.UpdateChildContent("cac:AccountingCustomerParty|cac:Party|cac:PostalAddress|cbc:PlotIdentification", Invoice.Buyer.PlotID)
            outerXml.UpdateChildContent("cac:AccountingCustomerParty|cac:Party|cac:PostalAddress|cbc:CitySubdivisionName", Invoice.Buyer.Neighborhood)
            outerXml.UpdateChildContent("cac:AccountingCustomerParty|cac:Party|cac:PostalAddress|cbc:CityName", Invoice.Buyer.City)
            outerXml.UpdateChildContent("cac:AccountingCustomerParty|cac:Party|cac:PostalAddress|cbc:PostalZone", Invoice.Buyer.Zip)
            outerXml.UpdateChildContent("cac:AccountingCustomerParty|cac:Party|cac:PostalAddress|cbc:CountrySubentity", Invoice.Buyer.State)
            outerXml.UpdateChildContent("cac:AccountingCustomerParty|cac:Party|cac:PostalAddress|cac:Country|cbc:IdentificationCode", Invoice.Buyer.Country)

            ' With And rather than AndAlso, both sides are evaluated. The buyer's tax ID is
            ' written only when it is non-empty and Country is exactly SA, matched
            ' case-sensitively and untrimmed, so sa omits it.
            If Not Invoice.Buyer.IDTax = "" And Invoice.Buyer.Country = "SA" Then
                outerXml.UpdateChildContent("cac:AccountingCustomerParty|cac:Party|cac:PartyTaxScheme|cbc:CompanyID", Invoice.Buyer.IDTax)


            End If
        End If


        ' This sits outside the If, so every invoice gets an AccountingCustomerParty containing a
        ' TaxScheme ID of VAT, even when the buyer's address was skipped. When CompanyID was
        ' written, this joins that existing PartyTaxScheme.
        outerXml.UpdateChildContent("cac:AccountingCustomerParty|cac:Party|cac:PartyTaxScheme|cac:TaxScheme|cbc:ID", "VAT")
        ' The buyer name is written only when it is not blank after trimming, so a name made of
        ' spaces is omitted.
        If Not Trim(Invoice.Buyer.Name) = "" Then


            outerXml.UpdateChildContent("cac:AccountingCustomerParty|cac:Party|cac:PartyLegalEntity|cbc:RegistrationName", Invoice.Buyer.Name)



        End If

        ' ActualDeliveryDate is always written, so an empty value produces an empty element.
        outerXml.UpdateChildContent("cac:Delivery|cbc:ActualDeliveryDate", Invoice.ActualDeliveryDate)
        ' LatestDeliveryDate also needs the character at index 5 of InvoiceTypeCodeName to be 1.
        ' That index is read only when the date is non-empty, and the name then needs at least six
        ' characters.
        If Not Invoice.LatestDeliveryDate = "" Then
            If Invoice.InvoiceTypeCodeName.Chars(5) = "1"c Then
                outerXml.UpdateChildContent("cac:Delivery|cbc:LatestDeliveryDate ", Invoice.LatestDeliveryDate)
            End If
        End If

        ' PaymentMeansCode is always written; InstructionNote is added only when it is not blank
        ' after trimming.
        outerXml.UpdateChildContent("cac:PaymentMeans|cbc:PaymentMeansCode", Invoice.PaymentMeansCode)
        If Not Invoice.InstructionNote.Trim = "" Then
            outerXml.UpdateChildContent("cac:PaymentMeans|cbc:InstructionNote", Invoice.InstructionNote)

        End If


        ' Invoice(count) reads clsInvoice's default indexed property. The element index in the
        ' path is count itself, unlike the separate counters used in the later loops. With
        ' AllowanceChargeCount 2, count runs 0 and 1 and targets AllowanceCharge[0] and
        ' AllowanceCharge[1]. An entry whose amount is not above zero is skipped entirely.
        If Invoice.AllowanceChargeCount > 0 Then
            For count = 0 To Invoice.AllowanceChargeCount - 1
                If Convert.ToDouble(Invoice(count).AllowanceTotalAmount) > 0 Then
                    outerXml.UpdateChildContent(String.Format("cac:AllowanceCharge[{0}]|cbc:ChargeIndicator", count), Invoice(count).ChargeIndicator)
                    outerXml.UpdateChildContent(String.Format("cac:AllowanceCharge[{0}]|cbc:AllowanceChargeReason", count), Invoice(count).AllowanceChargeReason)

                    outerXml.UpdateAttrAt(String.Format("cac:AllowanceCharge[{0}]|cbc:Amount", count), True, "currencyID", Invoice.DocumentCurrencyCode)
                    outerXml.UpdateChildContent(String.Format("cac:AllowanceCharge[{0}]|cbc:Amount", count), Invoice(count).AllowanceTotalAmount)

                    If Not Invoice(count).TaxCategory = "" Then
                        outerXml.UpdateChildContent(String.Format("cac:AllowanceCharge[{0}]|cac:TaxCategory|cbc:ID", count), Invoice(count).TaxCategory)
                    End If
                    ' Under Val, a percent of 0.00 equals zero and is omitted, while 15 is
                    ' written.
                    If Not Val(Invoice(count).Percent) = 0 Then
                        outerXml.UpdateChildContent(String.Format("cac:AllowanceCharge[{0}]|cac:TaxCategory|cbc:Percent", count), Invoice(count).Percent)
                    End If
                    If Not Invoice(count).TaxSchemeID = "" Then
                        outerXml.UpdateChildContent(String.Format("cac:AllowanceCharge[{0}]|cac:TaxCategory|cac:TaxScheme|cbc:ID", count), Invoice(count).TaxSchemeID)
                    End If

                End If
            Next
        End If

        ' The header TaxTotal amount takes TaxCurrencyCode. In each subtotal below, TaxableAmount
        ' takes DocumentCurrencyCode and TaxAmount takes the category's TaxableAmountCry.
        outerXml.UpdateAttrAt("cac:TaxTotal|cbc:TaxAmount", True, "currencyID", Invoice.TaxCurrencyCode)
        outerXml.UpdateChildContent("cac:TaxTotal|cbc:TaxAmount", Invoice.TaxAmount)

        Dim x As Integer = 0
        ' The Double counter i indexes TaxCategoryList, and the Integer x builds the path index;
        ' both advance together. With TaxCateCount 2, i and x run 0 and 1, giving TaxSubtotal[0]
        ' and TaxSubtotal[1]. Val turns an empty or non-numeric count into 0, so the loop then
        ' runs zero times.
        For i As Double = 0 To Val(Invoice.TaxCateCount) - 1
            outerXml.UpdateAttrAt(String.Format("cac:TaxTotal|cac:TaxSubtotal[{0}]|cbc:TaxableAmount", x), True, "currencyID", Invoice.DocumentCurrencyCode)
            outerXml.UpdateChildContent(String.Format("cac:TaxTotal|cac:TaxSubtotal[{0}]|cbc:TaxableAmount", x), Invoice.TaxCategoryList(i).TaxableAmount.ToString())
            outerXml.UpdateAttrAt(String.Format("cac:TaxTotal|cac:TaxSubtotal[{0}]|cbc:TaxAmount", x), True, "currencyID", Invoice.TaxCategoryList(i).TaxableAmountCry)

            outerXml.UpdateChildContent(String.Format("cac:TaxTotal|cac:TaxSubtotal[{0}]|cbc:TaxAmount", x), Invoice.TaxCategoryList(i).TaxAmount)
            ' Category O gets schemeID and schemeAgencyID attributes on both its category ID and
            ' its TaxScheme ID and receives no exemption reason. Every other category gets no such
            ' attributes but does get the reason code and reason.
            If Invoice.TaxCategoryList(i).TaxCategory.Trim = "O" Then
                outerXml.UpdateAttrAt(String.Format("cac:TaxTotal|cac:TaxSubtotal[{0}]|cac:TaxCategory|cbc:ID", x), True, "schemeID", "UN/ECE 5305")
                outerXml.UpdateAttrAt(String.Format("cac:TaxTotal|cac:TaxSubtotal[{0}]|cac:TaxCategory|cbc:ID", x), True, "schemeAgencyID", "3")
            End If
            outerXml.UpdateChildContent(String.Format("cac:TaxTotal|cac:TaxSubtotal[{0}]|cac:TaxCategory|cbc:ID", x), Invoice.TaxCategoryList(i).TaxCategory)
            outerXml.UpdateChildContent(String.Format("cac:TaxTotal|cac:TaxSubtotal[{0}]|cac:TaxCategory|cbc:Percent", x), Invoice.TaxCategoryList(i).Percent)
            If Invoice.TaxCategoryList(i).TaxCategory.Trim = "O" Then
                outerXml.UpdateAttrAt(String.Format("cac:TaxTotal|cac:TaxSubtotal[{0}]|cac:TaxCategory|cac:TaxScheme|cbc:ID", x), True, "schemeID", "UN/ECE 5305")
                outerXml.UpdateAttrAt(String.Format("cac:TaxTotal|cac:TaxSubtotal[{0}]|cac:TaxCategory|cac:TaxScheme|cbc:ID", x), True, "schemeAgencyID", "3")
            End If
            If Invoice.TaxCategoryList(i).TaxCategory.Trim <> "O" Then
                ' Trim throws on a Nothing ReasonCode or Reason, so every category other than "O"
                ' needs both.
                outerXml.UpdateChildContent(String.Format("cac:TaxTotal|cac:TaxSubtotal[{0}]|cac:TaxCategory|cbc:TaxExemptionReasonCode", x), Invoice.TaxCategoryList(i).ReasonCode.Trim)
                outerXml.UpdateChildContent(String.Format("cac:TaxTotal|cac:TaxSubtotal[{0}]|cac:TaxCategory|cbc:TaxExemptionReason", x), Invoice.TaxCategoryList(i).Reason.Trim)

            End If
            ' For category O the TaxScheme ID element already exists from the attribute calls
            ' above, so this fills its content and keeps those attributes.
            outerXml.UpdateChildContent(String.Format("cac:TaxTotal|cac:TaxSubtotal[{0}]|cac:TaxCategory|cac:TaxScheme|cbc:ID", x), Invoice.TaxCategoryList(i).TaxSchemeID)
            x = x + 1
        Next

        outerXml.UpdateAttrAt("cac:LegalMonetaryTotal|cbc:LineExtensionAmount", True, "currencyID", Invoice.TaxCurrencyCode)
        outerXml.UpdateChildContent("cac:LegalMonetaryTotal|cbc:LineExtensionAmount", Invoice.TaxAmount)

        outerXml.UpdateAttrAt("cac:LegalMonetaryTotal|cbc:LineExtensionAmount", True, "currencyID", Invoice.DocumentCurrencyCode)
        outerXml.UpdateChildContent("cac:LegalMonetaryTotal|cbc:LineExtensionAmount", Invoice.LineExtensionAmount)

        ' From here each monetary total gets its currencyID from DocumentCurrencyCode before its
        ' content is written.
        outerXml.UpdateAttrAt("cac:LegalMonetaryTotal|cbc:TaxExclusiveAmount", True, "currencyID", Invoice.DocumentCurrencyCode)
        outerXml.UpdateChildContent("cac:LegalMonetaryTotal|cbc:TaxExclusiveAmount", Invoice.TaxExclusiveAmount)

        outerXml.UpdateAttrAt("cac:LegalMonetaryTotal|cbc:TaxInclusiveAmount", True, "currencyID", Invoice.DocumentCurrencyCode)
        outerXml.UpdateChildContent("cac:LegalMonetaryTotal|cbc:TaxInclusiveAmount", Invoice.TaxInclusiveAmount)
        outerXml.UpdateAttrAt("cac:LegalMonetaryTotal|cbc:AllowanceTotalAmount", True, "currencyID", Invoice.DocumentCurrencyCode)
        outerXml.UpdateChildContent("cac:LegalMonetaryTotal|cbc:AllowanceTotalAmount", Invoice.AllowanceTotalAmount.ToString)

        outerXml.UpdateAttrAt("cac:LegalMonetaryTotal|cbc:ChargeTotalAmount", True, "currencyID", Invoice.DocumentCurrencyCode)
        outerXml.UpdateChildContent("cac:LegalMonetaryTotal|cbc:ChargeTotalAmount", Invoice.ChargeTotalAmount)

        ' The PrepaidAmount element is created here by its attribute, before the optional
        ' PayableRoundingAmount. PrepaidAmount therefore precedes PayableRoundingAmount in the
        ' document, even though its content is written afterwards.
        outerXml.UpdateAttrAt("cac:LegalMonetaryTotal|cbc:PrepaidAmount", True, "currencyID", Invoice.DocumentCurrencyCode)
        ' PayableRoundingAmount appears only when the value is non-empty, and it gets the document
        ' currency.
        If Not Invoice.PayableRoundingAmount = "" Then
            outerXml.UpdateChildContent("cac:LegalMonetaryTotal|cbc:PayableRoundingAmount", Invoice.PayableRoundingAmount)
            outerXml.UpdateAttrAt("cac:LegalMonetaryTotal|cbc:PayableRoundingAmount", True, "currencyID", Invoice.DocumentCurrencyCode)
        End If

        outerXml.UpdateChildContent("cac:LegalMonetaryTotal|cbc:PrepaidAmount", Invoice.PrepaidAmount)
        outerXml.UpdateAttrAt("cac:LegalMonetaryTotal|cbc:PayableAmount", True, "currencyID", Invoice.DocumentCurrencyCode)
        ' The same PayableAmount is passed to fFixQR2XML after signing.
        outerXml.UpdateChildContent("cac:LegalMonetaryTotal|cbc:PayableAmount", Invoice.PayableAmount.ToString)

        Dim IL As Integer = 0
        ' A LineCount of 0 produces no lines. The Double counter indexes InvLine, while the
        ' Integer IL builds the InvoiceLine[n] path, so both count 0, 1, 2 and so on together.
        For InlineCount As Double = 0 To Invoice.LineCount - 1
            outerXml.UpdateChildContent(String.Format("cac:InvoiceLine[{0}]|cbc:ID", IL), Invoice.InvLine(InlineCount).ID)
            outerXml.UpdateAttrAt(String.Format("cac:InvoiceLine[{0}]|cbc:InvoicedQuantity", IL), True, "unitCode", Invoice.InvLine(InlineCount).Unit)

            outerXml.UpdateChildContent(String.Format("cac:InvoiceLine[{0}]|cbc:InvoicedQuantity", IL), Invoice.InvLine(InlineCount).Qty)
            outerXml.UpdateAttrAt(String.Format("cac:InvoiceLine[{0}]|cbc:LineExtensionAmount", IL), True, "currencyID", Invoice.InvLine(InlineCount).CurrID)
            outerXml.UpdateChildContent(String.Format("cac:InvoiceLine[{0}]|cbc:LineExtensionAmount", IL), Invoice.InvLine(InlineCount).total)

            ' A line with a DocID that is not blank gets a BillingReference with the referenced
            ' document's ID, UUID, date, time and a fixed DocumentType of 388.
            If Not Trim(Invoice.InvLine(InlineCount).DocID) = "" Then
                outerXml.UpdateChildContent(String.Format("cac:InvoiceLine[{0}]|cac:BillingReference|cac:InvoiceDocumentReference|cbc:ID", IL), Invoice.InvLine(InlineCount).DocID)
                outerXml.UpdateChildContent(String.Format("cac:InvoiceLine[{0}]|cac:BillingReference|cac:InvoiceDocumentReference|cbc:UUID", IL), Invoice.InvLine(InlineCount).DocUUID)
                outerXml.UpdateChildContent(String.Format("cac:InvoiceLine[{0}]|cac:BillingReference|cac:InvoiceDocumentReference|cbc:IssueDate", IL), Invoice.InvLine(InlineCount).DocIssueDate)
                outerXml.UpdateChildContent(String.Format("cac:InvoiceLine[{0}]|cac:BillingReference|cac:InvoiceDocumentReference|cbc:IssueTime", IL), Invoice.InvLine(InlineCount).DocIssueTime)
                outerXml.UpdateChildContent(String.Format("cac:InvoiceLine[{0}]|cac:BillingReference|cac:InvoiceDocumentReference|cbc:DocumentType", IL), "388")
            End If
            If Convert.ToDouble(Invoice.InvLine(InlineCount).Disc) > 0 Then
                outerXml.UpdateChildContent(String.Format("cac:InvoiceLine[{0}]|cac:AllowanceCharge|cbc:ChargeIndicator", IL), Invoice.InvLine(InlineCount).ChargeIndicator)
                outerXml.UpdateChildContent(String.Format("cac:InvoiceLine[{0}]|cac:AllowanceCharge|cbc:AllowanceChargeReason", IL), "discount")

                outerXml.UpdateAttrAt(String.Format("cac:InvoiceLine[{0}]|cac:AllowanceCharge|cbc:Amount", IL), True, "currencyID", Invoice.InvLine(InlineCount).CurrID)
                outerXml.UpdateChildContent(String.Format("cac:InvoiceLine[{0}]|cac:AllowanceCharge|cbc:Amount", IL), Invoice.InvLine(InlineCount).Disc)
            End If

            outerXml.UpdateAttrAt(String.Format("cac:InvoiceLine[{0}]|cac:TaxTotal|cbc:TaxAmount", IL), True, "currencyID", Invoice.InvLine(InlineCount).CurrID)
            outerXml.UpdateChildContent(String.Format("cac:InvoiceLine[{0}]|cac:TaxTotal|cbc:TaxAmount", IL), Invoice.InvLine(InlineCount).TaxAmount)

            outerXml.UpdateAttrAt(String.Format("cac:InvoiceLine[{0}]|cac:TaxTotal|cac:TaxSubtotal|cbc:TaxableAmount", IL), True, "currencyID", Invoice.InvLine(InlineCount).CurrID)
            ' For lines without a DocID, the taxable amount stays this value in the line currency.
            outerXml.UpdateChildContent(String.Format("cac:InvoiceLine[{0}]|cac:TaxTotal|cac:TaxSubtotal|cbc:TaxableAmount", IL), Invoice.InvLine(InlineCount).Amount)

            ' For a line with a DocID, this replaces the TaxableAmount and currency written just
            ' above with the prepaid ones. It also adds the prepaid tax amount, category, percent
            ' and scheme to the same TaxSubtotal.
            If Not Trim(Invoice.InvLine(InlineCount).DocID) = "" Then
                outerXml.UpdateAttrAt(String.Format("cac:InvoiceLine[{0}]|cac:TaxTotal|cac:TaxSubtotal|cbc:TaxableAmount", IL), True, "currencyID", Invoice.InvLine(InlineCount).PrepaidCry)
                outerXml.UpdateChildContent(String.Format("cac:InvoiceLine[{0}]|cac:TaxTotal|cac:TaxSubtotal|cbc:TaxableAmount", IL), Invoice.InvLine(InlineCount).PrepaidTaxableAmount)
                outerXml.UpdateAttrAt(String.Format("cac:InvoiceLine[{0}]|cac:TaxTotal|cac:TaxSubtotal|cbc:TaxAmount", IL), True, "currencyID", Invoice.InvLine(InlineCount).PrepaidCry)
                outerXml.UpdateChildContent(String.Format("cac:InvoiceLine[{0}]|cac:TaxTotal|cac:TaxSubtotal|cbc:TaxAmount", IL), Invoice.InvLine(InlineCount).PrepaidTaxAmount)
                outerXml.UpdateChildContent(String.Format("cac:InvoiceLine[{0}]|cac:TaxTotal|cac:TaxSubtotal|cac:TaxCategory|cbc:ID", IL), Invoice.InvLine(InlineCount).PrepaidTaxCategory)
                outerXml.UpdateChildContent(String.Format("cac:InvoiceLine[{0}]|cac:TaxTotal|cac:TaxSubtotal|cac:TaxCategory|cbc:Percent", IL), Invoice.InvLine(InlineCount).PrepaidPercent)
                outerXml.UpdateChildContent(String.Format("cac:InvoiceLine[{0}]|cac:TaxTotal|cac:TaxSubtotal|cac:TaxCategory|cac:TaxScheme|cbc:ID", IL), Invoice.InvLine(InlineCount).PrepaidTaxScheme)



            End If
            outerXml.UpdateChildContent(String.Format("cac:InvoiceLine[{0}]|cac:Item|cbc:Name", IL), Invoice.InvLine(InlineCount).itemName)

            outerXml.UpdateChildContent(String.Format("cac:InvoiceLine[{0}]|cac:Item|cac:ClassifiedTaxCategory|cbc:ID", IL), Invoice.InvLine(InlineCount).TaxCategory)

            outerXml.UpdateChildContent(String.Format("cac:InvoiceLine[{0}]|cac:Item|cac:ClassifiedTaxCategory|cbc:Percent", IL), Invoice.InvLine(InlineCount).Percent)

            ' The exemption code and reason are written only for categories S, Z and E after
            ' trimming. The line's TaxCategory must not be Nothing, or .Trim throws.
            If Invoice.InvLine(InlineCount).TaxCategory.Trim = "S" OrElse Invoice.InvLine(InlineCount).TaxCategory.Trim = "Z" OrElse Invoice.InvLine(InlineCount).TaxCategory.Trim = "E" Then
                outerXml.UpdateChildContent(String.Format("cac:InvoiceLine[{0}]|cac:Item|cac:ClassifiedTaxCategory|cbc:TaxExemptionReasonCode", IL), Invoice.InvLine(InlineCount).ReasonCode)
                outerXml.UpdateChildContent(String.Format("cac:InvoiceLine[{0}]|cac:Item|cac:ClassifiedTaxCategory|cbc:TaxExemptionReason", IL), Invoice.InvLine(InlineCount).Reason)
            End If
            outerXml.UpdateChildContent(String.Format("cac:InvoiceLine[{0}]|cac:Item|cac:ClassifiedTaxCategory|cac:TaxScheme|cbc:ID", IL), Invoice.InvLine(InlineCount).TaxSchemeID)


            ' Price is created last, so it is the final child of each InvoiceLine.
            outerXml.UpdateAttrAt(String.Format("cac:InvoiceLine[{0}]|cac:Price|cbc:PriceAmount", IL), True, "currencyID", Invoice.InvLine(InlineCount).CurrID)
            outerXml.UpdateChildContent(String.Format("cac:InvoiceLine[{0}]|cac:Price|cbc:PriceAmount", IL), Invoice.InvLine(InlineCount).Price)
            IL = IL + 1

        Next

        ' The tree is serialized into a new StringBuilder. Debug.WriteLine is compiled only into
        ' debug builds, where it sends the whole unsigned XML to the trace listeners. The returned
        ' builder is what GenerateSignedXML writes to DocSingedPath.
        outerSb = New Chilkat.StringBuilder()
        outerXml.GetXmlSb(outerSb)
        System.Diagnostics.Debug.WriteLine(outerSb.GetAsString())
        Return outerSb

    End Function


End Class
