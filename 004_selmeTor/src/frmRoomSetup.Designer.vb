<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRoomSetup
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRoomSetup))
        Me.panAction = New System.Windows.Forms.Panel
        Me.btnRefresh = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnNew = New System.Windows.Forms.Button
        Me.panRoom = New System.Windows.Forms.Panel
        Me.tbcRoom = New System.Windows.Forms.TabControl
        Me.tabRoom = New System.Windows.Forms.TabPage
        Me.labSelectRoom = New System.Windows.Forms.Label
        Me.cboSelectTemplate = New System.Windows.Forms.ComboBox
        Me.chkMultiOccupancy = New System.Windows.Forms.CheckBox
        Me.labName = New System.Windows.Forms.Label
        Me.labDescription = New System.Windows.Forms.Label
        Me.labSymbol = New System.Windows.Forms.Label
        Me.txtBText = New System.Windows.Forms.TextBox
        Me.txtBName = New System.Windows.Forms.TextBox
        Me.labOrder = New System.Windows.Forms.Label
        Me.txtBDispOrder = New System.Windows.Forms.NumericUpDown
        Me.chkHide = New System.Windows.Forms.CheckBox
        Me.txtInterfaceID = New System.Windows.Forms.TextBox
        Me.labInterface = New System.Windows.Forms.Label
        Me.txtSymbol = New System.Windows.Forms.TextBox
        Me.txtBID = New System.Windows.Forms.TextBox
        Me.tabStatic = New System.Windows.Forms.TabPage
        Me.panStaticImage = New System.Windows.Forms.Panel
        Me.Label3 = New System.Windows.Forms.Label
        Me.panStaticImagePreviev = New System.Windows.Forms.Panel
        Me.picStaticImage = New System.Windows.Forms.PictureBox
        Me.panStaticImageFunction = New System.Windows.Forms.Panel
        Me.btnStaticImageRemove = New System.Windows.Forms.Button
        Me.btnStaticImageLoad = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.laStaticField5 = New System.Windows.Forms.Label
        Me.txtStaticField5 = New System.Windows.Forms.TextBox
        Me.laStaticField4 = New System.Windows.Forms.Label
        Me.txtStaticField4 = New System.Windows.Forms.TextBox
        Me.laStaticField3 = New System.Windows.Forms.Label
        Me.txtStaticField3 = New System.Windows.Forms.TextBox
        Me.laStaticField2 = New System.Windows.Forms.Label
        Me.txtStaticField2 = New System.Windows.Forms.TextBox
        Me.laStaticField1 = New System.Windows.Forms.Label
        Me.txtStaticField1 = New System.Windows.Forms.TextBox
        Me.tabAttributs = New System.Windows.Forms.TabPage
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtSize = New System.Windows.Forms.TextBox
        Me.lsvRooms = New System.Windows.Forms.ListView
        Me.ID = New System.Windows.Forms.ColumnHeader
        Me.RoomName = New System.Windows.Forms.ColumnHeader
        Me.Template = New System.Windows.Forms.ColumnHeader
        Me.labHeader = New System.Windows.Forms.Label
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.panAction.SuspendLayout()
        Me.panRoom.SuspendLayout()
        Me.tbcRoom.SuspendLayout()
        Me.tabRoom.SuspendLayout()
        CType(Me.txtBDispOrder, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabStatic.SuspendLayout()
        Me.panStaticImage.SuspendLayout()
        Me.panStaticImagePreviev.SuspendLayout()
        CType(Me.picStaticImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panStaticImageFunction.SuspendLayout()
        Me.tabAttributs.SuspendLayout()
        Me.SuspendLayout()
        '
        'panAction
        '
        Me.panAction.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panAction.Controls.Add(Me.btnRefresh)
        Me.panAction.Controls.Add(Me.btnClose)
        Me.panAction.Controls.Add(Me.btnDelete)
        Me.panAction.Controls.Add(Me.btnSave)
        Me.panAction.Controls.Add(Me.btnNew)
        Me.panAction.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panAction.Location = New System.Drawing.Point(0, 335)
        Me.panAction.Name = "panAction"
        Me.panAction.Size = New System.Drawing.Size(594, 32)
        Me.panAction.TabIndex = 39
        '
        'btnRefresh
        '
        Me.btnRefresh.AccessibleDescription = "Refresh Button"
        Me.btnRefresh.AccessibleName = "Refresh Button"
        Me.btnRefresh.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnRefresh.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRefresh.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnRefresh.Location = New System.Drawing.Point(350, 0)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(80, 28)
        Me.btnRefresh.TabIndex = 30
        Me.btnRefresh.Text = "&Refresh"
        '
        'btnClose
        '
        Me.btnClose.AccessibleDescription = "Close Button"
        Me.btnClose.AccessibleName = "Close Button"
        Me.btnClose.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnClose.Location = New System.Drawing.Point(430, 0)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(80, 28)
        Me.btnClose.TabIndex = 31
        Me.btnClose.Text = "Clos&e"
        '
        'btnDelete
        '
        Me.btnDelete.AccessibleDescription = "Delete Button"
        Me.btnDelete.AccessibleName = "Delete Button"
        Me.btnDelete.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnDelete.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnDelete.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDelete.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnDelete.Location = New System.Drawing.Point(80, 0)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(80, 28)
        Me.btnDelete.TabIndex = 29
        Me.btnDelete.Text = "&Delete"
        '
        'btnSave
        '
        Me.btnSave.AccessibleDescription = "Save Button"
        Me.btnSave.AccessibleName = "Save Button"
        Me.btnSave.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnSave.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSave.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSave.Location = New System.Drawing.Point(510, 0)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(80, 28)
        Me.btnSave.TabIndex = 28
        Me.btnSave.Text = "&Save"
        '
        'btnNew
        '
        Me.btnNew.AccessibleDescription = "New Button"
        Me.btnNew.AccessibleName = "New Button"
        Me.btnNew.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnNew.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnNew.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnNew.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnNew.Location = New System.Drawing.Point(0, 0)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(80, 28)
        Me.btnNew.TabIndex = 27
        Me.btnNew.Text = "&New"
        '
        'panRoom
        '
        Me.panRoom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panRoom.Controls.Add(Me.tbcRoom)
        Me.panRoom.Dock = System.Windows.Forms.DockStyle.Right
        Me.panRoom.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.panRoom.Location = New System.Drawing.Point(267, 0)
        Me.panRoom.Name = "panRoom"
        Me.panRoom.Size = New System.Drawing.Size(327, 335)
        Me.panRoom.TabIndex = 40
        '
        'tbcRoom
        '
        Me.tbcRoom.Controls.Add(Me.tabRoom)
        Me.tbcRoom.Controls.Add(Me.tabStatic)
        Me.tbcRoom.Controls.Add(Me.tabAttributs)
        Me.tbcRoom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbcRoom.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbcRoom.Location = New System.Drawing.Point(0, 0)
        Me.tbcRoom.Multiline = True
        Me.tbcRoom.Name = "tbcRoom"
        Me.tbcRoom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbcRoom.SelectedIndex = 0
        Me.tbcRoom.Size = New System.Drawing.Size(323, 331)
        Me.tbcRoom.TabIndex = 57
        '
        'tabRoom
        '
        Me.tabRoom.Controls.Add(Me.labSelectRoom)
        Me.tabRoom.Controls.Add(Me.cboSelectTemplate)
        Me.tabRoom.Controls.Add(Me.chkMultiOccupancy)
        Me.tabRoom.Controls.Add(Me.labName)
        Me.tabRoom.Controls.Add(Me.labDescription)
        Me.tabRoom.Controls.Add(Me.labSymbol)
        Me.tabRoom.Controls.Add(Me.txtBText)
        Me.tabRoom.Controls.Add(Me.txtBName)
        Me.tabRoom.Controls.Add(Me.labOrder)
        Me.tabRoom.Controls.Add(Me.txtBDispOrder)
        Me.tabRoom.Controls.Add(Me.chkHide)
        Me.tabRoom.Controls.Add(Me.txtInterfaceID)
        Me.tabRoom.Controls.Add(Me.labInterface)
        Me.tabRoom.Controls.Add(Me.txtSymbol)
        Me.tabRoom.Controls.Add(Me.txtBID)
        Me.tabRoom.Location = New System.Drawing.Point(4, 22)
        Me.tabRoom.Name = "tabRoom"
        Me.tabRoom.Size = New System.Drawing.Size(315, 305)
        Me.tabRoom.TabIndex = 0
        Me.tabRoom.Text = "Room"
        '
        'labSelectRoom
        '
        Me.labSelectRoom.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labSelectRoom.Location = New System.Drawing.Point(4, 78)
        Me.labSelectRoom.Name = "labSelectRoom"
        Me.labSelectRoom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labSelectRoom.Size = New System.Drawing.Size(78, 16)
        Me.labSelectRoom.TabIndex = 54
        Me.labSelectRoom.Text = "Template"
        '
        'cboSelectTemplate
        '
        Me.cboSelectTemplate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboSelectTemplate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSelectTemplate.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cboSelectTemplate.Location = New System.Drawing.Point(84, 76)
        Me.cboSelectTemplate.Name = "cboSelectTemplate"
        Me.cboSelectTemplate.Size = New System.Drawing.Size(223, 21)
        Me.cboSelectTemplate.TabIndex = 5
        '
        'chkMultiOccupancy
        '
        Me.chkMultiOccupancy.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkMultiOccupancy.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMultiOccupancy.Location = New System.Drawing.Point(203, 4)
        Me.chkMultiOccupancy.Name = "chkMultiOccupancy"
        Me.chkMultiOccupancy.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkMultiOccupancy.Size = New System.Drawing.Size(104, 21)
        Me.chkMultiOccupancy.TabIndex = 2
        Me.chkMultiOccupancy.Text = "Multi occupancy"
        '
        'labName
        '
        Me.labName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labName.Location = New System.Drawing.Point(4, 30)
        Me.labName.Name = "labName"
        Me.labName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labName.Size = New System.Drawing.Size(78, 16)
        Me.labName.TabIndex = 37
        Me.labName.Text = "Name"
        '
        'labDescription
        '
        Me.labDescription.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labDescription.Location = New System.Drawing.Point(4, 104)
        Me.labDescription.Name = "labDescription"
        Me.labDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labDescription.Size = New System.Drawing.Size(78, 16)
        Me.labDescription.TabIndex = 40
        Me.labDescription.Text = "Text"
        '
        'labSymbol
        '
        Me.labSymbol.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labSymbol.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labSymbol.Location = New System.Drawing.Point(205, 56)
        Me.labSymbol.Name = "labSymbol"
        Me.labSymbol.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.labSymbol.Size = New System.Drawing.Size(70, 16)
        Me.labSymbol.TabIndex = 56
        Me.labSymbol.Text = "Symbol"
        '
        'txtBText
        '
        Me.txtBText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBText.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBText.Location = New System.Drawing.Point(84, 102)
        Me.txtBText.Multiline = True
        Me.txtBText.Name = "txtBText"
        Me.txtBText.Size = New System.Drawing.Size(223, 50)
        Me.txtBText.TabIndex = 6
        '
        'txtBName
        '
        Me.txtBName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBName.Location = New System.Drawing.Point(84, 28)
        Me.txtBName.MaxLength = 60
        Me.txtBName.Name = "txtBName"
        Me.txtBName.Size = New System.Drawing.Size(223, 21)
        Me.txtBName.TabIndex = 3
        '
        'labOrder
        '
        Me.labOrder.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labOrder.Location = New System.Drawing.Point(4, 54)
        Me.labOrder.Name = "labOrder"
        Me.labOrder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labOrder.Size = New System.Drawing.Size(78, 16)
        Me.labOrder.TabIndex = 48
        Me.labOrder.Text = "Order"
        '
        'txtBDispOrder
        '
        Me.txtBDispOrder.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtBDispOrder.Location = New System.Drawing.Point(84, 52)
        Me.txtBDispOrder.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.txtBDispOrder.Name = "txtBDispOrder"
        Me.txtBDispOrder.Size = New System.Drawing.Size(52, 21)
        Me.txtBDispOrder.TabIndex = 4
        Me.txtBDispOrder.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkHide
        '
        Me.chkHide.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkHide.Location = New System.Drawing.Point(84, 4)
        Me.chkHide.Name = "chkHide"
        Me.chkHide.Size = New System.Drawing.Size(54, 21)
        Me.chkHide.TabIndex = 1
        Me.chkHide.Text = "Hide"
        Me.chkHide.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'txtInterfaceID
        '
        Me.txtInterfaceID.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtInterfaceID.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtInterfaceID.Location = New System.Drawing.Point(86, 272)
        Me.txtInterfaceID.MaxLength = 300
        Me.txtInterfaceID.Name = "txtInterfaceID"
        Me.txtInterfaceID.Size = New System.Drawing.Size(223, 21)
        Me.txtInterfaceID.TabIndex = 7
        '
        'labInterface
        '
        Me.labInterface.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.labInterface.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labInterface.Location = New System.Drawing.Point(6, 274)
        Me.labInterface.Name = "labInterface"
        Me.labInterface.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labInterface.Size = New System.Drawing.Size(78, 16)
        Me.labInterface.TabIndex = 52
        Me.labInterface.Text = "Interface ID"
        '
        'txtSymbol
        '
        Me.txtSymbol.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSymbol.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSymbol.Location = New System.Drawing.Point(277, 52)
        Me.txtSymbol.MaxLength = 3
        Me.txtSymbol.Name = "txtSymbol"
        Me.txtSymbol.Size = New System.Drawing.Size(30, 21)
        Me.txtSymbol.TabIndex = 55
        '
        'txtBID
        '
        Me.txtBID.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBID.Location = New System.Drawing.Point(6, 4)
        Me.txtBID.Name = "txtBID"
        Me.txtBID.ReadOnly = True
        Me.txtBID.Size = New System.Drawing.Size(60, 21)
        Me.txtBID.TabIndex = 46
        Me.txtBID.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtBID.Visible = False
        '
        'tabStatic
        '
        Me.tabStatic.Controls.Add(Me.panStaticImage)
        Me.tabStatic.Controls.Add(Me.Label2)
        Me.tabStatic.Controls.Add(Me.laStaticField5)
        Me.tabStatic.Controls.Add(Me.txtStaticField5)
        Me.tabStatic.Controls.Add(Me.laStaticField4)
        Me.tabStatic.Controls.Add(Me.txtStaticField4)
        Me.tabStatic.Controls.Add(Me.laStaticField3)
        Me.tabStatic.Controls.Add(Me.txtStaticField3)
        Me.tabStatic.Controls.Add(Me.laStaticField2)
        Me.tabStatic.Controls.Add(Me.txtStaticField2)
        Me.tabStatic.Controls.Add(Me.laStaticField1)
        Me.tabStatic.Controls.Add(Me.txtStaticField1)
        Me.tabStatic.Location = New System.Drawing.Point(4, 22)
        Me.tabStatic.Name = "tabStatic"
        Me.tabStatic.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tabStatic.Size = New System.Drawing.Size(315, 305)
        Me.tabStatic.TabIndex = 2
        Me.tabStatic.Text = "Static fields"
        '
        'panStaticImage
        '
        Me.panStaticImage.Controls.Add(Me.Label3)
        Me.panStaticImage.Controls.Add(Me.panStaticImagePreviev)
        Me.panStaticImage.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panStaticImage.Location = New System.Drawing.Point(0, 159)
        Me.panStaticImage.Name = "panStaticImage"
        Me.panStaticImage.Size = New System.Drawing.Size(315, 146)
        Me.panStaticImage.TabIndex = 111
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(4, 5)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(78, 16)
        Me.Label3.TabIndex = 112
        Me.Label3.Text = "Image"
        '
        'panStaticImagePreviev
        '
        Me.panStaticImagePreviev.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panStaticImagePreviev.Controls.Add(Me.picStaticImage)
        Me.panStaticImagePreviev.Controls.Add(Me.panStaticImageFunction)
        Me.panStaticImagePreviev.Location = New System.Drawing.Point(84, 0)
        Me.panStaticImagePreviev.Name = "panStaticImagePreviev"
        Me.panStaticImagePreviev.Size = New System.Drawing.Size(228, 143)
        Me.panStaticImagePreviev.TabIndex = 110
        '
        'picStaticImage
        '
        Me.picStaticImage.BackColor = System.Drawing.SystemColors.ControlDark
        Me.picStaticImage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picStaticImage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picStaticImage.Location = New System.Drawing.Point(0, 0)
        Me.picStaticImage.Margin = New System.Windows.Forms.Padding(2)
        Me.picStaticImage.Name = "picStaticImage"
        Me.picStaticImage.Size = New System.Drawing.Size(228, 121)
        Me.picStaticImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picStaticImage.TabIndex = 117
        Me.picStaticImage.TabStop = False
        '
        'panStaticImageFunction
        '
        Me.panStaticImageFunction.Controls.Add(Me.btnStaticImageRemove)
        Me.panStaticImageFunction.Controls.Add(Me.btnStaticImageLoad)
        Me.panStaticImageFunction.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panStaticImageFunction.Location = New System.Drawing.Point(0, 121)
        Me.panStaticImageFunction.Margin = New System.Windows.Forms.Padding(2)
        Me.panStaticImageFunction.Name = "panStaticImageFunction"
        Me.panStaticImageFunction.Size = New System.Drawing.Size(228, 22)
        Me.panStaticImageFunction.TabIndex = 9
        '
        'btnStaticImageRemove
        '
        Me.btnStaticImageRemove.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnStaticImageRemove.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnStaticImageRemove.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStaticImageRemove.Location = New System.Drawing.Point(0, 0)
        Me.btnStaticImageRemove.Margin = New System.Windows.Forms.Padding(2)
        Me.btnStaticImageRemove.Name = "btnStaticImageRemove"
        Me.btnStaticImageRemove.Size = New System.Drawing.Size(60, 22)
        Me.btnStaticImageRemove.TabIndex = 2
        Me.btnStaticImageRemove.Text = "Remove"
        '
        'btnStaticImageLoad
        '
        Me.btnStaticImageLoad.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnStaticImageLoad.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnStaticImageLoad.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStaticImageLoad.Location = New System.Drawing.Point(168, 0)
        Me.btnStaticImageLoad.Margin = New System.Windows.Forms.Padding(2)
        Me.btnStaticImageLoad.Name = "btnStaticImageLoad"
        Me.btnStaticImageLoad.Size = New System.Drawing.Size(60, 22)
        Me.btnStaticImageLoad.TabIndex = 1
        Me.btnStaticImageLoad.Text = "Load"
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(4, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(299, 16)
        Me.Label2.TabIndex = 48
        Me.Label2.Text = "Static text fields are only visible on default screens"
        '
        'laStaticField5
        '
        Me.laStaticField5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.laStaticField5.Location = New System.Drawing.Point(4, 134)
        Me.laStaticField5.Name = "laStaticField5"
        Me.laStaticField5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.laStaticField5.Size = New System.Drawing.Size(78, 16)
        Me.laStaticField5.TabIndex = 47
        Me.laStaticField5.Text = "5. Text"
        '
        'txtStaticField5
        '
        Me.txtStaticField5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtStaticField5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStaticField5.Location = New System.Drawing.Point(84, 132)
        Me.txtStaticField5.MaxLength = 200
        Me.txtStaticField5.Name = "txtStaticField5"
        Me.txtStaticField5.Size = New System.Drawing.Size(228, 21)
        Me.txtStaticField5.TabIndex = 46
        '
        'laStaticField4
        '
        Me.laStaticField4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.laStaticField4.Location = New System.Drawing.Point(4, 110)
        Me.laStaticField4.Name = "laStaticField4"
        Me.laStaticField4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.laStaticField4.Size = New System.Drawing.Size(78, 16)
        Me.laStaticField4.TabIndex = 45
        Me.laStaticField4.Text = "4. Text"
        '
        'txtStaticField4
        '
        Me.txtStaticField4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtStaticField4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStaticField4.Location = New System.Drawing.Point(84, 108)
        Me.txtStaticField4.MaxLength = 200
        Me.txtStaticField4.Name = "txtStaticField4"
        Me.txtStaticField4.Size = New System.Drawing.Size(228, 21)
        Me.txtStaticField4.TabIndex = 44
        '
        'laStaticField3
        '
        Me.laStaticField3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.laStaticField3.Location = New System.Drawing.Point(4, 86)
        Me.laStaticField3.Name = "laStaticField3"
        Me.laStaticField3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.laStaticField3.Size = New System.Drawing.Size(78, 16)
        Me.laStaticField3.TabIndex = 43
        Me.laStaticField3.Text = "3. Text"
        '
        'txtStaticField3
        '
        Me.txtStaticField3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtStaticField3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStaticField3.Location = New System.Drawing.Point(84, 84)
        Me.txtStaticField3.MaxLength = 200
        Me.txtStaticField3.Name = "txtStaticField3"
        Me.txtStaticField3.Size = New System.Drawing.Size(228, 21)
        Me.txtStaticField3.TabIndex = 42
        '
        'laStaticField2
        '
        Me.laStaticField2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.laStaticField2.Location = New System.Drawing.Point(4, 62)
        Me.laStaticField2.Name = "laStaticField2"
        Me.laStaticField2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.laStaticField2.Size = New System.Drawing.Size(78, 16)
        Me.laStaticField2.TabIndex = 41
        Me.laStaticField2.Text = "2. Text"
        '
        'txtStaticField2
        '
        Me.txtStaticField2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtStaticField2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStaticField2.Location = New System.Drawing.Point(84, 60)
        Me.txtStaticField2.MaxLength = 200
        Me.txtStaticField2.Name = "txtStaticField2"
        Me.txtStaticField2.Size = New System.Drawing.Size(228, 21)
        Me.txtStaticField2.TabIndex = 40
        '
        'laStaticField1
        '
        Me.laStaticField1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.laStaticField1.Location = New System.Drawing.Point(4, 38)
        Me.laStaticField1.Name = "laStaticField1"
        Me.laStaticField1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.laStaticField1.Size = New System.Drawing.Size(78, 16)
        Me.laStaticField1.TabIndex = 39
        Me.laStaticField1.Text = "1. Text"
        '
        'txtStaticField1
        '
        Me.txtStaticField1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtStaticField1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStaticField1.Location = New System.Drawing.Point(84, 36)
        Me.txtStaticField1.MaxLength = 200
        Me.txtStaticField1.Name = "txtStaticField1"
        Me.txtStaticField1.Size = New System.Drawing.Size(228, 21)
        Me.txtStaticField1.TabIndex = 38
        '
        'tabAttributs
        '
        Me.tabAttributs.Controls.Add(Me.Label1)
        Me.tabAttributs.Controls.Add(Me.txtSize)
        Me.tabAttributs.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabAttributs.Location = New System.Drawing.Point(4, 22)
        Me.tabAttributs.Name = "tabAttributs"
        Me.tabAttributs.Size = New System.Drawing.Size(315, 305)
        Me.tabAttributs.TabIndex = 1
        Me.tabAttributs.Text = "Attributs"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(70, 16)
        Me.Label1.TabIndex = 60
        Me.Label1.Text = "Size"
        '
        'txtSize
        '
        Me.txtSize.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSize.Location = New System.Drawing.Point(84, 6)
        Me.txtSize.MaxLength = 3
        Me.txtSize.Name = "txtSize"
        Me.txtSize.Size = New System.Drawing.Size(30, 21)
        Me.txtSize.TabIndex = 59
        '
        'lsvRooms
        '
        Me.lsvRooms.AllowColumnReorder = True
        Me.lsvRooms.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ID, Me.RoomName, Me.Template})
        Me.lsvRooms.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lsvRooms.FullRowSelect = True
        Me.lsvRooms.Location = New System.Drawing.Point(0, 23)
        Me.lsvRooms.Name = "lsvRooms"
        Me.lsvRooms.Size = New System.Drawing.Size(267, 312)
        Me.lsvRooms.TabIndex = 44
        Me.lsvRooms.UseCompatibleStateImageBehavior = False
        Me.lsvRooms.View = System.Windows.Forms.View.Details
        '
        'ID
        '
        Me.ID.Text = "ID"
        Me.ID.Width = 0
        '
        'RoomName
        '
        Me.RoomName.Text = "Name"
        Me.RoomName.Width = 120
        '
        'Template
        '
        Me.Template.Text = "Template"
        Me.Template.Width = 120
        '
        'labHeader
        '
        Me.labHeader.BackColor = System.Drawing.Color.LightSteelBlue
        Me.labHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.labHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labHeader.ForeColor = System.Drawing.Color.MidnightBlue
        Me.labHeader.Location = New System.Drawing.Point(0, 0)
        Me.labHeader.Name = "labHeader"
        Me.labHeader.Size = New System.Drawing.Size(267, 23)
        Me.labHeader.TabIndex = 43
        Me.labHeader.Text = "Click a room to edit"
        Me.labHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter1.Location = New System.Drawing.Point(265, 23)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(2, 312)
        Me.Splitter1.TabIndex = 45
        Me.Splitter1.TabStop = False
        '
        'frmRoomSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(594, 367)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.lsvRooms)
        Me.Controls.Add(Me.labHeader)
        Me.Controls.Add(Me.panRoom)
        Me.Controls.Add(Me.panAction)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRoomSetup"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Room Setup"
        Me.panAction.ResumeLayout(False)
        Me.panRoom.ResumeLayout(False)
        Me.tbcRoom.ResumeLayout(False)
        Me.tabRoom.ResumeLayout(False)
        Me.tabRoom.PerformLayout()
        CType(Me.txtBDispOrder, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabStatic.ResumeLayout(False)
        Me.tabStatic.PerformLayout()
        Me.panStaticImage.ResumeLayout(False)
        Me.panStaticImagePreviev.ResumeLayout(False)
        CType(Me.picStaticImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panStaticImageFunction.ResumeLayout(False)
        Me.tabAttributs.ResumeLayout(False)
        Me.tabAttributs.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents ID As System.Windows.Forms.ColumnHeader
    Friend WithEvents RoomName As System.Windows.Forms.ColumnHeader
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents panRoom As System.Windows.Forms.Panel
    Friend WithEvents labOrder As System.Windows.Forms.Label
    Friend WithEvents txtBName As System.Windows.Forms.TextBox
    Friend WithEvents labDescription As System.Windows.Forms.Label
    Friend WithEvents labName As System.Windows.Forms.Label
    Friend WithEvents lsvRooms As System.Windows.Forms.ListView
    Friend WithEvents txtBID As System.Windows.Forms.TextBox
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents txtBText As System.Windows.Forms.TextBox
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents txtInterfaceID As System.Windows.Forms.TextBox
    Friend WithEvents labInterface As System.Windows.Forms.Label
    Friend WithEvents txtBDispOrder As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkHide As System.Windows.Forms.CheckBox
    Friend WithEvents cboSelectTemplate As System.Windows.Forms.ComboBox
    Friend WithEvents labSelectRoom As System.Windows.Forms.Label
    Friend WithEvents Template As System.Windows.Forms.ColumnHeader
    Friend WithEvents labHeader As System.Windows.Forms.Label
    Friend WithEvents panAction As System.Windows.Forms.Panel
    Friend WithEvents chkMultiOccupancy As System.Windows.Forms.CheckBox
    Friend WithEvents txtSymbol As System.Windows.Forms.TextBox
    Friend WithEvents labSymbol As System.Windows.Forms.Label
    Friend WithEvents tbcRoom As System.Windows.Forms.TabControl
    Friend WithEvents tabRoom As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtSize As System.Windows.Forms.TextBox
    Friend WithEvents tabAttributs As System.Windows.Forms.TabPage
    Friend WithEvents tabStatic As System.Windows.Forms.TabPage
    Friend WithEvents txtStaticField1 As System.Windows.Forms.TextBox
    Friend WithEvents laStaticField5 As System.Windows.Forms.Label
    Friend WithEvents txtStaticField5 As System.Windows.Forms.TextBox
    Friend WithEvents laStaticField4 As System.Windows.Forms.Label
    Friend WithEvents txtStaticField4 As System.Windows.Forms.TextBox
    Friend WithEvents laStaticField3 As System.Windows.Forms.Label
    Friend WithEvents txtStaticField3 As System.Windows.Forms.TextBox
    Friend WithEvents laStaticField2 As System.Windows.Forms.Label
    Friend WithEvents txtStaticField2 As System.Windows.Forms.TextBox
    Friend WithEvents laStaticField1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents panStaticImage As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents panStaticImagePreviev As System.Windows.Forms.Panel
    Friend WithEvents picStaticImage As System.Windows.Forms.PictureBox
    Friend WithEvents panStaticImageFunction As System.Windows.Forms.Panel
    Friend WithEvents btnStaticImageRemove As System.Windows.Forms.Button
    Friend WithEvents btnStaticImageLoad As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
End Class
