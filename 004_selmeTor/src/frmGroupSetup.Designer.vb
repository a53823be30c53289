Partial Class frmGroupSetup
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
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents ID As System.Windows.Forms.ColumnHeader
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents labOrder As System.Windows.Forms.Label
    Friend WithEvents labDescription As System.Windows.Forms.Label
    Friend WithEvents labName As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents labHeader As System.Windows.Forms.Label
    Friend WithEvents panAction As System.Windows.Forms.Panel
    Friend WithEvents chkSortAlphabetical As System.Windows.Forms.CheckBox
    Friend WithEvents chkHide As System.Windows.Forms.CheckBox
    Friend WithEvents lsvGroups As System.Windows.Forms.ListView
    Friend WithEvents txtID As System.Windows.Forms.TextBox
    Friend WithEvents txtText As System.Windows.Forms.TextBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtDisplayName As System.Windows.Forms.TextBox
    Friend WithEvents GroupName As System.Windows.Forms.ColumnHeader
    Friend WithEvents GroupDisplayName As System.Windows.Forms.ColumnHeader
    Friend WithEvents panGroup As System.Windows.Forms.Panel
    Friend WithEvents nudOrder As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents cboSelectRoom As System.Windows.Forms.ComboBox
    Friend WithEvents labSelectRoom As System.Windows.Forms.Label
    Friend WithEvents lstRooms As System.Windows.Forms.ListBox
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents txtDefaultText As System.Windows.Forms.TextBox
    Friend WithEvents labDefaultText As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmGroupSetup))
        Me.panAction = New System.Windows.Forms.Panel
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnNew = New System.Windows.Forms.Button
        Me.panGroup = New System.Windows.Forms.Panel
        Me.btnRemove = New System.Windows.Forms.Button
        Me.lstRooms = New System.Windows.Forms.ListBox
        Me.btnAdd = New System.Windows.Forms.Button
        Me.cboSelectRoom = New System.Windows.Forms.ComboBox
        Me.labSelectRoom = New System.Windows.Forms.Label
        Me.txtDisplayName = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.chkSortAlphabetical = New System.Windows.Forms.CheckBox
        Me.chkHide = New System.Windows.Forms.CheckBox
        Me.nudOrder = New System.Windows.Forms.NumericUpDown
        Me.labOrder = New System.Windows.Forms.Label
        Me.txtID = New System.Windows.Forms.TextBox
        Me.txtText = New System.Windows.Forms.TextBox
        Me.txtName = New System.Windows.Forms.TextBox
        Me.labDescription = New System.Windows.Forms.Label
        Me.labName = New System.Windows.Forms.Label
        Me.lsvGroups = New System.Windows.Forms.ListView
        Me.ID = New System.Windows.Forms.ColumnHeader
        Me.GroupName = New System.Windows.Forms.ColumnHeader
        Me.GroupDisplayName = New System.Windows.Forms.ColumnHeader
        Me.labHeader = New System.Windows.Forms.Label
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.txtDefaultText = New System.Windows.Forms.TextBox
        Me.labDefaultText = New System.Windows.Forms.Label
        Me.panAction.SuspendLayout()
        Me.panGroup.SuspendLayout()
        CType(Me.nudOrder, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'panAction
        '
        Me.panAction.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panAction.Controls.Add(Me.btnCancel)
        Me.panAction.Controls.Add(Me.btnClose)
        Me.panAction.Controls.Add(Me.btnDelete)
        Me.panAction.Controls.Add(Me.btnSave)
        Me.panAction.Controls.Add(Me.btnNew)
        Me.panAction.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panAction.Location = New System.Drawing.Point(0, 313)
        Me.panAction.Name = "panAction"
        Me.panAction.Size = New System.Drawing.Size(582, 32)
        Me.panAction.TabIndex = 39
        '
        'btnCancel
        '
        Me.btnCancel.AccessibleDescription = "Cancel Button"
        Me.btnCancel.AccessibleName = "Cancel Button"
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCancel.Location = New System.Drawing.Point(338, 0)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 28)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "&Cancel"
        '
        'btnClose
        '
        Me.btnClose.AccessibleDescription = "Close Button"
        Me.btnClose.AccessibleName = "Close Button"
        Me.btnClose.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnClose.Location = New System.Drawing.Point(418, 0)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(80, 28)
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "Clos&e"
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
        Me.btnDelete.TabIndex = 3
        Me.btnDelete.Text = "&Delete"
        '
        'btnSave
        '
        Me.btnSave.AccessibleDescription = "Save Button"
        Me.btnSave.AccessibleName = "Save Button"
        Me.btnSave.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSave.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSave.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSave.Location = New System.Drawing.Point(498, 0)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(80, 28)
        Me.btnSave.TabIndex = 1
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
        Me.btnNew.Size = New System.Drawing.Size(80, 28)
        Me.btnNew.TabIndex = 2
        Me.btnNew.Text = "&New"
        '
        'panGroup
        '
        Me.panGroup.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panGroup.Controls.Add(Me.txtDefaultText)
        Me.panGroup.Controls.Add(Me.labDefaultText)
        Me.panGroup.Controls.Add(Me.btnRemove)
        Me.panGroup.Controls.Add(Me.lstRooms)
        Me.panGroup.Controls.Add(Me.btnAdd)
        Me.panGroup.Controls.Add(Me.cboSelectRoom)
        Me.panGroup.Controls.Add(Me.labSelectRoom)
        Me.panGroup.Controls.Add(Me.txtDisplayName)
        Me.panGroup.Controls.Add(Me.Label1)
        Me.panGroup.Controls.Add(Me.chkSortAlphabetical)
        Me.panGroup.Controls.Add(Me.chkHide)
        Me.panGroup.Controls.Add(Me.nudOrder)
        Me.panGroup.Controls.Add(Me.labOrder)
        Me.panGroup.Controls.Add(Me.txtID)
        Me.panGroup.Controls.Add(Me.txtText)
        Me.panGroup.Controls.Add(Me.txtName)
        Me.panGroup.Controls.Add(Me.labDescription)
        Me.panGroup.Controls.Add(Me.labName)
        Me.panGroup.Dock = System.Windows.Forms.DockStyle.Right
        Me.panGroup.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.panGroup.Location = New System.Drawing.Point(284, 0)
        Me.panGroup.Name = "panGroup"
        Me.panGroup.Size = New System.Drawing.Size(298, 313)
        Me.panGroup.TabIndex = 40
        '
        'btnRemove
        '
        Me.btnRemove.Location = New System.Drawing.Point(236, 232)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(52, 20)
        Me.btnRemove.TabIndex = 10
        Me.btnRemove.Text = "Remove"
        '
        'lstRooms
        '
        Me.lstRooms.Location = New System.Drawing.Point(88, 172)
        Me.lstRooms.Name = "lstRooms"
        Me.lstRooms.Size = New System.Drawing.Size(144, 82)
        Me.lstRooms.TabIndex = 9
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(236, 148)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(52, 20)
        Me.btnAdd.TabIndex = 8
        Me.btnAdd.Text = "Add"
        '
        'cboSelectRoom
        '
        Me.cboSelectRoom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSelectRoom.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cboSelectRoom.Location = New System.Drawing.Point(88, 148)
        Me.cboSelectRoom.Name = "cboSelectRoom"
        Me.cboSelectRoom.Size = New System.Drawing.Size(144, 21)
        Me.cboSelectRoom.TabIndex = 7
        '
        'labSelectRoom
        '
        Me.labSelectRoom.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labSelectRoom.Location = New System.Drawing.Point(6, 152)
        Me.labSelectRoom.Name = "labSelectRoom"
        Me.labSelectRoom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labSelectRoom.Size = New System.Drawing.Size(78, 16)
        Me.labSelectRoom.TabIndex = 59
        Me.labSelectRoom.Text = "Room"
        Me.labSelectRoom.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtDisplayName
        '
        Me.txtDisplayName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDisplayName.Location = New System.Drawing.Point(88, 72)
        Me.txtDisplayName.MaxLength = 100
        Me.txtDisplayName.Name = "txtDisplayName"
        Me.txtDisplayName.Size = New System.Drawing.Size(200, 21)
        Me.txtDisplayName.TabIndex = 4
        Me.txtDisplayName.Text = ""
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(6, 76)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Label1.Size = New System.Drawing.Size(78, 16)
        Me.Label1.TabIndex = 57
        Me.Label1.Text = "Display Name"
        '
        'chkSortAlphabetical
        '
        Me.chkSortAlphabetical.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSortAlphabetical.Location = New System.Drawing.Point(172, 50)
        Me.chkSortAlphabetical.Name = "chkSortAlphabetical"
        Me.chkSortAlphabetical.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkSortAlphabetical.Size = New System.Drawing.Size(116, 21)
        Me.chkSortAlphabetical.TabIndex = 3
        Me.chkSortAlphabetical.Text = "Sort alphabetical"
        '
        'chkHide
        '
        Me.chkHide.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkHide.Location = New System.Drawing.Point(88, 50)
        Me.chkHide.Name = "chkHide"
        Me.chkHide.Size = New System.Drawing.Size(54, 21)
        Me.chkHide.TabIndex = 2
        Me.chkHide.Text = "Hide"
        Me.chkHide.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'nudOrder
        '
        Me.nudOrder.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.nudOrder.Location = New System.Drawing.Point(88, 124)
        Me.nudOrder.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.nudOrder.Name = "nudOrder"
        Me.nudOrder.Size = New System.Drawing.Size(52, 21)
        Me.nudOrder.TabIndex = 6
        '
        'labOrder
        '
        Me.labOrder.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labOrder.Location = New System.Drawing.Point(5, 128)
        Me.labOrder.Name = "labOrder"
        Me.labOrder.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.labOrder.Size = New System.Drawing.Size(78, 16)
        Me.labOrder.TabIndex = 48
        Me.labOrder.Text = "Order"
        '
        'txtID
        '
        Me.txtID.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtID.Location = New System.Drawing.Point(228, 2)
        Me.txtID.Name = "txtID"
        Me.txtID.ReadOnly = True
        Me.txtID.Size = New System.Drawing.Size(60, 21)
        Me.txtID.TabIndex = 46
        Me.txtID.Text = ""
        Me.txtID.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtID.Visible = False
        '
        'txtText
        '
        Me.txtText.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtText.Location = New System.Drawing.Point(88, 258)
        Me.txtText.MaxLength = 200
        Me.txtText.Multiline = True
        Me.txtText.Name = "txtText"
        Me.txtText.Size = New System.Drawing.Size(200, 48)
        Me.txtText.TabIndex = 11
        Me.txtText.Text = ""
        '
        'txtName
        '
        Me.txtName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtName.Location = New System.Drawing.Point(88, 26)
        Me.txtName.MaxLength = 100
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(200, 21)
        Me.txtName.TabIndex = 1
        Me.txtName.Text = ""
        '
        'labDescription
        '
        Me.labDescription.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labDescription.Location = New System.Drawing.Point(6, 262)
        Me.labDescription.Name = "labDescription"
        Me.labDescription.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.labDescription.Size = New System.Drawing.Size(78, 18)
        Me.labDescription.TabIndex = 40
        Me.labDescription.Text = "Description"
        '
        'labName
        '
        Me.labName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labName.Location = New System.Drawing.Point(6, 30)
        Me.labName.Name = "labName"
        Me.labName.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.labName.Size = New System.Drawing.Size(78, 16)
        Me.labName.TabIndex = 37
        Me.labName.Text = "Name"
        '
        'lsvGroups
        '
        Me.lsvGroups.AllowColumnReorder = True
        Me.lsvGroups.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ID, Me.GroupName, Me.GroupDisplayName})
        Me.lsvGroups.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lsvGroups.FullRowSelect = True
        Me.lsvGroups.Location = New System.Drawing.Point(0, 23)
        Me.lsvGroups.Name = "lsvGroups"
        Me.lsvGroups.Size = New System.Drawing.Size(284, 290)
        Me.lsvGroups.TabIndex = 44
        Me.lsvGroups.View = System.Windows.Forms.View.Details
        '
        'ID
        '
        Me.ID.Text = "ID"
        Me.ID.Width = 0
        '
        'GroupName
        '
        Me.GroupName.Text = "Name"
        Me.GroupName.Width = 180
        '
        'GroupDisplayName
        '
        Me.GroupDisplayName.Text = "..."
        Me.GroupDisplayName.Width = 100
        '
        'labHeader
        '
        Me.labHeader.BackColor = System.Drawing.Color.LightSteelBlue
        Me.labHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.labHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labHeader.ForeColor = System.Drawing.Color.MidnightBlue
        Me.labHeader.Location = New System.Drawing.Point(0, 0)
        Me.labHeader.Name = "labHeader"
        Me.labHeader.Size = New System.Drawing.Size(284, 23)
        Me.labHeader.TabIndex = 43
        Me.labHeader.Text = "Click a group to edit"
        Me.labHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter1.Location = New System.Drawing.Point(281, 23)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 290)
        Me.Splitter1.TabIndex = 45
        Me.Splitter1.TabStop = False
        '
        'txtDefaultText
        '
        Me.txtDefaultText.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDefaultText.Location = New System.Drawing.Point(88, 96)
        Me.txtDefaultText.MaxLength = 100
        Me.txtDefaultText.Name = "txtDefaultText"
        Me.txtDefaultText.Size = New System.Drawing.Size(200, 21)
        Me.txtDefaultText.TabIndex = 5
        Me.txtDefaultText.Text = ""
        '
        'labDefaultText
        '
        Me.labDefaultText.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labDefaultText.Location = New System.Drawing.Point(6, 100)
        Me.labDefaultText.Name = "labDefaultText"
        Me.labDefaultText.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.labDefaultText.Size = New System.Drawing.Size(78, 16)
        Me.labDefaultText.TabIndex = 64
        Me.labDefaultText.Text = "Default Text"
        '
        'frmGroupSetup
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(582, 345)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.lsvGroups)
        Me.Controls.Add(Me.labHeader)
        Me.Controls.Add(Me.panGroup)
        Me.Controls.Add(Me.panAction)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmGroupSetup"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Group Setup"
        Me.panAction.ResumeLayout(False)
        Me.panGroup.ResumeLayout(False)
        CType(Me.nudOrder, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
