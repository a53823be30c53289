Partial Class frmCombiSetup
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
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents panDisplay As System.Windows.Forms.Panel
    Friend WithEvents ID As System.Windows.Forms.ColumnHeader
    Friend WithEvents labName As System.Windows.Forms.Label
    Friend WithEvents panButtons As System.Windows.Forms.Panel
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents labHeader As System.Windows.Forms.Label
    Friend WithEvents panRight As System.Windows.Forms.Panel
    Friend WithEvents panDisplayList As System.Windows.Forms.Panel
    Friend WithEvents labDescription As System.Windows.Forms.Label
    Friend WithEvents panDescription As System.Windows.Forms.Panel
    Friend WithEvents panID As System.Windows.Forms.Panel
    Friend WithEvents colID As System.Windows.Forms.ColumnHeader
    Friend WithEvents flxRoomstest As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents labRooms As System.Windows.Forms.Label
    Friend WithEvents txtCombiDescription As System.Windows.Forms.TextBox
    Friend WithEvents txtCombiID As System.Windows.Forms.TextBox
    Friend WithEvents lsvRooms As System.Windows.Forms.ListView
    Friend WithEvents cboRooms As System.Windows.Forms.ComboBox
    Friend WithEvents txtCombiName As System.Windows.Forms.TextBox
    Friend WithEvents lsvCombis As System.Windows.Forms.ListView
    Friend WithEvents Combi As System.Windows.Forms.ColumnHeader
    Friend WithEvents labOrder As System.Windows.Forms.Label
    Friend WithEvents btnRemoveRoom As System.Windows.Forms.Button
    Friend WithEvents btnAddRoom As System.Windows.Forms.Button
    Friend WithEvents txtCombiOrder As System.Windows.Forms.NumericUpDown
    Friend WithEvents colRoom As System.Windows.Forms.ColumnHeader
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCombiSetup))
        Me.panButtons = New System.Windows.Forms.Panel
        Me.btnRefresh = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnNew = New System.Windows.Forms.Button
        Me.panRight = New System.Windows.Forms.Panel
        Me.panDescription = New System.Windows.Forms.Panel
        Me.txtCombiDescription = New System.Windows.Forms.TextBox
        Me.labDescription = New System.Windows.Forms.Label
        Me.panDisplay = New System.Windows.Forms.Panel
        Me.lsvRooms = New System.Windows.Forms.ListView
        Me.colID = New System.Windows.Forms.ColumnHeader
        Me.colRoom = New System.Windows.Forms.ColumnHeader
        Me.btnRemoveRoom = New System.Windows.Forms.Button
        Me.btnAddRoom = New System.Windows.Forms.Button
        Me.cboRooms = New System.Windows.Forms.ComboBox
        Me.labRooms = New System.Windows.Forms.Label
        Me.panID = New System.Windows.Forms.Panel
        Me.txtCombiOrder = New System.Windows.Forms.NumericUpDown
        Me.labOrder = New System.Windows.Forms.Label
        Me.labName = New System.Windows.Forms.Label
        Me.txtCombiName = New System.Windows.Forms.TextBox
        Me.txtCombiID = New System.Windows.Forms.TextBox
        Me.labHeader = New System.Windows.Forms.Label
        Me.panDisplayList = New System.Windows.Forms.Panel
        Me.lsvCombis = New System.Windows.Forms.ListView
        Me.ID = New System.Windows.Forms.ColumnHeader
        Me.Combi = New System.Windows.Forms.ColumnHeader
        Me.flxRoomstest = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.panButtons.SuspendLayout()
        Me.panRight.SuspendLayout()
        Me.panDescription.SuspendLayout()
        Me.panDisplay.SuspendLayout()
        Me.panID.SuspendLayout()
        CType(Me.txtCombiOrder, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panDisplayList.SuspendLayout()
        CType(Me.flxRoomstest, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'panButtons
        '
        Me.panButtons.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panButtons.Controls.Add(Me.btnRefresh)
        Me.panButtons.Controls.Add(Me.btnDelete)
        Me.panButtons.Controls.Add(Me.btnClose)
        Me.panButtons.Controls.Add(Me.btnSave)
        Me.panButtons.Controls.Add(Me.btnNew)
        Me.panButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panButtons.Location = New System.Drawing.Point(0, 247)
        Me.panButtons.Name = "panButtons"
        Me.panButtons.Size = New System.Drawing.Size(512, 30)
        Me.panButtons.TabIndex = 37
        '
        'btnRefresh
        '
        Me.btnRefresh.AccessibleDescription = "Refresh Button"
        Me.btnRefresh.AccessibleName = "Refresh Button"
        Me.btnRefresh.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRefresh.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnRefresh.Location = New System.Drawing.Point(160, 0)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(80, 26)
        Me.btnRefresh.TabIndex = 3
        Me.btnRefresh.Text = "&Refresh"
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
        Me.btnDelete.Size = New System.Drawing.Size(80, 26)
        Me.btnDelete.TabIndex = 2
        Me.btnDelete.Text = "&Delete"
        '
        'btnClose
        '
        Me.btnClose.AccessibleDescription = "Close Button"
        Me.btnClose.AccessibleName = "Close Button"
        Me.btnClose.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnClose.Location = New System.Drawing.Point(348, 0)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(80, 26)
        Me.btnClose.TabIndex = 4
        Me.btnClose.Text = "Clos&e"
        '
        'btnSave
        '
        Me.btnSave.AccessibleDescription = "Save Button"
        Me.btnSave.AccessibleName = "Save Button"
        Me.btnSave.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSave.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSave.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSave.Location = New System.Drawing.Point(428, 0)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(80, 26)
        Me.btnSave.TabIndex = 0
        Me.btnSave.Text = "&Save"
        '
        'btnNew
        '
        Me.btnNew.AccessibleDescription = "New Button"
        Me.btnNew.AccessibleName = "New Button"
        Me.btnNew.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnNew.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnNew.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnNew.Location = New System.Drawing.Point(0, 0)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(80, 26)
        Me.btnNew.TabIndex = 1
        Me.btnNew.Text = "&New"
        '
        'panRight
        '
        Me.panRight.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panRight.Controls.Add(Me.panDescription)
        Me.panRight.Controls.Add(Me.panDisplay)
        Me.panRight.Controls.Add(Me.panID)
        Me.panRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.panRight.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.panRight.Location = New System.Drawing.Point(194, 0)
        Me.panRight.Name = "panRight"
        Me.panRight.Size = New System.Drawing.Size(318, 247)
        Me.panRight.TabIndex = 1
        '
        'panDescription
        '
        Me.panDescription.Controls.Add(Me.txtCombiDescription)
        Me.panDescription.Controls.Add(Me.labDescription)
        Me.panDescription.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panDescription.Location = New System.Drawing.Point(0, 213)
        Me.panDescription.Name = "panDescription"
        Me.panDescription.Size = New System.Drawing.Size(314, 30)
        Me.panDescription.TabIndex = 5
        '
        'txtCombiDescription
        '
        Me.txtCombiDescription.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCombiDescription.Location = New System.Drawing.Point(90, 3)
        Me.txtCombiDescription.MaxLength = 200
        Me.txtCombiDescription.Multiline = True
        Me.txtCombiDescription.Name = "txtCombiDescription"
        Me.txtCombiDescription.Size = New System.Drawing.Size(220, 21)
        Me.txtCombiDescription.TabIndex = 1
        '
        'labDescription
        '
        Me.labDescription.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labDescription.Location = New System.Drawing.Point(8, 5)
        Me.labDescription.Name = "labDescription"
        Me.labDescription.Size = New System.Drawing.Size(78, 21)
        Me.labDescription.TabIndex = 14
        Me.labDescription.Text = "Description"
        Me.labDescription.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panDisplay
        '
        Me.panDisplay.BackColor = System.Drawing.SystemColors.Control
        Me.panDisplay.Controls.Add(Me.lsvRooms)
        Me.panDisplay.Controls.Add(Me.btnRemoveRoom)
        Me.panDisplay.Controls.Add(Me.btnAddRoom)
        Me.panDisplay.Controls.Add(Me.cboRooms)
        Me.panDisplay.Controls.Add(Me.labRooms)
        Me.panDisplay.Dock = System.Windows.Forms.DockStyle.Top
        Me.panDisplay.Location = New System.Drawing.Point(0, 54)
        Me.panDisplay.Name = "panDisplay"
        Me.panDisplay.Size = New System.Drawing.Size(314, 238)
        Me.panDisplay.TabIndex = 2
        '
        'lsvRooms
        '
        Me.lsvRooms.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.lsvRooms.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colID, Me.colRoom})
        Me.lsvRooms.FullRowSelect = True
        Me.lsvRooms.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lsvRooms.Location = New System.Drawing.Point(90, 28)
        Me.lsvRooms.MultiSelect = False
        Me.lsvRooms.Name = "lsvRooms"
        Me.lsvRooms.Size = New System.Drawing.Size(162, 130)
        Me.lsvRooms.TabIndex = 3
        Me.lsvRooms.UseCompatibleStateImageBehavior = False
        Me.lsvRooms.View = System.Windows.Forms.View.Details
        '
        'colID
        '
        Me.colID.Text = "ID"
        Me.colID.Width = 0
        '
        'colRoom
        '
        Me.colRoom.Text = "Room"
        Me.colRoom.Width = 128
        '
        'btnRemoveRoom
        '
        Me.btnRemoveRoom.Enabled = False
        Me.btnRemoveRoom.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRemoveRoom.Location = New System.Drawing.Point(256, 28)
        Me.btnRemoveRoom.Name = "btnRemoveRoom"
        Me.btnRemoveRoom.Size = New System.Drawing.Size(54, 20)
        Me.btnRemoveRoom.TabIndex = 4
        Me.btnRemoveRoom.Text = "Remove"
        '
        'btnAddRoom
        '
        Me.btnAddRoom.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddRoom.Location = New System.Drawing.Point(256, 4)
        Me.btnAddRoom.Name = "btnAddRoom"
        Me.btnAddRoom.Size = New System.Drawing.Size(54, 20)
        Me.btnAddRoom.TabIndex = 2
        Me.btnAddRoom.Text = "Add"
        '
        'cboRooms
        '
        Me.cboRooms.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRooms.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cboRooms.Items.AddRange(New Object() {"0", "90", "180", "270"})
        Me.cboRooms.Location = New System.Drawing.Point(90, 4)
        Me.cboRooms.Name = "cboRooms"
        Me.cboRooms.Size = New System.Drawing.Size(162, 21)
        Me.cboRooms.TabIndex = 1
        '
        'labRooms
        '
        Me.labRooms.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labRooms.Location = New System.Drawing.Point(8, 6)
        Me.labRooms.Name = "labRooms"
        Me.labRooms.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labRooms.Size = New System.Drawing.Size(78, 21)
        Me.labRooms.TabIndex = 22
        Me.labRooms.Text = "Rooms"
        Me.labRooms.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panID
        '
        Me.panID.Controls.Add(Me.txtCombiOrder)
        Me.panID.Controls.Add(Me.labOrder)
        Me.panID.Controls.Add(Me.labName)
        Me.panID.Controls.Add(Me.txtCombiName)
        Me.panID.Controls.Add(Me.txtCombiID)
        Me.panID.Dock = System.Windows.Forms.DockStyle.Top
        Me.panID.Location = New System.Drawing.Point(0, 0)
        Me.panID.Name = "panID"
        Me.panID.Size = New System.Drawing.Size(314, 54)
        Me.panID.TabIndex = 1
        '
        'txtCombiOrder
        '
        Me.txtCombiOrder.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtCombiOrder.Location = New System.Drawing.Point(91, 29)
        Me.txtCombiOrder.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.txtCombiOrder.Name = "txtCombiOrder"
        Me.txtCombiOrder.Size = New System.Drawing.Size(52, 21)
        Me.txtCombiOrder.TabIndex = 22
        Me.txtCombiOrder.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'labOrder
        '
        Me.labOrder.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labOrder.Location = New System.Drawing.Point(8, 30)
        Me.labOrder.Name = "labOrder"
        Me.labOrder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labOrder.Size = New System.Drawing.Size(78, 21)
        Me.labOrder.TabIndex = 21
        Me.labOrder.Text = "Order"
        Me.labOrder.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'labName
        '
        Me.labName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labName.Location = New System.Drawing.Point(8, 6)
        Me.labName.Name = "labName"
        Me.labName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labName.Size = New System.Drawing.Size(78, 21)
        Me.labName.TabIndex = 19
        Me.labName.Text = "Combi name"
        Me.labName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtCombiName
        '
        Me.txtCombiName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCombiName.Location = New System.Drawing.Point(90, 4)
        Me.txtCombiName.MaxLength = 100
        Me.txtCombiName.Name = "txtCombiName"
        Me.txtCombiName.Size = New System.Drawing.Size(220, 21)
        Me.txtCombiName.TabIndex = 1
        '
        'txtCombiID
        '
        Me.txtCombiID.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCombiID.Location = New System.Drawing.Point(4, 0)
        Me.txtCombiID.Name = "txtCombiID"
        Me.txtCombiID.ReadOnly = True
        Me.txtCombiID.Size = New System.Drawing.Size(34, 21)
        Me.txtCombiID.TabIndex = 2
        Me.txtCombiID.TabStop = False
        Me.txtCombiID.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtCombiID.Visible = False
        '
        'labHeader
        '
        Me.labHeader.BackColor = System.Drawing.Color.LightSteelBlue
        Me.labHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.labHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labHeader.ForeColor = System.Drawing.Color.MidnightBlue
        Me.labHeader.Location = New System.Drawing.Point(0, 0)
        Me.labHeader.Name = "labHeader"
        Me.labHeader.Size = New System.Drawing.Size(194, 23)
        Me.labHeader.TabIndex = 0
        Me.labHeader.Text = "Click a room combination to edit"
        Me.labHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panDisplayList
        '
        Me.panDisplayList.Controls.Add(Me.lsvCombis)
        Me.panDisplayList.Controls.Add(Me.labHeader)
        Me.panDisplayList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panDisplayList.Location = New System.Drawing.Point(0, 0)
        Me.panDisplayList.Name = "panDisplayList"
        Me.panDisplayList.Size = New System.Drawing.Size(194, 247)
        Me.panDisplayList.TabIndex = 44
        '
        'lsvCombis
        '
        Me.lsvCombis.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.lsvCombis.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ID, Me.Combi})
        Me.lsvCombis.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lsvCombis.FullRowSelect = True
        Me.lsvCombis.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lsvCombis.Location = New System.Drawing.Point(0, 23)
        Me.lsvCombis.MultiSelect = False
        Me.lsvCombis.Name = "lsvCombis"
        Me.lsvCombis.Size = New System.Drawing.Size(194, 224)
        Me.lsvCombis.TabIndex = 0
        Me.lsvCombis.UseCompatibleStateImageBehavior = False
        Me.lsvCombis.View = System.Windows.Forms.View.Details
        '
        'ID
        '
        Me.ID.Text = "ID"
        Me.ID.Width = 0
        '
        'Combi
        '
        Me.Combi.Text = "Combi"
        Me.Combi.Width = 189
        '
        'flxRoomstest
        '
        Me.flxRoomstest.ColumnInfo = "10,1,0,0,0,90,Columns:"
        Me.flxRoomstest.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.flxRoomstest.Location = New System.Drawing.Point(88, 8)
        Me.flxRoomstest.Name = "flxRoomstest"
        Me.flxRoomstest.Rows.DefaultSize = 18
        Me.flxRoomstest.Size = New System.Drawing.Size(222, 104)
        Me.flxRoomstest.StyleInfo = resources.GetString("flxRoomstest.StyleInfo")
        Me.flxRoomstest.TabIndex = 17
        '
        'frmCombiSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(512, 277)
        Me.Controls.Add(Me.panDisplayList)
        Me.Controls.Add(Me.panRight)
        Me.Controls.Add(Me.panButtons)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCombiSetup"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Combination Room Setup"
        Me.panButtons.ResumeLayout(False)
        Me.panRight.ResumeLayout(False)
        Me.panDescription.ResumeLayout(False)
        Me.panDescription.PerformLayout()
        Me.panDisplay.ResumeLayout(False)
        Me.panID.ResumeLayout(False)
        Me.panID.PerformLayout()
        CType(Me.txtCombiOrder, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panDisplayList.ResumeLayout(False)
        CType(Me.flxRoomstest, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
