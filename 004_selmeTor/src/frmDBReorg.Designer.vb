Partial Class frmDBReorg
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

    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents txtDays As System.Windows.Forms.TextBox
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents labHeader As System.Windows.Forms.Label
    Friend WithEvents labDelete As System.Windows.Forms.Label
    Friend WithEvents labDays As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDBReorg))
        Me.btnStart = New System.Windows.Forms.Button
        Me.txtDays = New System.Windows.Forms.TextBox
        Me.labDelete = New System.Windows.Forms.Label
        Me.btnExit = New System.Windows.Forms.Button
        Me.labHeader = New System.Windows.Forms.Label
        Me.labDays = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'btnStart
        '
        Me.btnStart.Location = New System.Drawing.Point(211, 27)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(64, 21)
        Me.btnStart.TabIndex = 0
        Me.btnStart.Text = "&Start"
        '
        'txtDays
        '
        Me.txtDays.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDays.Location = New System.Drawing.Point(140, 27)
        Me.txtDays.Name = "txtDays"
        Me.txtDays.Size = New System.Drawing.Size(32, 20)
        Me.txtDays.TabIndex = 1
        Me.txtDays.Text = "30"
        Me.txtDays.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'labDelete
        '
        Me.labDelete.Location = New System.Drawing.Point(6, 27)
        Me.labDelete.Name = "labDelete"
        Me.labDelete.Size = New System.Drawing.Size(132, 21)
        Me.labDelete.TabIndex = 2
        Me.labDelete.Text = "Delete events older than"
        Me.labDelete.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(211, 27)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(64, 21)
        Me.btnExit.TabIndex = 3
        Me.btnExit.Text = "E&xit"
        Me.btnExit.Visible = False
        '
        'labHeader
        '
        Me.labHeader.BackColor = System.Drawing.Color.LightSkyBlue
        Me.labHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.labHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labHeader.ForeColor = System.Drawing.Color.MidnightBlue
        Me.labHeader.Location = New System.Drawing.Point(0, 0)
        Me.labHeader.Name = "labHeader"
        Me.labHeader.Size = New System.Drawing.Size(280, 23)
        Me.labHeader.TabIndex = 44
        Me.labHeader.Text = "Reorganisation"
        Me.labHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'labDays
        '
        Me.labDays.Location = New System.Drawing.Point(175, 27)
        Me.labDays.Name = "labDays"
        Me.labDays.Size = New System.Drawing.Size(31, 21)
        Me.labDays.TabIndex = 45
        Me.labDays.Text = "days"
        Me.labDays.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmDBReorg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(280, 53)
        Me.Controls.Add(Me.labDays)
        Me.Controls.Add(Me.labHeader)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.labDelete)
        Me.Controls.Add(Me.txtDays)
        Me.Controls.Add(Me.btnStart)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDBReorg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Database"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
