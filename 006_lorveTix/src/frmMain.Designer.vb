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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.panMain = New System.Windows.Forms.Panel
        Me.panStatus = New System.Windows.Forms.Panel
        Me.txtStatus = New System.Windows.Forms.TextBox
        Me.labIFCAddress = New System.Windows.Forms.Label
        Me.labLastMessage = New System.Windows.Forms.Label
        Me.tosTop = New System.Windows.Forms.ToolStrip
        Me.tddFile = New System.Windows.Forms.ToolStripDropDownButton
        Me.tmiGetDataNow = New System.Windows.Forms.ToolStripMenuItem
        Me.tmiShowLog = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.tmiExit = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.labHeader = New System.Windows.Forms.ToolStripLabel
        Me.txtControl = New System.Windows.Forms.ToolStripTextBox
        Me.labDate = New System.Windows.Forms.ToolStripLabel
        Me.sstFunction = New System.Windows.Forms.StatusStrip
        Me.labLicense = New System.Windows.Forms.ToolStripStatusLabel
        Me.pgrPolling = New System.Windows.Forms.ToolStripProgressBar
        Me.labInterval = New System.Windows.Forms.ToolStripStatusLabel
        Me.labSeconds = New System.Windows.Forms.ToolStripStatusLabel
        Me.timPolling = New System.Windows.Forms.Timer(Me.components)
        Me.timProgress = New System.Windows.Forms.Timer(Me.components)
        Me.timRetryDBConnect = New System.Windows.Forms.Timer(Me.components)
        Me.panMain.SuspendLayout()
        Me.panStatus.SuspendLayout()
        Me.tosTop.SuspendLayout()
        Me.sstFunction.SuspendLayout()
        Me.SuspendLayout()
        '
        'panMain
        '
        Me.panMain.Controls.Add(Me.panStatus)
        Me.panMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panMain.Location = New System.Drawing.Point(0, 25)
        Me.panMain.Name = "panMain"
        Me.panMain.Size = New System.Drawing.Size(694, 286)
        Me.panMain.TabIndex = 8
        '
        'panStatus
        '
        Me.panStatus.Controls.Add(Me.txtStatus)
        Me.panStatus.Controls.Add(Me.labIFCAddress)
        Me.panStatus.Controls.Add(Me.labLastMessage)
        Me.panStatus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panStatus.Location = New System.Drawing.Point(0, 0)
        Me.panStatus.Name = "panStatus"
        Me.panStatus.Size = New System.Drawing.Size(694, 286)
        Me.panStatus.TabIndex = 31
        '
        'txtStatus
        '
        Me.txtStatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtStatus.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.txtStatus.Location = New System.Drawing.Point(0, 25)
        Me.txtStatus.Multiline = True
        Me.txtStatus.Name = "txtStatus"
        Me.txtStatus.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtStatus.Size = New System.Drawing.Size(694, 261)
        Me.txtStatus.TabIndex = 26
        '
        'labIFCAddress
        '
        Me.labIFCAddress.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labIFCAddress.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labIFCAddress.Location = New System.Drawing.Point(118, 1)
        Me.labIFCAddress.Name = "labIFCAddress"
        Me.labIFCAddress.Size = New System.Drawing.Size(573, 21)
        Me.labIFCAddress.TabIndex = 27
        Me.labIFCAddress.Text = "URL"
        Me.labIFCAddress.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labLastMessage
        '
        Me.labLastMessage.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labLastMessage.Location = New System.Drawing.Point(3, 1)
        Me.labLastMessage.Name = "labLastMessage"
        Me.labLastMessage.Size = New System.Drawing.Size(263, 21)
        Me.labLastMessage.TabIndex = 28
        Me.labLastMessage.Text = "Status"
        Me.labLastMessage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tosTop
        '
        Me.tosTop.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tddFile, Me.ToolStripSeparator1, Me.labHeader, Me.txtControl, Me.labDate})
        Me.tosTop.Location = New System.Drawing.Point(0, 0)
        Me.tosTop.Name = "tosTop"
        Me.tosTop.Size = New System.Drawing.Size(694, 25)
        Me.tosTop.TabIndex = 13
        Me.tosTop.Text = "ToolStrip1"
        '
        'tddFile
        '
        Me.tddFile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tddFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tmiGetDataNow, Me.tmiShowLog, Me.ToolStripSeparator2, Me.tmiExit})
        Me.tddFile.Image = CType(resources.GetObject("tddFile.Image"), System.Drawing.Image)
        Me.tddFile.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tddFile.Name = "tddFile"
        Me.tddFile.Size = New System.Drawing.Size(38, 22)
        Me.tddFile.Text = "File"
        '
        'tmiGetDataNow
        '
        Me.tmiGetDataNow.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tmiGetDataNow.Name = "tmiGetDataNow"
        Me.tmiGetDataNow.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.tmiGetDataNow.Size = New System.Drawing.Size(163, 22)
        Me.tmiGetDataNow.Text = "Get data now"
        '
        'tmiShowLog
        '
        Me.tmiShowLog.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tmiShowLog.Name = "tmiShowLog"
        Me.tmiShowLog.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.tmiShowLog.Size = New System.Drawing.Size(163, 22)
        Me.tmiShowLog.Text = "Show log"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(160, 6)
        '
        'tmiExit
        '
        Me.tmiExit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tmiExit.Name = "tmiExit"
        Me.tmiExit.Size = New System.Drawing.Size(163, 22)
        Me.tmiExit.Text = "Exit"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'labHeader
        '
        Me.labHeader.Name = "labHeader"
        Me.labHeader.Size = New System.Drawing.Size(72, 22)
        Me.labHeader.Text = "No Interface"
        '
        'txtControl
        '
        Me.txtControl.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.txtControl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtControl.Font = New System.Drawing.Font("Tahoma", 3.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtControl.Margin = New System.Windows.Forms.Padding(1, 0, 10, 0)
        Me.txtControl.MaxLength = 1
        Me.txtControl.Name = "txtControl"
        Me.txtControl.Size = New System.Drawing.Size(15, 25)
        '
        'labDate
        '
        Me.labDate.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.labDate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labDate.Name = "labDate"
        Me.labDate.Size = New System.Drawing.Size(34, 22)
        Me.labDate.Text = "Date"
        '
        'sstFunction
        '
        Me.sstFunction.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.labLicense, Me.pgrPolling, Me.labInterval, Me.labSeconds})
        Me.sstFunction.Location = New System.Drawing.Point(0, 311)
        Me.sstFunction.Name = "sstFunction"
        Me.sstFunction.Size = New System.Drawing.Size(694, 25)
        Me.sstFunction.TabIndex = 15
        Me.sstFunction.Text = "StatusStrip1"
        '
        'labLicense
        '
        Me.labLicense.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labLicense.Name = "labLicense"
        Me.labLicense.Size = New System.Drawing.Size(523, 20)
        Me.labLicense.Spring = True
        Me.labLicense.Text = "License Name"
        Me.labLicense.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pgrPolling
        '
        Me.pgrPolling.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.pgrPolling.Name = "pgrPolling"
        Me.pgrPolling.Size = New System.Drawing.Size(103, 19)
        Me.pgrPolling.Value = 100
        '
        'labInterval
        '
        Me.labInterval.Name = "labInterval"
        Me.labInterval.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.labInterval.Size = New System.Drawing.Size(39, 20)
        Me.labInterval.Text = "38400"
        '
        'labSeconds
        '
        Me.labSeconds.Name = "labSeconds"
        Me.labSeconds.Size = New System.Drawing.Size(12, 20)
        Me.labSeconds.Text = "s"
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(694, 336)
        Me.Controls.Add(Me.panMain)
        Me.Controls.Add(Me.sstFunction)
        Me.Controls.Add(Me.tosTop)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(500, 300)
        Me.Name = "frmMain"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "viewMAX Interface"
        Me.panMain.ResumeLayout(False)
        Me.panStatus.ResumeLayout(False)
        Me.panStatus.PerformLayout()
        Me.tosTop.ResumeLayout(False)
        Me.tosTop.PerformLayout()
        Me.sstFunction.ResumeLayout(False)
        Me.sstFunction.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents timPolling As System.Windows.Forms.Timer
    Friend WithEvents labIFCAddress As System.Windows.Forms.Label
    Friend WithEvents labLastMessage As System.Windows.Forms.Label
    Friend WithEvents txtStatus As System.Windows.Forms.TextBox
    Friend WithEvents timProgress As System.Windows.Forms.Timer
    Friend WithEvents panMain As System.Windows.Forms.Panel
    Friend WithEvents timRetryDBConnect As System.Windows.Forms.Timer
    Friend WithEvents panStatus As System.Windows.Forms.Panel
    Friend WithEvents tosTop As System.Windows.Forms.ToolStrip
    Friend WithEvents labHeader As System.Windows.Forms.ToolStripLabel
    Friend WithEvents labDate As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents sstFunction As System.Windows.Forms.StatusStrip
    Friend WithEvents labLicense As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pgrPolling As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents txtControl As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents tddFile As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents labInterval As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents labSeconds As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tmiGetDataNow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmiShowLog As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmiExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator

End Class
