Imports System.Windows.Forms
Imports zatcaSDK

''' <summary>The certificates dialog and the wizard through their own handlers (under Xvfb).</summary>
<Collection("zatca")>
Public Class FormsTests
    ''' <summary>
    ''' The collection fixture, shared by every test in the "zatca" collection (xUnit runs those one
    ''' at a time). A test that points its Bill at another certificate folder must point it back
    ''' through Restore.
    ''' </summary>
    Private ReadOnly env As Onboarded

    Public Sub New(ByVal env As Onboarded)
        Me.env = env
    End Sub

    ''' <summary>Answers the boxes that the handlers open: an OTP into an InputBox, OK to a MsgBox.</summary>
    Friend Shared Function Answering(ByVal otp As String, ByVal shown As List(Of String)) As Timer
        ' A Windows Forms timer ticks on the UI thread, and MsgBox and InputBox run their own
        ' message loop while they wait, so ticks keep firing while a handler is blocked in a box.
        ' Every 100 ms, each open form other than the two under test is treated as a box: its
        ' title goes into shown, so shown.Count counts the boxes opened, its first text box gets
        ' the OTP, and it is closed with OK. The caller must dispose the timer, or it keeps
        ' closing forms in later tests.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f In Application.OpenForms.OfType(Of Form)().ToList()
                                   If TypeOf f Is frmCer OrElse TypeOf f Is frmWazard Then Continue For
                                   shown.Add(f.Text)
                                   Dim box = f.Controls.OfType(Of TextBox)().FirstOrDefault()
                                   If box IsNot Nothing Then box.Text = otp
                                   f.DialogResult = DialogResult.OK
                                   f.Close()
                               Next
                           End Sub
        t.Start()
        Return t
    End Function

    Private Shared Sub Click(ByVal form As frmWazard, ByVal handler As String)
        ' Calls the private event handler by name with a null sender. An exception the handler
        ' throws comes back wrapped in TargetInvocationException.
        GetType(frmWazard).GetMethod(handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form, {Nothing, EventArgs.Empty})
    End Sub

    ''' <summary>Opens the wizard on a taxpayer folder of its own (its Delete buttons remove files).</summary>
    Private Function Wizard() As frmWazard
        Dim own As New TaxpayerFolder()
        ' The new folder gets a CSR from the settings' CSRTemp template with its own serial. The
        ' Bill's folder for the fixture's VAT number is then pointed at it, so the handlers read
        ' and remove files there and not in the fixture's folder.
        own.MakeCsr(Global.zatcaSDK.My.MySettings.Default.CSRTemp, "1-Shop|2-POS|3-0002")
        env.Bill.setCertFolderPathe(Onboarded.VAT) = own.Folder
        vCSR = New clsCSR ' the CSR fields the forms fill in, as ComClassBILL.GenCSR sets them
        Dim w As New frmWazard
        ' Shown modelessly so the test keeps running and calls the handlers itself.
        w.Show()
        Return w
    End Function

    Private Sub Restore(ByVal w As frmWazard)
        ' Cancel may already have disposed the wizard.
        If Not w.IsDisposed Then w.Dispose()
        ' Points the Bill back at the fixture's folder so later tests see the shared credentials.
        env.Bill.setCertFolderPathe(Onboarded.VAT) = env.Folder
    End Sub

    <Fact>
    Public Sub CertificatesDialogShowsTheCsrAndOpensTheWizard()
        Dim fields As New Dictionary(Of String, String)
        Dim wizardOpened = False
        ' A timer of its own closes the wizard: the dialog's timer waits inside the Create click.
        Dim closer As New Timer With {.Interval = 100}
        AddHandler closer.Tick, Sub()
                                    Dim w = Application.OpenForms.OfType(Of frmWazard)().FirstOrDefault()
                                    If w Is Nothing Then Return
                                    wizardOpened = w.Visible
                                    w.cmdCancel.PerformClick()
                                End Sub
        ' Runs once, stopping itself first, because GenCSR below does not return until this tick
        ' closes the dialog. The fields are read before anything changes. RadioButton2 then
        ' switches the title and MainURL to the sandbox, which the asserts check.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               t.Stop()
                               Dim f = Application.OpenForms.OfType(Of frmCer)().First()
                               For Each box In {f.txtCN, f.txtContry, f.txtOUN, f.txtON, f.txtSN, f.txtOID, f.txtInvType, f.txtAdd, f.txtBusCate, f.txtOTPUser, f.txtCertRequestID, f.txtPOTPUser}
                                   fields(box.Name) = box.Text
                               Next
                               f.RadioButton2.Checked = True
                               fields("title") = f.Text
                               fields("url") = MainURL
                               closer.Start()
                               ' PerformClick runs the Create handler at once. The wizard it opens
                               ' is cancelled by closer's ticks, which keep firing inside that
                               ' handler, and closer is disposed before the dialog closes.
                               f.cmdCreate.PerformClick()
                               closer.Dispose()
                               f.Close()
                           End Sub
        t.Start()
        env.Bill.GenCSR(New clsCSR)
        t.Dispose()
        ' Undoes the sandbox choice on the shared Bill so later tests use the Core platform type.
        env.Bill.setPlatformType2(cPlatformType.Core)

        Assert.Equal("EGS1-886431145", fields("txtCN"))
        Assert.Equal("SA", fields("txtContry"))
        Assert.Equal("Riyadh Branch", fields("txtOUN"))
        Assert.Equal("Maximum Speed Tech Supply LTD", fields("txtON"))
        Assert.Equal("1-Shop|2-POS|3-0001", fields("txtSN"))
        Assert.Equal(Onboarded.VAT, fields("txtOID"))
        Assert.Equal("1100", fields("txtInvType"))
        Assert.Equal("RRRD2929", fields("txtAdd"))
        Assert.Equal("Supply activities", fields("txtBusCate"))
        ' The OTP fields must show the saved binary security tokens and the compliance request ID,
        ' read back here from the model files.
        Dim compliance = ZATCASDK.ReadFromBinaryFile(fCModel)
        Assert.Equal(compliance.binarySecurityToken, fields("txtOTPUser"))
        Assert.Equal(compliance.requestID, fields("txtCertRequestID"))
        Assert.Equal(ZATCASDK.ReadFromBinaryFile(fPModel).binarySecurityToken, fields("txtPOTPUser"))
        Assert.Equal("Sandbox Certificate", fields("title"))
        Assert.EndsWith("/simulation", fields("url"))
        Assert.True(wizardOpened)
    End Sub

    <Fact>
    Public Sub WizardIssuesRenewsAndDeletesTheCredentials()
        Dim shown As New List(Of String)
        Dim w = Wizard()
        Dim answers = Answering("123456", shown)
        Try
            ' Before the compliance step the gateway refuses the production step, and says why.
            Click(w, "cmdIssuePCSID_Click")
            Assert.Equal(1, shown.Count)
            ' The refused step writes no production model.
            Assert.False(File.Exists(fPModel))

            ' Issuing the compliance credentials saves the model and the certificate, and fills
            ' the wizard's fields from them.
            Click(w, "cmdIssueCCSID_Click")
            Assert.True(File.Exists(fCModel) AndAlso File.Exists(fCCert))
            Dim compliance = ZATCASDK.ReadFromBinaryFile(fCModel)
            Assert.Equal(compliance.binarySecurityToken, w.txtOTPUser.Text)
            Assert.Equal(compliance.requestID, w.txtCertRequestID.Text)

            Click(w, "cmdIssuePCSID_Click")
            Dim production = ZATCASDK.ReadFromBinaryFile(fPModel)
            Assert.Equal(production.binarySecurityToken, w.txtPOTPUser.Text)
            ' The production certificate is stored encrypted; once decrypted it is PEM.
            Assert.Contains("BEGIN CERTIFICATE", Decrypt(File.ReadAllText(fPCert)))

            ' An empty OTP: the gateway refuses the renewal, and the wizard says why.
            answers.Dispose()
            ' The old timer is disposed first so only one timer answers the next boxes; two timers
            ' could race to fill the OTP box.
            answers = Answering("", shown)
            Click(w, "cmdReNewPCSID_Click")
            ' Two more boxes than before, the OTP prompt answered with empty text and the refusal,
            ' and the saved token stays unchanged.
            Assert.Equal(3, shown.Count)
            Assert.Equal(production.binarySecurityToken, ZATCASDK.ReadFromBinaryFile(fPModel).binarySecurityToken)

            answers.Dispose()
            answers = Answering("123456", shown)
            Click(w, "cmdReNewPCSID_Click")
            ' Only the OTP prompt opens this time, and the renewal replaces the token.
            Assert.Equal(4, shown.Count)
            Assert.NotEqual(production.binarySecurityToken, ZATCASDK.ReadFromBinaryFile(fPModel).binarySecurityToken)

            ' Button5 removes the compliance files and resets the OTP field to TESTEZ; Button6
            ' removes the production files and empties the certificate field.
            Click(w, "Button5_Click")
            Assert.False(File.Exists(fCModel) OrElse File.Exists(fCCert))
            Assert.Equal("TESTEZ", w.txtOTPUser.Text)
            Click(w, "Button6_Click")
            Assert.False(File.Exists(fPModel) OrElse File.Exists(fPCert))
            Assert.Equal("", w.txtPCert.Text)
        Finally
            ' Disposing here keeps a failed test's timer from closing forms in the tests that
            ' follow.
            answers.Dispose()
            Restore(w)
        End Try
    End Sub

    <Fact>
    Public Sub WizardConfirmShowsTheSixComplianceResults()
        Dim shown As New List(Of String)
        Dim w = Wizard()
        ' The answers are empty because no box should open; the timer only keeps a stray box from
        ' hanging the test.
        Dim answers = Answering("", shown)
        Try
            Click(w, "cmdIssueCCSID_Click")
            Click(w, "cmdCompliance_Click")
            Assert.Empty(shown)
            ' One result for each kind of invoice checked, and each is expected to be PASS.
            Assert.Equal({"PASS", "PASS", "PASS", "PASS", "PASS", "PASS"}, {w.txtInv.Text, w.txtRInv.Text, w.txtCInv.Text, w.txtSInv.Text, w.txtRSInv.Text, w.txtCSInv.Text})

            ' Compliance credentials the gateway no longer knows: the failure is shown and the spinner stops.
            Dim compliance = ZATCASDK.ReadFromBinaryFile(fCModel)
            compliance.secret = "expired"
            ' A changed secret makes the gateway refuse the saved credentials.
            WriteToBinaryFile(fCModel, compliance)
            Click(w, "cmdCompliance_Click")
            Assert.Equal(1, shown.Count)
            Threading.Thread.Sleep(100)
            ' progressRunning is private, so it is read by reflection after a short wait.
            Assert.False(CBool(GetType(frmWazard).GetField("progressRunning", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(w)))
        Finally
            answers.Dispose()
            Restore(w)
        End Try
    End Sub

    <Fact>
    Public Sub WizardCreateKeyWritesTheScriptFromTheFields()
        Dim w = Wizard()
        Try
            ' The handler writes its script and its config into this CSR subfolder.
            Directory.CreateDirectory(IO.Path.Combine(CertFolderPath, "CSR"))
            w.RadioButton1.Checked = True
            ' Running the written script fails with a Win32Exception, wrapped by reflection. The
            ' files are already on disk by then and are checked below.
            Dim failure = Assert.Throws(Of Reflection.TargetInvocationException)(Sub() Click(w, "Button4_Click"))
            Assert.IsType(Of System.ComponentModel.Win32Exception)(failure.InnerException)
            Dim script = File.ReadAllText(CertFolderPath & "/CSR/AppCSR.bat")
            ' The script makes a secp256k1 key at fPrivateKey and then a request from AppCSR.TMP
            ' at ftaxpayer.
            Assert.Contains("openssl ecparam -name secp256k1 -genkey -noout -out " & fPrivateKey, script)
            Assert.Contains("-config " & CertFolderPath & "/CSR/AppCSR.TMP -out " & ftaxpayer, script)
            Dim config = File.ReadAllText(CertFolderPath & "/CSR/AppCSR.TMP")
            ' The config carries the wizard's fields: the common name, the VAT number as UID, and
            ' the code-signing template name.
            Assert.Contains("CN =EGS1-886431145", config)
            Assert.Contains("UID=" & Onboarded.VAT, config)
            Assert.Contains("certificateTemplateName = ASN1:PRINTABLESTRING:ZATCA-Code-Signing", config)
        Finally
            Restore(w)
        End Try
    End Sub

    <Fact>
    Public Sub WizardNextBackAndCancelMoveThroughTheSteps()
        Dim w = Wizard()
        Try
            w.RadioButton1.Checked = True
            ' With RadioButton1 checked, Next moves from the first tab to the second. Two Backs
            ' end on the first tab, so Back stops there.
            Click(w, "cmdNext_Click")
            Assert.Equal(1, w.TabControl1.SelectedIndex)
            Click(w, "cmdBack_Click")
            Click(w, "cmdBack_Click")
            Assert.Equal(0, w.TabControl1.SelectedIndex)
            ' On the last tab, Next leaves the selection where it is.
            w.TabControl1.SelectedIndex = w.TabControl1.TabCount - 1
            Click(w, "cmdNext_Click")
            Assert.Equal(w.TabControl1.TabCount - 1, w.TabControl1.SelectedIndex)
            ' Cancel disposes the wizard, so Restore then skips Dispose.
            Click(w, "cmdCancel_Click")
            Assert.True(w.IsDisposed)
        Finally
            Restore(w)
        End Try
    End Sub
End Class
