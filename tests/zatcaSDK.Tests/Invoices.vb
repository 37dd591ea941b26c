Imports System.Xml
Imports zatcaSDK

''' <summary>Invoices as the accounting program fills them, and readers for what comes out.</summary>
Public Module Invoices
    ''' <summary>
    ''' A fixed seller whose tax number is the one the fixture onboards.
    ''' </summary>
    Public Function Seller() As clsSeller
        Return New clsSeller With {.Name = "Maximum Speed Tech Supply LTD", .IDTax = Onboarded.VAT, .NO_ID = "1010010000", .typeIDName = "CRN",
            .Street = "Prince Sultan", .Building = "2322", .PlotID = "2223", .Neighborhood = "Al-Murabba", .City = "Riyadh", .Zip = "23333", .State = "Riyadh", .Country = "SA"}
    End Function

    Public Function Buyer() As clsBuyer
        Return New clsBuyer With {.Name = "Fatoora Samples LTD", .IDTax = "399999999800003", .NO_ID = "7001234567", .typeIDName = "NAT", .typeID = "NAT",
            .Street = "Salah Al-Din", .Building = "1111", .PlotID = "1234", .Neighborhood = "Al-Murooj", .City = "Riyadh", .Zip = "12222", .State = "Riyadh", .Country = "SA"}
    End Function

    ''' <summary>
    ''' Amount is total plus tax, formatted to two decimals: 900.00 + 135.00 gives "1035.00". Only
    ''' category Z gets the export exemption code and reason.
    ''' </summary>
    Public Function ItemLine(ByVal id As String, ByVal name As String, ByVal qty As String, ByVal price As String, ByVal disc As String, ByVal total As String, ByVal tax As String, ByVal category As String, ByVal percent As String) As clsInvLine
        Return New clsInvLine With {.ID = id, .itemName = name, .Qty = qty, .Unit = "PCE", .Price = price, .Disc = disc, .ChargeIndicator = "false", .total = total,
            .TaxAmount = tax, .Amount = Format(Val(total) + Val(tax), "0.00"), .CurrID = "SAR", .TaxCategory = category, .Percent = percent, .TaxSchemeID = "VAT",
            .ReasonCode = If(category = "Z", "VATEX-SA-32", ""), .Reason = If(category = "Z", "Export of goods", "")}
    End Function

    ''' <summary>
    ''' Follows the same Z rule as ItemLine; every other code gets empty reason fields.
    ''' </summary>
    Public Function Category(ByVal code As String, ByVal percent As String, ByVal taxable As String, ByVal tax As String) As clsTaxCategory
        Return New clsTaxCategory With {.TaxCategory = code, .Percent = percent, .TaxableAmount = taxable, .TaxableAmountCry = "SAR", .TaxAmount = tax,
            .TaxSchemeID = "VAT", .ReasonCode = If(code = "Z", "VATEX-SA-32", ""), .Reason = If(code = "Z", "Export of goods", "")}
    End Function

    ''' <summary>A standard invoice with a discounted line and two tax categories (S 15%, Z 0%).</summary>
    Public Function Standard(Optional ByVal no As String = "100") As clsInvoice
        ' Net 910.00 is 900.00 + 10.00. Tax 135.00 is 15% of the Laptop's 900.00, and the Bread
        ' line is zero-rated.
        Dim inv = Header(no, "0100000")
        inv.LineCount = "2"
        inv.InvLine(0) = ItemLine("1", "Laptop", "1", "1000.00", "100.00", "900.00", "135.00", "S", "15.00")
        inv.InvLine(1) = ItemLine("2", "Bread", "2", "5.00", "0", "10.00", "0.00", "Z", "0.00")
        inv.TaxCateCount = "2"
        inv.TaxCategoryList(0) = Category("S", "15.00", "900.00", "135.00")
        inv.TaxCategoryList(1) = Category("Z", "0.00", "10.00", "0.00")
        Totals(inv, "910.00", "135.00")
        Return inv
    End Function

    ''' <summary>A simplified invoice with one line.</summary>
    Public Function Simplified(Optional ByVal no As String = "200") As clsInvoice
        Dim inv = Header(no, "0200000")
        inv.LineCount = "1"
        ' 4 × 10.00 gives 40.00 plus 6.00 tax, so the payable amount is 46.00, the figure
        ' SendingTests alters to break the hash.
        inv.InvLine(0) = ItemLine("1", "Coffee", "4", "10.00", "0", "40.00", "6.00", "S", "15.00")
        inv.TaxCateCount = "1"
        inv.TaxCategoryList(0) = Category("S", "15.00", "40.00", "6.00")
        Totals(inv, "40.00", "6.00")
        Return inv
    End Function

    ''' <summary>
    ''' Each call draws a new UUID, so built invoices never share one. ID is "SME" plus no, and
    ''' typeName goes into InvoiceTypeCodeName.
    ''' </summary>
    Private Function Header(ByVal no As String, ByVal typeName As String) As clsInvoice
        Return New clsInvoice With {.ID = "SME" & no, .No = no, .UUID = Guid.NewGuid().ToString(), .IssueDate = "2026-12-15", .IssueTime = "10:30:00",
            .InvoiceTypeCodeName = typeName, .InvoiceTypeCode = "388", .DocumentCurrencyCode = "SAR", .TaxCurrencyCode = "SAR", .ICVUUID = "10",
            .PIH = "NWZlY2ViNjZmZmM4NmYzOGQ5NTI3ODZjNmQ2OTZjNzljMmRiYzIzOWRkNGU5MWI0NjcyOWQ3M2EyN2ZiNTdlOQ==", .ActualDeliveryDate = "2026-12-15",
            .PaymentMeansCode = "10", .ChargeTotalAmount = "0.00", .AllowanceTotalAmount = "0.00", .PrepaidAmount = "0", .Seller = Seller(), .Buyer = Buyer()}
    End Function

    ''' <summary>
    ''' Sets every total from one net and one tax figure. Inclusive and payable are both net plus
    ''' tax, formatted to two decimals.
    ''' </summary>
    Private Sub Totals(ByVal inv As clsInvoice, ByVal net As String, ByVal tax As String)
        inv.TaxAmount = tax
        inv.TaxAmountCry = "SAR"
        inv.LineExtensionAmount = net
        inv.TaxExclusiveAmount = net
        ' Val always reads "." as the decimal separator, whatever the culture.
        inv.TaxInclusiveAmount = Format(Val(net) + Val(tax), "0.00")
        inv.PayableAmount = inv.TaxInclusiveAmount
    End Sub


    Public Function Read(ByVal xml As String) As XmlDocument
        ' Whitespace is kept so that texts and signed content read back exactly as written.
        Dim doc As New XmlDocument With {.PreserveWhitespace = True}
        doc.LoadXml(xml)
        Return doc
    End Function

    ''' <summary>The text at an XPath under the root, or Nothing.</summary>
    Public Function At(ByVal doc As XmlDocument, ByVal xpath As String) As String
        ' GetNsMgr supplies the prefixes used in these paths. A missing node gives Nothing, which
        ' tests check with Assert.Null.
        Dim node = doc.DocumentElement.SelectSingleNode(xpath, GetNsMgr(doc))
        Return node?.InnerText
    End Function

    ''' <summary>The QR's TLV values as text (element 8, the key, as base64).</summary>
    Public Function QRValues(ByVal base64 As String) As List(Of String)
        ' Each entry is a tag byte, a length byte and then the value. The length fits in one byte,
        ' so a value is at most 255 bytes.
        Dim bytes = Convert.FromBase64String(base64)
        Dim values As New List(Of String)
        Dim i = 0
        While i < bytes.Length
            Dim length = bytes(i + 1)
            Dim value = bytes.Skip(i + 2).Take(length).ToArray()
            ' Tag 8 holds binary key bytes and is kept as base64; the other tags are read as UTF-8
            ' text.
            values.Add(If(bytes(i) = 8, Convert.ToBase64String(value), Text.Encoding.UTF8.GetString(value)))
            ' For example, bytes 1, 3, a, b, c give "abc" and move i from 0 to 5. A lone trailing
            ' tag byte makes bytes(i + 1) throw.
            i += 2 + length
        End While
        Return values
    End Function
End Module
