' Plays the accounting program's part: it loads the library through CreateObject, as that
' program does through COM, signs and sends one invoice, or opens the certificates dialog.
'   Example <certFolder> <VAT> <licenceKey> <database> invoice <no> <typeName> <buyerName> <buyerVAT> <item:qty:price[:discount[:percent]]>...
'   Example <certFolder> <VAT> <licenceKey> <database> dialog
Module Program
    Sub Main(ByVal args As String())
        ' Invoice mode needs at least ten arguments: the four settings, the word invoice, the
        ' number, the type name, the buyer name, the buyer VAT and at least one item. Dialog mode
        ' needs only five. Usage errors exit with code 2.
        If args.Length < 5 OrElse (args(4) = "invoice" And args.Length < 10) Then
            Console.WriteLine("Example <certFolder> <VAT> <licenceKey> <database> invoice <no> <typeName> <buyerName> <buyerVAT> <item:qty:price[:discount[:percent]]>...")
            Console.WriteLine("Example <certFolder> <VAT> <licenceKey> <database> dialog")
            Environment.Exit(2)
        End If
        Dim vat = args(1)
        ' CreateObject returns Object, so this call and every later member call on the library and
        ' ADO objects is late bound and resolved by name at run time.
        Dim bill = CreateObject("zatcaSDK.ComClassBILL")
        ' The certificate folder is set through a property indexed by the seller's VAT number, the
        ' same VAT that NewInvoice later writes into the seller.
        bill.setCertFolderPathe(vat) = args(0)
        bill.setPlatformType2(1) ' cPlatformType.Core
        bill.setScert(args(2))
        bill.AutoXMLSending = True
        Dim db = CreateObject("ADODB.Connection")
        db.Open("Data Source=" & args(3))
        Try
            db.Execute(IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "tblInvoices.sql")))
        Catch ex As Exception ' the table is there already
        End Try
        bill.setDBConn = db

        If args(4) = "dialog" Then
            bill.GenCSR(CreateObject("zatcaSDK.clsCSR"))
            Return
        End If

        Dim no = args(5)
        Dim inv = NewInvoice(bill, vat, no, args(6), args(7), args(8), args.Skip(9).ToArray())
        Dim cmd = CreateObject("ADODB.Command")
        cmd.ActiveConnection = db
        ' insert or ignore keeps any existing row with this ID, so a rerun with the same number
        ' neither fails nor adds a second row. The parameter is adVarChar (200), input (1), up to
        ' 50 characters, and it fills the single ? placeholder.
        cmd.CommandText = "insert or ignore into tblInvoices (ID) values (?)"
        cmd.Parameters.Append(cmd.CreateParameter("ID", 200, 1, 50, no))
        cmd.Execute()

        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "invoice-" & no & ".xml")
        Dim model = bill.GenerateSignedXML(inv, "", path)
        Console.WriteLine("Signed invoice: " & path)
        Console.WriteLine("uuid:        " & model.uuid)
        Console.WriteLine("invoiceHash: " & model.invoiceHash)
        Console.WriteLine("QR:          " & model.QR)
        Console.WriteLine("invoice:     " & Len(model.invoice) & " base64 characters")
        ' Both statements after Then belong to the single-line If, so the program exits with code
        ' 1 only when no invoice text came back.
        If model.invoice = "" Then Console.WriteLine("error:       " & model.ErrorMessage) : Environment.Exit(1)

        ' SendInv gets the same path that GenerateSignedXML was given. A Nothing result is
        ' reported as a licence refusal and does not stop the program.
        Dim result = bill.SendInv(path, "en")
        If result Is Nothing Then
            Console.WriteLine("SendInv: refused (licence)")
        Else
            Console.WriteLine("SendInv: status " & result.validationResults.status & ", reporting " & result.reportingStatus & ", clearance " & result.clearanceStatus)
            For Each m In result.validationResults.errorMessages
                Console.WriteLine("  " & m.code & ": " & m.message)
            Next
        End If

        If Left(args(6), 2) = "01" Then ' a standard invoice is also queued and sent on its own
            Dim select1 = CreateObject("ADODB.Command")
            select1.ActiveConnection = db
            select1.CommandText = "select updated, StatusCode, XmlStat from tblInvoices where ID = ?"
            select1.Parameters.Append(select1.CreateParameter("ID", 200, 1, 50, no))
            Dim row = select1.Execute()
            ' The loop polls at most 50 times, 200 ms apart, which is about 10 seconds, until
            ' updated is filled. If it never is, the line below prints (none) for the empty
            ' fields.
            For i = 1 To 50
                If Not IsDBNull(row.Fields("updated").Value) Then Exit For
                Threading.Thread.Sleep(200)
                row = select1.Execute()
            Next
            Console.WriteLine("tblInvoices " & no & ": updated " & Str(row.Fields("updated").Value) & ", StatusCode " & Str(row.Fields("StatusCode").Value) & ", XmlStat " & Str(row.Fields("XmlStat").Value))
        End If
        Dim queue = bill.GetTblXmlSending()
        Console.WriteLine("sending queue: " & queue.RecordCount & " invoice(s)")
        Environment.Exit(0)
    End Sub

    ''' <summary>
    ''' Inside this module the name Str resolves to this function rather than the Visual Basic Str,
    ''' so a DBNull field prints as (none).
    ''' </summary>
    Private Function Str(ByVal value As Object) As String
        Return If(IsDBNull(value), "(none)", CStr(value))
    End Function

    ''' <summary>The invoice from the arguments; lines are grouped by VAT percent into tax categories.</summary>
    Private Function NewInvoice(ByVal bill As Object, ByVal vat As String, ByVal no As String, ByVal typeName As String, ByVal buyerName As String, ByVal buyerVat As String, ByVal items As String()) As Object
        Dim seller = CreateObject("zatcaSDK.clsSeller")
        seller.Name = bill.GetOrganizationName()
        seller.IDTax = vat
        seller.NO_ID = "1010010000" : seller.typeIDName = "CRN"
        seller.Street = "Prince Sultan" : seller.Building = "2322" : seller.PlotID = "2223" : seller.Neighborhood = "Al-Murabba"
        seller.City = "Riyadh" : seller.Zip = "23333" : seller.State = "Riyadh" : seller.Country = "SA"
        Dim buyer = CreateObject("zatcaSDK.clsBuyer")
        buyer.Name = buyerName
        buyer.IDTax = buyerVat
        buyer.NO_ID = "7001234567" : buyer.typeIDName = "NAT" : buyer.typeID = "NAT"
        buyer.Street = "Salah Al-Din" : buyer.Building = "1111" : buyer.PlotID = "1234" : buyer.Neighborhood = "Al-Murooj"
        buyer.City = "Riyadh" : buyer.Zip = "12222" : buyer.State = "Riyadh" : buyer.Country = "SA"

        Dim inv = CreateObject("zatcaSDK.clsInvoice")
        inv.ID = "SME" & no : inv.No = no : inv.UUID = Guid.NewGuid().ToString() : inv.ICVUUID = no
        inv.IssueDate = Format(Now, "yyyy-MM-dd") : inv.IssueTime = Format(Now, "HH:mm:ss") : inv.ActualDeliveryDate = inv.IssueDate
        inv.InvoiceTypeCodeName = typeName : inv.InvoiceTypeCode = "388"
        inv.DocumentCurrencyCode = "SAR" : inv.TaxCurrencyCode = "SAR" : inv.TaxAmountCry = "SAR" : inv.PaymentMeansCode = "10"
        inv.PIH = "NWZlY2ViNjZmZmM4NmYzOGQ5NTI3ODZjNmQ2OTZjNzljMmRiYzIzOWRkNGU5MWI0NjcyOWQ3M2EyN2ZiNTdlOQ=="
        inv.Seller = seller
        inv.Buyer = buyer

        ' Both maps are keyed by VAT percent. Because they are sorted, the categories come out in
        ' ascending percent order, so a 0% category is written before the 15% one.
        Dim net As New SortedDictionary(Of Double, Double)
        Dim tax As New SortedDictionary(Of Double, Double)
        inv.LineCount = CStr(items.Length)
        For i = 0 To items.Length - 1
            Dim f = items(i).Split(":"c)
            ' For the item pen:2:10:1 the discount is 1 and, with no fifth field, the percent is
            ' 15. Val reads a non-numeric field as 0.
            Dim disc = If(f.Length > 3, Val(f(3)), 0)
            Dim percent = If(f.Length > 4, Val(f(4)), 15)
            ' For pen:2:10:1 the total is 2 × 10 − 1 = 19 and the line tax is 2.85, so the line
            ' amount is 21.85.
            Dim total = Val(f(1)) * Val(f(2)) - disc
            Dim lineTax = Math.Round(total * percent / 100, 2)
            ' Each percent collects the unrounded net totals and the already rounded line taxes,
            ' so a category's tax equals the sum of its lines' taxes.
            net(percent) = If(net.ContainsKey(percent), net(percent), 0) + total
            tax(percent) = If(tax.ContainsKey(percent), tax(percent), 0) + lineTax
            Dim line = CreateObject("zatcaSDK.clsInvLine")
            line.ID = CStr(i + 1) : line.itemName = f(0) : line.Qty = f(1) : line.Unit = "PCE" : line.Price = Format(Val(f(2)), "0.00")
            line.Disc = Format(disc, "0.00") : line.ChargeIndicator = "false" : line.CurrID = "SAR" : line.TaxSchemeID = "VAT"
            line.total = Format(total, "0.00") : line.TaxAmount = Format(lineTax, "0.00") : line.Amount = Format(total + lineTax, "0.00")
            line.TaxCategory = Category(percent) : line.Percent = Format(percent, "0.00")
            ' A line at zero percent is category Z and carries the export exemption reason. Any
            ' other percent is S with no reason.
            If percent = 0 Then line.ReasonCode = "VATEX-SA-32" : line.Reason = "Export of goods"
            inv.InvLine(i) = line
        Next
        ' There is one category per distinct percent. The items pen:2:10:1 and box:1:50:0:0 give
        ' two: index 0 is the 0% category (net 50, tax 0) and index 1 is the 15% one (net 19, tax
        ' 2.85).
        inv.TaxCateCount = CStr(net.Count)
        Dim k = 0
        For Each percent In net.Keys
            Dim cat = CreateObject("zatcaSDK.clsTaxCategory")
            cat.TaxCategory = Category(percent) : cat.Percent = Format(percent, "0.00") : cat.TaxSchemeID = "VAT"
            cat.TaxableAmount = Format(net(percent), "0.00") : cat.TaxableAmountCry = "SAR" : cat.TaxAmount = Format(tax(percent), "0.00")
            If percent = 0 Then cat.ReasonCode = "VATEX-SA-32" : cat.Reason = "Export of goods"
            inv.TaxCategoryList(k) = cat
            k += 1
        Next
        ' For those two items the net total is 69 and the tax is 2.85, so TaxInclusiveAmount and
        ' PayableAmount are 71.85.
        Dim netTotal = net.Values.Sum()
        Dim taxTotal = tax.Values.Sum()
        inv.TaxAmount = Format(taxTotal, "0.00")
        inv.LineExtensionAmount = Format(netTotal, "0.00") : inv.TaxExclusiveAmount = inv.LineExtensionAmount
        inv.TaxInclusiveAmount = Format(netTotal + taxTotal, "0.00") : inv.PayableAmount = inv.TaxInclusiveAmount
        ' Allowances stay 0.00 because each line's discount has already been taken off its total.
        inv.AllowanceTotalAmount = "0.00" : inv.ChargeTotalAmount = "0.00" : inv.PrepaidAmount = "0"
        Return inv
    End Function

    Private Function Category(ByVal percent As Double) As String
        Return If(percent = 0, "Z", "S")
    End Function
End Module
