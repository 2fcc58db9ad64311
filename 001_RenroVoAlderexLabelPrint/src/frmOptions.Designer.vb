<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOptions))
    Me.lblOptionName = New System.Windows.Forms.Label()
    Me.lblSeparator = New System.Windows.Forms.Label()
    Me.btnOK = New System.Windows.Forms.Button()
    Me.btnCancel = New System.Windows.Forms.Button()
    Me.lblSQLConnectionString = New System.Windows.Forms.Label()
    Me.txtSQLConnectionString = New System.Windows.Forms.TextBox()
    Me.btnSQLTest = New System.Windows.Forms.Button()
    Me.lblCurrentPassword = New System.Windows.Forms.Label()
    Me.txtCurrentPassword = New System.Windows.Forms.TextBox()
    Me.lblNewPassword1 = New System.Windows.Forms.Label()
    Me.txtNewPassword1 = New System.Windows.Forms.TextBox()
    Me.lblNewPassword2 = New System.Windows.Forms.Label()
    Me.txtNewPassword2 = New System.Windows.Forms.TextBox()
    Me.btnSetNewPassword = New System.Windows.Forms.Button()
    Me.chkEnableEmailNotifications = New System.Windows.Forms.CheckBox()
    Me.lblSMTPServerName = New System.Windows.Forms.Label()
    Me.txtSMTPServerName = New System.Windows.Forms.TextBox()
    Me.lblFromAdrs = New System.Windows.Forms.Label()
    Me.txtFromAddress = New System.Windows.Forms.TextBox()
    Me.lblToAddress = New System.Windows.Forms.Label()
    Me.txtToAddress = New System.Windows.Forms.TextBox()
    Me.lblSubject = New System.Windows.Forms.Label()
    Me.txtSubject = New System.Windows.Forms.TextBox()
    Me.btnSendTestEmail = New System.Windows.Forms.Button()
    Me.tbcPanels = New System.Windows.Forms.TabControl()
    Me.tabGeneral = New System.Windows.Forms.TabPage()
    Me.cbEnableVerboseLogging = New System.Windows.Forms.CheckBox()
    Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
    Me.nudMsgTimeOut = New System.Windows.Forms.NumericUpDown()
    Me.Label8 = New System.Windows.Forms.Label()
    Me.tabComponets = New System.Windows.Forms.TabPage()
    Me.nudPort = New System.Windows.Forms.NumericUpDown()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.txtListenerIPAddr = New System.Windows.Forms.TextBox()
    Me.Label14 = New System.Windows.Forms.Label()
    Me.txtPrinterIPAddr = New System.Windows.Forms.TextBox()
    Me.Label13 = New System.Windows.Forms.Label()
    Me.Label7 = New System.Windows.Forms.Label()
    Me.txtCoreEndPointName = New System.Windows.Forms.TextBox()
    Me.tabSecurity = New System.Windows.Forms.TabPage()
    Me.GroupBox1 = New System.Windows.Forms.GroupBox()
    Me.GroupBox2 = New System.Windows.Forms.GroupBox()
    Me.txtPassword2Current = New System.Windows.Forms.TextBox()
    Me.txtPassword2New1 = New System.Windows.Forms.TextBox()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.txtPassword2New2 = New System.Windows.Forms.TextBox()
    Me.Label5 = New System.Windows.Forms.Label()
    Me.btnSetNewPassword2 = New System.Windows.Forms.Button()
    Me.Label4 = New System.Windows.Forms.Label()
    Me.tabDatabase = New System.Windows.Forms.TabPage()
    Me.tabEmailNotification = New System.Windows.Forms.TabPage()
    Me.tlpMenu = New System.Windows.Forms.TableLayoutPanel()
    Me.btnSecurity = New System.Windows.Forms.Button()
    Me.btnComponets = New System.Windows.Forms.Button()
    Me.btnGeneral = New System.Windows.Forms.Button()
    Me.lblVersion = New System.Windows.Forms.Label()
    Me.oskbOptions = New RenleTro.OnScreenKeyboardButton()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.Label6 = New System.Windows.Forms.Label()
    Me.Label9 = New System.Windows.Forms.Label()
    Me.Label10 = New System.Windows.Forms.Label()
    Me.txtStationName = New System.Windows.Forms.TextBox()
    Me.nudPlant = New System.Windows.Forms.NumericUpDown()
    Me.nudStation = New System.Windows.Forms.NumericUpDown()
    Me.nudTagType = New System.Windows.Forms.NumericUpDown()
    Me.tbcPanels.SuspendLayout()
    Me.tabGeneral.SuspendLayout()
    CType(Me.nudMsgTimeOut, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.tabComponets.SuspendLayout()
    CType(Me.nudPort, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.tabSecurity.SuspendLayout()
    Me.GroupBox1.SuspendLayout()
    Me.GroupBox2.SuspendLayout()
    Me.tabDatabase.SuspendLayout()
    Me.tabEmailNotification.SuspendLayout()
    Me.tlpMenu.SuspendLayout()
    CType(Me.nudPlant, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.nudStation, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.nudTagType, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'lblOptionName
    '
    Me.lblOptionName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblOptionName.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
    Me.lblOptionName.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblOptionName.Location = New System.Drawing.Point(197, 12)
    Me.lblOptionName.Margin = New System.Windows.Forms.Padding(3)
    Me.lblOptionName.Name = "lblOptionName"
    Me.lblOptionName.Size = New System.Drawing.Size(568, 24)
    Me.lblOptionName.TabIndex = 1
    Me.lblOptionName.Text = "OptionName"
    '
    'lblSeparator
    '
    Me.lblSeparator.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblSeparator.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.lblSeparator.Location = New System.Drawing.Point(197, 413)
    Me.lblSeparator.Name = "lblSeparator"
    Me.lblSeparator.Size = New System.Drawing.Size(567, 2)
    Me.lblSeparator.TabIndex = 3
    '
    'btnOK
    '
    Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnOK.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnOK.Location = New System.Drawing.Point(544, 429)
    Me.btnOK.Name = "btnOK"
    Me.btnOK.Size = New System.Drawing.Size(99, 41)
    Me.btnOK.TabIndex = 0
    Me.btnOK.Text = "OK"
    Me.btnOK.UseVisualStyleBackColor = True
    '
    'btnCancel
    '
    Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.btnCancel.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnCancel.Location = New System.Drawing.Point(665, 429)
    Me.btnCancel.Name = "btnCancel"
    Me.btnCancel.Size = New System.Drawing.Size(99, 41)
    Me.btnCancel.TabIndex = 1
    Me.btnCancel.Text = "Cancel"
    Me.btnCancel.UseVisualStyleBackColor = True
    '
    'lblSQLConnectionString
    '
    Me.lblSQLConnectionString.AutoSize = True
    Me.lblSQLConnectionString.Location = New System.Drawing.Point(12, 28)
    Me.lblSQLConnectionString.Name = "lblSQLConnectionString"
    Me.lblSQLConnectionString.Size = New System.Drawing.Size(191, 13)
    Me.lblSQLConnectionString.TabIndex = 0
    Me.lblSQLConnectionString.Text = "SQL Server Connection String:"
    '
    'txtSQLConnectionString
    '
    Me.txtSQLConnectionString.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtSQLConnectionString.Location = New System.Drawing.Point(15, 47)
    Me.txtSQLConnectionString.Name = "txtSQLConnectionString"
    Me.txtSQLConnectionString.Size = New System.Drawing.Size(516, 20)
    Me.txtSQLConnectionString.TabIndex = 0
    '
    'btnSQLTest
    '
    Me.btnSQLTest.Location = New System.Drawing.Point(15, 73)
    Me.btnSQLTest.Name = "btnSQLTest"
    Me.btnSQLTest.Size = New System.Drawing.Size(148, 23)
    Me.btnSQLTest.TabIndex = 1
    Me.btnSQLTest.Text = "Test DB Connection"
    Me.btnSQLTest.UseVisualStyleBackColor = True
    '
    'lblCurrentPassword
    '
    Me.lblCurrentPassword.AutoSize = True
    Me.lblCurrentPassword.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblCurrentPassword.Location = New System.Drawing.Point(83, 28)
    Me.lblCurrentPassword.Name = "lblCurrentPassword"
    Me.lblCurrentPassword.Size = New System.Drawing.Size(139, 20)
    Me.lblCurrentPassword.TabIndex = 0
    Me.lblCurrentPassword.Text = "Current Password:"
    '
    'txtCurrentPassword
    '
    Me.txtCurrentPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtCurrentPassword.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtCurrentPassword.Location = New System.Drawing.Point(228, 23)
    Me.txtCurrentPassword.Name = "txtCurrentPassword"
    Me.txtCurrentPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(9679)
    Me.txtCurrentPassword.Size = New System.Drawing.Size(218, 29)
    Me.txtCurrentPassword.TabIndex = 4
    '
    'lblNewPassword1
    '
    Me.lblNewPassword1.AutoSize = True
    Me.lblNewPassword1.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblNewPassword1.Location = New System.Drawing.Point(105, 62)
    Me.lblNewPassword1.Name = "lblNewPassword1"
    Me.lblNewPassword1.Size = New System.Drawing.Size(117, 20)
    Me.lblNewPassword1.TabIndex = 2
    Me.lblNewPassword1.Text = "New Password:"
    '
    'txtNewPassword1
    '
    Me.txtNewPassword1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtNewPassword1.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtNewPassword1.Location = New System.Drawing.Point(228, 57)
    Me.txtNewPassword1.Name = "txtNewPassword1"
    Me.txtNewPassword1.PasswordChar = Global.Microsoft.VisualBasic.ChrW(9679)
    Me.txtNewPassword1.Size = New System.Drawing.Size(218, 29)
    Me.txtNewPassword1.TabIndex = 5
    '
    'lblNewPassword2
    '
    Me.lblNewPassword2.AutoSize = True
    Me.lblNewPassword2.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblNewPassword2.Location = New System.Drawing.Point(38, 98)
    Me.lblNewPassword2.Name = "lblNewPassword2"
    Me.lblNewPassword2.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lblNewPassword2.Size = New System.Drawing.Size(184, 20)
    Me.lblNewPassword2.TabIndex = 4
    Me.lblNewPassword2.Text = "Confirm New Password:"
    '
    'txtNewPassword2
    '
    Me.txtNewPassword2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtNewPassword2.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtNewPassword2.Location = New System.Drawing.Point(228, 93)
    Me.txtNewPassword2.Name = "txtNewPassword2"
    Me.txtNewPassword2.PasswordChar = Global.Microsoft.VisualBasic.ChrW(9679)
    Me.txtNewPassword2.Size = New System.Drawing.Size(218, 29)
    Me.txtNewPassword2.TabIndex = 6
    '
    'btnSetNewPassword
    '
    Me.btnSetNewPassword.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnSetNewPassword.Location = New System.Drawing.Point(228, 129)
    Me.btnSetNewPassword.Name = "btnSetNewPassword"
    Me.btnSetNewPassword.Size = New System.Drawing.Size(196, 37)
    Me.btnSetNewPassword.TabIndex = 0
    Me.btnSetNewPassword.Text = "Set New Password"
    Me.btnSetNewPassword.UseVisualStyleBackColor = True
    '
    'chkEnableEmailNotifications
    '
    Me.chkEnableEmailNotifications.AutoSize = True
    Me.chkEnableEmailNotifications.Location = New System.Drawing.Point(12, 18)
    Me.chkEnableEmailNotifications.Name = "chkEnableEmailNotifications"
    Me.chkEnableEmailNotifications.Size = New System.Drawing.Size(151, 17)
    Me.chkEnableEmailNotifications.TabIndex = 0
    Me.chkEnableEmailNotifications.Text = "Enable Email Notifications"
    Me.chkEnableEmailNotifications.UseVisualStyleBackColor = True
    '
    'lblSMTPServerName
    '
    Me.lblSMTPServerName.AutoSize = True
    Me.lblSMTPServerName.Location = New System.Drawing.Point(28, 45)
    Me.lblSMTPServerName.Name = "lblSMTPServerName"
    Me.lblSMTPServerName.Size = New System.Drawing.Size(102, 13)
    Me.lblSMTPServerName.TabIndex = 1
    Me.lblSMTPServerName.Text = "SMTP Server Name:"
    '
    'txtSMTPServerName
    '
    Me.txtSMTPServerName.Location = New System.Drawing.Point(31, 63)
    Me.txtSMTPServerName.Name = "txtSMTPServerName"
    Me.txtSMTPServerName.Size = New System.Drawing.Size(316, 20)
    Me.txtSMTPServerName.TabIndex = 2
    '
    'lblFromAdrs
    '
    Me.lblFromAdrs.AutoSize = True
    Me.lblFromAdrs.Location = New System.Drawing.Point(28, 89)
    Me.lblFromAdrs.Name = "lblFromAdrs"
    Me.lblFromAdrs.Size = New System.Drawing.Size(74, 13)
    Me.lblFromAdrs.TabIndex = 3
    Me.lblFromAdrs.Text = "From Address:"
    '
    'txtFromAddress
    '
    Me.txtFromAddress.Location = New System.Drawing.Point(31, 107)
    Me.txtFromAddress.Name = "txtFromAddress"
    Me.txtFromAddress.Size = New System.Drawing.Size(316, 20)
    Me.txtFromAddress.TabIndex = 4
    '
    'lblToAddress
    '
    Me.lblToAddress.AutoSize = True
    Me.lblToAddress.Location = New System.Drawing.Point(28, 133)
    Me.lblToAddress.Name = "lblToAddress"
    Me.lblToAddress.Size = New System.Drawing.Size(64, 13)
    Me.lblToAddress.TabIndex = 5
    Me.lblToAddress.Text = "To Address:"
    '
    'txtToAddress
    '
    Me.txtToAddress.Location = New System.Drawing.Point(31, 151)
    Me.txtToAddress.Name = "txtToAddress"
    Me.txtToAddress.Size = New System.Drawing.Size(316, 20)
    Me.txtToAddress.TabIndex = 6
    '
    'lblSubject
    '
    Me.lblSubject.AutoSize = True
    Me.lblSubject.Location = New System.Drawing.Point(28, 177)
    Me.lblSubject.Name = "lblSubject"
    Me.lblSubject.Size = New System.Drawing.Size(46, 13)
    Me.lblSubject.TabIndex = 7
    Me.lblSubject.Text = "Subject:"
    '
    'txtSubject
    '
    Me.txtSubject.Location = New System.Drawing.Point(31, 195)
    Me.txtSubject.Name = "txtSubject"
    Me.txtSubject.Size = New System.Drawing.Size(316, 20)
    Me.txtSubject.TabIndex = 8
    '
    'btnSendTestEmail
    '
    Me.btnSendTestEmail.Location = New System.Drawing.Point(31, 230)
    Me.btnSendTestEmail.Name = "btnSendTestEmail"
    Me.btnSendTestEmail.Size = New System.Drawing.Size(107, 23)
    Me.btnSendTestEmail.TabIndex = 9
    Me.btnSendTestEmail.Text = "Send Test Email"
    Me.btnSendTestEmail.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.btnSendTestEmail.UseVisualStyleBackColor = True
    '
    'tbcPanels
    '
    Me.tbcPanels.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.tbcPanels.Appearance = System.Windows.Forms.TabAppearance.FlatButtons
    Me.tbcPanels.Controls.Add(Me.tabGeneral)
    Me.tbcPanels.Controls.Add(Me.tabComponets)
    Me.tbcPanels.Controls.Add(Me.tabSecurity)
    Me.tbcPanels.Controls.Add(Me.tabDatabase)
    Me.tbcPanels.Controls.Add(Me.tabEmailNotification)
    Me.tbcPanels.ItemSize = New System.Drawing.Size(0, 1)
    Me.tbcPanels.Location = New System.Drawing.Point(193, 42)
    Me.tbcPanels.Name = "tbcPanels"
    Me.tbcPanels.SelectedIndex = 0
    Me.tbcPanels.Size = New System.Drawing.Size(572, 368)
    Me.tbcPanels.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
    Me.tbcPanels.TabIndex = 4
    Me.tbcPanels.TabStop = False
    '
    'tabGeneral
    '
    Me.tabGeneral.Controls.Add(Me.nudTagType)
    Me.tabGeneral.Controls.Add(Me.nudStation)
    Me.tabGeneral.Controls.Add(Me.nudPlant)
    Me.tabGeneral.Controls.Add(Me.txtStationName)
    Me.tabGeneral.Controls.Add(Me.Label10)
    Me.tabGeneral.Controls.Add(Me.Label9)
    Me.tabGeneral.Controls.Add(Me.Label6)
    Me.tabGeneral.Controls.Add(Me.Label2)
    Me.tabGeneral.Controls.Add(Me.cbEnableVerboseLogging)
    Me.tabGeneral.Controls.Add(Me.nudMsgTimeOut)
    Me.tabGeneral.Controls.Add(Me.Label8)
    Me.tabGeneral.Location = New System.Drawing.Point(4, 5)
    Me.tabGeneral.Name = "tabGeneral"
    Me.tabGeneral.Padding = New System.Windows.Forms.Padding(3)
    Me.tabGeneral.Size = New System.Drawing.Size(564, 359)
    Me.tabGeneral.TabIndex = 2
    Me.tabGeneral.Text = "General"
    Me.tabGeneral.UseVisualStyleBackColor = True
    '
    'cbEnableVerboseLogging
    '
    Me.cbEnableVerboseLogging.Appearance = System.Windows.Forms.Appearance.Button
    Me.cbEnableVerboseLogging.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.cbEnableVerboseLogging.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cbEnableVerboseLogging.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.cbEnableVerboseLogging.ImageIndex = 1
    Me.cbEnableVerboseLogging.ImageList = Me.ImageList1
    Me.cbEnableVerboseLogging.Location = New System.Drawing.Point(143, 290)
    Me.cbEnableVerboseLogging.Name = "cbEnableVerboseLogging"
    Me.cbEnableVerboseLogging.Size = New System.Drawing.Size(270, 49)
    Me.cbEnableVerboseLogging.TabIndex = 102
    Me.cbEnableVerboseLogging.Text = "Enable Verbose Logging"
    Me.cbEnableVerboseLogging.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    Me.cbEnableVerboseLogging.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
    Me.cbEnableVerboseLogging.UseVisualStyleBackColor = True
    '
    'ImageList1
    '
    Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
    Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
    Me.ImageList1.Images.SetKeyName(0, "16_opt1.png")
    Me.ImageList1.Images.SetKeyName(1, "16_opt1.ico")
    '
    'nudMsgTimeOut
    '
    Me.nudMsgTimeOut.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.nudMsgTimeOut.Location = New System.Drawing.Point(428, 226)
    Me.nudMsgTimeOut.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
    Me.nudMsgTimeOut.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
    Me.nudMsgTimeOut.Name = "nudMsgTimeOut"
    Me.nudMsgTimeOut.Size = New System.Drawing.Size(58, 29)
    Me.nudMsgTimeOut.TabIndex = 101
    Me.nudMsgTimeOut.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    Me.nudMsgTimeOut.Value = New Decimal(New Integer() {2, 0, 0, 0})
    '
    'Label8
    '
    Me.Label8.AutoSize = True
    Me.Label8.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label8.Location = New System.Drawing.Point(93, 228)
    Me.Label8.Name = "Label8"
    Me.Label8.Size = New System.Drawing.Size(320, 24)
    Me.Label8.TabIndex = 100
    Me.Label8.Text = "Message Text Display Time Out (S):"
    '
    'tabComponets
    '
    Me.tabComponets.Controls.Add(Me.nudPort)
    Me.tabComponets.Controls.Add(Me.Label1)
    Me.tabComponets.Controls.Add(Me.txtListenerIPAddr)
    Me.tabComponets.Controls.Add(Me.Label14)
    Me.tabComponets.Controls.Add(Me.txtPrinterIPAddr)
    Me.tabComponets.Controls.Add(Me.Label13)
    Me.tabComponets.Controls.Add(Me.Label7)
    Me.tabComponets.Controls.Add(Me.txtCoreEndPointName)
    Me.tabComponets.Location = New System.Drawing.Point(4, 5)
    Me.tabComponets.Name = "tabComponets"
    Me.tabComponets.Padding = New System.Windows.Forms.Padding(3)
    Me.tabComponets.Size = New System.Drawing.Size(564, 359)
    Me.tabComponets.TabIndex = 4
    Me.tabComponets.Text = "Components"
    Me.tabComponets.UseVisualStyleBackColor = True
    '
    'nudPort
    '
    Me.nudPort.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.nudPort.Location = New System.Drawing.Point(263, 168)
    Me.nudPort.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
    Me.nudPort.Minimum = New Decimal(New Integer() {256, 0, 0, 0})
    Me.nudPort.Name = "nudPort"
    Me.nudPort.Size = New System.Drawing.Size(152, 29)
    Me.nudPort.TabIndex = 98
    Me.nudPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    Me.nudPort.Value = New Decimal(New Integer() {51998, 0, 0, 0})
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label1.Location = New System.Drawing.Point(94, 168)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(161, 24)
    Me.Label1.TabIndex = 97
    Me.Label1.Text = "Listener TCP Port:"
    '
    'txtListenerIPAddr
    '
    Me.txtListenerIPAddr.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtListenerIPAddr.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtListenerIPAddr.Location = New System.Drawing.Point(263, 112)
    Me.txtListenerIPAddr.Name = "txtListenerIPAddr"
    Me.txtListenerIPAddr.Size = New System.Drawing.Size(258, 29)
    Me.txtListenerIPAddr.TabIndex = 96
    '
    'Label14
    '
    Me.Label14.AutoSize = True
    Me.Label14.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label14.Location = New System.Drawing.Point(65, 115)
    Me.Label14.Name = "Label14"
    Me.Label14.Size = New System.Drawing.Size(190, 24)
    Me.Label14.TabIndex = 95
    Me.Label14.Text = "Listener IP Address:"
    '
    'txtPrinterIPAddr
    '
    Me.txtPrinterIPAddr.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtPrinterIPAddr.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtPrinterIPAddr.Location = New System.Drawing.Point(263, 66)
    Me.txtPrinterIPAddr.Name = "txtPrinterIPAddr"
    Me.txtPrinterIPAddr.Size = New System.Drawing.Size(258, 29)
    Me.txtPrinterIPAddr.TabIndex = 94
    '
    'Label13
    '
    Me.Label13.AutoSize = True
    Me.Label13.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label13.Location = New System.Drawing.Point(120, 69)
    Me.Label13.Name = "Label13"
    Me.Label13.Size = New System.Drawing.Size(136, 24)
    Me.Label13.TabIndex = 93
    Me.Label13.Text = "Priner IP Address:"
    '
    'Label7
    '
    Me.Label7.AutoSize = True
    Me.Label7.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label7.Location = New System.Drawing.Point(63, 20)
    Me.Label7.Name = "Label7"
    Me.Label7.Size = New System.Drawing.Size(193, 24)
    Me.Label7.TabIndex = 85
    Me.Label7.Text = "Core End Point Name:"
    '
    'txtCoreEndPointName
    '
    Me.txtCoreEndPointName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtCoreEndPointName.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtCoreEndPointName.Location = New System.Drawing.Point(263, 17)
    Me.txtCoreEndPointName.Name = "txtCoreEndPointName"
    Me.txtCoreEndPointName.Size = New System.Drawing.Size(258, 29)
    Me.txtCoreEndPointName.TabIndex = 86
    '
    'tabSecurity
    '
    Me.tabSecurity.Controls.Add(Me.GroupBox1)
    Me.tabSecurity.Controls.Add(Me.GroupBox2)
    Me.tabSecurity.Location = New System.Drawing.Point(4, 5)
    Me.tabSecurity.Name = "tabSecurity"
    Me.tabSecurity.Padding = New System.Windows.Forms.Padding(3)
    Me.tabSecurity.Size = New System.Drawing.Size(564, 359)
    Me.tabSecurity.TabIndex = 1
    Me.tabSecurity.Text = "Security"
    Me.tabSecurity.UseVisualStyleBackColor = True
    '
    'GroupBox1
    '
    Me.GroupBox1.Controls.Add(Me.lblCurrentPassword)
    Me.GroupBox1.Controls.Add(Me.btnSetNewPassword)
    Me.GroupBox1.Controls.Add(Me.txtNewPassword2)
    Me.GroupBox1.Controls.Add(Me.lblNewPassword2)
    Me.GroupBox1.Controls.Add(Me.txtNewPassword1)
    Me.GroupBox1.Controls.Add(Me.lblNewPassword1)
    Me.GroupBox1.Controls.Add(Me.txtCurrentPassword)
    Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.Size = New System.Drawing.Size(461, 173)
    Me.GroupBox1.TabIndex = 0
    Me.GroupBox1.TabStop = False
    Me.GroupBox1.Text = "Administrator Password"
    '
    'GroupBox2
    '
    Me.GroupBox2.Controls.Add(Me.txtPassword2Current)
    Me.GroupBox2.Controls.Add(Me.txtPassword2New1)
    Me.GroupBox2.Controls.Add(Me.Label3)
    Me.GroupBox2.Controls.Add(Me.txtPassword2New2)
    Me.GroupBox2.Controls.Add(Me.Label5)
    Me.GroupBox2.Controls.Add(Me.btnSetNewPassword2)
    Me.GroupBox2.Controls.Add(Me.Label4)
    Me.GroupBox2.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.GroupBox2.Location = New System.Drawing.Point(3, 182)
    Me.GroupBox2.Name = "GroupBox2"
    Me.GroupBox2.Size = New System.Drawing.Size(461, 178)
    Me.GroupBox2.TabIndex = 15
    Me.GroupBox2.TabStop = False
    Me.GroupBox2.Text = "Administrator Password 2"
    Me.GroupBox2.Visible = False
    '
    'txtPassword2Current
    '
    Me.txtPassword2Current.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtPassword2Current.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtPassword2Current.Location = New System.Drawing.Point(225, 28)
    Me.txtPassword2Current.Name = "txtPassword2Current"
    Me.txtPassword2Current.PasswordChar = Global.Microsoft.VisualBasic.ChrW(9679)
    Me.txtPassword2Current.Size = New System.Drawing.Size(218, 29)
    Me.txtPassword2Current.TabIndex = 0
    '
    'txtPassword2New1
    '
    Me.txtPassword2New1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtPassword2New1.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtPassword2New1.Location = New System.Drawing.Point(225, 62)
    Me.txtPassword2New1.Name = "txtPassword2New1"
    Me.txtPassword2New1.PasswordChar = Global.Microsoft.VisualBasic.ChrW(9679)
    Me.txtPassword2New1.Size = New System.Drawing.Size(218, 29)
    Me.txtPassword2New1.TabIndex = 1
    '
    'Label3
    '
    Me.Label3.AutoSize = True
    Me.Label3.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label3.Location = New System.Drawing.Point(80, 33)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(139, 20)
    Me.Label3.TabIndex = 7
    Me.Label3.Text = "Current Password:"
    '
    'txtPassword2New2
    '
    Me.txtPassword2New2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtPassword2New2.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtPassword2New2.Location = New System.Drawing.Point(225, 98)
    Me.txtPassword2New2.Name = "txtPassword2New2"
    Me.txtPassword2New2.PasswordChar = Global.Microsoft.VisualBasic.ChrW(9679)
    Me.txtPassword2New2.Size = New System.Drawing.Size(218, 29)
    Me.txtPassword2New2.TabIndex = 2
    '
    'Label5
    '
    Me.Label5.AutoSize = True
    Me.Label5.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label5.Location = New System.Drawing.Point(35, 103)
    Me.Label5.Name = "Label5"
    Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Label5.Size = New System.Drawing.Size(184, 20)
    Me.Label5.TabIndex = 11
    Me.Label5.Text = "Confirm New Password:"
    '
    'btnSetNewPassword2
    '
    Me.btnSetNewPassword2.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnSetNewPassword2.Location = New System.Drawing.Point(225, 134)
    Me.btnSetNewPassword2.Name = "btnSetNewPassword2"
    Me.btnSetNewPassword2.Size = New System.Drawing.Size(196, 37)
    Me.btnSetNewPassword2.TabIndex = 4
    Me.btnSetNewPassword2.Text = "Set New Password"
    Me.btnSetNewPassword2.UseVisualStyleBackColor = True
    '
    'Label4
    '
    Me.Label4.AutoSize = True
    Me.Label4.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label4.Location = New System.Drawing.Point(102, 67)
    Me.Label4.Name = "Label4"
    Me.Label4.Size = New System.Drawing.Size(117, 20)
    Me.Label4.TabIndex = 9
    Me.Label4.Text = "New Password:"
    '
    'tabDatabase
    '
    Me.tabDatabase.Controls.Add(Me.lblSQLConnectionString)
    Me.tabDatabase.Controls.Add(Me.txtSQLConnectionString)
    Me.tabDatabase.Controls.Add(Me.btnSQLTest)
    Me.tabDatabase.Location = New System.Drawing.Point(4, 5)
    Me.tabDatabase.Name = "tabDatabase"
    Me.tabDatabase.Size = New System.Drawing.Size(564, 359)
    Me.tabDatabase.TabIndex = 5
    Me.tabDatabase.Text = "Database"
    Me.tabDatabase.UseVisualStyleBackColor = True
    '
    'tabEmailNotification
    '
    Me.tabEmailNotification.Controls.Add(Me.chkEnableEmailNotifications)
    Me.tabEmailNotification.Controls.Add(Me.lblSMTPServerName)
    Me.tabEmailNotification.Controls.Add(Me.txtSMTPServerName)
    Me.tabEmailNotification.Controls.Add(Me.lblFromAdrs)
    Me.tabEmailNotification.Controls.Add(Me.txtFromAddress)
    Me.tabEmailNotification.Controls.Add(Me.lblToAddress)
    Me.tabEmailNotification.Controls.Add(Me.txtToAddress)
    Me.tabEmailNotification.Controls.Add(Me.lblSubject)
    Me.tabEmailNotification.Controls.Add(Me.txtSubject)
    Me.tabEmailNotification.Controls.Add(Me.btnSendTestEmail)
    Me.tabEmailNotification.Location = New System.Drawing.Point(4, 5)
    Me.tabEmailNotification.Name = "tabEmailNotification"
    Me.tabEmailNotification.Size = New System.Drawing.Size(564, 359)
    Me.tabEmailNotification.TabIndex = 6
    Me.tabEmailNotification.Text = "Email Notification"
    Me.tabEmailNotification.UseVisualStyleBackColor = True
    '
    'tlpMenu
    '
    Me.tlpMenu.ColumnCount = 1
    Me.tlpMenu.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.tlpMenu.Controls.Add(Me.btnSecurity, 0, 2)
    Me.tlpMenu.Controls.Add(Me.btnComponets, 0, 1)
    Me.tlpMenu.Controls.Add(Me.btnGeneral, 0, 0)
    Me.tlpMenu.Location = New System.Drawing.Point(3, 12)
    Me.tlpMenu.Name = "tlpMenu"
    Me.tlpMenu.RowCount = 6
    Me.tlpMenu.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
    Me.tlpMenu.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
    Me.tlpMenu.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
    Me.tlpMenu.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
    Me.tlpMenu.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
    Me.tlpMenu.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
    Me.tlpMenu.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.tlpMenu.Size = New System.Drawing.Size(188, 300)
    Me.tlpMenu.TabIndex = 0
    '
    'btnSecurity
    '
    Me.btnSecurity.Dock = System.Windows.Forms.DockStyle.Fill
    Me.btnSecurity.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnSecurity.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnSecurity.Location = New System.Drawing.Point(3, 103)
    Me.btnSecurity.Name = "btnSecurity"
    Me.btnSecurity.Size = New System.Drawing.Size(182, 44)
    Me.btnSecurity.TabIndex = 3
    Me.btnSecurity.Text = "Security"
    Me.btnSecurity.UseVisualStyleBackColor = True
    '
    'btnComponets
    '
    Me.btnComponets.Dock = System.Windows.Forms.DockStyle.Fill
    Me.btnComponets.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnComponets.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnComponets.Location = New System.Drawing.Point(3, 53)
    Me.btnComponets.Name = "btnComponets"
    Me.btnComponets.Size = New System.Drawing.Size(182, 44)
    Me.btnComponets.TabIndex = 1
    Me.btnComponets.Text = "Componets"
    Me.btnComponets.UseVisualStyleBackColor = True
    '
    'btnGeneral
    '
    Me.btnGeneral.Dock = System.Windows.Forms.DockStyle.Fill
    Me.btnGeneral.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnGeneral.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnGeneral.Location = New System.Drawing.Point(3, 3)
    Me.btnGeneral.Name = "btnGeneral"
    Me.btnGeneral.Size = New System.Drawing.Size(182, 44)
    Me.btnGeneral.TabIndex = 0
    Me.btnGeneral.Text = "General"
    Me.btnGeneral.UseVisualStyleBackColor = True
    '
    'lblVersion
    '
    Me.lblVersion.AutoSize = True
    Me.lblVersion.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblVersion.Location = New System.Drawing.Point(324, 440)
    Me.lblVersion.Name = "lblVersion"
    Me.lblVersion.Size = New System.Drawing.Size(119, 20)
    Me.lblVersion.TabIndex = 5
    Me.lblVersion.Tag = "Version {0}"
    Me.lblVersion.Text = "Version xx.xx.xx"
    '
    'oskbOptions
    '
    Me.oskbOptions.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.oskbOptions.FocusControl = Nothing
    Me.oskbOptions.Location = New System.Drawing.Point(197, 418)
    Me.oskbOptions.Name = "oskbOptions"
    Me.oskbOptions.Size = New System.Drawing.Size(77, 60)
    Me.oskbOptions.TabIndex = 13
    '
    'Label2
    '
    Me.Label2.AutoSize = True
    Me.Label2.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label2.Location = New System.Drawing.Point(357, 88)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(56, 24)
    Me.Label2.TabIndex = 103
    Me.Label2.Text = "Plant:"
    '
    'Label6
    '
    Me.Label6.AutoSize = True
    Me.Label6.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label6.Location = New System.Drawing.Point(342, 131)
    Me.Label6.Name = "Label6"
    Me.Label6.Size = New System.Drawing.Size(71, 24)
    Me.Label6.TabIndex = 104
    Me.Label6.Text = "Station:"
    '
    'Label9
    '
    Me.Label9.AutoSize = True
    Me.Label9.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label9.Location = New System.Drawing.Point(317, 175)
    Me.Label9.Name = "Label9"
    Me.Label9.Size = New System.Drawing.Size(96, 24)
    Me.Label9.TabIndex = 105
    Me.Label9.Text = "Tag Type:"
    '
    'Label10
    '
    Me.Label10.AutoSize = True
    Me.Label10.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label10.Location = New System.Drawing.Point(35, 28)
    Me.Label10.Name = "Label10"
    Me.Label10.Size = New System.Drawing.Size(127, 24)
    Me.Label10.TabIndex = 106
    Me.Label10.Text = "Station Name:"
    '
    'txtStationName
    '
    Me.txtStationName.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtStationName.Location = New System.Drawing.Point(168, 25)
    Me.txtStationName.Name = "txtStationName"
    Me.txtStationName.Size = New System.Drawing.Size(364, 29)
    Me.txtStationName.TabIndex = 107
    '
    'nudPlant
    '
    Me.nudPlant.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.nudPlant.Location = New System.Drawing.Point(428, 86)
    Me.nudPlant.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
    Me.nudPlant.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
    Me.nudPlant.Name = "nudPlant"
    Me.nudPlant.Size = New System.Drawing.Size(58, 29)
    Me.nudPlant.TabIndex = 108
    Me.nudPlant.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    Me.nudPlant.Value = New Decimal(New Integer() {1, 0, 0, 0})
    '
    'nudStation
    '
    Me.nudStation.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.nudStation.Location = New System.Drawing.Point(428, 131)
    Me.nudStation.Maximum = New Decimal(New Integer() {7, 0, 0, 0})
    Me.nudStation.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
    Me.nudStation.Name = "nudStation"
    Me.nudStation.Size = New System.Drawing.Size(58, 29)
    Me.nudStation.TabIndex = 109
    Me.nudStation.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    Me.nudStation.Value = New Decimal(New Integer() {1, 0, 0, 0})
    '
    'nudTagType
    '
    Me.nudTagType.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.nudTagType.Location = New System.Drawing.Point(428, 173)
    Me.nudTagType.Maximum = New Decimal(New Integer() {63, 0, 0, 0})
    Me.nudTagType.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
    Me.nudTagType.Name = "nudTagType"
    Me.nudTagType.Size = New System.Drawing.Size(58, 29)
    Me.nudTagType.TabIndex = 110
    Me.nudTagType.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    Me.nudTagType.Value = New Decimal(New Integer() {1, 0, 0, 0})
    '
    'frmOptions
    '
    Me.AcceptButton = Me.btnOK
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
    Me.CancelButton = Me.btnCancel
    Me.ClientSize = New System.Drawing.Size(776, 482)
    Me.Controls.Add(Me.oskbOptions)
    Me.Controls.Add(Me.lblVersion)
    Me.Controls.Add(Me.tlpMenu)
    Me.Controls.Add(Me.tbcPanels)
    Me.Controls.Add(Me.lblOptionName)
    Me.Controls.Add(Me.lblSeparator)
    Me.Controls.Add(Me.btnOK)
    Me.Controls.Add(Me.btnCancel)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmOptions"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Galaxy Options"
    Me.tbcPanels.ResumeLayout(False)
    Me.tabGeneral.ResumeLayout(False)
    Me.tabGeneral.PerformLayout()
    CType(Me.nudMsgTimeOut, System.ComponentModel.ISupportInitialize).EndInit()
    Me.tabComponets.ResumeLayout(False)
    Me.tabComponets.PerformLayout()
    CType(Me.nudPort, System.ComponentModel.ISupportInitialize).EndInit()
    Me.tabSecurity.ResumeLayout(False)
    Me.GroupBox1.ResumeLayout(False)
    Me.GroupBox1.PerformLayout()
    Me.GroupBox2.ResumeLayout(False)
    Me.GroupBox2.PerformLayout()
    Me.tabDatabase.ResumeLayout(False)
    Me.tabDatabase.PerformLayout()
    Me.tabEmailNotification.ResumeLayout(False)
    Me.tabEmailNotification.PerformLayout()
    Me.tlpMenu.ResumeLayout(False)
    CType(Me.nudPlant, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.nudStation, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.nudTagType, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub

  Friend WithEvents lblOptionName As System.Windows.Forms.Label
  Friend WithEvents lblSeparator As System.Windows.Forms.Label
  Friend WithEvents btnOK As System.Windows.Forms.Button
  Friend WithEvents btnCancel As System.Windows.Forms.Button
  Friend WithEvents chkEnableEmailNotifications As System.Windows.Forms.CheckBox
  Friend WithEvents lblSMTPServerName As System.Windows.Forms.Label
  Friend WithEvents txtSMTPServerName As System.Windows.Forms.TextBox
  Friend WithEvents lblFromAdrs As System.Windows.Forms.Label
  Friend WithEvents txtFromAddress As System.Windows.Forms.TextBox
  Friend WithEvents lblToAddress As System.Windows.Forms.Label
  Friend WithEvents txtToAddress As System.Windows.Forms.TextBox
  Friend WithEvents lblSubject As System.Windows.Forms.Label
  Friend WithEvents txtSubject As System.Windows.Forms.TextBox
  Friend WithEvents btnSendTestEmail As System.Windows.Forms.Button
  Friend WithEvents lblSQLConnectionString As System.Windows.Forms.Label
  Friend WithEvents txtSQLConnectionString As System.Windows.Forms.TextBox
  Friend WithEvents btnSQLTest As System.Windows.Forms.Button
  Friend WithEvents lblNewPassword1 As System.Windows.Forms.Label
  Friend WithEvents txtNewPassword1 As System.Windows.Forms.TextBox
  Friend WithEvents lblNewPassword2 As System.Windows.Forms.Label
  Friend WithEvents txtNewPassword2 As System.Windows.Forms.TextBox
  Friend WithEvents btnSetNewPassword As System.Windows.Forms.Button
  Friend WithEvents lblCurrentPassword As System.Windows.Forms.Label
  Friend WithEvents txtCurrentPassword As System.Windows.Forms.TextBox
  Friend WithEvents tbcPanels As System.Windows.Forms.TabControl
  Friend WithEvents tabGeneral As System.Windows.Forms.TabPage
  Friend WithEvents tabComponets As System.Windows.Forms.TabPage
  Friend WithEvents tabSecurity As System.Windows.Forms.TabPage
  Friend WithEvents tabDatabase As System.Windows.Forms.TabPage
  Friend WithEvents tabEmailNotification As System.Windows.Forms.TabPage
  Friend WithEvents tlpMenu As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents btnSecurity As System.Windows.Forms.Button
  Friend WithEvents btnComponets As System.Windows.Forms.Button
  Friend WithEvents btnGeneral As System.Windows.Forms.Button
  Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
  Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
  Friend WithEvents txtPassword2Current As System.Windows.Forms.TextBox
  Friend WithEvents txtPassword2New1 As System.Windows.Forms.TextBox
  Friend WithEvents Label3 As System.Windows.Forms.Label
  Friend WithEvents txtPassword2New2 As System.Windows.Forms.TextBox
  Friend WithEvents Label5 As System.Windows.Forms.Label
  Friend WithEvents btnSetNewPassword2 As System.Windows.Forms.Button
  Friend WithEvents Label4 As System.Windows.Forms.Label
  Friend WithEvents lblVersion As System.Windows.Forms.Label
  Friend WithEvents Label7 As System.Windows.Forms.Label
  Friend WithEvents txtCoreEndPointName As System.Windows.Forms.TextBox
  Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
  Friend WithEvents oskbOptions As RenleTro.OnScreenKeyboardButton
  Friend WithEvents nudMsgTimeOut As System.Windows.Forms.NumericUpDown
  Friend WithEvents Label8 As System.Windows.Forms.Label
  Friend WithEvents txtListenerIPAddr As System.Windows.Forms.TextBox
  Friend WithEvents Label14 As System.Windows.Forms.Label
  Friend WithEvents txtPrinterIPAddr As System.Windows.Forms.TextBox
  Friend WithEvents Label13 As System.Windows.Forms.Label
  Friend WithEvents cbEnableVerboseLogging As System.Windows.Forms.CheckBox
  Friend WithEvents nudPort As System.Windows.Forms.NumericUpDown
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents Label9 As System.Windows.Forms.Label
  Friend WithEvents Label6 As System.Windows.Forms.Label
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents nudPlant As System.Windows.Forms.NumericUpDown
  Friend WithEvents txtStationName As System.Windows.Forms.TextBox
  Friend WithEvents Label10 As System.Windows.Forms.Label
  Friend WithEvents nudTagType As System.Windows.Forms.NumericUpDown
  Friend WithEvents nudStation As System.Windows.Forms.NumericUpDown
End Class
