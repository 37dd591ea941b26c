<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmWazard
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.cmdNext = New System.Windows.Forms.Button()
        Me.cmdBack = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtPublicKey = New System.Windows.Forms.TextBox()
        Me.txtCSR = New System.Windows.Forms.TextBox()
        Me.txtPrivateKey = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtSN = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtInvType = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtBusCate = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtAdd = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtContry = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtOID = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtOUN = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtON = New System.Windows.Forms.TextBox()
        Me.txtCN = New System.Windows.Forms.TextBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Cert = New System.Windows.Forms.GroupBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txtCertRequestID = New System.Windows.Forms.TextBox()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtCCert = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtCertPass = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtOTPPass = New System.Windows.Forms.TextBox()
        Me.txtOTPUser = New System.Windows.Forms.TextBox()
        Me.cmdIssueCCSID = New System.Windows.Forms.Button()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.pnl = New System.Windows.Forms.Panel()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.lblInv = New System.Windows.Forms.Label()
        Me.txtCSInv = New System.Windows.Forms.TextBox()
        Me.txtRSInv = New System.Windows.Forms.TextBox()
        Me.txtSInv = New System.Windows.Forms.TextBox()
        Me.txtCInv = New System.Windows.Forms.TextBox()
        Me.txtRInv = New System.Windows.Forms.TextBox()
        Me.txtInv = New System.Windows.Forms.TextBox()
        Me.cmdCompliance = New System.Windows.Forms.Button()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.txtPCert = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtPOTPPass = New System.Windows.Forms.TextBox()
        Me.txtPOTPUser = New System.Windows.Forms.TextBox()
        Me.cmdIssuePCSID = New System.Windows.Forms.Button()
        Me.cmdReNewPCSID = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.Cert.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdNext
        '
        Me.cmdNext.Location = New System.Drawing.Point(800, 349)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.Size = New System.Drawing.Size(105, 26)
        Me.cmdNext.TabIndex = 0
        Me.cmdNext.Text = "Next>>"
        Me.cmdNext.UseVisualStyleBackColor = True
        '
        'cmdBack
        '
        Me.cmdBack.Location = New System.Drawing.Point(689, 349)
        Me.cmdBack.Name = "cmdBack"
        Me.cmdBack.Size = New System.Drawing.Size(105, 26)
        Me.cmdBack.TabIndex = 1
        Me.cmdBack.Text = "<<Back"
        Me.cmdBack.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(12, 349)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(105, 26)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(893, 331)
        Me.TabControl1.TabIndex = 4
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.PictureBox1)
        Me.TabPage1.Controls.Add(Me.RadioButton3)
        Me.TabPage1.Controls.Add(Me.RadioButton2)
        Me.TabPage1.Controls.Add(Me.RadioButton1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(885, 305)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Select Platform type"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(853, 3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(33, 30)
        Me.PictureBox1.TabIndex = 41
        Me.PictureBox1.TabStop = False
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(50, 101)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(156, 17)
        Me.RadioButton3.TabIndex = 39
        Me.RadioButton3.Text = "Developer Portal / Sandbox"
        Me.RadioButton3.UseVisualStyleBackColor = True
        Me.RadioButton3.Visible = False
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Checked = True
        Me.RadioButton2.Location = New System.Drawing.Point(50, 69)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(146, 17)
        Me.RadioButton2.TabIndex = 38
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "Testing / Simulation Portal"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(50, 38)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(134, 17)
        Me.RadioButton1.TabIndex = 37
        Me.RadioButton1.Text = "Core - Production Portal"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(885, 305)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Generate CSR "
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label19)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.txtPublicKey)
        Me.GroupBox1.Controls.Add(Me.txtCSR)
        Me.GroupBox1.Controls.Add(Me.txtPrivateKey)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Button4)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtSN)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtInvType)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.txtBusCate)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.txtAdd)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.txtContry)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.txtOID)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.txtOUN)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.txtON)
        Me.GroupBox1.Controls.Add(Me.txtCN)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(873, 288)
        Me.GroupBox1.TabIndex = 22
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "CSR Setting"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(517, 16)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(34, 13)
        Me.Label19.TabIndex = 24
        Me.Label19.Text = "CSR :"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(494, 113)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(59, 13)
        Me.Label11.TabIndex = 23
        Me.Label11.Text = "Public Key :"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(488, 68)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(66, 13)
        Me.Label10.TabIndex = 22
        Me.Label10.Text = "Private Key :"
        '
        'txtPublicKey
        '
        Me.txtPublicKey.Enabled = False
        Me.txtPublicKey.Location = New System.Drawing.Point(557, 110)
        Me.txtPublicKey.Multiline = True
        Me.txtPublicKey.Name = "txtPublicKey"
        Me.txtPublicKey.ReadOnly = True
        Me.txtPublicKey.Size = New System.Drawing.Size(309, 42)
        Me.txtPublicKey.TabIndex = 21
        Me.txtPublicKey.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtCSR
        '
        Me.txtCSR.Enabled = False
        Me.txtCSR.Location = New System.Drawing.Point(557, 16)
        Me.txtCSR.Multiline = True
        Me.txtCSR.Name = "txtCSR"
        Me.txtCSR.ReadOnly = True
        Me.txtCSR.Size = New System.Drawing.Size(310, 49)
        Me.txtCSR.TabIndex = 19
        Me.txtCSR.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtPrivateKey
        '
        Me.txtPrivateKey.Enabled = False
        Me.txtPrivateKey.Location = New System.Drawing.Point(558, 68)
        Me.txtPrivateKey.Multiline = True
        Me.txtPrivateKey.Name = "txtPrivateKey"
        Me.txtPrivateKey.ReadOnly = True
        Me.txtPrivateKey.Size = New System.Drawing.Size(309, 40)
        Me.txtPrivateKey.TabIndex = 20
        Me.txtPrivateKey.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(64, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "No. of Invoices:"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(154, 216)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(310, 51)
        Me.Button4.TabIndex = 18
        Me.Button4.Text = "Create Key and CSR"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(46, 146)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(103, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Serial Number (SN):"
        '
        'txtSN
        '
        Me.txtSN.Enabled = False
        Me.txtSN.Location = New System.Drawing.Point(154, 185)
        Me.txtSN.Name = "txtSN"
        Me.txtSN.Size = New System.Drawing.Size(309, 20)
        Me.txtSN.TabIndex = 17
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(96, 125)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Inv Type:"
        '
        'txtInvType
        '
        Me.txtInvType.Location = New System.Drawing.Point(154, 164)
        Me.txtInvType.Name = "txtInvType"
        Me.txtInvType.Size = New System.Drawing.Size(309, 20)
        Me.txtInvType.TabIndex = 16
        Me.txtInvType.Text = "0111"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(66, 104)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(83, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Business Cates:"
        '
        'txtBusCate
        '
        Me.txtBusCate.Location = New System.Drawing.Point(154, 143)
        Me.txtBusCate.Name = "txtBusCate"
        Me.txtBusCate.Size = New System.Drawing.Size(309, 20)
        Me.txtBusCate.TabIndex = 15
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(73, 167)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(76, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Business Type:"
        '
        'txtAdd
        '
        Me.txtAdd.Location = New System.Drawing.Point(154, 122)
        Me.txtAdd.Name = "txtAdd"
        Me.txtAdd.Size = New System.Drawing.Size(309, 20)
        Me.txtAdd.TabIndex = 14
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(45, 40)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(105, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Common Name (CN):"
        '
        'txtContry
        '
        Me.txtContry.Enabled = False
        Me.txtContry.Location = New System.Drawing.Point(154, 101)
        Me.txtContry.Name = "txtContry"
        Me.txtContry.Size = New System.Drawing.Size(309, 20)
        Me.txtContry.TabIndex = 13
        Me.txtContry.Text = "SA"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(23, 82)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(127, 13)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Organization ID (ID/Tax):"
        '
        'txtOID
        '
        Me.txtOID.Location = New System.Drawing.Point(154, 58)
        Me.txtOID.MaxLength = 15
        Me.txtOID.Name = "txtOID"
        Me.txtOID.Size = New System.Drawing.Size(309, 20)
        Me.txtOID.TabIndex = 12
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(47, 188)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(102, 13)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "Organization Unit(O):"
        '
        'txtOUN
        '
        Me.txtOUN.Location = New System.Drawing.Point(154, 79)
        Me.txtOUN.Name = "txtOUN"
        Me.txtOUN.Size = New System.Drawing.Size(309, 20)
        Me.txtOUN.TabIndex = 11
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(13, 61)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(137, 13)
        Me.Label9.TabIndex = 8
        Me.Label9.Text = "Organization Name(O Name):"
        '
        'txtON
        '
        Me.txtON.Location = New System.Drawing.Point(154, 37)
        Me.txtON.Name = "txtON"
        Me.txtON.Size = New System.Drawing.Size(309, 20)
        Me.txtON.TabIndex = 10
        '
        'txtCN
        '
        Me.txtCN.Location = New System.Drawing.Point(154, 16)
        Me.txtCN.Name = "txtCN"
        Me.txtCN.Size = New System.Drawing.Size(309, 20)
        Me.txtCN.TabIndex = 9
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Cert)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(885, 305)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Issue Compliance CSID"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Cert
        '
        Me.Cert.Controls.Add(Me.Label20)
        Me.Cert.Controls.Add(Me.txtCertRequestID)
        Me.Cert.Controls.Add(Me.Button5)
        Me.Cert.Controls.Add(Me.Label15)
        Me.Cert.Controls.Add(Me.txtCCert)
        Me.Cert.Controls.Add(Me.Label14)
        Me.Cert.Controls.Add(Me.txtCertPass)
        Me.Cert.Controls.Add(Me.Label12)
        Me.Cert.Controls.Add(Me.Label13)
        Me.Cert.Controls.Add(Me.txtOTPPass)
        Me.Cert.Controls.Add(Me.txtOTPUser)
        Me.Cert.Controls.Add(Me.cmdIssueCCSID)
        Me.Cert.Location = New System.Drawing.Point(9, 3)
        Me.Cert.Name = "Cert"
        Me.Cert.Size = New System.Drawing.Size(873, 288)
        Me.Cert.TabIndex = 24
        Me.Cert.TabStop = False
        Me.Cert.Text = "Compliance Cert. and OTP"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(25, 92)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(93, 13)
        Me.Label20.TabIndex = 36
        Me.Label20.Text = "Cert RequestID :"
        '
        'txtCertRequestID
        '
        Me.txtCertRequestID.BackColor = System.Drawing.SystemColors.ControlLight
        Me.txtCertRequestID.Location = New System.Drawing.Point(120, 90)
        Me.txtCertRequestID.Name = "txtCertRequestID"
        Me.txtCertRequestID.Size = New System.Drawing.Size(309, 20)
        Me.txtCertRequestID.TabIndex = 35
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(120, 162)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(311, 40)
        Me.Button5.TabIndex = 34
        Me.Button5.Text = "Delete Compliance Cert and OTP"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(463, 32)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(95, 13)
        Me.Label15.TabIndex = 31
        Me.Label15.Text = "Compliance Cert :"
        '
        'txtCCert
        '
        Me.txtCCert.Enabled = False
        Me.txtCCert.Location = New System.Drawing.Point(558, 27)
        Me.txtCCert.Multiline = True
        Me.txtCCert.Name = "txtCCert"
        Me.txtCCert.ReadOnly = True
        Me.txtCCert.Size = New System.Drawing.Size(309, 64)
        Me.txtCCert.TabIndex = 30
        Me.txtCCert.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(30, 72)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(88, 13)
        Me.Label14.TabIndex = 27
        Me.Label14.Text = "Certificate Pass.:"
        '
        'txtCertPass
        '
        Me.txtCertPass.Location = New System.Drawing.Point(120, 69)
        Me.txtCertPass.Name = "txtCertPass"
        Me.txtCertPass.Size = New System.Drawing.Size(309, 20)
        Me.txtCertPass.TabIndex = 28
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(30, 30)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(89, 13)
        Me.Label12.TabIndex = 23
        Me.Label12.Text = "OTP User Name :"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(36, 51)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(83, 13)
        Me.Label13.TabIndex = 24
        Me.Label13.Text = "OTP Password:"
        '
        'txtOTPPass
        '
        Me.txtOTPPass.Location = New System.Drawing.Point(120, 48)
        Me.txtOTPPass.Name = "txtOTPPass"
        Me.txtOTPPass.Size = New System.Drawing.Size(309, 20)
        Me.txtOTPPass.TabIndex = 26
        Me.txtOTPPass.Text = "123456"
        '
        'txtOTPUser
        '
        Me.txtOTPUser.Location = New System.Drawing.Point(120, 27)
        Me.txtOTPUser.Name = "txtOTPUser"
        Me.txtOTPUser.Size = New System.Drawing.Size(309, 20)
        Me.txtOTPUser.TabIndex = 25
        Me.txtOTPUser.Text = "TESTEZ"
        '
        'cmdIssueCCSID
        '
        Me.cmdIssueCCSID.Location = New System.Drawing.Point(120, 116)
        Me.cmdIssueCCSID.Name = "cmdIssueCCSID"
        Me.cmdIssueCCSID.Size = New System.Drawing.Size(311, 40)
        Me.cmdIssueCCSID.TabIndex = 22
        Me.cmdIssueCCSID.Text = "Issue Compliance CSID"
        Me.cmdIssueCCSID.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.pnl)
        Me.TabPage4.Controls.Add(Me.Label23)
        Me.TabPage4.Controls.Add(Me.Label24)
        Me.TabPage4.Controls.Add(Me.Label25)
        Me.TabPage4.Controls.Add(Me.Label22)
        Me.TabPage4.Controls.Add(Me.Label21)
        Me.TabPage4.Controls.Add(Me.lblInv)
        Me.TabPage4.Controls.Add(Me.txtCSInv)
        Me.TabPage4.Controls.Add(Me.txtRSInv)
        Me.TabPage4.Controls.Add(Me.txtSInv)
        Me.TabPage4.Controls.Add(Me.txtCInv)
        Me.TabPage4.Controls.Add(Me.txtRInv)
        Me.TabPage4.Controls.Add(Me.txtInv)
        Me.TabPage4.Controls.Add(Me.cmdCompliance)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(885, 305)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Verify Compliance"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'pnl
        '
        Me.pnl.Location = New System.Drawing.Point(416, 19)
        Me.pnl.Name = "pnl"
        Me.pnl.Size = New System.Drawing.Size(41, 26)
        Me.pnl.TabIndex = 56
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(40, 147)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(109, 13)
        Me.Label23.TabIndex = 55
        Me.Label23.Text = "Compliance Invoices:"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(36, 125)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(113, 13)
        Me.Label24.TabIndex = 54
        Me.Label24.Text = "Compliance Invoices:"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(56, 102)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(93, 13)
        Me.Label25.TabIndex = 53
        Me.Label25.Text = "C Invoice Return :"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(40, 68)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(109, 13)
        Me.Label22.TabIndex = 52
        Me.Label22.Text = "Compliance Invoices:"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(36, 45)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(113, 13)
        Me.Label21.TabIndex = 51
        Me.Label21.Text = "Compliance Invoices:"
        '
        'lblInv
        '
        Me.lblInv.AutoSize = True
        Me.lblInv.Location = New System.Drawing.Point(56, 22)
        Me.lblInv.Name = "lblInv"
        Me.lblInv.Size = New System.Drawing.Size(93, 13)
        Me.lblInv.TabIndex = 50
        Me.lblInv.Text = "Standard Invoice "
        '
        'txtCSInv
        '
        Me.txtCSInv.Enabled = False
        Me.txtCSInv.Location = New System.Drawing.Point(151, 146)
        Me.txtCSInv.Name = "txtCSInv"
        Me.txtCSInv.Size = New System.Drawing.Size(259, 20)
        Me.txtCSInv.TabIndex = 49
        '
        'txtRSInv
        '
        Me.txtRSInv.Enabled = False
        Me.txtRSInv.Location = New System.Drawing.Point(151, 123)
        Me.txtRSInv.Name = "txtRSInv"
        Me.txtRSInv.Size = New System.Drawing.Size(259, 20)
        Me.txtRSInv.TabIndex = 48
        '
        'txtSInv
        '
        Me.txtSInv.Enabled = False
        Me.txtSInv.Location = New System.Drawing.Point(151, 99)
        Me.txtSInv.Name = "txtSInv"
        Me.txtSInv.Size = New System.Drawing.Size(259, 20)
        Me.txtSInv.TabIndex = 47
        '
        'txtCInv
        '
        Me.txtCInv.Enabled = False
        Me.txtCInv.Location = New System.Drawing.Point(151, 65)
        Me.txtCInv.Name = "txtCInv"
        Me.txtCInv.Size = New System.Drawing.Size(259, 20)
        Me.txtCInv.TabIndex = 46
        '
        'txtRInv
        '
        Me.txtRInv.Enabled = False
        Me.txtRInv.Location = New System.Drawing.Point(151, 42)
        Me.txtRInv.Name = "txtRInv"
        Me.txtRInv.Size = New System.Drawing.Size(259, 20)
        Me.txtRInv.TabIndex = 45
        '
        'txtInv
        '
        Me.txtInv.Enabled = False
        Me.txtInv.Location = New System.Drawing.Point(151, 19)
        Me.txtInv.Name = "txtInv"
        Me.txtInv.Size = New System.Drawing.Size(259, 20)
        Me.txtInv.TabIndex = 43
        '
        'cmdCompliance
        '
        Me.cmdCompliance.Location = New System.Drawing.Point(151, 168)
        Me.cmdCompliance.Name = "cmdCompliance"
        Me.cmdCompliance.Size = New System.Drawing.Size(259, 38)
        Me.cmdCompliance.TabIndex = 44
        Me.cmdCompliance.Text = "Confirm"
        Me.cmdCompliance.UseVisualStyleBackColor = True
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.GroupBox2)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(885, 305)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Generate PCSID"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Button6)
        Me.GroupBox2.Controls.Add(Me.Label18)
        Me.GroupBox2.Controls.Add(Me.txtPCert)
        Me.GroupBox2.Controls.Add(Me.Label16)
        Me.GroupBox2.Controls.Add(Me.Label17)
        Me.GroupBox2.Controls.Add(Me.txtPOTPPass)
        Me.GroupBox2.Controls.Add(Me.txtPOTPUser)
        Me.GroupBox2.Controls.Add(Me.cmdIssuePCSID)
        Me.GroupBox2.Controls.Add(Me.cmdReNewPCSID)
        Me.GroupBox2.Location = New System.Drawing.Point(11, 14)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(873, 288)
        Me.GroupBox2.TabIndex = 35
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Parameter Setting "
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(114, 167)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(311, 40)
        Me.Button6.TabIndex = 39
        Me.Button6.Text = "Delete Prod Cert and OTP"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(461, 27)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(92, 13)
        Me.Label18.TabIndex = 38
        Me.Label18.Text = "Prod Cert           :"
        '
        'txtPCert
        '
        Me.txtPCert.Enabled = False
        Me.txtPCert.Location = New System.Drawing.Point(554, 24)
        Me.txtPCert.Multiline = True
        Me.txtPCert.Name = "txtPCert"
        Me.txtPCert.ReadOnly = True
        Me.txtPCert.Size = New System.Drawing.Size(309, 90)
        Me.txtPCert.TabIndex = 37
        Me.txtPCert.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(25, 30)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(89, 13)
        Me.Label16.TabIndex = 33
        Me.Label16.Text = "OTP User Name :"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(31, 51)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(83, 13)
        Me.Label17.TabIndex = 34
        Me.Label17.Text = "OTP Password:"
        '
        'txtPOTPPass
        '
        Me.txtPOTPPass.Location = New System.Drawing.Point(115, 48)
        Me.txtPOTPPass.Name = "txtPOTPPass"
        Me.txtPOTPPass.Size = New System.Drawing.Size(309, 20)
        Me.txtPOTPPass.TabIndex = 36
        Me.txtPOTPPass.Text = "123456"
        '
        'txtPOTPUser
        '
        Me.txtPOTPUser.Location = New System.Drawing.Point(115, 27)
        Me.txtPOTPUser.Name = "txtPOTPUser"
        Me.txtPOTPUser.Size = New System.Drawing.Size(309, 20)
        Me.txtPOTPUser.TabIndex = 35
        Me.txtPOTPUser.Text = "TESTEZ"
        '
        'cmdIssuePCSID
        '
        Me.cmdIssuePCSID.Location = New System.Drawing.Point(114, 78)
        Me.cmdIssuePCSID.Name = "cmdIssuePCSID"
        Me.cmdIssuePCSID.Size = New System.Drawing.Size(311, 40)
        Me.cmdIssuePCSID.TabIndex = 32
        Me.cmdIssuePCSID.Text = "Issue Prod CSID"
        Me.cmdIssuePCSID.UseVisualStyleBackColor = True
        '
        'cmdReNewPCSID
        '
        Me.cmdReNewPCSID.Location = New System.Drawing.Point(113, 122)
        Me.cmdReNewPCSID.Name = "cmdReNewPCSID"
        Me.cmdReNewPCSID.Size = New System.Drawing.Size(311, 40)
        Me.cmdReNewPCSID.TabIndex = 29
        Me.cmdReNewPCSID.Text = "ReNew Production Compliance CSID"
        Me.cmdReNewPCSID.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 1
        '
        'frmWazard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(914, 387)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdBack)
        Me.Controls.Add(Me.cmdNext)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmWazard"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmWazard"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.Cert.ResumeLayout(False)
        Me.Cert.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdNext As Button
    Friend WithEvents cmdBack As Button
    Friend WithEvents cmdCancel As Button
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents RadioButton3 As RadioButton
    Friend WithEvents RadioButton2 As RadioButton
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents TabPage4 As TabPage
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label19 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents txtPublicKey As TextBox
    Friend WithEvents txtCSR As TextBox
    Friend WithEvents txtPrivateKey As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Button4 As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents txtSN As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents txtInvType As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents txtBusCate As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents txtAdd As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents txtContry As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents txtOID As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents txtOUN As TextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents txtON As TextBox
    Friend WithEvents txtCN As TextBox
    Friend WithEvents Cert As GroupBox
    Friend WithEvents Label20 As Label
    Friend WithEvents txtCertRequestID As TextBox
    Friend WithEvents Button5 As Button
    Friend WithEvents Label15 As Label
    Friend WithEvents txtCCert As TextBox
    Friend WithEvents Label14 As Label
    Friend WithEvents txtCertPass As TextBox
    Friend WithEvents Label12 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents txtOTPPass As TextBox
    Friend WithEvents txtOTPUser As TextBox
    Friend WithEvents cmdIssueCCSID As Button
    Friend WithEvents TabPage5 As TabPage
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Button6 As Button
    Friend WithEvents Label18 As Label
    Friend WithEvents txtPCert As TextBox
    Friend WithEvents Label16 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents txtPOTPPass As TextBox
    Friend WithEvents txtPOTPUser As TextBox
    Friend WithEvents cmdIssuePCSID As Button
    Friend WithEvents cmdReNewPCSID As Button
    Friend WithEvents txtCSInv As TextBox
    Friend WithEvents txtRSInv As TextBox
    Friend WithEvents txtSInv As TextBox
    Friend WithEvents txtCInv As TextBox
    Friend WithEvents txtRInv As TextBox
    Friend WithEvents txtInv As TextBox
    Friend WithEvents cmdCompliance As Button
    Friend WithEvents Label21 As Label
    Friend WithEvents lblInv As Label
    Friend WithEvents Label23 As Label
    Friend WithEvents Label24 As Label
    Friend WithEvents Label25 As Label
    Friend WithEvents Label22 As Label
    Friend WithEvents pnl As Panel
    Friend WithEvents Timer1 As Timer
    Friend WithEvents PictureBox1 As PictureBox
End Class
