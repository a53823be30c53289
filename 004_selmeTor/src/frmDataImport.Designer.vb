Option Strict Off
Option Explicit On

Partial Public Class frmDataImport
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents labInterfaceType As System.Windows.Forms.Label
    Friend WithEvents btnOpenFile As System.Windows.Forms.Button
    Friend WithEvents lblIFCName As System.Windows.Forms.Label
    Friend WithEvents lblIFCAddress As System.Windows.Forms.Label
    Friend WithEvents lblImportTable As System.Windows.Forms.Label
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents lblImportFile As System.Windows.Forms.Label
    Friend WithEvents panFunction As System.Windows.Forms.Panel
    Friend WithEvents lsvEvents As System.Windows.Forms.ListView
    Friend WithEvents panBottom As System.Windows.Forms.Panel
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents labDirctory As System.Windows.Forms.Label
    Friend WithEvents lblTable As System.Windows.Forms.Label
    Friend WithEvents chkOverwriteOld As System.Windows.Forms.CheckBox
    Friend WithEvents nudDays As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblDays As System.Windows.Forms.Label
    Friend WithEvents rtbStatus As System.Windows.Forms.RichTextBox
    Friend WithEvents chkClearRoom As System.Windows.Forms.CheckBox
    Friend WithEvents panParameter As System.Windows.Forms.Panel
    Friend WithEvents panDetails As System.Windows.Forms.Panel
    Friend WithEvents chkDetails As System.Windows.Forms.CheckBox
    Friend WithEvents labValidEvents As System.Windows.Forms.Label
    Friend WithEvents labImportedEvents As System.Windows.Forms.Label
    Friend WithEvents labTotalRows As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDataImport))
        Me.labDirctory = New System.Windows.Forms.Label
        Me.labInterfaceType = New System.Windows.Forms.Label
        Me.btnOpenFile = New System.Windows.Forms.Button
        Me.lblIFCName = New System.Windows.Forms.Label
        Me.lblIFCAddress = New System.Windows.Forms.Label
        Me.lblImportTable = New System.Windows.Forms.Label
        Me.lblTable = New System.Windows.Forms.Label
        Me.btnImport = New System.Windows.Forms.Button
        Me.lblImportFile = New System.Windows.Forms.Label
        Me.btnClose = New System.Windows.Forms.Button
        Me.panParameter = New System.Windows.Forms.Panel
        Me.panFunction = New System.Windows.Forms.Panel
        Me.labTotalRows = New System.Windows.Forms.Label
        Me.labImportedEvents = New System.Windows.Forms.Label
        Me.labValidEvents = New System.Windows.Forms.Label
        Me.chkDetails = New System.Windows.Forms.CheckBox
        Me.lblDays = New System.Windows.Forms.Label
        Me.nudDays = New System.Windows.Forms.NumericUpDown
        Me.chkClearRoom = New System.Windows.Forms.CheckBox
        Me.chkOverwriteOld = New System.Windows.Forms.CheckBox
        Me.lsvEvents = New System.Windows.Forms.ListView
        Me.rtbStatus = New System.Windows.Forms.RichTextBox
        Me.panBottom = New System.Windows.Forms.Panel
        Me.panDetails = New System.Windows.Forms.Panel
        Me.panParameter.SuspendLayout()
        Me.panFunction.SuspendLayout()
        CType(Me.nudDays, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panBottom.SuspendLayout()
        Me.panDetails.SuspendLayout()
        Me.SuspendLayout()
        '
        'labDirctory
        '
        Me.labDirctory.Location = New System.Drawing.Point(8, 28)
        Me.labDirctory.Name = "labDirctory"
        Me.labDirctory.Size = New System.Drawing.Size(85, 20)
        Me.labDirctory.TabIndex = 141
        Me.labDirctory.Text = "Directory"
        Me.labDirctory.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labInterfaceType
        '
        Me.labInterfaceType.Location = New System.Drawing.Point(8, 4)
        Me.labInterfaceType.Name = "labInterfaceType"
        Me.labInterfaceType.Size = New System.Drawing.Size(85, 20)
        Me.labInterfaceType.TabIndex = 140
        Me.labInterfaceType.Text = "Type"
        Me.labInterfaceType.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnOpenFile
        '
        Me.btnOpenFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOpenFile.Location = New System.Drawing.Point(478, 36)
        Me.btnOpenFile.Name = "btnOpenFile"
        Me.btnOpenFile.Size = New System.Drawing.Size(72, 22)
        Me.btnOpenFile.TabIndex = 144
        Me.btnOpenFile.Text = "&Open"
        '
        'lblIFCName
        '
        Me.lblIFCName.BackColor = System.Drawing.SystemColors.Control
        Me.lblIFCName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblIFCName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIFCName.Location = New System.Drawing.Point(98, 4)
        Me.lblIFCName.Name = "lblIFCName"
        Me.lblIFCName.Size = New System.Drawing.Size(180, 20)
        Me.lblIFCName.TabIndex = 145
        Me.lblIFCName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblIFCAddress
        '
        Me.lblIFCAddress.BackColor = System.Drawing.SystemColors.Control
        Me.lblIFCAddress.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblIFCAddress.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIFCAddress.Location = New System.Drawing.Point(98, 28)
        Me.lblIFCAddress.Name = "lblIFCAddress"
        Me.lblIFCAddress.Size = New System.Drawing.Size(454, 20)
        Me.lblIFCAddress.TabIndex = 146
        Me.lblIFCAddress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblImportTable
        '
        Me.lblImportTable.BackColor = System.Drawing.SystemColors.Control
        Me.lblImportTable.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblImportTable.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImportTable.Location = New System.Drawing.Point(372, 4)
        Me.lblImportTable.Name = "lblImportTable"
        Me.lblImportTable.Size = New System.Drawing.Size(180, 20)
        Me.lblImportTable.TabIndex = 149
        Me.lblImportTable.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTable
        '
        Me.lblTable.Location = New System.Drawing.Point(282, 4)
        Me.lblTable.Name = "lblTable"
        Me.lblTable.Size = New System.Drawing.Size(85, 20)
        Me.lblTable.TabIndex = 148
        Me.lblTable.Text = "Import table*"
        Me.lblTable.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnImport
        '
        Me.btnImport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnImport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnImport.Location = New System.Drawing.Point(0, 0)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(470, 26)
        Me.btnImport.TabIndex = 150
        Me.btnImport.Text = "Start import"
        '
        'lblImportFile
        '
        Me.lblImportFile.BackColor = System.Drawing.SystemColors.Window
        Me.lblImportFile.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblImportFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImportFile.Location = New System.Drawing.Point(150, 36)
        Me.lblImportFile.Name = "lblImportFile"
        Me.lblImportFile.Size = New System.Drawing.Size(322, 22)
        Me.lblImportFile.TabIndex = 151
        Me.lblImportFile.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnClose
        '
        Me.btnClose.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.Location = New System.Drawing.Point(470, 0)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(84, 26)
        Me.btnClose.TabIndex = 153
        Me.btnClose.Text = "&Close"
        '
        'panParameter
        '
        Me.panParameter.Controls.Add(Me.lblTable)
        Me.panParameter.Controls.Add(Me.labDirctory)
        Me.panParameter.Controls.Add(Me.labInterfaceType)
        Me.panParameter.Controls.Add(Me.lblIFCName)
        Me.panParameter.Controls.Add(Me.lblIFCAddress)
        Me.panParameter.Controls.Add(Me.lblImportTable)
        Me.panParameter.Dock = System.Windows.Forms.DockStyle.Top
        Me.panParameter.Enabled = False
        Me.panParameter.Location = New System.Drawing.Point(0, 0)
        Me.panParameter.Name = "panParameter"
        Me.panParameter.Size = New System.Drawing.Size(558, 54)
        Me.panParameter.TabIndex = 154
        '
        'panFunction
        '
        Me.panFunction.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panFunction.Controls.Add(Me.labTotalRows)
        Me.panFunction.Controls.Add(Me.labImportedEvents)
        Me.panFunction.Controls.Add(Me.labValidEvents)
        Me.panFunction.Controls.Add(Me.chkDetails)
        Me.panFunction.Controls.Add(Me.lblDays)
        Me.panFunction.Controls.Add(Me.nudDays)
        Me.panFunction.Controls.Add(Me.lblImportFile)
        Me.panFunction.Controls.Add(Me.btnOpenFile)
        Me.panFunction.Controls.Add(Me.chkClearRoom)
        Me.panFunction.Controls.Add(Me.chkOverwriteOld)
        Me.panFunction.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panFunction.Location = New System.Drawing.Point(0, 380)
        Me.panFunction.Name = "panFunction"
        Me.panFunction.Size = New System.Drawing.Size(558, 66)
        Me.panFunction.TabIndex = 155
        '
        'labTotalRows
        '
        Me.labTotalRows.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.labTotalRows.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labTotalRows.Location = New System.Drawing.Point(478, 5)
        Me.labTotalRows.Name = "labTotalRows"
        Me.labTotalRows.Size = New System.Drawing.Size(22, 22)
        Me.labTotalRows.TabIndex = 158
        Me.labTotalRows.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'labImportedEvents
        '
        Me.labImportedEvents.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.labImportedEvents.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labImportedEvents.Location = New System.Drawing.Point(526, 5)
        Me.labImportedEvents.Name = "labImportedEvents"
        Me.labImportedEvents.Size = New System.Drawing.Size(22, 22)
        Me.labImportedEvents.TabIndex = 157
        Me.labImportedEvents.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'labValidEvents
        '
        Me.labValidEvents.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.labValidEvents.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labValidEvents.Location = New System.Drawing.Point(502, 5)
        Me.labValidEvents.Name = "labValidEvents"
        Me.labValidEvents.Size = New System.Drawing.Size(22, 22)
        Me.labValidEvents.TabIndex = 156
        Me.labValidEvents.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkDetails
        '
        Me.chkDetails.Location = New System.Drawing.Point(9, 6)
        Me.chkDetails.Name = "chkDetails"
        Me.chkDetails.Size = New System.Drawing.Size(138, 22)
        Me.chkDetails.TabIndex = 155
        Me.chkDetails.Text = "Show &details"
        '
        'lblDays
        '
        Me.lblDays.Location = New System.Drawing.Point(10, 36)
        Me.lblDays.Name = "lblDays"
        Me.lblDays.Size = New System.Drawing.Size(92, 22)
        Me.lblDays.TabIndex = 154
        Me.lblDays.Text = "Days in advance"
        Me.lblDays.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'nudDays
        '
        Me.nudDays.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nudDays.Location = New System.Drawing.Point(104, 36)
        Me.nudDays.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.nudDays.Name = "nudDays"
        Me.nudDays.Size = New System.Drawing.Size(40, 22)
        Me.nudDays.TabIndex = 153
        Me.nudDays.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudDays.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'chkClearRoom
        '
        Me.chkClearRoom.Checked = True
        Me.chkClearRoom.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkClearRoom.Location = New System.Drawing.Point(150, 6)
        Me.chkClearRoom.Name = "chkClearRoom"
        Me.chkClearRoom.Size = New System.Drawing.Size(164, 22)
        Me.chkClearRoom.TabIndex = 150
        Me.chkClearRoom.Text = "Clear room before import"
        '
        'chkOverwriteOld
        '
        Me.chkOverwriteOld.Enabled = False
        Me.chkOverwriteOld.Location = New System.Drawing.Point(317, 6)
        Me.chkOverwriteOld.Name = "chkOverwriteOld"
        Me.chkOverwriteOld.Size = New System.Drawing.Size(150, 22)
        Me.chkOverwriteOld.TabIndex = 151
        Me.chkOverwriteOld.Text = "Overwrite existing events"
        '
        'lsvEvents
        '
        Me.lsvEvents.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lsvEvents.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lsvEvents.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lsvEvents.Location = New System.Drawing.Point(0, 54)
        Me.lsvEvents.Name = "lsvEvents"
        Me.lsvEvents.Size = New System.Drawing.Size(558, 222)
        Me.lsvEvents.TabIndex = 1
        Me.lsvEvents.UseCompatibleStateImageBehavior = False
        '
        'rtbStatus
        '
        Me.rtbStatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rtbStatus.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.rtbStatus.Location = New System.Drawing.Point(0, 276)
        Me.rtbStatus.Name = "rtbStatus"
        Me.rtbStatus.ReadOnly = True
        Me.rtbStatus.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.rtbStatus.Size = New System.Drawing.Size(558, 104)
        Me.rtbStatus.TabIndex = 2
        Me.rtbStatus.Text = ""
        '
        'panBottom
        '
        Me.panBottom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panBottom.Controls.Add(Me.btnImport)
        Me.panBottom.Controls.Add(Me.btnClose)
        Me.panBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panBottom.Location = New System.Drawing.Point(0, 446)
        Me.panBottom.Name = "panBottom"
        Me.panBottom.Size = New System.Drawing.Size(558, 30)
        Me.panBottom.TabIndex = 157
        '
        'panDetails
        '
        Me.panDetails.Controls.Add(Me.lsvEvents)
        Me.panDetails.Controls.Add(Me.rtbStatus)
        Me.panDetails.Controls.Add(Me.panParameter)
        Me.panDetails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panDetails.Location = New System.Drawing.Point(0, 0)
        Me.panDetails.Name = "panDetails"
        Me.panDetails.Size = New System.Drawing.Size(558, 380)
        Me.panDetails.TabIndex = 158
        '
        'frmDataImport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(558, 476)
        Me.Controls.Add(Me.panDetails)
        Me.Controls.Add(Me.panFunction)
        Me.Controls.Add(Me.panBottom)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(564, 500)
        Me.MinimumSize = New System.Drawing.Size(500, 120)
        Me.Name = "frmDataImport"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = " "
        Me.panParameter.ResumeLayout(False)
        Me.panFunction.ResumeLayout(False)
        CType(Me.nudDays, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panBottom.ResumeLayout(False)
        Me.panDetails.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
