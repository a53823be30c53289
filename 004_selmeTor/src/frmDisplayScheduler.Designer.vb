<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDisplayScheduler
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents grpDateTime As System.Windows.Forms.GroupBox
    Friend WithEvents cdeEventTimeTo As C1.Win.C1Input.C1DateEdit
    Friend WithEvents cdeEventTimeFrom As C1.Win.C1Input.C1DateEdit
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents dtpEventDateTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpEventDateFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents labHeader As System.Windows.Forms.Label
    Friend WithEvents panButtons As System.Windows.Forms.Panel
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDisplayScheduler))
        Me.grpDateTime = New System.Windows.Forms.GroupBox
        Me.cdeEventTimeTo = New C1.Win.C1Input.C1DateEdit
        Me.cdeEventTimeFrom = New C1.Win.C1Input.C1DateEdit
        Me.Label9 = New System.Windows.Forms.Label
        Me.dtpEventDateTo = New System.Windows.Forms.DateTimePicker
        Me.dtpEventDateFrom = New System.Windows.Forms.DateTimePicker
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.labHeader = New System.Windows.Forms.Label
        Me.panButtons = New System.Windows.Forms.Panel
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.grpDateTime.SuspendLayout()
        CType(Me.cdeEventTimeTo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cdeEventTimeFrom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpDateTime
        '
        Me.grpDateTime.Controls.Add(Me.cdeEventTimeTo)
        Me.grpDateTime.Controls.Add(Me.cdeEventTimeFrom)
        Me.grpDateTime.Controls.Add(Me.Label9)
        Me.grpDateTime.Controls.Add(Me.dtpEventDateTo)
        Me.grpDateTime.Controls.Add(Me.dtpEventDateFrom)
        Me.grpDateTime.Controls.Add(Me.Label10)
        Me.grpDateTime.Controls.Add(Me.Label11)
        Me.grpDateTime.Controls.Add(Me.Label12)
        Me.grpDateTime.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpDateTime.Location = New System.Drawing.Point(0, 24)
        Me.grpDateTime.Name = "grpDateTime"
        Me.grpDateTime.Size = New System.Drawing.Size(304, 63)
        Me.grpDateTime.TabIndex = 2
        Me.grpDateTime.TabStop = False
        '
        'cdeEventTimeTo
        '
        Me.cdeEventTimeTo.Calendar.DayNameLength = 1
        Me.cdeEventTimeTo.CustomFormat = "HH':'mm"
        Me.cdeEventTimeTo.FormatType = CType(21, C1.Win.C1Input.FormatTypeEnum)
        Me.cdeEventTimeTo.Location = New System.Drawing.Point(242, 38)
        Me.cdeEventTimeTo.Name = "cdeEventTimeTo"
        Me.cdeEventTimeTo.Size = New System.Drawing.Size(56, 20)
        Me.cdeEventTimeTo.TabIndex = 3
        Me.cdeEventTimeTo.Tag = Nothing
        Me.cdeEventTimeTo.Value = New Date(2004, 12, 14, 0, 0, 0, 0)
        Me.cdeEventTimeTo.VisibleButtons = CType(1, C1.Win.C1Input.DropDownControlButtonFlags)
        '
        'cdeEventTimeFrom
        '
        Me.cdeEventTimeFrom.Calendar.DayNameLength = 1
        Me.cdeEventTimeFrom.CustomFormat = "HH':'mm"
        Me.cdeEventTimeFrom.FormatType = CType(21, C1.Win.C1Input.FormatTypeEnum)
        Me.cdeEventTimeFrom.Location = New System.Drawing.Point(242, 12)
        Me.cdeEventTimeFrom.Name = "cdeEventTimeFrom"
        Me.cdeEventTimeFrom.Size = New System.Drawing.Size(56, 20)
        Me.cdeEventTimeFrom.TabIndex = 1
        Me.cdeEventTimeFrom.Tag = Nothing
        Me.cdeEventTimeFrom.Value = New Date(2004, 12, 14, 0, 0, 0, 0)
        Me.cdeEventTimeFrom.VisibleButtons = CType(1, C1.Win.C1Input.DropDownControlButtonFlags)
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(12, 38)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(72, 21)
        Me.Label9.TabIndex = 4
        Me.Label9.Text = "Date To"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dtpEventDateTo
        '
        Me.dtpEventDateTo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpEventDateTo.Location = New System.Drawing.Point(88, 38)
        Me.dtpEventDateTo.Name = "dtpEventDateTo"
        Me.dtpEventDateTo.Size = New System.Drawing.Size(82, 20)
        Me.dtpEventDateTo.TabIndex = 2
        Me.dtpEventDateTo.Value = New Date(2009, 1, 29, 22, 26, 29, 874)
        '
        'dtpEventDateFrom
        '
        Me.dtpEventDateFrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpEventDateFrom.Location = New System.Drawing.Point(88, 12)
        Me.dtpEventDateFrom.Name = "dtpEventDateFrom"
        Me.dtpEventDateFrom.Size = New System.Drawing.Size(82, 20)
        Me.dtpEventDateFrom.TabIndex = 0
        Me.dtpEventDateFrom.Value = New Date(2009, 1, 29, 22, 26, 29, 894)
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(176, 12)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(62, 21)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "Time From"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(176, 38)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(62, 21)
        Me.Label11.TabIndex = 6
        Me.Label11.Text = "Time To"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(12, 12)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(72, 21)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "Date From"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labHeader
        '
        Me.labHeader.BackColor = System.Drawing.Color.LightSteelBlue
        Me.labHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.labHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labHeader.ForeColor = System.Drawing.Color.MidnightBlue
        Me.labHeader.Location = New System.Drawing.Point(0, 0)
        Me.labHeader.Name = "labHeader"
        Me.labHeader.Size = New System.Drawing.Size(304, 24)
        Me.labHeader.TabIndex = 3
        Me.labHeader.Text = " Disable Event Display"
        Me.labHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panButtons
        '
        Me.panButtons.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panButtons.Controls.Add(Me.btnClose)
        Me.panButtons.Controls.Add(Me.btnDelete)
        Me.panButtons.Controls.Add(Me.btnSave)
        Me.panButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panButtons.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.panButtons.Location = New System.Drawing.Point(0, 87)
        Me.panButtons.Name = "panButtons"
        Me.panButtons.Size = New System.Drawing.Size(304, 30)
        Me.panButtons.TabIndex = 100
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.Location = New System.Drawing.Point(140, 0)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(80, 26)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "Close"
        '
        'btnDelete
        '
        Me.btnDelete.DialogResult = System.Windows.Forms.DialogResult.No
        Me.btnDelete.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnDelete.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDelete.Location = New System.Drawing.Point(0, 0)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(80, 26)
        Me.btnDelete.TabIndex = 5
        Me.btnDelete.Text = "Delete"
        '
        'btnSave
        '
        Me.btnSave.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnSave.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSave.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSave.Location = New System.Drawing.Point(220, 0)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(80, 26)
        Me.btnSave.TabIndex = 0
        Me.btnSave.Text = "Save"
        '
        'frmDisplayScheduler
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(304, 117)
        Me.Controls.Add(Me.grpDateTime)
        Me.Controls.Add(Me.panButtons)
        Me.Controls.Add(Me.labHeader)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDisplayScheduler"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Display Scheduler"
        Me.grpDateTime.ResumeLayout(False)
        CType(Me.cdeEventTimeTo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cdeEventTimeFrom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
