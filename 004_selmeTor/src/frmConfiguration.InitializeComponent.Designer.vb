Partial Class frmConfiguration
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfiguration))
        Me.panFunction = New System.Windows.Forms.Panel
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.panFields = New System.Windows.Forms.Panel
        Me.tabConfiguration = New System.Windows.Forms.TabControl
        Me.tpgGeneral = New System.Windows.Forms.TabPage
        Me.panGeneral = New System.Windows.Forms.Panel
        Me.grpDefaultText = New System.Windows.Forms.GroupBox
        Me.labPrivateMessage = New System.Windows.Forms.Label
        Me.txtDefaultPrivateMessage = New System.Windows.Forms.TextBox
        Me.labQRCodeBookingURL = New System.Windows.Forms.Label
        Me.txtQRCodeBookingURL = New System.Windows.Forms.TextBox
        Me.labDefaultText3 = New System.Windows.Forms.Label
        Me.txtDefaultText3 = New System.Windows.Forms.TextBox
        Me.labDefaultText2 = New System.Windows.Forms.Label
        Me.txtDefaultText2 = New System.Windows.Forms.TextBox
        Me.labDefaultText1 = New System.Windows.Forms.Label
        Me.txtDefaultText1 = New System.Windows.Forms.TextBox
        Me.grpLicense = New System.Windows.Forms.GroupBox
        Me.txtHotelName = New System.Windows.Forms.TextBox
        Me.txtLicenseKey = New System.Windows.Forms.TextBox
        Me.labLicenseName = New System.Windows.Forms.Label
        Me.labLicenseKey = New System.Windows.Forms.Label
        Me.grpPublicDisplaysGeneral = New System.Windows.Forms.GroupBox
        Me.chkShowNextEvent = New System.Windows.Forms.CheckBox
        Me.ChkBoxAutoUpdate = New System.Windows.Forms.CheckBox
        Me.ChkBoxInclAllRoom = New System.Windows.Forms.CheckBox
        Me.tpgInterface = New System.Windows.Forms.TabPage
        Me.panInterface = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.chkIFCLogging = New System.Windows.Forms.CheckBox
        Me.grpIFCExchange = New System.Windows.Forms.GroupBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtIFCExchangeDomain = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtIFCExchangePassword = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtIFCExchangeAccount = New System.Windows.Forms.TextBox
        Me.cboIFCExchangeVersion = New System.Windows.Forms.ComboBox
        Me.chkIFCExchangeAutodiscover = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.grpIFCExcel = New System.Windows.Forms.GroupBox
        Me.labImportTable = New System.Windows.Forms.Label
        Me.txtIFCImportTable = New System.Windows.Forms.TextBox
        Me.grpIFCSchema = New System.Windows.Forms.GroupBox
        Me.txtIFCSeparationChar = New System.Windows.Forms.TextBox
        Me.labIFCSeparationChar = New System.Windows.Forms.Label
        Me.labIFCSchema = New System.Windows.Forms.Label
        Me.txtIFCDataSchema = New System.Windows.Forms.TextBox
        Me.grpIFCCredentials = New System.Windows.Forms.GroupBox
        Me.labIFCPassword = New System.Windows.Forms.Label
        Me.txtIFCPassword = New System.Windows.Forms.TextBox
        Me.labIFCUser = New System.Windows.Forms.Label
        Me.txtIFCUser = New System.Windows.Forms.TextBox
        Me.grpIFCGeneral = New System.Windows.Forms.GroupBox
        Me.cboIFCEncoding = New System.Windows.Forms.ComboBox
        Me.labIFCHide = New System.Windows.Forms.Label
        Me.labIFCEncoding = New System.Windows.Forms.Label
        Me.labIFCseconds = New System.Windows.Forms.Label
        Me.txtIFCPolling = New System.Windows.Forms.TextBox
        Me.labIFCAddress = New System.Windows.Forms.Label
        Me.labIFCPolling = New System.Windows.Forms.Label
        Me.txtIFCAddress = New System.Windows.Forms.TextBox
        Me.cboIFCTypes = New System.Windows.Forms.ComboBox
        Me.labInterfaceType = New System.Windows.Forms.Label
        Me.txtIFCDoNotShow = New System.Windows.Forms.TextBox
        Me.tgpUploader = New System.Windows.Forms.TabPage
        Me.panUploader = New System.Windows.Forms.Panel
        Me.grpVirtual = New System.Windows.Forms.GroupBox
        Me.labVirtual = New System.Windows.Forms.Label
        Me.txtExportPath = New System.Windows.Forms.TextBox
        Me.grpStatus = New System.Windows.Forms.GroupBox
        Me.txtFTPCheckInterval = New System.Windows.Forms.TextBox
        Me.chkTerminalStatus = New System.Windows.Forms.CheckBox
        Me.labFTPCheckInterval = New System.Windows.Forms.Label
        Me.labFTPCheckIntervalSeconds = New System.Windows.Forms.Label
        Me.grpFTP = New System.Windows.Forms.GroupBox
        Me.labFTPTimeoutSeconds = New System.Windows.Forms.Label
        Me.labFTPTimeout = New System.Windows.Forms.Label
        Me.txtFTPTimeout = New System.Windows.Forms.TextBox
        Me.tpgTiming = New System.Windows.Forms.TabPage
        Me.panTiming = New System.Windows.Forms.Panel
        Me.grpGeneralSettings = New System.Windows.Forms.GroupBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtDaysInAdvance = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.cdeDefaultEventEndTime = New C1.Win.C1Input.C1DateEdit
        Me.cdeDefaultEventStartTime = New C1.Win.C1Input.C1DateEdit
        Me.labDefaultEventEnd = New System.Windows.Forms.Label
        Me.labEventDefaultEndHour = New System.Windows.Forms.Label
        Me.labEventDefaultStartHour = New System.Windows.Forms.Label
        Me.labDefaultEventStart = New System.Windows.Forms.Label
        Me.grpPublicDisplays = New System.Windows.Forms.GroupBox
        Me.cdeNextDayEventsPublishTime = New C1.Win.C1Input.C1DateEdit
        Me.labNextDayEventHour = New System.Windows.Forms.Label
        Me.chkNextDayEventsEnabled = New System.Windows.Forms.CheckBox
        Me.labPDEventTiming = New System.Windows.Forms.Label
        Me.txtPublicPostEnd = New System.Windows.Forms.TextBox
        Me.txtPublicPreStart = New System.Windows.Forms.TextBox
        Me.labPublicPostEnd = New System.Windows.Forms.Label
        Me.labPublicPostEndMin = New System.Windows.Forms.Label
        Me.LaPublicPreStarMin = New System.Windows.Forms.Label
        Me.labPublicPreStart = New System.Windows.Forms.Label
        Me.grpRoopmDisplay = New System.Windows.Forms.GroupBox
        Me.labRDEventTiming = New System.Windows.Forms.Label
        Me.txtPostEnd = New System.Windows.Forms.TextBox
        Me.txtPreStart = New System.Windows.Forms.TextBox
        Me.labPostEnd = New System.Windows.Forms.Label
        Me.labPostMin = New System.Windows.Forms.Label
        Me.labPreStat = New System.Windows.Forms.Label
        Me.labPreStart = New System.Windows.Forms.Label
        Me.tpgSecurity = New System.Windows.Forms.TabPage
        Me.panSecurity = New System.Windows.Forms.Panel
        Me.grpSecurity = New System.Windows.Forms.GroupBox
        Me.chkSecurityEnabled = New System.Windows.Forms.CheckBox
        Me.labPINrepeat = New System.Windows.Forms.Label
        Me.labPinCode = New System.Windows.Forms.Label
        Me.txtPIN1 = New System.Windows.Forms.TextBox
        Me.txtPIN2 = New System.Windows.Forms.TextBox
        Me.tpgDatabase = New System.Windows.Forms.TabPage
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.grpDatabase = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtDBReorgHistory = New System.Windows.Forms.TextBox
        Me.tpgFiles = New System.Windows.Forms.TabPage
        Me.grpGitNET = New System.Windows.Forms.GroupBox
        Me.chkGitNETAuthRequired = New System.Windows.Forms.CheckBox
        Me.labGitNETdefaultPassword = New System.Windows.Forms.Label
        Me.txtGitNETdefaultPassword = New System.Windows.Forms.TextBox
        Me.labGitNETdefaultURL = New System.Windows.Forms.Label
        Me.txtGitNETdefaultURL = New System.Windows.Forms.TextBox
        Me.labGitNETdefaultUser = New System.Windows.Forms.Label
        Me.txtGitNETdefaultUSER = New System.Windows.Forms.TextBox
        Me.grpHTTPpath = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtHTTPdefaultURL = New System.Windows.Forms.TextBox
        Me.btnHTTPPhysicalPathBrowse = New System.Windows.Forms.Button
        Me.labHTTPPhysicalPath = New System.Windows.Forms.Label
        Me.txtHTTPPhysicalPath = New System.Windows.Forms.TextBox
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.panFunction.SuspendLayout()
        Me.panFields.SuspendLayout()
        Me.tabConfiguration.SuspendLayout()
        Me.tpgGeneral.SuspendLayout()
        Me.panGeneral.SuspendLayout()
        Me.grpDefaultText.SuspendLayout()
        Me.grpLicense.SuspendLayout()
        Me.grpPublicDisplaysGeneral.SuspendLayout()
        Me.tpgInterface.SuspendLayout()
        Me.panInterface.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.grpIFCExchange.SuspendLayout()
        Me.grpIFCExcel.SuspendLayout()
        Me.grpIFCSchema.SuspendLayout()
        Me.grpIFCCredentials.SuspendLayout()
        Me.grpIFCGeneral.SuspendLayout()
        Me.tgpUploader.SuspendLayout()
        Me.panUploader.SuspendLayout()
        Me.grpVirtual.SuspendLayout()
        Me.grpStatus.SuspendLayout()
        Me.grpFTP.SuspendLayout()
        Me.tpgTiming.SuspendLayout()
        Me.panTiming.SuspendLayout()
        Me.grpGeneralSettings.SuspendLayout()
        CType(Me.cdeDefaultEventEndTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cdeDefaultEventStartTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpPublicDisplays.SuspendLayout()
        CType(Me.cdeNextDayEventsPublishTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpRoopmDisplay.SuspendLayout()
        Me.tpgSecurity.SuspendLayout()
        Me.panSecurity.SuspendLayout()
        Me.grpSecurity.SuspendLayout()
        Me.tpgDatabase.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.grpDatabase.SuspendLayout()
        Me.tpgFiles.SuspendLayout()
        Me.grpGitNET.SuspendLayout()
        Me.grpHTTPpath.SuspendLayout()
        Me.SuspendLayout()
        '
        'panFunction
        '
        Me.panFunction.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panFunction.Controls.Add(Me.btnClose)
        Me.panFunction.Controls.Add(Me.btnSave)
        Me.panFunction.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panFunction.Location = New System.Drawing.Point(0, 425)
        Me.panFunction.Name = "panFunction"
        Me.panFunction.Size = New System.Drawing.Size(504, 32)
        Me.panFunction.TabIndex = 100
        '
        'btnClose
        '
        Me.btnClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnClose.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.Location = New System.Drawing.Point(0, 0)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(80, 28)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "Close"
        '
        'btnSave
        '
        Me.btnSave.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnSave.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSave.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSave.Location = New System.Drawing.Point(420, 0)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(80, 28)
        Me.btnSave.TabIndex = 1
        Me.btnSave.Text = "Save"
        '
        'panFields
        '
        Me.panFields.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panFields.Controls.Add(Me.tabConfiguration)
        Me.panFields.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panFields.Location = New System.Drawing.Point(0, 0)
        Me.panFields.Name = "panFields"
        Me.panFields.Size = New System.Drawing.Size(504, 425)
        Me.panFields.TabIndex = 108
        '
        'tabConfiguration
        '
        Me.tabConfiguration.Controls.Add(Me.tpgGeneral)
        Me.tabConfiguration.Controls.Add(Me.tpgInterface)
        Me.tabConfiguration.Controls.Add(Me.tgpUploader)
        Me.tabConfiguration.Controls.Add(Me.tpgTiming)
        Me.tabConfiguration.Controls.Add(Me.tpgSecurity)
        Me.tabConfiguration.Controls.Add(Me.tpgDatabase)
        Me.tabConfiguration.Controls.Add(Me.tpgFiles)
        Me.tabConfiguration.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabConfiguration.Location = New System.Drawing.Point(0, 0)
        Me.tabConfiguration.Name = "tabConfiguration"
        Me.tabConfiguration.SelectedIndex = 0
        Me.tabConfiguration.Size = New System.Drawing.Size(500, 421)
        Me.tabConfiguration.TabIndex = 0
        '
        'tpgGeneral
        '
        Me.tpgGeneral.Controls.Add(Me.panGeneral)
        Me.tpgGeneral.Location = New System.Drawing.Point(4, 22)
        Me.tpgGeneral.Name = "tpgGeneral"
        Me.tpgGeneral.Size = New System.Drawing.Size(492, 395)
        Me.tpgGeneral.TabIndex = 0
        Me.tpgGeneral.Text = "General"
        '
        'panGeneral
        '
        Me.panGeneral.Controls.Add(Me.grpDefaultText)
        Me.panGeneral.Controls.Add(Me.grpLicense)
        Me.panGeneral.Controls.Add(Me.grpPublicDisplaysGeneral)
        Me.panGeneral.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panGeneral.Location = New System.Drawing.Point(0, 0)
        Me.panGeneral.Name = "panGeneral"
        Me.panGeneral.Size = New System.Drawing.Size(492, 395)
        Me.panGeneral.TabIndex = 0
        '
        'grpDefaultText
        '
        Me.grpDefaultText.Controls.Add(Me.labPrivateMessage)
        Me.grpDefaultText.Controls.Add(Me.txtDefaultPrivateMessage)
        Me.grpDefaultText.Controls.Add(Me.labQRCodeBookingURL)
        Me.grpDefaultText.Controls.Add(Me.txtQRCodeBookingURL)
        Me.grpDefaultText.Controls.Add(Me.labDefaultText3)
        Me.grpDefaultText.Controls.Add(Me.txtDefaultText3)
        Me.grpDefaultText.Controls.Add(Me.labDefaultText2)
        Me.grpDefaultText.Controls.Add(Me.txtDefaultText2)
        Me.grpDefaultText.Controls.Add(Me.labDefaultText1)
        Me.grpDefaultText.Controls.Add(Me.txtDefaultText1)
        Me.grpDefaultText.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpDefaultText.Location = New System.Drawing.Point(0, 102)
        Me.grpDefaultText.Name = "grpDefaultText"
        Me.grpDefaultText.Size = New System.Drawing.Size(492, 173)
        Me.grpDefaultText.TabIndex = 117
        Me.grpDefaultText.TabStop = False
        Me.grpDefaultText.Text = "Default"
        '
        'labPrivateMessage
        '
        Me.labPrivateMessage.Location = New System.Drawing.Point(7, 143)
        Me.labPrivateMessage.Name = "labPrivateMessage"
        Me.labPrivateMessage.Size = New System.Drawing.Size(97, 21)
        Me.labPrivateMessage.TabIndex = 150
        Me.labPrivateMessage.Text = "Private Message"
        Me.labPrivateMessage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtDefaultPrivateMessage
        '
        Me.txtDefaultPrivateMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDefaultPrivateMessage.Location = New System.Drawing.Point(110, 143)
        Me.txtDefaultPrivateMessage.MaxLength = 255
        Me.txtDefaultPrivateMessage.Name = "txtDefaultPrivateMessage"
        Me.txtDefaultPrivateMessage.Size = New System.Drawing.Size(377, 21)
        Me.txtDefaultPrivateMessage.TabIndex = 149
        '
        'labQRCodeBookingURL
        '
        Me.labQRCodeBookingURL.Location = New System.Drawing.Point(6, 17)
        Me.labQRCodeBookingURL.Name = "labQRCodeBookingURL"
        Me.labQRCodeBookingURL.Size = New System.Drawing.Size(367, 21)
        Me.labQRCodeBookingURL.TabIndex = 148
        Me.labQRCodeBookingURL.Text = "QRCode booking URL"
        Me.labQRCodeBookingURL.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtQRCodeBookingURL
        '
        Me.txtQRCodeBookingURL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtQRCodeBookingURL.Location = New System.Drawing.Point(8, 39)
        Me.txtQRCodeBookingURL.MaxLength = 255
        Me.txtQRCodeBookingURL.Name = "txtQRCodeBookingURL"
        Me.txtQRCodeBookingURL.Size = New System.Drawing.Size(478, 21)
        Me.txtQRCodeBookingURL.TabIndex = 147
        '
        'labDefaultText3
        '
        Me.labDefaultText3.Location = New System.Drawing.Point(6, 114)
        Me.labDefaultText3.Name = "labDefaultText3"
        Me.labDefaultText3.Size = New System.Drawing.Size(85, 21)
        Me.labDefaultText3.TabIndex = 144
        Me.labDefaultText3.Text = "Text 3"
        Me.labDefaultText3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtDefaultText3
        '
        Me.txtDefaultText3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDefaultText3.Location = New System.Drawing.Point(110, 114)
        Me.txtDefaultText3.MaxLength = 255
        Me.txtDefaultText3.Name = "txtDefaultText3"
        Me.txtDefaultText3.Size = New System.Drawing.Size(376, 21)
        Me.txtDefaultText3.TabIndex = 143
        '
        'labDefaultText2
        '
        Me.labDefaultText2.Location = New System.Drawing.Point(6, 90)
        Me.labDefaultText2.Name = "labDefaultText2"
        Me.labDefaultText2.Size = New System.Drawing.Size(85, 21)
        Me.labDefaultText2.TabIndex = 142
        Me.labDefaultText2.Text = "Text 2"
        Me.labDefaultText2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtDefaultText2
        '
        Me.txtDefaultText2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDefaultText2.Location = New System.Drawing.Point(110, 90)
        Me.txtDefaultText2.MaxLength = 255
        Me.txtDefaultText2.Name = "txtDefaultText2"
        Me.txtDefaultText2.Size = New System.Drawing.Size(376, 21)
        Me.txtDefaultText2.TabIndex = 141
        '
        'labDefaultText1
        '
        Me.labDefaultText1.Location = New System.Drawing.Point(6, 66)
        Me.labDefaultText1.Name = "labDefaultText1"
        Me.labDefaultText1.Size = New System.Drawing.Size(85, 21)
        Me.labDefaultText1.TabIndex = 140
        Me.labDefaultText1.Text = "Text 1"
        Me.labDefaultText1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtDefaultText1
        '
        Me.txtDefaultText1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDefaultText1.Location = New System.Drawing.Point(110, 66)
        Me.txtDefaultText1.MaxLength = 255
        Me.txtDefaultText1.Name = "txtDefaultText1"
        Me.txtDefaultText1.Size = New System.Drawing.Size(376, 21)
        Me.txtDefaultText1.TabIndex = 139
        '
        'grpLicense
        '
        Me.grpLicense.Controls.Add(Me.txtHotelName)
        Me.grpLicense.Controls.Add(Me.txtLicenseKey)
        Me.grpLicense.Controls.Add(Me.labLicenseName)
        Me.grpLicense.Controls.Add(Me.labLicenseKey)
        Me.grpLicense.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpLicense.Location = New System.Drawing.Point(0, 0)
        Me.grpLicense.Name = "grpLicense"
        Me.grpLicense.Size = New System.Drawing.Size(492, 102)
        Me.grpLicense.TabIndex = 118
        Me.grpLicense.TabStop = False
        '
        'txtHotelName
        '
        Me.txtHotelName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtHotelName.Location = New System.Drawing.Point(8, 36)
        Me.txtHotelName.Name = "txtHotelName"
        Me.txtHotelName.Size = New System.Drawing.Size(478, 21)
        Me.txtHotelName.TabIndex = 1
        Me.txtHotelName.Text = "netMAX Demo"
        '
        'txtLicenseKey
        '
        Me.txtLicenseKey.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLicenseKey.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLicenseKey.Location = New System.Drawing.Point(8, 76)
        Me.txtLicenseKey.Name = "txtLicenseKey"
        Me.txtLicenseKey.Size = New System.Drawing.Size(478, 20)
        Me.txtLicenseKey.TabIndex = 2
        '
        'labLicenseName
        '
        Me.labLicenseName.Location = New System.Drawing.Point(6, 12)
        Me.labLicenseName.Name = "labLicenseName"
        Me.labLicenseName.Size = New System.Drawing.Size(86, 21)
        Me.labLicenseName.TabIndex = 112
        Me.labLicenseName.Text = "Property Name"
        Me.labLicenseName.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'labLicenseKey
        '
        Me.labLicenseKey.Location = New System.Drawing.Point(6, 52)
        Me.labLicenseKey.Name = "labLicenseKey"
        Me.labLicenseKey.Size = New System.Drawing.Size(86, 21)
        Me.labLicenseKey.TabIndex = 116
        Me.labLicenseKey.Text = "License Key"
        Me.labLicenseKey.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'grpPublicDisplaysGeneral
        '
        Me.grpPublicDisplaysGeneral.Controls.Add(Me.chkShowNextEvent)
        Me.grpPublicDisplaysGeneral.Controls.Add(Me.ChkBoxAutoUpdate)
        Me.grpPublicDisplaysGeneral.Controls.Add(Me.ChkBoxInclAllRoom)
        Me.grpPublicDisplaysGeneral.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.grpPublicDisplaysGeneral.Location = New System.Drawing.Point(0, 351)
        Me.grpPublicDisplaysGeneral.Name = "grpPublicDisplaysGeneral"
        Me.grpPublicDisplaysGeneral.Size = New System.Drawing.Size(492, 44)
        Me.grpPublicDisplaysGeneral.TabIndex = 3
        Me.grpPublicDisplaysGeneral.TabStop = False
        Me.grpPublicDisplaysGeneral.Text = "Displays"
        '
        'chkShowNextEvent
        '
        Me.chkShowNextEvent.Checked = True
        Me.chkShowNextEvent.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowNextEvent.Location = New System.Drawing.Point(136, 18)
        Me.chkShowNextEvent.Name = "chkShowNextEvent"
        Me.chkShowNextEvent.Size = New System.Drawing.Size(120, 21)
        Me.chkShowNextEvent.TabIndex = 141
        Me.chkShowNextEvent.Text = "Show Next Event"
        '
        'ChkBoxAutoUpdate
        '
        Me.ChkBoxAutoUpdate.Checked = True
        Me.ChkBoxAutoUpdate.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkBoxAutoUpdate.Location = New System.Drawing.Point(8, 18)
        Me.ChkBoxAutoUpdate.Name = "ChkBoxAutoUpdate"
        Me.ChkBoxAutoUpdate.Size = New System.Drawing.Size(114, 21)
        Me.ChkBoxAutoUpdate.TabIndex = 2
        Me.ChkBoxAutoUpdate.Text = "Automatic update"
        '
        'ChkBoxInclAllRoom
        '
        Me.ChkBoxInclAllRoom.Checked = True
        Me.ChkBoxInclAllRoom.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkBoxInclAllRoom.Location = New System.Drawing.Point(268, 18)
        Me.ChkBoxInclAllRoom.Name = "ChkBoxInclAllRoom"
        Me.ChkBoxInclAllRoom.Size = New System.Drawing.Size(106, 21)
        Me.ChkBoxInclAllRoom.TabIndex = 1
        Me.ChkBoxInclAllRoom.Text = "Include all room"
        '
        'tpgInterface
        '
        Me.tpgInterface.Controls.Add(Me.panInterface)
        Me.tpgInterface.Location = New System.Drawing.Point(4, 22)
        Me.tpgInterface.Name = "tpgInterface"
        Me.tpgInterface.Size = New System.Drawing.Size(492, 395)
        Me.tpgInterface.TabIndex = 2
        Me.tpgInterface.Text = "Interface"
        '
        'panInterface
        '
        Me.panInterface.Controls.Add(Me.Panel2)
        Me.panInterface.Controls.Add(Me.grpIFCExchange)
        Me.panInterface.Controls.Add(Me.grpIFCExcel)
        Me.panInterface.Controls.Add(Me.grpIFCSchema)
        Me.panInterface.Controls.Add(Me.grpIFCCredentials)
        Me.panInterface.Controls.Add(Me.grpIFCGeneral)
        Me.panInterface.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panInterface.Location = New System.Drawing.Point(0, 0)
        Me.panInterface.Name = "panInterface"
        Me.panInterface.Size = New System.Drawing.Size(492, 395)
        Me.panInterface.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.chkIFCLogging)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 362)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(492, 33)
        Me.Panel2.TabIndex = 6
        '
        'chkIFCLogging
        '
        Me.chkIFCLogging.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkIFCLogging.Location = New System.Drawing.Point(398, 8)
        Me.chkIFCLogging.Name = "chkIFCLogging"
        Me.chkIFCLogging.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkIFCLogging.Size = New System.Drawing.Size(88, 21)
        Me.chkIFCLogging.TabIndex = 3
        Me.chkIFCLogging.Text = "Log enabled"
        '
        'grpIFCExchange
        '
        Me.grpIFCExchange.Controls.Add(Me.Label7)
        Me.grpIFCExchange.Controls.Add(Me.txtIFCExchangeDomain)
        Me.grpIFCExchange.Controls.Add(Me.Label3)
        Me.grpIFCExchange.Controls.Add(Me.txtIFCExchangePassword)
        Me.grpIFCExchange.Controls.Add(Me.Label6)
        Me.grpIFCExchange.Controls.Add(Me.txtIFCExchangeAccount)
        Me.grpIFCExchange.Controls.Add(Me.cboIFCExchangeVersion)
        Me.grpIFCExchange.Controls.Add(Me.chkIFCExchangeAutodiscover)
        Me.grpIFCExchange.Controls.Add(Me.Label2)
        Me.grpIFCExchange.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpIFCExchange.Location = New System.Drawing.Point(0, 249)
        Me.grpIFCExchange.Name = "grpIFCExchange"
        Me.grpIFCExchange.Size = New System.Drawing.Size(492, 91)
        Me.grpIFCExchange.TabIndex = 5
        Me.grpIFCExchange.TabStop = False
        Me.grpIFCExchange.Text = "Microsoft Exchange"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 65)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(84, 21)
        Me.Label7.TabIndex = 148
        Me.Label7.Text = "Domain"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtIFCExchangeDomain
        '
        Me.txtIFCExchangeDomain.Location = New System.Drawing.Point(96, 65)
        Me.txtIFCExchangeDomain.MaxLength = 100
        Me.txtIFCExchangeDomain.Name = "txtIFCExchangeDomain"
        Me.txtIFCExchangeDomain.Size = New System.Drawing.Size(160, 21)
        Me.txtIFCExchangeDomain.TabIndex = 147
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.Location = New System.Drawing.Point(305, 39)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(66, 21)
        Me.Label3.TabIndex = 146
        Me.Label3.Text = "Password"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtIFCExchangePassword
        '
        Me.txtIFCExchangePassword.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtIFCExchangePassword.Location = New System.Drawing.Point(375, 40)
        Me.txtIFCExchangePassword.MaxLength = 100
        Me.txtIFCExchangePassword.Name = "txtIFCExchangePassword"
        Me.txtIFCExchangePassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtIFCExchangePassword.Size = New System.Drawing.Size(110, 21)
        Me.txtIFCExchangePassword.TabIndex = 144
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(7, 40)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(85, 21)
        Me.Label6.TabIndex = 145
        Me.Label6.Text = "Account"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtIFCExchangeAccount
        '
        Me.txtIFCExchangeAccount.Location = New System.Drawing.Point(96, 40)
        Me.txtIFCExchangeAccount.MaxLength = 100
        Me.txtIFCExchangeAccount.Name = "txtIFCExchangeAccount"
        Me.txtIFCExchangeAccount.Size = New System.Drawing.Size(160, 21)
        Me.txtIFCExchangeAccount.TabIndex = 143
        '
        'cboIFCExchangeVersion
        '
        Me.cboIFCExchangeVersion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboIFCExchangeVersion.Location = New System.Drawing.Point(96, 15)
        Me.cboIFCExchangeVersion.Name = "cboIFCExchangeVersion"
        Me.cboIFCExchangeVersion.Size = New System.Drawing.Size(160, 21)
        Me.cboIFCExchangeVersion.TabIndex = 1
        '
        'chkIFCExchangeAutodiscover
        '
        Me.chkIFCExchangeAutodiscover.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkIFCExchangeAutodiscover.Location = New System.Drawing.Point(336, 16)
        Me.chkIFCExchangeAutodiscover.Name = "chkIFCExchangeAutodiscover"
        Me.chkIFCExchangeAutodiscover.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkIFCExchangeAutodiscover.Size = New System.Drawing.Size(149, 21)
        Me.chkIFCExchangeAutodiscover.TabIndex = 2
        Me.chkIFCExchangeAutodiscover.Text = "Auto discover CSA"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(6, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(85, 21)
        Me.Label2.TabIndex = 140
        Me.Label2.Text = "Server version"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'grpIFCExcel
        '
        Me.grpIFCExcel.Controls.Add(Me.labImportTable)
        Me.grpIFCExcel.Controls.Add(Me.txtIFCImportTable)
        Me.grpIFCExcel.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpIFCExcel.Location = New System.Drawing.Point(0, 205)
        Me.grpIFCExcel.Name = "grpIFCExcel"
        Me.grpIFCExcel.Size = New System.Drawing.Size(492, 44)
        Me.grpIFCExcel.TabIndex = 4
        Me.grpIFCExcel.TabStop = False
        Me.grpIFCExcel.Text = "Microsoft Excel"
        '
        'labImportTable
        '
        Me.labImportTable.Location = New System.Drawing.Point(6, 16)
        Me.labImportTable.Name = "labImportTable"
        Me.labImportTable.Size = New System.Drawing.Size(85, 21)
        Me.labImportTable.TabIndex = 140
        Me.labImportTable.Text = "Import table"
        Me.labImportTable.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtIFCImportTable
        '
        Me.txtIFCImportTable.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtIFCImportTable.Location = New System.Drawing.Point(96, 16)
        Me.txtIFCImportTable.MaxLength = 255
        Me.txtIFCImportTable.Name = "txtIFCImportTable"
        Me.txtIFCImportTable.Size = New System.Drawing.Size(389, 21)
        Me.txtIFCImportTable.TabIndex = 1
        Me.txtIFCImportTable.Text = "Sheet1"
        '
        'grpIFCSchema
        '
        Me.grpIFCSchema.Controls.Add(Me.txtIFCSeparationChar)
        Me.grpIFCSchema.Controls.Add(Me.labIFCSeparationChar)
        Me.grpIFCSchema.Controls.Add(Me.labIFCSchema)
        Me.grpIFCSchema.Controls.Add(Me.txtIFCDataSchema)
        Me.grpIFCSchema.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpIFCSchema.Location = New System.Drawing.Point(0, 122)
        Me.grpIFCSchema.Name = "grpIFCSchema"
        Me.grpIFCSchema.Size = New System.Drawing.Size(492, 83)
        Me.grpIFCSchema.TabIndex = 3
        Me.grpIFCSchema.TabStop = False
        '
        'txtIFCSeparationChar
        '
        Me.txtIFCSeparationChar.Location = New System.Drawing.Point(96, 11)
        Me.txtIFCSeparationChar.MaxLength = 2
        Me.txtIFCSeparationChar.Name = "txtIFCSeparationChar"
        Me.txtIFCSeparationChar.Size = New System.Drawing.Size(34, 21)
        Me.txtIFCSeparationChar.TabIndex = 137
        Me.txtIFCSeparationChar.Text = "9"
        Me.txtIFCSeparationChar.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'labIFCSeparationChar
        '
        Me.labIFCSeparationChar.Location = New System.Drawing.Point(8, 10)
        Me.labIFCSeparationChar.Name = "labIFCSeparationChar"
        Me.labIFCSeparationChar.Size = New System.Drawing.Size(84, 21)
        Me.labIFCSeparationChar.TabIndex = 138
        Me.labIFCSeparationChar.Text = "Separation char"
        Me.labIFCSeparationChar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labIFCSchema
        '
        Me.labIFCSchema.Location = New System.Drawing.Point(7, 35)
        Me.labIFCSchema.Name = "labIFCSchema"
        Me.labIFCSchema.Size = New System.Drawing.Size(85, 21)
        Me.labIFCSchema.TabIndex = 136
        Me.labIFCSchema.Text = "Schema"
        Me.labIFCSchema.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtIFCDataSchema
        '
        Me.txtIFCDataSchema.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtIFCDataSchema.Location = New System.Drawing.Point(96, 35)
        Me.txtIFCDataSchema.MaxLength = 255
        Me.txtIFCDataSchema.Multiline = True
        Me.txtIFCDataSchema.Name = "txtIFCDataSchema"
        Me.txtIFCDataSchema.Size = New System.Drawing.Size(389, 46)
        Me.txtIFCDataSchema.TabIndex = 1
        Me.txtIFCDataSchema.Text = "0:CCMID,1:RoomName,2:DateTimeFrom,3:DateTimeTo,4:Notes1,5:Notes2,6:Notes3,7:Time" & _
            "Stamp"
        '
        'grpIFCCredentials
        '
        Me.grpIFCCredentials.Controls.Add(Me.labIFCPassword)
        Me.grpIFCCredentials.Controls.Add(Me.txtIFCPassword)
        Me.grpIFCCredentials.Controls.Add(Me.labIFCUser)
        Me.grpIFCCredentials.Controls.Add(Me.txtIFCUser)
        Me.grpIFCCredentials.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpIFCCredentials.Location = New System.Drawing.Point(0, 86)
        Me.grpIFCCredentials.Name = "grpIFCCredentials"
        Me.grpIFCCredentials.Size = New System.Drawing.Size(492, 36)
        Me.grpIFCCredentials.TabIndex = 2
        Me.grpIFCCredentials.TabStop = False
        '
        'labIFCPassword
        '
        Me.labIFCPassword.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labIFCPassword.Location = New System.Drawing.Point(305, 10)
        Me.labIFCPassword.Name = "labIFCPassword"
        Me.labIFCPassword.Size = New System.Drawing.Size(66, 21)
        Me.labIFCPassword.TabIndex = 142
        Me.labIFCPassword.Text = "Password"
        Me.labIFCPassword.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtIFCPassword
        '
        Me.txtIFCPassword.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtIFCPassword.Location = New System.Drawing.Point(375, 10)
        Me.txtIFCPassword.MaxLength = 100
        Me.txtIFCPassword.Name = "txtIFCPassword"
        Me.txtIFCPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtIFCPassword.Size = New System.Drawing.Size(110, 21)
        Me.txtIFCPassword.TabIndex = 2
        '
        'labIFCUser
        '
        Me.labIFCUser.Location = New System.Drawing.Point(7, 10)
        Me.labIFCUser.Name = "labIFCUser"
        Me.labIFCUser.Size = New System.Drawing.Size(85, 21)
        Me.labIFCUser.TabIndex = 140
        Me.labIFCUser.Text = "User"
        Me.labIFCUser.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtIFCUser
        '
        Me.txtIFCUser.Location = New System.Drawing.Point(96, 10)
        Me.txtIFCUser.MaxLength = 100
        Me.txtIFCUser.Name = "txtIFCUser"
        Me.txtIFCUser.Size = New System.Drawing.Size(110, 21)
        Me.txtIFCUser.TabIndex = 1
        '
        'grpIFCGeneral
        '
        Me.grpIFCGeneral.Controls.Add(Me.cboIFCEncoding)
        Me.grpIFCGeneral.Controls.Add(Me.labIFCHide)
        Me.grpIFCGeneral.Controls.Add(Me.labIFCEncoding)
        Me.grpIFCGeneral.Controls.Add(Me.labIFCseconds)
        Me.grpIFCGeneral.Controls.Add(Me.txtIFCPolling)
        Me.grpIFCGeneral.Controls.Add(Me.labIFCAddress)
        Me.grpIFCGeneral.Controls.Add(Me.labIFCPolling)
        Me.grpIFCGeneral.Controls.Add(Me.txtIFCAddress)
        Me.grpIFCGeneral.Controls.Add(Me.cboIFCTypes)
        Me.grpIFCGeneral.Controls.Add(Me.labInterfaceType)
        Me.grpIFCGeneral.Controls.Add(Me.txtIFCDoNotShow)
        Me.grpIFCGeneral.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpIFCGeneral.Location = New System.Drawing.Point(0, 0)
        Me.grpIFCGeneral.Name = "grpIFCGeneral"
        Me.grpIFCGeneral.Size = New System.Drawing.Size(492, 86)
        Me.grpIFCGeneral.TabIndex = 1
        Me.grpIFCGeneral.TabStop = False
        '
        'cboIFCEncoding
        '
        Me.cboIFCEncoding.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboIFCEncoding.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboIFCEncoding.Location = New System.Drawing.Point(375, 61)
        Me.cboIFCEncoding.Name = "cboIFCEncoding"
        Me.cboIFCEncoding.Size = New System.Drawing.Size(110, 21)
        Me.cboIFCEncoding.TabIndex = 141
        '
        'labIFCHide
        '
        Me.labIFCHide.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labIFCHide.Location = New System.Drawing.Point(136, 61)
        Me.labIFCHide.Name = "labIFCHide"
        Me.labIFCHide.Size = New System.Drawing.Size(114, 21)
        Me.labIFCHide.TabIndex = 128
        Me.labIFCHide.Text = "Deny publishing"
        Me.labIFCHide.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labIFCEncoding
        '
        Me.labIFCEncoding.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labIFCEncoding.Location = New System.Drawing.Point(302, 61)
        Me.labIFCEncoding.Name = "labIFCEncoding"
        Me.labIFCEncoding.Size = New System.Drawing.Size(69, 21)
        Me.labIFCEncoding.TabIndex = 142
        Me.labIFCEncoding.Text = "Encoding"
        Me.labIFCEncoding.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labIFCseconds
        '
        Me.labIFCseconds.Location = New System.Drawing.Point(132, 61)
        Me.labIFCseconds.Name = "labIFCseconds"
        Me.labIFCseconds.Size = New System.Drawing.Size(49, 21)
        Me.labIFCseconds.TabIndex = 126
        Me.labIFCseconds.Text = "sec"
        Me.labIFCseconds.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtIFCPolling
        '
        Me.txtIFCPolling.Location = New System.Drawing.Point(96, 61)
        Me.txtIFCPolling.MaxLength = 4
        Me.txtIFCPolling.Name = "txtIFCPolling"
        Me.txtIFCPolling.Size = New System.Drawing.Size(34, 21)
        Me.txtIFCPolling.TabIndex = 3
        Me.txtIFCPolling.Text = "90"
        Me.txtIFCPolling.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'labIFCAddress
        '
        Me.labIFCAddress.Location = New System.Drawing.Point(7, 36)
        Me.labIFCAddress.Name = "labIFCAddress"
        Me.labIFCAddress.Size = New System.Drawing.Size(85, 21)
        Me.labIFCAddress.TabIndex = 122
        Me.labIFCAddress.Text = "URL / Path"
        Me.labIFCAddress.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labIFCPolling
        '
        Me.labIFCPolling.Location = New System.Drawing.Point(8, 61)
        Me.labIFCPolling.Name = "labIFCPolling"
        Me.labIFCPolling.Size = New System.Drawing.Size(84, 21)
        Me.labIFCPolling.TabIndex = 123
        Me.labIFCPolling.Text = "Polling interval"
        Me.labIFCPolling.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtIFCAddress
        '
        Me.txtIFCAddress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtIFCAddress.Location = New System.Drawing.Point(96, 36)
        Me.txtIFCAddress.MaxLength = 255
        Me.txtIFCAddress.Name = "txtIFCAddress"
        Me.txtIFCAddress.Size = New System.Drawing.Size(389, 21)
        Me.txtIFCAddress.TabIndex = 2
        '
        'cboIFCTypes
        '
        Me.cboIFCTypes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboIFCTypes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboIFCTypes.Location = New System.Drawing.Point(96, 11)
        Me.cboIFCTypes.Name = "cboIFCTypes"
        Me.cboIFCTypes.Size = New System.Drawing.Size(389, 21)
        Me.cboIFCTypes.TabIndex = 1
        '
        'labInterfaceType
        '
        Me.labInterfaceType.Location = New System.Drawing.Point(7, 11)
        Me.labInterfaceType.Name = "labInterfaceType"
        Me.labInterfaceType.Size = New System.Drawing.Size(85, 21)
        Me.labInterfaceType.TabIndex = 119
        Me.labInterfaceType.Text = "Type"
        Me.labInterfaceType.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtIFCDoNotShow
        '
        Me.txtIFCDoNotShow.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtIFCDoNotShow.Location = New System.Drawing.Point(256, 61)
        Me.txtIFCDoNotShow.MaxLength = 5
        Me.txtIFCDoNotShow.Name = "txtIFCDoNotShow"
        Me.txtIFCDoNotShow.Size = New System.Drawing.Size(33, 21)
        Me.txtIFCDoNotShow.TabIndex = 4
        Me.txtIFCDoNotShow.Text = "./."
        Me.txtIFCDoNotShow.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tgpUploader
        '
        Me.tgpUploader.Controls.Add(Me.panUploader)
        Me.tgpUploader.Location = New System.Drawing.Point(4, 22)
        Me.tgpUploader.Name = "tgpUploader"
        Me.tgpUploader.Size = New System.Drawing.Size(492, 395)
        Me.tgpUploader.TabIndex = 5
        Me.tgpUploader.Text = "Uploader"
        '
        'panUploader
        '
        Me.panUploader.Controls.Add(Me.grpVirtual)
        Me.panUploader.Controls.Add(Me.grpStatus)
        Me.panUploader.Controls.Add(Me.grpFTP)
        Me.panUploader.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panUploader.Location = New System.Drawing.Point(0, 0)
        Me.panUploader.Name = "panUploader"
        Me.panUploader.Size = New System.Drawing.Size(492, 395)
        Me.panUploader.TabIndex = 124
        '
        'grpVirtual
        '
        Me.grpVirtual.Controls.Add(Me.labVirtual)
        Me.grpVirtual.Controls.Add(Me.txtExportPath)
        Me.grpVirtual.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpVirtual.Location = New System.Drawing.Point(0, 116)
        Me.grpVirtual.Name = "grpVirtual"
        Me.grpVirtual.Size = New System.Drawing.Size(492, 44)
        Me.grpVirtual.TabIndex = 3
        Me.grpVirtual.TabStop = False
        Me.grpVirtual.Text = "Virtual displays"
        '
        'labVirtual
        '
        Me.labVirtual.Location = New System.Drawing.Point(6, 18)
        Me.labVirtual.Name = "labVirtual"
        Me.labVirtual.Size = New System.Drawing.Size(88, 21)
        Me.labVirtual.TabIndex = 125
        Me.labVirtual.Text = "Export Path"
        Me.labVirtual.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtExportPath
        '
        Me.txtExportPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtExportPath.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtExportPath.Location = New System.Drawing.Point(96, 18)
        Me.txtExportPath.MaxLength = 255
        Me.txtExportPath.Name = "txtExportPath"
        Me.txtExportPath.Size = New System.Drawing.Size(390, 21)
        Me.txtExportPath.TabIndex = 1
        '
        'grpStatus
        '
        Me.grpStatus.Controls.Add(Me.txtFTPCheckInterval)
        Me.grpStatus.Controls.Add(Me.chkTerminalStatus)
        Me.grpStatus.Controls.Add(Me.labFTPCheckInterval)
        Me.grpStatus.Controls.Add(Me.labFTPCheckIntervalSeconds)
        Me.grpStatus.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpStatus.Location = New System.Drawing.Point(0, 44)
        Me.grpStatus.Name = "grpStatus"
        Me.grpStatus.Size = New System.Drawing.Size(492, 72)
        Me.grpStatus.TabIndex = 2
        Me.grpStatus.TabStop = False
        Me.grpStatus.Text = "Terminal control"
        '
        'txtFTPCheckInterval
        '
        Me.txtFTPCheckInterval.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFTPCheckInterval.Location = New System.Drawing.Point(98, 46)
        Me.txtFTPCheckInterval.MaxLength = 3
        Me.txtFTPCheckInterval.Name = "txtFTPCheckInterval"
        Me.txtFTPCheckInterval.Size = New System.Drawing.Size(26, 21)
        Me.txtFTPCheckInterval.TabIndex = 2
        Me.txtFTPCheckInterval.Text = "10"
        Me.txtFTPCheckInterval.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'chkTerminalStatus
        '
        Me.chkTerminalStatus.Location = New System.Drawing.Point(6, 20)
        Me.chkTerminalStatus.Name = "chkTerminalStatus"
        Me.chkTerminalStatus.Size = New System.Drawing.Size(148, 21)
        Me.chkTerminalStatus.TabIndex = 1
        Me.chkTerminalStatus.Text = "Check terminal status"
        '
        'labFTPCheckInterval
        '
        Me.labFTPCheckInterval.Location = New System.Drawing.Point(6, 46)
        Me.labFTPCheckInterval.Name = "labFTPCheckInterval"
        Me.labFTPCheckInterval.Size = New System.Drawing.Size(88, 21)
        Me.labFTPCheckInterval.TabIndex = 134
        Me.labFTPCheckInterval.Text = "Interval"
        Me.labFTPCheckInterval.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'labFTPCheckIntervalSeconds
        '
        Me.labFTPCheckIntervalSeconds.Location = New System.Drawing.Point(126, 46)
        Me.labFTPCheckIntervalSeconds.Name = "labFTPCheckIntervalSeconds"
        Me.labFTPCheckIntervalSeconds.Size = New System.Drawing.Size(25, 21)
        Me.labFTPCheckIntervalSeconds.TabIndex = 135
        Me.labFTPCheckIntervalSeconds.Text = "sec"
        Me.labFTPCheckIntervalSeconds.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'grpFTP
        '
        Me.grpFTP.Controls.Add(Me.labFTPTimeoutSeconds)
        Me.grpFTP.Controls.Add(Me.labFTPTimeout)
        Me.grpFTP.Controls.Add(Me.txtFTPTimeout)
        Me.grpFTP.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpFTP.Location = New System.Drawing.Point(0, 0)
        Me.grpFTP.Name = "grpFTP"
        Me.grpFTP.Size = New System.Drawing.Size(492, 44)
        Me.grpFTP.TabIndex = 1
        Me.grpFTP.TabStop = False
        Me.grpFTP.Text = "FTP"
        '
        'labFTPTimeoutSeconds
        '
        Me.labFTPTimeoutSeconds.Location = New System.Drawing.Point(126, 18)
        Me.labFTPTimeoutSeconds.Name = "labFTPTimeoutSeconds"
        Me.labFTPTimeoutSeconds.Size = New System.Drawing.Size(25, 21)
        Me.labFTPTimeoutSeconds.TabIndex = 131
        Me.labFTPTimeoutSeconds.Text = "sec"
        Me.labFTPTimeoutSeconds.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'labFTPTimeout
        '
        Me.labFTPTimeout.Location = New System.Drawing.Point(6, 18)
        Me.labFTPTimeout.Name = "labFTPTimeout"
        Me.labFTPTimeout.Size = New System.Drawing.Size(88, 21)
        Me.labFTPTimeout.TabIndex = 125
        Me.labFTPTimeout.Text = "Timeout"
        Me.labFTPTimeout.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtFTPTimeout
        '
        Me.txtFTPTimeout.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFTPTimeout.Location = New System.Drawing.Point(98, 18)
        Me.txtFTPTimeout.MaxLength = 3
        Me.txtFTPTimeout.Name = "txtFTPTimeout"
        Me.txtFTPTimeout.Size = New System.Drawing.Size(26, 21)
        Me.txtFTPTimeout.TabIndex = 1
        Me.txtFTPTimeout.Text = "30"
        Me.txtFTPTimeout.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tpgTiming
        '
        Me.tpgTiming.Controls.Add(Me.panTiming)
        Me.tpgTiming.Location = New System.Drawing.Point(4, 22)
        Me.tpgTiming.Name = "tpgTiming"
        Me.tpgTiming.Size = New System.Drawing.Size(492, 395)
        Me.tpgTiming.TabIndex = 1
        Me.tpgTiming.Text = "Timing"
        '
        'panTiming
        '
        Me.panTiming.Controls.Add(Me.grpGeneralSettings)
        Me.panTiming.Controls.Add(Me.grpPublicDisplays)
        Me.panTiming.Controls.Add(Me.grpRoopmDisplay)
        Me.panTiming.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panTiming.Location = New System.Drawing.Point(0, 0)
        Me.panTiming.Name = "panTiming"
        Me.panTiming.Size = New System.Drawing.Size(492, 395)
        Me.panTiming.TabIndex = 0
        '
        'grpGeneralSettings
        '
        Me.grpGeneralSettings.Controls.Add(Me.Label8)
        Me.grpGeneralSettings.Controls.Add(Me.txtDaysInAdvance)
        Me.grpGeneralSettings.Controls.Add(Me.Label9)
        Me.grpGeneralSettings.Controls.Add(Me.cdeDefaultEventEndTime)
        Me.grpGeneralSettings.Controls.Add(Me.cdeDefaultEventStartTime)
        Me.grpGeneralSettings.Controls.Add(Me.labDefaultEventEnd)
        Me.grpGeneralSettings.Controls.Add(Me.labEventDefaultEndHour)
        Me.grpGeneralSettings.Controls.Add(Me.labEventDefaultStartHour)
        Me.grpGeneralSettings.Controls.Add(Me.labDefaultEventStart)
        Me.grpGeneralSettings.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpGeneralSettings.Location = New System.Drawing.Point(0, 164)
        Me.grpGeneralSettings.Name = "grpGeneralSettings"
        Me.grpGeneralSettings.Size = New System.Drawing.Size(492, 98)
        Me.grpGeneralSettings.TabIndex = 120
        Me.grpGeneralSettings.TabStop = False
        Me.grpGeneralSettings.Text = "General Settings"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(6, 69)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(152, 21)
        Me.Label8.TabIndex = 141
        Me.Label8.Text = "Create screens up to"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtDaysInAdvance
        '
        Me.txtDaysInAdvance.Location = New System.Drawing.Point(160, 69)
        Me.txtDaysInAdvance.MaxLength = 2
        Me.txtDaysInAdvance.Name = "txtDaysInAdvance"
        Me.txtDaysInAdvance.Size = New System.Drawing.Size(26, 21)
        Me.txtDaysInAdvance.TabIndex = 139
        Me.txtDaysInAdvance.Text = "5"
        Me.txtDaysInAdvance.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(188, 69)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(155, 21)
        Me.Label9.TabIndex = 140
        Me.Label9.Text = "days in advance"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cdeDefaultEventEndTime
        '
        Me.cdeDefaultEventEndTime.Calendar.DayNameLength = 1
        CType(Me.cdeDefaultEventEndTime, C1.Win.C1Input.C1TextBox).CustomFormat = "HH':'mm"
        Me.cdeDefaultEventEndTime.FormatType = C1.Win.C1Input.FormatTypeEnum.CustomFormat
        Me.cdeDefaultEventEndTime.Location = New System.Drawing.Point(160, 42)
        Me.cdeDefaultEventEndTime.Name = "cdeDefaultEventEndTime"
        Me.cdeDefaultEventEndTime.Size = New System.Drawing.Size(56, 21)
        Me.cdeDefaultEventEndTime.TabIndex = 138
        CType(Me.cdeDefaultEventEndTime, C1.Win.C1Input.C1TextBox).Tag = Nothing
        CType(Me.cdeDefaultEventEndTime, C1.Win.C1Input.C1TextBox).Value = New Date(2008, 10, 6, 18, 0, 0, 0)
        Me.cdeDefaultEventEndTime.VisibleButtons = C1.Win.C1Input.DropDownControlButtonFlags.UpDown
        '
        'cdeDefaultEventStartTime
        '
        Me.cdeDefaultEventStartTime.Calendar.DayNameLength = 1
        CType(Me.cdeDefaultEventStartTime, C1.Win.C1Input.C1TextBox).CustomFormat = "HH':'mm"
        Me.cdeDefaultEventStartTime.FormatType = C1.Win.C1Input.FormatTypeEnum.CustomFormat
        Me.cdeDefaultEventStartTime.Location = New System.Drawing.Point(160, 16)
        Me.cdeDefaultEventStartTime.Name = "cdeDefaultEventStartTime"
        Me.cdeDefaultEventStartTime.Size = New System.Drawing.Size(56, 21)
        Me.cdeDefaultEventStartTime.TabIndex = 137
        CType(Me.cdeDefaultEventStartTime, C1.Win.C1Input.C1TextBox).Tag = Nothing
        CType(Me.cdeDefaultEventStartTime, C1.Win.C1Input.C1TextBox).Value = New Date(2008, 10, 6, 18, 0, 0, 0)
        Me.cdeDefaultEventStartTime.VisibleButtons = C1.Win.C1Input.DropDownControlButtonFlags.UpDown
        '
        'labDefaultEventEnd
        '
        Me.labDefaultEventEnd.Location = New System.Drawing.Point(6, 42)
        Me.labDefaultEventEnd.Name = "labDefaultEventEnd"
        Me.labDefaultEventEnd.Size = New System.Drawing.Size(112, 21)
        Me.labDefaultEventEnd.TabIndex = 134
        Me.labDefaultEventEnd.Text = "Event end default"
        Me.labDefaultEventEnd.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'labEventDefaultEndHour
        '
        Me.labEventDefaultEndHour.Location = New System.Drawing.Point(218, 42)
        Me.labEventDefaultEndHour.Name = "labEventDefaultEndHour"
        Me.labEventDefaultEndHour.Size = New System.Drawing.Size(25, 21)
        Me.labEventDefaultEndHour.TabIndex = 131
        Me.labEventDefaultEndHour.Text = "h"
        Me.labEventDefaultEndHour.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'labEventDefaultStartHour
        '
        Me.labEventDefaultStartHour.Location = New System.Drawing.Point(218, 16)
        Me.labEventDefaultStartHour.Name = "labEventDefaultStartHour"
        Me.labEventDefaultStartHour.Size = New System.Drawing.Size(25, 21)
        Me.labEventDefaultStartHour.TabIndex = 130
        Me.labEventDefaultStartHour.Text = "h"
        Me.labEventDefaultStartHour.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'labDefaultEventStart
        '
        Me.labDefaultEventStart.Location = New System.Drawing.Point(6, 16)
        Me.labDefaultEventStart.Name = "labDefaultEventStart"
        Me.labDefaultEventStart.Size = New System.Drawing.Size(112, 21)
        Me.labDefaultEventStart.TabIndex = 132
        Me.labDefaultEventStart.Text = "Event start default"
        Me.labDefaultEventStart.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'grpPublicDisplays
        '
        Me.grpPublicDisplays.Controls.Add(Me.cdeNextDayEventsPublishTime)
        Me.grpPublicDisplays.Controls.Add(Me.labNextDayEventHour)
        Me.grpPublicDisplays.Controls.Add(Me.chkNextDayEventsEnabled)
        Me.grpPublicDisplays.Controls.Add(Me.labPDEventTiming)
        Me.grpPublicDisplays.Controls.Add(Me.txtPublicPostEnd)
        Me.grpPublicDisplays.Controls.Add(Me.txtPublicPreStart)
        Me.grpPublicDisplays.Controls.Add(Me.labPublicPostEnd)
        Me.grpPublicDisplays.Controls.Add(Me.labPublicPostEndMin)
        Me.grpPublicDisplays.Controls.Add(Me.LaPublicPreStarMin)
        Me.grpPublicDisplays.Controls.Add(Me.labPublicPreStart)
        Me.grpPublicDisplays.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpPublicDisplays.Location = New System.Drawing.Point(0, 68)
        Me.grpPublicDisplays.Name = "grpPublicDisplays"
        Me.grpPublicDisplays.Size = New System.Drawing.Size(492, 96)
        Me.grpPublicDisplays.TabIndex = 119
        Me.grpPublicDisplays.TabStop = False
        Me.grpPublicDisplays.Text = "Public Displays"
        '
        'cdeNextDayEventsPublishTime
        '
        Me.cdeNextDayEventsPublishTime.Calendar.DayNameLength = 1
        CType(Me.cdeNextDayEventsPublishTime, C1.Win.C1Input.C1TextBox).CustomFormat = "HH':'mm"
        CType(Me.cdeNextDayEventsPublishTime, C1.Win.C1Input.C1TextBox).Enabled = False
        Me.cdeNextDayEventsPublishTime.FormatType = C1.Win.C1Input.FormatTypeEnum.CustomFormat
        Me.cdeNextDayEventsPublishTime.Location = New System.Drawing.Point(160, 70)
        Me.cdeNextDayEventsPublishTime.Name = "cdeNextDayEventsPublishTime"
        Me.cdeNextDayEventsPublishTime.Size = New System.Drawing.Size(56, 21)
        Me.cdeNextDayEventsPublishTime.TabIndex = 137
        CType(Me.cdeNextDayEventsPublishTime, C1.Win.C1Input.C1TextBox).Tag = Nothing
        CType(Me.cdeNextDayEventsPublishTime, C1.Win.C1Input.C1TextBox).Value = New Date(2008, 10, 6, 18, 0, 0, 0)
        Me.cdeNextDayEventsPublishTime.VisibleButtons = C1.Win.C1Input.DropDownControlButtonFlags.UpDown
        '
        'labNextDayEventHour
        '
        Me.labNextDayEventHour.Location = New System.Drawing.Point(218, 70)
        Me.labNextDayEventHour.Name = "labNextDayEventHour"
        Me.labNextDayEventHour.Size = New System.Drawing.Size(25, 21)
        Me.labNextDayEventHour.TabIndex = 136
        Me.labNextDayEventHour.Text = "h"
        Me.labNextDayEventHour.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkNextDayEventsEnabled
        '
        Me.chkNextDayEventsEnabled.Location = New System.Drawing.Point(8, 70)
        Me.chkNextDayEventsEnabled.Name = "chkNextDayEventsEnabled"
        Me.chkNextDayEventsEnabled.Size = New System.Drawing.Size(150, 21)
        Me.chkNextDayEventsEnabled.TabIndex = 135
        Me.chkNextDayEventsEnabled.Text = "Show next day events at"
        '
        'labPDEventTiming
        '
        Me.labPDEventTiming.Location = New System.Drawing.Point(6, 16)
        Me.labPDEventTiming.Name = "labPDEventTiming"
        Me.labPDEventTiming.Size = New System.Drawing.Size(86, 21)
        Me.labPDEventTiming.TabIndex = 133
        Me.labPDEventTiming.Text = "Event Timing"
        Me.labPDEventTiming.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtPublicPostEnd
        '
        Me.txtPublicPostEnd.Location = New System.Drawing.Point(160, 42)
        Me.txtPublicPostEnd.MaxLength = 3
        Me.txtPublicPostEnd.Name = "txtPublicPostEnd"
        Me.txtPublicPostEnd.Size = New System.Drawing.Size(26, 21)
        Me.txtPublicPostEnd.TabIndex = 2
        Me.txtPublicPostEnd.Text = "0"
        Me.txtPublicPostEnd.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtPublicPreStart
        '
        Me.txtPublicPreStart.Location = New System.Drawing.Point(160, 16)
        Me.txtPublicPreStart.MaxLength = 3
        Me.txtPublicPreStart.Name = "txtPublicPreStart"
        Me.txtPublicPreStart.Size = New System.Drawing.Size(26, 21)
        Me.txtPublicPreStart.TabIndex = 1
        Me.txtPublicPreStart.Text = "60"
        Me.txtPublicPreStart.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'labPublicPostEnd
        '
        Me.labPublicPostEnd.Location = New System.Drawing.Point(106, 42)
        Me.labPublicPostEnd.Name = "labPublicPostEnd"
        Me.labPublicPostEnd.Size = New System.Drawing.Size(52, 21)
        Me.labPublicPostEnd.TabIndex = 134
        Me.labPublicPostEnd.Text = "Post end"
        Me.labPublicPostEnd.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labPublicPostEndMin
        '
        Me.labPublicPostEndMin.Location = New System.Drawing.Point(188, 42)
        Me.labPublicPostEndMin.Name = "labPublicPostEndMin"
        Me.labPublicPostEndMin.Size = New System.Drawing.Size(25, 21)
        Me.labPublicPostEndMin.TabIndex = 131
        Me.labPublicPostEndMin.Text = "min"
        Me.labPublicPostEndMin.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LaPublicPreStarMin
        '
        Me.LaPublicPreStarMin.Location = New System.Drawing.Point(188, 16)
        Me.LaPublicPreStarMin.Name = "LaPublicPreStarMin"
        Me.LaPublicPreStarMin.Size = New System.Drawing.Size(25, 21)
        Me.LaPublicPreStarMin.TabIndex = 130
        Me.LaPublicPreStarMin.Text = "min"
        Me.LaPublicPreStarMin.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'labPublicPreStart
        '
        Me.labPublicPreStart.Location = New System.Drawing.Point(106, 16)
        Me.labPublicPreStart.Name = "labPublicPreStart"
        Me.labPublicPreStart.Size = New System.Drawing.Size(52, 21)
        Me.labPublicPreStart.TabIndex = 132
        Me.labPublicPreStart.Text = "Pre start"
        Me.labPublicPreStart.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'grpRoopmDisplay
        '
        Me.grpRoopmDisplay.Controls.Add(Me.labRDEventTiming)
        Me.grpRoopmDisplay.Controls.Add(Me.txtPostEnd)
        Me.grpRoopmDisplay.Controls.Add(Me.txtPreStart)
        Me.grpRoopmDisplay.Controls.Add(Me.labPostEnd)
        Me.grpRoopmDisplay.Controls.Add(Me.labPostMin)
        Me.grpRoopmDisplay.Controls.Add(Me.labPreStat)
        Me.grpRoopmDisplay.Controls.Add(Me.labPreStart)
        Me.grpRoopmDisplay.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpRoopmDisplay.Location = New System.Drawing.Point(0, 0)
        Me.grpRoopmDisplay.Name = "grpRoopmDisplay"
        Me.grpRoopmDisplay.Size = New System.Drawing.Size(492, 68)
        Me.grpRoopmDisplay.TabIndex = 118
        Me.grpRoopmDisplay.TabStop = False
        Me.grpRoopmDisplay.Text = "Room Displays"
        '
        'labRDEventTiming
        '
        Me.labRDEventTiming.Location = New System.Drawing.Point(6, 16)
        Me.labRDEventTiming.Name = "labRDEventTiming"
        Me.labRDEventTiming.Size = New System.Drawing.Size(86, 21)
        Me.labRDEventTiming.TabIndex = 125
        Me.labRDEventTiming.Text = "Event timing"
        Me.labRDEventTiming.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtPostEnd
        '
        Me.txtPostEnd.Location = New System.Drawing.Point(160, 42)
        Me.txtPostEnd.MaxLength = 3
        Me.txtPostEnd.Name = "txtPostEnd"
        Me.txtPostEnd.Size = New System.Drawing.Size(26, 21)
        Me.txtPostEnd.TabIndex = 2
        Me.txtPostEnd.Text = "0"
        Me.txtPostEnd.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtPreStart
        '
        Me.txtPreStart.Location = New System.Drawing.Point(160, 16)
        Me.txtPreStart.MaxLength = 3
        Me.txtPreStart.Name = "txtPreStart"
        Me.txtPreStart.Size = New System.Drawing.Size(26, 21)
        Me.txtPreStart.TabIndex = 1
        Me.txtPreStart.Text = "60"
        Me.txtPreStart.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'labPostEnd
        '
        Me.labPostEnd.Location = New System.Drawing.Point(106, 42)
        Me.labPostEnd.Name = "labPostEnd"
        Me.labPostEnd.Size = New System.Drawing.Size(52, 21)
        Me.labPostEnd.TabIndex = 127
        Me.labPostEnd.Text = "Post end"
        Me.labPostEnd.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labPostMin
        '
        Me.labPostMin.Location = New System.Drawing.Point(188, 42)
        Me.labPostMin.Name = "labPostMin"
        Me.labPostMin.Size = New System.Drawing.Size(25, 21)
        Me.labPostMin.TabIndex = 121
        Me.labPostMin.Text = "min"
        Me.labPostMin.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'labPreStat
        '
        Me.labPreStat.Location = New System.Drawing.Point(188, 16)
        Me.labPreStat.Name = "labPreStat"
        Me.labPreStat.Size = New System.Drawing.Size(25, 21)
        Me.labPreStat.TabIndex = 119
        Me.labPreStat.Text = "min"
        Me.labPreStat.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'labPreStart
        '
        Me.labPreStart.Location = New System.Drawing.Point(106, 16)
        Me.labPreStart.Name = "labPreStart"
        Me.labPreStart.Size = New System.Drawing.Size(52, 21)
        Me.labPreStart.TabIndex = 122
        Me.labPreStart.Text = "Pre start"
        Me.labPreStart.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tpgSecurity
        '
        Me.tpgSecurity.Controls.Add(Me.panSecurity)
        Me.tpgSecurity.Location = New System.Drawing.Point(4, 22)
        Me.tpgSecurity.Name = "tpgSecurity"
        Me.tpgSecurity.Size = New System.Drawing.Size(492, 395)
        Me.tpgSecurity.TabIndex = 4
        Me.tpgSecurity.Text = "Security"
        '
        'panSecurity
        '
        Me.panSecurity.Controls.Add(Me.grpSecurity)
        Me.panSecurity.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panSecurity.Location = New System.Drawing.Point(0, 0)
        Me.panSecurity.Name = "panSecurity"
        Me.panSecurity.Size = New System.Drawing.Size(492, 395)
        Me.panSecurity.TabIndex = 0
        '
        'grpSecurity
        '
        Me.grpSecurity.Controls.Add(Me.chkSecurityEnabled)
        Me.grpSecurity.Controls.Add(Me.labPINrepeat)
        Me.grpSecurity.Controls.Add(Me.labPinCode)
        Me.grpSecurity.Controls.Add(Me.txtPIN1)
        Me.grpSecurity.Controls.Add(Me.txtPIN2)
        Me.grpSecurity.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpSecurity.Location = New System.Drawing.Point(0, 0)
        Me.grpSecurity.Name = "grpSecurity"
        Me.grpSecurity.Size = New System.Drawing.Size(492, 42)
        Me.grpSecurity.TabIndex = 121
        Me.grpSecurity.TabStop = False
        Me.grpSecurity.Text = "Security"
        '
        'chkSecurityEnabled
        '
        Me.chkSecurityEnabled.Location = New System.Drawing.Point(6, 16)
        Me.chkSecurityEnabled.Name = "chkSecurityEnabled"
        Me.chkSecurityEnabled.Size = New System.Drawing.Size(88, 21)
        Me.chkSecurityEnabled.TabIndex = 126
        Me.chkSecurityEnabled.Text = "enabled"
        '
        'labPINrepeat
        '
        Me.labPINrepeat.Location = New System.Drawing.Point(284, 16)
        Me.labPINrepeat.Name = "labPINrepeat"
        Me.labPINrepeat.Size = New System.Drawing.Size(46, 21)
        Me.labPINrepeat.TabIndex = 119
        Me.labPINrepeat.Text = "repeat"
        Me.labPINrepeat.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labPinCode
        '
        Me.labPinCode.Location = New System.Drawing.Point(148, 16)
        Me.labPinCode.Name = "labPinCode"
        Me.labPinCode.Size = New System.Drawing.Size(86, 21)
        Me.labPinCode.TabIndex = 125
        Me.labPinCode.Text = "PIN code"
        Me.labPinCode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPIN1
        '
        Me.txtPIN1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPIN1.Location = New System.Drawing.Point(238, 16)
        Me.txtPIN1.MaxLength = 4
        Me.txtPIN1.Name = "txtPIN1"
        Me.txtPIN1.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPIN1.Size = New System.Drawing.Size(40, 21)
        Me.txtPIN1.TabIndex = 1
        Me.txtPIN1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtPIN2
        '
        Me.txtPIN2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPIN2.Location = New System.Drawing.Point(334, 16)
        Me.txtPIN2.MaxLength = 4
        Me.txtPIN2.Name = "txtPIN2"
        Me.txtPIN2.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPIN2.Size = New System.Drawing.Size(40, 21)
        Me.txtPIN2.TabIndex = 2
        Me.txtPIN2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tpgDatabase
        '
        Me.tpgDatabase.Controls.Add(Me.Panel1)
        Me.tpgDatabase.Location = New System.Drawing.Point(4, 22)
        Me.tpgDatabase.Name = "tpgDatabase"
        Me.tpgDatabase.Size = New System.Drawing.Size(492, 395)
        Me.tpgDatabase.TabIndex = 3
        Me.tpgDatabase.Text = "Database"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.grpDatabase)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(492, 395)
        Me.Panel1.TabIndex = 123
        '
        'grpDatabase
        '
        Me.grpDatabase.Controls.Add(Me.Label4)
        Me.grpDatabase.Controls.Add(Me.Label5)
        Me.grpDatabase.Controls.Add(Me.txtDBReorgHistory)
        Me.grpDatabase.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpDatabase.Location = New System.Drawing.Point(0, 0)
        Me.grpDatabase.Name = "grpDatabase"
        Me.grpDatabase.Size = New System.Drawing.Size(492, 44)
        Me.grpDatabase.TabIndex = 1
        Me.grpDatabase.TabStop = False
        Me.grpDatabase.Text = "Reorganisation"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 18)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(128, 21)
        Me.Label4.TabIndex = 119
        Me.Label4.Text = "Delete events older than"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(172, 18)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(34, 21)
        Me.Label5.TabIndex = 121
        Me.Label5.Text = "days"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtDBReorgHistory
        '
        Me.txtDBReorgHistory.Location = New System.Drawing.Point(140, 18)
        Me.txtDBReorgHistory.MaxLength = 4
        Me.txtDBReorgHistory.Name = "txtDBReorgHistory"
        Me.txtDBReorgHistory.Size = New System.Drawing.Size(32, 21)
        Me.txtDBReorgHistory.TabIndex = 1
        Me.txtDBReorgHistory.Text = "30"
        Me.txtDBReorgHistory.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tpgFiles
        '
        Me.tpgFiles.Controls.Add(Me.grpGitNET)
        Me.tpgFiles.Controls.Add(Me.grpHTTPpath)
        Me.tpgFiles.Location = New System.Drawing.Point(4, 22)
        Me.tpgFiles.Name = "tpgFiles"
        Me.tpgFiles.Size = New System.Drawing.Size(492, 395)
        Me.tpgFiles.TabIndex = 6
        Me.tpgFiles.Text = "Files"
        '
        'grpGitNET
        '
        Me.grpGitNET.Controls.Add(Me.chkGitNETAuthRequired)
        Me.grpGitNET.Controls.Add(Me.labGitNETdefaultPassword)
        Me.grpGitNET.Controls.Add(Me.txtGitNETdefaultPassword)
        Me.grpGitNET.Controls.Add(Me.labGitNETdefaultURL)
        Me.grpGitNET.Controls.Add(Me.txtGitNETdefaultURL)
        Me.grpGitNET.Controls.Add(Me.labGitNETdefaultUser)
        Me.grpGitNET.Controls.Add(Me.txtGitNETdefaultUSER)
        Me.grpGitNET.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpGitNET.Location = New System.Drawing.Point(0, 70)
        Me.grpGitNET.Name = "grpGitNET"
        Me.grpGitNET.Size = New System.Drawing.Size(492, 120)
        Me.grpGitNET.TabIndex = 123
        Me.grpGitNET.TabStop = False
        Me.grpGitNET.Text = "Get it from the NET"
        '
        'chkGitNETAuthRequired
        '
        Me.chkGitNETAuthRequired.Location = New System.Drawing.Point(97, 44)
        Me.chkGitNETAuthRequired.Name = "chkGitNETAuthRequired"
        Me.chkGitNETAuthRequired.Size = New System.Drawing.Size(186, 21)
        Me.chkGitNETAuthRequired.TabIndex = 2
        Me.chkGitNETAuthRequired.Text = "Authentication required"
        '
        'labGitNETdefaultPassword
        '
        Me.labGitNETdefaultPassword.Location = New System.Drawing.Point(6, 92)
        Me.labGitNETdefaultPassword.Name = "labGitNETdefaultPassword"
        Me.labGitNETdefaultPassword.Size = New System.Drawing.Size(85, 21)
        Me.labGitNETdefaultPassword.TabIndex = 141
        Me.labGitNETdefaultPassword.Text = "Password"
        Me.labGitNETdefaultPassword.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtGitNETdefaultPassword
        '
        Me.txtGitNETdefaultPassword.Enabled = False
        Me.txtGitNETdefaultPassword.Location = New System.Drawing.Point(96, 92)
        Me.txtGitNETdefaultPassword.MaxLength = 50
        Me.txtGitNETdefaultPassword.Name = "txtGitNETdefaultPassword"
        Me.txtGitNETdefaultPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtGitNETdefaultPassword.Size = New System.Drawing.Size(188, 21)
        Me.txtGitNETdefaultPassword.TabIndex = 4
        '
        'labGitNETdefaultURL
        '
        Me.labGitNETdefaultURL.Location = New System.Drawing.Point(6, 16)
        Me.labGitNETdefaultURL.Name = "labGitNETdefaultURL"
        Me.labGitNETdefaultURL.Size = New System.Drawing.Size(85, 21)
        Me.labGitNETdefaultURL.TabIndex = 139
        Me.labGitNETdefaultURL.Text = "Default URL"
        Me.labGitNETdefaultURL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtGitNETdefaultURL
        '
        Me.txtGitNETdefaultURL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtGitNETdefaultURL.Location = New System.Drawing.Point(96, 16)
        Me.txtGitNETdefaultURL.MaxLength = 255
        Me.txtGitNETdefaultURL.Name = "txtGitNETdefaultURL"
        Me.txtGitNETdefaultURL.Size = New System.Drawing.Size(390, 21)
        Me.txtGitNETdefaultURL.TabIndex = 1
        '
        'labGitNETdefaultUser
        '
        Me.labGitNETdefaultUser.Location = New System.Drawing.Point(6, 66)
        Me.labGitNETdefaultUser.Name = "labGitNETdefaultUser"
        Me.labGitNETdefaultUser.Size = New System.Drawing.Size(85, 21)
        Me.labGitNETdefaultUser.TabIndex = 136
        Me.labGitNETdefaultUser.Text = "Default User"
        Me.labGitNETdefaultUser.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtGitNETdefaultUSER
        '
        Me.txtGitNETdefaultUSER.Enabled = False
        Me.txtGitNETdefaultUSER.Location = New System.Drawing.Point(96, 66)
        Me.txtGitNETdefaultUSER.MaxLength = 50
        Me.txtGitNETdefaultUSER.Name = "txtGitNETdefaultUSER"
        Me.txtGitNETdefaultUSER.Size = New System.Drawing.Size(188, 21)
        Me.txtGitNETdefaultUSER.TabIndex = 3
        '
        'grpHTTPpath
        '
        Me.grpHTTPpath.Controls.Add(Me.Label1)
        Me.grpHTTPpath.Controls.Add(Me.txtHTTPdefaultURL)
        Me.grpHTTPpath.Controls.Add(Me.btnHTTPPhysicalPathBrowse)
        Me.grpHTTPpath.Controls.Add(Me.labHTTPPhysicalPath)
        Me.grpHTTPpath.Controls.Add(Me.txtHTTPPhysicalPath)
        Me.grpHTTPpath.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpHTTPpath.Location = New System.Drawing.Point(0, 0)
        Me.grpHTTPpath.Name = "grpHTTPpath"
        Me.grpHTTPpath.Size = New System.Drawing.Size(492, 70)
        Me.grpHTTPpath.TabIndex = 122
        Me.grpHTTPpath.TabStop = False
        Me.grpHTTPpath.Text = "HTTP"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(6, 42)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 21)
        Me.Label1.TabIndex = 139
        Me.Label1.Text = "Default URL"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtHTTPdefaultURL
        '
        Me.txtHTTPdefaultURL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtHTTPdefaultURL.Location = New System.Drawing.Point(96, 42)
        Me.txtHTTPdefaultURL.MaxLength = 255
        Me.txtHTTPdefaultURL.Name = "txtHTTPdefaultURL"
        Me.txtHTTPdefaultURL.Size = New System.Drawing.Size(390, 21)
        Me.txtHTTPdefaultURL.TabIndex = 3
        '
        'btnHTTPPhysicalPathBrowse
        '
        Me.btnHTTPPhysicalPathBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHTTPPhysicalPathBrowse.Location = New System.Drawing.Point(416, 16)
        Me.btnHTTPPhysicalPathBrowse.Name = "btnHTTPPhysicalPathBrowse"
        Me.btnHTTPPhysicalPathBrowse.Size = New System.Drawing.Size(70, 20)
        Me.btnHTTPPhysicalPathBrowse.TabIndex = 2
        Me.btnHTTPPhysicalPathBrowse.Text = "Browse"
        '
        'labHTTPPhysicalPath
        '
        Me.labHTTPPhysicalPath.Location = New System.Drawing.Point(6, 16)
        Me.labHTTPPhysicalPath.Name = "labHTTPPhysicalPath"
        Me.labHTTPPhysicalPath.Size = New System.Drawing.Size(85, 21)
        Me.labHTTPPhysicalPath.TabIndex = 136
        Me.labHTTPPhysicalPath.Text = "Physical path"
        Me.labHTTPPhysicalPath.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtHTTPPhysicalPath
        '
        Me.txtHTTPPhysicalPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtHTTPPhysicalPath.Location = New System.Drawing.Point(96, 16)
        Me.txtHTTPPhysicalPath.MaxLength = 255
        Me.txtHTTPPhysicalPath.Name = "txtHTTPPhysicalPath"
        Me.txtHTTPPhysicalPath.Size = New System.Drawing.Size(314, 21)
        Me.txtHTTPPhysicalPath.TabIndex = 1
        '
        'frmConfiguration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(504, 457)
        Me.Controls.Add(Me.panFields)
        Me.Controls.Add(Me.panFunction)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(400, 400)
        Me.Name = "frmConfiguration"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "viewMAX Director Configuration "
        Me.panFunction.ResumeLayout(False)
        Me.panFields.ResumeLayout(False)
        Me.tabConfiguration.ResumeLayout(False)
        Me.tpgGeneral.ResumeLayout(False)
        Me.panGeneral.ResumeLayout(False)
        Me.grpDefaultText.ResumeLayout(False)
        Me.grpDefaultText.PerformLayout()
        Me.grpLicense.ResumeLayout(False)
        Me.grpLicense.PerformLayout()
        Me.grpPublicDisplaysGeneral.ResumeLayout(False)
        Me.tpgInterface.ResumeLayout(False)
        Me.panInterface.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.grpIFCExchange.ResumeLayout(False)
        Me.grpIFCExchange.PerformLayout()
        Me.grpIFCExcel.ResumeLayout(False)
        Me.grpIFCExcel.PerformLayout()
        Me.grpIFCSchema.ResumeLayout(False)
        Me.grpIFCSchema.PerformLayout()
        Me.grpIFCCredentials.ResumeLayout(False)
        Me.grpIFCCredentials.PerformLayout()
        Me.grpIFCGeneral.ResumeLayout(False)
        Me.grpIFCGeneral.PerformLayout()
        Me.tgpUploader.ResumeLayout(False)
        Me.panUploader.ResumeLayout(False)
        Me.grpVirtual.ResumeLayout(False)
        Me.grpVirtual.PerformLayout()
        Me.grpStatus.ResumeLayout(False)
        Me.grpStatus.PerformLayout()
        Me.grpFTP.ResumeLayout(False)
        Me.grpFTP.PerformLayout()
        Me.tpgTiming.ResumeLayout(False)
        Me.panTiming.ResumeLayout(False)
        Me.grpGeneralSettings.ResumeLayout(False)
        Me.grpGeneralSettings.PerformLayout()
        CType(Me.cdeDefaultEventEndTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cdeDefaultEventStartTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpPublicDisplays.ResumeLayout(False)
        Me.grpPublicDisplays.PerformLayout()
        CType(Me.cdeNextDayEventsPublishTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpRoopmDisplay.ResumeLayout(False)
        Me.grpRoopmDisplay.PerformLayout()
        Me.tpgSecurity.ResumeLayout(False)
        Me.panSecurity.ResumeLayout(False)
        Me.grpSecurity.ResumeLayout(False)
        Me.grpSecurity.PerformLayout()
        Me.tpgDatabase.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.grpDatabase.ResumeLayout(False)
        Me.grpDatabase.PerformLayout()
        Me.tpgFiles.ResumeLayout(False)
        Me.grpGitNET.ResumeLayout(False)
        Me.grpGitNET.PerformLayout()
        Me.grpHTTPpath.ResumeLayout(False)
        Me.grpHTTPpath.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
