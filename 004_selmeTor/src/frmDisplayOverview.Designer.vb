<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDisplayOverview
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

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents GridActivity As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents DateSelected As System.Windows.Forms.DateTimePicker
    Friend WithEvents labHeader As System.Windows.Forms.Label
    Friend WithEvents labDate As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnDateUp As System.Windows.Forms.Button
    Friend WithEvents btnDateDown As System.Windows.Forms.Button
    Friend WithEvents conEvent As System.Windows.Forms.ContextMenu
    Friend WithEvents cmnDelete As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents cmnDisable As System.Windows.Forms.MenuItem
    Friend WithEvents btnDisable As System.Windows.Forms.Button
    Friend WithEvents panTimeGrid As System.Windows.Forms.Panel
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDisplayOverview))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnDateDown = New System.Windows.Forms.Button
        Me.btnDateUp = New System.Windows.Forms.Button
        Me.labDate = New System.Windows.Forms.Label
        Me.DateSelected = New System.Windows.Forms.DateTimePicker
        Me.labHeader = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.btnDisable = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.GridActivity = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.conEvent = New System.Windows.Forms.ContextMenu
        Me.cmnDisable = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.cmnDelete = New System.Windows.Forms.MenuItem
        Me.panTimeGrid = New System.Windows.Forms.Panel
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.GridActivity, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.btnDateDown)
        Me.Panel1.Controls.Add(Me.btnDateUp)
        Me.Panel1.Controls.Add(Me.labDate)
        Me.Panel1.Controls.Add(Me.DateSelected)
        Me.Panel1.Controls.Add(Me.labHeader)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(692, 58)
        Me.Panel1.TabIndex = 4
        '
        'btnDateDown
        '
        Me.btnDateDown.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnDateDown.Font = New System.Drawing.Font("Webdings", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.btnDateDown.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.btnDateDown.Location = New System.Drawing.Point(270, 28)
        Me.btnDateDown.Name = "btnDateDown"
        Me.btnDateDown.Size = New System.Drawing.Size(20, 20)
        Me.btnDateDown.TabIndex = 2
        Me.btnDateDown.Text = "3"
        Me.btnDateDown.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnDateUp
        '
        Me.btnDateUp.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnDateUp.Font = New System.Drawing.Font("Webdings", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.btnDateUp.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.btnDateUp.Location = New System.Drawing.Point(292, 28)
        Me.btnDateUp.Name = "btnDateUp"
        Me.btnDateUp.Size = New System.Drawing.Size(20, 20)
        Me.btnDateUp.TabIndex = 3
        Me.btnDateUp.Text = "4"
        Me.btnDateUp.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labDate
        '
        Me.labDate.Location = New System.Drawing.Point(8, 28)
        Me.labDate.Name = "labDate"
        Me.labDate.Size = New System.Drawing.Size(68, 21)
        Me.labDate.TabIndex = 3
        Me.labDate.Text = "Select Date"
        Me.labDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DateSelected
        '
        Me.DateSelected.CustomFormat = ""
        Me.DateSelected.Location = New System.Drawing.Point(78, 28)
        Me.DateSelected.Name = "DateSelected"
        Me.DateSelected.Size = New System.Drawing.Size(188, 21)
        Me.DateSelected.TabIndex = 1
        '
        'labHeader
        '
        Me.labHeader.BackColor = System.Drawing.Color.LightSteelBlue
        Me.labHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.labHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labHeader.ForeColor = System.Drawing.Color.MidnightBlue
        Me.labHeader.Location = New System.Drawing.Point(0, 0)
        Me.labHeader.Name = "labHeader"
        Me.labHeader.Size = New System.Drawing.Size(688, 23)
        Me.labHeader.TabIndex = 1
        Me.labHeader.Text = "Display Status Overview"
        Me.labHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Controls.Add(Me.Button1)
        Me.Panel2.Controls.Add(Me.btnDisable)
        Me.Panel2.Controls.Add(Me.btnClose)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 441)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(692, 32)
        Me.Panel2.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(350, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(36, 20)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Label1"
        '
        'Button1
        '
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Location = New System.Drawing.Point(250, 0)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(54, 28)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "Button1"
        '
        'btnDisable
        '
        Me.btnDisable.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnDisable.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDisable.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDisable.Location = New System.Drawing.Point(602, 0)
        Me.btnDisable.Name = "btnDisable"
        Me.btnDisable.Size = New System.Drawing.Size(86, 28)
        Me.btnDisable.TabIndex = 1
        Me.btnDisable.Text = "Disable"
        '
        'btnClose
        '
        Me.btnClose.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnClose.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.Location = New System.Drawing.Point(0, 0)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(86, 28)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "Close"
        '
        'GridActivity
        '
        Me.GridActivity.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.GridActivity.AllowEditing = False
        Me.GridActivity.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Free
        Me.GridActivity.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.GridActivity.ColumnInfo = "50,1,0,0,0,100,Columns:"
        Me.GridActivity.ContextMenu = Me.conEvent
        Me.GridActivity.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GridActivity.Location = New System.Drawing.Point(0, 395)
        Me.GridActivity.Name = "GridActivity"
        Me.GridActivity.Rows.Count = 1
        Me.GridActivity.Rows.DefaultSize = 20
        Me.GridActivity.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.GridActivity.Size = New System.Drawing.Size(692, 46)
        Me.GridActivity.StyleInfo = resources.GetString("GridActivity.StyleInfo")
        Me.GridActivity.TabIndex = 6
        '
        'conEvent
        '
        Me.conEvent.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmnDisable, Me.MenuItem1, Me.cmnDelete})
        '
        'cmnDisable
        '
        Me.cmnDisable.Index = 0
        Me.cmnDisable.Text = "Disable"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 1
        Me.MenuItem1.Text = "-"
        '
        'cmnDelete
        '
        Me.cmnDelete.Index = 2
        Me.cmnDelete.Text = "Delete"
        '
        'panTimeGrid
        '
        Me.panTimeGrid.AutoScroll = True
        Me.panTimeGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panTimeGrid.Location = New System.Drawing.Point(0, 58)
        Me.panTimeGrid.Name = "panTimeGrid"
        Me.panTimeGrid.Size = New System.Drawing.Size(692, 337)
        Me.panTimeGrid.TabIndex = 7
        '
        'frmDisplayOverview
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(692, 473)
        Me.Controls.Add(Me.panTimeGrid)
        Me.Controls.Add(Me.GridActivity)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(700, 500)
        Me.Name = "frmDisplayOverview"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Display Overview"
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        CType(Me.GridActivity, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
