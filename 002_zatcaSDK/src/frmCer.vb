' Shows and prepares certificate material for one of three platform modes. The shared PlatformType
' picks the gateway address stored in MainURL, the window title and the checked radio button. View
' fills the text boxes from the CSR, key and certificate files that exist, splits the CSR into
' subject fields through DecodeCSR and vCSR, and reloads stored credentials from saved model
' files. GenCSR goes the other way: it merges the subject boxes into a per-mode template, runs a
' generated batch script that writes the CSR and key files, then reads them back. View runs again
' after the wizard dialog closes.
Imports System.IO
Public Class frmCer
    ''' <summary>
    ''' Holds the compliance result only while View copies its fields; View then sets it back to
    ''' Nothing.
    ''' </summary>
    Dim cModel As ComplianceModelResult


    Private Sub frmCer_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ' Files load first; setTextForm then checks one radio button, whose handler calls
        ' setTextForm once more with the same mode.
        View()
        setTextForm()
    End Sub
    Private Sub setTextForm()
        ' Each mode appends its own path to the configured gateway URL; a mode outside these three
        ' cases leaves MainURL, the title and the buttons untouched.
        Select Case PlatformType
            Case cPlatformType.Core
                MainURL = My.Settings.GatewayURL & "/core"
                Me.Text = "Core Certificate" 'https://gw-fatoora.zatca.gov.sa/e-invoicing/core
                RadioButton1.Checked = True

            Case cPlatformType.dev
                MainURL = My.Settings.GatewayURL & "/developer-portal"
                Me.Text = "Developer Certificate" 'http://gw-fatoora.zatca.gov.sa/e-invoicing/developer-portal
                RadioButton3.Checked = True
            Case cPlatformType.Test
                MainURL = My.Settings.GatewayURL & "/simulation"
                Me.Text = "Sandbox Certificate" 'https://gw-fatoora.zatca.gov.sa/e-invoicing/simulation
                RadioButton2.Checked = True

        End Select
    End Sub
    Public Sub View()
        ' Dir returns an empty string for an absent file, so each box is filled only when its file
        ' exists and otherwise keeps its previous text.
        If Dir(ftaxpayer) <> "" Then
            txtCSR.Text = IO.File.ReadAllText(ftaxpayer)
        End If

        If Dir(fPrivateKey) <> "" Then
            txtPrivateKey.Text = IO.File.ReadAllText(fPrivateKey)
        End If
        If Dir(fPublicKey) <> "" Then
            txtPublicKey.Text = IO.File.ReadAllText(fPublicKey)
        End If
        If Dir(fCCert) <> "" Then
            txtCCert.Text = IO.File.ReadAllText(fCCert)
        End If
        If Dir(fPublicKey) <> "" Then
            txtPublicKey.Text = IO.File.ReadAllText(fPublicKey)
        End If
        If Dir(fPCert) <> "" Then
            txtPCert.Text = IO.File.ReadAllText(fPCert)
        End If

        ' Decoding runs even when no CSR file was found, and then works on whatever txtCSR already
        ' held, possibly empty text.
        DecodeCSR(txtCSR.Text.ToString)
        txtAdd.Text = vCSR.Address
        txtBusCate.Text = vCSR.BusinessCategory
        txtON.Text = vCSR.O
        txtOID.Text = vCSR.OrganizationIdentifier
        txtOUN.Text = vCSR.OU
        txtSN.Text = vCSR.SerialNumber
        txtInvType.Text = vCSR.T
        txtContry.Text = vCSR.C

        txtCN.Text = vCSR.CN

        ' Saved credentials reload only when the compliance model file exists; the production
        ' model check is nested inside, so it is skipped without that file too.
        If Dir(fCModel) <> "" Then

            ' A model is read only when its matching certificate text is present, so stored
            ' credentials appear only alongside a loaded certificate.
            If File.Exists(fCModel) And txtCCert.Text <> "" Then
                cModel = ZATCASDK.ReadFromBinaryFile(fCModel)
                ' Each field is copied only when set, so a missing value leaves its box unchanged.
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
                Dim pModel As ComplianceModelResult = ZATCASDK.ReadFromBinaryFile(fPModel)
                If Not IsNothing(pModel.binarySecurityToken) Then
                    txtPOTPUser.Text = pModel.binarySecurityToken
                End If
                If Not IsNothing(pModel.secret) Then
                    txtPOTPPass.Text = pModel.secret
                End If
            End If
        End If

    End Sub
    Public Function GetCSR() As String


    End Function
    ''' <summary>
    ''' The configuration template needs placeholders {0} to {8} in the order of the Format call
    ''' below; the batch template needs {0} to {4}: certificate folder, config file, private key,
    ''' public key and CSR output paths.
    ''' </summary>
    Private Sub GenCSR()
        ' Get temp path and files
        Dim confFile As String = System.IO.Path.GetTempFileName() ' Get a temporary file name
        Dim batFile As String = System.IO.Path.GetTempFileName() ' Get another temp file name

        Dim CSRxConf As String = ""
        Dim CSRxBat As String
        ' The template follows the platform mode; an unmatched mode leaves CSRxConf empty.
        Select Case PlatformType
            Case cPlatformType.Core
                CSRxConf = My.Settings.CSRTemp
            Case cPlatformType.dev
                CSRxConf = My.Settings.CSRTempTestDev
            Case cPlatformType.Test
                CSRxConf = My.Settings.CSRTempsimulation
        End Select

        CSRxBat = My.Settings.CSRBAT
        ' replace path
        CSRxBat = String.Format(CSRxBat, CertFolderPath, confFile, fPrivateKey, fPublicKey, ftaxpayer)
        ' fill in template with txt box fields
        CSRxConf = String.Format(CSRxConf, txtCN.Text, txtContry.Text, txtOUN.Text, txtON.Text, txtSN.Text, txtOID.Text, txtInvType.Text, txtAdd.Text, txtBusCate.Text)
        ' Replace extension of batFile to bat ext; the empty temp file of the old name goes.
        File.Delete(batFile)
        ' Replaces the last three characters, the temp extension, with bat so the file runs as a
        ' batch script; for example tmp1A2B.tmp becomes tmp1A2B.bat.
        batFile = Strings.Left(batFile, Len(batFile) - 3)
        batFile = batFile & "bat"

        ' Save Templates
        System.IO.File.WriteAllText(batFile, CSRxBat)
        System.IO.File.WriteAllText(confFile, CSRxConf)

        ' Call EXE to create CSR Files
        Dim startInfo As ProcessStartInfo = New ProcessStartInfo(batFile)
        startInfo.RedirectStandardError = False
        startInfo.RedirectStandardOutput = False
        startInfo.CreateNoWindow = False
        startInfo.WindowStyle = ProcessWindowStyle.Hidden
        startInfo.UseShellExecute = False

        ' The form waits for the script on its own thread, so the window stays blocked until the
        ' script exits.
        Dim proc As Process = Process.Start(startInfo)
        ' WaitForExit(1000) returns True once the process ends, so the loop polls in one-second
        ' steps and logs a status line while the process still runs.
        Do
            If proc.HasExited = False Then
                proc.Refresh() ' Refresh to get updated process info

                If proc.Responding Then
                    Console.WriteLine("Running")  ' Running: This process has not exited yet
                Else
                    Console.WriteLine("Not responding")

                End If
            End If
        Loop While Not proc.WaitForExit(1000)
        proc.Dispose()

        ' Read CSR Files
        If Dir(ftaxpayer) <> "" Then
            ' Boxes refresh from whatever the script produced; a file it did not write leaves the
            ' old text in place.
            txtCSR.Text = IO.File.ReadAllText(ftaxpayer)
        End If

        If Dir(fPrivateKey) <> "" Then
            txtPrivateKey.Text = IO.File.ReadAllText(fPrivateKey)
        End If
        If Dir(fPublicKey) <> "" Then
            txtPublicKey.Text = IO.File.ReadAllText(fPublicKey)
        End If


        'delete Temp
        Kill(batFile)
        ' Both temporary files are removed only after the script finishes, since the script was
        ' given the configuration file's path.
        Kill(confFile)

    End Sub

    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        ' The button that is unchecked raises this too; acting on it would check it again, endlessly.
        If Not RadioButton1.Checked Then Exit Sub
        PlatformType = cPlatformType.Core
        setTextForm()

    End Sub

    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged
        ' The button that is unchecked raises this too; acting on it would check it again, endlessly.
        If Not RadioButton2.Checked Then Exit Sub
        PlatformType = cPlatformType.Test
        setTextForm()
    End Sub

    Private Sub RadioButton3_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton3.CheckedChanged
        ' The button that is unchecked raises this too; acting on it would check it again, endlessly.
        If Not RadioButton3.Checked Then Exit Sub
        PlatformType = cPlatformType.dev
        setTextForm()
    End Sub

    Private Sub cmdCreate_Click(sender As Object, e As EventArgs) Handles cmdCreate.Click
        ' The wizard is modal; View runs only after it closes and reloads any files it created or
        ' changed.
        Dim frm As New frmWazard
        frm.ShowDialog()
        View()

    End Sub
End Class
