Partial Class frmDesigner
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDesigner))
        Me.panFunction = New System.Windows.Forms.Panel
        Me.btnExit = New System.Windows.Forms.Button
        Me.btnNew = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.panTabs = New System.Windows.Forms.Panel
        Me.tabMain = New System.Windows.Forms.TabControl
        Me.tapGeneral = New System.Windows.Forms.TabPage
        Me.tabGeneral = New System.Windows.Forms.TabControl
        Me.tabRoom = New System.Windows.Forms.TabPage
        Me.grpRoomDisplay = New System.Windows.Forms.GroupBox
        Me.labNextEventTemplate = New System.Windows.Forms.Label
        Me.cboNextEventTemplate = New System.Windows.Forms.ComboBox
        Me.chkHideText = New System.Windows.Forms.CheckBox
        Me.tabPublic = New System.Windows.Forms.TabPage
        Me.grpPublicDisplay = New System.Windows.Forms.GroupBox
        Me.labOrderBy = New System.Windows.Forms.Label
        Me.cboSortOrder = New System.Windows.Forms.ComboBox
        Me.labLCOThreshold = New System.Windows.Forms.Label
        Me.txtLowOccupancyRowsThreshold = New System.Windows.Forms.TextBox
        Me.labColumsWidth = New System.Windows.Forms.Label
        Me.txtColumnsWidth = New System.Windows.Forms.TextBox
        Me.labColumnsWidth = New System.Windows.Forms.Label
        Me.txtColumnsPerRow = New System.Windows.Forms.TextBox
        Me.labRowsHeight = New System.Windows.Forms.Label
        Me.txtRowsHeight = New System.Windows.Forms.TextBox
        Me.cboStartTemplate = New System.Windows.Forms.ComboBox
        Me.labStartTemplate = New System.Windows.Forms.Label
        Me.labSeconds = New System.Windows.Forms.Label
        Me.labBlendingTime = New System.Windows.Forms.Label
        Me.txtBlendingTime = New System.Windows.Forms.TextBox
        Me.labBlending = New System.Windows.Forms.Label
        Me.cboBlendingTypes = New System.Windows.Forms.ComboBox
        Me.labMaxRowsHeight = New System.Windows.Forms.Label
        Me.txtMaxRowsPerScreen = New System.Windows.Forms.TextBox
        Me.labLowOccupancy = New System.Windows.Forms.Label
        Me.cboLowOccupancyTemplate = New System.Windows.Forms.ComboBox
        Me.tabGroup = New System.Windows.Forms.TabPage
        Me.grpGroupDisplay = New System.Windows.Forms.GroupBox
        Me.chkGroupAllowSplit = New System.Windows.Forms.CheckBox
        Me.labGroupSpacing = New System.Windows.Forms.Label
        Me.txtGroupSpacing = New System.Windows.Forms.TextBox
        Me.chkGroupShowAll = New System.Windows.Forms.CheckBox
        Me.labGroupHeight = New System.Windows.Forms.Label
        Me.txtGroupSectionHeight = New System.Windows.Forms.TextBox
        Me.labMaxRowsPerGroup = New System.Windows.Forms.Label
        Me.txtGroupMaxRows = New System.Windows.Forms.TextBox
        Me.tapScreen = New System.Windows.Forms.TabPage
        Me.panScreen = New System.Windows.Forms.Panel
        Me.panScreenGradient = New System.Windows.Forms.Panel
        Me.picTransparent = New System.Windows.Forms.PictureBox
        Me.panGradient2 = New System.Windows.Forms.Panel
        Me.LabCol2 = New System.Windows.Forms.Label
        Me.txtColor2 = New System.Windows.Forms.TextBox
        Me.cboGradient = New System.Windows.Forms.ComboBox
        Me.btnSecondColor = New System.Windows.Forms.Button
        Me.LabGradient = New System.Windows.Forms.Label
        Me.panGradient1 = New System.Windows.Forms.Panel
        Me.txtColor1 = New System.Windows.Forms.TextBox
        Me.btnFirstColor = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.pamGradient = New System.Windows.Forms.Panel
        Me.radScreenTransparent = New System.Windows.Forms.RadioButton
        Me.radColor1 = New System.Windows.Forms.RadioButton
        Me.radColor2 = New System.Windows.Forms.RadioButton
        Me.panScreenTexture = New System.Windows.Forms.Panel
        Me.picScreenTexture = New System.Windows.Forms.PictureBox
        Me.panSelectScreenTexture = New System.Windows.Forms.Panel
        Me.btnRemoveScreenTexture = New System.Windows.Forms.Button
        Me.btnSelectTexture = New System.Windows.Forms.Button
        Me.Label9 = New System.Windows.Forms.Label
        Me.panScreenImage = New System.Windows.Forms.Panel
        Me.picScreenPicture = New System.Windows.Forms.PictureBox
        Me.panScreenSelectPicture = New System.Windows.Forms.Panel
        Me.btnRemoveScreenPicture = New System.Windows.Forms.Button
        Me.Label11 = New System.Windows.Forms.Label
        Me.btnSelectBGPicture = New System.Windows.Forms.Button
        Me.panScreenTypeSelect = New System.Windows.Forms.Panel
        Me.radScreenGradient = New System.Windows.Forms.RadioButton
        Me.radScreenTexture = New System.Windows.Forms.RadioButton
        Me.radScreenImage = New System.Windows.Forms.RadioButton
        Me.tapObject = New System.Windows.Forms.TabPage
        Me.panTextProperties = New System.Windows.Forms.Panel
        Me.grpTextColor = New System.Windows.Forms.GroupBox
        Me.labTextFGColor = New System.Windows.Forms.Label
        Me.txtFGcolor = New System.Windows.Forms.TextBox
        Me.btnTextFGColor = New System.Windows.Forms.Button
        Me.chkTextBGTransparent = New System.Windows.Forms.CheckBox
        Me.txtBGcolor = New System.Windows.Forms.TextBox
        Me.labTextBGColor = New System.Windows.Forms.Label
        Me.btnTextBGColor = New System.Windows.Forms.Button
        Me.grpTextStyle = New System.Windows.Forms.GroupBox
        Me.labTextFontSet = New System.Windows.Forms.Label
        Me.labFont = New System.Windows.Forms.Label
        Me.labTextAlign = New System.Windows.Forms.Label
        Me.cboTextAlign = New System.Windows.Forms.ComboBox
        Me.txtTextFontSize = New System.Windows.Forms.TextBox
        Me.txtTextFont = New System.Windows.Forms.TextBox
        Me.btnTextFont = New System.Windows.Forms.Button
        Me.panTextSelect = New System.Windows.Forms.Panel
        Me.panTextList = New System.Windows.Forms.Panel
        Me.lstObjects = New System.Windows.Forms.ListBox
        Me.panTextButton = New System.Windows.Forms.Panel
        Me.btnCopyObject = New System.Windows.Forms.Button
        Me.btnDeleteObject = New System.Windows.Forms.Button
        Me.btnAddObject = New System.Windows.Forms.Button
        Me.panTextEdit = New System.Windows.Forms.Panel
        Me.btnTextFormula = New System.Windows.Forms.Button
        Me.txtTexEdit = New System.Windows.Forms.TextBox
        Me.labEditText = New System.Windows.Forms.Label
        Me.tapPicture = New System.Windows.Forms.TabPage
        Me.panPictureList = New System.Windows.Forms.Panel
        Me.lstPictures = New System.Windows.Forms.ListBox
        Me.panPictureButton = New System.Windows.Forms.Panel
        Me.btnPictureDelete = New System.Windows.Forms.Button
        Me.btnPictureAdd = New System.Windows.Forms.Button
        Me.panPictureSelect = New System.Windows.Forms.Panel
        Me.PictureShowSelPic = New System.Windows.Forms.PictureBox
        Me.btnPictureSelect = New System.Windows.Forms.Button
        Me.labPictureSelect = New System.Windows.Forms.Label
        Me.GroupBox8 = New System.Windows.Forms.GroupBox
        Me.cboPictureSizeMode = New System.Windows.Forms.ComboBox
        Me.panPosition = New System.Windows.Forms.Panel
        Me.nudWidth = New System.Windows.Forms.NumericUpDown
        Me.nudHeight = New System.Windows.Forms.NumericUpDown
        Me.nudLeft = New System.Windows.Forms.NumericUpDown
        Me.nudTop = New System.Windows.Forms.NumericUpDown
        Me.labWidth = New System.Windows.Forms.Label
        Me.labHeight = New System.Windows.Forms.Label
        Me.labLeft = New System.Windows.Forms.Label
        Me.labTop = New System.Windows.Forms.Label
        Me.labHeader = New System.Windows.Forms.Label
        Me.panHeader = New System.Windows.Forms.Panel
        Me.panStatusLED = New System.Windows.Forms.Panel
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtStatusLEDLevel = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnStatusLEDColor = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtName = New System.Windows.Forms.TextBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.cboScreenSize = New System.Windows.Forms.ComboBox
        Me.labScreenSize = New System.Windows.Forms.Label
        Me.panStatusLEDColor = New System.Windows.Forms.Panel
        Me.panEditor = New System.Windows.Forms.Panel
        Me.picEditor = New System.Windows.Forms.PictureBox
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.FontDialog1 = New System.Windows.Forms.FontDialog
        Me.PictureEditor = New System.Windows.Forms.PictureBox
        Me.FormChangedComponent1 = New FormChangedComponent(Me.components)
        Me.panFunction.SuspendLayout()
        Me.panTabs.SuspendLayout()
        Me.tabMain.SuspendLayout()
        Me.tapGeneral.SuspendLayout()
        Me.tabGeneral.SuspendLayout()
        Me.tabRoom.SuspendLayout()
        Me.grpRoomDisplay.SuspendLayout()
        Me.tabPublic.SuspendLayout()
        Me.grpPublicDisplay.SuspendLayout()
        Me.tabGroup.SuspendLayout()
        Me.grpGroupDisplay.SuspendLayout()
        Me.tapScreen.SuspendLayout()
        Me.panScreen.SuspendLayout()
        Me.panScreenGradient.SuspendLayout()
        CType(Me.picTransparent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panGradient2.SuspendLayout()
        Me.panGradient1.SuspendLayout()
        Me.pamGradient.SuspendLayout()
        Me.panScreenTexture.SuspendLayout()
        CType(Me.picScreenTexture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panSelectScreenTexture.SuspendLayout()
        Me.panScreenImage.SuspendLayout()
        CType(Me.picScreenPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panScreenSelectPicture.SuspendLayout()
        Me.panScreenTypeSelect.SuspendLayout()
        Me.tapObject.SuspendLayout()
        Me.panTextProperties.SuspendLayout()
        Me.grpTextColor.SuspendLayout()
        Me.grpTextStyle.SuspendLayout()
        Me.panTextSelect.SuspendLayout()
        Me.panTextList.SuspendLayout()
        Me.panTextButton.SuspendLayout()
        Me.panTextEdit.SuspendLayout()
        Me.tapPicture.SuspendLayout()
        Me.panPictureList.SuspendLayout()
        Me.panPictureButton.SuspendLayout()
        Me.panPictureSelect.SuspendLayout()
        CType(Me.PictureShowSelPic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox8.SuspendLayout()
        Me.panPosition.SuspendLayout()
        CType(Me.nudWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudTop, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panHeader.SuspendLayout()
        Me.panStatusLED.SuspendLayout()
        Me.panEditor.SuspendLayout()
        CType(Me.picEditor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureEditor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'panFunction
        '
        Me.panFunction.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.panFunction, "")
        Me.panFunction.Controls.Add(Me.btnExit)
        Me.panFunction.Controls.Add(Me.btnNew)
        Me.panFunction.Controls.Add(Me.btnSave)
        Me.panFunction.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panFunction.Location = New System.Drawing.Point(0, 822)
        Me.panFunction.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.panFunction, True)
        Me.panFunction.Name = "panFunction"
        Me.panFunction.Size = New System.Drawing.Size(1177, 26)
        Me.panFunction.TabIndex = 0
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.panFunction, "")
        '
        'btnExit
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.btnExit, "")
        Me.btnExit.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnExit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnExit.Location = New System.Drawing.Point(1045, 0)
        Me.btnExit.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.btnExit, True)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(64, 22)
        Me.btnExit.TabIndex = 4
        Me.btnExit.Text = "Exit"
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.btnExit, "")
        '
        'btnNew
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.btnNew, "")
        Me.btnNew.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnNew.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnNew.Location = New System.Drawing.Point(0, 0)
        Me.btnNew.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.btnNew, True)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(64, 22)
        Me.btnNew.TabIndex = 0
        Me.btnNew.Text = "Clear All"
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.btnNew, "")
        '
        'btnSave
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.btnSave, "")
        Me.btnSave.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSave.Location = New System.Drawing.Point(1109, 0)
        Me.btnSave.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.btnSave, True)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(64, 22)
        Me.btnSave.TabIndex = 3
        Me.btnSave.Text = "Save"
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.btnSave, "")
        '
        'panTabs
        '
        Me.panTabs.AutoScroll = True
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.panTabs, "")
        Me.panTabs.Controls.Add(Me.tabMain)
        Me.panTabs.Controls.Add(Me.panPosition)
        Me.panTabs.Controls.Add(Me.labHeader)
        Me.panTabs.Dock = System.Windows.Forms.DockStyle.Right
        Me.panTabs.Location = New System.Drawing.Point(925, 0)
        Me.panTabs.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.panTabs, True)
        Me.panTabs.Name = "panTabs"
        Me.panTabs.Size = New System.Drawing.Size(252, 822)
        Me.panTabs.TabIndex = 11
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.panTabs, "")
        '
        'tabMain
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.tabMain, "")
        Me.tabMain.Controls.Add(Me.tapGeneral)
        Me.tabMain.Controls.Add(Me.tapScreen)
        Me.tabMain.Controls.Add(Me.tapObject)
        Me.tabMain.Controls.Add(Me.tapPicture)
        Me.tabMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabMain.Location = New System.Drawing.Point(0, 78)
        Me.tabMain.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.tabMain, True)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.SelectedIndex = 0
        Me.tabMain.Size = New System.Drawing.Size(252, 744)
        Me.tabMain.TabIndex = 2
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.tabMain, "")
        '
        'tapGeneral
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.tapGeneral, "")
        Me.tapGeneral.Controls.Add(Me.tabGeneral)
        Me.tapGeneral.Location = New System.Drawing.Point(4, 22)
        Me.tapGeneral.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.tapGeneral, True)
        Me.tapGeneral.Name = "tapGeneral"
        Me.tapGeneral.Size = New System.Drawing.Size(244, 718)
        Me.tapGeneral.TabIndex = 5
        Me.tapGeneral.Text = "General"
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.tapGeneral, "")
        '
        'tabGeneral
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.tabGeneral, "")
        Me.tabGeneral.Controls.Add(Me.tabRoom)
        Me.tabGeneral.Controls.Add(Me.tabPublic)
        Me.tabGeneral.Controls.Add(Me.tabGroup)
        Me.tabGeneral.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabGeneral.Location = New System.Drawing.Point(0, 0)
        Me.tabGeneral.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.tabGeneral, True)
        Me.tabGeneral.Name = "tabGeneral"
        Me.tabGeneral.SelectedIndex = 0
        Me.tabGeneral.Size = New System.Drawing.Size(244, 718)
        Me.tabGeneral.TabIndex = 3
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.tabGeneral, "")
        '
        'tabRoom
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.tabRoom, "")
        Me.tabRoom.Controls.Add(Me.grpRoomDisplay)
        Me.tabRoom.Location = New System.Drawing.Point(4, 22)
        Me.tabRoom.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.tabRoom, True)
        Me.tabRoom.Name = "tabRoom"
        Me.tabRoom.Padding = New System.Windows.Forms.Padding(2)
        Me.tabRoom.Size = New System.Drawing.Size(236, 692)
        Me.tabRoom.TabIndex = 0
        Me.tabRoom.Text = "Roomboard"
        Me.tabRoom.UseVisualStyleBackColor = True
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.tabRoom, "")
        '
        'grpRoomDisplay
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.grpRoomDisplay, "")
        Me.grpRoomDisplay.Controls.Add(Me.labNextEventTemplate)
        Me.grpRoomDisplay.Controls.Add(Me.cboNextEventTemplate)
        Me.grpRoomDisplay.Controls.Add(Me.chkHideText)
        Me.grpRoomDisplay.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpRoomDisplay.Location = New System.Drawing.Point(2, 2)
        Me.grpRoomDisplay.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.grpRoomDisplay, True)
        Me.grpRoomDisplay.Name = "grpRoomDisplay"
        Me.grpRoomDisplay.Padding = New System.Windows.Forms.Padding(2)
        Me.grpRoomDisplay.Size = New System.Drawing.Size(232, 87)
        Me.grpRoomDisplay.TabIndex = 1
        Me.grpRoomDisplay.TabStop = False
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.grpRoomDisplay, "")
        '
        'labNextEventTemplate
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.labNextEventTemplate, "")
        Me.labNextEventTemplate.Location = New System.Drawing.Point(4, 35)
        Me.labNextEventTemplate.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.labNextEventTemplate, True)
        Me.labNextEventTemplate.Name = "labNextEventTemplate"
        Me.labNextEventTemplate.Size = New System.Drawing.Size(221, 21)
        Me.labNextEventTemplate.TabIndex = 84
        Me.labNextEventTemplate.Text = "Use this template to show next event"
        Me.labNextEventTemplate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.labNextEventTemplate, "")
        '
        'cboNextEventTemplate
        '
        Me.cboNextEventTemplate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.cboNextEventTemplate, "SelectedValueChanged")
        Me.cboNextEventTemplate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboNextEventTemplate.Location = New System.Drawing.Point(4, 58)
        Me.cboNextEventTemplate.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.cboNextEventTemplate, True)
        Me.cboNextEventTemplate.Name = "cboNextEventTemplate"
        Me.cboNextEventTemplate.Size = New System.Drawing.Size(225, 21)
        Me.cboNextEventTemplate.TabIndex = 2
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.cboNextEventTemplate, "SelectedValue")
        '
        'chkHideText
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.chkHideText, "CheckedChanged")
        Me.chkHideText.Location = New System.Drawing.Point(4, 12)
        Me.chkHideText.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.chkHideText, True)
        Me.chkHideText.Name = "chkHideText"
        Me.chkHideText.Size = New System.Drawing.Size(225, 21)
        Me.chkHideText.TabIndex = 1
        Me.chkHideText.Text = "Hide 1st text if a logo is available"
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.chkHideText, "Checked")
        '
        'tabPublic
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.tabPublic, "")
        Me.tabPublic.Controls.Add(Me.grpPublicDisplay)
        Me.tabPublic.Location = New System.Drawing.Point(4, 22)
        Me.tabPublic.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.tabPublic, True)
        Me.tabPublic.Name = "tabPublic"
        Me.tabPublic.Padding = New System.Windows.Forms.Padding(2)
        Me.tabPublic.Size = New System.Drawing.Size(236, 692)
        Me.tabPublic.TabIndex = 1
        Me.tabPublic.Text = "Public Display"
        Me.tabPublic.UseVisualStyleBackColor = True
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.tabPublic, "")
        '
        'grpPublicDisplay
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.grpPublicDisplay, "")
        Me.grpPublicDisplay.Controls.Add(Me.labOrderBy)
        Me.grpPublicDisplay.Controls.Add(Me.cboSortOrder)
        Me.grpPublicDisplay.Controls.Add(Me.labLCOThreshold)
        Me.grpPublicDisplay.Controls.Add(Me.txtLowOccupancyRowsThreshold)
        Me.grpPublicDisplay.Controls.Add(Me.labColumsWidth)
        Me.grpPublicDisplay.Controls.Add(Me.txtColumnsWidth)
        Me.grpPublicDisplay.Controls.Add(Me.labColumnsWidth)
        Me.grpPublicDisplay.Controls.Add(Me.txtColumnsPerRow)
        Me.grpPublicDisplay.Controls.Add(Me.labRowsHeight)
        Me.grpPublicDisplay.Controls.Add(Me.txtRowsHeight)
        Me.grpPublicDisplay.Controls.Add(Me.cboStartTemplate)
        Me.grpPublicDisplay.Controls.Add(Me.labStartTemplate)
        Me.grpPublicDisplay.Controls.Add(Me.labSeconds)
        Me.grpPublicDisplay.Controls.Add(Me.labBlendingTime)
        Me.grpPublicDisplay.Controls.Add(Me.txtBlendingTime)
        Me.grpPublicDisplay.Controls.Add(Me.labBlending)
        Me.grpPublicDisplay.Controls.Add(Me.cboBlendingTypes)
        Me.grpPublicDisplay.Controls.Add(Me.labMaxRowsHeight)
        Me.grpPublicDisplay.Controls.Add(Me.txtMaxRowsPerScreen)
        Me.grpPublicDisplay.Controls.Add(Me.labLowOccupancy)
        Me.grpPublicDisplay.Controls.Add(Me.cboLowOccupancyTemplate)
        Me.grpPublicDisplay.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpPublicDisplay.Location = New System.Drawing.Point(2, 2)
        Me.grpPublicDisplay.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.grpPublicDisplay, True)
        Me.grpPublicDisplay.Name = "grpPublicDisplay"
        Me.grpPublicDisplay.Padding = New System.Windows.Forms.Padding(2)
        Me.grpPublicDisplay.Size = New System.Drawing.Size(232, 242)
        Me.grpPublicDisplay.TabIndex = 2
        Me.grpPublicDisplay.TabStop = False
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.grpPublicDisplay, "")
        '
        'labOrderBy
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.labOrderBy, "")
        Me.labOrderBy.Location = New System.Drawing.Point(4, 106)
        Me.labOrderBy.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.labOrderBy, True)
        Me.labOrderBy.Name = "labOrderBy"
        Me.labOrderBy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labOrderBy.Size = New System.Drawing.Size(73, 21)
        Me.labOrderBy.TabIndex = 83
        Me.labOrderBy.Text = "Row order"
        Me.labOrderBy.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.labOrderBy, "")
        '
        'cboSortOrder
        '
        Me.cboSortOrder.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.cboSortOrder, "SelectedValueChanged")
        Me.cboSortOrder.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSortOrder.Items.AddRange(New Object() {"N/A", "Alphabetical", "Time", "Sort order"})
        Me.cboSortOrder.Location = New System.Drawing.Point(118, 106)
        Me.cboSortOrder.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.cboSortOrder, True)
        Me.cboSortOrder.Name = "cboSortOrder"
        Me.cboSortOrder.Size = New System.Drawing.Size(109, 21)
        Me.cboSortOrder.TabIndex = 4
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.cboSortOrder, "SelectedValue")
        '
        'labLCOThreshold
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.labLCOThreshold, "")
        Me.labLCOThreshold.Location = New System.Drawing.Point(4, 54)
        Me.labLCOThreshold.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.labLCOThreshold, True)
        Me.labLCOThreshold.Name = "labLCOThreshold"
        Me.labLCOThreshold.Size = New System.Drawing.Size(191, 21)
        Me.labLCOThreshold.TabIndex = 81
        Me.labLCOThreshold.Text = "Low occupancy rows threshold"
        Me.labLCOThreshold.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.labLCOThreshold, "")
        '
        'txtLowOccupancyRowsThreshold
        '
        Me.txtLowOccupancyRowsThreshold.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.txtLowOccupancyRowsThreshold, "TextChanged")
        Me.txtLowOccupancyRowsThreshold.Location = New System.Drawing.Point(201, 54)
        Me.txtLowOccupancyRowsThreshold.Margin = New System.Windows.Forms.Padding(2)
        Me.txtLowOccupancyRowsThreshold.MaxLength = 3
        Me.FormChangedComponent1.SetMonitorForChanges(Me.txtLowOccupancyRowsThreshold, True)
        Me.txtLowOccupancyRowsThreshold.Name = "txtLowOccupancyRowsThreshold"
        Me.txtLowOccupancyRowsThreshold.Size = New System.Drawing.Size(26, 21)
        Me.txtLowOccupancyRowsThreshold.TabIndex = 2
        Me.txtLowOccupancyRowsThreshold.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.txtLowOccupancyRowsThreshold, "Text")
        '
        'labColumsWidth
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.labColumsWidth, "")
        Me.labColumsWidth.Location = New System.Drawing.Point(4, 158)
        Me.labColumsWidth.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.labColumsWidth, True)
        Me.labColumsWidth.Name = "labColumsWidth"
        Me.labColumsWidth.Size = New System.Drawing.Size(110, 21)
        Me.labColumsWidth.TabIndex = 79
        Me.labColumsWidth.Text = "Columns per row"
        Me.labColumsWidth.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.labColumsWidth, "")
        '
        'txtColumnsWidth
        '
        Me.txtColumnsWidth.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.txtColumnsWidth, "TextChanged")
        Me.txtColumnsWidth.Location = New System.Drawing.Point(201, 158)
        Me.txtColumnsWidth.Margin = New System.Windows.Forms.Padding(2)
        Me.txtColumnsWidth.MaxLength = 3
        Me.FormChangedComponent1.SetMonitorForChanges(Me.txtColumnsWidth, True)
        Me.txtColumnsWidth.Name = "txtColumnsWidth"
        Me.txtColumnsWidth.Size = New System.Drawing.Size(26, 21)
        Me.txtColumnsWidth.TabIndex = 8
        Me.txtColumnsWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.txtColumnsWidth, "Text")
        '
        'labColumnsWidth
        '
        Me.labColumnsWidth.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.labColumnsWidth, "")
        Me.labColumnsWidth.Location = New System.Drawing.Point(148, 158)
        Me.labColumnsWidth.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.labColumnsWidth, True)
        Me.labColumnsWidth.Name = "labColumnsWidth"
        Me.labColumnsWidth.Size = New System.Drawing.Size(48, 21)
        Me.labColumnsWidth.TabIndex = 77
        Me.labColumnsWidth.Text = "Width"
        Me.labColumnsWidth.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.labColumnsWidth, "")
        '
        'txtColumnsPerRow
        '
        Me.txtColumnsPerRow.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.txtColumnsPerRow, "TextChanged")
        Me.txtColumnsPerRow.Location = New System.Drawing.Point(118, 158)
        Me.txtColumnsPerRow.Margin = New System.Windows.Forms.Padding(2)
        Me.txtColumnsPerRow.MaxLength = 3
        Me.FormChangedComponent1.SetMonitorForChanges(Me.txtColumnsPerRow, True)
        Me.txtColumnsPerRow.Name = "txtColumnsPerRow"
        Me.txtColumnsPerRow.Size = New System.Drawing.Size(26, 21)
        Me.txtColumnsPerRow.TabIndex = 7
        Me.txtColumnsPerRow.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.txtColumnsPerRow, "Text")
        '
        'labRowsHeight
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.labRowsHeight, "")
        Me.labRowsHeight.Location = New System.Drawing.Point(4, 132)
        Me.labRowsHeight.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.labRowsHeight, True)
        Me.labRowsHeight.Name = "labRowsHeight"
        Me.labRowsHeight.Size = New System.Drawing.Size(103, 21)
        Me.labRowsHeight.TabIndex = 75
        Me.labRowsHeight.Text = "Rows per page"
        Me.labRowsHeight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.labRowsHeight, "")
        '
        'txtRowsHeight
        '
        Me.txtRowsHeight.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.txtRowsHeight, "TextChanged")
        Me.txtRowsHeight.Location = New System.Drawing.Point(201, 132)
        Me.txtRowsHeight.Margin = New System.Windows.Forms.Padding(2)
        Me.txtRowsHeight.MaxLength = 3
        Me.FormChangedComponent1.SetMonitorForChanges(Me.txtRowsHeight, True)
        Me.txtRowsHeight.Name = "txtRowsHeight"
        Me.txtRowsHeight.Size = New System.Drawing.Size(26, 21)
        Me.txtRowsHeight.TabIndex = 6
        Me.txtRowsHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.txtRowsHeight, "Text")
        '
        'cboStartTemplate
        '
        Me.cboStartTemplate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.cboStartTemplate, "SelectedValueChanged")
        Me.cboStartTemplate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStartTemplate.Location = New System.Drawing.Point(6, 28)
        Me.cboStartTemplate.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.cboStartTemplate, True)
        Me.cboStartTemplate.Name = "cboStartTemplate"
        Me.cboStartTemplate.Size = New System.Drawing.Size(221, 21)
        Me.cboStartTemplate.TabIndex = 1
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.cboStartTemplate, "SelectedValue")
        '
        'labStartTemplate
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.labStartTemplate, "")
        Me.labStartTemplate.Location = New System.Drawing.Point(4, 9)
        Me.labStartTemplate.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.labStartTemplate, True)
        Me.labStartTemplate.Name = "labStartTemplate"
        Me.labStartTemplate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labStartTemplate.Size = New System.Drawing.Size(162, 21)
        Me.labStartTemplate.TabIndex = 73
        Me.labStartTemplate.Text = "Welcome board template"
        Me.labStartTemplate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.labStartTemplate, "")
        '
        'labSeconds
        '
        Me.labSeconds.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.labSeconds, "")
        Me.labSeconds.Location = New System.Drawing.Point(149, 212)
        Me.labSeconds.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.labSeconds, True)
        Me.labSeconds.Name = "labSeconds"
        Me.labSeconds.Size = New System.Drawing.Size(67, 21)
        Me.labSeconds.TabIndex = 69
        Me.labSeconds.Text = "Seconds"
        Me.labSeconds.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.labSeconds, "")
        '
        'labBlendingTime
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.labBlendingTime, "")
        Me.labBlendingTime.Location = New System.Drawing.Point(4, 212)
        Me.labBlendingTime.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.labBlendingTime, True)
        Me.labBlendingTime.Name = "labBlendingTime"
        Me.labBlendingTime.Size = New System.Drawing.Size(61, 21)
        Me.labBlendingTime.TabIndex = 68
        Me.labBlendingTime.Text = "Interval"
        Me.labBlendingTime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.labBlendingTime, "")
        '
        'txtBlendingTime
        '
        Me.txtBlendingTime.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.txtBlendingTime, "TextChanged")
        Me.txtBlendingTime.Location = New System.Drawing.Point(118, 212)
        Me.txtBlendingTime.Margin = New System.Windows.Forms.Padding(2)
        Me.txtBlendingTime.MaxLength = 3
        Me.FormChangedComponent1.SetMonitorForChanges(Me.txtBlendingTime, True)
        Me.txtBlendingTime.Name = "txtBlendingTime"
        Me.txtBlendingTime.Size = New System.Drawing.Size(26, 21)
        Me.txtBlendingTime.TabIndex = 10
        Me.txtBlendingTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.txtBlendingTime, "Text")
        '
        'labBlending
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.labBlending, "")
        Me.labBlending.Location = New System.Drawing.Point(4, 184)
        Me.labBlending.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.labBlending, True)
        Me.labBlending.Name = "labBlending"
        Me.labBlending.Size = New System.Drawing.Size(77, 21)
        Me.labBlending.TabIndex = 66
        Me.labBlending.Text = "Blending"
        Me.labBlending.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.labBlending, "")
        '
        'cboBlendingTypes
        '
        Me.cboBlendingTypes.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.cboBlendingTypes, "SelectedValueChanged")
        Me.cboBlendingTypes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBlendingTypes.Location = New System.Drawing.Point(118, 184)
        Me.cboBlendingTypes.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.cboBlendingTypes, True)
        Me.cboBlendingTypes.Name = "cboBlendingTypes"
        Me.cboBlendingTypes.Size = New System.Drawing.Size(109, 21)
        Me.cboBlendingTypes.TabIndex = 9
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.cboBlendingTypes, "SelectedValue")
        '
        'labMaxRowsHeight
        '
        Me.labMaxRowsHeight.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.labMaxRowsHeight, "")
        Me.labMaxRowsHeight.Location = New System.Drawing.Point(148, 132)
        Me.labMaxRowsHeight.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.labMaxRowsHeight, True)
        Me.labMaxRowsHeight.Name = "labMaxRowsHeight"
        Me.labMaxRowsHeight.Size = New System.Drawing.Size(48, 21)
        Me.labMaxRowsHeight.TabIndex = 63
        Me.labMaxRowsHeight.Text = "Height"
        Me.labMaxRowsHeight.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.labMaxRowsHeight, "")
        '
        'txtMaxRowsPerScreen
        '
        Me.txtMaxRowsPerScreen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.txtMaxRowsPerScreen, "TextChanged")
        Me.txtMaxRowsPerScreen.Location = New System.Drawing.Point(118, 132)
        Me.txtMaxRowsPerScreen.Margin = New System.Windows.Forms.Padding(2)
        Me.txtMaxRowsPerScreen.MaxLength = 3
        Me.FormChangedComponent1.SetMonitorForChanges(Me.txtMaxRowsPerScreen, True)
        Me.txtMaxRowsPerScreen.Name = "txtMaxRowsPerScreen"
        Me.txtMaxRowsPerScreen.Size = New System.Drawing.Size(26, 21)
        Me.txtMaxRowsPerScreen.TabIndex = 5
        Me.txtMaxRowsPerScreen.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.txtMaxRowsPerScreen, "Text")
        '
        'labLowOccupancy
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.labLowOccupancy, "")
        Me.labLowOccupancy.Location = New System.Drawing.Point(4, 80)
        Me.labLowOccupancy.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.labLowOccupancy, True)
        Me.labLowOccupancy.Name = "labLowOccupancy"
        Me.labLowOccupancy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labLowOccupancy.Size = New System.Drawing.Size(73, 21)
        Me.labLowOccupancy.TabIndex = 73
        Me.labLowOccupancy.Text = "Template"
        Me.labLowOccupancy.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.labLowOccupancy, "")
        '
        'cboLowOccupancyTemplate
        '
        Me.cboLowOccupancyTemplate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.cboLowOccupancyTemplate, "SelectedValueChanged")
        Me.cboLowOccupancyTemplate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLowOccupancyTemplate.Location = New System.Drawing.Point(118, 80)
        Me.cboLowOccupancyTemplate.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.cboLowOccupancyTemplate, True)
        Me.cboLowOccupancyTemplate.Name = "cboLowOccupancyTemplate"
        Me.cboLowOccupancyTemplate.Size = New System.Drawing.Size(109, 21)
        Me.cboLowOccupancyTemplate.TabIndex = 3
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.cboLowOccupancyTemplate, "SelectedValue")
        '
        'tabGroup
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.tabGroup, "")
        Me.tabGroup.Controls.Add(Me.grpGroupDisplay)
        Me.tabGroup.Location = New System.Drawing.Point(4, 22)
        Me.tabGroup.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.tabGroup, True)
        Me.tabGroup.Name = "tabGroup"
        Me.tabGroup.Padding = New System.Windows.Forms.Padding(2)
        Me.tabGroup.Size = New System.Drawing.Size(236, 692)
        Me.tabGroup.TabIndex = 2
        Me.tabGroup.Text = "Group Display"
        Me.tabGroup.UseVisualStyleBackColor = True
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.tabGroup, "")
        '
        'grpGroupDisplay
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.grpGroupDisplay, "")
        Me.grpGroupDisplay.Controls.Add(Me.chkGroupAllowSplit)
        Me.grpGroupDisplay.Controls.Add(Me.labGroupSpacing)
        Me.grpGroupDisplay.Controls.Add(Me.txtGroupSpacing)
        Me.grpGroupDisplay.Controls.Add(Me.chkGroupShowAll)
        Me.grpGroupDisplay.Controls.Add(Me.labGroupHeight)
        Me.grpGroupDisplay.Controls.Add(Me.txtGroupSectionHeight)
        Me.grpGroupDisplay.Controls.Add(Me.labMaxRowsPerGroup)
        Me.grpGroupDisplay.Controls.Add(Me.txtGroupMaxRows)
        Me.grpGroupDisplay.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpGroupDisplay.Location = New System.Drawing.Point(2, 2)
        Me.grpGroupDisplay.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.grpGroupDisplay, True)
        Me.grpGroupDisplay.Name = "grpGroupDisplay"
        Me.grpGroupDisplay.Padding = New System.Windows.Forms.Padding(2)
        Me.grpGroupDisplay.Size = New System.Drawing.Size(232, 141)
        Me.grpGroupDisplay.TabIndex = 66
        Me.grpGroupDisplay.TabStop = False
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.grpGroupDisplay, "")
        '
        'chkGroupAllowSplit
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.chkGroupAllowSplit, "CheckedChanged")
        Me.chkGroupAllowSplit.Checked = True
        Me.chkGroupAllowSplit.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGroupAllowSplit.Location = New System.Drawing.Point(4, 32)
        Me.chkGroupAllowSplit.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.chkGroupAllowSplit, True)
        Me.chkGroupAllowSplit.Name = "chkGroupAllowSplit"
        Me.chkGroupAllowSplit.Size = New System.Drawing.Size(221, 21)
        Me.chkGroupAllowSplit.TabIndex = 2
        Me.chkGroupAllowSplit.Text = "Split groups over pages"
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.chkGroupAllowSplit, "Checked")
        '
        'labGroupSpacing
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.labGroupSpacing, "")
        Me.labGroupSpacing.Location = New System.Drawing.Point(4, 112)
        Me.labGroupSpacing.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.labGroupSpacing, True)
        Me.labGroupSpacing.Name = "labGroupSpacing"
        Me.labGroupSpacing.Size = New System.Drawing.Size(152, 21)
        Me.labGroupSpacing.TabIndex = 82
        Me.labGroupSpacing.Text = "Spacing between groups"
        Me.labGroupSpacing.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.labGroupSpacing, "")
        '
        'txtGroupSpacing
        '
        Me.txtGroupSpacing.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.txtGroupSpacing, "TextChanged")
        Me.txtGroupSpacing.Location = New System.Drawing.Point(201, 112)
        Me.txtGroupSpacing.Margin = New System.Windows.Forms.Padding(2)
        Me.txtGroupSpacing.MaxLength = 3
        Me.FormChangedComponent1.SetMonitorForChanges(Me.txtGroupSpacing, True)
        Me.txtGroupSpacing.Name = "txtGroupSpacing"
        Me.txtGroupSpacing.Size = New System.Drawing.Size(26, 21)
        Me.txtGroupSpacing.TabIndex = 5
        Me.txtGroupSpacing.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.txtGroupSpacing, "Text")
        '
        'chkGroupShowAll
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.chkGroupShowAll, "CheckedChanged")
        Me.chkGroupShowAll.Checked = True
        Me.chkGroupShowAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGroupShowAll.Location = New System.Drawing.Point(4, 10)
        Me.chkGroupShowAll.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.chkGroupShowAll, True)
        Me.chkGroupShowAll.Name = "chkGroupShowAll"
        Me.chkGroupShowAll.Size = New System.Drawing.Size(221, 21)
        Me.chkGroupShowAll.TabIndex = 1
        Me.chkGroupShowAll.Text = "Show all groups"
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.chkGroupShowAll, "Checked")
        '
        'labGroupHeight
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.labGroupHeight, "")
        Me.labGroupHeight.Location = New System.Drawing.Point(4, 58)
        Me.labGroupHeight.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.labGroupHeight, True)
        Me.labGroupHeight.Name = "labGroupHeight"
        Me.labGroupHeight.Size = New System.Drawing.Size(152, 21)
        Me.labGroupHeight.TabIndex = 79
        Me.labGroupHeight.Text = "Section height"
        Me.labGroupHeight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.labGroupHeight, "")
        '
        'txtGroupSectionHeight
        '
        Me.txtGroupSectionHeight.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.txtGroupSectionHeight, "TextChanged")
        Me.txtGroupSectionHeight.Location = New System.Drawing.Point(201, 58)
        Me.txtGroupSectionHeight.Margin = New System.Windows.Forms.Padding(2)
        Me.txtGroupSectionHeight.MaxLength = 3
        Me.FormChangedComponent1.SetMonitorForChanges(Me.txtGroupSectionHeight, True)
        Me.txtGroupSectionHeight.Name = "txtGroupSectionHeight"
        Me.txtGroupSectionHeight.Size = New System.Drawing.Size(26, 21)
        Me.txtGroupSectionHeight.TabIndex = 3
        Me.txtGroupSectionHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.txtGroupSectionHeight, "Text")
        '
        'labMaxRowsPerGroup
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.labMaxRowsPerGroup, "")
        Me.labMaxRowsPerGroup.Location = New System.Drawing.Point(4, 84)
        Me.labMaxRowsPerGroup.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.labMaxRowsPerGroup, True)
        Me.labMaxRowsPerGroup.Name = "labMaxRowsPerGroup"
        Me.labMaxRowsPerGroup.Size = New System.Drawing.Size(152, 21)
        Me.labMaxRowsPerGroup.TabIndex = 77
        Me.labMaxRowsPerGroup.Text = "Number of rooms per groups"
        Me.labMaxRowsPerGroup.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.labMaxRowsPerGroup, "")
        '
        'txtGroupMaxRows
        '
        Me.txtGroupMaxRows.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.txtGroupMaxRows, "TextChanged")
        Me.txtGroupMaxRows.Location = New System.Drawing.Point(201, 84)
        Me.txtGroupMaxRows.Margin = New System.Windows.Forms.Padding(2)
        Me.txtGroupMaxRows.MaxLength = 2
        Me.FormChangedComponent1.SetMonitorForChanges(Me.txtGroupMaxRows, True)
        Me.txtGroupMaxRows.Name = "txtGroupMaxRows"
        Me.txtGroupMaxRows.Size = New System.Drawing.Size(26, 21)
        Me.txtGroupMaxRows.TabIndex = 4
        Me.txtGroupMaxRows.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.txtGroupMaxRows, "Text")
        '
        'tapScreen
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.tapScreen, "")
        Me.tapScreen.Controls.Add(Me.panScreen)
        Me.tapScreen.Location = New System.Drawing.Point(4, 22)
        Me.tapScreen.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.tapScreen, True)
        Me.tapScreen.Name = "tapScreen"
        Me.tapScreen.Size = New System.Drawing.Size(244, 718)
        Me.tapScreen.TabIndex = 0
        Me.tapScreen.Text = "Screen"
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.tapScreen, "")
        '
        'panScreen
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.panScreen, "")
        Me.panScreen.Controls.Add(Me.panScreenGradient)
        Me.panScreen.Controls.Add(Me.panScreenTexture)
        Me.panScreen.Controls.Add(Me.panScreenImage)
        Me.panScreen.Controls.Add(Me.panScreenTypeSelect)
        Me.panScreen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panScreen.Location = New System.Drawing.Point(0, 0)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.panScreen, True)
        Me.panScreen.Name = "panScreen"
        Me.panScreen.Size = New System.Drawing.Size(244, 718)
        Me.panScreen.TabIndex = 1
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.panScreen, "")
        '
        'panScreenGradient
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.panScreenGradient, "")
        Me.panScreenGradient.Controls.Add(Me.picTransparent)
        Me.panScreenGradient.Controls.Add(Me.panGradient2)
        Me.panScreenGradient.Controls.Add(Me.panGradient1)
        Me.panScreenGradient.Controls.Add(Me.pamGradient)
        Me.panScreenGradient.Dock = System.Windows.Forms.DockStyle.Top
        Me.panScreenGradient.Location = New System.Drawing.Point(0, 430)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.panScreenGradient, True)
        Me.panScreenGradient.Name = "panScreenGradient"
        Me.panScreenGradient.Size = New System.Drawing.Size(244, 211)
        Me.panScreenGradient.TabIndex = 8
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.panScreenGradient, "")
        '
        'picTransparent
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.picTransparent, "")
        Me.picTransparent.Image = CType(resources.GetObject("picTransparent.Image"), System.Drawing.Image)
        Me.picTransparent.InitialImage = CType(resources.GetObject("picTransparent.InitialImage"), System.Drawing.Image)
        Me.picTransparent.Location = New System.Drawing.Point(2, 171)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.picTransparent, True)
        Me.picTransparent.Name = "picTransparent"
        Me.picTransparent.Size = New System.Drawing.Size(63, 37)
        Me.picTransparent.TabIndex = 12
        Me.picTransparent.TabStop = False
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.picTransparent, "")
        Me.picTransparent.Visible = False
        '
        'panGradient2
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.panGradient2, "")
        Me.panGradient2.Controls.Add(Me.LabCol2)
        Me.panGradient2.Controls.Add(Me.txtColor2)
        Me.panGradient2.Controls.Add(Me.cboGradient)
        Me.panGradient2.Controls.Add(Me.btnSecondColor)
        Me.panGradient2.Controls.Add(Me.LabGradient)
        Me.panGradient2.Dock = System.Windows.Forms.DockStyle.Top
        Me.panGradient2.Location = New System.Drawing.Point(0, 74)
        Me.panGradient2.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.panGradient2, True)
        Me.panGradient2.Name = "panGradient2"
        Me.panGradient2.Size = New System.Drawing.Size(244, 55)
        Me.panGradient2.TabIndex = 10
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.panGradient2, "")
        '
        'LabCol2
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.LabCol2, "")
        Me.LabCol2.Location = New System.Drawing.Point(4, 4)
        Me.LabCol2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.LabCol2, True)
        Me.LabCol2.Name = "LabCol2"
        Me.LabCol2.Size = New System.Drawing.Size(97, 21)
        Me.LabCol2.TabIndex = 5
        Me.LabCol2.Text = "2nd color"
        Me.LabCol2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.LabCol2, "")
        '
        'txtColor2
        '
        Me.txtColor2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtColor2.BackColor = System.Drawing.SystemColors.Window
        Me.txtColor2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.txtColor2, "TextChanged")
        Me.txtColor2.Location = New System.Drawing.Point(172, 4)
        Me.txtColor2.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.txtColor2, True)
        Me.txtColor2.Name = "txtColor2"
        Me.txtColor2.ReadOnly = True
        Me.txtColor2.Size = New System.Drawing.Size(28, 21)
        Me.txtColor2.TabIndex = 6
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.txtColor2, "Text")
        '
        'cboGradient
        '
        Me.cboGradient.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.cboGradient, "SelectedValueChanged")
        Me.cboGradient.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboGradient.ItemHeight = 13
        Me.cboGradient.Items.AddRange(New Object() {"Plain", "Vertical Up", "Vertical Down", "Horizontal Up", "Horizontal Down", "ForwardDiagonal", "BackwardDiagonal", "Centre", "Surround"})
        Me.cboGradient.Location = New System.Drawing.Point(126, 29)
        Me.cboGradient.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.cboGradient, True)
        Me.cboGradient.Name = "cboGradient"
        Me.cboGradient.Size = New System.Drawing.Size(113, 21)
        Me.cboGradient.TabIndex = 9
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.cboGradient, "SelectedValue")
        '
        'btnSecondColor
        '
        Me.btnSecondColor.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.btnSecondColor, "")
        Me.btnSecondColor.Location = New System.Drawing.Point(206, 4)
        Me.btnSecondColor.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.btnSecondColor, True)
        Me.btnSecondColor.Name = "btnSecondColor"
        Me.btnSecondColor.Size = New System.Drawing.Size(33, 21)
        Me.btnSecondColor.TabIndex = 7
        Me.btnSecondColor.Text = "..."
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.btnSecondColor, "")
        '
        'LabGradient
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.LabGradient, "")
        Me.LabGradient.Location = New System.Drawing.Point(4, 30)
        Me.LabGradient.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.LabGradient, True)
        Me.LabGradient.Name = "LabGradient"
        Me.LabGradient.Size = New System.Drawing.Size(97, 21)
        Me.LabGradient.TabIndex = 8
        Me.LabGradient.Text = "Gradient"
        Me.LabGradient.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.LabGradient, "")
        '
        'panGradient1
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.panGradient1, "")
        Me.panGradient1.Controls.Add(Me.txtColor1)
        Me.panGradient1.Controls.Add(Me.btnFirstColor)
        Me.panGradient1.Controls.Add(Me.Label6)
        Me.panGradient1.Dock = System.Windows.Forms.DockStyle.Top
        Me.panGradient1.Location = New System.Drawing.Point(0, 47)
        Me.panGradient1.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.panGradient1, True)
        Me.panGradient1.Name = "panGradient1"
        Me.panGradient1.Size = New System.Drawing.Size(244, 27)
        Me.panGradient1.TabIndex = 11
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.panGradient1, "")
        '
        'txtColor1
        '
        Me.txtColor1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtColor1.BackColor = System.Drawing.SystemColors.Window
        Me.txtColor1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.txtColor1, "TextChanged")
        Me.txtColor1.Location = New System.Drawing.Point(172, 3)
        Me.txtColor1.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.txtColor1, True)
        Me.txtColor1.Name = "txtColor1"
        Me.txtColor1.ReadOnly = True
        Me.txtColor1.Size = New System.Drawing.Size(28, 21)
        Me.txtColor1.TabIndex = 3
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.txtColor1, "Text")
        '
        'btnFirstColor
        '
        Me.btnFirstColor.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.btnFirstColor, "")
        Me.btnFirstColor.Location = New System.Drawing.Point(206, 3)
        Me.btnFirstColor.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.btnFirstColor, True)
        Me.btnFirstColor.Name = "btnFirstColor"
        Me.btnFirstColor.Size = New System.Drawing.Size(33, 21)
        Me.btnFirstColor.TabIndex = 4
        Me.btnFirstColor.Text = "..."
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.btnFirstColor, "")
        '
        'Label6
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.Label6, "")
        Me.Label6.Location = New System.Drawing.Point(4, 3)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.Label6, True)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(97, 21)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "1st color"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.Label6, "")
        '
        'pamGradient
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.pamGradient, "")
        Me.pamGradient.Controls.Add(Me.radScreenTransparent)
        Me.pamGradient.Controls.Add(Me.radColor1)
        Me.pamGradient.Controls.Add(Me.radColor2)
        Me.pamGradient.Dock = System.Windows.Forms.DockStyle.Top
        Me.pamGradient.Location = New System.Drawing.Point(0, 0)
        Me.pamGradient.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.pamGradient, True)
        Me.pamGradient.Name = "pamGradient"
        Me.pamGradient.Size = New System.Drawing.Size(244, 47)
        Me.pamGradient.TabIndex = 13
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.pamGradient, "")
        '
        'radScreenTransparent
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.radScreenTransparent, "")
        Me.radScreenTransparent.Checked = True
        Me.radScreenTransparent.Location = New System.Drawing.Point(7, 2)
        Me.radScreenTransparent.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.radScreenTransparent, True)
        Me.radScreenTransparent.Name = "radScreenTransparent"
        Me.radScreenTransparent.Size = New System.Drawing.Size(126, 21)
        Me.radScreenTransparent.TabIndex = 8
        Me.radScreenTransparent.TabStop = True
        Me.radScreenTransparent.Text = "Transparent"
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.radScreenTransparent, "")
        '
        'radColor1
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.radColor1, "")
        Me.radColor1.Location = New System.Drawing.Point(7, 22)
        Me.radColor1.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.radColor1, True)
        Me.radColor1.Name = "radColor1"
        Me.radColor1.Size = New System.Drawing.Size(82, 21)
        Me.radColor1.TabIndex = 6
        Me.radColor1.Text = "One color"
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.radColor1, "")
        '
        'radColor2
        '
        Me.radColor2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.radColor2, "")
        Me.radColor2.Location = New System.Drawing.Point(159, 22)
        Me.radColor2.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.radColor2, True)
        Me.radColor2.Name = "radColor2"
        Me.radColor2.Size = New System.Drawing.Size(80, 21)
        Me.radColor2.TabIndex = 7
        Me.radColor2.Text = "Two color"
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.radColor2, "")
        '
        'panScreenTexture
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.panScreenTexture, "")
        Me.panScreenTexture.Controls.Add(Me.picScreenTexture)
        Me.panScreenTexture.Controls.Add(Me.panSelectScreenTexture)
        Me.panScreenTexture.Dock = System.Windows.Forms.DockStyle.Top
        Me.panScreenTexture.Location = New System.Drawing.Point(0, 230)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.panScreenTexture, True)
        Me.panScreenTexture.Name = "panScreenTexture"
        Me.panScreenTexture.Size = New System.Drawing.Size(244, 200)
        Me.panScreenTexture.TabIndex = 7
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.panScreenTexture, "")
        Me.panScreenTexture.Visible = False
        '
        'picScreenTexture
        '
        Me.picScreenTexture.BackColor = System.Drawing.SystemColors.ControlDark
        Me.picScreenTexture.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.picScreenTexture, "")
        Me.picScreenTexture.Dock = System.Windows.Forms.DockStyle.Top
        Me.picScreenTexture.Location = New System.Drawing.Point(0, 28)
        Me.picScreenTexture.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.picScreenTexture, True)
        Me.picScreenTexture.Name = "picScreenTexture"
        Me.picScreenTexture.Size = New System.Drawing.Size(244, 158)
        Me.picScreenTexture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picScreenTexture.TabIndex = 5
        Me.picScreenTexture.TabStop = False
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.picScreenTexture, "")
        '
        'panSelectScreenTexture
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.panSelectScreenTexture, "")
        Me.panSelectScreenTexture.Controls.Add(Me.btnRemoveScreenTexture)
        Me.panSelectScreenTexture.Controls.Add(Me.btnSelectTexture)
        Me.panSelectScreenTexture.Controls.Add(Me.Label9)
        Me.panSelectScreenTexture.Dock = System.Windows.Forms.DockStyle.Top
        Me.panSelectScreenTexture.Location = New System.Drawing.Point(0, 0)
        Me.panSelectScreenTexture.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.panSelectScreenTexture, True)
        Me.panSelectScreenTexture.Name = "panSelectScreenTexture"
        Me.panSelectScreenTexture.Size = New System.Drawing.Size(244, 28)
        Me.panSelectScreenTexture.TabIndex = 6
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.panSelectScreenTexture, "")
        '
        'btnRemoveScreenTexture
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.btnRemoveScreenTexture, "")
        Me.btnRemoveScreenTexture.Location = New System.Drawing.Point(2, 4)
        Me.btnRemoveScreenTexture.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.btnRemoveScreenTexture, True)
        Me.btnRemoveScreenTexture.Name = "btnRemoveScreenTexture"
        Me.btnRemoveScreenTexture.Size = New System.Drawing.Size(65, 21)
        Me.btnRemoveScreenTexture.TabIndex = 3
        Me.btnRemoveScreenTexture.Text = "Remove"
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.btnRemoveScreenTexture, "")
        '
        'btnSelectTexture
        '
        Me.btnSelectTexture.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.btnSelectTexture, "")
        Me.btnSelectTexture.Location = New System.Drawing.Point(206, 4)
        Me.btnSelectTexture.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.btnSelectTexture, True)
        Me.btnSelectTexture.Name = "btnSelectTexture"
        Me.btnSelectTexture.Size = New System.Drawing.Size(35, 21)
        Me.btnSelectTexture.TabIndex = 2
        Me.btnSelectTexture.Text = "..."
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.btnSelectTexture, "")
        '
        'Label9
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.Label9, "")
        Me.Label9.Location = New System.Drawing.Point(100, 4)
        Me.Label9.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.Label9, True)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(106, 21)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = "Select texture"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.Label9, "")
        '
        'panScreenImage
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.panScreenImage, "")
        Me.panScreenImage.Controls.Add(Me.picScreenPicture)
        Me.panScreenImage.Controls.Add(Me.panScreenSelectPicture)
        Me.panScreenImage.Dock = System.Windows.Forms.DockStyle.Top
        Me.panScreenImage.Location = New System.Drawing.Point(0, 30)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.panScreenImage, True)
        Me.panScreenImage.Name = "panScreenImage"
        Me.panScreenImage.Size = New System.Drawing.Size(244, 200)
        Me.panScreenImage.TabIndex = 9
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.panScreenImage, "")
        Me.panScreenImage.Visible = False
        '
        'picScreenPicture
        '
        Me.picScreenPicture.BackColor = System.Drawing.SystemColors.ControlDark
        Me.picScreenPicture.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.picScreenPicture, "")
        Me.picScreenPicture.Dock = System.Windows.Forms.DockStyle.Top
        Me.picScreenPicture.Location = New System.Drawing.Point(0, 28)
        Me.picScreenPicture.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.picScreenPicture, True)
        Me.picScreenPicture.Name = "picScreenPicture"
        Me.picScreenPicture.Size = New System.Drawing.Size(244, 158)
        Me.picScreenPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picScreenPicture.TabIndex = 4
        Me.picScreenPicture.TabStop = False
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.picScreenPicture, "")
        '
        'panScreenSelectPicture
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.panScreenSelectPicture, "")
        Me.panScreenSelectPicture.Controls.Add(Me.btnRemoveScreenPicture)
        Me.panScreenSelectPicture.Controls.Add(Me.Label11)
        Me.panScreenSelectPicture.Controls.Add(Me.btnSelectBGPicture)
        Me.panScreenSelectPicture.Dock = System.Windows.Forms.DockStyle.Top
        Me.panScreenSelectPicture.Location = New System.Drawing.Point(0, 0)
        Me.panScreenSelectPicture.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.panScreenSelectPicture, True)
        Me.panScreenSelectPicture.Name = "panScreenSelectPicture"
        Me.panScreenSelectPicture.Size = New System.Drawing.Size(244, 28)
        Me.panScreenSelectPicture.TabIndex = 5
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.panScreenSelectPicture, "")
        '
        'btnRemoveScreenPicture
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.btnRemoveScreenPicture, "")
        Me.btnRemoveScreenPicture.Location = New System.Drawing.Point(2, 4)
        Me.btnRemoveScreenPicture.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.btnRemoveScreenPicture, True)
        Me.btnRemoveScreenPicture.Name = "btnRemoveScreenPicture"
        Me.btnRemoveScreenPicture.Size = New System.Drawing.Size(65, 21)
        Me.btnRemoveScreenPicture.TabIndex = 4
        Me.btnRemoveScreenPicture.Text = "Remove"
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.btnRemoveScreenPicture, "")
        '
        'Label11
        '
        Me.Label11.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.Label11, "")
        Me.Label11.Location = New System.Drawing.Point(100, 4)
        Me.Label11.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.Label11, True)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(94, 21)
        Me.Label11.TabIndex = 0
        Me.Label11.Text = "Select picture"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.Label11, "")
        '
        'btnSelectBGPicture
        '
        Me.btnSelectBGPicture.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.btnSelectBGPicture, "")
        Me.btnSelectBGPicture.Location = New System.Drawing.Point(206, 4)
        Me.btnSelectBGPicture.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.btnSelectBGPicture, True)
        Me.btnSelectBGPicture.Name = "btnSelectBGPicture"
        Me.btnSelectBGPicture.Size = New System.Drawing.Size(35, 21)
        Me.btnSelectBGPicture.TabIndex = 2
        Me.btnSelectBGPicture.Text = "..."
        Me.btnSelectBGPicture.UseVisualStyleBackColor = True
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.btnSelectBGPicture, "")
        '
        'panScreenTypeSelect
        '
        Me.panScreenTypeSelect.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.panScreenTypeSelect, "")
        Me.panScreenTypeSelect.Controls.Add(Me.radScreenGradient)
        Me.panScreenTypeSelect.Controls.Add(Me.radScreenTexture)
        Me.panScreenTypeSelect.Controls.Add(Me.radScreenImage)
        Me.panScreenTypeSelect.Dock = System.Windows.Forms.DockStyle.Top
        Me.panScreenTypeSelect.Location = New System.Drawing.Point(0, 0)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.panScreenTypeSelect, True)
        Me.panScreenTypeSelect.Name = "panScreenTypeSelect"
        Me.panScreenTypeSelect.Size = New System.Drawing.Size(244, 30)
        Me.panScreenTypeSelect.TabIndex = 10
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.panScreenTypeSelect, "")
        '
        'radScreenGradient
        '
        Me.radScreenGradient.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.radScreenGradient, "")
        Me.radScreenGradient.Location = New System.Drawing.Point(168, 4)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.radScreenGradient, True)
        Me.radScreenGradient.Name = "radScreenGradient"
        Me.radScreenGradient.Size = New System.Drawing.Size(70, 21)
        Me.radScreenGradient.TabIndex = 2
        Me.radScreenGradient.TabStop = True
        Me.radScreenGradient.Text = "Gradient"
        Me.radScreenGradient.UseVisualStyleBackColor = True
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.radScreenGradient, "")
        '
        'radScreenTexture
        '
        Me.radScreenTexture.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.radScreenTexture, "")
        Me.radScreenTexture.Location = New System.Drawing.Point(80, 4)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.radScreenTexture, True)
        Me.radScreenTexture.Name = "radScreenTexture"
        Me.radScreenTexture.Size = New System.Drawing.Size(78, 21)
        Me.radScreenTexture.TabIndex = 1
        Me.radScreenTexture.TabStop = True
        Me.radScreenTexture.Text = "Texture"
        Me.radScreenTexture.UseVisualStyleBackColor = True
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.radScreenTexture, "")
        '
        'radScreenImage
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.radScreenImage, "")
        Me.radScreenImage.Location = New System.Drawing.Point(4, 4)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.radScreenImage, True)
        Me.radScreenImage.Name = "radScreenImage"
        Me.radScreenImage.Size = New System.Drawing.Size(70, 21)
        Me.radScreenImage.TabIndex = 0
        Me.radScreenImage.TabStop = True
        Me.radScreenImage.Text = "Image"
        Me.radScreenImage.UseVisualStyleBackColor = True
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.radScreenImage, "")
        '
        'tapObject
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.tapObject, "")
        Me.tapObject.Controls.Add(Me.panTextProperties)
        Me.tapObject.Controls.Add(Me.panTextSelect)
        Me.tapObject.Location = New System.Drawing.Point(4, 22)
        Me.tapObject.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.tapObject, True)
        Me.tapObject.Name = "tapObject"
        Me.tapObject.Size = New System.Drawing.Size(244, 718)
        Me.tapObject.TabIndex = 1
        Me.tapObject.Text = "Objects"
        Me.tapObject.UseVisualStyleBackColor = True
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.tapObject, "")
        '
        'panTextProperties
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.panTextProperties, "")
        Me.panTextProperties.Controls.Add(Me.grpTextColor)
        Me.panTextProperties.Controls.Add(Me.grpTextStyle)
        Me.panTextProperties.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panTextProperties.Location = New System.Drawing.Point(0, 374)
        Me.panTextProperties.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.panTextProperties, True)
        Me.panTextProperties.Name = "panTextProperties"
        Me.panTextProperties.Size = New System.Drawing.Size(244, 344)
        Me.panTextProperties.TabIndex = 28
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.panTextProperties, "")
        '
        'grpTextColor
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.grpTextColor, "")
        Me.grpTextColor.Controls.Add(Me.labTextFGColor)
        Me.grpTextColor.Controls.Add(Me.txtFGcolor)
        Me.grpTextColor.Controls.Add(Me.btnTextFGColor)
        Me.grpTextColor.Controls.Add(Me.chkTextBGTransparent)
        Me.grpTextColor.Controls.Add(Me.txtBGcolor)
        Me.grpTextColor.Controls.Add(Me.labTextBGColor)
        Me.grpTextColor.Controls.Add(Me.btnTextBGColor)
        Me.grpTextColor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpTextColor.Location = New System.Drawing.Point(0, 85)
        Me.grpTextColor.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.grpTextColor, True)
        Me.grpTextColor.Name = "grpTextColor"
        Me.grpTextColor.Padding = New System.Windows.Forms.Padding(2)
        Me.grpTextColor.Size = New System.Drawing.Size(244, 259)
        Me.grpTextColor.TabIndex = 5
        Me.grpTextColor.TabStop = False
        Me.grpTextColor.Text = "Colors"
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.grpTextColor, "")
        '
        'labTextFGColor
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.labTextFGColor, "")
        Me.labTextFGColor.Location = New System.Drawing.Point(4, 16)
        Me.labTextFGColor.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.labTextFGColor, True)
        Me.labTextFGColor.Name = "labTextFGColor"
        Me.labTextFGColor.Size = New System.Drawing.Size(80, 21)
        Me.labTextFGColor.TabIndex = 6
        Me.labTextFGColor.Text = "Foreground"
        Me.labTextFGColor.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.labTextFGColor, "")
        '
        'txtFGcolor
        '
        Me.txtFGcolor.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFGcolor.BackColor = System.Drawing.SystemColors.Window
        Me.txtFGcolor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.txtFGcolor, "TextChanged")
        Me.txtFGcolor.Enabled = False
        Me.txtFGcolor.ForeColor = System.Drawing.Color.Gray
        Me.txtFGcolor.Location = New System.Drawing.Point(174, 18)
        Me.txtFGcolor.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.txtFGcolor, True)
        Me.txtFGcolor.Name = "txtFGcolor"
        Me.txtFGcolor.ReadOnly = True
        Me.txtFGcolor.Size = New System.Drawing.Size(28, 21)
        Me.txtFGcolor.TabIndex = 4
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.txtFGcolor, "Text")
        Me.txtFGcolor.WordWrap = False
        '
        'btnTextFGColor
        '
        Me.btnTextFGColor.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.btnTextFGColor, "")
        Me.btnTextFGColor.Location = New System.Drawing.Point(211, 18)
        Me.btnTextFGColor.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.btnTextFGColor, True)
        Me.btnTextFGColor.Name = "btnTextFGColor"
        Me.btnTextFGColor.Size = New System.Drawing.Size(30, 21)
        Me.btnTextFGColor.TabIndex = 5
        Me.btnTextFGColor.Text = "..."
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.btnTextFGColor, "")
        '
        'chkTextBGTransparent
        '
        Me.chkTextBGTransparent.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.chkTextBGTransparent, "CheckedChanged")
        Me.chkTextBGTransparent.Location = New System.Drawing.Point(81, 42)
        Me.chkTextBGTransparent.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.chkTextBGTransparent, True)
        Me.chkTextBGTransparent.Name = "chkTextBGTransparent"
        Me.chkTextBGTransparent.Size = New System.Drawing.Size(89, 21)
        Me.chkTextBGTransparent.TabIndex = 0
        Me.chkTextBGTransparent.Text = "Transparent"
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.chkTextBGTransparent, "Checked")
        '
        'txtBGcolor
        '
        Me.txtBGcolor.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBGcolor.BackColor = System.Drawing.SystemColors.Window
        Me.txtBGcolor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.txtBGcolor, "TextChanged")
        Me.txtBGcolor.Enabled = False
        Me.txtBGcolor.Location = New System.Drawing.Point(174, 42)
        Me.txtBGcolor.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.txtBGcolor, True)
        Me.txtBGcolor.Name = "txtBGcolor"
        Me.txtBGcolor.ReadOnly = True
        Me.txtBGcolor.Size = New System.Drawing.Size(28, 21)
        Me.txtBGcolor.TabIndex = 2
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.txtBGcolor, "Text")
        Me.txtBGcolor.WordWrap = False
        '
        'labTextBGColor
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.labTextBGColor, "")
        Me.labTextBGColor.Location = New System.Drawing.Point(4, 42)
        Me.labTextBGColor.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.labTextBGColor, True)
        Me.labTextBGColor.Name = "labTextBGColor"
        Me.labTextBGColor.Size = New System.Drawing.Size(80, 21)
        Me.labTextBGColor.TabIndex = 1
        Me.labTextBGColor.Text = "Background"
        Me.labTextBGColor.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.labTextBGColor, "")
        '
        'btnTextBGColor
        '
        Me.btnTextBGColor.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.btnTextBGColor, "")
        Me.btnTextBGColor.Location = New System.Drawing.Point(211, 42)
        Me.btnTextBGColor.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.btnTextBGColor, True)
        Me.btnTextBGColor.Name = "btnTextBGColor"
        Me.btnTextBGColor.Size = New System.Drawing.Size(30, 21)
        Me.btnTextBGColor.TabIndex = 3
        Me.btnTextBGColor.Text = "..."
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.btnTextBGColor, "")
        '
        'grpTextStyle
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.grpTextStyle, "")
        Me.grpTextStyle.Controls.Add(Me.labTextFontSet)
        Me.grpTextStyle.Controls.Add(Me.labFont)
        Me.grpTextStyle.Controls.Add(Me.labTextAlign)
        Me.grpTextStyle.Controls.Add(Me.cboTextAlign)
        Me.grpTextStyle.Controls.Add(Me.txtTextFontSize)
        Me.grpTextStyle.Controls.Add(Me.txtTextFont)
        Me.grpTextStyle.Controls.Add(Me.btnTextFont)
        Me.grpTextStyle.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpTextStyle.Location = New System.Drawing.Point(0, 0)
        Me.grpTextStyle.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.grpTextStyle, True)
        Me.grpTextStyle.Name = "grpTextStyle"
        Me.grpTextStyle.Padding = New System.Windows.Forms.Padding(2)
        Me.grpTextStyle.Size = New System.Drawing.Size(244, 85)
        Me.grpTextStyle.TabIndex = 4
        Me.grpTextStyle.TabStop = False
        Me.grpTextStyle.Text = "Style"
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.grpTextStyle, "")
        '
        'labTextFontSet
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.labTextFontSet, "")
        Me.labTextFontSet.Location = New System.Drawing.Point(170, 17)
        Me.labTextFontSet.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.labTextFontSet, True)
        Me.labTextFontSet.Name = "labTextFontSet"
        Me.labTextFontSet.Size = New System.Drawing.Size(49, 11)
        Me.labTextFontSet.TabIndex = 9
        Me.labTextFontSet.Text = "Size"
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.labTextFontSet, "")
        Me.labTextFontSet.Visible = False
        '
        'labFont
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.labFont, "")
        Me.labFont.Location = New System.Drawing.Point(4, 17)
        Me.labFont.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.labFont, True)
        Me.labFont.Name = "labFont"
        Me.labFont.Size = New System.Drawing.Size(80, 13)
        Me.labFont.TabIndex = 8
        Me.labFont.Text = "Font"
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.labFont, "")
        '
        'labTextAlign
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.labTextAlign, "")
        Me.labTextAlign.Location = New System.Drawing.Point(5, 60)
        Me.labTextAlign.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.labTextAlign, True)
        Me.labTextAlign.Name = "labTextAlign"
        Me.labTextAlign.Size = New System.Drawing.Size(119, 21)
        Me.labTextAlign.TabIndex = 7
        Me.labTextAlign.Text = "Text alignment"
        Me.labTextAlign.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.labTextAlign, "")
        '
        'cboTextAlign
        '
        Me.cboTextAlign.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.cboTextAlign, "SelectedValueChanged")
        Me.cboTextAlign.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTextAlign.Items.AddRange(New Object() {"Middle Center", "Middle Left", "Middle Right", "Top Center", "Top Left", "Top Right", "Buttom Center", "Buttom Left", "Buttom Right"})
        Me.cboTextAlign.Location = New System.Drawing.Point(143, 60)
        Me.cboTextAlign.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.cboTextAlign, True)
        Me.cboTextAlign.Name = "cboTextAlign"
        Me.cboTextAlign.Size = New System.Drawing.Size(99, 21)
        Me.cboTextAlign.TabIndex = 6
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.cboTextAlign, "SelectedValue")
        '
        'txtTextFontSize
        '
        Me.txtTextFontSize.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTextFontSize.BackColor = System.Drawing.SystemColors.Window
        Me.txtTextFontSize.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.txtTextFontSize, "TextChanged")
        Me.txtTextFontSize.Enabled = False
        Me.txtTextFontSize.Location = New System.Drawing.Point(174, 34)
        Me.txtTextFontSize.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.txtTextFontSize, True)
        Me.txtTextFontSize.Name = "txtTextFontSize"
        Me.txtTextFontSize.ReadOnly = True
        Me.txtTextFontSize.Size = New System.Drawing.Size(28, 21)
        Me.txtTextFontSize.TabIndex = 5
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.txtTextFontSize, "Text")
        Me.txtTextFontSize.WordWrap = False
        '
        'txtTextFont
        '
        Me.txtTextFont.BackColor = System.Drawing.SystemColors.Window
        Me.txtTextFont.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.txtTextFont, "TextChanged")
        Me.txtTextFont.Enabled = False
        Me.txtTextFont.Location = New System.Drawing.Point(6, 34)
        Me.txtTextFont.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.txtTextFont, True)
        Me.txtTextFont.Name = "txtTextFont"
        Me.txtTextFont.ReadOnly = True
        Me.txtTextFont.Size = New System.Drawing.Size(158, 21)
        Me.txtTextFont.TabIndex = 1
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.txtTextFont, "Text")
        Me.txtTextFont.WordWrap = False
        '
        'btnTextFont
        '
        Me.btnTextFont.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.btnTextFont, "")
        Me.btnTextFont.Location = New System.Drawing.Point(211, 34)
        Me.btnTextFont.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.btnTextFont, True)
        Me.btnTextFont.Name = "btnTextFont"
        Me.btnTextFont.Size = New System.Drawing.Size(30, 21)
        Me.btnTextFont.TabIndex = 2
        Me.btnTextFont.Text = "..."
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.btnTextFont, "")
        '
        'panTextSelect
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.panTextSelect, "")
        Me.panTextSelect.Controls.Add(Me.panTextList)
        Me.panTextSelect.Controls.Add(Me.panTextButton)
        Me.panTextSelect.Controls.Add(Me.panTextEdit)
        Me.panTextSelect.Dock = System.Windows.Forms.DockStyle.Top
        Me.panTextSelect.Location = New System.Drawing.Point(0, 0)
        Me.panTextSelect.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.panTextSelect, True)
        Me.panTextSelect.Name = "panTextSelect"
        Me.panTextSelect.Size = New System.Drawing.Size(244, 374)
        Me.panTextSelect.TabIndex = 30
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.panTextSelect, "")
        '
        'panTextList
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.panTextList, "")
        Me.panTextList.Controls.Add(Me.lstObjects)
        Me.panTextList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panTextList.Location = New System.Drawing.Point(0, 72)
        Me.panTextList.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.panTextList, True)
        Me.panTextList.Name = "panTextList"
        Me.panTextList.Size = New System.Drawing.Size(244, 302)
        Me.panTextList.TabIndex = 3
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.panTextList, "")
        '
        'lstObjects
        '
        Me.lstObjects.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.lstObjects, "")
        Me.lstObjects.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstObjects.Location = New System.Drawing.Point(0, 0)
        Me.lstObjects.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.lstObjects, True)
        Me.lstObjects.Name = "lstObjects"
        Me.lstObjects.Size = New System.Drawing.Size(244, 302)
        Me.lstObjects.TabIndex = 1
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.lstObjects, "")
        '
        'panTextButton
        '
        Me.panTextButton.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.panTextButton, "")
        Me.panTextButton.Controls.Add(Me.btnCopyObject)
        Me.panTextButton.Controls.Add(Me.btnDeleteObject)
        Me.panTextButton.Controls.Add(Me.btnAddObject)
        Me.panTextButton.Dock = System.Windows.Forms.DockStyle.Top
        Me.panTextButton.Location = New System.Drawing.Point(0, 46)
        Me.panTextButton.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.panTextButton, True)
        Me.panTextButton.Name = "panTextButton"
        Me.panTextButton.Size = New System.Drawing.Size(244, 26)
        Me.panTextButton.TabIndex = 1
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.panTextButton, "")
        '
        'btnCopyObject
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.btnCopyObject, "")
        Me.btnCopyObject.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnCopyObject.Enabled = False
        Me.btnCopyObject.Location = New System.Drawing.Point(120, 0)
        Me.btnCopyObject.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.btnCopyObject, True)
        Me.btnCopyObject.Name = "btnCopyObject"
        Me.btnCopyObject.Size = New System.Drawing.Size(60, 22)
        Me.btnCopyObject.TabIndex = 2
        Me.btnCopyObject.Text = "Copy"
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.btnCopyObject, "")
        '
        'btnDeleteObject
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.btnDeleteObject, "")
        Me.btnDeleteObject.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnDeleteObject.Enabled = False
        Me.btnDeleteObject.Location = New System.Drawing.Point(0, 0)
        Me.btnDeleteObject.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.btnDeleteObject, True)
        Me.btnDeleteObject.Name = "btnDeleteObject"
        Me.btnDeleteObject.Size = New System.Drawing.Size(60, 22)
        Me.btnDeleteObject.TabIndex = 3
        Me.btnDeleteObject.Text = "Delete"
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.btnDeleteObject, "")
        '
        'btnAddObject
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.btnAddObject, "")
        Me.btnAddObject.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnAddObject.Location = New System.Drawing.Point(180, 0)
        Me.btnAddObject.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.btnAddObject, True)
        Me.btnAddObject.Name = "btnAddObject"
        Me.btnAddObject.Size = New System.Drawing.Size(60, 22)
        Me.btnAddObject.TabIndex = 1
        Me.btnAddObject.Text = "Add "
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.btnAddObject, "")
        '
        'panTextEdit
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.panTextEdit, "")
        Me.panTextEdit.Controls.Add(Me.btnTextFormula)
        Me.panTextEdit.Controls.Add(Me.txtTexEdit)
        Me.panTextEdit.Controls.Add(Me.labEditText)
        Me.panTextEdit.Dock = System.Windows.Forms.DockStyle.Top
        Me.panTextEdit.Location = New System.Drawing.Point(0, 0)
        Me.panTextEdit.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.panTextEdit, True)
        Me.panTextEdit.Name = "panTextEdit"
        Me.panTextEdit.Size = New System.Drawing.Size(244, 46)
        Me.panTextEdit.TabIndex = 1
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.panTextEdit, "")
        '
        'btnTextFormula
        '
        Me.btnTextFormula.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.btnTextFormula, "")
        Me.btnTextFormula.Enabled = False
        Me.btnTextFormula.Location = New System.Drawing.Point(185, 19)
        Me.btnTextFormula.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.btnTextFormula, True)
        Me.btnTextFormula.Name = "btnTextFormula"
        Me.btnTextFormula.Size = New System.Drawing.Size(56, 21)
        Me.btnTextFormula.TabIndex = 2
        Me.btnTextFormula.Text = "Formula"
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.btnTextFormula, "")
        '
        'txtTexEdit
        '
        Me.txtTexEdit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTexEdit.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.txtTexEdit, "TextChanged")
        Me.txtTexEdit.Location = New System.Drawing.Point(4, 19)
        Me.txtTexEdit.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.txtTexEdit, False)
        Me.txtTexEdit.Name = "txtTexEdit"
        Me.txtTexEdit.Size = New System.Drawing.Size(178, 21)
        Me.txtTexEdit.TabIndex = 1
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.txtTexEdit, "Text")
        '
        'labEditText
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.labEditText, "")
        Me.labEditText.Location = New System.Drawing.Point(4, 3)
        Me.labEditText.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.labEditText, True)
        Me.labEditText.Name = "labEditText"
        Me.labEditText.Size = New System.Drawing.Size(94, 14)
        Me.labEditText.TabIndex = 12
        Me.labEditText.Text = "Text or formula"
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.labEditText, "")
        '
        'tapPicture
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.tapPicture, "")
        Me.tapPicture.Controls.Add(Me.panPictureList)
        Me.tapPicture.Controls.Add(Me.panPictureButton)
        Me.tapPicture.Controls.Add(Me.panPictureSelect)
        Me.tapPicture.Controls.Add(Me.GroupBox8)
        Me.tapPicture.Location = New System.Drawing.Point(4, 22)
        Me.tapPicture.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.tapPicture, True)
        Me.tapPicture.Name = "tapPicture"
        Me.tapPicture.Size = New System.Drawing.Size(244, 718)
        Me.tapPicture.TabIndex = 2
        Me.tapPicture.Text = "Pictures"
        Me.tapPicture.UseVisualStyleBackColor = True
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.tapPicture, "")
        Me.tapPicture.Visible = False
        '
        'panPictureList
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.panPictureList, "")
        Me.panPictureList.Controls.Add(Me.lstPictures)
        Me.panPictureList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panPictureList.Location = New System.Drawing.Point(0, 210)
        Me.panPictureList.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.panPictureList, True)
        Me.panPictureList.Name = "panPictureList"
        Me.panPictureList.Size = New System.Drawing.Size(244, 468)
        Me.panPictureList.TabIndex = 43
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.panPictureList, "")
        '
        'lstPictures
        '
        Me.lstPictures.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.lstPictures, "")
        Me.lstPictures.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstPictures.Location = New System.Drawing.Point(0, 0)
        Me.lstPictures.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.lstPictures, True)
        Me.lstPictures.Name = "lstPictures"
        Me.lstPictures.Size = New System.Drawing.Size(244, 468)
        Me.lstPictures.TabIndex = 4
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.lstPictures, "")
        '
        'panPictureButton
        '
        Me.panPictureButton.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.panPictureButton, "")
        Me.panPictureButton.Controls.Add(Me.btnPictureDelete)
        Me.panPictureButton.Controls.Add(Me.btnPictureAdd)
        Me.panPictureButton.Dock = System.Windows.Forms.DockStyle.Top
        Me.panPictureButton.Location = New System.Drawing.Point(0, 184)
        Me.panPictureButton.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.panPictureButton, True)
        Me.panPictureButton.Name = "panPictureButton"
        Me.panPictureButton.Size = New System.Drawing.Size(244, 26)
        Me.panPictureButton.TabIndex = 21
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.panPictureButton, "")
        '
        'btnPictureDelete
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.btnPictureDelete, "")
        Me.btnPictureDelete.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnPictureDelete.Enabled = False
        Me.btnPictureDelete.Location = New System.Drawing.Point(180, 0)
        Me.btnPictureDelete.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.btnPictureDelete, True)
        Me.btnPictureDelete.Name = "btnPictureDelete"
        Me.btnPictureDelete.Size = New System.Drawing.Size(60, 22)
        Me.btnPictureDelete.TabIndex = 3
        Me.btnPictureDelete.Text = "Delete"
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.btnPictureDelete, "")
        '
        'btnPictureAdd
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.btnPictureAdd, "")
        Me.btnPictureAdd.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnPictureAdd.Location = New System.Drawing.Point(0, 0)
        Me.btnPictureAdd.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.btnPictureAdd, True)
        Me.btnPictureAdd.Name = "btnPictureAdd"
        Me.btnPictureAdd.Size = New System.Drawing.Size(58, 22)
        Me.btnPictureAdd.TabIndex = 2
        Me.btnPictureAdd.Text = "Add"
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.btnPictureAdd, "")
        '
        'panPictureSelect
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.panPictureSelect, "")
        Me.panPictureSelect.Controls.Add(Me.PictureShowSelPic)
        Me.panPictureSelect.Controls.Add(Me.btnPictureSelect)
        Me.panPictureSelect.Controls.Add(Me.labPictureSelect)
        Me.panPictureSelect.Dock = System.Windows.Forms.DockStyle.Top
        Me.panPictureSelect.Location = New System.Drawing.Point(0, 0)
        Me.panPictureSelect.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.panPictureSelect, True)
        Me.panPictureSelect.Name = "panPictureSelect"
        Me.panPictureSelect.Size = New System.Drawing.Size(244, 184)
        Me.panPictureSelect.TabIndex = 44
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.panPictureSelect, "")
        '
        'PictureShowSelPic
        '
        Me.PictureShowSelPic.BackColor = System.Drawing.SystemColors.ControlDark
        Me.PictureShowSelPic.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.PictureShowSelPic, "")
        Me.PictureShowSelPic.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PictureShowSelPic.Location = New System.Drawing.Point(0, 26)
        Me.PictureShowSelPic.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.PictureShowSelPic, True)
        Me.PictureShowSelPic.Name = "PictureShowSelPic"
        Me.PictureShowSelPic.Size = New System.Drawing.Size(244, 158)
        Me.PictureShowSelPic.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureShowSelPic.TabIndex = 37
        Me.PictureShowSelPic.TabStop = False
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.PictureShowSelPic, "")
        '
        'btnPictureSelect
        '
        Me.btnPictureSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.btnPictureSelect, "")
        Me.btnPictureSelect.Enabled = False
        Me.btnPictureSelect.Location = New System.Drawing.Point(212, 4)
        Me.btnPictureSelect.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.btnPictureSelect, True)
        Me.btnPictureSelect.Name = "btnPictureSelect"
        Me.btnPictureSelect.Size = New System.Drawing.Size(30, 21)
        Me.btnPictureSelect.TabIndex = 1
        Me.btnPictureSelect.Text = "..."
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.btnPictureSelect, "")
        '
        'labPictureSelect
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.labPictureSelect, "")
        Me.labPictureSelect.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.labPictureSelect.Location = New System.Drawing.Point(2, 4)
        Me.labPictureSelect.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.labPictureSelect, True)
        Me.labPictureSelect.Name = "labPictureSelect"
        Me.labPictureSelect.Size = New System.Drawing.Size(103, 21)
        Me.labPictureSelect.TabIndex = 35
        Me.labPictureSelect.Text = "Select picture"
        Me.labPictureSelect.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.labPictureSelect, "")
        '
        'GroupBox8
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.GroupBox8, "")
        Me.GroupBox8.Controls.Add(Me.cboPictureSizeMode)
        Me.GroupBox8.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox8.Location = New System.Drawing.Point(0, 678)
        Me.GroupBox8.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.GroupBox8, True)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox8.Size = New System.Drawing.Size(244, 40)
        Me.GroupBox8.TabIndex = 42
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Size mode"
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.GroupBox8, "")
        '
        'cboPictureSizeMode
        '
        Me.cboPictureSizeMode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.cboPictureSizeMode, "SelectedValueChanged")
        Me.cboPictureSizeMode.DisplayMember = "1"
        Me.cboPictureSizeMode.Items.AddRange(New Object() {"ScaleImage", "StretchImage", "CenterImage"})
        Me.cboPictureSizeMode.Location = New System.Drawing.Point(2, 13)
        Me.cboPictureSizeMode.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.cboPictureSizeMode, True)
        Me.cboPictureSizeMode.Name = "cboPictureSizeMode"
        Me.cboPictureSizeMode.Size = New System.Drawing.Size(240, 21)
        Me.cboPictureSizeMode.TabIndex = 5
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.cboPictureSizeMode, "SelectedValue")
        '
        'panPosition
        '
        Me.panPosition.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.panPosition, "")
        Me.panPosition.Controls.Add(Me.nudWidth)
        Me.panPosition.Controls.Add(Me.nudHeight)
        Me.panPosition.Controls.Add(Me.nudLeft)
        Me.panPosition.Controls.Add(Me.nudTop)
        Me.panPosition.Controls.Add(Me.labWidth)
        Me.panPosition.Controls.Add(Me.labHeight)
        Me.panPosition.Controls.Add(Me.labLeft)
        Me.panPosition.Controls.Add(Me.labTop)
        Me.panPosition.Dock = System.Windows.Forms.DockStyle.Top
        Me.panPosition.Enabled = False
        Me.panPosition.Location = New System.Drawing.Point(0, 19)
        Me.panPosition.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.panPosition, True)
        Me.panPosition.Name = "panPosition"
        Me.panPosition.Size = New System.Drawing.Size(252, 59)
        Me.panPosition.TabIndex = 1
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.panPosition, "")
        '
        'nudWidth
        '
        Me.nudWidth.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.nudWidth, "TextChanged")
        Me.nudWidth.Location = New System.Drawing.Point(198, 5)
        Me.nudWidth.Margin = New System.Windows.Forms.Padding(2)
        Me.nudWidth.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.FormChangedComponent1.SetMonitorForChanges(Me.nudWidth, False)
        Me.nudWidth.Name = "nudWidth"
        Me.nudWidth.Size = New System.Drawing.Size(46, 21)
        Me.nudWidth.TabIndex = 3
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.nudWidth, "Value")
        '
        'nudHeight
        '
        Me.nudHeight.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.nudHeight, "TextChanged")
        Me.nudHeight.Location = New System.Drawing.Point(198, 29)
        Me.nudHeight.Margin = New System.Windows.Forms.Padding(2)
        Me.nudHeight.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.FormChangedComponent1.SetMonitorForChanges(Me.nudHeight, False)
        Me.nudHeight.Name = "nudHeight"
        Me.nudHeight.Size = New System.Drawing.Size(46, 21)
        Me.nudHeight.TabIndex = 4
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.nudHeight, "Value")
        '
        'nudLeft
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.nudLeft, "TextChanged")
        Me.nudLeft.Location = New System.Drawing.Point(61, 5)
        Me.nudLeft.Margin = New System.Windows.Forms.Padding(2)
        Me.nudLeft.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.FormChangedComponent1.SetMonitorForChanges(Me.nudLeft, False)
        Me.nudLeft.Name = "nudLeft"
        Me.nudLeft.Size = New System.Drawing.Size(46, 21)
        Me.nudLeft.TabIndex = 1
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.nudLeft, "Value")
        '
        'nudTop
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.nudTop, "TextChanged")
        Me.nudTop.Location = New System.Drawing.Point(61, 29)
        Me.nudTop.Margin = New System.Windows.Forms.Padding(2)
        Me.nudTop.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.FormChangedComponent1.SetMonitorForChanges(Me.nudTop, False)
        Me.nudTop.Name = "nudTop"
        Me.nudTop.Size = New System.Drawing.Size(46, 21)
        Me.nudTop.TabIndex = 2
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.nudTop, "Value")
        '
        'labWidth
        '
        Me.labWidth.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.labWidth, "")
        Me.labWidth.Location = New System.Drawing.Point(142, 5)
        Me.labWidth.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.labWidth, True)
        Me.labWidth.Name = "labWidth"
        Me.labWidth.Size = New System.Drawing.Size(50, 21)
        Me.labWidth.TabIndex = 57
        Me.labWidth.Text = "Width"
        Me.labWidth.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.labWidth, "")
        '
        'labHeight
        '
        Me.labHeight.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.labHeight, "")
        Me.labHeight.Location = New System.Drawing.Point(142, 29)
        Me.labHeight.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.labHeight, True)
        Me.labHeight.Name = "labHeight"
        Me.labHeight.Size = New System.Drawing.Size(50, 21)
        Me.labHeight.TabIndex = 56
        Me.labHeight.Text = "Height"
        Me.labHeight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.labHeight, "")
        '
        'labLeft
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.labLeft, "")
        Me.labLeft.Location = New System.Drawing.Point(4, 5)
        Me.labLeft.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.labLeft, True)
        Me.labLeft.Name = "labLeft"
        Me.labLeft.Size = New System.Drawing.Size(50, 21)
        Me.labLeft.TabIndex = 55
        Me.labLeft.Text = "Left"
        Me.labLeft.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.labLeft, "")
        '
        'labTop
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.labTop, "")
        Me.labTop.Location = New System.Drawing.Point(4, 29)
        Me.labTop.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.labTop, True)
        Me.labTop.Name = "labTop"
        Me.labTop.Size = New System.Drawing.Size(50, 21)
        Me.labTop.TabIndex = 54
        Me.labTop.Text = "Top"
        Me.labTop.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.labTop, "")
        '
        'labHeader
        '
        Me.labHeader.BackColor = System.Drawing.Color.LightSkyBlue
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.labHeader, "")
        Me.labHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.labHeader.ForeColor = System.Drawing.Color.MidnightBlue
        Me.labHeader.Location = New System.Drawing.Point(0, 0)
        Me.labHeader.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.labHeader, True)
        Me.labHeader.Name = "labHeader"
        Me.labHeader.Size = New System.Drawing.Size(252, 19)
        Me.labHeader.TabIndex = 0
        Me.labHeader.Text = "Template Properties"
        Me.labHeader.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.labHeader, "")
        '
        'panHeader
        '
        Me.panHeader.AutoScroll = True
        Me.panHeader.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.panHeader, "")
        Me.panHeader.Controls.Add(Me.panStatusLED)
        Me.panHeader.Controls.Add(Me.txtName)
        Me.panHeader.Controls.Add(Me.Label17)
        Me.panHeader.Controls.Add(Me.cboScreenSize)
        Me.panHeader.Controls.Add(Me.labScreenSize)
        Me.panHeader.Controls.Add(Me.panStatusLEDColor)
        Me.panHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.panHeader.Location = New System.Drawing.Point(0, 0)
        Me.panHeader.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.panHeader, True)
        Me.panHeader.Name = "panHeader"
        Me.panHeader.Size = New System.Drawing.Size(925, 47)
        Me.panHeader.TabIndex = 0
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.panHeader, "")
        '
        'panStatusLED
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.panStatusLED, "")
        Me.panStatusLED.Controls.Add(Me.Label4)
        Me.panStatusLED.Controls.Add(Me.Label3)
        Me.panStatusLED.Controls.Add(Me.txtStatusLEDLevel)
        Me.panStatusLED.Controls.Add(Me.Label2)
        Me.panStatusLED.Controls.Add(Me.btnStatusLEDColor)
        Me.panStatusLED.Controls.Add(Me.Label1)
        Me.panStatusLED.Dock = System.Windows.Forms.DockStyle.Right
        Me.panStatusLED.Location = New System.Drawing.Point(592, 0)
        Me.panStatusLED.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.panStatusLED, True)
        Me.panStatusLED.Name = "panStatusLED"
        Me.panStatusLED.Size = New System.Drawing.Size(329, 35)
        Me.panStatusLED.TabIndex = 14
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.panStatusLED, "")
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.Label4, "")
        Me.Label4.Location = New System.Drawing.Point(226, 4)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.Label4, True)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(17, 21)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "%"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.Label4, "")
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.Label3, "")
        Me.Label3.Location = New System.Drawing.Point(109, 4)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.Label3, True)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(76, 21)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Brightness"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.Label3, "")
        '
        'txtStatusLEDLevel
        '
        Me.txtStatusLEDLevel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtStatusLEDLevel.BackColor = System.Drawing.SystemColors.Window
        Me.txtStatusLEDLevel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.txtStatusLEDLevel, "TextChanged")
        Me.txtStatusLEDLevel.Location = New System.Drawing.Point(189, 4)
        Me.txtStatusLEDLevel.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.txtStatusLEDLevel, True)
        Me.txtStatusLEDLevel.Name = "txtStatusLEDLevel"
        Me.txtStatusLEDLevel.Size = New System.Drawing.Size(33, 21)
        Me.txtStatusLEDLevel.TabIndex = 6
        Me.txtStatusLEDLevel.Text = "100"
        Me.txtStatusLEDLevel.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.txtStatusLEDLevel, "Text")
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.Label2, "")
        Me.Label2.Location = New System.Drawing.Point(247, 4)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.Label2, True)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(43, 21)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Color"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.Label2, "")
        '
        'btnStatusLEDColor
        '
        Me.btnStatusLEDColor.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.btnStatusLEDColor, "")
        Me.btnStatusLEDColor.Location = New System.Drawing.Point(294, 4)
        Me.btnStatusLEDColor.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.btnStatusLEDColor, True)
        Me.btnStatusLEDColor.Name = "btnStatusLEDColor"
        Me.btnStatusLEDColor.Size = New System.Drawing.Size(33, 21)
        Me.btnStatusLEDColor.TabIndex = 4
        Me.btnStatusLEDColor.Text = "..."
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.btnStatusLEDColor, "")
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.Label1, "")
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(34, 4)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.Label1, True)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(97, 21)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Status LED "
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.Label1, "")
        '
        'txtName
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.txtName, "TextChanged")
        Me.txtName.Location = New System.Drawing.Point(60, 5)
        Me.txtName.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.txtName, True)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(193, 21)
        Me.txtName.TabIndex = 1
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.txtName, "Text")
        '
        'Label17
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.Label17, "")
        Me.Label17.Location = New System.Drawing.Point(5, 4)
        Me.Label17.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.Label17, True)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Label17.Size = New System.Drawing.Size(51, 21)
        Me.Label17.TabIndex = 2
        Me.Label17.Text = "Name"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.Label17, "")
        '
        'cboScreenSize
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.cboScreenSize, "SelectedValueChanged")
        Me.cboScreenSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboScreenSize.Location = New System.Drawing.Point(340, 4)
        Me.cboScreenSize.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.cboScreenSize, True)
        Me.cboScreenSize.Name = "cboScreenSize"
        Me.cboScreenSize.Size = New System.Drawing.Size(153, 21)
        Me.cboScreenSize.TabIndex = 2
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.cboScreenSize, "SelectedValue")
        '
        'labScreenSize
        '
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.labScreenSize, "")
        Me.labScreenSize.Location = New System.Drawing.Point(275, 4)
        Me.labScreenSize.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.labScreenSize, True)
        Me.labScreenSize.Name = "labScreenSize"
        Me.labScreenSize.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.labScreenSize.Size = New System.Drawing.Size(62, 21)
        Me.labScreenSize.TabIndex = 0
        Me.labScreenSize.Text = "Screen Size"
        Me.labScreenSize.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.labScreenSize, "")
        '
        'panStatusLEDColor
        '
        Me.panStatusLEDColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.panStatusLEDColor, "")
        Me.panStatusLEDColor.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panStatusLEDColor.Location = New System.Drawing.Point(0, 35)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.panStatusLEDColor, True)
        Me.panStatusLEDColor.Name = "panStatusLEDColor"
        Me.panStatusLEDColor.Size = New System.Drawing.Size(921, 8)
        Me.panStatusLEDColor.TabIndex = 15
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.panStatusLEDColor, "")
        '
        'panEditor
        '
        Me.panEditor.AutoScroll = True
        Me.panEditor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.panEditor, "")
        Me.panEditor.Controls.Add(Me.picEditor)
        Me.panEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panEditor.Location = New System.Drawing.Point(0, 47)
        Me.panEditor.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.panEditor, True)
        Me.panEditor.Name = "panEditor"
        Me.panEditor.Size = New System.Drawing.Size(925, 775)
        Me.panEditor.TabIndex = 1
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.panEditor, "")
        '
        'picEditor
        '
        Me.picEditor.BackColor = System.Drawing.Color.White
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.picEditor, "")
        Me.picEditor.Location = New System.Drawing.Point(15, 15)
        Me.picEditor.Margin = New System.Windows.Forms.Padding(2)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.picEditor, True)
        Me.picEditor.Name = "picEditor"
        Me.picEditor.Size = New System.Drawing.Size(343, 330)
        Me.picEditor.TabIndex = 0
        Me.picEditor.TabStop = False
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.picEditor, "")
        '
        'PictureEditor
        '
        Me.PictureEditor.BackColor = System.Drawing.Color.White
        Me.FormChangedComponent1.SetChangeEventToMonitor(Me.PictureEditor, "")
        Me.PictureEditor.Location = New System.Drawing.Point(72, 36)
        Me.FormChangedComponent1.SetMonitorForChanges(Me.PictureEditor, True)
        Me.PictureEditor.Name = "PictureEditor"
        Me.PictureEditor.Size = New System.Drawing.Size(440, 456)
        Me.PictureEditor.TabIndex = 0
        Me.PictureEditor.TabStop = False
        Me.FormChangedComponent1.SetValueNameToMonitor(Me.PictureEditor, "")
        '
        'frmDesigner
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(1177, 848)
        Me.Controls.Add(Me.panEditor)
        Me.Controls.Add(Me.panHeader)
        Me.Controls.Add(Me.panTabs)
        Me.Controls.Add(Me.panFunction)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(940, 620)
        Me.Name = "frmDesigner"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Designer"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.panFunction.ResumeLayout(False)
        Me.panTabs.ResumeLayout(False)
        Me.tabMain.ResumeLayout(False)
        Me.tapGeneral.ResumeLayout(False)
        Me.tabGeneral.ResumeLayout(False)
        Me.tabRoom.ResumeLayout(False)
        Me.grpRoomDisplay.ResumeLayout(False)
        Me.tabPublic.ResumeLayout(False)
        Me.grpPublicDisplay.ResumeLayout(False)
        Me.grpPublicDisplay.PerformLayout()
        Me.tabGroup.ResumeLayout(False)
        Me.grpGroupDisplay.ResumeLayout(False)
        Me.grpGroupDisplay.PerformLayout()
        Me.tapScreen.ResumeLayout(False)
        Me.panScreen.ResumeLayout(False)
        Me.panScreenGradient.ResumeLayout(False)
        CType(Me.picTransparent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panGradient2.ResumeLayout(False)
        Me.panGradient2.PerformLayout()
        Me.panGradient1.ResumeLayout(False)
        Me.panGradient1.PerformLayout()
        Me.pamGradient.ResumeLayout(False)
        Me.panScreenTexture.ResumeLayout(False)
        CType(Me.picScreenTexture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panSelectScreenTexture.ResumeLayout(False)
        Me.panScreenImage.ResumeLayout(False)
        CType(Me.picScreenPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panScreenSelectPicture.ResumeLayout(False)
        Me.panScreenTypeSelect.ResumeLayout(False)
        Me.tapObject.ResumeLayout(False)
        Me.panTextProperties.ResumeLayout(False)
        Me.grpTextColor.ResumeLayout(False)
        Me.grpTextColor.PerformLayout()
        Me.grpTextStyle.ResumeLayout(False)
        Me.grpTextStyle.PerformLayout()
        Me.panTextSelect.ResumeLayout(False)
        Me.panTextList.ResumeLayout(False)
        Me.panTextButton.ResumeLayout(False)
        Me.panTextEdit.ResumeLayout(False)
        Me.panTextEdit.PerformLayout()
        Me.tapPicture.ResumeLayout(False)
        Me.panPictureList.ResumeLayout(False)
        Me.panPictureButton.ResumeLayout(False)
        Me.panPictureSelect.ResumeLayout(False)
        CType(Me.PictureShowSelPic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox8.ResumeLayout(False)
        Me.panPosition.ResumeLayout(False)
        CType(Me.nudWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudHeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudLeft, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudTop, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panHeader.ResumeLayout(False)
        Me.panHeader.PerformLayout()
        Me.panStatusLED.ResumeLayout(False)
        Me.panStatusLED.PerformLayout()
        Me.panEditor.ResumeLayout(False)
        CType(Me.picEditor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureEditor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
