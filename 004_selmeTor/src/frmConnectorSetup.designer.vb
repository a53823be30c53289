<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConnectorSetup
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConnectorSetup))
        Me.panButtons = New System.Windows.Forms.Panel()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnNew = New System.Windows.Forms.Button()
        Me.panRight = New System.Windows.Forms.Panel()
        Me.panDisplay = New System.Windows.Forms.Panel()
        Me.lsvDisplays = New System.Windows.Forms.ListView()
        Me.colID = New System.Windows.Forms.ColumnHeader()
        Me.colRoom = New System.Windows.Forms.ColumnHeader()
        Me.btnRemoveDisplay = New System.Windows.Forms.Button()
        Me.btnAddDisplay = New System.Windows.Forms.Button()
        Me.cboDisplays = New System.Windows.Forms.ComboBox()
        Me.labDisplays = New System.Windows.Forms.Label()
        Me.panWebServer = New System.Windows.Forms.Panel()
        Me.labWebServer = New System.Windows.Forms.Label()
        Me.labWebServerPort = New System.Windows.Forms.Label()
        Me.txtWebServerPort = New System.Windows.Forms.TextBox()
        Me.btnBrowseBaseDirectory = New System.Windows.Forms.Button()
        Me.txtWebServerBaseDirectory = New System.Windows.Forms.TextBox()
        Me.labUNCDirectory = New System.Windows.Forms.Label()
        Me.labBasePath = New System.Windows.Forms.Label()
        Me.txtWebServerBasePath = New System.Windows.Forms.TextBox()
        Me.panParameter = New System.Windows.Forms.Panel()
        Me.chkWebServerEnabled = New System.Windows.Forms.CheckBox()
        Me.chkMonitorPort = New System.Windows.Forms.CheckBox()
        Me.chkNoFTPassiveMode = New System.Windows.Forms.CheckBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.chkIgnoreStatus = New System.Windows.Forms.CheckBox()
        Me.nudRetries = New System.Windows.Forms.NumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.chkExecuteNoFTPJobs = New System.Windows.Forms.CheckBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.nudMaxThreads = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.nudTimeOut = New System.Windows.Forms.NumericUpDown()
        Me.nudPingInterval = New System.Windows.Forms.NumericUpDown()
        Me.nudUploadInterval = New System.Windows.Forms.NumericUpDown()
        Me.chkNotUseProxy = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.panGeneral = New System.Windows.Forms.Panel()
        Me.chkMonitorMe = New System.Windows.Forms.CheckBox()
        Me.chkDefault = New System.Windows.Forms.CheckBox()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.labDescription = New System.Windows.Forms.Label()
        Me.labName = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.labHeader = New System.Windows.Forms.Label()
        Me.panConnectorList = New System.Windows.Forms.Panel()
        Me.lsvConnectors = New System.Windows.Forms.ListView()
        Me.ID = New System.Windows.Forms.ColumnHeader()
        Me.Connector = New System.Windows.Forms.ColumnHeader()
        Me.flxRoomstest = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.panButtons.SuspendLayout()
        Me.panRight.SuspendLayout()
        Me.panDisplay.SuspendLayout()
        Me.panWebServer.SuspendLayout()
        Me.panParameter.SuspendLayout()
        CType(Me.nudRetries, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudMaxThreads, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudTimeOut, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudPingInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudUploadInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panGeneral.SuspendLayout()
        Me.panConnectorList.SuspendLayout()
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
        Me.panButtons.Location = New System.Drawing.Point(0, 408)
        Me.panButtons.Name = "panButtons"
        Me.panButtons.Size = New System.Drawing.Size(732, 30)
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
        Me.btnClose.Location = New System.Drawing.Point(568, 0)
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
        Me.btnSave.Location = New System.Drawing.Point(648, 0)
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
        Me.panRight.Controls.Add(Me.panDisplay)
        Me.panRight.Controls.Add(Me.panWebServer)
        Me.panRight.Controls.Add(Me.panParameter)
        Me.panRight.Controls.Add(Me.panGeneral)
        Me.panRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.panRight.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.panRight.Location = New System.Drawing.Point(216, 0)
        Me.panRight.Name = "panRight"
        Me.panRight.Size = New System.Drawing.Size(516, 408)
        Me.panRight.TabIndex = 1
        '
        'panDisplay
        '
        Me.panDisplay.BackColor = System.Drawing.SystemColors.Control
        Me.panDisplay.Controls.Add(Me.lsvDisplays)
        Me.panDisplay.Controls.Add(Me.btnRemoveDisplay)
        Me.panDisplay.Controls.Add(Me.btnAddDisplay)
        Me.panDisplay.Controls.Add(Me.cboDisplays)
        Me.panDisplay.Controls.Add(Me.labDisplays)
        Me.panDisplay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panDisplay.Location = New System.Drawing.Point(0, 220)
        Me.panDisplay.Name = "panDisplay"
        Me.panDisplay.Size = New System.Drawing.Size(512, 184)
        Me.panDisplay.TabIndex = 3
        '
        'lsvDisplays
        '
        Me.lsvDisplays.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.lsvDisplays.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lsvDisplays.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colID, Me.colRoom})
        Me.lsvDisplays.FullRowSelect = True
        Me.lsvDisplays.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lsvDisplays.Location = New System.Drawing.Point(102, 27)
        Me.lsvDisplays.MultiSelect = False
        Me.lsvDisplays.Name = "lsvDisplays"
        Me.lsvDisplays.Size = New System.Drawing.Size(330, 144)
        Me.lsvDisplays.TabIndex = 3
        Me.lsvDisplays.UseCompatibleStateImageBehavior = False
        Me.lsvDisplays.View = System.Windows.Forms.View.Details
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
        'btnRemoveDisplay
        '
        Me.btnRemoveDisplay.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRemoveDisplay.Enabled = False
        Me.btnRemoveDisplay.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRemoveDisplay.Location = New System.Drawing.Point(437, 147)
        Me.btnRemoveDisplay.Name = "btnRemoveDisplay"
        Me.btnRemoveDisplay.Size = New System.Drawing.Size(65, 24)
        Me.btnRemoveDisplay.TabIndex = 4
        Me.btnRemoveDisplay.Text = "Remove"
        '
        'btnAddDisplay
        '
        Me.btnAddDisplay.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddDisplay.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddDisplay.Location = New System.Drawing.Point(437, 1)
        Me.btnAddDisplay.Name = "btnAddDisplay"
        Me.btnAddDisplay.Size = New System.Drawing.Size(65, 24)
        Me.btnAddDisplay.TabIndex = 2
        Me.btnAddDisplay.Text = "Add"
        '
        'cboDisplays
        '
        Me.cboDisplays.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboDisplays.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDisplays.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cboDisplays.Items.AddRange(New Object() {"0", "90", "180", "270"})
        Me.cboDisplays.Location = New System.Drawing.Point(102, 2)
        Me.cboDisplays.Name = "cboDisplays"
        Me.cboDisplays.Size = New System.Drawing.Size(330, 21)
        Me.cboDisplays.TabIndex = 1
        '
        'labDisplays
        '
        Me.labDisplays.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labDisplays.Location = New System.Drawing.Point(8, 4)
        Me.labDisplays.Name = "labDisplays"
        Me.labDisplays.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labDisplays.Size = New System.Drawing.Size(88, 21)
        Me.labDisplays.TabIndex = 22
        Me.labDisplays.Text = "Displays"
        Me.labDisplays.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panWebServer
        '
        Me.panWebServer.Controls.Add(Me.labWebServer)
        Me.panWebServer.Controls.Add(Me.labWebServerPort)
        Me.panWebServer.Controls.Add(Me.txtWebServerPort)
        Me.panWebServer.Controls.Add(Me.btnBrowseBaseDirectory)
        Me.panWebServer.Controls.Add(Me.txtWebServerBaseDirectory)
        Me.panWebServer.Controls.Add(Me.labUNCDirectory)
        Me.panWebServer.Controls.Add(Me.labBasePath)
        Me.panWebServer.Controls.Add(Me.txtWebServerBasePath)
        Me.panWebServer.Dock = System.Windows.Forms.DockStyle.Top
        Me.panWebServer.Location = New System.Drawing.Point(0, 146)
        Me.panWebServer.Name = "panWebServer"
        Me.panWebServer.Size = New System.Drawing.Size(512, 74)
        Me.panWebServer.TabIndex = 4
        '
        'labWebServer
        '
        Me.labWebServer.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labWebServer.Location = New System.Drawing.Point(5, 6)
        Me.labWebServer.Name = "labWebServer"
        Me.labWebServer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labWebServer.Size = New System.Drawing.Size(279, 21)
        Me.labWebServer.TabIndex = 24
        Me.labWebServer.Text = "viewMAX webServer"
        Me.labWebServer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'labWebServerPort
        '
        Me.labWebServerPort.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labWebServerPort.Location = New System.Drawing.Point(398, 27)
        Me.labWebServerPort.Name = "labWebServerPort"
        Me.labWebServerPort.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labWebServerPort.Size = New System.Drawing.Size(51, 21)
        Me.labWebServerPort.TabIndex = 23
        Me.labWebServerPort.Text = "Port"
        Me.labWebServerPort.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtWebServerPort
        '
        Me.txtWebServerPort.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtWebServerPort.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWebServerPort.Location = New System.Drawing.Point(455, 27)
        Me.txtWebServerPort.MaxLength = 5
        Me.txtWebServerPort.Name = "txtWebServerPort"
        Me.txtWebServerPort.Size = New System.Drawing.Size(47, 21)
        Me.txtWebServerPort.TabIndex = 22
        Me.txtWebServerPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnBrowseBaseDirectory
        '
        Me.btnBrowseBaseDirectory.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBrowseBaseDirectory.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBrowseBaseDirectory.Location = New System.Drawing.Point(438, 50)
        Me.btnBrowseBaseDirectory.Name = "btnBrowseBaseDirectory"
        Me.btnBrowseBaseDirectory.Size = New System.Drawing.Size(64, 21)
        Me.btnBrowseBaseDirectory.TabIndex = 21
        Me.btnBrowseBaseDirectory.Text = "Browse"
        '
        'txtWebServerBaseDirectory
        '
        Me.txtWebServerBaseDirectory.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtWebServerBaseDirectory.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWebServerBaseDirectory.Location = New System.Drawing.Point(102, 50)
        Me.txtWebServerBaseDirectory.MaxLength = 200
        Me.txtWebServerBaseDirectory.Multiline = True
        Me.txtWebServerBaseDirectory.Name = "txtWebServerBaseDirectory"
        Me.txtWebServerBaseDirectory.Size = New System.Drawing.Size(330, 21)
        Me.txtWebServerBaseDirectory.TabIndex = 3
        '
        'labUNCDirectory
        '
        Me.labUNCDirectory.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labUNCDirectory.Location = New System.Drawing.Point(8, 50)
        Me.labUNCDirectory.Name = "labUNCDirectory"
        Me.labUNCDirectory.Size = New System.Drawing.Size(88, 21)
        Me.labUNCDirectory.TabIndex = 14
        Me.labUNCDirectory.Text = "Base directory"
        Me.labUNCDirectory.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'labBasePath
        '
        Me.labBasePath.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labBasePath.Location = New System.Drawing.Point(8, 27)
        Me.labBasePath.Name = "labBasePath"
        Me.labBasePath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labBasePath.Size = New System.Drawing.Size(88, 21)
        Me.labBasePath.TabIndex = 19
        Me.labBasePath.Text = "URL base path"
        Me.labBasePath.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtWebServerBasePath
        '
        Me.txtWebServerBasePath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtWebServerBasePath.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWebServerBasePath.Location = New System.Drawing.Point(102, 27)
        Me.txtWebServerBasePath.MaxLength = 100
        Me.txtWebServerBasePath.Name = "txtWebServerBasePath"
        Me.txtWebServerBasePath.Size = New System.Drawing.Size(290, 21)
        Me.txtWebServerBasePath.TabIndex = 1
        '
        'panParameter
        '
        Me.panParameter.Controls.Add(Me.chkWebServerEnabled)
        Me.panParameter.Controls.Add(Me.chkMonitorPort)
        Me.panParameter.Controls.Add(Me.chkNoFTPassiveMode)
        Me.panParameter.Controls.Add(Me.Label10)
        Me.panParameter.Controls.Add(Me.Label8)
        Me.panParameter.Controls.Add(Me.chkIgnoreStatus)
        Me.panParameter.Controls.Add(Me.nudRetries)
        Me.panParameter.Controls.Add(Me.Label7)
        Me.panParameter.Controls.Add(Me.chkExecuteNoFTPJobs)
        Me.panParameter.Controls.Add(Me.Label9)
        Me.panParameter.Controls.Add(Me.nudMaxThreads)
        Me.panParameter.Controls.Add(Me.Label1)
        Me.panParameter.Controls.Add(Me.Label2)
        Me.panParameter.Controls.Add(Me.Label3)
        Me.panParameter.Controls.Add(Me.nudTimeOut)
        Me.panParameter.Controls.Add(Me.nudPingInterval)
        Me.panParameter.Controls.Add(Me.nudUploadInterval)
        Me.panParameter.Controls.Add(Me.chkNotUseProxy)
        Me.panParameter.Controls.Add(Me.Label6)
        Me.panParameter.Controls.Add(Me.Label5)
        Me.panParameter.Controls.Add(Me.Label4)
        Me.panParameter.Dock = System.Windows.Forms.DockStyle.Top
        Me.panParameter.Location = New System.Drawing.Point(0, 51)
        Me.panParameter.Name = "panParameter"
        Me.panParameter.Size = New System.Drawing.Size(512, 95)
        Me.panParameter.TabIndex = 2
        '
        'chkWebServerEnabled
        '
        Me.chkWebServerEnabled.Location = New System.Drawing.Point(186, 4)
        Me.chkWebServerEnabled.Name = "chkWebServerEnabled"
        Me.chkWebServerEnabled.Size = New System.Drawing.Size(169, 21)
        Me.chkWebServerEnabled.TabIndex = 57
        Me.chkWebServerEnabled.Text = "enable viewMAX webServer"
        Me.chkWebServerEnabled.UseVisualStyleBackColor = True
        '
        'chkMonitorPort
        '
        Me.chkMonitorPort.Location = New System.Drawing.Point(186, 27)
        Me.chkMonitorPort.Name = "chkMonitorPort"
        Me.chkMonitorPort.Size = New System.Drawing.Size(169, 21)
        Me.chkMonitorPort.TabIndex = 56
        Me.chkMonitorPort.Text = "monitor port"
        Me.chkMonitorPort.UseVisualStyleBackColor = True
        '
        'chkNoFTPassiveMode
        '
        Me.chkNoFTPassiveMode.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkNoFTPassiveMode.AutoSize = True
        Me.chkNoFTPassiveMode.Location = New System.Drawing.Point(355, 77)
        Me.chkNoFTPassiveMode.Name = "chkNoFTPassiveMode"
        Me.chkNoFTPassiveMode.Size = New System.Drawing.Size(147, 17)
        Me.chkNoFTPassiveMode.TabIndex = 9
        Me.chkNoFTPassiveMode.Text = "... use FTP Passive Mode"
        Me.chkNoFTPassiveMode.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(8, 73)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(88, 21)
        Me.Label10.TabIndex = 55
        Me.Label10.Text = "Do not ..."
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label8.Location = New System.Drawing.Point(361, 27)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(88, 21)
        Me.Label8.TabIndex = 4
        Me.Label8.Text = "Ignore status"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkIgnoreStatus
        '
        Me.chkIgnoreStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkIgnoreStatus.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkIgnoreStatus.Location = New System.Drawing.Point(482, 29)
        Me.chkIgnoreStatus.Name = "chkIgnoreStatus"
        Me.chkIgnoreStatus.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkIgnoreStatus.Size = New System.Drawing.Size(20, 19)
        Me.chkIgnoreStatus.TabIndex = 4
        '
        'nudRetries
        '
        Me.nudRetries.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudRetries.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.nudRetries.Location = New System.Drawing.Point(455, 51)
        Me.nudRetries.Name = "nudRetries"
        Me.nudRetries.Size = New System.Drawing.Size(47, 21)
        Me.nudRetries.TabIndex = 6
        Me.nudRetries.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudRetries.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(361, 51)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(88, 21)
        Me.Label7.TabIndex = 51
        Me.Label7.Text = "Retries"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkExecuteNoFTPJobs
        '
        Me.chkExecuteNoFTPJobs.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkExecuteNoFTPJobs.AutoSize = True
        Me.chkExecuteNoFTPJobs.Location = New System.Drawing.Point(215, 76)
        Me.chkExecuteNoFTPJobs.Name = "chkExecuteNoFTPJobs"
        Me.chkExecuteNoFTPJobs.Size = New System.Drawing.Size(124, 17)
        Me.chkExecuteNoFTPJobs.TabIndex = 8
        Me.chkExecuteNoFTPJobs.Text = "... execute FTP jobs"
        Me.chkExecuteNoFTPJobs.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(361, 4)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(88, 21)
        Me.Label9.TabIndex = 50
        Me.Label9.Text = "max. threads"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'nudMaxThreads
        '
        Me.nudMaxThreads.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudMaxThreads.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.nudMaxThreads.Location = New System.Drawing.Point(455, 4)
        Me.nudMaxThreads.Name = "nudMaxThreads"
        Me.nudMaxThreads.Size = New System.Drawing.Size(47, 21)
        Me.nudMaxThreads.TabIndex = 2
        Me.nudMaxThreads.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudMaxThreads.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 27)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 21)
        Me.Label1.TabIndex = 46
        Me.Label1.Text = "Check interval"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(88, 21)
        Me.Label2.TabIndex = 48
        Me.Label2.Text = "Time out"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(8, 4)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(88, 21)
        Me.Label3.TabIndex = 47
        Me.Label3.Text = "Upload interval"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'nudTimeOut
        '
        Me.nudTimeOut.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.nudTimeOut.Increment = New Decimal(New Integer() {15, 0, 0, 0})
        Me.nudTimeOut.Location = New System.Drawing.Point(102, 50)
        Me.nudTimeOut.Maximum = New Decimal(New Integer() {300, 0, 0, 0})
        Me.nudTimeOut.Name = "nudTimeOut"
        Me.nudTimeOut.Size = New System.Drawing.Size(44, 21)
        Me.nudTimeOut.TabIndex = 5
        Me.nudTimeOut.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudTimeOut.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'nudPingInterval
        '
        Me.nudPingInterval.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.nudPingInterval.Location = New System.Drawing.Point(102, 27)
        Me.nudPingInterval.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.nudPingInterval.Name = "nudPingInterval"
        Me.nudPingInterval.Size = New System.Drawing.Size(44, 21)
        Me.nudPingInterval.TabIndex = 3
        Me.nudPingInterval.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudPingInterval.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'nudUploadInterval
        '
        Me.nudUploadInterval.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.nudUploadInterval.Location = New System.Drawing.Point(102, 4)
        Me.nudUploadInterval.Maximum = New Decimal(New Integer() {600, 0, 0, 0})
        Me.nudUploadInterval.Name = "nudUploadInterval"
        Me.nudUploadInterval.Size = New System.Drawing.Size(44, 21)
        Me.nudUploadInterval.TabIndex = 1
        Me.nudUploadInterval.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudUploadInterval.Value = New Decimal(New Integer() {15, 0, 0, 0})
        '
        'chkNotUseProxy
        '
        Me.chkNotUseProxy.AutoSize = True
        Me.chkNotUseProxy.Location = New System.Drawing.Point(102, 76)
        Me.chkNotUseProxy.Name = "chkNotUseProxy"
        Me.chkNotUseProxy.Size = New System.Drawing.Size(98, 17)
        Me.chkNotUseProxy.TabIndex = 7
        Me.chkNotUseProxy.Text = "... use a proxy"
        Me.chkNotUseProxy.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(152, 31)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(23, 13)
        Me.Label6.TabIndex = 37
        Me.Label6.Text = "sec"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(152, 54)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(23, 13)
        Me.Label5.TabIndex = 34
        Me.Label5.Text = "sec"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(152, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(23, 13)
        Me.Label4.TabIndex = 33
        Me.Label4.Text = "sec"
        '
        'panGeneral
        '
        Me.panGeneral.Controls.Add(Me.chkMonitorMe)
        Me.panGeneral.Controls.Add(Me.chkDefault)
        Me.panGeneral.Controls.Add(Me.txtDescription)
        Me.panGeneral.Controls.Add(Me.labDescription)
        Me.panGeneral.Controls.Add(Me.labName)
        Me.panGeneral.Controls.Add(Me.txtName)
        Me.panGeneral.Dock = System.Windows.Forms.DockStyle.Top
        Me.panGeneral.Location = New System.Drawing.Point(0, 0)
        Me.panGeneral.Name = "panGeneral"
        Me.panGeneral.Size = New System.Drawing.Size(512, 51)
        Me.panGeneral.TabIndex = 1
        '
        'chkMonitorMe
        '
        Me.chkMonitorMe.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkMonitorMe.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMonitorMe.Location = New System.Drawing.Point(398, 28)
        Me.chkMonitorMe.Name = "chkMonitorMe"
        Me.chkMonitorMe.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkMonitorMe.Size = New System.Drawing.Size(104, 19)
        Me.chkMonitorMe.TabIndex = 20
        Me.chkMonitorMe.Text = "Live monitoring"
        '
        'chkDefault
        '
        Me.chkDefault.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkDefault.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDefault.Location = New System.Drawing.Point(410, 6)
        Me.chkDefault.Name = "chkDefault"
        Me.chkDefault.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkDefault.Size = New System.Drawing.Size(92, 19)
        Me.chkDefault.TabIndex = 2
        Me.chkDefault.Text = "default"
        '
        'txtDescription
        '
        Me.txtDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDescription.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDescription.Location = New System.Drawing.Point(102, 27)
        Me.txtDescription.MaxLength = 200
        Me.txtDescription.Multiline = True
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(290, 21)
        Me.txtDescription.TabIndex = 3
        '
        'labDescription
        '
        Me.labDescription.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labDescription.Location = New System.Drawing.Point(8, 27)
        Me.labDescription.Name = "labDescription"
        Me.labDescription.Size = New System.Drawing.Size(88, 21)
        Me.labDescription.TabIndex = 14
        Me.labDescription.Text = "Description"
        Me.labDescription.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'labName
        '
        Me.labName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labName.Location = New System.Drawing.Point(8, 4)
        Me.labName.Name = "labName"
        Me.labName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labName.Size = New System.Drawing.Size(88, 21)
        Me.labName.TabIndex = 19
        Me.labName.Text = "Name"
        Me.labName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtName
        '
        Me.txtName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtName.Location = New System.Drawing.Point(102, 4)
        Me.txtName.MaxLength = 20
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(290, 21)
        Me.txtName.TabIndex = 1
        '
        'labHeader
        '
        Me.labHeader.BackColor = System.Drawing.Color.LightSkyBlue
        Me.labHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.labHeader.ForeColor = System.Drawing.Color.MidnightBlue
        Me.labHeader.Location = New System.Drawing.Point(0, 0)
        Me.labHeader.Name = "labHeader"
        Me.labHeader.Size = New System.Drawing.Size(216, 23)
        Me.labHeader.TabIndex = 0
        Me.labHeader.Text = "Click to edit"
        Me.labHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panConnectorList
        '
        Me.panConnectorList.Controls.Add(Me.lsvConnectors)
        Me.panConnectorList.Controls.Add(Me.labHeader)
        Me.panConnectorList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panConnectorList.Location = New System.Drawing.Point(0, 0)
        Me.panConnectorList.Name = "panConnectorList"
        Me.panConnectorList.Size = New System.Drawing.Size(216, 408)
        Me.panConnectorList.TabIndex = 44
        '
        'lsvConnectors
        '
        Me.lsvConnectors.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.lsvConnectors.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ID, Me.Connector})
        Me.lsvConnectors.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lsvConnectors.FullRowSelect = True
        Me.lsvConnectors.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lsvConnectors.Location = New System.Drawing.Point(0, 23)
        Me.lsvConnectors.MultiSelect = False
        Me.lsvConnectors.Name = "lsvConnectors"
        Me.lsvConnectors.Size = New System.Drawing.Size(216, 385)
        Me.lsvConnectors.TabIndex = 0
        Me.lsvConnectors.UseCompatibleStateImageBehavior = False
        Me.lsvConnectors.View = System.Windows.Forms.View.Details
        '
        'ID
        '
        Me.ID.Text = "ID"
        Me.ID.Width = 0
        '
        'Connector
        '
        Me.Connector.Text = "Connector"
        Me.Connector.Width = 189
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
        'frmConnectorSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(732, 438)
        Me.Controls.Add(Me.panConnectorList)
        Me.Controls.Add(Me.panRight)
        Me.Controls.Add(Me.panButtons)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(620, 400)
        Me.Name = "frmConnectorSetup"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Connector Setup"
        Me.panButtons.ResumeLayout(False)
        Me.panRight.ResumeLayout(False)
        Me.panDisplay.ResumeLayout(False)
        Me.panWebServer.ResumeLayout(False)
        Me.panWebServer.PerformLayout()
        Me.panParameter.ResumeLayout(False)
        Me.panParameter.PerformLayout()
        CType(Me.nudRetries, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMaxThreads, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudTimeOut, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudPingInterval, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudUploadInterval, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panGeneral.ResumeLayout(False)
        Me.panGeneral.PerformLayout()
        Me.panConnectorList.ResumeLayout(False)
        CType(Me.flxRoomstest, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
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
    Friend WithEvents panConnectorList As System.Windows.Forms.Panel
    Friend WithEvents labDescription As System.Windows.Forms.Label
    Friend WithEvents panParameter As System.Windows.Forms.Panel
    Friend WithEvents panGeneral As System.Windows.Forms.Panel
    Friend WithEvents colID As System.Windows.Forms.ColumnHeader
    Friend WithEvents flxRoomstest As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents labDisplays As System.Windows.Forms.Label
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents lsvDisplays As System.Windows.Forms.ListView
    Friend WithEvents cboDisplays As System.Windows.Forms.ComboBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lsvConnectors As System.Windows.Forms.ListView
    Friend WithEvents Connector As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnRemoveDisplay As System.Windows.Forms.Button
    Friend WithEvents btnAddDisplay As System.Windows.Forms.Button
    Friend WithEvents colRoom As System.Windows.Forms.ColumnHeader
    Friend WithEvents chkNotUseProxy As System.Windows.Forms.CheckBox
    Friend WithEvents chkExecuteNoFTPJobs As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkDefault As System.Windows.Forms.CheckBox
    Friend WithEvents nudPingInterval As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudUploadInterval As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents chkIgnoreStatus As System.Windows.Forms.CheckBox
    Friend WithEvents nudRetries As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents nudMaxThreads As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents nudTimeOut As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkNoFTPassiveMode As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonitorPort As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonitorMe As System.Windows.Forms.CheckBox
    Friend WithEvents panWebServer As System.Windows.Forms.Panel
    Friend WithEvents txtWebServerBaseDirectory As System.Windows.Forms.TextBox
    Friend WithEvents labUNCDirectory As System.Windows.Forms.Label
    Friend WithEvents labBasePath As System.Windows.Forms.Label
    Friend WithEvents txtWebServerBasePath As System.Windows.Forms.TextBox
    Friend WithEvents chkWebServerEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents labWebServerPort As System.Windows.Forms.Label
    Friend WithEvents txtWebServerPort As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowseBaseDirectory As System.Windows.Forms.Button
    Friend WithEvents labWebServer As System.Windows.Forms.Label
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
End Class
