<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCer
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtCN = New System.Windows.Forms.TextBox()
        Me.txtON = New System.Windows.Forms.TextBox()
        Me.txtOUN = New System.Windows.Forms.TextBox()
        Me.txtOID = New System.Windows.Forms.TextBox()
        Me.txtContry = New System.Windows.Forms.TextBox()
        Me.txtAdd = New System.Windows.Forms.TextBox()
        Me.txtBusCate = New System.Windows.Forms.TextBox()
        Me.txtInvType = New System.Windows.Forms.TextBox()
        Me.txtSN = New System.Windows.Forms.TextBox()
        Me.txtCSR = New System.Windows.Forms.TextBox()
        Me.txtPrivateKey = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtPublicKey = New System.Windows.Forms.TextBox()
        Me.Cert = New System.Windows.Forms.GroupBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txtCertRequestID = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtCCert = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtCertPass = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtOTPPass = New System.Windows.Forms.TextBox()
        Me.txtOTPUser = New System.Windows.Forms.TextBox()
        Me.cmdCreate = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.txtPCert = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtPOTPPass = New System.Windows.Forms.TextBox()
        Me.txtPOTPUser = New System.Windows.Forms.TextBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.Cert.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(64, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Common name :"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(46, 146)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(103, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Business category :"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(96, 125)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Address :"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(66, 104)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(83, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Organization :"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(73, 167)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(76, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Invoice type :"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(45, 40)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(105, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Organization unit :"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(23, 61)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(127, 13)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Organization identifier :"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(47, 188)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(102, 13)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "Serial Number   :"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(13, 82)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(137, 13)
        Me.Label9.TabIndex = 8
        Me.Label9.Text = "Unit management name :"
        '
        'txtCN
        '
        Me.txtCN.Location = New System.Drawing.Point(154, 16)
        Me.txtCN.Name = "txtCN"
        Me.txtCN.ReadOnly = True
        Me.txtCN.Size = New System.Drawing.Size(309, 20)
        Me.txtCN.TabIndex = 9
        '
        'txtON
        '
        Me.txtON.Location = New System.Drawing.Point(154, 37)
        Me.txtON.Name = "txtON"
        Me.txtON.ReadOnly = True
        Me.txtON.Size = New System.Drawing.Size(309, 20)
        Me.txtON.TabIndex = 10
        '
        'txtOUN
        '
        Me.txtOUN.Location = New System.Drawing.Point(154, 58)
        Me.txtOUN.Name = "txtOUN"
        Me.txtOUN.ReadOnly = True
        Me.txtOUN.Size = New System.Drawing.Size(309, 20)
        Me.txtOUN.TabIndex = 11
        '
        'txtOID
        '
        Me.txtOID.Location = New System.Drawing.Point(154, 79)
        Me.txtOID.Name = "txtOID"
        Me.txtOID.ReadOnly = True
        Me.txtOID.Size = New System.Drawing.Size(309, 20)
        Me.txtOID.TabIndex = 12
        '
        'txtContry
        '
        Me.txtContry.Location = New System.Drawing.Point(154, 101)
        Me.txtContry.Name = "txtContry"
        Me.txtContry.ReadOnly = True
        Me.txtContry.Size = New System.Drawing.Size(309, 20)
        Me.txtContry.TabIndex = 13
        '
        'txtAdd
        '
        Me.txtAdd.Location = New System.Drawing.Point(154, 122)
        Me.txtAdd.Name = "txtAdd"
        Me.txtAdd.ReadOnly = True
        Me.txtAdd.Size = New System.Drawing.Size(309, 20)
        Me.txtAdd.TabIndex = 14
        '
        'txtBusCate
        '
        Me.txtBusCate.Location = New System.Drawing.Point(154, 143)
        Me.txtBusCate.Name = "txtBusCate"
        Me.txtBusCate.ReadOnly = True
        Me.txtBusCate.Size = New System.Drawing.Size(309, 20)
        Me.txtBusCate.TabIndex = 15
        '
        'txtInvType
        '
        Me.txtInvType.Location = New System.Drawing.Point(154, 164)
        Me.txtInvType.Name = "txtInvType"
        Me.txtInvType.ReadOnly = True
        Me.txtInvType.Size = New System.Drawing.Size(309, 20)
        Me.txtInvType.TabIndex = 16
        '
        'txtSN
        '
        Me.txtSN.Enabled = False
        Me.txtSN.Location = New System.Drawing.Point(154, 185)
        Me.txtSN.Name = "txtSN"
        Me.txtSN.ReadOnly = True
        Me.txtSN.Size = New System.Drawing.Size(309, 20)
        Me.txtSN.TabIndex = 17
        '
        'txtCSR
        '
        Me.txtCSR.Enabled = False
        Me.txtCSR.Location = New System.Drawing.Point(620, 53)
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
        Me.txtPrivateKey.Location = New System.Drawing.Point(620, 105)
        Me.txtPrivateKey.Multiline = True
        Me.txtPrivateKey.Name = "txtPrivateKey"
        Me.txtPrivateKey.ReadOnly = True
        Me.txtPrivateKey.Size = New System.Drawing.Size(309, 49)
        Me.txtPrivateKey.TabIndex = 20
        Me.txtPrivateKey.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.Controls.Add(Me.Label19)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.txtPublicKey)
        Me.GroupBox1.Controls.Add(Me.txtCSR)
        Me.GroupBox1.Controls.Add(Me.txtPrivateKey)
        Me.GroupBox1.Controls.Add(Me.Label1)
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
        Me.GroupBox1.Location = New System.Drawing.Point(7, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(939, 216)
        Me.GroupBox1.TabIndex = 21
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Taxpayer information"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.RadioButton1)
        Me.GroupBox3.Controls.Add(Me.RadioButton3)
        Me.GroupBox3.Controls.Add(Me.RadioButton2)
        Me.GroupBox3.Enabled = False
        Me.GroupBox3.Location = New System.Drawing.Point(496, 12)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(434, 35)
        Me.GroupBox3.TabIndex = 37
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Environment"
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Enabled = False
        Me.RadioButton1.Location = New System.Drawing.Point(88, 11)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(96, 17)
        Me.RadioButton1.TabIndex = 34
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "Core Release"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Enabled = False
        Me.RadioButton3.Location = New System.Drawing.Point(318, 12)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(111, 17)
        Me.RadioButton3.TabIndex = 36
        Me.RadioButton3.TabStop = True
        Me.RadioButton3.Text = "Developer Release"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Enabled = False
        Me.RadioButton2.Location = New System.Drawing.Point(201, 11)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(105, 17)
        Me.RadioButton2.TabIndex = 35
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "Test Simualtor"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(580, 55)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(34, 13)
        Me.Label19.TabIndex = 24
        Me.Label19.Text = "CSR :"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(557, 159)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(59, 13)
        Me.Label11.TabIndex = 23
        Me.Label11.Text = "PublicKey :"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(550, 108)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(66, 13)
        Me.Label10.TabIndex = 22
        Me.Label10.Text = "Private Key :"
        '
        'txtPublicKey
        '
        Me.txtPublicKey.Enabled = False
        Me.txtPublicKey.Location = New System.Drawing.Point(620, 156)
        Me.txtPublicKey.Multiline = True
        Me.txtPublicKey.Name = "txtPublicKey"
        Me.txtPublicKey.ReadOnly = True
        Me.txtPublicKey.Size = New System.Drawing.Size(309, 49)
        Me.txtPublicKey.TabIndex = 21
        Me.txtPublicKey.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Cert
        '
        Me.Cert.Controls.Add(Me.Label20)
        Me.Cert.Controls.Add(Me.txtCertRequestID)
        Me.Cert.Controls.Add(Me.Label15)
        Me.Cert.Controls.Add(Me.txtCCert)
        Me.Cert.Controls.Add(Me.Label14)
        Me.Cert.Controls.Add(Me.txtCertPass)
        Me.Cert.Controls.Add(Me.Label12)
        Me.Cert.Controls.Add(Me.Label13)
        Me.Cert.Controls.Add(Me.txtOTPPass)
        Me.Cert.Controls.Add(Me.txtOTPUser)
        Me.Cert.Location = New System.Drawing.Point(7, 226)
        Me.Cert.Name = "Cert"
        Me.Cert.Size = New System.Drawing.Size(483, 157)
        Me.Cert.TabIndex = 23
        Me.Cert.TabStop = False
        Me.Cert.Text = "Production  certificate "
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(59, 83)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(93, 13)
        Me.Label20.TabIndex = 36
        Me.Label20.Text = "CertRequest ID :"
        '
        'txtCertRequestID
        '
        Me.txtCertRequestID.BackColor = System.Drawing.SystemColors.ControlLight
        Me.txtCertRequestID.Location = New System.Drawing.Point(154, 81)
        Me.txtCertRequestID.Name = "txtCertRequestID"
        Me.txtCertRequestID.Size = New System.Drawing.Size(309, 20)
        Me.txtCertRequestID.TabIndex = 35
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(57, 105)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(95, 13)
        Me.Label15.TabIndex = 31
        Me.Label15.Text = "Certificate value :"
        '
        'txtCCert
        '
        Me.txtCCert.Enabled = False
        Me.txtCCert.Location = New System.Drawing.Point(154, 105)
        Me.txtCCert.Multiline = True
        Me.txtCCert.Name = "txtCCert"
        Me.txtCCert.ReadOnly = True
        Me.txtCCert.Size = New System.Drawing.Size(309, 41)
        Me.txtCCert.TabIndex = 30
        Me.txtCCert.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(64, 63)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(88, 13)
        Me.Label14.TabIndex = 27
        Me.Label14.Text = "Certificate pass :"
        '
        'txtCertPass
        '
        Me.txtCertPass.Location = New System.Drawing.Point(154, 60)
        Me.txtCertPass.Name = "txtCertPass"
        Me.txtCertPass.Size = New System.Drawing.Size(309, 20)
        Me.txtCertPass.TabIndex = 28
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(64, 21)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(89, 13)
        Me.Label12.TabIndex = 23
        Me.Label12.Text = "OTP user name :"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(70, 42)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(83, 13)
        Me.Label13.TabIndex = 24
        Me.Label13.Text = "OTP password :"
        '
        'txtOTPPass
        '
        Me.txtOTPPass.Location = New System.Drawing.Point(154, 39)
        Me.txtOTPPass.Name = "txtOTPPass"
        Me.txtOTPPass.Size = New System.Drawing.Size(309, 20)
        Me.txtOTPPass.TabIndex = 26
        Me.txtOTPPass.Text = "YOUR_OTP"
        '
        'txtOTPUser
        '
        Me.txtOTPUser.Location = New System.Drawing.Point(154, 18)
        Me.txtOTPUser.Name = "txtOTPUser"
        Me.txtOTPUser.Size = New System.Drawing.Size(309, 20)
        Me.txtOTPUser.TabIndex = 25
        Me.txtOTPUser.Text = "YOUR_OTP_USER"
        '
        'cmdCreate
        '
        Me.cmdCreate.Location = New System.Drawing.Point(7, 389)
        Me.cmdCreate.Name = "cmdCreate"
        Me.cmdCreate.Size = New System.Drawing.Size(151, 41)
        Me.cmdCreate.TabIndex = 37
        Me.cmdCreate.Text = "Create Complinace Certificate"
        Me.cmdCreate.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label18)
        Me.GroupBox2.Controls.Add(Me.txtPCert)
        Me.GroupBox2.Controls.Add(Me.Label16)
        Me.GroupBox2.Controls.Add(Me.Label17)
        Me.GroupBox2.Controls.Add(Me.txtPOTPPass)
        Me.GroupBox2.Controls.Add(Me.txtPOTPUser)
        Me.GroupBox2.Location = New System.Drawing.Point(503, 226)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(443, 157)
        Me.GroupBox2.TabIndex = 33
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Production certificate"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(31, 62)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(92, 13)
        Me.Label18.TabIndex = 38
        Me.Label18.Text = "Certificate value :"
        '
        'txtPCert
        '
        Me.txtPCert.Enabled = False
        Me.txtPCert.Location = New System.Drawing.Point(124, 59)
        Me.txtPCert.Multiline = True
        Me.txtPCert.Name = "txtPCert"
        Me.txtPCert.ReadOnly = True
        Me.txtPCert.Size = New System.Drawing.Size(309, 42)
        Me.txtPCert.TabIndex = 37
        Me.txtPCert.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(34, 17)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(89, 13)
        Me.Label16.TabIndex = 33
        Me.Label16.Text = "OTP user name :"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(40, 38)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(83, 13)
        Me.Label17.TabIndex = 34
        Me.Label17.Text = "OTP password :"
        '
        'txtPOTPPass
        '
        Me.txtPOTPPass.Location = New System.Drawing.Point(124, 35)
        Me.txtPOTPPass.Name = "txtPOTPPass"
        Me.txtPOTPPass.Size = New System.Drawing.Size(309, 20)
        Me.txtPOTPPass.TabIndex = 36
        Me.txtPOTPPass.Text = "YOUR_OTP"
        '
        'txtPOTPUser
        '
        Me.txtPOTPUser.Location = New System.Drawing.Point(124, 14)
        Me.txtPOTPUser.Name = "txtPOTPUser"
        Me.txtPOTPUser.Size = New System.Drawing.Size(309, 20)
        Me.txtPOTPUser.TabIndex = 35
        Me.txtPOTPUser.Text = "YOUR_OTP_USER"
        '
        'frmCer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(958, 436)
        Me.Controls.Add(Me.cmdCreate)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Cert)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmCer"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Certificate"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.Cert.ResumeLayout(False)
        Me.Cert.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents txtCN As TextBox
    Friend WithEvents txtON As TextBox
    Friend WithEvents txtOUN As TextBox
    Friend WithEvents txtOID As TextBox
    Friend WithEvents txtContry As TextBox
    Friend WithEvents txtAdd As TextBox
    Friend WithEvents txtBusCate As TextBox
    Friend WithEvents txtInvType As TextBox
    Friend WithEvents txtSN As TextBox
    Friend WithEvents txtCSR As TextBox
    Friend WithEvents txtPrivateKey As TextBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label11 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents txtPublicKey As TextBox
    Friend WithEvents Cert As GroupBox
    Friend WithEvents Label14 As Label
    Friend WithEvents txtCertPass As TextBox
    Friend WithEvents Label12 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents txtOTPPass As TextBox
    Friend WithEvents txtOTPUser As TextBox
    Friend WithEvents txtCCert As TextBox
    Friend WithEvents Label15 As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label18 As Label
    Friend WithEvents txtPCert As TextBox
    Friend WithEvents Label16 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents txtPOTPPass As TextBox
    Friend WithEvents txtPOTPUser As TextBox
    Friend WithEvents Label19 As Label
    Friend WithEvents RadioButton3 As RadioButton
    Friend WithEvents RadioButton2 As RadioButton
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents Label20 As Label
    Friend WithEvents txtCertRequestID As TextBox
    Friend WithEvents cmdCreate As Button
    Friend WithEvents GroupBox3 As GroupBox
End Class
