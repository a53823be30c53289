<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.tosBottom = New System.Windows.Forms.ToolStrip
        Me.txtTotalJobs = New System.Windows.Forms.ToolStripTextBox
        Me.txtCurrentJobs = New System.Windows.Forms.ToolStripTextBox
        Me.txtActiveJobs = New System.Windows.Forms.ToolStripTextBox
        Me.btnCheckStatus = New System.Windows.Forms.ToolStripButton
        Me.tabLog = New System.Windows.Forms.TabPage
        Me.txtDBLog = New System.Windows.Forms.TextBox
        Me.labReadingLog = New System.Windows.Forms.Label
        Me.panLog = New System.Windows.Forms.Panel
        Me.txtSearch = New System.Windows.Forms.TextBox
        Me.btnSearch = New System.Windows.Forms.Button
        Me.btnClear = New System.Windows.Forms.Button
        Me.btnReload = New System.Windows.Forms.Button
        Me.tabStatus = New System.Windows.Forms.TabPage
        Me.txtLog = New System.Windows.Forms.TextBox
        Me.tabMain = New System.Windows.Forms.TabControl
        Me.tabWebServer = New System.Windows.Forms.TabPage
        Me.txtWebServerLog = New System.Windows.Forms.TextBox
        Me.panHeader = New System.Windows.Forms.Panel
        Me.labStatus = New System.Windows.Forms.Label
        Me.txtStatus = New System.Windows.Forms.TextBox
        Me.labDate = New System.Windows.Forms.Label
        Me.labName = New System.Windows.Forms.Label
        Me.mnsMain = New System.Windows.Forms.MenuStrip
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuConfiguration = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem
        Me.tosBottom.SuspendLayout()
        Me.tabLog.SuspendLayout()
        Me.panLog.SuspendLayout()
        Me.tabStatus.SuspendLayout()
        Me.tabMain.SuspendLayout()
        Me.tabWebServer.SuspendLayout()
        Me.panHeader.SuspendLayout()
        Me.mnsMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'tosBottom
        '
        Me.tosBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tosBottom.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.txtTotalJobs, Me.txtCurrentJobs, Me.txtActiveJobs, Me.btnCheckStatus})
        Me.tosBottom.Location = New System.Drawing.Point(0, 266)
        Me.tosBottom.Name = "tosBottom"
        Me.tosBottom.Size = New System.Drawing.Size(565, 25)
        Me.tosBottom.TabIndex = 9
        Me.tosBottom.Text = "ToolStrip2"
        '
        'txtTotalJobs
        '
        Me.txtTotalJobs.AcceptsReturn = True
        Me.txtTotalJobs.BackColor = System.Drawing.Color.White
        Me.txtTotalJobs.Enabled = False
        Me.txtTotalJobs.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTotalJobs.MaxLength = 3
        Me.txtTotalJobs.Name = "txtTotalJobs"
        Me.txtTotalJobs.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.txtTotalJobs.ReadOnly = True
        Me.txtTotalJobs.Size = New System.Drawing.Size(40, 25)
        Me.txtTotalJobs.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtCurrentJobs
        '
        Me.txtCurrentJobs.AcceptsReturn = True
        Me.txtCurrentJobs.BackColor = System.Drawing.Color.PaleGreen
        Me.txtCurrentJobs.Enabled = False
        Me.txtCurrentJobs.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCurrentJobs.MaxLength = 3
        Me.txtCurrentJobs.Name = "txtCurrentJobs"
        Me.txtCurrentJobs.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.txtCurrentJobs.ReadOnly = True
        Me.txtCurrentJobs.Size = New System.Drawing.Size(40, 25)
        Me.txtCurrentJobs.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtActiveJobs
        '
        Me.txtActiveJobs.AcceptsReturn = True
        Me.txtActiveJobs.BackColor = System.Drawing.Color.LightPink
        Me.txtActiveJobs.Enabled = False
        Me.txtActiveJobs.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtActiveJobs.MaxLength = 3
        Me.txtActiveJobs.Name = "txtActiveJobs"
        Me.txtActiveJobs.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.txtActiveJobs.ReadOnly = True
        Me.txtActiveJobs.Size = New System.Drawing.Size(40, 25)
        Me.txtActiveJobs.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnCheckStatus
        '
        Me.btnCheckStatus.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btnCheckStatus.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnCheckStatus.Image = CType(resources.GetObject("btnCheckStatus.Image"), System.Drawing.Image)
        Me.btnCheckStatus.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCheckStatus.Margin = New System.Windows.Forms.Padding(0, 1, 5, 2)
        Me.btnCheckStatus.Name = "btnCheckStatus"
        Me.btnCheckStatus.Size = New System.Drawing.Size(79, 22)
        Me.btnCheckStatus.Text = "Check Status"
        '
        'tabLog
        '
        Me.tabLog.Controls.Add(Me.txtDBLog)
        Me.tabLog.Controls.Add(Me.labReadingLog)
        Me.tabLog.Controls.Add(Me.panLog)
        Me.tabLog.Location = New System.Drawing.Point(4, 4)
        Me.tabLog.Name = "tabLog"
        Me.tabLog.Padding = New System.Windows.Forms.Padding(3)
        Me.tabLog.Size = New System.Drawing.Size(557, 179)
        Me.tabLog.TabIndex = 3
        Me.tabLog.Text = "Log"
        Me.tabLog.UseVisualStyleBackColor = True
        '
        'txtDBLog
        '
        Me.txtDBLog.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDBLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtDBLog.Location = New System.Drawing.Point(3, 30)
        Me.txtDBLog.Multiline = True
        Me.txtDBLog.Name = "txtDBLog"
        Me.txtDBLog.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtDBLog.Size = New System.Drawing.Size(551, 146)
        Me.txtDBLog.TabIndex = 2
        Me.txtDBLog.WordWrap = False
        '
        'labReadingLog
        '
        Me.labReadingLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.labReadingLog.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.labReadingLog.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labReadingLog.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labReadingLog.Location = New System.Drawing.Point(3, 30)
        Me.labReadingLog.Name = "labReadingLog"
        Me.labReadingLog.Size = New System.Drawing.Size(551, 146)
        Me.labReadingLog.TabIndex = 3
        Me.labReadingLog.Text = "reading log ..."
        Me.labReadingLog.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'panLog
        '
        Me.panLog.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panLog.Controls.Add(Me.txtSearch)
        Me.panLog.Controls.Add(Me.btnSearch)
        Me.panLog.Controls.Add(Me.btnClear)
        Me.panLog.Controls.Add(Me.btnReload)
        Me.panLog.Dock = System.Windows.Forms.DockStyle.Top
        Me.panLog.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.panLog.Location = New System.Drawing.Point(3, 3)
        Me.panLog.Margin = New System.Windows.Forms.Padding(1)
        Me.panLog.Name = "panLog"
        Me.panLog.Size = New System.Drawing.Size(551, 27)
        Me.panLog.TabIndex = 1
        '
        'txtSearch
        '
        Me.txtSearch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSearch.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSearch.Location = New System.Drawing.Point(305, 2)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(164, 20)
        Me.txtSearch.TabIndex = 2
        '
        'btnSearch
        '
        Me.btnSearch.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSearch.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSearch.Location = New System.Drawing.Point(472, 0)
        Me.btnSearch.Margin = New System.Windows.Forms.Padding(0)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(75, 23)
        Me.btnSearch.TabIndex = 3
        Me.btnSearch.Text = "Search"
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'btnClear
        '
        Me.btnClear.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnClear.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClear.Location = New System.Drawing.Point(75, 0)
        Me.btnClear.Margin = New System.Windows.Forms.Padding(0)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(75, 23)
        Me.btnClear.TabIndex = 1
        Me.btnClear.Text = "Clear"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'btnReload
        '
        Me.btnReload.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnReload.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnReload.Location = New System.Drawing.Point(0, 0)
        Me.btnReload.Margin = New System.Windows.Forms.Padding(0)
        Me.btnReload.Name = "btnReload"
        Me.btnReload.Size = New System.Drawing.Size(75, 23)
        Me.btnReload.TabIndex = 0
        Me.btnReload.Text = "Reload"
        Me.btnReload.UseVisualStyleBackColor = True
        '
        'tabStatus
        '
        Me.tabStatus.Controls.Add(Me.txtLog)
        Me.tabStatus.Location = New System.Drawing.Point(4, 4)
        Me.tabStatus.Name = "tabStatus"
        Me.tabStatus.Padding = New System.Windows.Forms.Padding(3)
        Me.tabStatus.Size = New System.Drawing.Size(557, 179)
        Me.tabStatus.TabIndex = 2
        Me.tabStatus.Text = "Status"
        Me.tabStatus.UseVisualStyleBackColor = True
        '
        'txtLog
        '
        Me.txtLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtLog.Enabled = False
        Me.txtLog.Location = New System.Drawing.Point(3, 3)
        Me.txtLog.Multiline = True
        Me.txtLog.Name = "txtLog"
        Me.txtLog.Size = New System.Drawing.Size(551, 173)
        Me.txtLog.TabIndex = 0
        '
        'tabMain
        '
        Me.tabMain.Alignment = System.Windows.Forms.TabAlignment.Bottom
        Me.tabMain.Controls.Add(Me.tabStatus)
        Me.tabMain.Controls.Add(Me.tabLog)
        Me.tabMain.Controls.Add(Me.tabWebServer)
        Me.tabMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabMain.Location = New System.Drawing.Point(0, 59)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.SelectedIndex = 0
        Me.tabMain.Size = New System.Drawing.Size(565, 207)
        Me.tabMain.TabIndex = 7
        '
        'tabWebServer
        '
        Me.tabWebServer.Controls.Add(Me.txtWebServerLog)
        Me.tabWebServer.Location = New System.Drawing.Point(4, 4)
        Me.tabWebServer.Name = "tabWebServer"
        Me.tabWebServer.Padding = New System.Windows.Forms.Padding(3)
        Me.tabWebServer.Size = New System.Drawing.Size(557, 179)
        Me.tabWebServer.TabIndex = 4
        Me.tabWebServer.Text = "WebServer"
        Me.tabWebServer.UseVisualStyleBackColor = True
        '
        'txtWebServerLog
        '
        Me.txtWebServerLog.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtWebServerLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtWebServerLog.Location = New System.Drawing.Point(3, 3)
        Me.txtWebServerLog.Multiline = True
        Me.txtWebServerLog.Name = "txtWebServerLog"
        Me.txtWebServerLog.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtWebServerLog.Size = New System.Drawing.Size(551, 173)
        Me.txtWebServerLog.TabIndex = 3
        Me.txtWebServerLog.WordWrap = False
        '
        'panHeader
        '
        Me.panHeader.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panHeader.Controls.Add(Me.labStatus)
        Me.panHeader.Controls.Add(Me.txtStatus)
        Me.panHeader.Controls.Add(Me.labDate)
        Me.panHeader.Controls.Add(Me.labName)
        Me.panHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.panHeader.Location = New System.Drawing.Point(0, 24)
        Me.panHeader.Name = "panHeader"
        Me.panHeader.Size = New System.Drawing.Size(565, 35)
        Me.panHeader.TabIndex = 10
        '
        'labStatus
        '
        Me.labStatus.AutoSize = True
        Me.labStatus.Location = New System.Drawing.Point(36, 9)
        Me.labStatus.Name = "labStatus"
        Me.labStatus.Size = New System.Drawing.Size(39, 15)
        Me.labStatus.TabIndex = 3
        Me.labStatus.Text = "Status"
        Me.labStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtStatus
        '
        Me.txtStatus.Location = New System.Drawing.Point(7, 5)
        Me.txtStatus.Name = "txtStatus"
        Me.txtStatus.Size = New System.Drawing.Size(23, 23)
        Me.txtStatus.TabIndex = 2
        '
        'labDate
        '
        Me.labDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labDate.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labDate.Location = New System.Drawing.Point(338, 5)
        Me.labDate.Name = "labDate"
        Me.labDate.Size = New System.Drawing.Size(86, 23)
        Me.labDate.TabIndex = 1
        Me.labDate.Text = "00.00.0000"
        Me.labDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labName
        '
        Me.labName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labName.Location = New System.Drawing.Point(444, 9)
        Me.labName.Name = "labName"
        Me.labName.Size = New System.Drawing.Size(112, 15)
        Me.labName.TabIndex = 0
        Me.labName.Text = "Name"
        Me.labName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'mnsMain
        '
        Me.mnsMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile})
        Me.mnsMain.Location = New System.Drawing.Point(0, 0)
        Me.mnsMain.Name = "mnsMain"
        Me.mnsMain.Size = New System.Drawing.Size(565, 24)
        Me.mnsMain.TabIndex = 11
        Me.mnsMain.Text = "MenuStrip1"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuConfiguration, Me.ToolStripSeparator1, Me.mnuExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(37, 20)
        Me.mnuFile.Text = "File"
        '
        'mnuConfiguration
        '
        Me.mnuConfiguration.Name = "mnuConfiguration"
        Me.mnuConfiguration.ShowShortcutKeys = False
        Me.mnuConfiguration.Size = New System.Drawing.Size(141, 22)
        Me.mnuConfiguration.Text = "Configuration"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(138, 6)
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.ShowShortcutKeys = False
        Me.mnuExit.Size = New System.Drawing.Size(141, 22)
        Me.mnuExit.Text = "Exit"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(565, 291)
        Me.Controls.Add(Me.tabMain)
        Me.Controls.Add(Me.panHeader)
        Me.Controls.Add(Me.tosBottom)
        Me.Controls.Add(Me.mnsMain)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.mnsMain
        Me.MinimumSize = New System.Drawing.Size(581, 283)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "viewMAX Connector"
        Me.tosBottom.ResumeLayout(False)
        Me.tosBottom.PerformLayout()
        Me.tabLog.ResumeLayout(False)
        Me.tabLog.PerformLayout()
        Me.panLog.ResumeLayout(False)
        Me.panLog.PerformLayout()
        Me.tabStatus.ResumeLayout(False)
        Me.tabStatus.PerformLayout()
        Me.tabMain.ResumeLayout(False)
        Me.tabWebServer.ResumeLayout(False)
        Me.tabWebServer.PerformLayout()
        Me.panHeader.ResumeLayout(False)
        Me.panHeader.PerformLayout()
        Me.mnsMain.ResumeLayout(False)
        Me.mnsMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tosBottom As System.Windows.Forms.ToolStrip
    Friend WithEvents txtTotalJobs As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents txtCurrentJobs As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents txtActiveJobs As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents btnCheckStatus As System.Windows.Forms.ToolStripButton
    Friend WithEvents tabLog As System.Windows.Forms.TabPage
    Friend WithEvents labReadingLog As System.Windows.Forms.Label
    Friend WithEvents panLog As System.Windows.Forms.Panel
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents btnReload As System.Windows.Forms.Button
    Friend WithEvents tabStatus As System.Windows.Forms.TabPage
    Friend WithEvents txtLog As System.Windows.Forms.TextBox
    Friend WithEvents tabMain As System.Windows.Forms.TabControl
    Friend WithEvents txtDBLog As System.Windows.Forms.TextBox
    Friend WithEvents tabWebServer As System.Windows.Forms.TabPage
    Friend WithEvents txtWebServerLog As System.Windows.Forms.TextBox
    Friend WithEvents panHeader As System.Windows.Forms.Panel
    Friend WithEvents txtStatus As System.Windows.Forms.TextBox
    Friend WithEvents labDate As System.Windows.Forms.Label
    Friend WithEvents labName As System.Windows.Forms.Label
    Friend WithEvents labStatus As System.Windows.Forms.Label
    Friend WithEvents mnsMain As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuConfiguration As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem

End Class
