<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPictureSelect
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.ButSave = New System.Windows.Forms.Button
        Me.ButDelete = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.PMain = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.PictBPrev = New System.Windows.Forms.PictureBox
        Me.BtnSelPict = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.LTime = New System.Windows.Forms.Label
        Me.Dt_time = New System.Windows.Forms.DateTimePicker
        Me.Dt_Date = New System.Windows.Forms.DateTimePicker
        Me.LDate = New System.Windows.Forms.Label
        Me.LNote = New System.Windows.Forms.Label
        Me.TxtBoxPictPath = New System.Windows.Forms.TextBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.labDisplay = New System.Windows.Forms.Label
        Me.cbTerminal = New System.Windows.Forms.ComboBox
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.Panel4.SuspendLayout()
        Me.PMain.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.PictBPrev, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel4
        '
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel4.Controls.Add(Me.ButSave)
        Me.Panel4.Controls.Add(Me.ButDelete)
        Me.Panel4.Controls.Add(Me.Button1)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel4.Location = New System.Drawing.Point(0, 247)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(348, 32)
        Me.Panel4.TabIndex = 108
        '
        'ButSave
        '
        Me.ButSave.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButSave.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButSave.Dock = System.Windows.Forms.DockStyle.Right
        Me.ButSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButSave.Location = New System.Drawing.Point(184, 0)
        Me.ButSave.Name = "ButSave"
        Me.ButSave.Size = New System.Drawing.Size(80, 28)
        Me.ButSave.TabIndex = 0
        Me.ButSave.Text = "Save"
        '
        'ButDelete
        '
        Me.ButDelete.DialogResult = System.Windows.Forms.DialogResult.No
        Me.ButDelete.Dock = System.Windows.Forms.DockStyle.Left
        Me.ButDelete.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButDelete.Location = New System.Drawing.Point(0, 0)
        Me.ButDelete.Name = "ButDelete"
        Me.ButDelete.Size = New System.Drawing.Size(80, 28)
        Me.ButDelete.TabIndex = 2
        Me.ButDelete.Text = "Delete"
        Me.ButDelete.Visible = False
        '
        'Button1
        '
        Me.Button1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.Location = New System.Drawing.Point(264, 0)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 28)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "Close"
        '
        'PMain
        '
        Me.PMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PMain.Controls.Add(Me.Panel3)
        Me.PMain.Controls.Add(Me.Panel2)
        Me.PMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PMain.Location = New System.Drawing.Point(0, 0)
        Me.PMain.Name = "PMain"
        Me.PMain.Size = New System.Drawing.Size(348, 247)
        Me.PMain.TabIndex = 0
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Panel1)
        Me.Panel3.Controls.Add(Me.GroupBox1)
        Me.Panel3.Controls.Add(Me.LNote)
        Me.Panel3.Controls.Add(Me.TxtBoxPictPath)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 40)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(344, 203)
        Me.Panel3.TabIndex = 56
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.PictBPrev)
        Me.Panel1.Controls.Add(Me.BtnSelPict)
        Me.Panel1.Location = New System.Drawing.Point(170, 6)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(168, 158)
        Me.Panel1.TabIndex = 54
        '
        'PictBPrev
        '
        Me.PictBPrev.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictBPrev.Location = New System.Drawing.Point(4, 4)
        Me.PictBPrev.Name = "PictBPrev"
        Me.PictBPrev.Size = New System.Drawing.Size(160, 120)
        Me.PictBPrev.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictBPrev.TabIndex = 53
        Me.PictBPrev.TabStop = False
        '
        'BtnSelPict
        '
        Me.BtnSelPict.Location = New System.Drawing.Point(6, 128)
        Me.BtnSelPict.Name = "BtnSelPict"
        Me.BtnSelPict.Size = New System.Drawing.Size(158, 23)
        Me.BtnSelPict.TabIndex = 2
        Me.BtnSelPict.Text = "Pick Picture"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.LTime)
        Me.GroupBox1.Controls.Add(Me.Dt_time)
        Me.GroupBox1.Controls.Add(Me.Dt_Date)
        Me.GroupBox1.Controls.Add(Me.LDate)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(156, 78)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Date/Time Setting"
        '
        'LTime
        '
        Me.LTime.Location = New System.Drawing.Point(10, 50)
        Me.LTime.Name = "LTime"
        Me.LTime.Size = New System.Drawing.Size(48, 21)
        Me.LTime.TabIndex = 2
        Me.LTime.Text = "Time"
        Me.LTime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Dt_time
        '
        Me.Dt_time.CustomFormat = "HH':'mm"
        Me.Dt_time.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.Dt_time.Location = New System.Drawing.Point(58, 48)
        Me.Dt_time.Name = "Dt_time"
        Me.Dt_time.ShowUpDown = True
        Me.Dt_time.Size = New System.Drawing.Size(91, 21)
        Me.Dt_time.TabIndex = 3
        '
        'Dt_Date
        '
        Me.Dt_Date.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dt_Date.Location = New System.Drawing.Point(58, 24)
        Me.Dt_Date.Name = "Dt_Date"
        Me.Dt_Date.Size = New System.Drawing.Size(91, 21)
        Me.Dt_Date.TabIndex = 1
        '
        'LDate
        '
        Me.LDate.Location = New System.Drawing.Point(10, 24)
        Me.LDate.Name = "LDate"
        Me.LDate.Size = New System.Drawing.Size(48, 21)
        Me.LDate.TabIndex = 0
        Me.LDate.Text = "Date"
        Me.LDate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LNote
        '
        Me.LNote.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LNote.Location = New System.Drawing.Point(10, 174)
        Me.LNote.Name = "LNote"
        Me.LNote.Size = New System.Drawing.Size(48, 21)
        Me.LNote.TabIndex = 3
        Me.LNote.Text = "Note"
        Me.LNote.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TxtBoxPictPath
        '
        Me.TxtBoxPictPath.Location = New System.Drawing.Point(62, 174)
        Me.TxtBoxPictPath.Name = "TxtBoxPictPath"
        Me.TxtBoxPictPath.Size = New System.Drawing.Size(274, 21)
        Me.TxtBoxPictPath.TabIndex = 4
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.labDisplay)
        Me.Panel2.Controls.Add(Me.cbTerminal)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(344, 40)
        Me.Panel2.TabIndex = 55
        '
        'labDisplay
        '
        Me.labDisplay.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labDisplay.Location = New System.Drawing.Point(8, 8)
        Me.labDisplay.Name = "labDisplay"
        Me.labDisplay.Size = New System.Drawing.Size(48, 21)
        Me.labDisplay.TabIndex = 5
        Me.labDisplay.Text = "Display"
        Me.labDisplay.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbTerminal
        '
        Me.cbTerminal.AccessibleDescription = "Terminal Combo box"
        Me.cbTerminal.AccessibleName = "Terminal"
        Me.cbTerminal.ItemHeight = 13
        Me.cbTerminal.Location = New System.Drawing.Point(62, 8)
        Me.cbTerminal.Name = "cbTerminal"
        Me.cbTerminal.Size = New System.Drawing.Size(276, 21)
        Me.cbTerminal.TabIndex = 6
        '
        'OpenFileDialog1
        '
        '
        'frmPictureSelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(348, 279)
        Me.Controls.Add(Me.PMain)
        Me.Controls.Add(Me.Panel4)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPictureSelect"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Picture Upload"
        Me.Panel4.ResumeLayout(False)
        Me.PMain.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        CType(Me.PictBPrev, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents ButSave As System.Windows.Forms.Button
    Friend WithEvents ButDelete As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TxtBoxPictPath As System.Windows.Forms.TextBox
    Friend WithEvents BtnSelPict As System.Windows.Forms.Button
    Friend WithEvents cbTerminal As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents LTime As System.Windows.Forms.Label
    Friend WithEvents Dt_time As System.Windows.Forms.DateTimePicker
    Friend WithEvents Dt_Date As System.Windows.Forms.DateTimePicker
    Friend WithEvents LDate As System.Windows.Forms.Label
    Friend WithEvents LNote As System.Windows.Forms.Label
    Friend WithEvents PMain As System.Windows.Forms.Panel
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents PictBPrev As System.Windows.Forms.PictureBox
    Friend WithEvents labDisplay As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
End Class
