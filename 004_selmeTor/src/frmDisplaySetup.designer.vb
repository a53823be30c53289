Partial Class frmDisplaySetup
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDisplaySetup))
        Me.panButtons = New System.Windows.Forms.Panel
        Me.btnRefresh = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnCopy = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnNew = New System.Windows.Forms.Button
        Me.panRight = New System.Windows.Forms.Panel
        Me.panDescription = New System.Windows.Forms.Panel
        Me.txtBText = New System.Windows.Forms.TextBox
        Me.labDescription = New System.Windows.Forms.Label
        Me.panDefaults = New System.Windows.Forms.Panel
        Me.chkDefaultScreen = New System.Windows.Forms.CheckBox
        Me.cboDefaultScreen = New System.Windows.Forms.ComboBox
        Me.labDefaultScreen = New System.Windows.Forms.Label
        Me.panDisplayRooms = New System.Windows.Forms.Panel
        Me.chkShowAllRooms = New System.Windows.Forms.CheckBox
        Me.chkSelectAllRooms = New System.Windows.Forms.CheckBox
        Me.flxRooms = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.labRooms = New System.Windows.Forms.Label
        Me.panDisplayGroups = New System.Windows.Forms.Panel
        Me.flxGroups = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.labGroup = New System.Windows.Forms.Label
        Me.panDisplay = New System.Windows.Forms.Panel
        Me.panScreenSize = New System.Windows.Forms.Panel
        Me.txtResHorizontal = New System.Windows.Forms.TextBox
        Me.labRotate = New System.Windows.Forms.Label
        Me.labResolutonRemark = New System.Windows.Forms.Label
        Me.labResolution = New System.Windows.Forms.Label
        Me.labX = New System.Windows.Forms.Label
        Me.txtResVertical = New System.Windows.Forms.TextBox
        Me.cboRotate = New System.Windows.Forms.ComboBox
        Me.panTemplate = New System.Windows.Forms.Panel
        Me.labSelectTemplate = New System.Windows.Forms.Label
        Me.cboSelectTemplate = New System.Windows.Forms.ComboBox
        Me.panWriteFile = New System.Windows.Forms.Panel
        Me.txtVirtualID = New System.Windows.Forms.TextBox
        Me.labHTMLreloadSeconds = New System.Windows.Forms.Label
        Me.labHTMLreload = New System.Windows.Forms.Label
        Me.txtHTMLReload = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.chkExportPath = New System.Windows.Forms.CheckBox
        Me.txtExportPath = New System.Windows.Forms.TextBox
        Me.labID = New System.Windows.Forms.Label
        Me.panCredentials = New System.Windows.Forms.Panel
        Me.txtBPass = New System.Windows.Forms.TextBox
        Me.labLogin = New System.Windows.Forms.Label
        Me.txtBLogin = New System.Windows.Forms.TextBox
        Me.labPassword = New System.Windows.Forms.Label
        Me.panDisplayAccess = New System.Windows.Forms.Panel
        Me.panMoDiConfiguration = New System.Windows.Forms.Panel
        Me.btnBatteryLow = New System.Windows.Forms.Button
        Me.txtMoDiConfigurationStatus = New System.Windows.Forms.TextBox
        Me.btnReplaceMoDi = New System.Windows.Forms.Button
        Me.btnRemoveMoDi = New System.Windows.Forms.Button
        Me.btnAddMoDi = New System.Windows.Forms.Button
        Me.txtBIPAdd = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.panDisplayType = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.LabStatusLED = New System.Windows.Forms.Label
        Me.chkEnableStatusLED = New System.Windows.Forms.CheckBox
        Me.cboTerminalType = New System.Windows.Forms.ComboBox
        Me.labSelectType = New System.Windows.Forms.Label
        Me.chkInfoText = New System.Windows.Forms.CheckBox
        Me.panConnector = New System.Windows.Forms.Panel
        Me.cboConnectors = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.panBasic = New System.Windows.Forms.Panel
        Me.btnCopyDeviceName = New System.Windows.Forms.Button
        Me.labSelectRoom = New System.Windows.Forms.Label
        Me.cboSelectRoom = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.cboProtocol = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtBID = New System.Windows.Forms.TextBox
        Me.labSubDisplay = New System.Windows.Forms.Label
        Me.cboSelectTerminal = New System.Windows.Forms.ComboBox
        Me.chkSubDisplay = New System.Windows.Forms.CheckBox
        Me.labName = New System.Windows.Forms.Label
        Me.txtBName = New System.Windows.Forms.TextBox
        Me.labHeader = New System.Windows.Forms.Label
        Me.panDisplayList = New System.Windows.Forms.Panel
        Me.lsvDisplays = New System.Windows.Forms.ListView
        Me.ID = New System.Windows.Forms.ColumnHeader
        Me.Display = New System.Windows.Forms.ColumnHeader
        Me.Room = New System.Windows.Forms.ColumnHeader
        Me.TProtocol = New System.Windows.Forms.ColumnHeader
        Me.IPAddress = New System.Windows.Forms.ColumnHeader
        Me.Status = New System.Windows.Forms.ColumnHeader
        Me.panButtons.SuspendLayout()
        Me.panRight.SuspendLayout()
        Me.panDescription.SuspendLayout()
        Me.panDefaults.SuspendLayout()
        Me.panDisplayRooms.SuspendLayout()
        CType(Me.flxRooms, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panDisplayGroups.SuspendLayout()
        CType(Me.flxGroups, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panDisplay.SuspendLayout()
        Me.panScreenSize.SuspendLayout()
        Me.panTemplate.SuspendLayout()
        Me.panWriteFile.SuspendLayout()
        Me.panCredentials.SuspendLayout()
        Me.panDisplayAccess.SuspendLayout()
        Me.panMoDiConfiguration.SuspendLayout()
        Me.panDisplayType.SuspendLayout()
        Me.panConnector.SuspendLayout()
        Me.panBasic.SuspendLayout()
        Me.panDisplayList.SuspendLayout()
        Me.SuspendLayout()
        '
        'panButtons
        '
        Me.panButtons.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panButtons.Controls.Add(Me.btnRefresh)
        Me.panButtons.Controls.Add(Me.btnDelete)
        Me.panButtons.Controls.Add(Me.btnCopy)
        Me.panButtons.Controls.Add(Me.btnClose)
        Me.panButtons.Controls.Add(Me.btnSave)
        Me.panButtons.Controls.Add(Me.btnNew)
        Me.panButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panButtons.Location = New System.Drawing.Point(0, 817)
        Me.panButtons.Name = "panButtons"
        Me.panButtons.Size = New System.Drawing.Size(977, 33)
        Me.panButtons.TabIndex = 37
        '
        'btnRefresh
        '
        Me.btnRefresh.AccessibleDescription = "Refresh Button"
        Me.btnRefresh.AccessibleName = "Refresh Button"
        Me.btnRefresh.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnRefresh.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRefresh.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnRefresh.Location = New System.Drawing.Point(255, 0)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(85, 29)
        Me.btnRefresh.TabIndex = 3
        Me.btnRefresh.Text = "&Refresh"
        '
        'btnDelete
        '
        Me.btnDelete.AccessibleDescription = "Delete Button"
        Me.btnDelete.AccessibleName = "Delete Button"
        Me.btnDelete.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnDelete.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnDelete.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDelete.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnDelete.Location = New System.Drawing.Point(170, 0)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(85, 29)
        Me.btnDelete.TabIndex = 2
        Me.btnDelete.Text = "&Delete"
        '
        'btnCopy
        '
        Me.btnCopy.AccessibleDescription = "Copy Button"
        Me.btnCopy.AccessibleName = "Copy Button"
        Me.btnCopy.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnCopy.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnCopy.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCopy.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCopy.Location = New System.Drawing.Point(85, 0)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(85, 29)
        Me.btnCopy.TabIndex = 6
        Me.btnCopy.Text = "&Copy"
        '
        'btnClose
        '
        Me.btnClose.AccessibleDescription = "Close Button"
        Me.btnClose.AccessibleName = "Close Button"
        Me.btnClose.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnClose.Location = New System.Drawing.Point(803, 0)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(85, 29)
        Me.btnClose.TabIndex = 4
        Me.btnClose.Text = "Clos&e"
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
        Me.btnSave.Location = New System.Drawing.Point(888, 0)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(85, 29)
        Me.btnSave.TabIndex = 0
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
        Me.btnNew.Size = New System.Drawing.Size(85, 29)
        Me.btnNew.TabIndex = 1
        Me.btnNew.Text = "&New"
        '
        'panRight
        '
        Me.panRight.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panRight.Controls.Add(Me.panDescription)
        Me.panRight.Controls.Add(Me.panDefaults)
        Me.panRight.Controls.Add(Me.panDisplayRooms)
        Me.panRight.Controls.Add(Me.panDisplayGroups)
        Me.panRight.Controls.Add(Me.panDisplay)
        Me.panRight.Controls.Add(Me.panTemplate)
        Me.panRight.Controls.Add(Me.panWriteFile)
        Me.panRight.Controls.Add(Me.panCredentials)
        Me.panRight.Controls.Add(Me.panDisplayAccess)
        Me.panRight.Controls.Add(Me.panDisplayType)
        Me.panRight.Controls.Add(Me.panConnector)
        Me.panRight.Controls.Add(Me.panBasic)
        Me.panRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.panRight.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.panRight.Location = New System.Drawing.Point(472, 0)
        Me.panRight.Name = "panRight"
        Me.panRight.Size = New System.Drawing.Size(505, 817)
        Me.panRight.TabIndex = 1
        '
        'panDescription
        '
        Me.panDescription.Controls.Add(Me.txtBText)
        Me.panDescription.Controls.Add(Me.labDescription)
        Me.panDescription.Dock = System.Windows.Forms.DockStyle.Top
        Me.panDescription.Location = New System.Drawing.Point(0, 709)
        Me.panDescription.Name = "panDescription"
        Me.panDescription.Size = New System.Drawing.Size(501, 51)
        Me.panDescription.TabIndex = 8
        '
        'txtBText
        '
        Me.txtBText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBText.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBText.Location = New System.Drawing.Point(123, 4)
        Me.txtBText.Multiline = True
        Me.txtBText.Name = "txtBText"
        Me.txtBText.Size = New System.Drawing.Size(370, 43)
        Me.txtBText.TabIndex = 1
        '
        'labDescription
        '
        Me.labDescription.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labDescription.Location = New System.Drawing.Point(8, 4)
        Me.labDescription.Name = "labDescription"
        Me.labDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labDescription.Size = New System.Drawing.Size(110, 19)
        Me.labDescription.TabIndex = 14
        Me.labDescription.Text = "Description"
        Me.labDescription.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panDefaults
        '
        Me.panDefaults.Controls.Add(Me.chkDefaultScreen)
        Me.panDefaults.Controls.Add(Me.cboDefaultScreen)
        Me.panDefaults.Controls.Add(Me.labDefaultScreen)
        Me.panDefaults.Dock = System.Windows.Forms.DockStyle.Top
        Me.panDefaults.Location = New System.Drawing.Point(0, 657)
        Me.panDefaults.Name = "panDefaults"
        Me.panDefaults.Size = New System.Drawing.Size(501, 52)
        Me.panDefaults.TabIndex = 9
        '
        'chkDefaultScreen
        '
        Me.chkDefaultScreen.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDefaultScreen.Location = New System.Drawing.Point(123, 4)
        Me.chkDefaultScreen.Name = "chkDefaultScreen"
        Me.chkDefaultScreen.Size = New System.Drawing.Size(174, 19)
        Me.chkDefaultScreen.TabIndex = 1
        Me.chkDefaultScreen.Text = "Use default screen"
        '
        'cboDefaultScreen
        '
        Me.cboDefaultScreen.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboDefaultScreen.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDefaultScreen.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cboDefaultScreen.Location = New System.Drawing.Point(123, 27)
        Me.cboDefaultScreen.Name = "cboDefaultScreen"
        Me.cboDefaultScreen.Size = New System.Drawing.Size(370, 21)
        Me.cboDefaultScreen.TabIndex = 2
        '
        'labDefaultScreen
        '
        Me.labDefaultScreen.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labDefaultScreen.Location = New System.Drawing.Point(8, 27)
        Me.labDefaultScreen.Name = "labDefaultScreen"
        Me.labDefaultScreen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labDefaultScreen.Size = New System.Drawing.Size(110, 19)
        Me.labDefaultScreen.TabIndex = 32
        Me.labDefaultScreen.Text = "Default screen"
        Me.labDefaultScreen.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panDisplayRooms
        '
        Me.panDisplayRooms.Controls.Add(Me.chkShowAllRooms)
        Me.panDisplayRooms.Controls.Add(Me.chkSelectAllRooms)
        Me.panDisplayRooms.Controls.Add(Me.flxRooms)
        Me.panDisplayRooms.Controls.Add(Me.labRooms)
        Me.panDisplayRooms.Dock = System.Windows.Forms.DockStyle.Top
        Me.panDisplayRooms.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.panDisplayRooms.Location = New System.Drawing.Point(0, 482)
        Me.panDisplayRooms.Name = "panDisplayRooms"
        Me.panDisplayRooms.Size = New System.Drawing.Size(501, 175)
        Me.panDisplayRooms.TabIndex = 7
        '
        'chkShowAllRooms
        '
        Me.chkShowAllRooms.Location = New System.Drawing.Point(123, 4)
        Me.chkShowAllRooms.Name = "chkShowAllRooms"
        Me.chkShowAllRooms.Size = New System.Drawing.Size(356, 19)
        Me.chkShowAllRooms.TabIndex = 18
        Me.chkShowAllRooms.Text = "Show vacant rooms"
        '
        'chkSelectAllRooms
        '
        Me.chkSelectAllRooms.Location = New System.Drawing.Point(123, 158)
        Me.chkSelectAllRooms.Name = "chkSelectAllRooms"
        Me.chkSelectAllRooms.Size = New System.Drawing.Size(356, 19)
        Me.chkSelectAllRooms.TabIndex = 2
        Me.chkSelectAllRooms.Text = "Select all"
        '
        'flxRooms
        '
        Me.flxRooms.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flxRooms.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.flxRooms.Location = New System.Drawing.Point(123, 27)
        Me.flxRooms.Name = "flxRooms"
        Me.flxRooms.Rows.DefaultSize = 20
        Me.flxRooms.Size = New System.Drawing.Size(370, 133)
        Me.flxRooms.StyleInfo = resources.GetString("flxRooms.StyleInfo")
        Me.flxRooms.TabIndex = 1
        '
        'labRooms
        '
        Me.labRooms.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labRooms.Location = New System.Drawing.Point(28, 31)
        Me.labRooms.Name = "labRooms"
        Me.labRooms.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.labRooms.Size = New System.Drawing.Size(90, 39)
        Me.labRooms.TabIndex = 17
        Me.labRooms.Text = "Display rooms"
        '
        'panDisplayGroups
        '
        Me.panDisplayGroups.Controls.Add(Me.flxGroups)
        Me.panDisplayGroups.Controls.Add(Me.labGroup)
        Me.panDisplayGroups.Dock = System.Windows.Forms.DockStyle.Top
        Me.panDisplayGroups.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.panDisplayGroups.Location = New System.Drawing.Point(0, 341)
        Me.panDisplayGroups.Name = "panDisplayGroups"
        Me.panDisplayGroups.Size = New System.Drawing.Size(501, 141)
        Me.panDisplayGroups.TabIndex = 8
        '
        'flxGroups
        '
        Me.flxGroups.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flxGroups.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.flxGroups.Location = New System.Drawing.Point(123, 4)
        Me.flxGroups.Name = "flxGroups"
        Me.flxGroups.Rows.DefaultSize = 20
        Me.flxGroups.Size = New System.Drawing.Size(370, 134)
        Me.flxGroups.StyleInfo = resources.GetString("flxGroups.StyleInfo")
        Me.flxGroups.TabIndex = 1
        '
        'labGroup
        '
        Me.labGroup.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labGroup.Location = New System.Drawing.Point(28, 7)
        Me.labGroup.Name = "labGroup"
        Me.labGroup.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.labGroup.Size = New System.Drawing.Size(90, 39)
        Me.labGroup.TabIndex = 17
        Me.labGroup.Text = "Display groups"
        '
        'panDisplay
        '
        Me.panDisplay.BackColor = System.Drawing.SystemColors.Control
        Me.panDisplay.Controls.Add(Me.panScreenSize)
        Me.panDisplay.Dock = System.Windows.Forms.DockStyle.Top
        Me.panDisplay.Location = New System.Drawing.Point(0, 312)
        Me.panDisplay.Name = "panDisplay"
        Me.panDisplay.Size = New System.Drawing.Size(501, 29)
        Me.panDisplay.TabIndex = 2
        '
        'panScreenSize
        '
        Me.panScreenSize.Controls.Add(Me.txtResHorizontal)
        Me.panScreenSize.Controls.Add(Me.labRotate)
        Me.panScreenSize.Controls.Add(Me.labResolutonRemark)
        Me.panScreenSize.Controls.Add(Me.labResolution)
        Me.panScreenSize.Controls.Add(Me.labX)
        Me.panScreenSize.Controls.Add(Me.txtResVertical)
        Me.panScreenSize.Controls.Add(Me.cboRotate)
        Me.panScreenSize.Dock = System.Windows.Forms.DockStyle.Top
        Me.panScreenSize.Location = New System.Drawing.Point(0, 0)
        Me.panScreenSize.Name = "panScreenSize"
        Me.panScreenSize.Size = New System.Drawing.Size(501, 27)
        Me.panScreenSize.TabIndex = 5
        '
        'txtResHorizontal
        '
        Me.txtResHorizontal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResHorizontal.Location = New System.Drawing.Point(123, 4)
        Me.txtResHorizontal.MaxLength = 4
        Me.txtResHorizontal.Name = "txtResHorizontal"
        Me.txtResHorizontal.Size = New System.Drawing.Size(53, 21)
        Me.txtResHorizontal.TabIndex = 5
        Me.txtResHorizontal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'labRotate
        '
        Me.labRotate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labRotate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labRotate.Location = New System.Drawing.Point(351, 3)
        Me.labRotate.Name = "labRotate"
        Me.labRotate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labRotate.Size = New System.Drawing.Size(59, 21)
        Me.labRotate.TabIndex = 22
        Me.labRotate.Text = "Rotate"
        Me.labRotate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'labResolutonRemark
        '
        Me.labResolutonRemark.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labResolutonRemark.Location = New System.Drawing.Point(252, 4)
        Me.labResolutonRemark.Name = "labResolutonRemark"
        Me.labResolutonRemark.Size = New System.Drawing.Size(28, 21)
        Me.labResolutonRemark.TabIndex = 35
        Me.labResolutonRemark.Text = "px"
        Me.labResolutonRemark.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'labResolution
        '
        Me.labResolution.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labResolution.Location = New System.Drawing.Point(8, 4)
        Me.labResolution.Name = "labResolution"
        Me.labResolution.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labResolution.Size = New System.Drawing.Size(110, 21)
        Me.labResolution.TabIndex = 32
        Me.labResolution.Text = "Resolution"
        Me.labResolution.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'labX
        '
        Me.labX.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labX.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.labX.Location = New System.Drawing.Point(178, 4)
        Me.labX.Name = "labX"
        Me.labX.Size = New System.Drawing.Size(14, 21)
        Me.labX.TabIndex = 34
        Me.labX.Text = "x"
        Me.labX.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtResVertical
        '
        Me.txtResVertical.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResVertical.Location = New System.Drawing.Point(193, 4)
        Me.txtResVertical.MaxLength = 4
        Me.txtResVertical.Name = "txtResVertical"
        Me.txtResVertical.Size = New System.Drawing.Size(53, 21)
        Me.txtResVertical.TabIndex = 6
        Me.txtResVertical.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cboRotate
        '
        Me.cboRotate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboRotate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRotate.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cboRotate.Location = New System.Drawing.Point(416, 4)
        Me.cboRotate.Name = "cboRotate"
        Me.cboRotate.Size = New System.Drawing.Size(77, 21)
        Me.cboRotate.TabIndex = 7
        '
        'panTemplate
        '
        Me.panTemplate.Controls.Add(Me.labSelectTemplate)
        Me.panTemplate.Controls.Add(Me.cboSelectTemplate)
        Me.panTemplate.Dock = System.Windows.Forms.DockStyle.Top
        Me.panTemplate.Location = New System.Drawing.Point(0, 284)
        Me.panTemplate.Name = "panTemplate"
        Me.panTemplate.Size = New System.Drawing.Size(501, 28)
        Me.panTemplate.TabIndex = 6
        '
        'labSelectTemplate
        '
        Me.labSelectTemplate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labSelectTemplate.Location = New System.Drawing.Point(8, 4)
        Me.labSelectTemplate.Name = "labSelectTemplate"
        Me.labSelectTemplate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labSelectTemplate.Size = New System.Drawing.Size(110, 20)
        Me.labSelectTemplate.TabIndex = 30
        Me.labSelectTemplate.Text = "Template"
        Me.labSelectTemplate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboSelectTemplate
        '
        Me.cboSelectTemplate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboSelectTemplate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSelectTemplate.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cboSelectTemplate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboSelectTemplate.Location = New System.Drawing.Point(123, 4)
        Me.cboSelectTemplate.Name = "cboSelectTemplate"
        Me.cboSelectTemplate.Size = New System.Drawing.Size(370, 21)
        Me.cboSelectTemplate.TabIndex = 1
        '
        'panWriteFile
        '
        Me.panWriteFile.Controls.Add(Me.txtVirtualID)
        Me.panWriteFile.Controls.Add(Me.labHTMLreloadSeconds)
        Me.panWriteFile.Controls.Add(Me.labHTMLreload)
        Me.panWriteFile.Controls.Add(Me.txtHTMLReload)
        Me.panWriteFile.Controls.Add(Me.Label5)
        Me.panWriteFile.Controls.Add(Me.chkExportPath)
        Me.panWriteFile.Controls.Add(Me.txtExportPath)
        Me.panWriteFile.Controls.Add(Me.labID)
        Me.panWriteFile.Dock = System.Windows.Forms.DockStyle.Top
        Me.panWriteFile.Location = New System.Drawing.Point(0, 233)
        Me.panWriteFile.Name = "panWriteFile"
        Me.panWriteFile.Size = New System.Drawing.Size(501, 51)
        Me.panWriteFile.TabIndex = 10
        '
        'txtVirtualID
        '
        Me.txtVirtualID.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtVirtualID.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtVirtualID.Location = New System.Drawing.Point(363, 26)
        Me.txtVirtualID.MaxLength = 20
        Me.txtVirtualID.Name = "txtVirtualID"
        Me.txtVirtualID.Size = New System.Drawing.Size(130, 21)
        Me.txtVirtualID.TabIndex = 45
        '
        'labHTMLreloadSeconds
        '
        Me.labHTMLreloadSeconds.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labHTMLreloadSeconds.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labHTMLreloadSeconds.Location = New System.Drawing.Point(161, 26)
        Me.labHTMLreloadSeconds.Name = "labHTMLreloadSeconds"
        Me.labHTMLreloadSeconds.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labHTMLreloadSeconds.Size = New System.Drawing.Size(66, 21)
        Me.labHTMLreloadSeconds.TabIndex = 45
        Me.labHTMLreloadSeconds.Text = "seconds"
        Me.labHTMLreloadSeconds.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'labHTMLreload
        '
        Me.labHTMLreload.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labHTMLreload.Location = New System.Drawing.Point(8, 27)
        Me.labHTMLreload.Name = "labHTMLreload"
        Me.labHTMLreload.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labHTMLreload.Size = New System.Drawing.Size(107, 21)
        Me.labHTMLreload.TabIndex = 44
        Me.labHTMLreload.Text = "HTML reload interval"
        Me.labHTMLreload.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtHTMLReload
        '
        Me.txtHTMLReload.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtHTMLReload.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtHTMLReload.Location = New System.Drawing.Point(123, 27)
        Me.txtHTMLReload.MaxLength = 4
        Me.txtHTMLReload.Name = "txtHTMLReload"
        Me.txtHTMLReload.Size = New System.Drawing.Size(32, 21)
        Me.txtHTMLReload.TabIndex = 43
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(8, 4)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(107, 21)
        Me.Label5.TabIndex = 42
        Me.Label5.Text = "Content path"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkExportPath
        '
        Me.chkExportPath.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkExportPath.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkExportPath.Location = New System.Drawing.Point(366, 4)
        Me.chkExportPath.Name = "chkExportPath"
        Me.chkExportPath.Size = New System.Drawing.Size(127, 21)
        Me.chkExportPath.TabIndex = 3
        Me.chkExportPath.Text = "Use default path"
        '
        'txtExportPath
        '
        Me.txtExportPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtExportPath.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtExportPath.Location = New System.Drawing.Point(123, 4)
        Me.txtExportPath.MaxLength = 255
        Me.txtExportPath.Name = "txtExportPath"
        Me.txtExportPath.Size = New System.Drawing.Size(231, 21)
        Me.txtExportPath.TabIndex = 4
        '
        'labID
        '
        Me.labID.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labID.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labID.Location = New System.Drawing.Point(252, 26)
        Me.labID.Name = "labID"
        Me.labID.Size = New System.Drawing.Size(108, 21)
        Me.labID.TabIndex = 11
        Me.labID.Text = "Virtual ID (Directory)"
        Me.labID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.labID.Visible = False
        '
        'panCredentials
        '
        Me.panCredentials.Controls.Add(Me.txtBPass)
        Me.panCredentials.Controls.Add(Me.labLogin)
        Me.panCredentials.Controls.Add(Me.txtBLogin)
        Me.panCredentials.Controls.Add(Me.labPassword)
        Me.panCredentials.Dock = System.Windows.Forms.DockStyle.Top
        Me.panCredentials.Location = New System.Drawing.Point(0, 181)
        Me.panCredentials.Name = "panCredentials"
        Me.panCredentials.Size = New System.Drawing.Size(501, 52)
        Me.panCredentials.TabIndex = 14
        '
        'txtBPass
        '
        Me.txtBPass.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBPass.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBPass.Location = New System.Drawing.Point(123, 27)
        Me.txtBPass.MaxLength = 30
        Me.txtBPass.Name = "txtBPass"
        Me.txtBPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtBPass.Size = New System.Drawing.Size(370, 21)
        Me.txtBPass.TabIndex = 3
        '
        'labLogin
        '
        Me.labLogin.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labLogin.Location = New System.Drawing.Point(8, 4)
        Me.labLogin.Name = "labLogin"
        Me.labLogin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labLogin.Size = New System.Drawing.Size(90, 21)
        Me.labLogin.TabIndex = 15
        Me.labLogin.Text = "Login"
        Me.labLogin.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtBLogin
        '
        Me.txtBLogin.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBLogin.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBLogin.Location = New System.Drawing.Point(123, 4)
        Me.txtBLogin.MaxLength = 30
        Me.txtBLogin.Name = "txtBLogin"
        Me.txtBLogin.Size = New System.Drawing.Size(370, 21)
        Me.txtBLogin.TabIndex = 2
        '
        'labPassword
        '
        Me.labPassword.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labPassword.Location = New System.Drawing.Point(8, 27)
        Me.labPassword.Name = "labPassword"
        Me.labPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labPassword.Size = New System.Drawing.Size(90, 21)
        Me.labPassword.TabIndex = 17
        Me.labPassword.Text = "Password"
        Me.labPassword.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panDisplayAccess
        '
        Me.panDisplayAccess.Controls.Add(Me.panMoDiConfiguration)
        Me.panDisplayAccess.Controls.Add(Me.txtBIPAdd)
        Me.panDisplayAccess.Controls.Add(Me.Label7)
        Me.panDisplayAccess.Controls.Add(Me.Label8)
        Me.panDisplayAccess.Dock = System.Windows.Forms.DockStyle.Top
        Me.panDisplayAccess.Location = New System.Drawing.Point(0, 152)
        Me.panDisplayAccess.Name = "panDisplayAccess"
        Me.panDisplayAccess.Size = New System.Drawing.Size(501, 29)
        Me.panDisplayAccess.TabIndex = 13
        '
        'panMoDiConfiguration
        '
        Me.panMoDiConfiguration.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panMoDiConfiguration.Controls.Add(Me.btnBatteryLow)
        Me.panMoDiConfiguration.Controls.Add(Me.txtMoDiConfigurationStatus)
        Me.panMoDiConfiguration.Controls.Add(Me.btnReplaceMoDi)
        Me.panMoDiConfiguration.Controls.Add(Me.btnRemoveMoDi)
        Me.panMoDiConfiguration.Controls.Add(Me.btnAddMoDi)
        Me.panMoDiConfiguration.Location = New System.Drawing.Point(272, 4)
        Me.panMoDiConfiguration.Name = "panMoDiConfiguration"
        Me.panMoDiConfiguration.Size = New System.Drawing.Size(221, 23)
        Me.panMoDiConfiguration.TabIndex = 21
        '
        'btnBatteryLow
        '
        Me.btnBatteryLow.BackColor = System.Drawing.Color.Gold
        Me.btnBatteryLow.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnBatteryLow.Font = New System.Drawing.Font("Webdings", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.btnBatteryLow.ForeColor = System.Drawing.Color.Black
        Me.btnBatteryLow.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.btnBatteryLow.Location = New System.Drawing.Point(30, 0)
        Me.btnBatteryLow.Margin = New System.Windows.Forms.Padding(0)
        Me.btnBatteryLow.Name = "btnBatteryLow"
        Me.btnBatteryLow.Size = New System.Drawing.Size(23, 23)
        Me.btnBatteryLow.TabIndex = 18
        Me.btnBatteryLow.Text = "~"
        Me.btnBatteryLow.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.btnBatteryLow.UseVisualStyleBackColor = False
        Me.btnBatteryLow.Visible = False
        '
        'txtMoDiConfigurationStatus
        '
        Me.txtMoDiConfigurationStatus.Cursor = System.Windows.Forms.Cursors.Default
        Me.txtMoDiConfigurationStatus.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtMoDiConfigurationStatus.Font = New System.Drawing.Font("Segoe UI", 5.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMoDiConfigurationStatus.Location = New System.Drawing.Point(0, 0)
        Me.txtMoDiConfigurationStatus.MaxLength = 1
        Me.txtMoDiConfigurationStatus.Multiline = True
        Me.txtMoDiConfigurationStatus.Name = "txtMoDiConfigurationStatus"
        Me.txtMoDiConfigurationStatus.Size = New System.Drawing.Size(23, 23)
        Me.txtMoDiConfigurationStatus.TabIndex = 22
        Me.txtMoDiConfigurationStatus.TabStop = False
        Me.txtMoDiConfigurationStatus.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btnReplaceMoDi
        '
        Me.btnReplaceMoDi.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnReplaceMoDi.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnReplaceMoDi.Location = New System.Drawing.Point(53, 0)
        Me.btnReplaceMoDi.Name = "btnReplaceMoDi"
        Me.btnReplaceMoDi.Size = New System.Drawing.Size(56, 23)
        Me.btnReplaceMoDi.TabIndex = 19
        Me.btnReplaceMoDi.Text = "replace"
        Me.btnReplaceMoDi.UseVisualStyleBackColor = True
        '
        'btnRemoveMoDi
        '
        Me.btnRemoveMoDi.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnRemoveMoDi.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRemoveMoDi.Location = New System.Drawing.Point(109, 0)
        Me.btnRemoveMoDi.Name = "btnRemoveMoDi"
        Me.btnRemoveMoDi.Size = New System.Drawing.Size(56, 23)
        Me.btnRemoveMoDi.TabIndex = 20
        Me.btnRemoveMoDi.Text = "remove"
        Me.btnRemoveMoDi.UseVisualStyleBackColor = True
        '
        'btnAddMoDi
        '
        Me.btnAddMoDi.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnAddMoDi.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddMoDi.Location = New System.Drawing.Point(165, 0)
        Me.btnAddMoDi.Name = "btnAddMoDi"
        Me.btnAddMoDi.Size = New System.Drawing.Size(56, 23)
        Me.btnAddMoDi.TabIndex = 21
        Me.btnAddMoDi.Text = "add"
        Me.btnAddMoDi.UseVisualStyleBackColor = True
        '
        'txtBIPAdd
        '
        Me.txtBIPAdd.Enabled = False
        Me.txtBIPAdd.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBIPAdd.Location = New System.Drawing.Point(123, 4)
        Me.txtBIPAdd.MaxLength = 255
        Me.txtBIPAdd.Name = "txtBIPAdd"
        Me.txtBIPAdd.Size = New System.Drawing.Size(140, 23)
        Me.txtBIPAdd.TabIndex = 1
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(6, 8)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(110, 17)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "Address"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(281, 5)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Label8.Size = New System.Drawing.Size(145, 17)
        Me.Label8.TabIndex = 11
        Me.Label8.Text = "Virtual display ID"
        Me.Label8.Visible = False
        '
        'panDisplayType
        '
        Me.panDisplayType.Controls.Add(Me.Label2)
        Me.panDisplayType.Controls.Add(Me.LabStatusLED)
        Me.panDisplayType.Controls.Add(Me.chkEnableStatusLED)
        Me.panDisplayType.Controls.Add(Me.cboTerminalType)
        Me.panDisplayType.Controls.Add(Me.labSelectType)
        Me.panDisplayType.Controls.Add(Me.chkInfoText)
        Me.panDisplayType.Dock = System.Windows.Forms.DockStyle.Top
        Me.panDisplayType.Location = New System.Drawing.Point(0, 101)
        Me.panDisplayType.Name = "panDisplayType"
        Me.panDisplayType.Size = New System.Drawing.Size(501, 51)
        Me.panDisplayType.TabIndex = 15
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(351, 27)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(107, 21)
        Me.Label2.TabIndex = 41
        Me.Label2.Text = "Allow InfoText"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabStatusLED
        '
        Me.LabStatusLED.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabStatusLED.Location = New System.Drawing.Point(8, 27)
        Me.LabStatusLED.Name = "LabStatusLED"
        Me.LabStatusLED.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabStatusLED.Size = New System.Drawing.Size(107, 21)
        Me.LabStatusLED.TabIndex = 40
        Me.LabStatusLED.Text = "Enable Status LED"
        Me.LabStatusLED.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkEnableStatusLED
        '
        Me.chkEnableStatusLED.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEnableStatusLED.Location = New System.Drawing.Point(123, 28)
        Me.chkEnableStatusLED.Name = "chkEnableStatusLED"
        Me.chkEnableStatusLED.Size = New System.Drawing.Size(20, 21)
        Me.chkEnableStatusLED.TabIndex = 39
        '
        'cboTerminalType
        '
        Me.cboTerminalType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboTerminalType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTerminalType.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cboTerminalType.Location = New System.Drawing.Point(123, 4)
        Me.cboTerminalType.Name = "cboTerminalType"
        Me.cboTerminalType.Size = New System.Drawing.Size(370, 21)
        Me.cboTerminalType.TabIndex = 28
        '
        'labSelectType
        '
        Me.labSelectType.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labSelectType.Location = New System.Drawing.Point(8, 4)
        Me.labSelectType.Name = "labSelectType"
        Me.labSelectType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labSelectType.Size = New System.Drawing.Size(90, 21)
        Me.labSelectType.TabIndex = 27
        Me.labSelectType.Text = "Type"
        Me.labSelectType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkInfoText
        '
        Me.chkInfoText.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkInfoText.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkInfoText.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkInfoText.Location = New System.Drawing.Point(471, 28)
        Me.chkInfoText.Name = "chkInfoText"
        Me.chkInfoText.Size = New System.Drawing.Size(22, 21)
        Me.chkInfoText.TabIndex = 4
        '
        'panConnector
        '
        Me.panConnector.Controls.Add(Me.cboConnectors)
        Me.panConnector.Controls.Add(Me.Label6)
        Me.panConnector.Dock = System.Windows.Forms.DockStyle.Top
        Me.panConnector.Location = New System.Drawing.Point(0, 74)
        Me.panConnector.Name = "panConnector"
        Me.panConnector.Size = New System.Drawing.Size(501, 27)
        Me.panConnector.TabIndex = 11
        '
        'cboConnectors
        '
        Me.cboConnectors.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboConnectors.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboConnectors.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cboConnectors.Location = New System.Drawing.Point(123, 4)
        Me.cboConnectors.Name = "cboConnectors"
        Me.cboConnectors.Size = New System.Drawing.Size(370, 21)
        Me.cboConnectors.TabIndex = 43
        '
        'Label6
        '
        Me.Label6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(8, 4)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(99, 21)
        Me.Label6.TabIndex = 42
        Me.Label6.Text = "Connector"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panBasic
        '
        Me.panBasic.Controls.Add(Me.btnCopyDeviceName)
        Me.panBasic.Controls.Add(Me.labSelectRoom)
        Me.panBasic.Controls.Add(Me.cboSelectRoom)
        Me.panBasic.Controls.Add(Me.Label4)
        Me.panBasic.Controls.Add(Me.cboProtocol)
        Me.panBasic.Controls.Add(Me.Label1)
        Me.panBasic.Controls.Add(Me.txtBID)
        Me.panBasic.Controls.Add(Me.labSubDisplay)
        Me.panBasic.Controls.Add(Me.cboSelectTerminal)
        Me.panBasic.Controls.Add(Me.chkSubDisplay)
        Me.panBasic.Controls.Add(Me.labName)
        Me.panBasic.Controls.Add(Me.txtBName)
        Me.panBasic.Dock = System.Windows.Forms.DockStyle.Top
        Me.panBasic.Location = New System.Drawing.Point(0, 0)
        Me.panBasic.Name = "panBasic"
        Me.panBasic.Size = New System.Drawing.Size(501, 74)
        Me.panBasic.TabIndex = 1
        '
        'btnCopyDeviceName
        '
        Me.btnCopyDeviceName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCopyDeviceName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCopyDeviceName.Font = New System.Drawing.Font("Webdings", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.btnCopyDeviceName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnCopyDeviceName.Location = New System.Drawing.Point(471, 51)
        Me.btnCopyDeviceName.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCopyDeviceName.Name = "btnCopyDeviceName"
        Me.btnCopyDeviceName.Size = New System.Drawing.Size(22, 22)
        Me.btnCopyDeviceName.TabIndex = 44
        Me.btnCopyDeviceName.Text = "2"
        '
        'labSelectRoom
        '
        Me.labSelectRoom.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labSelectRoom.Location = New System.Drawing.Point(8, 53)
        Me.labSelectRoom.Name = "labSelectRoom"
        Me.labSelectRoom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labSelectRoom.Size = New System.Drawing.Size(110, 19)
        Me.labSelectRoom.TabIndex = 24
        Me.labSelectRoom.Text = "Room"
        Me.labSelectRoom.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboSelectRoom
        '
        Me.cboSelectRoom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboSelectRoom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSelectRoom.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cboSelectRoom.Location = New System.Drawing.Point(123, 51)
        Me.cboSelectRoom.Name = "cboSelectRoom"
        Me.cboSelectRoom.Size = New System.Drawing.Size(345, 21)
        Me.cboSelectRoom.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(351, 4)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(59, 21)
        Me.Label4.TabIndex = 41
        Me.Label4.Text = "Protocol"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboProtocol
        '
        Me.cboProtocol.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboProtocol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboProtocol.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboProtocol.Items.AddRange(New Object() {"FTP", "SMIL", "File", "MoDi", "REST", "LC Tag", "HTML5"})
        Me.cboProtocol.Location = New System.Drawing.Point(416, 4)
        Me.cboProtocol.Name = "cboProtocol"
        Me.cboProtocol.Size = New System.Drawing.Size(77, 21)
        Me.cboProtocol.TabIndex = 40
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(155, 27)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(58, 21)
        Me.Label1.TabIndex = 39
        Me.Label1.Text = "Parent"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtBID
        '
        Me.txtBID.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBID.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBID.Location = New System.Drawing.Point(292, 4)
        Me.txtBID.MaxLength = 20
        Me.txtBID.Name = "txtBID"
        Me.txtBID.ReadOnly = True
        Me.txtBID.Size = New System.Drawing.Size(53, 21)
        Me.txtBID.TabIndex = 5
        Me.txtBID.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtBID.Visible = False
        '
        'labSubDisplay
        '
        Me.labSubDisplay.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labSubDisplay.Location = New System.Drawing.Point(8, 27)
        Me.labSubDisplay.Name = "labSubDisplay"
        Me.labSubDisplay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labSubDisplay.Size = New System.Drawing.Size(90, 21)
        Me.labSubDisplay.TabIndex = 38
        Me.labSubDisplay.Text = "Combi display"
        Me.labSubDisplay.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboSelectTerminal
        '
        Me.cboSelectTerminal.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboSelectTerminal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSelectTerminal.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cboSelectTerminal.Location = New System.Drawing.Point(238, 27)
        Me.cboSelectTerminal.Name = "cboSelectTerminal"
        Me.cboSelectTerminal.Size = New System.Drawing.Size(255, 21)
        Me.cboSelectTerminal.TabIndex = 6
        '
        'chkSubDisplay
        '
        Me.chkSubDisplay.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSubDisplay.Location = New System.Drawing.Point(123, 28)
        Me.chkSubDisplay.Name = "chkSubDisplay"
        Me.chkSubDisplay.Size = New System.Drawing.Size(20, 21)
        Me.chkSubDisplay.TabIndex = 5
        '
        'labName
        '
        Me.labName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labName.Location = New System.Drawing.Point(8, 5)
        Me.labName.Name = "labName"
        Me.labName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labName.Size = New System.Drawing.Size(90, 21)
        Me.labName.TabIndex = 19
        Me.labName.Text = "Name"
        Me.labName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtBName
        '
        Me.txtBName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBName.Location = New System.Drawing.Point(123, 4)
        Me.txtBName.MaxLength = 255
        Me.txtBName.Name = "txtBName"
        Me.txtBName.Size = New System.Drawing.Size(163, 21)
        Me.txtBName.TabIndex = 1
        '
        'labHeader
        '
        Me.labHeader.BackColor = System.Drawing.Color.LightSkyBlue
        Me.labHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.labHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labHeader.ForeColor = System.Drawing.Color.MidnightBlue
        Me.labHeader.Location = New System.Drawing.Point(0, 0)
        Me.labHeader.Name = "labHeader"
        Me.labHeader.Size = New System.Drawing.Size(472, 28)
        Me.labHeader.TabIndex = 0
        Me.labHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panDisplayList
        '
        Me.panDisplayList.Controls.Add(Me.lsvDisplays)
        Me.panDisplayList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panDisplayList.Location = New System.Drawing.Point(0, 28)
        Me.panDisplayList.Name = "panDisplayList"
        Me.panDisplayList.Size = New System.Drawing.Size(472, 789)
        Me.panDisplayList.TabIndex = 44
        '
        'lsvDisplays
        '
        Me.lsvDisplays.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.lsvDisplays.BackColor = System.Drawing.SystemColors.Window
        Me.lsvDisplays.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ID, Me.Display, Me.Room, Me.TProtocol, Me.IPAddress, Me.Status})
        Me.lsvDisplays.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lsvDisplays.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lsvDisplays.FullRowSelect = True
        Me.lsvDisplays.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lsvDisplays.Location = New System.Drawing.Point(0, 0)
        Me.lsvDisplays.MultiSelect = False
        Me.lsvDisplays.Name = "lsvDisplays"
        Me.lsvDisplays.Size = New System.Drawing.Size(472, 789)
        Me.lsvDisplays.TabIndex = 0
        Me.lsvDisplays.UseCompatibleStateImageBehavior = False
        Me.lsvDisplays.View = System.Windows.Forms.View.Details
        '
        'ID
        '
        Me.ID.Text = "ID"
        Me.ID.Width = 0
        '
        'Display
        '
        Me.Display.Text = "Display"
        Me.Display.Width = 140
        '
        'Room
        '
        Me.Room.Text = "Room"
        Me.Room.Width = 120
        '
        'TProtocol
        '
        Me.TProtocol.Text = "Pro."
        Me.TProtocol.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.TProtocol.Width = 50
        '
        'IPAddress
        '
        Me.IPAddress.Text = "Address"
        Me.IPAddress.Width = 100
        '
        'Status
        '
        Me.Status.Text = "S."
        Me.Status.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Status.Width = 30
        '
        'frmDisplaySetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(977, 850)
        Me.Controls.Add(Me.panDisplayList)
        Me.Controls.Add(Me.labHeader)
        Me.Controls.Add(Me.panRight)
        Me.Controls.Add(Me.panButtons)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(950, 659)
        Me.Name = "frmDisplaySetup"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Display Setup"
        Me.panButtons.ResumeLayout(False)
        Me.panRight.ResumeLayout(False)
        Me.panDescription.ResumeLayout(False)
        Me.panDescription.PerformLayout()
        Me.panDefaults.ResumeLayout(False)
        Me.panDisplayRooms.ResumeLayout(False)
        CType(Me.flxRooms, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panDisplayGroups.ResumeLayout(False)
        CType(Me.flxGroups, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panDisplay.ResumeLayout(False)
        Me.panScreenSize.ResumeLayout(False)
        Me.panScreenSize.PerformLayout()
        Me.panTemplate.ResumeLayout(False)
        Me.panWriteFile.ResumeLayout(False)
        Me.panWriteFile.PerformLayout()
        Me.panCredentials.ResumeLayout(False)
        Me.panCredentials.PerformLayout()
        Me.panDisplayAccess.ResumeLayout(False)
        Me.panDisplayAccess.PerformLayout()
        Me.panMoDiConfiguration.ResumeLayout(False)
        Me.panMoDiConfiguration.PerformLayout()
        Me.panDisplayType.ResumeLayout(False)
        Me.panConnector.ResumeLayout(False)
        Me.panBasic.ResumeLayout(False)
        Me.panBasic.PerformLayout()
        Me.panDisplayList.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
