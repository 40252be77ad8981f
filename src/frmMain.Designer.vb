<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Public WithEvents mnuLogin As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuLogOut As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuDiv1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuChgPasswd As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuDiv2 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuFileExit As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuSession As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuImport As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuExport As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuOptionsSuperSizePLU As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuOptions As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuMain As System.Windows.Forms.MenuStrip
    Public dlgOpen As System.Windows.Forms.OpenFileDialog
    Public dlgSave As System.Windows.Forms.SaveFileDialog
    Public WithEvents CopyRight As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents sbStatusBar As System.Windows.Forms.StatusStrip
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.mnuMain = New System.Windows.Forms.MenuStrip()
        Me.mnuSession = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLogin = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLogOut = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDiv1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuChgPasswd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDiv2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFileExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOptions = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOptionsSuperSizePLU = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOptionsBGColor = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBGColorRandom = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBGColorCyan = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBGColorYellow = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBGColorOrange = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBGColorGreen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBGColorRed = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBGColorViolet = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBGColorMagenta = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBGColorBlue = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuOptionsAppFiles = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuOptionsAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOptionsSharing = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOptionsSharingShared = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOptionsSharingNotShared = New System.Windows.Forms.ToolStripMenuItem()
        Me.dlgOpen = New System.Windows.Forms.OpenFileDialog()
        Me.dlgSave = New System.Windows.Forms.SaveFileDialog()
        Me.sbStatusBar = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Status = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblSite = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SSite = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblIP = New System.Windows.Forms.ToolStripStatusLabel()
        Me.IP = New System.Windows.Forms.ToolStripStatusLabel()
        Me.CopyRight = New System.Windows.Forms.ToolStripStatusLabel()
        Me.fbUserFilesLocation = New System.Windows.Forms.FolderBrowserDialog()
        Me.mnuMain.SuspendLayout()
        Me.sbStatusBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuMain
        '
        Me.mnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSession, Me.mnuImport, Me.mnuExport, Me.mnuOptions})
        Me.mnuMain.Location = New System.Drawing.Point(0, 0)
        Me.mnuMain.Name = "mnuMain"
        Me.mnuMain.Size = New System.Drawing.Size(693, 24)
        Me.mnuMain.TabIndex = 1
        '
        'mnuSession
        '
        Me.mnuSession.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuLogin, Me.mnuLogOut, Me.mnuDiv1, Me.mnuChgPasswd, Me.mnuDiv2, Me.mnuFileExit})
        Me.mnuSession.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me.mnuSession.Name = "mnuSession"
        Me.mnuSession.Size = New System.Drawing.Size(58, 20)
        Me.mnuSession.Text = "Session"
        '
        'mnuLogin
        '
        Me.mnuLogin.Name = "mnuLogin"
        Me.mnuLogin.Size = New System.Drawing.Size(168, 22)
        Me.mnuLogin.Text = "Log On"
        '
        'mnuLogOut
        '
        Me.mnuLogOut.Enabled = False
        Me.mnuLogOut.Name = "mnuLogOut"
        Me.mnuLogOut.Size = New System.Drawing.Size(168, 22)
        Me.mnuLogOut.Text = "Log Off"
        '
        'mnuDiv1
        '
        Me.mnuDiv1.Name = "mnuDiv1"
        Me.mnuDiv1.Size = New System.Drawing.Size(165, 6)
        Me.mnuDiv1.Visible = False
        '
        'mnuChgPasswd
        '
        Me.mnuChgPasswd.Enabled = False
        Me.mnuChgPasswd.Name = "mnuChgPasswd"
        Me.mnuChgPasswd.Size = New System.Drawing.Size(168, 22)
        Me.mnuChgPasswd.Text = "Change Password"
        Me.mnuChgPasswd.Visible = False
        '
        'mnuDiv2
        '
        Me.mnuDiv2.Name = "mnuDiv2"
        Me.mnuDiv2.Size = New System.Drawing.Size(165, 6)
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Name = "mnuFileExit"
        Me.mnuFileExit.Size = New System.Drawing.Size(168, 22)
        Me.mnuFileExit.Text = "Exit"
        '
        'mnuImport
        '
        Me.mnuImport.Enabled = False
        Me.mnuImport.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me.mnuImport.Name = "mnuImport"
        Me.mnuImport.Size = New System.Drawing.Size(82, 20)
        Me.mnuImport.Text = "Import Data"
        '
        'mnuExport
        '
        Me.mnuExport.Enabled = False
        Me.mnuExport.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me.mnuExport.Name = "mnuExport"
        Me.mnuExport.Size = New System.Drawing.Size(80, 20)
        Me.mnuExport.Text = "Export Data"
        '
        'mnuOptions
        '
        Me.mnuOptions.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOptionsSuperSizePLU, Me.mnuOptionsBGColor, Me.ToolStripMenuItem1, Me.mnuOptionsAppFiles, Me.mnuOptionsSharing, Me.ToolStripMenuItem2, Me.mnuOptionsAbout})
        Me.mnuOptions.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me.mnuOptions.Name = "mnuOptions"
        Me.mnuOptions.Size = New System.Drawing.Size(61, 20)
        Me.mnuOptions.Text = "Options"
        '
        'mnuOptionsSuperSizePLU
        '
        Me.mnuOptionsSuperSizePLU.Name = "mnuOptionsSuperSizePLU"
        Me.mnuOptionsSuperSizePLU.Size = New System.Drawing.Size(253, 22)
        Me.mnuOptionsSuperSizePLU.Text = "Allow Large PLU/Item (50K+) Files"
        '
        'mnuOptionsBGColor
        '
        Me.mnuOptionsBGColor.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuBGColorRandom, Me.mnuBGColorCyan, Me.mnuBGColorYellow, Me.mnuBGColorOrange, Me.mnuBGColorGreen, Me.mnuBGColorRed, Me.mnuBGColorViolet, Me.mnuBGColorMagenta, Me.mnuBGColorBlue})
        Me.mnuOptionsBGColor.Name = "mnuOptionsBGColor"
        Me.mnuOptionsBGColor.Size = New System.Drawing.Size(253, 22)
        Me.mnuOptionsBGColor.Text = "Background Color"
        '
        'mnuBGColorRandom
        '
        Me.mnuBGColorRandom.Name = "mnuBGColorRandom"
        Me.mnuBGColorRandom.Size = New System.Drawing.Size(121, 22)
        Me.mnuBGColorRandom.Text = "Random"
        '
        'mnuBGColorCyan
        '
        Me.mnuBGColorCyan.Name = "mnuBGColorCyan"
        Me.mnuBGColorCyan.Size = New System.Drawing.Size(121, 22)
        Me.mnuBGColorCyan.Text = "Cyan"
        '
        'mnuBGColorYellow
        '
        Me.mnuBGColorYellow.Name = "mnuBGColorYellow"
        Me.mnuBGColorYellow.Size = New System.Drawing.Size(121, 22)
        Me.mnuBGColorYellow.Text = "Yellow"
        '
        'mnuBGColorOrange
        '
        Me.mnuBGColorOrange.Name = "mnuBGColorOrange"
        Me.mnuBGColorOrange.Size = New System.Drawing.Size(121, 22)
        Me.mnuBGColorOrange.Text = "Orange"
        '
        'mnuBGColorGreen
        '
        Me.mnuBGColorGreen.Name = "mnuBGColorGreen"
        Me.mnuBGColorGreen.Size = New System.Drawing.Size(121, 22)
        Me.mnuBGColorGreen.Text = "Green"
        '
        'mnuBGColorRed
        '
        Me.mnuBGColorRed.Name = "mnuBGColorRed"
        Me.mnuBGColorRed.Size = New System.Drawing.Size(121, 22)
        Me.mnuBGColorRed.Text = "Red"
        '
        'mnuBGColorViolet
        '
        Me.mnuBGColorViolet.Name = "mnuBGColorViolet"
        Me.mnuBGColorViolet.Size = New System.Drawing.Size(121, 22)
        Me.mnuBGColorViolet.Text = "Violet"
        '
        'mnuBGColorMagenta
        '
        Me.mnuBGColorMagenta.Name = "mnuBGColorMagenta"
        Me.mnuBGColorMagenta.Size = New System.Drawing.Size(121, 22)
        Me.mnuBGColorMagenta.Text = "Magenta"
        '
        'mnuBGColorBlue
        '
        Me.mnuBGColorBlue.Name = "mnuBGColorBlue"
        Me.mnuBGColorBlue.Size = New System.Drawing.Size(121, 22)
        Me.mnuBGColorBlue.Text = "Blue"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(250, 6)
        '
        'mnuOptionsAppFiles
        '
        Me.mnuOptionsAppFiles.Name = "mnuOptionsAppFiles"
        Me.mnuOptionsAppFiles.Size = New System.Drawing.Size(253, 22)
        Me.mnuOptionsAppFiles.Text = "Show App Files..."
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(250, 6)
        '
        'mnuOptionsAbout
        '
        Me.mnuOptionsAbout.Name = "mnuOptionsAbout"
        Me.mnuOptionsAbout.Size = New System.Drawing.Size(253, 22)
        Me.mnuOptionsAbout.Text = "About"
        '
        'mnuOptionsSharing
        '
        Me.mnuOptionsSharing.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOptionsSharingShared, Me.mnuOptionsSharingNotShared})
        Me.mnuOptionsSharing.Name = "mnuOptionsSharing"
        Me.mnuOptionsSharing.Size = New System.Drawing.Size(253, 22)
        Me.mnuOptionsSharing.Text = "Sharing..."
        Me.mnuOptionsSharing.Visible = False
        '
        'mnuOptionsSharingShared
        '
        Me.mnuOptionsSharingShared.Name = "mnuOptionsSharingShared"
        Me.mnuOptionsSharingShared.Size = New System.Drawing.Size(180, 22)
        Me.mnuOptionsSharingShared.Text = "Files Shared"
        '
        'mnuOptionsSharingNotShared
        '
        Me.mnuOptionsSharingNotShared.Name = "mnuOptionsSharingNotShared"
        Me.mnuOptionsSharingNotShared.Size = New System.Drawing.Size(180, 22)
        Me.mnuOptionsSharingNotShared.Text = "Files Not Shared"
        '
        'sbStatusBar
        '
        Me.sbStatusBar.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sbStatusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus, Me.Status, Me.lblSite, Me.SSite, Me.lblIP, Me.IP, Me.CopyRight})
        Me.sbStatusBar.Location = New System.Drawing.Point(0, 420)
        Me.sbStatusBar.Name = "sbStatusBar"
        Me.sbStatusBar.Size = New System.Drawing.Size(693, 22)
        Me.sbStatusBar.TabIndex = 0
        '
        'lblStatus
        '
        Me.lblStatus.BorderSides = CType((System.Windows.Forms.ToolStripStatusLabelBorderSides.Top Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.lblStatus.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenInner
        Me.lblStatus.Margin = New System.Windows.Forms.Padding(0)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(45, 22)
        Me.lblStatus.Text = "Status:"
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Status
        '
        Me.Status.BorderSides = CType(((System.Windows.Forms.ToolStripStatusLabelBorderSides.Top Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.Status.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenInner
        Me.Status.Margin = New System.Windows.Forms.Padding(0)
        Me.Status.Name = "Status"
        Me.Status.Size = New System.Drawing.Size(82, 22)
        Me.Status.Text = "Not Connected"
        Me.Status.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Status.ToolTipText = "Connection Status"
        '
        'lblSite
        '
        Me.lblSite.BorderSides = CType(((System.Windows.Forms.ToolStripStatusLabelBorderSides.Top Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Left), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.lblSite.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenInner
        Me.lblSite.Margin = New System.Windows.Forms.Padding(0)
        Me.lblSite.Name = "lblSite"
        Me.lblSite.Size = New System.Drawing.Size(32, 22)
        Me.lblSite.Text = "Site:"
        Me.lblSite.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SSite
        '
        Me.SSite.BorderSides = CType(((System.Windows.Forms.ToolStripStatusLabelBorderSides.Top Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.SSite.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenInner
        Me.SSite.Margin = New System.Windows.Forms.Padding(0)
        Me.SSite.Name = "SSite"
        Me.SSite.Size = New System.Drawing.Size(4, 22)
        Me.SSite.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SSite.ToolTipText = "Name of Site Connected To"
        '
        'lblIP
        '
        Me.lblIP.BorderSides = CType(((System.Windows.Forms.ToolStripStatusLabelBorderSides.Top Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Left), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.lblIP.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenInner
        Me.lblIP.Margin = New System.Windows.Forms.Padding(0)
        Me.lblIP.Name = "lblIP"
        Me.lblIP.Size = New System.Drawing.Size(47, 22)
        Me.lblIP.Text = "Server:"
        Me.lblIP.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'IP
        '
        Me.IP.BorderSides = CType(((System.Windows.Forms.ToolStripStatusLabelBorderSides.Top Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.IP.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenInner
        Me.IP.Margin = New System.Windows.Forms.Padding(0)
        Me.IP.Name = "IP"
        Me.IP.Size = New System.Drawing.Size(4, 22)
        Me.IP.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.IP.ToolTipText = "Address of Site Controller"
        '
        'CopyRight
        '
        Me.CopyRight.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.CopyRight.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenInner
        Me.CopyRight.Margin = New System.Windows.Forms.Padding(0)
        Me.CopyRight.Name = "CopyRight"
        Me.CopyRight.Size = New System.Drawing.Size(464, 22)
        Me.CopyRight.Spring = True
        Me.CopyRight.Text = "Copyright © 2022 IxdaRa Inc."
        Me.CopyRight.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CopyRight.ToolTipText = "Copyright Notice"
        '
        'frmMain
        '
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.BackgroundImage = My.Resources.Resources.BackgroundOrange
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(693, 442)
        Me.Controls.Add(Me.sbStatusBar)
        Me.Controls.Add(Me.mnuMain)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(15, 58)
        Me.Name = "frmMain"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SMS Import Export"
        Me.mnuMain.ResumeLayout(False)
        Me.mnuMain.PerformLayout()
        Me.sbStatusBar.ResumeLayout(False)
        Me.sbStatusBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents mnuOptionsBGColor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBGColorRandom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBGColorCyan As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBGColorYellow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBGColorOrange As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBGColorGreen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBGColorRed As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBGColorViolet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBGColorMagenta As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Status As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SSite As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents IP As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblSite As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblIP As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuOptionsAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBGColorBlue As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents fbUserFilesLocation As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents mnuOptionsAppFiles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuOptionsSharing As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOptionsSharingShared As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOptionsSharingNotShared As System.Windows.Forms.ToolStripMenuItem
End Class
