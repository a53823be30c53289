<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Preview
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents PanelEditor As System.Windows.Forms.Panel
    Friend WithEvents picPreview As System.Windows.Forms.PictureBox
    Friend WithEvents panFunction As System.Windows.Forms.Panel
    Friend WithEvents btnRotate As System.Windows.Forms.Button
    Friend WithEvents btnExit As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Preview))
        Me.panFunction = New System.Windows.Forms.Panel
        Me.btnRotate = New System.Windows.Forms.Button
        Me.btnExit = New System.Windows.Forms.Button
        Me.PanelEditor = New System.Windows.Forms.Panel
        Me.picPreview = New System.Windows.Forms.PictureBox
        Me.panFunction.SuspendLayout()
        Me.PanelEditor.SuspendLayout()
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'panFunction
        '
        Me.panFunction.AutoScroll = True
        Me.panFunction.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panFunction.Controls.Add(Me.btnRotate)
        Me.panFunction.Controls.Add(Me.btnExit)
        Me.panFunction.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panFunction.Location = New System.Drawing.Point(0, 605)
        Me.panFunction.Name = "panFunction"
        Me.panFunction.Size = New System.Drawing.Size(808, 32)
        Me.panFunction.TabIndex = 0
        '
        'btnRotate
        '
        Me.btnRotate.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnRotate.Location = New System.Drawing.Point(0, 0)
        Me.btnRotate.Name = "btnRotate"
        Me.btnRotate.Size = New System.Drawing.Size(80, 28)
        Me.btnRotate.TabIndex = 7
        Me.btnRotate.Text = "Rotate (90°)"
        Me.btnRotate.Visible = False
        '
        'btnExit
        '
        Me.btnExit.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnExit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnExit.Location = New System.Drawing.Point(724, 0)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(80, 28)
        Me.btnExit.TabIndex = 6
        Me.btnExit.Text = "Close"
        '
        'PanelEditor
        '
        Me.PanelEditor.AutoScroll = True
        Me.PanelEditor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelEditor.Controls.Add(Me.picPreview)
        Me.PanelEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEditor.Location = New System.Drawing.Point(0, 0)
        Me.PanelEditor.Name = "PanelEditor"
        Me.PanelEditor.Size = New System.Drawing.Size(808, 605)
        Me.PanelEditor.TabIndex = 14
        '
        'picPreview
        '
        Me.picPreview.BackColor = System.Drawing.Color.White
        Me.picPreview.Location = New System.Drawing.Point(0, 0)
        Me.picPreview.Name = "picPreview"
        Me.picPreview.Size = New System.Drawing.Size(800, 600)
        Me.picPreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picPreview.TabIndex = 0
        Me.picPreview.TabStop = False
        '
        'Preview
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(808, 637)
        Me.Controls.Add(Me.PanelEditor)
        Me.Controls.Add(Me.panFunction)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Preview"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Preview"
        Me.panFunction.ResumeLayout(False)
        Me.PanelEditor.ResumeLayout(False)
        Me.PanelEditor.PerformLayout()
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
