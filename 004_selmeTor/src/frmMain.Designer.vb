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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.mnuMain = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuConfiguration = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDBReorg = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLogViewer = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSetup = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRoomSetup = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGroupSetup = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuClusterSetup = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCombiSetup = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDisplaySetup = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuConnectorSetup = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTemplateSelect = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCustomerManagement = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEmployees = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUserSetup = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEvents = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEventOverview = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuInfoText = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDirectDisplayAccess = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDisplayOverview = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPictureSelect = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRoomView = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNextVersion = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.txtStatus = New System.Windows.Forms.TextBox()
        Me.stsMain = New System.Windows.Forms.StatusStrip()
        Me.labLicense = New System.Windows.Forms.ToolStripStatusLabel()
        Me.picPlaceholder = New System.Windows.Forms.PictureBox()
        Me.mnuMain.SuspendLayout()
        Me.stsMain.SuspendLayout()
        CType(Me.picPlaceholder, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'mnuMain
        '
        Me.mnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuSetup, Me.mnuEvents, Me.mnuHelp})
        Me.mnuMain.Location = New System.Drawing.Point(0, 0)
        Me.mnuMain.Name = "mnuMain"
        Me.mnuMain.Size = New System.Drawing.Size(784, 24)
        Me.mnuMain.TabIndex = 0
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuConfiguration, Me.mnuDBReorg, Me.mnuLogViewer, Me.mnuExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Text = "&File"
        '
        'mnuConfiguration
        '
        Me.mnuConfiguration.Name = "mnuConfiguration"
        Me.mnuConfiguration.Text = "&Configuration"
        '
        'mnuDBReorg
        '
        Me.mnuDBReorg.Name = "mnuDBReorg"
        Me.mnuDBReorg.Text = "&Database Reorganisation"
        '
        'mnuLogViewer
        '
        Me.mnuLogViewer.Name = "mnuLogViewer"
        Me.mnuLogViewer.Text = "&Log Viewer"
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Text = "E&xit"
        '
        'mnuSetup
        '
        Me.mnuSetup.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRoomSetup, Me.mnuGroupSetup, Me.mnuClusterSetup, Me.mnuCombiSetup, Me.mnuDisplaySetup, Me.mnuConnectorSetup, Me.mnuTemplateSelect, Me.mnuCustomerManagement, Me.mnuEmployees, Me.mnuUserSetup})
        Me.mnuSetup.Name = "mnuSetup"
        Me.mnuSetup.Text = "&Setup"
        '
        'mnuRoomSetup
        '
        Me.mnuRoomSetup.Name = "mnuRoomSetup"
        Me.mnuRoomSetup.Text = "&Rooms"
        '
        'mnuGroupSetup
        '
        Me.mnuGroupSetup.Name = "mnuGroupSetup"
        Me.mnuGroupSetup.Text = "&Groups"
        '
        'mnuClusterSetup
        '
        Me.mnuClusterSetup.Name = "mnuClusterSetup"
        Me.mnuClusterSetup.Text = "C&lusters"
        '
        'mnuCombiSetup
        '
        Me.mnuCombiSetup.Name = "mnuCombiSetup"
        Me.mnuCombiSetup.Text = "C&ombination Rooms"
        '
        'mnuDisplaySetup
        '
        Me.mnuDisplaySetup.Name = "mnuDisplaySetup"
        Me.mnuDisplaySetup.Text = "&Displays"
        '
        'mnuConnectorSetup
        '
        Me.mnuConnectorSetup.Name = "mnuConnectorSetup"
        Me.mnuConnectorSetup.Text = "Co&nnectors"
        '
        'mnuTemplateSelect
        '
        Me.mnuTemplateSelect.Name = "mnuTemplateSelect"
        Me.mnuTemplateSelect.Text = "&Templates"
        '
        'mnuCustomerManagement
        '
        Me.mnuCustomerManagement.Name = "mnuCustomerManagement"
        Me.mnuCustomerManagement.Text = "C&ustomers"
        '
        'mnuEmployees
        '
        Me.mnuEmployees.Name = "mnuEmployees"
        Me.mnuEmployees.Text = "&Employees"
        '
        'mnuUserSetup
        '
        Me.mnuUserSetup.Name = "mnuUserSetup"
        Me.mnuUserSetup.Text = "U&sers"
        '
        'mnuEvents
        '
        Me.mnuEvents.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEventOverview, Me.mnuInfoText, Me.mnuDirectDisplayAccess, Me.mnuDisplayOverview, Me.mnuPictureSelect, Me.mnuRoomView})
        Me.mnuEvents.Name = "mnuEvents"
        Me.mnuEvents.Text = "&Events"
        '
        'mnuEventOverview
        '
        Me.mnuEventOverview.Name = "mnuEventOverview"
        Me.mnuEventOverview.Text = "&Event Scheduler"
        '
        'mnuInfoText
        '
        Me.mnuInfoText.Name = "mnuInfoText"
        Me.mnuInfoText.Text = "&Info Text"
        '
        'mnuDirectDisplayAccess
        '
        Me.mnuDirectDisplayAccess.Name = "mnuDirectDisplayAccess"
        Me.mnuDirectDisplayAccess.Text = "&Direct Display Access"
        '
        'mnuDisplayOverview
        '
        Me.mnuDisplayOverview.Name = "mnuDisplayOverview"
        Me.mnuDisplayOverview.Text = "Display &Overview"
        '
        'mnuPictureSelect
        '
        Me.mnuPictureSelect.Name = "mnuPictureSelect"
        Me.mnuPictureSelect.Text = "&Picture Upload"
        '
        'mnuRoomView
        '
        Me.mnuRoomView.Name = "mnuRoomView"
        Me.mnuRoomView.Text = "&Room View"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNextVersion, Me.mnuAbout})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Text = "&Help"
        '
        'mnuNextVersion
        '
        Me.mnuNextVersion.Name = "mnuNextVersion"
        Me.mnuNextVersion.Text = "viewMAX &Version II"
        '
        'mnuAbout
        '
        Me.mnuAbout.Name = "mnuAbout"
        Me.mnuAbout.Text = "&About"
        '
        'txtStatus
        '
        Me.txtStatus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtStatus.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStatus.Location = New System.Drawing.Point(0, 24)
        Me.txtStatus.Multiline = True
        Me.txtStatus.Name = "txtStatus"
        Me.txtStatus.ReadOnly = True
        Me.txtStatus.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtStatus.Size = New System.Drawing.Size(784, 515)
        Me.txtStatus.TabIndex = 1
        '
        'stsMain
        '
        Me.stsMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.labLicense})
        Me.stsMain.Location = New System.Drawing.Point(0, 539)
        Me.stsMain.Name = "stsMain"
        Me.stsMain.Size = New System.Drawing.Size(784, 22)
        Me.stsMain.TabIndex = 2
        '
        'labLicense
        '
        Me.labLicense.Name = "labLicense"
        Me.labLicense.Text = ""
        '
        'picPlaceholder
        '
        Me.picPlaceholder.Image = CType(resources.GetObject("picPlaceholder.Image"), System.Drawing.Image)
        Me.picPlaceholder.Location = New System.Drawing.Point(0, 0)
        Me.picPlaceholder.Name = "picPlaceholder"
        Me.picPlaceholder.Size = New System.Drawing.Size(200, 150)
        Me.picPlaceholder.TabStop = False
        Me.picPlaceholder.Visible = False
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 561)
        Me.Controls.Add(Me.txtStatus)
        Me.Controls.Add(Me.picPlaceholder)
        Me.Controls.Add(Me.stsMain)
        Me.Controls.Add(Me.mnuMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.mnuMain
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "viewMAX Director"
        Me.mnuMain.ResumeLayout(False)
        Me.mnuMain.PerformLayout()
        Me.stsMain.ResumeLayout(False)
        Me.stsMain.PerformLayout()
        CType(Me.picPlaceholder, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents mnuMain As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuConfiguration As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDBReorg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLogViewer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSetup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRoomSetup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGroupSetup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuClusterSetup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCombiSetup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDisplaySetup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuConnectorSetup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTemplateSelect As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCustomerManagement As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEmployees As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUserSetup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEvents As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEventOverview As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuInfoText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDirectDisplayAccess As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDisplayOverview As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPictureSelect As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRoomView As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNextVersion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtStatus As System.Windows.Forms.TextBox
    Friend WithEvents stsMain As System.Windows.Forms.StatusStrip
    Friend WithEvents labLicense As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents picPlaceholder As System.Windows.Forms.PictureBox
End Class
