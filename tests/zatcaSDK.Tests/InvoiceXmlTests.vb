Imports System.Xml
Imports zatcaSDK

<Collection("zatca")>
Public Class InvoiceXmlTests
    Private ReadOnly env As Onboarded

    Public Sub New(ByVal env As Onboarded)
        Me.env = env
    End Sub

    ''' <summary>
    ''' Builds the invoice with the writer that takes an output path in the fixture folder, then
    ''' parses the returned text.
    ''' </summary>
    Private Function Xml(ByVal inv As clsInvoice) As XmlDocument
        Return Read(env.Bill.CreateXMLInv(inv, IO.Path.Combine(env.Folder, "unsigned.xml")))
    End Function

    ''' <summary>
    ''' Checks the values, the order of the root children and the repeated elements of an unsigned
    ''' standard invoice.
    ''' </summary>
    <Fact>
    Public Sub InvoiceXmlNestsTheValuesInPathOrder()
        Dim inv = Standard()
        Dim doc = Xml(inv)

        Assert.Equal("urn:oasis:names:specification:ubl:schema:xsd:Invoice-2", doc.DocumentElement.NamespaceURI)
        Assert.Equal(inv.UUID, At(doc, "cbc:UUID"))
        Assert.Equal("2026-12-15", At(doc, "cbc:IssueDate"))
        Assert.Equal("10:30:00", At(doc, "cbc:IssueTime"))
        Assert.Equal("388", At(doc, "cbc:InvoiceTypeCode"))
        Assert.Equal("2", At(doc, "cbc:LineCountNumeric"))
        Assert.Equal(Onboarded.VAT, At(doc, "cac:AccountingSupplierParty/cac:Party/cbc:EndpointID"))
        ' Before signing, the signature block already exists with an empty SignatureValue.
        Assert.Equal("", At(doc, "ext:UBLExtensions/ext:UBLExtension/ext:ExtensionContent/*/*/ds:Signature/ds:SignatureValue"))
        Dim order = doc.DocumentElement.ChildNodes.OfType(Of XmlElement)().Select(Function(e) e.Name).ToList()
        ' UBL requires this element order; only the first ten root children are compared.
        Assert.Equal({"ext:UBLExtensions", "cbc:ID", "cbc:ProfileID", "cbc:UUID", "cbc:IssueDate", "cbc:IssueTime", "cbc:InvoiceTypeCode", "cbc:DocumentCurrencyCode", "cbc:TaxCurrencyCode", "cbc:LineCountNumeric"}, order.Take(10))
        ' Three AdditionalDocumentReference elements sit at root level.
        Assert.Equal(3, order.Where(Function(n) n = "cac:AdditionalDocumentReference").Count())
        Assert.Equal("SAR", doc.DocumentElement.SelectSingleNode("cac:LegalMonetaryTotal/cbc:PayableAmount/@currencyID", GetNsMgr(doc)).Value)
        ' Line names come out in InvLine order.
        Assert.Equal({"Laptop", "Bread"}, doc.DocumentElement.SelectNodes("cac:InvoiceLine/cac:Item/cbc:Name", GetNsMgr(doc)).OfType(Of XmlNode).Select(Function(n) n.InnerText))
    End Sub

    ''' <summary>
    ''' InvoiceTypeCodeName decides how much of the buyer is written. A standard invoice ("0100000")
    ''' gets the address and tax ID, while a simplified one ("0200000") keeps only the tax scheme.
    ''' </summary>
    <Fact>
    Public Sub BuyerDetailsFollowTheTypeName()
        Dim standardDoc = Xml(Standard())
        Dim simplifiedDoc = Xml(Simplified())

        Assert.Equal("Salah Al-Din", At(standardDoc, "cac:AccountingCustomerParty/cac:Party/cac:PostalAddress/cbc:StreetName"))
        Assert.Equal("399999999800003", At(standardDoc, "cac:AccountingCustomerParty/cac:Party/cac:PartyTaxScheme/cbc:CompanyID"))
        Assert.Null(At(simplifiedDoc, "cac:AccountingCustomerParty/cac:Party/cac:PostalAddress"))
        Assert.Null(At(simplifiedDoc, "cac:AccountingCustomerParty/cac:Party/cac:PartyIdentification"))
        Assert.Equal("VAT", At(simplifiedDoc, "cac:AccountingCustomerParty/cac:Party/cac:PartyTaxScheme/cac:TaxScheme/cbc:ID"))
    End Sub

    <Fact>
    Public Sub LineDiscountAndPrepaidLineGetTheirElements()
        Dim inv = Standard()
        ' InvLine(1) is the Bread line, which has no discount. These fields make it settle an
        ' earlier prepaid document.
        With inv.InvLine(1)
            .DocID = "SME050"
            .DocUUID = "uuid-50"
            .DocIssueDate = "2026-11-01"
            .DocIssueTime = "09:00:00"
            .PrepaidTaxableAmount = "50.00"
            .PrepaidTaxAmount = "7.50"
            .PrepaidTaxCategory = "S"
            .PrepaidPercent = "15.00"
            .PrepaidTaxScheme = "VAT"
            .PrepaidCry = "SAR"
        End With
        Dim doc = Xml(inv)

        ' The Laptop line's Disc of 100.00 becomes a line AllowanceCharge with reason "discount".
        ' Bread's Disc of "0" writes no AllowanceCharge at all.
        Assert.Equal("100.00", At(doc, "cac:InvoiceLine[1]/cac:AllowanceCharge/cbc:Amount"))
        Assert.Equal("discount", At(doc, "cac:InvoiceLine[1]/cac:AllowanceCharge/cbc:AllowanceChargeReason"))
        Assert.Null(At(doc, "cac:InvoiceLine[2]/cac:AllowanceCharge"))
        Assert.Null(At(doc, "cac:InvoiceLine[1]/cac:BillingReference"))
        Assert.Equal("SME050", At(doc, "cac:InvoiceLine[2]/cac:BillingReference/cac:InvoiceDocumentReference/cbc:ID"))
        ' DocumentType comes out as 388, the same code as the invoice's type.
        Assert.Equal("388", At(doc, "cac:InvoiceLine[2]/cac:BillingReference/cac:InvoiceDocumentReference/cbc:DocumentType"))
        ' The prepaid amounts fill the second line's tax subtotal.
        Assert.Equal("50.00", At(doc, "cac:InvoiceLine[2]/cac:TaxTotal/cac:TaxSubtotal/cbc:TaxableAmount"))
        Assert.Equal("7.50", At(doc, "cac:InvoiceLine[2]/cac:TaxTotal/cac:TaxSubtotal/cbc:TaxAmount"))
    End Sub

    <Fact>
    Public Sub TaxCategoryOAndBillingReferenceGetTheirElements()
        Dim inv = Simplified()
        ' Category leaves ReasonCode empty for any code other than Z, so category O gets no
        ' exemption reason code element.
        inv.TaxCategoryList(0) = Category("O", "0.00", "40.00", "0.00")
        inv.BillingReferenceID = "7"
        inv.BillIssueDate = "2026-12-01"
        Dim doc = Xml(inv)

        Dim id = doc.DocumentElement.SelectSingleNode("cac:TaxTotal/cac:TaxSubtotal/cac:TaxCategory/cbc:ID", GetNsMgr(doc))
        ' The category ID carries the UN/ECE 5305 scheme attributes.
        Assert.Equal("UN/ECE 5305", id.Attributes("schemeID").Value)
        Assert.Equal("3", id.Attributes("schemeAgencyID").Value)
        Assert.Null(At(doc, "cac:TaxTotal/cac:TaxSubtotal/cac:TaxCategory/cbc:TaxExemptionReasonCode"))
        ' The ID joins an expanded form of BillingReferenceID and BillIssueDate with a colon. With
        ' no BillingReferenceID set, the whole element is left out.
        Assert.Equal("SME000107:2026-12-01", At(doc, "cac:BillingReference/cac:InvoiceDocumentReference/cbc:ID"))
        Assert.Null(At(Xml(Simplified()), "cac:BillingReference"))
    End Sub

    ''' <summary>
    ''' CreateXMLInv without a path fills the bundled template instead, and its output differs in
    ''' places from the path-based writer.
    ''' </summary>
    <Fact>
    Public Sub TemplateInvoiceGetsTheValues()
        Dim inv = Standard()
        ' The XML declaration is stripped from the text before parsing.
        Dim doc = Read(env.Bill.CreateXMLInv(inv).Replace("<?xml version=""1.0"" encoding=""UTF-8""?>", ""))

        Assert.Equal(inv.UUID, At(doc, "cbc:UUID"))
        ' cbc:ID here is the short No, not the "SME"-prefixed ID.
        Assert.Equal("100", At(doc, "cbc:ID"))
        ' The template writes one TaxSubtotal per tax category, and the second is Z with its
        ' exemption reason.
        Assert.Equal(2, doc.DocumentElement.SelectNodes("cac:TaxTotal/cac:TaxSubtotal", GetNsMgr(doc)).Count)
        Assert.Equal("Export of goods", At(doc, "cac:TaxTotal/cac:TaxSubtotal[2]/cac:TaxCategory/cbc:TaxExemptionReason"))
        Assert.Equal({"Laptop", "Bread"}, doc.DocumentElement.SelectNodes("cac:InvoiceLine/cac:Item/cbc:Name", GetNsMgr(doc)).OfType(Of XmlNode).Select(Function(n) n.InnerText))
        ' In this output the discount sits under Price, not directly under the line.
        Assert.Equal("100.00", At(doc, "cac:InvoiceLine[1]/cac:Price/cac:AllowanceCharge/cbc:Amount"))
        Assert.Equal("Fatoora Samples LTD", At(doc, "cac:AccountingCustomerParty/cac:Party/cac:PartyLegalEntity/cbc:RegistrationName"))
        ' 910.00 net plus 135.00 tax gives 1045, written with five decimals.
        Assert.Equal("1045.00000", At(doc, "cac:LegalMonetaryTotal/cbc:PayableAmount"))
        ' The filled template is also saved under UBL2.1/xml beneath the current folder.
        Assert.Contains(inv.UUID, File.ReadAllText("UBL2.1/xml/Standard_InvoiceActual.xml"))

        inv.InvoiceTypeCode = "510"
        ' Type code 510 is written as 383 in the template output.
        Assert.Equal("383", At(Read(env.Bill.CreateXMLInv(inv).Replace("<?xml version=""1.0"" encoding=""UTF-8""?>", "")), "cbc:InvoiceTypeCode"))
    End Sub
End Class
