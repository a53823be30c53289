<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEventDetails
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEventDetails))
        Me.panHeader = New System.Windows.Forms.Panel
        Me.labHeader = New System.Windows.Forms.Label
        Me.panMain = New System.Windows.Forms.Panel
        Me.grpRemarks = New System.Windows.Forms.GroupBox
        Me.TxtBRemark = New System.Windows.Forms.TextBox
        Me.grpPublicDisplays = New System.Windows.Forms.GroupBox
        Me.panPDDetails = New System.Windows.Forms.Panel
        Me.panPDText = New System.Windows.Forms.Panel
        Me.labBDThird = New System.Windows.Forms.Label
        Me.txtPDText3 = New System.Windows.Forms.TextBox
        Me.labBDSecond = New System.Windows.Forms.Label
        Me.labBDFirst = New System.Windows.Forms.Label
        Me.txtPDText2 = New System.Windows.Forms.TextBox
        Me.PictureBoxjunk = New System.Windows.Forms.PictureBox
        Me.txtPDText1 = New System.Windows.Forms.TextBox
        Me.panPDCurrentDayTiming = New System.Windows.Forms.Panel
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.cdePublicPreStart = New C1.Win.C1Input.C1DateEdit
        Me.labPDshow = New System.Windows.Forms.Label
        Me.labPDPostEnd = New System.Windows.Forms.Label
        Me.cboPublicPostEnd = New System.Windows.Forms.ComboBox
        Me.labPDPreStart = New System.Windows.Forms.Label
        Me.cboPublicPreStart = New System.Windows.Forms.ComboBox
        Me.panPDLogo = New System.Windows.Forms.Panel
        Me.picPDLogoPreview = New System.Windows.Forms.PictureBox
        Me.panPDLogoFunction = New System.Windows.Forms.Panel
        Me.btnPDLogoRemove = New System.Windows.Forms.Button
        Me.btnPDLogoSelect = New System.Windows.Forms.Button
        Me.grpRoomDisplays = New System.Windows.Forms.GroupBox
        Me.panRoomDetails = New System.Windows.Forms.Panel
        Me.panRoomText = New System.Windows.Forms.Panel
        Me.btnCopyText3 = New System.Windows.Forms.Button
        Me.btnCopyText2 = New System.Windows.Forms.Button
        Me.labRDThird = New System.Windows.Forms.Label
        Me.txtRDText3 = New System.Windows.Forms.TextBox
        Me.labRDFirst = New System.Windows.Forms.Label
        Me.labRDSecond = New System.Windows.Forms.Label
        Me.btnCopyText1 = New System.Windows.Forms.Button
        Me.txtRDText2 = New System.Windows.Forms.TextBox
        Me.txtRDText1 = New System.Windows.Forms.TextBox
        Me.panRoomCurrentDay = New System.Windows.Forms.Panel
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.cdePreStart = New C1.Win.C1Input.C1DateEdit
        Me.labRoomPostEnd = New System.Windows.Forms.Label
        Me.labRoomShow = New System.Windows.Forms.Label
        Me.labRoomPreStart = New System.Windows.Forms.Label
        Me.cboPostEnd = New System.Windows.Forms.ComboBox
        Me.cboPreStart = New System.Windows.Forms.ComboBox
        Me.panTemplate = New System.Windows.Forms.Panel
        Me.chkDefaultTemplate = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.cboTemplateSelect = New System.Windows.Forms.ComboBox
        Me.panLogoRoom = New System.Windows.Forms.Panel
        Me.picRoomLogoPreview = New System.Windows.Forms.PictureBox
        Me.panRoomLogoFunction = New System.Windows.Forms.Panel
        Me.btnRoomLogoCopy = New System.Windows.Forms.Button
        Me.btnRoomLogoSelect = New System.Windows.Forms.Button
        Me.btnRoomLogoRemove = New System.Windows.Forms.Button
        Me.panCustomers = New System.Windows.Forms.Panel
        Me.labCustomer = New System.Windows.Forms.Label
        Me.cboCustomers = New System.Windows.Forms.ComboBox
        Me.grpTiming = New System.Windows.Forms.GroupBox
        Me.cdeEventTimeTo = New C1.Win.C1Input.C1DateEdit
        Me.chkEventPreview = New System.Windows.Forms.CheckBox
        Me.labDateFrom = New System.Windows.Forms.Label
        Me.dtpEventPreview = New System.Windows.Forms.DateTimePicker
        Me.labTimeFrom = New System.Windows.Forms.Label
        Me.cdeEventTimeFrom = New C1.Win.C1Input.C1DateEdit
        Me.dtpEventDateFrom = New System.Windows.Forms.DateTimePicker
        Me.labTimeTo = New System.Windows.Forms.Label
        Me.labDateTo = New System.Windows.Forms.Label
        Me.dtpEventDateTo = New System.Windows.Forms.DateTimePicker
        Me.panRoom = New System.Windows.Forms.Panel
        Me.labMoreEvents = New System.Windows.Forms.Label
        Me.cboDailyEvents = New System.Windows.Forms.ComboBox
        Me.cboRoomSelect = New System.Windows.Forms.ComboBox
        Me.lblRoom = New System.Windows.Forms.Label
        Me.panButtons = New System.Windows.Forms.Panel
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnSaveClose = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.panHeader.SuspendLayout()
        Me.panMain.SuspendLayout()
        Me.grpRemarks.SuspendLayout()
        Me.grpPublicDisplays.SuspendLayout()
        Me.panPDDetails.SuspendLayout()
        Me.panPDText.SuspendLayout()
        CType(Me.PictureBoxjunk, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panPDCurrentDayTiming.SuspendLayout()
        CType(Me.cdePublicPreStart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panPDLogo.SuspendLayout()
        CType(Me.picPDLogoPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panPDLogoFunction.SuspendLayout()
        Me.grpRoomDisplays.SuspendLayout()
        Me.panRoomDetails.SuspendLayout()
        Me.panRoomText.SuspendLayout()
        Me.panRoomCurrentDay.SuspendLayout()
        CType(Me.cdePreStart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panTemplate.SuspendLayout()
        Me.panLogoRoom.SuspendLayout()
        CType(Me.picRoomLogoPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panRoomLogoFunction.SuspendLayout()
        Me.panCustomers.SuspendLayout()
        Me.grpTiming.SuspendLayout()
        CType(Me.cdeEventTimeTo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cdeEventTimeFrom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panRoom.SuspendLayout()
        Me.panButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'panHeader
        '
        resources.ApplyResources(Me.panHeader, "panHeader")
        Me.panHeader.Controls.Add(Me.labHeader)
        Me.panHeader.Name = "panHeader"
        '
        'labHeader
        '
        resources.ApplyResources(Me.labHeader, "labHeader")
        Me.labHeader.BackColor = System.Drawing.Color.LightSkyBlue
        Me.labHeader.ForeColor = System.Drawing.Color.MidnightBlue
        Me.labHeader.Name = "labHeader"
        '
        'panMain
        '
        resources.ApplyResources(Me.panMain, "panMain")
        Me.panMain.Controls.Add(Me.grpRemarks)
        Me.panMain.Controls.Add(Me.grpPublicDisplays)
        Me.panMain.Controls.Add(Me.grpRoomDisplays)
        Me.panMain.Controls.Add(Me.panCustomers)
        Me.panMain.Controls.Add(Me.grpTiming)
        Me.panMain.Controls.Add(Me.panRoom)
        Me.panMain.Name = "panMain"
        '
        'grpRemarks
        '
        resources.ApplyResources(Me.grpRemarks, "grpRemarks")
        Me.grpRemarks.Controls.Add(Me.TxtBRemark)
        Me.grpRemarks.Name = "grpRemarks"
        Me.grpRemarks.TabStop = False
        '
        'TxtBRemark
        '
        resources.ApplyResources(Me.TxtBRemark, "TxtBRemark")
        Me.TxtBRemark.Name = "TxtBRemark"
        '
        'grpPublicDisplays
        '
        resources.ApplyResources(Me.grpPublicDisplays, "grpPublicDisplays")
        Me.grpPublicDisplays.Controls.Add(Me.panPDDetails)
        Me.grpPublicDisplays.Controls.Add(Me.panPDLogo)
        Me.grpPublicDisplays.Name = "grpPublicDisplays"
        Me.grpPublicDisplays.TabStop = False
        '
        'panPDDetails
        '
        resources.ApplyResources(Me.panPDDetails, "panPDDetails")
        Me.panPDDetails.Controls.Add(Me.panPDText)
        Me.panPDDetails.Controls.Add(Me.panPDCurrentDayTiming)
        Me.panPDDetails.Name = "panPDDetails"
        '
        'panPDText
        '
        resources.ApplyResources(Me.panPDText, "panPDText")
        Me.panPDText.Controls.Add(Me.labBDThird)
        Me.panPDText.Controls.Add(Me.txtPDText3)
        Me.panPDText.Controls.Add(Me.labBDSecond)
        Me.panPDText.Controls.Add(Me.labBDFirst)
        Me.panPDText.Controls.Add(Me.txtPDText2)
        Me.panPDText.Controls.Add(Me.PictureBoxjunk)
        Me.panPDText.Controls.Add(Me.txtPDText1)
        Me.panPDText.Name = "panPDText"
        '
        'labBDThird
        '
        resources.ApplyResources(Me.labBDThird, "labBDThird")
        Me.labBDThird.Name = "labBDThird"
        '
        'txtPDText3
        '
        resources.ApplyResources(Me.txtPDText3, "txtPDText3")
        Me.txtPDText3.Name = "txtPDText3"
        '
        'labBDSecond
        '
        resources.ApplyResources(Me.labBDSecond, "labBDSecond")
        Me.labBDSecond.Name = "labBDSecond"
        '
        'labBDFirst
        '
        resources.ApplyResources(Me.labBDFirst, "labBDFirst")
        Me.labBDFirst.Name = "labBDFirst"
        '
        'txtPDText2
        '
        resources.ApplyResources(Me.txtPDText2, "txtPDText2")
        Me.txtPDText2.Name = "txtPDText2"
        '
        'PictureBoxjunk
        '
        resources.ApplyResources(Me.PictureBoxjunk, "PictureBoxjunk")
        Me.PictureBoxjunk.BackColor = System.Drawing.SystemColors.Desktop
        Me.PictureBoxjunk.Name = "PictureBoxjunk"
        Me.PictureBoxjunk.TabStop = False
        '
        'txtPDText1
        '
        resources.ApplyResources(Me.txtPDText1, "txtPDText1")
        Me.txtPDText1.Name = "txtPDText1"
        '
        'panPDCurrentDayTiming
        '
        resources.ApplyResources(Me.panPDCurrentDayTiming, "panPDCurrentDayTiming")
        Me.panPDCurrentDayTiming.Controls.Add(Me.Label5)
        Me.panPDCurrentDayTiming.Controls.Add(Me.Label4)
        Me.panPDCurrentDayTiming.Controls.Add(Me.cdePublicPreStart)
        Me.panPDCurrentDayTiming.Controls.Add(Me.labPDshow)
        Me.panPDCurrentDayTiming.Controls.Add(Me.labPDPostEnd)
        Me.panPDCurrentDayTiming.Controls.Add(Me.cboPublicPostEnd)
        Me.panPDCurrentDayTiming.Controls.Add(Me.labPDPreStart)
        Me.panPDCurrentDayTiming.Controls.Add(Me.cboPublicPreStart)
        Me.panPDCurrentDayTiming.Name = "panPDCurrentDayTiming"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'cdePublicPreStart
        '
        resources.ApplyResources(Me.cdePublicPreStart, "cdePublicPreStart")
        '
        'cdePublicPreStart.Calendar
        '
        Me.cdePublicPreStart.Calendar.AccessibleDescription = resources.GetString("cdePublicPreStart.Calendar.AccessibleDescription")
        Me.cdePublicPreStart.Calendar.AccessibleName = resources.GetString("cdePublicPreStart.Calendar.AccessibleName")
        Me.cdePublicPreStart.Calendar.AutoScroll = CType(resources.GetObject("cdePublicPreStart.Calendar.AutoScroll"), Boolean)
        Me.cdePublicPreStart.Calendar.BackgroundImage = CType(resources.GetObject("cdePublicPreStart.Calendar.BackgroundImage"), System.Drawing.Image)
        Me.cdePublicPreStart.Calendar.BackgroundImageLayout = CType(resources.GetObject("cdePublicPreStart.Calendar.BackgroundImageLayout"), System.Windows.Forms.ImageLayout)
        Me.cdePublicPreStart.Calendar.DayNameLength = 1
        Me.cdePublicPreStart.Calendar.FirstDayOfWeek = CType(resources.GetObject("cdePublicPreStart.Calendar.FirstDayOfWeek"), System.Windows.Forms.Day)
        Me.cdePublicPreStart.Calendar.Font = CType(resources.GetObject("cdePublicPreStart.Calendar.Font"), System.Drawing.Font)
        Me.cdePublicPreStart.Calendar.ImeMode = CType(resources.GetObject("cdePublicPreStart.Calendar.ImeMode"), System.Windows.Forms.ImeMode)
        Me.cdePublicPreStart.Calendar.RightToLeft = CType(resources.GetObject("cdePublicPreStart.Calendar.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cdePublicPreStart.Calendar.RightToLeftLayout = CType(resources.GetObject("cdePublicPreStart.Calendar.RightToLeftLayout"), Boolean)
        Me.cdePublicPreStart.Calendar.ShowWeekNumbers = CType(resources.GetObject("cdePublicPreStart.Calendar.ShowWeekNumbers"), Boolean)
        CType(Me.cdePublicPreStart, C1.Win.C1Input.C1TextBox).DisplayFormat.Inherit = CType(resources.GetObject("cdePublicPreStart.DisplayFormat.Inherit"), C1.Win.C1Input.FormatInfoInheritFlags)
        CType(Me.cdePublicPreStart, C1.Win.C1Input.C1TextBox).EditFormat.Inherit = CType(resources.GetObject("cdePublicPreStart.EditFormat.Inherit"), C1.Win.C1Input.FormatInfoInheritFlags)
        CType(Me.cdePublicPreStart, C1.Win.C1Input.C1TextBox).ErrorInfo.BeepOnError = CType(resources.GetObject("cdePublicPreStart.ErrorInfo.BeepOnError"), Boolean)
        CType(Me.cdePublicPreStart, C1.Win.C1Input.C1TextBox).ErrorInfo.ErrorMessage = resources.GetString("cdePublicPreStart.ErrorInfo.ErrorMessage")
        CType(Me.cdePublicPreStart, C1.Win.C1Input.C1TextBox).ErrorInfo.ErrorMessageCaption = resources.GetString("cdePublicPreStart.ErrorInfo.ErrorMessageCaption")
        CType(Me.cdePublicPreStart, C1.Win.C1Input.C1TextBox).ErrorInfo.ShowErrorMessage = CType(resources.GetObject("cdePublicPreStart.ErrorInfo.ShowErrorMessage"), Boolean)
        CType(Me.cdePublicPreStart, C1.Win.C1Input.C1TextBox).MaskInfo.AutoTabWhenFilled = CType(resources.GetObject("cdePublicPreStart.MaskInfo.AutoTabWhenFilled"), Boolean)
        CType(Me.cdePublicPreStart, C1.Win.C1Input.C1TextBox).MaskInfo.CopyWithLiterals = CType(resources.GetObject("cdePublicPreStart.MaskInfo.CopyWithLiterals"), Boolean)
        CType(Me.cdePublicPreStart, C1.Win.C1Input.C1TextBox).MaskInfo.Inherit = CType(resources.GetObject("cdePublicPreStart.MaskInfo.Inherit"), C1.Win.C1Input.MaskInfoInheritFlags)
        CType(Me.cdePublicPreStart, C1.Win.C1Input.C1TextBox).MaskInfo.PromptChar = CType(resources.GetObject("cdePublicPreStart.MaskInfo.PromptChar"), Char)
        CType(Me.cdePublicPreStart, C1.Win.C1Input.C1TextBox).MaskInfo.ShowLiterals = CType(resources.GetObject("cdePublicPreStart.MaskInfo.ShowLiterals"), C1.Win.C1Input.ShowLiteralsEnum)
        CType(Me.cdePublicPreStart, C1.Win.C1Input.C1TextBox).MaskInfo.StoredEmptyChar = CType(resources.GetObject("cdePublicPreStart.MaskInfo.StoredEmptyChar"), Char)
        Me.cdePublicPreStart.Name = "cdePublicPreStart"
        CType(Me.cdePublicPreStart, C1.Win.C1Input.C1TextBox).ParseInfo.DateTimeStyle = CType(resources.GetObject("cdePublicPreStart.ParseInfo.DateTimeStyle"), C1.Win.C1Input.DateTimeStyleFlags)
        CType(Me.cdePublicPreStart, C1.Win.C1Input.C1TextBox).ParseInfo.Inherit = CType(resources.GetObject("cdePublicPreStart.ParseInfo.Inherit"), C1.Win.C1Input.ParseInfoInheritFlags)
        CType(Me.cdePublicPreStart, C1.Win.C1Input.C1TextBox).PostValidation.Inherit = CType(resources.GetObject("cdePublicPreStart.PostValidation.Inherit"), C1.Win.C1Input.PostValidationInheritFlags)
        CType(Me.cdePublicPreStart, C1.Win.C1Input.C1TextBox).PostValidation.Validation = CType(resources.GetObject("cdePublicPreStart.PostValidation.Validation"), C1.Win.C1Input.PostValidationTypeEnum)
        CType(Me.cdePublicPreStart, C1.Win.C1Input.C1TextBox).PreValidation.Inherit = CType(resources.GetObject("cdePublicPreStart.PreValidation.Inherit"), C1.Win.C1Input.PreValidationInheritFlags)
        CType(Me.cdePublicPreStart, C1.Win.C1Input.C1TextBox).PreValidation.ItemSeparator = resources.GetString("cdePublicPreStart.PreValidation.ItemSeparator")
        CType(Me.cdePublicPreStart, C1.Win.C1Input.C1TextBox).PreValidation.PatternString = resources.GetString("cdePublicPreStart.PreValidation.PatternString")
        CType(Me.cdePublicPreStart, C1.Win.C1Input.C1TextBox).PreValidation.RegexOptions = CType(resources.GetObject("cdePublicPreStart.PreValidation.RegexOptions"), C1.Win.C1Input.RegexOptionFlags)
        CType(Me.cdePublicPreStart, C1.Win.C1Input.C1TextBox).PreValidation.Validation = CType(resources.GetObject("cdePublicPreStart.PreValidation.Validation"), C1.Win.C1Input.PreValidationTypeEnum)
        '
        'labPDshow
        '
        resources.ApplyResources(Me.labPDshow, "labPDshow")
        Me.labPDshow.Name = "labPDshow"
        '
        'labPDPostEnd
        '
        resources.ApplyResources(Me.labPDPostEnd, "labPDPostEnd")
        Me.labPDPostEnd.Name = "labPDPostEnd"
        '
        'cboPublicPostEnd
        '
        resources.ApplyResources(Me.cboPublicPostEnd, "cboPublicPostEnd")
        Me.cboPublicPostEnd.Items.AddRange(New Object() {resources.GetString("cboPublicPostEnd.Items"), resources.GetString("cboPublicPostEnd.Items1"), resources.GetString("cboPublicPostEnd.Items2"), resources.GetString("cboPublicPostEnd.Items3"), resources.GetString("cboPublicPostEnd.Items4"), resources.GetString("cboPublicPostEnd.Items5"), resources.GetString("cboPublicPostEnd.Items6"), resources.GetString("cboPublicPostEnd.Items7"), resources.GetString("cboPublicPostEnd.Items8"), resources.GetString("cboPublicPostEnd.Items9"), resources.GetString("cboPublicPostEnd.Items10")})
        Me.cboPublicPostEnd.Name = "cboPublicPostEnd"
        '
        'labPDPreStart
        '
        resources.ApplyResources(Me.labPDPreStart, "labPDPreStart")
        Me.labPDPreStart.Name = "labPDPreStart"
        '
        'cboPublicPreStart
        '
        resources.ApplyResources(Me.cboPublicPreStart, "cboPublicPreStart")
        Me.cboPublicPreStart.Items.AddRange(New Object() {resources.GetString("cboPublicPreStart.Items"), resources.GetString("cboPublicPreStart.Items1"), resources.GetString("cboPublicPreStart.Items2"), resources.GetString("cboPublicPreStart.Items3"), resources.GetString("cboPublicPreStart.Items4"), resources.GetString("cboPublicPreStart.Items5"), resources.GetString("cboPublicPreStart.Items6"), resources.GetString("cboPublicPreStart.Items7"), resources.GetString("cboPublicPreStart.Items8"), resources.GetString("cboPublicPreStart.Items9"), resources.GetString("cboPublicPreStart.Items10")})
        Me.cboPublicPreStart.Name = "cboPublicPreStart"
        '
        'panPDLogo
        '
        resources.ApplyResources(Me.panPDLogo, "panPDLogo")
        Me.panPDLogo.Controls.Add(Me.picPDLogoPreview)
        Me.panPDLogo.Controls.Add(Me.panPDLogoFunction)
        Me.panPDLogo.Name = "panPDLogo"
        '
        'picPDLogoPreview
        '
        resources.ApplyResources(Me.picPDLogoPreview, "picPDLogoPreview")
        Me.picPDLogoPreview.BackColor = System.Drawing.SystemColors.ControlDark
        Me.picPDLogoPreview.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picPDLogoPreview.Name = "picPDLogoPreview"
        Me.picPDLogoPreview.TabStop = False
        '
        'panPDLogoFunction
        '
        resources.ApplyResources(Me.panPDLogoFunction, "panPDLogoFunction")
        Me.panPDLogoFunction.Controls.Add(Me.btnPDLogoRemove)
        Me.panPDLogoFunction.Controls.Add(Me.btnPDLogoSelect)
        Me.panPDLogoFunction.Name = "panPDLogoFunction"
        '
        'btnPDLogoRemove
        '
        resources.ApplyResources(Me.btnPDLogoRemove, "btnPDLogoRemove")
        Me.btnPDLogoRemove.Name = "btnPDLogoRemove"
        '
        'btnPDLogoSelect
        '
        resources.ApplyResources(Me.btnPDLogoSelect, "btnPDLogoSelect")
        Me.btnPDLogoSelect.Name = "btnPDLogoSelect"
        '
        'grpRoomDisplays
        '
        resources.ApplyResources(Me.grpRoomDisplays, "grpRoomDisplays")
        Me.grpRoomDisplays.Controls.Add(Me.panRoomDetails)
        Me.grpRoomDisplays.Controls.Add(Me.panLogoRoom)
        Me.grpRoomDisplays.Name = "grpRoomDisplays"
        Me.grpRoomDisplays.TabStop = False
        '
        'panRoomDetails
        '
        resources.ApplyResources(Me.panRoomDetails, "panRoomDetails")
        Me.panRoomDetails.Controls.Add(Me.panRoomText)
        Me.panRoomDetails.Controls.Add(Me.panRoomCurrentDay)
        Me.panRoomDetails.Controls.Add(Me.panTemplate)
        Me.panRoomDetails.Name = "panRoomDetails"
        '
        'panRoomText
        '
        resources.ApplyResources(Me.panRoomText, "panRoomText")
        Me.panRoomText.Controls.Add(Me.btnCopyText3)
        Me.panRoomText.Controls.Add(Me.btnCopyText2)
        Me.panRoomText.Controls.Add(Me.labRDThird)
        Me.panRoomText.Controls.Add(Me.txtRDText3)
        Me.panRoomText.Controls.Add(Me.labRDFirst)
        Me.panRoomText.Controls.Add(Me.labRDSecond)
        Me.panRoomText.Controls.Add(Me.btnCopyText1)
        Me.panRoomText.Controls.Add(Me.txtRDText2)
        Me.panRoomText.Controls.Add(Me.txtRDText1)
        Me.panRoomText.Name = "panRoomText"
        '
        'btnCopyText3
        '
        resources.ApplyResources(Me.btnCopyText3, "btnCopyText3")
        Me.btnCopyText3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnCopyText3.Name = "btnCopyText3"
        '
        'btnCopyText2
        '
        resources.ApplyResources(Me.btnCopyText2, "btnCopyText2")
        Me.btnCopyText2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnCopyText2.Name = "btnCopyText2"
        '
        'labRDThird
        '
        resources.ApplyResources(Me.labRDThird, "labRDThird")
        Me.labRDThird.Name = "labRDThird"
        '
        'txtRDText3
        '
        resources.ApplyResources(Me.txtRDText3, "txtRDText3")
        Me.txtRDText3.Name = "txtRDText3"
        '
        'labRDFirst
        '
        resources.ApplyResources(Me.labRDFirst, "labRDFirst")
        Me.labRDFirst.Name = "labRDFirst"
        '
        'labRDSecond
        '
        resources.ApplyResources(Me.labRDSecond, "labRDSecond")
        Me.labRDSecond.Name = "labRDSecond"
        '
        'btnCopyText1
        '
        resources.ApplyResources(Me.btnCopyText1, "btnCopyText1")
        Me.btnCopyText1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnCopyText1.Name = "btnCopyText1"
        '
        'txtRDText2
        '
        resources.ApplyResources(Me.txtRDText2, "txtRDText2")
        Me.txtRDText2.Name = "txtRDText2"
        '
        'txtRDText1
        '
        resources.ApplyResources(Me.txtRDText1, "txtRDText1")
        Me.txtRDText1.Name = "txtRDText1"
        '
        'panRoomCurrentDay
        '
        resources.ApplyResources(Me.panRoomCurrentDay, "panRoomCurrentDay")
        Me.panRoomCurrentDay.Controls.Add(Me.Label3)
        Me.panRoomCurrentDay.Controls.Add(Me.Label2)
        Me.panRoomCurrentDay.Controls.Add(Me.cdePreStart)
        Me.panRoomCurrentDay.Controls.Add(Me.labRoomPostEnd)
        Me.panRoomCurrentDay.Controls.Add(Me.labRoomShow)
        Me.panRoomCurrentDay.Controls.Add(Me.labRoomPreStart)
        Me.panRoomCurrentDay.Controls.Add(Me.cboPostEnd)
        Me.panRoomCurrentDay.Controls.Add(Me.cboPreStart)
        Me.panRoomCurrentDay.Name = "panRoomCurrentDay"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'cdePreStart
        '
        resources.ApplyResources(Me.cdePreStart, "cdePreStart")
        '
        'cdePreStart.Calendar
        '
        Me.cdePreStart.Calendar.AccessibleDescription = resources.GetString("cdePreStart.Calendar.AccessibleDescription")
        Me.cdePreStart.Calendar.AccessibleName = resources.GetString("cdePreStart.Calendar.AccessibleName")
        Me.cdePreStart.Calendar.AutoScroll = CType(resources.GetObject("cdePreStart.Calendar.AutoScroll"), Boolean)
        Me.cdePreStart.Calendar.BackgroundImage = CType(resources.GetObject("cdePreStart.Calendar.BackgroundImage"), System.Drawing.Image)
        Me.cdePreStart.Calendar.BackgroundImageLayout = CType(resources.GetObject("cdePreStart.Calendar.BackgroundImageLayout"), System.Windows.Forms.ImageLayout)
        Me.cdePreStart.Calendar.DayNameLength = 1
        Me.cdePreStart.Calendar.FirstDayOfWeek = CType(resources.GetObject("cdePreStart.Calendar.FirstDayOfWeek"), System.Windows.Forms.Day)
        Me.cdePreStart.Calendar.Font = CType(resources.GetObject("cdePreStart.Calendar.Font"), System.Drawing.Font)
        Me.cdePreStart.Calendar.ImeMode = CType(resources.GetObject("cdePreStart.Calendar.ImeMode"), System.Windows.Forms.ImeMode)
        Me.cdePreStart.Calendar.RightToLeft = CType(resources.GetObject("cdePreStart.Calendar.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cdePreStart.Calendar.RightToLeftLayout = CType(resources.GetObject("cdePreStart.Calendar.RightToLeftLayout"), Boolean)
        Me.cdePreStart.Calendar.ShowWeekNumbers = CType(resources.GetObject("cdePreStart.Calendar.ShowWeekNumbers"), Boolean)
        CType(Me.cdePreStart, C1.Win.C1Input.C1TextBox).DisplayFormat.Inherit = CType(resources.GetObject("cdePreStart.DisplayFormat.Inherit"), C1.Win.C1Input.FormatInfoInheritFlags)
        CType(Me.cdePreStart, C1.Win.C1Input.C1TextBox).EditFormat.Inherit = CType(resources.GetObject("cdePreStart.EditFormat.Inherit"), C1.Win.C1Input.FormatInfoInheritFlags)
        CType(Me.cdePreStart, C1.Win.C1Input.C1TextBox).ErrorInfo.BeepOnError = CType(resources.GetObject("cdePreStart.ErrorInfo.BeepOnError"), Boolean)
        CType(Me.cdePreStart, C1.Win.C1Input.C1TextBox).ErrorInfo.ErrorMessage = resources.GetString("cdePreStart.ErrorInfo.ErrorMessage")
        CType(Me.cdePreStart, C1.Win.C1Input.C1TextBox).ErrorInfo.ErrorMessageCaption = resources.GetString("cdePreStart.ErrorInfo.ErrorMessageCaption")
        CType(Me.cdePreStart, C1.Win.C1Input.C1TextBox).ErrorInfo.ShowErrorMessage = CType(resources.GetObject("cdePreStart.ErrorInfo.ShowErrorMessage"), Boolean)
        CType(Me.cdePreStart, C1.Win.C1Input.C1TextBox).MaskInfo.AutoTabWhenFilled = CType(resources.GetObject("cdePreStart.MaskInfo.AutoTabWhenFilled"), Boolean)
        CType(Me.cdePreStart, C1.Win.C1Input.C1TextBox).MaskInfo.CopyWithLiterals = CType(resources.GetObject("cdePreStart.MaskInfo.CopyWithLiterals"), Boolean)
        CType(Me.cdePreStart, C1.Win.C1Input.C1TextBox).MaskInfo.Inherit = CType(resources.GetObject("cdePreStart.MaskInfo.Inherit"), C1.Win.C1Input.MaskInfoInheritFlags)
        CType(Me.cdePreStart, C1.Win.C1Input.C1TextBox).MaskInfo.PromptChar = CType(resources.GetObject("cdePreStart.MaskInfo.PromptChar"), Char)
        CType(Me.cdePreStart, C1.Win.C1Input.C1TextBox).MaskInfo.ShowLiterals = CType(resources.GetObject("cdePreStart.MaskInfo.ShowLiterals"), C1.Win.C1Input.ShowLiteralsEnum)
        CType(Me.cdePreStart, C1.Win.C1Input.C1TextBox).MaskInfo.StoredEmptyChar = CType(resources.GetObject("cdePreStart.MaskInfo.StoredEmptyChar"), Char)
        Me.cdePreStart.Name = "cdePreStart"
        CType(Me.cdePreStart, C1.Win.C1Input.C1TextBox).ParseInfo.DateTimeStyle = CType(resources.GetObject("cdePreStart.ParseInfo.DateTimeStyle"), C1.Win.C1Input.DateTimeStyleFlags)
        CType(Me.cdePreStart, C1.Win.C1Input.C1TextBox).ParseInfo.Inherit = CType(resources.GetObject("cdePreStart.ParseInfo.Inherit"), C1.Win.C1Input.ParseInfoInheritFlags)
        CType(Me.cdePreStart, C1.Win.C1Input.C1TextBox).PostValidation.Inherit = CType(resources.GetObject("cdePreStart.PostValidation.Inherit"), C1.Win.C1Input.PostValidationInheritFlags)
        CType(Me.cdePreStart, C1.Win.C1Input.C1TextBox).PostValidation.Validation = CType(resources.GetObject("cdePreStart.PostValidation.Validation"), C1.Win.C1Input.PostValidationTypeEnum)
        CType(Me.cdePreStart, C1.Win.C1Input.C1TextBox).PreValidation.Inherit = CType(resources.GetObject("cdePreStart.PreValidation.Inherit"), C1.Win.C1Input.PreValidationInheritFlags)
        CType(Me.cdePreStart, C1.Win.C1Input.C1TextBox).PreValidation.ItemSeparator = resources.GetString("cdePreStart.PreValidation.ItemSeparator")
        CType(Me.cdePreStart, C1.Win.C1Input.C1TextBox).PreValidation.PatternString = resources.GetString("cdePreStart.PreValidation.PatternString")
        CType(Me.cdePreStart, C1.Win.C1Input.C1TextBox).PreValidation.RegexOptions = CType(resources.GetObject("cdePreStart.PreValidation.RegexOptions"), C1.Win.C1Input.RegexOptionFlags)
        CType(Me.cdePreStart, C1.Win.C1Input.C1TextBox).PreValidation.Validation = CType(resources.GetObject("cdePreStart.PreValidation.Validation"), C1.Win.C1Input.PreValidationTypeEnum)
        '
        'labRoomPostEnd
        '
        resources.ApplyResources(Me.labRoomPostEnd, "labRoomPostEnd")
        Me.labRoomPostEnd.Name = "labRoomPostEnd"
        '
        'labRoomShow
        '
        resources.ApplyResources(Me.labRoomShow, "labRoomShow")
        Me.labRoomShow.Name = "labRoomShow"
        '
        'labRoomPreStart
        '
        resources.ApplyResources(Me.labRoomPreStart, "labRoomPreStart")
        Me.labRoomPreStart.Name = "labRoomPreStart"
        '
        'cboPostEnd
        '
        resources.ApplyResources(Me.cboPostEnd, "cboPostEnd")
        Me.cboPostEnd.Items.AddRange(New Object() {resources.GetString("cboPostEnd.Items"), resources.GetString("cboPostEnd.Items1"), resources.GetString("cboPostEnd.Items2"), resources.GetString("cboPostEnd.Items3"), resources.GetString("cboPostEnd.Items4"), resources.GetString("cboPostEnd.Items5"), resources.GetString("cboPostEnd.Items6"), resources.GetString("cboPostEnd.Items7"), resources.GetString("cboPostEnd.Items8"), resources.GetString("cboPostEnd.Items9"), resources.GetString("cboPostEnd.Items10")})
        Me.cboPostEnd.Name = "cboPostEnd"
        '
        'cboPreStart
        '
        resources.ApplyResources(Me.cboPreStart, "cboPreStart")
        Me.cboPreStart.Items.AddRange(New Object() {resources.GetString("cboPreStart.Items"), resources.GetString("cboPreStart.Items1"), resources.GetString("cboPreStart.Items2"), resources.GetString("cboPreStart.Items3"), resources.GetString("cboPreStart.Items4"), resources.GetString("cboPreStart.Items5"), resources.GetString("cboPreStart.Items6"), resources.GetString("cboPreStart.Items7"), resources.GetString("cboPreStart.Items8"), resources.GetString("cboPreStart.Items9"), resources.GetString("cboPreStart.Items10")})
        Me.cboPreStart.Name = "cboPreStart"
        '
        'panTemplate
        '
        resources.ApplyResources(Me.panTemplate, "panTemplate")
        Me.panTemplate.Controls.Add(Me.chkDefaultTemplate)
        Me.panTemplate.Controls.Add(Me.Label1)
        Me.panTemplate.Controls.Add(Me.cboTemplateSelect)
        Me.panTemplate.Name = "panTemplate"
        '
        'chkDefaultTemplate
        '
        resources.ApplyResources(Me.chkDefaultTemplate, "chkDefaultTemplate")
        Me.chkDefaultTemplate.Name = "chkDefaultTemplate"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'cboTemplateSelect
        '
        resources.ApplyResources(Me.cboTemplateSelect, "cboTemplateSelect")
        Me.cboTemplateSelect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTemplateSelect.Name = "cboTemplateSelect"
        '
        'panLogoRoom
        '
        resources.ApplyResources(Me.panLogoRoom, "panLogoRoom")
        Me.panLogoRoom.Controls.Add(Me.picRoomLogoPreview)
        Me.panLogoRoom.Controls.Add(Me.panRoomLogoFunction)
        Me.panLogoRoom.Name = "panLogoRoom"
        '
        'picRoomLogoPreview
        '
        resources.ApplyResources(Me.picRoomLogoPreview, "picRoomLogoPreview")
        Me.picRoomLogoPreview.BackColor = System.Drawing.SystemColors.ControlDark
        Me.picRoomLogoPreview.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picRoomLogoPreview.Name = "picRoomLogoPreview"
        Me.picRoomLogoPreview.TabStop = False
        '
        'panRoomLogoFunction
        '
        resources.ApplyResources(Me.panRoomLogoFunction, "panRoomLogoFunction")
        Me.panRoomLogoFunction.Controls.Add(Me.btnRoomLogoCopy)
        Me.panRoomLogoFunction.Controls.Add(Me.btnRoomLogoSelect)
        Me.panRoomLogoFunction.Controls.Add(Me.btnRoomLogoRemove)
        Me.panRoomLogoFunction.Name = "panRoomLogoFunction"
        '
        'btnRoomLogoCopy
        '
        resources.ApplyResources(Me.btnRoomLogoCopy, "btnRoomLogoCopy")
        Me.btnRoomLogoCopy.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnRoomLogoCopy.Name = "btnRoomLogoCopy"
        '
        'btnRoomLogoSelect
        '
        resources.ApplyResources(Me.btnRoomLogoSelect, "btnRoomLogoSelect")
        Me.btnRoomLogoSelect.Name = "btnRoomLogoSelect"
        '
        'btnRoomLogoRemove
        '
        resources.ApplyResources(Me.btnRoomLogoRemove, "btnRoomLogoRemove")
        Me.btnRoomLogoRemove.Name = "btnRoomLogoRemove"
        '
        'panCustomers
        '
        resources.ApplyResources(Me.panCustomers, "panCustomers")
        Me.panCustomers.Controls.Add(Me.labCustomer)
        Me.panCustomers.Controls.Add(Me.cboCustomers)
        Me.panCustomers.Name = "panCustomers"
        '
        'labCustomer
        '
        resources.ApplyResources(Me.labCustomer, "labCustomer")
        Me.labCustomer.Name = "labCustomer"
        '
        'cboCustomers
        '
        resources.ApplyResources(Me.cboCustomers, "cboCustomers")
        Me.cboCustomers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCustomers.Name = "cboCustomers"
        '
        'grpTiming
        '
        resources.ApplyResources(Me.grpTiming, "grpTiming")
        Me.grpTiming.Controls.Add(Me.cdeEventTimeTo)
        Me.grpTiming.Controls.Add(Me.chkEventPreview)
        Me.grpTiming.Controls.Add(Me.labDateFrom)
        Me.grpTiming.Controls.Add(Me.dtpEventPreview)
        Me.grpTiming.Controls.Add(Me.labTimeFrom)
        Me.grpTiming.Controls.Add(Me.cdeEventTimeFrom)
        Me.grpTiming.Controls.Add(Me.dtpEventDateFrom)
        Me.grpTiming.Controls.Add(Me.labTimeTo)
        Me.grpTiming.Controls.Add(Me.labDateTo)
        Me.grpTiming.Controls.Add(Me.dtpEventDateTo)
        Me.grpTiming.Name = "grpTiming"
        Me.grpTiming.TabStop = False
        '
        'cdeEventTimeTo
        '
        resources.ApplyResources(Me.cdeEventTimeTo, "cdeEventTimeTo")
        '
        'cdeEventTimeTo.Calendar
        '
        Me.cdeEventTimeTo.Calendar.AccessibleDescription = resources.GetString("cdeEventTimeTo.Calendar.AccessibleDescription")
        Me.cdeEventTimeTo.Calendar.AccessibleName = resources.GetString("cdeEventTimeTo.Calendar.AccessibleName")
        Me.cdeEventTimeTo.Calendar.AutoScroll = CType(resources.GetObject("cdeEventTimeTo.Calendar.AutoScroll"), Boolean)
        Me.cdeEventTimeTo.Calendar.BackgroundImage = CType(resources.GetObject("cdeEventTimeTo.Calendar.BackgroundImage"), System.Drawing.Image)
        Me.cdeEventTimeTo.Calendar.BackgroundImageLayout = CType(resources.GetObject("cdeEventTimeTo.Calendar.BackgroundImageLayout"), System.Windows.Forms.ImageLayout)
        Me.cdeEventTimeTo.Calendar.DayNameLength = 1
        Me.cdeEventTimeTo.Calendar.FirstDayOfWeek = CType(resources.GetObject("cdeEventTimeTo.Calendar.FirstDayOfWeek"), System.Windows.Forms.Day)
        Me.cdeEventTimeTo.Calendar.Font = CType(resources.GetObject("cdeEventTimeTo.Calendar.Font"), System.Drawing.Font)
        Me.cdeEventTimeTo.Calendar.ImeMode = CType(resources.GetObject("cdeEventTimeTo.Calendar.ImeMode"), System.Windows.Forms.ImeMode)
        Me.cdeEventTimeTo.Calendar.RightToLeft = CType(resources.GetObject("cdeEventTimeTo.Calendar.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cdeEventTimeTo.Calendar.RightToLeftLayout = CType(resources.GetObject("cdeEventTimeTo.Calendar.RightToLeftLayout"), Boolean)
        Me.cdeEventTimeTo.Calendar.ShowWeekNumbers = CType(resources.GetObject("cdeEventTimeTo.Calendar.ShowWeekNumbers"), Boolean)
        CType(Me.cdeEventTimeTo, C1.Win.C1Input.C1TextBox).DisplayFormat.Inherit = CType(resources.GetObject("cdeEventTimeTo.DisplayFormat.Inherit"), C1.Win.C1Input.FormatInfoInheritFlags)
        CType(Me.cdeEventTimeTo, C1.Win.C1Input.C1TextBox).EditFormat.Inherit = CType(resources.GetObject("cdeEventTimeTo.EditFormat.Inherit"), C1.Win.C1Input.FormatInfoInheritFlags)
        CType(Me.cdeEventTimeTo, C1.Win.C1Input.C1TextBox).ErrorInfo.BeepOnError = CType(resources.GetObject("cdeEventTimeTo.ErrorInfo.BeepOnError"), Boolean)
        CType(Me.cdeEventTimeTo, C1.Win.C1Input.C1TextBox).ErrorInfo.ErrorMessage = resources.GetString("cdeEventTimeTo.ErrorInfo.ErrorMessage")
        CType(Me.cdeEventTimeTo, C1.Win.C1Input.C1TextBox).ErrorInfo.ErrorMessageCaption = resources.GetString("cdeEventTimeTo.ErrorInfo.ErrorMessageCaption")
        CType(Me.cdeEventTimeTo, C1.Win.C1Input.C1TextBox).ErrorInfo.ShowErrorMessage = CType(resources.GetObject("cdeEventTimeTo.ErrorInfo.ShowErrorMessage"), Boolean)
        CType(Me.cdeEventTimeTo, C1.Win.C1Input.C1TextBox).MaskInfo.AutoTabWhenFilled = CType(resources.GetObject("cdeEventTimeTo.MaskInfo.AutoTabWhenFilled"), Boolean)
        CType(Me.cdeEventTimeTo, C1.Win.C1Input.C1TextBox).MaskInfo.CopyWithLiterals = CType(resources.GetObject("cdeEventTimeTo.MaskInfo.CopyWithLiterals"), Boolean)
        CType(Me.cdeEventTimeTo, C1.Win.C1Input.C1TextBox).MaskInfo.Inherit = CType(resources.GetObject("cdeEventTimeTo.MaskInfo.Inherit"), C1.Win.C1Input.MaskInfoInheritFlags)
        CType(Me.cdeEventTimeTo, C1.Win.C1Input.C1TextBox).MaskInfo.PromptChar = CType(resources.GetObject("cdeEventTimeTo.MaskInfo.PromptChar"), Char)
        CType(Me.cdeEventTimeTo, C1.Win.C1Input.C1TextBox).MaskInfo.ShowLiterals = CType(resources.GetObject("cdeEventTimeTo.MaskInfo.ShowLiterals"), C1.Win.C1Input.ShowLiteralsEnum)
        CType(Me.cdeEventTimeTo, C1.Win.C1Input.C1TextBox).MaskInfo.StoredEmptyChar = CType(resources.GetObject("cdeEventTimeTo.MaskInfo.StoredEmptyChar"), Char)
        Me.cdeEventTimeTo.Name = "cdeEventTimeTo"
        CType(Me.cdeEventTimeTo, C1.Win.C1Input.C1TextBox).ParseInfo.DateTimeStyle = CType(resources.GetObject("cdeEventTimeTo.ParseInfo.DateTimeStyle"), C1.Win.C1Input.DateTimeStyleFlags)
        CType(Me.cdeEventTimeTo, C1.Win.C1Input.C1TextBox).ParseInfo.Inherit = CType(resources.GetObject("cdeEventTimeTo.ParseInfo.Inherit"), C1.Win.C1Input.ParseInfoInheritFlags)
        CType(Me.cdeEventTimeTo, C1.Win.C1Input.C1TextBox).PostValidation.Inherit = CType(resources.GetObject("cdeEventTimeTo.PostValidation.Inherit"), C1.Win.C1Input.PostValidationInheritFlags)
        CType(Me.cdeEventTimeTo, C1.Win.C1Input.C1TextBox).PostValidation.Validation = CType(resources.GetObject("cdeEventTimeTo.PostValidation.Validation"), C1.Win.C1Input.PostValidationTypeEnum)
        CType(Me.cdeEventTimeTo, C1.Win.C1Input.C1TextBox).PreValidation.Inherit = CType(resources.GetObject("cdeEventTimeTo.PreValidation.Inherit"), C1.Win.C1Input.PreValidationInheritFlags)
        CType(Me.cdeEventTimeTo, C1.Win.C1Input.C1TextBox).PreValidation.ItemSeparator = resources.GetString("cdeEventTimeTo.PreValidation.ItemSeparator")
        CType(Me.cdeEventTimeTo, C1.Win.C1Input.C1TextBox).PreValidation.PatternString = resources.GetString("cdeEventTimeTo.PreValidation.PatternString")
        CType(Me.cdeEventTimeTo, C1.Win.C1Input.C1TextBox).PreValidation.RegexOptions = CType(resources.GetObject("cdeEventTimeTo.PreValidation.RegexOptions"), C1.Win.C1Input.RegexOptionFlags)
        CType(Me.cdeEventTimeTo, C1.Win.C1Input.C1TextBox).PreValidation.Validation = CType(resources.GetObject("cdeEventTimeTo.PreValidation.Validation"), C1.Win.C1Input.PreValidationTypeEnum)
        '
        'chkEventPreview
        '
        resources.ApplyResources(Me.chkEventPreview, "chkEventPreview")
        Me.chkEventPreview.Name = "chkEventPreview"
        Me.chkEventPreview.UseVisualStyleBackColor = True
        '
        'labDateFrom
        '
        resources.ApplyResources(Me.labDateFrom, "labDateFrom")
        Me.labDateFrom.Name = "labDateFrom"
        '
        'dtpEventPreview
        '
        resources.ApplyResources(Me.dtpEventPreview, "dtpEventPreview")
        Me.dtpEventPreview.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpEventPreview.Name = "dtpEventPreview"
        Me.dtpEventPreview.Value = New Date(2009, 1, 29, 22, 26, 29, 874)
        '
        'labTimeFrom
        '
        resources.ApplyResources(Me.labTimeFrom, "labTimeFrom")
        Me.labTimeFrom.Name = "labTimeFrom"
        '
        'cdeEventTimeFrom
        '
        resources.ApplyResources(Me.cdeEventTimeFrom, "cdeEventTimeFrom")
        '
        'cdeEventTimeFrom.Calendar
        '
        Me.cdeEventTimeFrom.Calendar.AccessibleDescription = resources.GetString("cdeEventTimeFrom.Calendar.AccessibleDescription")
        Me.cdeEventTimeFrom.Calendar.AccessibleName = resources.GetString("cdeEventTimeFrom.Calendar.AccessibleName")
        Me.cdeEventTimeFrom.Calendar.AutoScroll = CType(resources.GetObject("cdeEventTimeFrom.Calendar.AutoScroll"), Boolean)
        Me.cdeEventTimeFrom.Calendar.BackgroundImage = CType(resources.GetObject("cdeEventTimeFrom.Calendar.BackgroundImage"), System.Drawing.Image)
        Me.cdeEventTimeFrom.Calendar.BackgroundImageLayout = CType(resources.GetObject("cdeEventTimeFrom.Calendar.BackgroundImageLayout"), System.Windows.Forms.ImageLayout)
        Me.cdeEventTimeFrom.Calendar.DayNameLength = 1
        Me.cdeEventTimeFrom.Calendar.FirstDayOfWeek = CType(resources.GetObject("cdeEventTimeFrom.Calendar.FirstDayOfWeek"), System.Windows.Forms.Day)
        Me.cdeEventTimeFrom.Calendar.Font = CType(resources.GetObject("cdeEventTimeFrom.Calendar.Font"), System.Drawing.Font)
        Me.cdeEventTimeFrom.Calendar.ImeMode = CType(resources.GetObject("cdeEventTimeFrom.Calendar.ImeMode"), System.Windows.Forms.ImeMode)
        Me.cdeEventTimeFrom.Calendar.RightToLeft = CType(resources.GetObject("cdeEventTimeFrom.Calendar.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cdeEventTimeFrom.Calendar.RightToLeftLayout = CType(resources.GetObject("cdeEventTimeFrom.Calendar.RightToLeftLayout"), Boolean)
        Me.cdeEventTimeFrom.Calendar.ShowWeekNumbers = CType(resources.GetObject("cdeEventTimeFrom.Calendar.ShowWeekNumbers"), Boolean)
        CType(Me.cdeEventTimeFrom, C1.Win.C1Input.C1TextBox).DisplayFormat.Inherit = CType(resources.GetObject("cdeEventTimeFrom.DisplayFormat.Inherit"), C1.Win.C1Input.FormatInfoInheritFlags)
        CType(Me.cdeEventTimeFrom, C1.Win.C1Input.C1TextBox).EditFormat.Inherit = CType(resources.GetObject("cdeEventTimeFrom.EditFormat.Inherit"), C1.Win.C1Input.FormatInfoInheritFlags)
        CType(Me.cdeEventTimeFrom, C1.Win.C1Input.C1TextBox).ErrorInfo.BeepOnError = CType(resources.GetObject("cdeEventTimeFrom.ErrorInfo.BeepOnError"), Boolean)
        CType(Me.cdeEventTimeFrom, C1.Win.C1Input.C1TextBox).ErrorInfo.ErrorMessage = resources.GetString("cdeEventTimeFrom.ErrorInfo.ErrorMessage")
        CType(Me.cdeEventTimeFrom, C1.Win.C1Input.C1TextBox).ErrorInfo.ErrorMessageCaption = resources.GetString("cdeEventTimeFrom.ErrorInfo.ErrorMessageCaption")
        CType(Me.cdeEventTimeFrom, C1.Win.C1Input.C1TextBox).ErrorInfo.ShowErrorMessage = CType(resources.GetObject("cdeEventTimeFrom.ErrorInfo.ShowErrorMessage"), Boolean)
        CType(Me.cdeEventTimeFrom, C1.Win.C1Input.C1TextBox).MaskInfo.AutoTabWhenFilled = CType(resources.GetObject("cdeEventTimeFrom.MaskInfo.AutoTabWhenFilled"), Boolean)
        CType(Me.cdeEventTimeFrom, C1.Win.C1Input.C1TextBox).MaskInfo.CopyWithLiterals = CType(resources.GetObject("cdeEventTimeFrom.MaskInfo.CopyWithLiterals"), Boolean)
        CType(Me.cdeEventTimeFrom, C1.Win.C1Input.C1TextBox).MaskInfo.Inherit = CType(resources.GetObject("cdeEventTimeFrom.MaskInfo.Inherit"), C1.Win.C1Input.MaskInfoInheritFlags)
        CType(Me.cdeEventTimeFrom, C1.Win.C1Input.C1TextBox).MaskInfo.PromptChar = CType(resources.GetObject("cdeEventTimeFrom.MaskInfo.PromptChar"), Char)
        CType(Me.cdeEventTimeFrom, C1.Win.C1Input.C1TextBox).MaskInfo.ShowLiterals = CType(resources.GetObject("cdeEventTimeFrom.MaskInfo.ShowLiterals"), C1.Win.C1Input.ShowLiteralsEnum)
        CType(Me.cdeEventTimeFrom, C1.Win.C1Input.C1TextBox).MaskInfo.StoredEmptyChar = CType(resources.GetObject("cdeEventTimeFrom.MaskInfo.StoredEmptyChar"), Char)
        Me.cdeEventTimeFrom.Name = "cdeEventTimeFrom"
        CType(Me.cdeEventTimeFrom, C1.Win.C1Input.C1TextBox).ParseInfo.DateTimeStyle = CType(resources.GetObject("cdeEventTimeFrom.ParseInfo.DateTimeStyle"), C1.Win.C1Input.DateTimeStyleFlags)
        CType(Me.cdeEventTimeFrom, C1.Win.C1Input.C1TextBox).ParseInfo.Inherit = CType(resources.GetObject("cdeEventTimeFrom.ParseInfo.Inherit"), C1.Win.C1Input.ParseInfoInheritFlags)
        CType(Me.cdeEventTimeFrom, C1.Win.C1Input.C1TextBox).PostValidation.Inherit = CType(resources.GetObject("cdeEventTimeFrom.PostValidation.Inherit"), C1.Win.C1Input.PostValidationInheritFlags)
        CType(Me.cdeEventTimeFrom, C1.Win.C1Input.C1TextBox).PostValidation.Validation = CType(resources.GetObject("cdeEventTimeFrom.PostValidation.Validation"), C1.Win.C1Input.PostValidationTypeEnum)
        CType(Me.cdeEventTimeFrom, C1.Win.C1Input.C1TextBox).PreValidation.Inherit = CType(resources.GetObject("cdeEventTimeFrom.PreValidation.Inherit"), C1.Win.C1Input.PreValidationInheritFlags)
        CType(Me.cdeEventTimeFrom, C1.Win.C1Input.C1TextBox).PreValidation.ItemSeparator = resources.GetString("cdeEventTimeFrom.PreValidation.ItemSeparator")
        CType(Me.cdeEventTimeFrom, C1.Win.C1Input.C1TextBox).PreValidation.PatternString = resources.GetString("cdeEventTimeFrom.PreValidation.PatternString")
        CType(Me.cdeEventTimeFrom, C1.Win.C1Input.C1TextBox).PreValidation.RegexOptions = CType(resources.GetObject("cdeEventTimeFrom.PreValidation.RegexOptions"), C1.Win.C1Input.RegexOptionFlags)
        CType(Me.cdeEventTimeFrom, C1.Win.C1Input.C1TextBox).PreValidation.Validation = CType(resources.GetObject("cdeEventTimeFrom.PreValidation.Validation"), C1.Win.C1Input.PreValidationTypeEnum)
        '
        'dtpEventDateFrom
        '
        resources.ApplyResources(Me.dtpEventDateFrom, "dtpEventDateFrom")
        Me.dtpEventDateFrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpEventDateFrom.Name = "dtpEventDateFrom"
        Me.dtpEventDateFrom.Value = New Date(2009, 1, 29, 22, 26, 29, 894)
        '
        'labTimeTo
        '
        resources.ApplyResources(Me.labTimeTo, "labTimeTo")
        Me.labTimeTo.Name = "labTimeTo"
        '
        'labDateTo
        '
        resources.ApplyResources(Me.labDateTo, "labDateTo")
        Me.labDateTo.Name = "labDateTo"
        '
        'dtpEventDateTo
        '
        resources.ApplyResources(Me.dtpEventDateTo, "dtpEventDateTo")
        Me.dtpEventDateTo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpEventDateTo.Name = "dtpEventDateTo"
        Me.dtpEventDateTo.Value = New Date(2009, 1, 29, 22, 26, 29, 874)
        '
        'panRoom
        '
        resources.ApplyResources(Me.panRoom, "panRoom")
        Me.panRoom.Controls.Add(Me.labMoreEvents)
        Me.panRoom.Controls.Add(Me.cboDailyEvents)
        Me.panRoom.Controls.Add(Me.cboRoomSelect)
        Me.panRoom.Controls.Add(Me.lblRoom)
        Me.panRoom.Name = "panRoom"
        '
        'labMoreEvents
        '
        resources.ApplyResources(Me.labMoreEvents, "labMoreEvents")
        Me.labMoreEvents.Name = "labMoreEvents"
        '
        'cboDailyEvents
        '
        resources.ApplyResources(Me.cboDailyEvents, "cboDailyEvents")
        Me.cboDailyEvents.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDailyEvents.Name = "cboDailyEvents"
        '
        'cboRoomSelect
        '
        resources.ApplyResources(Me.cboRoomSelect, "cboRoomSelect")
        Me.cboRoomSelect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRoomSelect.Name = "cboRoomSelect"
        '
        'lblRoom
        '
        resources.ApplyResources(Me.lblRoom, "lblRoom")
        Me.lblRoom.Name = "lblRoom"
        '
        'panButtons
        '
        resources.ApplyResources(Me.panButtons, "panButtons")
        Me.panButtons.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panButtons.Controls.Add(Me.btnClose)
        Me.panButtons.Controls.Add(Me.btnDelete)
        Me.panButtons.Controls.Add(Me.btnSave)
        Me.panButtons.Controls.Add(Me.btnSaveClose)
        Me.panButtons.Name = "panButtons"
        '
        'btnClose
        '
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Name = "btnClose"
        '
        'btnDelete
        '
        resources.ApplyResources(Me.btnDelete, "btnDelete")
        Me.btnDelete.DialogResult = System.Windows.Forms.DialogResult.No
        Me.btnDelete.Name = "btnDelete"
        '
        'btnSave
        '
        resources.ApplyResources(Me.btnSave, "btnSave")
        Me.btnSave.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnSave.Name = "btnSave"
        '
        'btnSaveClose
        '
        resources.ApplyResources(Me.btnSaveClose, "btnSaveClose")
        Me.btnSaveClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnSaveClose.Name = "btnSaveClose"
        '
        'OpenFileDialog1
        '
        resources.ApplyResources(Me.OpenFileDialog1, "OpenFileDialog1")
        '
        'frmEventDetails
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.panMain)
        Me.Controls.Add(Me.panHeader)
        Me.Controls.Add(Me.panButtons)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEventDetails"
        Me.ShowInTaskbar = False
        Me.panHeader.ResumeLayout(False)
        Me.panMain.ResumeLayout(False)
        Me.grpRemarks.ResumeLayout(False)
        Me.grpRemarks.PerformLayout()
        Me.grpPublicDisplays.ResumeLayout(False)
        Me.panPDDetails.ResumeLayout(False)
        Me.panPDText.ResumeLayout(False)
        Me.panPDText.PerformLayout()
        CType(Me.PictureBoxjunk, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panPDCurrentDayTiming.ResumeLayout(False)
        CType(Me.cdePublicPreStart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panPDLogo.ResumeLayout(False)
        CType(Me.picPDLogoPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panPDLogoFunction.ResumeLayout(False)
        Me.grpRoomDisplays.ResumeLayout(False)
        Me.panRoomDetails.ResumeLayout(False)
        Me.panRoomDetails.PerformLayout()
        Me.panRoomText.ResumeLayout(False)
        Me.panRoomText.PerformLayout()
        Me.panRoomCurrentDay.ResumeLayout(False)
        CType(Me.cdePreStart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panTemplate.ResumeLayout(False)
        Me.panLogoRoom.ResumeLayout(False)
        CType(Me.picRoomLogoPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panRoomLogoFunction.ResumeLayout(False)
        Me.panCustomers.ResumeLayout(False)
        Me.grpTiming.ResumeLayout(False)
        CType(Me.cdeEventTimeTo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cdeEventTimeFrom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panRoom.ResumeLayout(False)
        Me.panButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents panHeader As System.Windows.Forms.Panel
    Friend WithEvents labHeader As System.Windows.Forms.Label
    Friend WithEvents panMain As System.Windows.Forms.Panel
    Friend WithEvents grpRemarks As System.Windows.Forms.GroupBox
    Friend WithEvents TxtBRemark As System.Windows.Forms.TextBox
    Friend WithEvents grpPublicDisplays As System.Windows.Forms.GroupBox
    Friend WithEvents panPDDetails As System.Windows.Forms.Panel
    Friend WithEvents panPDText As System.Windows.Forms.Panel
    Friend WithEvents labBDThird As System.Windows.Forms.Label
    Friend WithEvents txtPDText3 As System.Windows.Forms.TextBox
    Friend WithEvents labBDSecond As System.Windows.Forms.Label
    Friend WithEvents labBDFirst As System.Windows.Forms.Label
    Friend WithEvents txtPDText2 As System.Windows.Forms.TextBox
    Friend WithEvents PictureBoxjunk As System.Windows.Forms.PictureBox
    Friend WithEvents txtPDText1 As System.Windows.Forms.TextBox
    Friend WithEvents panPDCurrentDayTiming As System.Windows.Forms.Panel
    Friend WithEvents labPDshow As System.Windows.Forms.Label
    Friend WithEvents labPDPostEnd As System.Windows.Forms.Label
    Friend WithEvents cboPublicPostEnd As System.Windows.Forms.ComboBox
    Friend WithEvents labPDPreStart As System.Windows.Forms.Label
    Friend WithEvents cboPublicPreStart As System.Windows.Forms.ComboBox
    Friend WithEvents panPDLogo As System.Windows.Forms.Panel
    Friend WithEvents picPDLogoPreview As System.Windows.Forms.PictureBox
    Friend WithEvents panPDLogoFunction As System.Windows.Forms.Panel
    Friend WithEvents btnPDLogoRemove As System.Windows.Forms.Button
    Friend WithEvents btnPDLogoSelect As System.Windows.Forms.Button
    Friend WithEvents grpRoomDisplays As System.Windows.Forms.GroupBox
    Friend WithEvents panRoomDetails As System.Windows.Forms.Panel
    Friend WithEvents panRoomText As System.Windows.Forms.Panel
    Friend WithEvents btnCopyText3 As System.Windows.Forms.Button
    Friend WithEvents btnCopyText2 As System.Windows.Forms.Button
    Friend WithEvents labRDThird As System.Windows.Forms.Label
    Friend WithEvents txtRDText3 As System.Windows.Forms.TextBox
    Friend WithEvents labRDFirst As System.Windows.Forms.Label
    Friend WithEvents labRDSecond As System.Windows.Forms.Label
    Friend WithEvents btnCopyText1 As System.Windows.Forms.Button
    Friend WithEvents txtRDText2 As System.Windows.Forms.TextBox
    Friend WithEvents txtRDText1 As System.Windows.Forms.TextBox
    Friend WithEvents panRoomCurrentDay As System.Windows.Forms.Panel
    Friend WithEvents labRoomPostEnd As System.Windows.Forms.Label
    Friend WithEvents labRoomShow As System.Windows.Forms.Label
    Friend WithEvents labRoomPreStart As System.Windows.Forms.Label
    Friend WithEvents cboPostEnd As System.Windows.Forms.ComboBox
    Friend WithEvents cboPreStart As System.Windows.Forms.ComboBox
    Friend WithEvents panTemplate As System.Windows.Forms.Panel
    Friend WithEvents chkDefaultTemplate As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboTemplateSelect As System.Windows.Forms.ComboBox
    Friend WithEvents panLogoRoom As System.Windows.Forms.Panel
    Friend WithEvents picRoomLogoPreview As System.Windows.Forms.PictureBox
    Friend WithEvents panRoomLogoFunction As System.Windows.Forms.Panel
    Friend WithEvents btnRoomLogoRemove As System.Windows.Forms.Button
    Friend WithEvents btnRoomLogoSelect As System.Windows.Forms.Button
    Friend WithEvents panCustomers As System.Windows.Forms.Panel
    Friend WithEvents labCustomer As System.Windows.Forms.Label
    Friend WithEvents cboCustomers As System.Windows.Forms.ComboBox
    Friend WithEvents grpTiming As System.Windows.Forms.GroupBox
    Friend WithEvents cdeEventTimeTo As C1.Win.C1Input.C1DateEdit
    Friend WithEvents chkEventPreview As System.Windows.Forms.CheckBox
    Friend WithEvents labDateFrom As System.Windows.Forms.Label
    Friend WithEvents dtpEventPreview As System.Windows.Forms.DateTimePicker
    Friend WithEvents labTimeFrom As System.Windows.Forms.Label
    Friend WithEvents cdeEventTimeFrom As C1.Win.C1Input.C1DateEdit
    Friend WithEvents dtpEventDateFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents labTimeTo As System.Windows.Forms.Label
    Friend WithEvents labDateTo As System.Windows.Forms.Label
    Friend WithEvents dtpEventDateTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents panRoom As System.Windows.Forms.Panel
    Friend WithEvents labMoreEvents As System.Windows.Forms.Label
    Friend WithEvents cboDailyEvents As System.Windows.Forms.ComboBox
    Friend WithEvents cboRoomSelect As System.Windows.Forms.ComboBox
    Friend WithEvents lblRoom As System.Windows.Forms.Label
    Friend WithEvents panButtons As System.Windows.Forms.Panel
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnSaveClose As System.Windows.Forms.Button
    Friend WithEvents btnRoomLogoCopy As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cdePublicPreStart As C1.Win.C1Input.C1DateEdit
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cdePreStart As C1.Win.C1Input.C1DateEdit
End Class
