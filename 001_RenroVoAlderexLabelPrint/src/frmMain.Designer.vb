<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.lblStationName = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.lblPrinterStatus = New System.Windows.Forms.Label()
        Me.lblCoreStatus = New System.Windows.Forms.Label()
        Me.tmrClearMsg = New System.Windows.Forms.Timer(Me.components)
        Me.cmsMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuOptions = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblTCPStatus = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.btnMenu = New System.Windows.Forms.Button()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.btnReprint = New System.Windows.Forms.Button()
        Me.cmsMenu.SuspendLayout
        CType(Me.PictureBox1,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.PictureBox2,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SuspendLayout
        '
        'lblStationName
        '
        Me.lblStationName.AutoSize = true
        Me.lblStationName.Font = New System.Drawing.Font("Verdana", 20!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblStationName.Location = New System.Drawing.Point(282, 55)
        Me.lblStationName.Name = "lblStationName"
        Me.lblStationName.Size = New System.Drawing.Size(273, 31)
        Me.lblStationName.TabIndex = 3
        Me.lblStationName.Text = "Station: 000000"
        '
        'Label1
        '
        Me.Label1.AutoSize = true
        Me.Label1.Font = New System.Drawing.Font("Verdana", 24!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label1.Location = New System.Drawing.Point(363, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(97, 37)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Alderex"
        '
        'lblMessage
        '
        Me.lblMessage.Font = New System.Drawing.Font("Verdana", 15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblMessage.Location = New System.Drawing.Point(12, 122)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(874, 331)
        Me.lblMessage.TabIndex = 18
        Me.lblMessage.Text = "Awaiting Rivers Track Label Data"
        Me.lblMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPrinterStatus
        '
        Me.lblPrinterStatus.Anchor =CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
        Me.lblPrinterStatus.BackColor = System.Drawing.Color.Red
        Me.lblPrinterStatus.Font = New System.Drawing.Font("Verdana", 16!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblPrinterStatus.Location = New System.Drawing.Point(180, 594)
        Me.lblPrinterStatus.Name = "lblPrinterStatus"
        Me.lblPrinterStatus.Size = New System.Drawing.Size(163, 57)
        Me.lblPrinterStatus.TabIndex = 20
        Me.lblPrinterStatus.Tag = "Printer {0}"
        Me.lblPrinterStatus.Text = "Printer n/a"
        Me.lblPrinterStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCoreStatus
        '
        Me.lblCoreStatus.Anchor =CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
        Me.lblCoreStatus.BackColor = System.Drawing.Color.Red
        Me.lblCoreStatus.Font = New System.Drawing.Font("Verdana", 16!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblCoreStatus.Location = New System.Drawing.Point(12, 594)
        Me.lblCoreStatus.Name = "lblCoreStatus"
        Me.lblCoreStatus.Size = New System.Drawing.Size(151, 57)
        Me.lblCoreStatus.TabIndex = 19
        Me.lblCoreStatus.Tag = "{0}"
        Me.lblCoreStatus.Text = "Core n/a"
        Me.lblCoreStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tmrClearMsg
        '
        Me.tmrClearMsg.Interval = 7000
        '
        'cmsMenu
        '
        Me.cmsMenu.Font = New System.Drawing.Font("Verdana", 18!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.cmsMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOptions, Me.mnuSep1, Me.mnuExit})
        Me.cmsMenu.Name = "cmsMenu"
        Me.cmsMenu.Size = New System.Drawing.Size(167, 78)
        '
        'mnuOptions
        '
        Me.mnuOptions.Name = "mnuOptions"
        Me.mnuOptions.Size = New System.Drawing.Size(166, 34)
        Me.mnuOptions.Text = "Options..."
        '
        'mnuSep1
        '
        Me.mnuSep1.Name = "mnuSep1"
        Me.mnuSep1.Size = New System.Drawing.Size(163, 6)
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(166, 34)
        Me.mnuExit.Text = "Exit"
        '
        'lblTCPStatus
        '
        Me.lblTCPStatus.BackColor = System.Drawing.Color.Red
        Me.lblTCPStatus.Font = New System.Drawing.Font("Verdana", 16!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblTCPStatus.Location = New System.Drawing.Point(365, 594)
        Me.lblTCPStatus.Name = "lblTCPStatus"
        Me.lblTCPStatus.Size = New System.Drawing.Size(139, 57)
        Me.lblTCPStatus.TabIndex = 85
        Me.lblTCPStatus.Tag = "API Server {0}"
        Me.lblTCPStatus.Text = "API Server n/a"
        Me.lblTCPStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"),System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(2, 2)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(205, 89)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 86
        Me.PictureBox1.TabStop = false
        '
        'btnMenu
        '
        Me.btnMenu.Anchor =CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.btnMenu.BackColor = System.Drawing.Color.LightSteelBlue
        Me.btnMenu.Font = New System.Drawing.Font("Verdana", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.btnMenu.Image = My.Resources.Resources.navigate_up
        Me.btnMenu.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnMenu.Location = New System.Drawing.Point(745, 578)
        Me.btnMenu.Name = "btnMenu"
        Me.btnMenu.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.btnMenu.Size = New System.Drawing.Size(141, 73)
        Me.btnMenu.TabIndex = 84
        Me.btnMenu.Text = "Menu "
        Me.btnMenu.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnMenu.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnMenu.UseVisualStyleBackColor = false
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = My.Resources.Resources.Apex_Logo_11_30_17_cmyk_MASTER
        Me.PictureBox2.Location = New System.Drawing.Point(702, 2)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(195, 89)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 87
        Me.PictureBox2.TabStop = false
        '
        'btnReprint
        '
        Me.btnReprint.BackColor = System.Drawing.Color.LightSteelBlue
        Me.btnReprint.Font = New System.Drawing.Font("Verdana", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.btnReprint.Location = New System.Drawing.Point(12, 436)
        Me.btnReprint.Name = "btnReprint"
        Me.btnReprint.Size = New System.Drawing.Size(160, 90)
        Me.btnReprint.TabIndex = 88
        Me.btnReprint.Text = "REPRINT"
        Me.btnReprint.UseVisualStyleBackColor = false
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.BlanchedAlmond
        Me.ClientSize = New System.Drawing.Size(898, 660)
        Me.Controls.Add(Me.btnReprint)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.lblTCPStatus)
        Me.Controls.Add(Me.btnMenu)
        Me.Controls.Add(Me.lblPrinterStatus)
        Me.Controls.Add(Me.lblCoreStatus)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.lblStationName)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
        Me.Name = "frmMain"
        Me.Text = "Alderex Labeling"
        Me.cmsMenu.ResumeLayout(false)
        CType(Me.PictureBox1,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.PictureBox2,System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents lblStationName As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents lblMessage As Label
    Friend WithEvents lblPrinterStatus As Label
    Friend WithEvents lblCoreStatus As Label
    Friend WithEvents tmrClearMsg As Timer
    Friend WithEvents cmsMenu As ContextMenuStrip
    Friend WithEvents mnuOptions As ToolStripMenuItem
    Friend WithEvents mnuSep1 As ToolStripSeparator
    Friend WithEvents mnuExit As ToolStripMenuItem
    Friend WithEvents btnMenu As Button
    Friend WithEvents lblTCPStatus As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents btnReprint As Button
End Class
