<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTemplateSelect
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTemplateSelect))
        Me.panButtons = New System.Windows.Forms.Panel
        Me.btnCopy = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnUpdate = New System.Windows.Forms.Button
        Me.btnAdd = New System.Windows.Forms.Button
        Me.ButExit = New System.Windows.Forms.Button
        Me.labHeader = New System.Windows.Forms.Label
        Me.panTemplates = New System.Windows.Forms.Panel
        Me.lsvTemplates = New System.Windows.Forms.ListView
        Me.ID = New System.Windows.Forms.ColumnHeader
        Me.cmnName = New System.Windows.Forms.ColumnHeader
        Me.Version = New System.Windows.Forms.ColumnHeader
        Me.Format = New System.Windows.Forms.ColumnHeader
        Me.panButtons.SuspendLayout()
        Me.panTemplates.SuspendLayout()
        Me.SuspendLayout()
        '
        'panButtons
        '
        Me.panButtons.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panButtons.Controls.Add(Me.btnCopy)
        Me.panButtons.Controls.Add(Me.btnDelete)
        Me.panButtons.Controls.Add(Me.btnUpdate)
        Me.panButtons.Controls.Add(Me.btnAdd)
        Me.panButtons.Controls.Add(Me.ButExit)
        Me.panButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panButtons.Location = New System.Drawing.Point(0, 373)
        Me.panButtons.Name = "panButtons"
        Me.panButtons.Size = New System.Drawing.Size(492, 32)
        Me.panButtons.TabIndex = 45
        '
        'btnCopy
        '
        Me.btnCopy.AccessibleDescription = "Copy Button"
        Me.btnCopy.AccessibleName = "Copy Button"
        Me.btnCopy.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnCopy.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCopy.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCopy.Location = New System.Drawing.Point(160, 0)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(80, 28)
        Me.btnCopy.TabIndex = 36
        Me.btnCopy.Text = "&Clone"
        '
        'btnDelete
        '
        Me.btnDelete.AccessibleDescription = "Delete Button"
        Me.btnDelete.AccessibleName = "Delete Button"
        Me.btnDelete.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnDelete.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDelete.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnDelete.Location = New System.Drawing.Point(80, 0)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(80, 28)
        Me.btnDelete.TabIndex = 34
        Me.btnDelete.Text = "&Delete"
        '
        'btnUpdate
        '
        Me.btnUpdate.AccessibleDescription = "Update Button"
        Me.btnUpdate.AccessibleName = "Update Button"
        Me.btnUpdate.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnUpdate.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnUpdate.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnUpdate.Location = New System.Drawing.Point(328, 0)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(80, 28)
        Me.btnUpdate.TabIndex = 33
        Me.btnUpdate.Text = "&Edit"
        '
        'btnAdd
        '
        Me.btnAdd.AccessibleDescription = "Update Button"
        Me.btnAdd.AccessibleName = "Update Button"
        Me.btnAdd.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnAdd.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAdd.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAdd.Location = New System.Drawing.Point(0, 0)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(80, 28)
        Me.btnAdd.TabIndex = 32
        Me.btnAdd.Text = "&Add"
        '
        'ButExit
        '
        Me.ButExit.Dock = System.Windows.Forms.DockStyle.Right
        Me.ButExit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButExit.Location = New System.Drawing.Point(408, 0)
        Me.ButExit.Name = "ButExit"
        Me.ButExit.Size = New System.Drawing.Size(80, 28)
        Me.ButExit.TabIndex = 35
        Me.ButExit.Text = "Close"
        '
        'labHeader
        '
        Me.labHeader.BackColor = System.Drawing.Color.LightSkyBlue
        Me.labHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.labHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labHeader.ForeColor = System.Drawing.Color.MidnightBlue
        Me.labHeader.Location = New System.Drawing.Point(0, 0)
        Me.labHeader.Name = "labHeader"
        Me.labHeader.Size = New System.Drawing.Size(492, 23)
        Me.labHeader.TabIndex = 50
        Me.labHeader.Text = "DoubleClick to edit a template"
        Me.labHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panTemplates
        '
        Me.panTemplates.Controls.Add(Me.lsvTemplates)
        Me.panTemplates.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panTemplates.Location = New System.Drawing.Point(0, 23)
        Me.panTemplates.Name = "panTemplates"
        Me.panTemplates.Size = New System.Drawing.Size(492, 350)
        Me.panTemplates.TabIndex = 51
        '
        'lsvTemplates
        '
        Me.lsvTemplates.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ID, Me.cmnName, Me.Version, Me.Format})
        Me.lsvTemplates.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lsvTemplates.FullRowSelect = True
        Me.lsvTemplates.GridLines = True
        Me.lsvTemplates.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lsvTemplates.Location = New System.Drawing.Point(0, 0)
        Me.lsvTemplates.MultiSelect = False
        Me.lsvTemplates.Name = "lsvTemplates"
        Me.lsvTemplates.Size = New System.Drawing.Size(492, 350)
        Me.lsvTemplates.TabIndex = 51
        Me.lsvTemplates.UseCompatibleStateImageBehavior = False
        Me.lsvTemplates.View = System.Windows.Forms.View.Details
        '
        'ID
        '
        Me.ID.DisplayIndex = 3
        Me.ID.Text = "ID"
        Me.ID.Width = 0
        '
        'cmnName
        '
        Me.cmnName.DisplayIndex = 0
        Me.cmnName.Text = "Name"
        Me.cmnName.Width = 225
        '
        'Version
        '
        Me.Version.DisplayIndex = 1
        Me.Version.Text = "V."
        Me.Version.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Version.Width = 24
        '
        'Format
        '
        Me.Format.DisplayIndex = 2
        Me.Format.Text = "Format"
        Me.Format.Width = 211
        '
        'frmTemplateSelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(492, 405)
        Me.Controls.Add(Me.panTemplates)
        Me.Controls.Add(Me.labHeader)
        Me.Controls.Add(Me.panButtons)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTemplateSelect"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Template"
        Me.panButtons.ResumeLayout(False)
        Me.panTemplates.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents ButExit As System.Windows.Forms.Button
    Friend WithEvents btnCopy As System.Windows.Forms.Button
    Friend WithEvents panButtons As System.Windows.Forms.Panel
    Friend WithEvents labHeader As System.Windows.Forms.Label
    Friend WithEvents panTemplates As System.Windows.Forms.Panel
    Friend WithEvents lsvTemplates As System.Windows.Forms.ListView
    Friend WithEvents cmnName As System.Windows.Forms.ColumnHeader
    Friend WithEvents Version As System.Windows.Forms.ColumnHeader
    Friend WithEvents Format As System.Windows.Forms.ColumnHeader
    Friend WithEvents ID As System.Windows.Forms.ColumnHeader
End Class
