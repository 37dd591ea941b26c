' A wizard that walks through getting e-invoicing credentials: it generates a CSR and key pair
' with an external script, requests a compliance CSID, runs six sample documents through the
' compliance check, and issues or renews a production CSID. Each gateway action maps the checked
' radio button to the shared PlatformType, and PlatformType to a MainURL suffix, before calling
' the SDK. View is the common refresh step, rereading CSR, keys, certificates and saved result
' models from their files after each action, so the files on disk carry state from one step to the
' next. The tabs are the steps: cmdNext and cmdBack move one tab, and chkCmd enables Next once the
' current tab's inputs are filled.
Imports System.IO
Imports Newtonsoft.Json
Imports System.Threading
Public Class frmWazard

    ''' <summary>
    ''' Holds the compliance result only while View copies its token, secret and request ID into the
    ''' text boxes; View sets it back to Nothing afterwards.
    ''' </summary>
    Dim cModel As ComplianceModelResult


    Dim PageIndex As Integer
    ''' <summary>
    ''' Maps the checked radio button to PlatformType: RadioButton1 to Core, RadioButton2 to Test,
    ''' RadioButton3 to dev. Select Case True takes the first checked button in that order; if none
    ''' is checked, PlatformType keeps its previous value.
    ''' </summary>
    Private Sub setPlatFormTypes()
        Select Case True
            Case RadioButton1.Checked

                PlatformType = cPlatformType.Core
            Case RadioButton2.Checked

                PlatformType = cPlatformType.Test
            Case RadioButton3.Checked

                PlatformType = cPlatformType.dev
        End Select
    End Sub
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        setPlatFormTypes()
        ' Trimmed before the checks and before GenCSR reads them, so surrounding spaces neither
        ' fail the length test nor reach the CSR template.
        txtOID.Text = Trim(txtOID.Text)
        txtOUN.Text = Trim(txtOUN.Text)
        ' The OU check applies only when the 11th character of the organization identifier is "1".
        ' For "399999999910003" Mid returns "1", so an OU of "1234567890" passes, while "12345" or
        ' "12345ABCDE" stops here with focus on the OU box and no CSR generated.
        If Mid(txtOID.Text, 11, 1) = "1" Then
            If Not IsNumeric(txtOUN.Text) Or Not txtOUN.Text.Length = 10 Then
                MsgBox("Pls. Inset Correct", MsgBoxStyle.OkOnly, "Error !" & Label7.Text)
                txtOUN.Focus()

                Exit Sub
            End If
        End If
        GenCSR()

    End Sub

    ''' <summary>
    ''' Requests the compliance CSID with the CSR text, using the OTP user and password boxes as
    ''' credentials and passing the compliance model and certificate paths. On success the token and
    ''' secret replace the credential boxes, so the next gateway step authenticates with them;
    ''' otherwise the gateway's disposition message is shown.
    ''' </summary>
    Private Sub cmdIssueCCSID_Click(sender As Object, e As EventArgs) Handles cmdIssueCCSID.Click

        Dim sdk = New ZATCASDK
        Dim result As ComplianceModelResult
        setPlatFormTypes()
        ' Same mapping as every gateway action on this form: Core appends "/core", dev
        ' "/developer-portal" and Test "/simulation" to the configured GatewayURL.
        Select Case PlatformType

            Case cPlatformType.Core
                MainURL = My.Settings.GatewayURL & "/core"
            Case cPlatformType.dev
                MainURL = My.Settings.GatewayURL & "/developer-portal"

            Case cPlatformType.Test
                MainURL = My.Settings.GatewayURL & "/simulation"
        End Select

        result = sdk.ConnectZatcaApiGetCSID4Complaint(txtCSR.Text, txtOTPUser.Text, txtOTPPass.Text, fCModel, fCCert)
        ' A missing binarySecurityToken counts as failure, and dispositionMessage then carries the
        ' reason.
        If Not IsNothing(result.binarySecurityToken) Then
            txtOTPUser.Text = result.binarySecurityToken
            txtOTPPass.Text = result.secret


        Else

            MsgBox(result.dispositionMessage)
        End If

        ' View rereads the files; when the compliance model file exists and the certificate box is
        ' non-empty, the credential boxes are refilled from the saved model.
        View()

    End Sub

    ''' <summary>
    ''' Resets the compliance step. It deletes the saved compliance model and certificate
    ''' (File.Delete does not throw when a file is already absent) and puts the OTP boxes back to
    ''' their initial values, so View no longer reloads old credentials.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click

        File.Delete(fCModel)
        File.Delete(fCCert)
        txtOTPUser.Text = "TESTEZ"
        txtOTPPass.Text = "123456"
        txtCertPass.Text = ""
        txtCCert.Text = ""
        txtCertRequestID.Text = ""
        View()
    End Sub
    ''' <summary>
    ''' Exchanges the compliance result for a production CSID. It must follow the compliance step,
    ''' because it authenticates with the token and secret that step put into the OTP boxes and
    ''' names the request by the ID View loaded from the compliance model.
    ''' </summary>
    Private Sub cmdIssuePCSID_Click(sender As Object, e As EventArgs) Handles cmdIssuePCSID.Click
        Dim sdk = New ZATCASDK
        setPlatFormTypes()

        Select Case PlatformType
            Case cPlatformType.Core
                MainURL = My.Settings.GatewayURL & "/core"
            Case cPlatformType.dev
                MainURL = My.Settings.GatewayURL & "/developer-portal"

            Case cPlatformType.Test
                MainURL = My.Settings.GatewayURL & "/simulation"
        End Select
        Try

            Dim zatcaUserName As String = txtOTPUser.Text
            Dim zatcaApiKey As String = txtOTPPass.Text
            ' For request ID 1234567 this yields {"compliance_request_id": "1234567"}; the ID is
            ' inserted as plain text between the quotes.
            Dim requestJson = "{""compliance_request_id"": """ & txtCertRequestID.Text & """}"
            Dim crModel As ComplianceModelResult = sdk.Getproductioncsids(zatcaUserName, zatcaApiKey, requestJson)

            ' On success the result is saved twice: the whole model goes to fPModel, which View
            ' reads back into the production credential boxes, and the certificate goes to fPCert
            ' for the production certificate box.
            If Not IsNothing(crModel.binarySecurityToken) Then
                WriteToBinaryFile(fPModel, crModel, False)
                SaveCetificateASCer(fPCert, crModel)
            Else
                MsgBox(crModel.dispositionMessage)
            End If

        Catch ex As Exception
            ' Any exception from the request or the file writes is shown here, and View still runs
            ' afterwards.
            MsgBox(ex.Message)
        End Try
        View()
    End Sub

    ''' <summary>
    ''' Renews the production CSID with the current CSR. The CSR text is Base64-encoded into
    ''' {"csr":"..."}, the production token and secret authenticate, and an OTP typed by the user
    ''' goes with the request.
    ''' </summary>
    Private Sub cmdReNewPCSID_Click(sender As Object, e As EventArgs) Handles cmdReNewPCSID.Click

        Dim sdk = New ZATCASDK
        Dim otp As String
        Dim crModel As ComplianceModelResult
        Dim requestJson As String
        requestJson = "{""csr"":""" & EncodeBase64(txtCSR.Text) & """}"
        ' The production credentials, which View loads into the production fields.
        Dim zatcaUserName As String = txtPOTPUser.Text
        Dim zatcaApiKey As String = txtPOTPPass.Text

        ' PlatformType is used as last set by a radio button or by setTextForm; this handler does
        ' not reread the buttons first.
        Select Case PlatformType
            Case cPlatformType.Core
                MainURL = My.Settings.GatewayURL & "/core"
            Case cPlatformType.dev
                MainURL = My.Settings.GatewayURL & "/developer-portal"

            Case cPlatformType.Test
                MainURL = My.Settings.GatewayURL & "/simulation"
        End Select
        ' InputBox returns an empty string when cancelled, and that empty OTP is still sent.
        otp = InputBox("OTP")
        crModel = sdk.GetReNewProductioncsids(AcceptJLanguage.Arabic, zatcaUserName, zatcaApiKey, requestJson, otp)

        ' Same success test and persistence as the first production issue, so a renewal replaces
        ' both fPModel and fPCert.
        If Not IsNothing(crModel.binarySecurityToken) Then

            WriteToBinaryFile(fPModel, crModel, False)
            SaveCetificateASCer(fPCert, crModel)

        Else
            MsgBox(crModel.dispositionMessage)
        End If

        View()


    End Sub


    ''' <summary>
    ''' Resets the production step the same way Button5 resets the compliance step, touching only
    ''' the production files and boxes.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click

        File.Delete(fPModel)
        File.Delete(fPCert)
        txtPOTPUser.Text = "TESTEZ"
        txtPOTPPass.Text = "123456"
        txtPCert.Text = ""
        View()
    End Sub

    ''' <summary>
    ''' Runs the compliance check. It builds a seller from the form's CSR fields and a fixed buyer,
    ''' writes six sample documents with CreateInv, then submits each one with the compliance
    ''' credentials. Each verdict goes into its own row's text box while the spinner panel moves
    ''' from row to row.
    ''' </summary>
    Private Sub cmdCompliance_Click(sender As Object, e As EventArgs) Handles cmdCompliance.Click

        Dim mySeller As New clsSeller
        Dim buyer As New clsBuyer
        Dim city As String = "الرياض"

        Try
            setPlatFormTypes()

            Select Case PlatformType
                Case cPlatformType.Core
                    MainURL = My.Settings.GatewayURL & "/core"
                Case cPlatformType.dev
                    MainURL = My.Settings.GatewayURL & "/developer-portal"

                Case cPlatformType.Test
                    MainURL = My.Settings.GatewayURL & "/simulation"
            End Select
            ' The seller mixes fixed test values with the form's fields; IDTax comes from the
            ' organization identifier box, so the documents carry the same identifier as the CSR.
            mySeller.typeID = "TIN"
            mySeller.NO_ID = "399999999900003"
            mySeller.typeIDName = "الرقم الضريبي"
            mySeller.Building = 4665
            mySeller.City = city
            mySeller.Street = txtAdd.Text
            mySeller.Country = txtContry.Text
            mySeller.Name = txtCN.Text
            mySeller.Neighborhood = "الرياض-السعودية"
            mySeller.PlotID = 1234
            mySeller.State = "الرياض-السعودية"
            mySeller.Street = "شارع مكة"
            mySeller.IDTax = txtOID.Text
            mySeller.Zip = "12345"


            ' The buyer is fixed apart from address and country, which are copied from the same
            ' boxes as the seller's.
            buyer.typeID = 10
            buyer.NO_ID = "399999999900003"
            buyer.typeIDName = "الرقم الضريبي"
            buyer.Building = 4665
            buyer.City = city
            buyer.Street = txtAdd.Text
            buyer.Country = txtContry.Text
            buyer.Name = "هيئة شئون الزكاة والضرائب والجمارك-السعودية"
            buyer.Neighborhood = "حي مكة"
            buyer.PlotID = 1234
            buyer.State = "الرياض-السعودية"
            buyer.Street = "شارع مكة"
            buyer.IDTax = "399999999900003"
            buyer.Zip = "12345"


            Dim taxInvoicePath As String
            Dim simplifiedCreditNotePath As String

            Dim debitTaxInvoicePath As String
            Dim debitSimplifiedInvoicePath As String
            Dim debitSimplifiedCreditNotePath As String

            ' Six documents in order: three "Invoice" and three "DebitNote", each kind paired with
            ' TaxInvoice, SimplifiedInvoice and SimplifiedCreditNote. The third argument is 1 with
            ' TaxInvoice and 2 with the simplified kinds, and the returned paths are submitted
            ' below in this order.
            taxInvoicePath = CreateInv(1, "Invoice", 1, "TaxInvoice", mySeller, buyer)

            Dim simplifiedInvoicePath As String = CreateInv(2, "Invoice", 2, "SimplifiedInvoice", mySeller, buyer)

            simplifiedCreditNotePath = CreateInv(3, "Invoice", 2, "SimplifiedCreditNote", mySeller, buyer)

            debitTaxInvoicePath = CreateInv(4, "DebitNote", 1, "TaxInvoice", mySeller, buyer)

            debitSimplifiedInvoicePath = CreateInv(5, "DebitNote", 2, "SimplifiedInvoice", mySeller, buyer)

            debitSimplifiedCreditNotePath = CreateInv(6, "DebitNote", 2, "SimplifiedCreditNote", mySeller, buyer)



            Dim invModel As New InvoiceModel
            Dim bll As New ComClassBILL
            Dim requestJson As String
            Dim invModelRq As InvoiceModelRq

            Dim sdk As ZATCASDK
            Dim rep As ReportingResultsModel
            ' Set before queueing so the first spinner runs. Each row below clears the flag once
            ' its result is shown, then queues a fresh spinner for the next row.
            progressRunning = True
            pnl.Top = txtInv.Top
            ' The spinner runs on a pool thread until progressRunning turns False. pnl is moved
            ' beside the row whose result comes next.
            ThreadPool.QueueUserWorkItem(AddressOf subProgress)
            sdk = New ZATCASDK
            ZATCASDK.ReadFromBinaryFile(fCModel)
            ' One request object serves all six submissions. Its invoice, hash and uuid are all
            ' overwritten before each serialization, so no value carries over from the previous
            ' document.
            invModelRq = New InvoiceModelRq

            invModel = bll.GetInvoiceModel(taxInvoicePath)
            invModelRq.invoice = invModel.invoice


            invModelRq.invoiceHash = invModel.invoiceHash
            invModelRq.uuid = invModel.uuid

            ' The request body is the serialized InvoiceModelRq: invoice, invoiceHash and uuid
            ' from the model that GetInvoiceModel built from the written file.
            requestJson = JsonConvert.SerializeObject(invModelRq)
            rep = sdk.CallComplianceInvoices(AcceptJLanguage.Arabic, requestJson)
            ' A Nothing result is reported as "Accepted"; otherwise the row shows the validation
            ' status the gateway returned.
            If rep Is Nothing Then
                txtInv.Text = "Accepted"
            Else
                txtInv.Text = rep.validationResults.status
            End If
            ' Refresh repaints the box at once, because the next gateway call blocks the UI thread
            ' before the form would repaint on its own.
            txtInv.Refresh()

            progressRunning = False

            pnl.Top = txtRInv.Top
            ThreadPool.QueueUserWorkItem(AddressOf subProgress)

            ' Same steps for the simplified invoice into txtRInv. The rows continue as txtCInv for
            ' the simplified credit note, txtSInv for the debit tax invoice, txtRSInv for the
            ' debit simplified invoice and txtCSInv for the debit simplified credit note.
            invModel = bll.GetInvoiceModel(simplifiedInvoicePath)
            invModelRq.invoice = invModel.invoice

            invModelRq.invoiceHash = invModel.invoiceHash
            invModelRq.uuid = invModel.uuid
            requestJson = JsonConvert.SerializeObject(invModelRq)
            rep = sdk.CallComplianceInvoices(AcceptJLanguage.Arabic, requestJson)
            If rep Is Nothing Then
                txtRInv.Text = "Accepted"
            Else
                txtRInv.Text = rep.validationResults.status
            End If
            txtRInv.Refresh()
            progressRunning = False

            pnl.Top = txtCInv.Top
            ThreadPool.QueueUserWorkItem(AddressOf subProgress)

            invModel = bll.GetInvoiceModel(simplifiedCreditNotePath)
            invModelRq.invoice = invModel.invoice

            invModelRq.invoiceHash = invModel.invoiceHash
            invModelRq.uuid = invModel.uuid

            requestJson = JsonConvert.SerializeObject(invModelRq)
            rep = sdk.CallComplianceInvoices(AcceptJLanguage.Arabic, requestJson)
            If rep Is Nothing Then
                txtCInv.Text = "Accepted"
            Else
                txtCInv.Text = rep.validationResults.status
            End If
            txtCInv.Refresh()
            progressRunning = False
            pnl.Top = txtSInv.Top
            ThreadPool.QueueUserWorkItem(AddressOf subProgress)

            invModel = bll.GetInvoiceModel(debitTaxInvoicePath)
            invModelRq.invoice = invModel.invoice

            invModelRq.invoiceHash = invModel.invoiceHash
            invModelRq.uuid = invModel.uuid

            requestJson = JsonConvert.SerializeObject(invModelRq)
            rep = sdk.CallComplianceInvoices(AcceptJLanguage.Arabic, requestJson)
            If rep Is Nothing Then
                txtSInv.Text = "Accepted"
            Else
                txtSInv.Text = rep.validationResults.status
            End If
            txtSInv.Refresh()
            progressRunning = False
            pnl.Top = txtRSInv.Top
            ThreadPool.QueueUserWorkItem(AddressOf subProgress)

            invModel = bll.GetInvoiceModel(debitSimplifiedInvoicePath)
            invModelRq.invoice = invModel.invoice

            invModelRq.invoiceHash = invModel.invoiceHash
            invModelRq.uuid = invModel.uuid

            requestJson = JsonConvert.SerializeObject(invModelRq)
            rep = sdk.CallComplianceInvoices(AcceptJLanguage.Arabic, requestJson)
            If rep Is Nothing Then
                txtRSInv.Text = "Accepted"
            Else
                txtRSInv.Text = rep.validationResults.status
            End If
            txtRSInv.Refresh()
            progressRunning = False
            pnl.Top = txtCSInv.Top

            ThreadPool.QueueUserWorkItem(AddressOf subProgress)

            invModel = bll.GetInvoiceModel(debitSimplifiedCreditNotePath)
            invModelRq.invoice = invModel.invoice

            invModelRq.invoiceHash = invModel.invoiceHash
            invModelRq.uuid = invModel.uuid

            requestJson = JsonConvert.SerializeObject(invModelRq)
            rep = sdk.CallComplianceInvoices(AcceptJLanguage.Arabic, requestJson)
            If rep Is Nothing Then
                txtCSInv.Text = "Accepted"
            Else
                txtCSInv.Text = rep.validationResults.status
            End If
            txtCSInv.Refresh()
            progressRunning = False
        Catch ex As Exception
            ' Ends the spinner that was running when the call failed.
            progressRunning = False
            ' A failure stops the remaining submissions; rows already filled keep their results.
            MsgBox(ex.Message)
        End Try




    End Sub

    ''' <summary>
    ''' Refreshes the form from disk. Each file is read only if Dir finds it, so a missing file
    ''' leaves the box's current text. The CSR text is then decoded, and its fields fill the subject
    ''' boxes that GenCSR later formats into the template.
    ''' </summary>
    Sub View()

        If Dir(ftaxpayer) <> "" Then
            txtCSR.Text = File.ReadAllText(ftaxpayer)
        End If

        If Dir(fPrivateKey) <> "" Then
            txtPrivateKey.Text = File.ReadAllText(fPrivateKey)
        End If
        If Dir(fPublicKey) <> "" Then
            txtPublicKey.Text = File.ReadAllText(fPublicKey)
        End If


        If Dir(fCCert) <> "" Then
            txtCCert.Text = File.ReadAllText(fCCert)
        End If


        If Dir(fPublicKey) <> "" Then
            txtPublicKey.Text = File.ReadAllText(fPublicKey)
        End If


        If Dir(fPCert) <> "" Then
            txtPCert.Text = File.ReadAllText(fPCert)
        End If


        ' Each subject box is copied from vCSR after DecodeCSR; a blank country or invoice type
        ' falls back to "SA" or "0111".
        DecodeCSR(txtCSR.Text.ToString())
        txtAdd.Text = vCSR.Address
        txtBusCate.Text = vCSR.BusinessCategory
        txtON.Text = vCSR.O
        txtOID.Text = vCSR.OrganizationIdentifier
        txtOUN.Text = vCSR.OU
        txtSN.Text = vCSR.SerialNumber
        txtInvType.Text = vCSR.T
        txtContry.Text = vCSR.C
        If txtContry.Text = "" Then
            txtContry.Text = "SA"
        End If
        If txtInvType.Text = "" Then
            txtInvType.Text = "0111"
        End If
        txtCN.Text = vCSR.CN
        ' Saved credentials load only when the compliance model file exists. The production block
        ' is nested inside it, so production boxes are not filled from fPModel unless fCModel is
        ' present too.
        If Dir(fCModel) <> "" Then
            ' The compliance certificate box must also be non-empty, meaning fCCert was found
            ' above, before the model refills the credential boxes.
            If File.Exists(fCModel) And txtCCert.Text <> "" Then

                cModel = ZATCASDK.ReadFromBinaryFile(fCModel)
                ' Each field is copied only when present, so a missing secret or request ID leaves
                ' that box as it was.
                If Not IsNothing(cModel.binarySecurityToken) Then
                    txtOTPUser.Text = cModel.binarySecurityToken
                End If
                If Not IsNothing(cModel.secret) Then
                    txtOTPPass.Text = cModel.secret
                End If
                If Not IsNothing(cModel.requestID) Then
                    txtCertRequestID.Text = cModel.requestID
                End If
                cModel = Nothing
            End If
            If File.Exists(fPModel) And txtPCert.Text <> "" Then
                Dim pModel As ComplianceModelResult
                pModel = ZATCASDK.ReadFromBinaryFile(fPModel)
                If Not IsNothing(pModel.binarySecurityToken) Then
                    txtPOTPUser.Text = pModel.binarySecurityToken
                End If
                If Not IsNothing(pModel.secret) Then
                    txtPOTPPass.Text = pModel.secret
                End If


            End If
        End If


    End Sub
    ''' <summary>
    ''' Produces the CSR and key pair. It writes a config file and a batch script from settings
    ''' templates, runs the script, then reads the results back from ftaxpayer, fPrivateKey and
    ''' fPublicKey. The config template is chosen by PlatformType.
    ''' </summary>
    Private Sub GenCSR()

        Dim confFile As String
        Dim CSRTemp As String
        Dim CSRData As String
        Dim batFile As String


        confFile = CertFolderPath & "/CSR/AppCSR.TMP"
        batFile = CertFolderPath & "/CSR/AppCSR.bat"


        Select Case PlatformType
            Case cPlatformType.Core

                CSRTemp = My.Settings.CSRTemp
            Case cPlatformType.dev

                CSRTemp = My.Settings.CSRTempTestDev
            Case cPlatformType.Test

                CSRTemp = My.Settings.CSRTempsimulation
        End Select
        CSRData = My.Settings.CSRBAT
        Dim currentAssembly As System.Reflection.Assembly
        currentAssembly = System.Reflection.Assembly.GetExecutingAssembly()


        Dim currentDirectory As String = currentAssembly.Location
        currentDirectory = System.IO.Path.GetDirectoryName(currentDirectory)
        ' The script template gets five positional values in this order: the executable's folder,
        ' the config path, the private key path, the public key path and the CSR output path.
        CSRData = String.Format(CSRData, currentDirectory, confFile, fPrivateKey, fPublicKey, ftaxpayer)


        ' Slots {0} to {8} take CN, country, OU, organization, serial number, organization
        ' identifier, invoice type, address and business category, in that order; the settings
        ' template must use the same order.
        CSRTemp = String.Format(CSRTemp, txtCN.Text, txtContry.Text, txtOUN.Text, txtON.Text, txtSN.Text, txtOID.Text, txtInvType.Text, txtAdd.Text, txtBusCate.Text)

        ' The helper script is written to ".../CSR/AppCSR.bat" and then started.
        IO.File.WriteAllText(batFile, CSRData)
        IO.File.WriteAllText(confFile, CSRTemp)



        Dim proc As Process

        Dim procstartinfo As ProcessStartInfo
        procstartinfo = New ProcessStartInfo(batFile)
        procstartinfo.RedirectStandardError = False

        procstartinfo.RedirectStandardOutput = False

        procstartinfo.CreateNoWindow = False

        procstartinfo.WindowStyle = ProcessWindowStyle.Hidden

        procstartinfo.UseShellExecute = False

        proc = Process.Start(procstartinfo)

        ' Waits in one-second slices until the script exits, logging each time whether the process
        ' responds; the UI thread is blocked for the whole run.
        While True
            If Not proc.HasExited Then
                proc.Refresh()
                If proc.Responding Then
                    Console.WriteLine("Responding")
                Else
                    Console.WriteLine("Not Responding")
                End If
            End If
            If proc.WaitForExit(1000) Then
                Exit While
            End If
        End While
        proc.Dispose()
        ' Outputs are read only if the script created them, so a failed run leaves the previous
        ' text in the boxes.
        If Dir(ftaxpayer) <> "" Then
            txtCSR.Text = File.ReadAllText(ftaxpayer)
        End If

        If Dir(fPrivateKey) <> "" Then
            txtPrivateKey.Text = File.ReadAllText(fPrivateKey)
        End If
        If Dir(fPublicKey) <> "" Then
            txtPublicKey.Text = File.ReadAllText(fPublicKey)
        End If
        ' Both temporary files are deleted once the outputs are read; Kill raises an error if
        ' either one is already gone.
        Kill(batFile)
        Kill(confFile)
    End Sub

    ''' <summary>
    ''' Runs on every activation. When sdkPass and sdkScert differ, the tabs are hidden and the form
    ''' disposed; otherwise chkCmd re-evaluates Next for the current tab.
    ''' </summary>
    Private Sub frmWazard_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated
        If sdkPass <> sdkScert Then
            Me.TabControl1.Visible = False

            Me.Dispose()
            Exit Sub
        End If
        chkCmd()

    End Sub

    ''' <summary>
    ''' On the same mismatch, Load shows a message and hides the tabs, leaving disposal to
    ''' Activated. Otherwise it blocks clipboard shortcuts on the CSR, key and certificate boxes,
    ''' fills the form through View, and checks the radio button for the current PlatformType.
    ''' </summary>
    Private Sub frmWazard_Load(sender As Object, e As EventArgs) Handles Me.Load
        If sdkPass <> sdkScert Then
            MsgBox("تم تسجيل نسخة مفتاح غير صحيحة", 9)
            Me.TabControl1.Visible = False
            Exit Sub
        End If
        txtCSR.ShortcutsEnabled = False
        txtCCert.ShortcutsEnabled = False
        txtPrivateKey.ShortcutsEnabled = False
        txtPublicKey.ShortcutsEnabled = False
        txtPCert.ShortcutsEnabled = False
        View()
        setTextForm()
        Dim bill = New ComClassBILL
        ' Called on a separate ComClassBILL instance, always with dev, whatever platform the form
        ' has selected.
        bill.setPlatformType2(cPlatformType.dev)

    End Sub
    ''' <summary>
    ''' Checking a radio button here also fires its CheckedChanged handler, which sets PlatformType
    ''' to the same value and calls chkCmd.
    ''' </summary>
    Private Sub setTextForm()
        Select Case PlatformType

            Case cPlatformType.Core
                MainURL = My.Settings.GatewayURL & "/core"
                Me.Text = "frmWazard Core"
                RadioButton1.Checked = True
            Case cPlatformType.dev
                MainURL = My.Settings.GatewayURL & "/developer-portal"
                Me.Text = "frmWazard Dev"
                RadioButton3.Checked = True

            Case cPlatformType.Test
                MainURL = My.Settings.GatewayURL & "/simulation"
                Me.Text = "frmWazard Testing"
                RadioButton2.Checked = True

        End Select

    End Sub
    ''' <summary>
    ''' Only ever sets cmdNext.Enabled to True. Tab 0 needs a platform chosen, tab 1 needs the CSR
    ''' and both keys, and tabs 2 and 3 need the compliance certificate. Any other tab index changes
    ''' nothing.
    ''' </summary>
    Private Sub chkCmd()
        Select Case TabControl1.SelectedIndex
            Case 0
                If RadioButton1.Checked = False And RadioButton2.Checked = False And RadioButton3.Checked = False Then
                Else
                    cmdNext.Enabled = True
                End If

            Case 1
                If txtCSR.Text = "" Or txtPrivateKey.Text = "" Or txtPublicKey.Text = "" Then
                Else
                    cmdNext.Enabled = True
                End If
            Case 2
                If txtCCert.Text = "" Then
                Else
                    cmdNext.Enabled = True
                End If
            Case 3
                If txtCCert.Text = "" Then
                Else
                    cmdNext.Enabled = True
                End If

        End Select
    End Sub

    ''' <summary>
    ''' The three handlers keep PlatformType in step with the buttons, including when setTextForm
    ''' checks one, and then rerun chkCmd.
    ''' </summary>
    Private Sub RadioButton3_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton3.CheckedChanged
        PlatformType = cPlatformType.dev
        chkCmd()
    End Sub

    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged
        PlatformType = cPlatformType.Test
        chkCmd()
    End Sub

    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        PlatformType = cPlatformType.Core
        chkCmd()
    End Sub

    ''' <summary>
    ''' With 4 tabs intTabs is 3, so at index 3 Next stays put, while from index 1 it moves to 2.
    ''' chkCmd then rechecks for the new tab.
    ''' </summary>
    Private Sub cmdNext_Click(sender As Object, e As EventArgs) Handles cmdNext.Click

        Dim intTabs As Integer = TabControl1.TabCount - 1
        Dim SelTabIndex As Integer
        SelTabIndex = TabControl1.SelectedIndex
        If Not intTabs = SelTabIndex Then
            TabControl1.SelectedIndex = SelTabIndex + 1
        End If
        chkCmd()
    End Sub

    ''' <summary>
    ''' Back stops at the first tab; at index 0 nothing moves.
    ''' </summary>
    Private Sub cmdBack_Click(sender As Object, e As EventArgs) Handles cmdBack.Click
        Dim SelTabIndex As Integer
        SelTabIndex = TabControl1.SelectedIndex
        If SelTabIndex > 0 Then
            TabControl1.SelectedIndex = SelTabIndex - 1
        End If
        chkCmd()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ' Close, not Dispose: disposing a form shown with ShowDialog (from frmCer) never returns under Mono.
        Me.Close()
    End Sub
    ''' <summary>
    ''' Shared between the UI thread and spinner threads. It is set True when a spinner starts and
    ''' False when a row's result is in, which ends the running spinner's loop.
    ''' </summary>
    Dim progressRunning As Boolean
    ''' <summary>
    ''' Counts clicks on PictureBox1; from the third click on, the dev platform button is made
    ''' visible.
    ''' </summary>
    Private pictureClicks As Integer
    Private progress As Integer
    ''' <summary>
    ''' Draws one ring frame: a green arc starting at the top (-90 degrees) and sweeping 3.6 degrees
    ''' per percent, and a gray arc for the rest. At 25 the green arc spans 90 degrees, and the gray
    ''' arc covers the remaining 270 degrees, starting where the green one ends.
    ''' </summary>
    Private Sub DrawProgress(ByVal g As Graphics, ByVal rect As Rectangle, ByVal percentage As Single)
        Dim sweepAngle As Single = 3.6 * percentage
        Dim remainingAngle As Single = 360 - sweepAngle
        Using m_mainPen = New Pen(Color.LightSeaGreen, 2)
            Using m_circlePen = New Pen(Color.LightGray, 2)
                g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                g.DrawArc(m_mainPen, rect, -90, sweepAngle)
                g.DrawArc(m_circlePen, rect, sweepAngle - 90, remainingAngle)
            End Using
        End Using
        Using m_drawFont = New Font(Me.Font.FontFamily, 14)
            Dim text As String = percentage.ToString() & "%"
            Dim stringSize As SizeF = g.MeasureString(text, m_drawFont)
            Dim location = (New Point(rect.Left + (rect.Width / 2) - (stringSize.Width / 2), rect.Top + (rect.Height / 2) - (stringSize.Height / 2)))
        End Using
    End Sub

    ''' <summary>
    ''' Spinner loop for a pool thread. It advances progress by 1 after sleeping at least a
    ''' millisecond, redraws a 15-pixel ring at (5,5) on pnl, and leaves once progressRunning is
    ''' False.
    ''' </summary>
    Private Sub subProgress()

        progressRunning = True

        While True


            progress = progress + 1
            Thread.Sleep(1)
            ' progress is not reset between runs, so each spinner resumes where the last stopped and
            ' wraps at 100. Drawing happens from the worker thread.
            Using g = pnl.CreateGraphics()
                DrawProgress(g, New Rectangle(5, 5, 15, 15), progress)
            End Using
            ' The frame at 100 is drawn before the reset, so a full green ring shows once; the
            ' next frame draws 1, and 0 is never drawn.
            If progress = 100 Then
                progress = 0


            End If
            If Not progressRunning Then
                Exit While
            End If
        End While


    End Sub
    Private Sub TabPage4_Click(sender As Object, e As EventArgs) Handles TabPage4.Click

    End Sub

    Private Sub TabPage1_Click(sender As Object, e As EventArgs) Handles TabPage1.Click

    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click

        pictureClicks = pictureClicks + 1
        ' The count is never reset, so once the button is shown it stays visible while the form
        ' lives.
        If pictureClicks >= 3 Then
            RadioButton3.Visible = True
        End If

    End Sub
    Private Sub PictureBox1_DoubleClick(sender As Object, e As EventArgs) Handles PictureBox1.DoubleClick

    End Sub
End Class
