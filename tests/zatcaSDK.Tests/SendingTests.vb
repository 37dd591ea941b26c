Imports Newtonsoft.Json
Imports zatcaSDK

<Collection("zatca")>
Public Class SendingTests
    Private ReadOnly env As Onboarded

    Public Sub New(ByVal env As Onboarded)
        Me.env = env
    End Sub

    ''' <summary>
    ''' GenerateSignedXML writes the signed invoice to send-&lt;No&gt;.xml in the fixture folder,
    ''' and forCompliance is passed straight through.
    ''' </summary>
    Private Function Signed(ByVal inv As clsInvoice, Optional ByVal forCompliance As Boolean = False) As String
        Dim path = IO.Path.Combine(env.Folder, "send-" & inv.No & ".xml")
        env.Bill.GenerateSignedXML(inv, "", path, forCompliance)
        Return path
    End Function

    ''' <summary>
    ''' 46.00 appears in a Simplified invoice's totals. Changing it after signing leaves the stored
    ''' invoice hash stale.
    ''' </summary>
    Private Shared Sub ChangeAmount(ByVal path As String)
        File.WriteAllText(path, File.ReadAllText(path).Replace(">46.00<", ">4.60<"))
    End Sub

    ''' <summary>
    ''' Reports a signed simplified invoice. It then sends one that was changed after signing and
    ''' expects it refused with invalid-invoice-hash.
    ''' </summary>
    <Fact>
    Public Sub SendInvReportsASignedInvoiceAndRefusesAChangedOne()
        Dim result = env.Bill.SendInv(Signed(Simplified("400")), "en")
        Assert.Equal("REPORTED", result.reportingStatus)
        Assert.Equal("PASS", result.validationResults.status)
        ' A simplified invoice comes back with sub type 02 and type 388.
        Assert.Equal("02", result.subType)
        Assert.Equal("388", result.invoiceType)

        Dim path = Signed(Simplified("401"))
        ChangeAmount(path)
        Dim refused = env.Bill.SendInv(path, "ar")
        Assert.Equal("NOT_REPORTED", refused.reportingStatus)
        Assert.Contains(refused.validationResults.errorMessages, Function(m) m.code = "invalid-invoice-hash")
    End Sub

    <Fact>
    Public Sub GatewayCallsClearReportAndCheckCompliance()
        Dim sdk As New ZATCASDK()
        ' The model holds the invoice, its hash and its UUID, all read from the signed file.
        Dim model = env.Bill.GetInvoiceModel(Signed(Standard("402")))
        Dim request = JsonConvert.SerializeObject(New InvoiceModelRq With {.invoice = model.invoice, .invoiceHash = model.invoiceHash, .uuid = model.uuid})

        ' Clearance returns the invoice it accepted, which here equals the one sent.
        Dim cleared = sdk.CallClearnaceInvoices(Clearance_Status.Enabled, AcceptJLanguage.English, request)
        Assert.Equal("CLEARED", cleared.clearanceStatus)
        Assert.Equal(model.invoice, cleared.clearedInvoice)
        ' The same request is also accepted for reporting when clearance is disabled.
        Assert.Equal("REPORTED", sdk.CallReportingInvoices(Clearance_Status.Disabled, AcceptJLanguage.English, request).reportingStatus)
        ' This copy is signed with forCompliance set. A UUID that doesn't match the invoice gives
        ' ERROR.
        Dim compliance = env.Bill.GetInvoiceModel(Signed(Standard("403"), True))
        Dim checkedModel = sdk.CallComplianceInvoices(AcceptJLanguage.Arabic, JsonConvert.SerializeObject(New InvoiceModelRq With {.invoice = compliance.invoice, .invoiceHash = compliance.invoiceHash, .uuid = compliance.uuid}))
        Assert.Equal("PASS", checkedModel.validationResults.status)
        Dim otherUuid = sdk.CallComplianceInvoices(AcceptJLanguage.Arabic, JsonConvert.SerializeObject(New InvoiceModelRq With {.invoice = compliance.invoice, .invoiceHash = compliance.invoiceHash, .uuid = "other"}))
        Assert.Equal("ERROR", otherUuid.validationResults.status)
    End Sub

    <Fact>
    Public Sub OnboardingCallsRefuseWithoutOTPOrWithAnotherRequestAndRenew()
        Dim sdk As New ZATCASDK()
        Dim csr = File.ReadAllText(TaxpayerFolder.fn(ftaxpayer))
        ' An empty OTP gets no token and a message containing 400. The output paths differ from
        ' fCModel and fCCert.
        Dim noOtp = sdk.ConnectZatcaApiGetCSID4Complaint(csr, "", "", IO.Path.Combine(env.Folder, "x.bin"), IO.Path.Combine(env.Folder, "x.pem"))
        Assert.Null(noOtp.binarySecurityToken)
        Assert.Contains("400", noOtp.dispositionMessage)

        ' Reads the compliance credentials that the fixture's onboarding saved.
        Dim compliance = ZATCASDK.ReadFromBinaryFile(fCModel)
        ' A request ID other than the one issued with these credentials is refused.
        Dim wrongRequest = sdk.Getproductioncsids(compliance.binarySecurityToken, compliance.secret, "{""compliance_request_id"": ""1""}")
        Assert.Null(wrongRequest.binarySecurityToken)
        Assert.Contains("compliance_request_id", wrongRequest.dispositionMessage)
        Assert.Contains("Unknown credentials", sdk.Getproductioncsids(compliance.binarySecurityToken, "wrong", "{""compliance_request_id"": """ & compliance.requestID & """}").dispositionMessage)

        ' Renewal takes the production credentials besides the OTP.
        Dim renewal = "{""csr"":""" & EncodeBase64(csr) & """}"
        Assert.Contains("Unknown credentials", sdk.GetReNewProductioncsids(AcceptJLanguage.Arabic, compliance.binarySecurityToken, compliance.secret, renewal, "123456").dispositionMessage)
        Dim production = ZATCASDK.ReadFromBinaryFile(fPModel)
        ' Renewal with the production credentials is issued and returns a token different from the
        ' stored one.
        Dim renewed = sdk.GetReNewProductioncsids(AcceptJLanguage.Arabic, production.binarySecurityToken, production.secret, renewal, "123456")
        Assert.Equal("ISSUED", renewed.dispositionMessage)
        Assert.NotEqual(production.binarySecurityToken, renewed.binarySecurityToken)
    End Sub

    ''' <summary>
    ''' Binds id to the single "?" placeholder as a 20-character varchar input parameter.
    ''' </summary>
    Private Shared Function Run(ByVal db As ADODB.Connection, ByVal sql As String, ByVal id As String) As ADODB.Recordset
        Dim cmd As New ADODB.Command With {.ActiveConnection = db, .CommandText = sql}
        cmd.Parameters.Append(cmd.CreateParameter("ID", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 20, id))
        Return cmd.Execute()
    End Function

    ''' <summary>The tblInvoices row once the sending thread has updated it.</summary>
    Private Shared Function Updated(ByVal db As ADODB.Connection, ByVal id As String) As ADODB.Recordset
        ' Polls every 200 ms, up to 100 times (about 20 s), until updated is set. It returns the
        ' last row read even if it never was set, so the asserts fail instead of hanging.
        Dim row As ADODB.Recordset = Nothing
        For i = 1 To 100
            row = Run(db, "select updated, StatusCode, XmlStat, ValRes from tblInvoices where ID = ?", id)
            If row.Fields("updated").Value IsNot DBNull.Value Then Exit For
            Threading.Thread.Sleep(200)
        Next
        Return row
    End Function

    ''' <summary>An invoice's status in the sending queue, as the caller reads the queue.</summary>
    Private Function QueueStatus(ByVal no As String) As Object
        ' Walks the queue from its first row and returns the status of the first matching
        ' InvoiceNo, or Nothing if the number is absent.
        Dim queue = env.Bill.GetTblXmlSending()
        queue.MoveFirst()
        While Not queue.EOF
            If queue.Fields("InvoiceNo").Value = no Then Return queue.Fields("status").Value
            queue.MoveNext()
        End While
        Return Nothing
    End Function

    <Fact>
    Public Sub AutomaticSendingUpdatesTheInvoiceRowAndTheQueue()
        Dim db As New ADODB.Connection
        db.Open("Data Source=" & IO.Path.Combine(env.Folder, "accounts.db"))
        ' The table comes from tblInvoices.sql. Only row 500 is inserted, so invoice 501 has no
        ' row to update.
        db.Execute(File.ReadAllText("tblInvoices.sql"))
        Run(db, "insert into tblInvoices (ID) values (?)", "500")
        env.Bill.setDBConn = db
        ' From here on, signing an invoice also queues it for the sending thread, which writes
        ' results back through db.
        env.Bill.AutoXMLSending = True
        Try
            Signed(Standard("500"))
            Signed(Simplified("501"))
            Dim row = Updated(db, "500")
            Assert.Equal("Y", row.Fields("updated").Value)
            Assert.Equal("REPORTED", row.Fields("StatusCode").Value)
            Assert.Equal("388", row.Fields("XmlStat").Value)
            ' ValRes is stored base64-encoded and holds the validation result.
            Assert.Contains("PASS", env.Bill.DecodeBase64c(row.Fields("ValRes").Value))

            Dim queue = env.Bill.GetTblXmlSending()
            Dim found = False
            queue.MoveFirst()
            While Not queue.EOF
                If queue.Fields("InvoiceNo").Value = "500" Then
                    found = True
                    Assert.Equal("REPORTED", queue.Fields("status").Value)
                    ' xmlSign holds the signed file's path followed by a semicolon.
                    Assert.Equal("send-500.xml;", IO.Path.GetFileName(queue.Fields("xmlSign").Value))
                End If
                ' Invoice 501 must never appear in the queue.
                Assert.NotEqual("501", queue.Fields("InvoiceNo").Value)
                queue.MoveNext()
            End While
            Assert.True(found)

            ' A database without the invoices table: the row can't be updated, and the queue doesn't say REPORTED.
            Dim empty As New ADODB.Connection
            empty.Open("Data Source=" & IO.Path.Combine(env.Folder, "empty.db"))
            env.Bill.setDBConn = empty
            Signed(Standard("502"))
            Dim status As Object = Nothing
            ' Polls up to 50 times, 100 ms apart, until the queue shows a non-empty status.
            For i = 1 To 50
                status = QueueStatus("502")
                If Convert.ToString(status) <> "" Then Exit For
                Threading.Thread.Sleep(100)
            Next
            ' With no tblInvoices table, the queue records Invalid Invoice instead of REPORTED.
            Assert.Equal("Invalid Invoice", status)
        Finally
            ' Turned off even on failure, so later tests in the shared fixture do not queue their
            ' invoices.
            env.Bill.AutoXMLSending = False
        End Try
    End Sub

    <Fact>
    Public Sub ResultsCollectionsCarryTheGatewaysMessages()
        Dim path = Signed(Simplified("600"))
        ChangeAmount(path)
        Dim model = env.Bill.GetInvoiceModel(path)
        Dim results As dbResultsCollection = Nothing

        ' For an invoice whose hash is broken, Reporting still returns True and fills results with
        ' two entries. The gateway's error code lands in InvoiceNo of Item(1), and its level in
        ' InvState.
        Assert.True(env.Bill.Reporting(model, True, path, results, ""))
        Assert.Equal(2, results.Count)
        Assert.Equal("invalid-invoice-hash", results.Item(1).InvoiceNo)
        Assert.Equal("ERROR", results.Item(1).InvState)

        Dim compliancePath = Signed(Simplified("601"), True)
        ChangeAmount(compliancePath)
        ' The compliance call reports the broken hash in the Erorrs field.
        Assert.True(env.Bill.CallComplianceInvoices(env.Bill.GetInvoiceModel(compliancePath), False, compliancePath, results, ""))
        Assert.Contains("hash", results.Item(1).Erorrs)

        ' Results is replaced on each call, so a passing invoice leaves the collection empty.
        env.Bill.Reporting(env.Bill.GetInvoiceModel(Signed(Simplified("602"))), True, path, results, "")
        Assert.Equal(0, results.Count)
    End Sub
End Class
