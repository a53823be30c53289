Partial Class frmDirectDisplayAccess
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDirectDisplayAccess))
        Me.labHeader = New System.Windows.Forms.Label
        Me.panButtons = New System.Windows.Forms.Panel
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnResend = New System.Windows.Forms.Button
        Me.btnStopMovie = New System.Windows.Forms.Button
        Me.btnSaveMovie = New System.Windows.Forms.Button
        Me.btnSaveImage = New System.Windows.Forms.Button
        Me.btnSaveSequence = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnRefresh = New System.Windows.Forms.Button
        Me.panMain = New System.Windows.Forms.Panel
        Me.panLeft = New System.Windows.Forms.Panel
        Me.panListView = New System.Windows.Forms.Panel
        Me.lsvTasks = New System.Windows.Forms.ListView
        Me.colFTPuploadID = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.colInfoboardID = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.colTerminalID = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.colStartTime = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.colEndTime = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.colDisplay = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.colType = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.colDetail = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.colStatus = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.colRetry = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.colTerminalScheduleID = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.colStatusLEDColor = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.cmnTasks = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuDelete = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuForceDelete = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuStopMovie = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuResend = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuRefresh = New System.Windows.Forms.ToolStripMenuItem
        Me.panDisplay = New System.Windows.Forms.Panel
        Me.btnDateDown = New System.Windows.Forms.Button
        Me.btnDateUp = New System.Windows.Forms.Button
        Me.btnNew = New System.Windows.Forms.Button
        Me.dtpSelectDate = New System.Windows.Forms.DateTimePicker
        Me.labDate = New System.Windows.Forms.Label
        Me.labDisplays = New System.Windows.Forms.Label
        Me.cboSelectDisplay = New System.Windows.Forms.ComboBox
        Me.panRight = New System.Windows.Forms.Panel
        Me.panTab = New System.Windows.Forms.Panel
        Me.tabMedia = New System.Windows.Forms.TabControl
        Me.tpgImage = New System.Windows.Forms.TabPage
        Me.panImage = New System.Windows.Forms.Panel
        Me.grpImage = New System.Windows.Forms.GroupBox
        Me.panShowImage = New System.Windows.Forms.Panel
        Me.picImage = New System.Windows.Forms.PictureBox
        Me.panImagePreviewFunction = New System.Windows.Forms.Panel
        Me.btnRemoveImage = New System.Windows.Forms.Button
        Me.btnSelectImage = New System.Windows.Forms.Button
        Me.tpgSequence = New System.Windows.Forms.TabPage
        Me.panSequence = New System.Windows.Forms.Panel
        Me.grpSequence = New System.Windows.Forms.GroupBox
        Me.panSequenceImage = New System.Windows.Forms.Panel
        Me.picSequenceImage = New System.Windows.Forms.PictureBox
        Me.panSequenceSettings = New System.Windows.Forms.Panel
        Me.labSeconds = New System.Windows.Forms.Label
        Me.labBlendingTime = New System.Windows.Forms.Label
        Me.txtInterval = New System.Windows.Forms.TextBox
        Me.labBlending = New System.Windows.Forms.Label
        Me.cboBlendingTypes = New System.Windows.Forms.ComboBox
        Me.picSequenceTemp = New System.Windows.Forms.PictureBox
        Me.panShowSequence = New System.Windows.Forms.Panel
        Me.lsvSlideShow = New System.Windows.Forms.ListView
        Me.imlPreview = New System.Windows.Forms.ImageList(Me.components)
        Me.btnRemoveSequence = New System.Windows.Forms.Button
        Me.btnLoadSlides = New System.Windows.Forms.Button
        Me.btnClearSequence = New System.Windows.Forms.Button
        Me.btnInsertSequence = New System.Windows.Forms.Button
        Me.btnAddSequence = New System.Windows.Forms.Button
        Me.tpgMovie = New System.Windows.Forms.TabPage
        Me.panMovie = New System.Windows.Forms.Panel
        Me.grpMovie = New System.Windows.Forms.GroupBox
        Me.radMovieTemplate = New System.Windows.Forms.RadioButton
        Me.radMovieFullScreen = New System.Windows.Forms.RadioButton
        Me.panMovieAllignment = New System.Windows.Forms.Panel
        Me.panShowMovie = New System.Windows.Forms.Panel
        Me.panMoviePosition = New System.Windows.Forms.Panel
        Me.labMoviePreview = New System.Windows.Forms.Label
        Me.picMovie = New System.Windows.Forms.PictureBox
        Me.tlpMovieValues = New System.Windows.Forms.TableLayoutPanel
        Me.labResVertical = New System.Windows.Forms.Label
        Me.labMoviePositionY = New System.Windows.Forms.Label
        Me.labResHorizontal = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.labMoviePxText = New System.Windows.Forms.Label
        Me.labMovieW = New System.Windows.Forms.Label
        Me.labMovieH = New System.Windows.Forms.Label
        Me.labMoviePyText = New System.Windows.Forms.Label
        Me.labMovieWidth = New System.Windows.Forms.Label
        Me.labMovieHeight = New System.Windows.Forms.Label
        Me.labMoviePositionX = New System.Windows.Forms.Label
        Me.chkMovieSound = New System.Windows.Forms.CheckBox
        Me.chkStreaming = New System.Windows.Forms.CheckBox
        Me.chkMovieLoop = New System.Windows.Forms.CheckBox
        Me.txtMovieFileName = New System.Windows.Forms.TextBox
        Me.txtHTTPMovieURL = New System.Windows.Forms.TextBox
        Me.chkNetSource = New System.Windows.Forms.CheckBox
        Me.btnSelectMovie = New System.Windows.Forms.Button
        Me.labMovieBuffer = New System.Windows.Forms.Label
        Me.labMovieBufferBytes = New System.Windows.Forms.Label
        Me.txtMovieBuffer = New System.Windows.Forms.TextBox
        Me.panStatusLEDColor = New System.Windows.Forms.Panel
        Me.panTiming = New System.Windows.Forms.Panel
        Me.chkDisableEventSignage = New System.Windows.Forms.CheckBox
        Me.chkDateTo = New System.Windows.Forms.CheckBox
        Me.cdtTimeTo = New C1.Win.C1Input.C1DateEdit
        Me.cdtTimeFrom = New C1.Win.C1Input.C1DateEdit
        Me.dtpDateTo = New System.Windows.Forms.DateTimePicker
        Me.dtpDateFrom = New System.Windows.Forms.DateTimePicker
        Me.labTimeFrom = New System.Windows.Forms.Label
        Me.labTimeTo = New System.Windows.Forms.Label
        Me.labDateFrom = New System.Windows.Forms.Label
        Me.grpRecurrent = New System.Windows.Forms.GroupBox
        Me.chkSunday = New System.Windows.Forms.CheckBox
        Me.chkSaturday = New System.Windows.Forms.CheckBox
        Me.chkFriday = New System.Windows.Forms.CheckBox
        Me.chkThursday = New System.Windows.Forms.CheckBox
        Me.chkWednesday = New System.Windows.Forms.CheckBox
        Me.chkTuesday = New System.Windows.Forms.CheckBox
        Me.chkMonday = New System.Windows.Forms.CheckBox
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.panButtons.SuspendLayout()
        Me.panMain.SuspendLayout()
        Me.panLeft.SuspendLayout()
        Me.panListView.SuspendLayout()
        Me.cmnTasks.SuspendLayout()
        Me.panDisplay.SuspendLayout()
        Me.panRight.SuspendLayout()
        Me.panTab.SuspendLayout()
        Me.tabMedia.SuspendLayout()
        Me.tpgImage.SuspendLayout()
        Me.panImage.SuspendLayout()
        Me.grpImage.SuspendLayout()
        Me.panShowImage.SuspendLayout()
        CType(Me.picImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panImagePreviewFunction.SuspendLayout()
        Me.tpgSequence.SuspendLayout()
        Me.panSequence.SuspendLayout()
        Me.grpSequence.SuspendLayout()
        Me.panSequenceImage.SuspendLayout()
        CType(Me.picSequenceImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panSequenceSettings.SuspendLayout()
        CType(Me.picSequenceTemp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panShowSequence.SuspendLayout()
        Me.tpgMovie.SuspendLayout()
        Me.panMovie.SuspendLayout()
        Me.grpMovie.SuspendLayout()
        Me.panMovieAllignment.SuspendLayout()
        Me.panShowMovie.SuspendLayout()
        Me.panMoviePosition.SuspendLayout()
        CType(Me.picMovie, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tlpMovieValues.SuspendLayout()
        Me.panTiming.SuspendLayout()
        CType(Me.cdtTimeTo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cdtTimeFrom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpRecurrent.SuspendLayout()
        Me.SuspendLayout()
        '
        'labHeader
        '
        Me.labHeader.BackColor = System.Drawing.Color.LightSkyBlue
        Me.labHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.labHeader.ForeColor = System.Drawing.Color.MidnightBlue
        Me.labHeader.Location = New System.Drawing.Point(0, 0)
        Me.labHeader.Name = "labHeader"
        Me.labHeader.Size = New System.Drawing.Size(947, 23)
        Me.labHeader.TabIndex = 112
        Me.labHeader.Text = "Task scheduler"
        Me.labHeader.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'panButtons
        '
        Me.panButtons.AccessibleDescription = "Refresh Button"
        Me.panButtons.AccessibleName = "Refresh Button"
        Me.panButtons.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panButtons.Controls.Add(Me.btnDelete)
        Me.panButtons.Controls.Add(Me.btnResend)
        Me.panButtons.Controls.Add(Me.btnStopMovie)
        Me.panButtons.Controls.Add(Me.btnSaveMovie)
        Me.panButtons.Controls.Add(Me.btnSaveImage)
        Me.panButtons.Controls.Add(Me.btnSaveSequence)
        Me.panButtons.Controls.Add(Me.btnClose)
        Me.panButtons.Controls.Add(Me.btnCancel)
        Me.panButtons.Controls.Add(Me.btnRefresh)
        Me.panButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panButtons.Location = New System.Drawing.Point(0, 547)
        Me.panButtons.Name = "panButtons"
        Me.panButtons.Size = New System.Drawing.Size(947, 32)
        Me.panButtons.TabIndex = 113
        '
        'btnDelete
        '
        Me.btnDelete.AccessibleDescription = "Delete Button"
        Me.btnDelete.AccessibleName = "Delete Button"
        Me.btnDelete.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnDelete.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDelete.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnDelete.Location = New System.Drawing.Point(340, 0)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(85, 28)
        Me.btnDelete.TabIndex = 32
        Me.btnDelete.Text = "&Delete"
        '
        'btnResend
        '
        Me.btnResend.AccessibleDescription = "Resend Button"
        Me.btnResend.AccessibleName = "Resend Button"
        Me.btnResend.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnResend.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnResend.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnResend.Location = New System.Drawing.Point(255, 0)
        Me.btnResend.Name = "btnResend"
        Me.btnResend.Size = New System.Drawing.Size(85, 28)
        Me.btnResend.TabIndex = 70
        Me.btnResend.Text = "Resend"
        '
        'btnStopMovie
        '
        Me.btnStopMovie.AccessibleDescription = "Movie Stop Button"
        Me.btnStopMovie.AccessibleName = "Movie Stop Button"
        Me.btnStopMovie.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnStopMovie.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnStopMovie.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnStopMovie.Location = New System.Drawing.Point(170, 0)
        Me.btnStopMovie.Name = "btnStopMovie"
        Me.btnStopMovie.Size = New System.Drawing.Size(85, 28)
        Me.btnStopMovie.TabIndex = 73
        Me.btnStopMovie.Text = "S&top"
        '
        'btnSaveMovie
        '
        Me.btnSaveMovie.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSaveMovie.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSaveMovie.Location = New System.Drawing.Point(603, 0)
        Me.btnSaveMovie.Name = "btnSaveMovie"
        Me.btnSaveMovie.Size = New System.Drawing.Size(85, 28)
        Me.btnSaveMovie.TabIndex = 72
        Me.btnSaveMovie.Text = "&Save"
        '
        'btnSaveImage
        '
        Me.btnSaveImage.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSaveImage.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSaveImage.Location = New System.Drawing.Point(688, 0)
        Me.btnSaveImage.Name = "btnSaveImage"
        Me.btnSaveImage.Size = New System.Drawing.Size(85, 28)
        Me.btnSaveImage.TabIndex = 67
        Me.btnSaveImage.Text = "&Save"
        '
        'btnSaveSequence
        '
        Me.btnSaveSequence.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSaveSequence.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSaveSequence.Location = New System.Drawing.Point(773, 0)
        Me.btnSaveSequence.Name = "btnSaveSequence"
        Me.btnSaveSequence.Size = New System.Drawing.Size(85, 28)
        Me.btnSaveSequence.TabIndex = 67
        Me.btnSaveSequence.Text = "&Save"
        Me.btnSaveSequence.Visible = False
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.Location = New System.Drawing.Point(858, 0)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(85, 28)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "Close"
        '
        'btnCancel
        '
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel.Location = New System.Drawing.Point(85, 0)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(85, 28)
        Me.btnCancel.TabIndex = 33
        Me.btnCancel.Text = "&Cancel"
        '
        'btnRefresh
        '
        Me.btnRefresh.AccessibleDescription = "Resend Button"
        Me.btnRefresh.AccessibleName = "Resend Button"
        Me.btnRefresh.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRefresh.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnRefresh.Location = New System.Drawing.Point(0, 0)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(85, 28)
        Me.btnRefresh.TabIndex = 71
        Me.btnRefresh.Text = "&Refresh"
        '
        'panMain
        '
        Me.panMain.Controls.Add(Me.panLeft)
        Me.panMain.Controls.Add(Me.panRight)
        Me.panMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panMain.Location = New System.Drawing.Point(0, 23)
        Me.panMain.Name = "panMain"
        Me.panMain.Size = New System.Drawing.Size(947, 524)
        Me.panMain.TabIndex = 114
        '
        'panLeft
        '
        Me.panLeft.Controls.Add(Me.panListView)
        Me.panLeft.Controls.Add(Me.panDisplay)
        Me.panLeft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panLeft.Location = New System.Drawing.Point(0, 0)
        Me.panLeft.Name = "panLeft"
        Me.panLeft.Size = New System.Drawing.Size(541, 524)
        Me.panLeft.TabIndex = 69
        '
        'panListView
        '
        Me.panListView.Controls.Add(Me.lsvTasks)
        Me.panListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panListView.Location = New System.Drawing.Point(0, 62)
        Me.panListView.Name = "panListView"
        Me.panListView.Size = New System.Drawing.Size(541, 462)
        Me.panListView.TabIndex = 67
        '
        'lsvTasks
        '
        Me.lsvTasks.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colFTPuploadID, Me.colInfoboardID, Me.colTerminalID, Me.colStartTime, Me.colEndTime, Me.colDisplay, Me.colType, Me.colDetail, Me.colStatus, Me.colRetry, Me.colTerminalScheduleID, Me.colStatusLEDColor})
        Me.lsvTasks.ContextMenuStrip = Me.cmnTasks
        Me.lsvTasks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lsvTasks.FullRowSelect = True
        Me.lsvTasks.GridLines = True
        Me.lsvTasks.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lsvTasks.Location = New System.Drawing.Point(0, 0)
        Me.lsvTasks.Name = "lsvTasks"
        Me.lsvTasks.Size = New System.Drawing.Size(541, 462)
        Me.lsvTasks.TabIndex = 65
        Me.lsvTasks.UseCompatibleStateImageBehavior = False
        Me.lsvTasks.View = System.Windows.Forms.View.Details
        '
        'colFTPuploadID
        '
        Me.colFTPuploadID.Text = "FTPuploadID"
        Me.colFTPuploadID.Width = 0
        '
        'colInfoboardID
        '
        Me.colInfoboardID.Text = "Infoboard"
        Me.colInfoboardID.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'colTerminalID
        '
        Me.colTerminalID.Text = ""
        Me.colTerminalID.Width = 0
        '
        'colStartTime
        '
        Me.colStartTime.Text = "Time"
        Me.colStartTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.colStartTime.Width = 45
        '
        'colEndTime
        '
        Me.colEndTime.DisplayIndex = 8
        Me.colEndTime.Width = 0
        '
        'colDisplay
        '
        Me.colDisplay.DisplayIndex = 4
        Me.colDisplay.Text = "Display"
        Me.colDisplay.Width = 120
        '
        'colType
        '
        Me.colType.DisplayIndex = 5
        Me.colType.Text = ""
        Me.colType.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.colType.Width = 0
        '
        'colDetail
        '
        Me.colDetail.DisplayIndex = 6
        Me.colDetail.Text = "Detail"
        Me.colDetail.Width = 184
        '
        'colStatus
        '
        Me.colStatus.DisplayIndex = 7
        Me.colStatus.Text = "Status"
        Me.colStatus.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.colStatus.Width = 71
        '
        'colRetry
        '
        Me.colRetry.Text = "R."
        Me.colRetry.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.colRetry.Width = 30
        '
        'colTerminalScheduleID
        '
        Me.colTerminalScheduleID.Text = "DisableEventID"
        Me.colTerminalScheduleID.Width = 0
        '
        'colStatusLEDColor
        '
        Me.colStatusLEDColor.Text = ""
        Me.colStatusLEDColor.Width = 0
        '
        'cmnTasks
        '
        Me.cmnTasks.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDelete, Me.mnuForceDelete, Me.mnuStopMovie, Me.mnuResend, Me.ToolStripSeparator1, Me.mnuRefresh})
        Me.cmnTasks.Name = "cmnTasks"
        Me.cmnTasks.Size = New System.Drawing.Size(196, 120)
        '
        'mnuDelete
        '
        Me.mnuDelete.Name = "mnuDelete"
        Me.mnuDelete.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.mnuDelete.Size = New System.Drawing.Size(195, 22)
        Me.mnuDelete.Text = "Delete"
        '
        'mnuForceDelete
        '
        Me.mnuForceDelete.Name = "mnuForceDelete"
        Me.mnuForceDelete.ShortcutKeys = CType((System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.Delete), System.Windows.Forms.Keys)
        Me.mnuForceDelete.Size = New System.Drawing.Size(195, 22)
        Me.mnuForceDelete.Text = "Force Delete"
        Me.mnuForceDelete.Visible = False
        '
        'mnuStopMovie
        '
        Me.mnuStopMovie.Name = "mnuStopMovie"
        Me.mnuStopMovie.Size = New System.Drawing.Size(195, 22)
        Me.mnuStopMovie.Text = "Stop"
        '
        'mnuResend
        '
        Me.mnuResend.Name = "mnuResend"
        Me.mnuResend.Size = New System.Drawing.Size(195, 22)
        Me.mnuResend.Text = "Resend"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(192, 6)
        '
        'mnuRefresh
        '
        Me.mnuRefresh.Name = "mnuRefresh"
        Me.mnuRefresh.Size = New System.Drawing.Size(195, 22)
        Me.mnuRefresh.Text = "Refresh"
        '
        'panDisplay
        '
        Me.panDisplay.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panDisplay.Controls.Add(Me.btnDateDown)
        Me.panDisplay.Controls.Add(Me.btnDateUp)
        Me.panDisplay.Controls.Add(Me.btnNew)
        Me.panDisplay.Controls.Add(Me.dtpSelectDate)
        Me.panDisplay.Controls.Add(Me.labDate)
        Me.panDisplay.Controls.Add(Me.labDisplays)
        Me.panDisplay.Controls.Add(Me.cboSelectDisplay)
        Me.panDisplay.Dock = System.Windows.Forms.DockStyle.Top
        Me.panDisplay.Location = New System.Drawing.Point(0, 0)
        Me.panDisplay.Name = "panDisplay"
        Me.panDisplay.Size = New System.Drawing.Size(541, 62)
        Me.panDisplay.TabIndex = 69
        '
        'btnDateDown
        '
        Me.btnDateDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDateDown.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnDateDown.Font = New System.Drawing.Font("Webdings", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.btnDateDown.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnDateDown.Location = New System.Drawing.Point(283, 31)
        Me.btnDateDown.Name = "btnDateDown"
        Me.btnDateDown.Size = New System.Drawing.Size(21, 21)
        Me.btnDateDown.TabIndex = 32
        Me.btnDateDown.Text = "3"
        Me.btnDateDown.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnDateUp
        '
        Me.btnDateUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDateUp.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnDateUp.Font = New System.Drawing.Font("Webdings", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.btnDateUp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnDateUp.Location = New System.Drawing.Point(305, 31)
        Me.btnDateUp.Name = "btnDateUp"
        Me.btnDateUp.Size = New System.Drawing.Size(21, 21)
        Me.btnDateUp.TabIndex = 33
        Me.btnDateUp.Text = "4"
        Me.btnDateUp.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnNew
        '
        Me.btnNew.AccessibleDescription = "Add Button"
        Me.btnNew.AccessibleName = "Add Button"
        Me.btnNew.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnNew.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNew.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnNew.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnNew.Location = New System.Drawing.Point(347, 0)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(190, 58)
        Me.btnNew.TabIndex = 31
        Me.btnNew.Text = "&New"
        '
        'dtpSelectDate
        '
        Me.dtpSelectDate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtpSelectDate.Location = New System.Drawing.Point(68, 31)
        Me.dtpSelectDate.Name = "dtpSelectDate"
        Me.dtpSelectDate.Size = New System.Drawing.Size(209, 21)
        Me.dtpSelectDate.TabIndex = 4
        '
        'labDate
        '
        Me.labDate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labDate.Location = New System.Drawing.Point(4, 31)
        Me.labDate.Name = "labDate"
        Me.labDate.Size = New System.Drawing.Size(58, 21)
        Me.labDate.TabIndex = 3
        Me.labDate.Text = "Date"
        Me.labDate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'labDisplays
        '
        Me.labDisplays.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labDisplays.Location = New System.Drawing.Point(4, 5)
        Me.labDisplays.Name = "labDisplays"
        Me.labDisplays.Size = New System.Drawing.Size(58, 21)
        Me.labDisplays.TabIndex = 1
        Me.labDisplays.Text = "Display"
        Me.labDisplays.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboSelectDisplay
        '
        Me.cboSelectDisplay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboSelectDisplay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSelectDisplay.Location = New System.Drawing.Point(68, 5)
        Me.cboSelectDisplay.Name = "cboSelectDisplay"
        Me.cboSelectDisplay.Size = New System.Drawing.Size(258, 21)
        Me.cboSelectDisplay.TabIndex = 0
        '
        'panRight
        '
        Me.panRight.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panRight.Controls.Add(Me.panTab)
        Me.panRight.Controls.Add(Me.panStatusLEDColor)
        Me.panRight.Controls.Add(Me.panTiming)
        Me.panRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.panRight.Location = New System.Drawing.Point(541, 0)
        Me.panRight.Name = "panRight"
        Me.panRight.Size = New System.Drawing.Size(406, 524)
        Me.panRight.TabIndex = 70
        '
        'panTab
        '
        Me.panTab.Controls.Add(Me.tabMedia)
        Me.panTab.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panTab.Location = New System.Drawing.Point(0, 100)
        Me.panTab.Name = "panTab"
        Me.panTab.Size = New System.Drawing.Size(402, 420)
        Me.panTab.TabIndex = 69
        '
        'tabMedia
        '
        Me.tabMedia.Controls.Add(Me.tpgImage)
        Me.tabMedia.Controls.Add(Me.tpgSequence)
        Me.tabMedia.Controls.Add(Me.tpgMovie)
        Me.tabMedia.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabMedia.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabMedia.ItemSize = New System.Drawing.Size(42, 18)
        Me.tabMedia.Location = New System.Drawing.Point(0, 0)
        Me.tabMedia.Name = "tabMedia"
        Me.tabMedia.SelectedIndex = 0
        Me.tabMedia.Size = New System.Drawing.Size(402, 420)
        Me.tabMedia.TabIndex = 66
        '
        'tpgImage
        '
        Me.tpgImage.Controls.Add(Me.panImage)
        Me.tpgImage.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tpgImage.Location = New System.Drawing.Point(4, 22)
        Me.tpgImage.Name = "tpgImage"
        Me.tpgImage.Size = New System.Drawing.Size(394, 394)
        Me.tpgImage.TabIndex = 0
        Me.tpgImage.Text = "Image"
        '
        'panImage
        '
        Me.panImage.Controls.Add(Me.grpImage)
        Me.panImage.Controls.Add(Me.panImagePreviewFunction)
        Me.panImage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panImage.Location = New System.Drawing.Point(0, 0)
        Me.panImage.Name = "panImage"
        Me.panImage.Size = New System.Drawing.Size(394, 394)
        Me.panImage.TabIndex = 67
        '
        'grpImage
        '
        Me.grpImage.Controls.Add(Me.panShowImage)
        Me.grpImage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpImage.Location = New System.Drawing.Point(0, 0)
        Me.grpImage.Name = "grpImage"
        Me.grpImage.Size = New System.Drawing.Size(394, 366)
        Me.grpImage.TabIndex = 65
        Me.grpImage.TabStop = False
        Me.grpImage.Text = "Load (*.jpg; *.png; *.gif; *.bmp)"
        '
        'panShowImage
        '
        Me.panShowImage.BackColor = System.Drawing.SystemColors.ControlDark
        Me.panShowImage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panShowImage.Controls.Add(Me.picImage)
        Me.panShowImage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panShowImage.Location = New System.Drawing.Point(3, 17)
        Me.panShowImage.Name = "panShowImage"
        Me.panShowImage.Size = New System.Drawing.Size(388, 346)
        Me.panShowImage.TabIndex = 64
        '
        'picImage
        '
        Me.picImage.BackColor = System.Drawing.SystemColors.Control
        Me.picImage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picImage.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picImage.Location = New System.Drawing.Point(48, 82)
        Me.picImage.Name = "picImage"
        Me.picImage.Size = New System.Drawing.Size(272, 200)
        Me.picImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picImage.TabIndex = 60
        Me.picImage.TabStop = False
        '
        'panImagePreviewFunction
        '
        Me.panImagePreviewFunction.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panImagePreviewFunction.Controls.Add(Me.btnRemoveImage)
        Me.panImagePreviewFunction.Controls.Add(Me.btnSelectImage)
        Me.panImagePreviewFunction.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panImagePreviewFunction.Location = New System.Drawing.Point(0, 366)
        Me.panImagePreviewFunction.Name = "panImagePreviewFunction"
        Me.panImagePreviewFunction.Size = New System.Drawing.Size(394, 28)
        Me.panImagePreviewFunction.TabIndex = 66
        '
        'btnRemoveImage
        '
        Me.btnRemoveImage.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnRemoveImage.Location = New System.Drawing.Point(0, 0)
        Me.btnRemoveImage.Name = "btnRemoveImage"
        Me.btnRemoveImage.Size = New System.Drawing.Size(70, 24)
        Me.btnRemoveImage.TabIndex = 66
        Me.btnRemoveImage.Text = "Remove"
        '
        'btnSelectImage
        '
        Me.btnSelectImage.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSelectImage.Location = New System.Drawing.Point(320, 0)
        Me.btnSelectImage.Name = "btnSelectImage"
        Me.btnSelectImage.Size = New System.Drawing.Size(70, 24)
        Me.btnSelectImage.TabIndex = 65
        Me.btnSelectImage.Text = "Select"
        '
        'tpgSequence
        '
        Me.tpgSequence.Controls.Add(Me.panSequence)
        Me.tpgSequence.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tpgSequence.Location = New System.Drawing.Point(4, 22)
        Me.tpgSequence.Name = "tpgSequence"
        Me.tpgSequence.Size = New System.Drawing.Size(394, 394)
        Me.tpgSequence.TabIndex = 3
        Me.tpgSequence.Text = "Slide show"
        '
        'panSequence
        '
        Me.panSequence.Controls.Add(Me.grpSequence)
        Me.panSequence.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panSequence.Location = New System.Drawing.Point(0, 0)
        Me.panSequence.Name = "panSequence"
        Me.panSequence.Size = New System.Drawing.Size(394, 394)
        Me.panSequence.TabIndex = 69
        '
        'grpSequence
        '
        Me.grpSequence.Controls.Add(Me.panSequenceImage)
        Me.grpSequence.Controls.Add(Me.panSequenceSettings)
        Me.grpSequence.Controls.Add(Me.panShowSequence)
        Me.grpSequence.Location = New System.Drawing.Point(0, 0)
        Me.grpSequence.Name = "grpSequence"
        Me.grpSequence.Size = New System.Drawing.Size(394, 402)
        Me.grpSequence.TabIndex = 68
        Me.grpSequence.TabStop = False
        Me.grpSequence.Text = "Load slides (*.bmp; *.jpg; *.gif)"
        '
        'panSequenceImage
        '
        Me.panSequenceImage.BackColor = System.Drawing.SystemColors.ControlDark
        Me.panSequenceImage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panSequenceImage.Controls.Add(Me.picSequenceImage)
        Me.panSequenceImage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panSequenceImage.Location = New System.Drawing.Point(3, 72)
        Me.panSequenceImage.Name = "panSequenceImage"
        Me.panSequenceImage.Size = New System.Drawing.Size(284, 327)
        Me.panSequenceImage.TabIndex = 3
        '
        'picSequenceImage
        '
        Me.picSequenceImage.BackColor = System.Drawing.SystemColors.Control
        Me.picSequenceImage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picSequenceImage.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picSequenceImage.Location = New System.Drawing.Point(14, 72)
        Me.picSequenceImage.Name = "picSequenceImage"
        Me.picSequenceImage.Size = New System.Drawing.Size(234, 174)
        Me.picSequenceImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picSequenceImage.TabIndex = 51
        Me.picSequenceImage.TabStop = False
        '
        'panSequenceSettings
        '
        Me.panSequenceSettings.Controls.Add(Me.labSeconds)
        Me.panSequenceSettings.Controls.Add(Me.labBlendingTime)
        Me.panSequenceSettings.Controls.Add(Me.txtInterval)
        Me.panSequenceSettings.Controls.Add(Me.labBlending)
        Me.panSequenceSettings.Controls.Add(Me.cboBlendingTypes)
        Me.panSequenceSettings.Controls.Add(Me.picSequenceTemp)
        Me.panSequenceSettings.Dock = System.Windows.Forms.DockStyle.Top
        Me.panSequenceSettings.Location = New System.Drawing.Point(3, 17)
        Me.panSequenceSettings.Name = "panSequenceSettings"
        Me.panSequenceSettings.Size = New System.Drawing.Size(284, 55)
        Me.panSequenceSettings.TabIndex = 5
        '
        'labSeconds
        '
        Me.labSeconds.Location = New System.Drawing.Point(135, 28)
        Me.labSeconds.Name = "labSeconds"
        Me.labSeconds.Size = New System.Drawing.Size(51, 21)
        Me.labSeconds.TabIndex = 74
        Me.labSeconds.Text = "Seconds"
        Me.labSeconds.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'labBlendingTime
        '
        Me.labBlendingTime.Location = New System.Drawing.Point(4, 28)
        Me.labBlendingTime.Name = "labBlendingTime"
        Me.labBlendingTime.Size = New System.Drawing.Size(96, 21)
        Me.labBlendingTime.TabIndex = 73
        Me.labBlendingTime.Text = "Interval"
        Me.labBlendingTime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtInterval
        '
        Me.txtInterval.Location = New System.Drawing.Point(103, 28)
        Me.txtInterval.MaxLength = 3
        Me.txtInterval.Name = "txtInterval"
        Me.txtInterval.Size = New System.Drawing.Size(29, 21)
        Me.txtInterval.TabIndex = 72
        Me.txtInterval.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'labBlending
        '
        Me.labBlending.Location = New System.Drawing.Point(4, 4)
        Me.labBlending.Name = "labBlending"
        Me.labBlending.Size = New System.Drawing.Size(96, 21)
        Me.labBlending.TabIndex = 71
        Me.labBlending.Text = "Blending"
        Me.labBlending.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboBlendingTypes
        '
        Me.cboBlendingTypes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBlendingTypes.ItemHeight = 13
        Me.cboBlendingTypes.Location = New System.Drawing.Point(103, 4)
        Me.cboBlendingTypes.Name = "cboBlendingTypes"
        Me.cboBlendingTypes.Size = New System.Drawing.Size(109, 21)
        Me.cboBlendingTypes.TabIndex = 70
        '
        'picSequenceTemp
        '
        Me.picSequenceTemp.BackColor = System.Drawing.Color.Red
        Me.picSequenceTemp.Location = New System.Drawing.Point(236, 6)
        Me.picSequenceTemp.Name = "picSequenceTemp"
        Me.picSequenceTemp.Size = New System.Drawing.Size(28, 38)
        Me.picSequenceTemp.TabIndex = 52
        Me.picSequenceTemp.TabStop = False
        Me.picSequenceTemp.Visible = False
        '
        'panShowSequence
        '
        Me.panShowSequence.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panShowSequence.Controls.Add(Me.lsvSlideShow)
        Me.panShowSequence.Controls.Add(Me.btnRemoveSequence)
        Me.panShowSequence.Controls.Add(Me.btnLoadSlides)
        Me.panShowSequence.Controls.Add(Me.btnClearSequence)
        Me.panShowSequence.Controls.Add(Me.btnInsertSequence)
        Me.panShowSequence.Controls.Add(Me.btnAddSequence)
        Me.panShowSequence.Dock = System.Windows.Forms.DockStyle.Right
        Me.panShowSequence.Location = New System.Drawing.Point(287, 17)
        Me.panShowSequence.Name = "panShowSequence"
        Me.panShowSequence.Size = New System.Drawing.Size(104, 382)
        Me.panShowSequence.TabIndex = 4
        '
        'lsvSlideShow
        '
        Me.lsvSlideShow.BackColor = System.Drawing.SystemColors.Window
        Me.lsvSlideShow.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lsvSlideShow.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lsvSlideShow.LargeImageList = Me.imlPreview
        Me.lsvSlideShow.Location = New System.Drawing.Point(0, 75)
        Me.lsvSlideShow.MultiSelect = False
        Me.lsvSlideShow.Name = "lsvSlideShow"
        Me.lsvSlideShow.Size = New System.Drawing.Size(100, 253)
        Me.lsvSlideShow.TabIndex = 0
        Me.lsvSlideShow.UseCompatibleStateImageBehavior = False
        '
        'imlPreview
        '
        Me.imlPreview.ImageStream = CType(resources.GetObject("imlPreview.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlPreview.TransparentColor = System.Drawing.Color.Transparent
        Me.imlPreview.Images.SetKeyName(0, "")
        Me.imlPreview.Images.SetKeyName(1, "")
        '
        'btnRemoveSequence
        '
        Me.btnRemoveSequence.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnRemoveSequence.Enabled = False
        Me.btnRemoveSequence.Location = New System.Drawing.Point(0, 328)
        Me.btnRemoveSequence.Name = "btnRemoveSequence"
        Me.btnRemoveSequence.Size = New System.Drawing.Size(100, 25)
        Me.btnRemoveSequence.TabIndex = 66
        Me.btnRemoveSequence.Text = "Remove"
        '
        'btnLoadSlides
        '
        Me.btnLoadSlides.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnLoadSlides.Location = New System.Drawing.Point(0, 50)
        Me.btnLoadSlides.Name = "btnLoadSlides"
        Me.btnLoadSlides.Size = New System.Drawing.Size(100, 25)
        Me.btnLoadSlides.TabIndex = 68
        Me.btnLoadSlides.Text = "Series"
        '
        'btnClearSequence
        '
        Me.btnClearSequence.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnClearSequence.Location = New System.Drawing.Point(0, 353)
        Me.btnClearSequence.Name = "btnClearSequence"
        Me.btnClearSequence.Size = New System.Drawing.Size(100, 25)
        Me.btnClearSequence.TabIndex = 69
        Me.btnClearSequence.Text = "Clear"
        '
        'btnInsertSequence
        '
        Me.btnInsertSequence.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnInsertSequence.Location = New System.Drawing.Point(0, 25)
        Me.btnInsertSequence.Name = "btnInsertSequence"
        Me.btnInsertSequence.Size = New System.Drawing.Size(100, 25)
        Me.btnInsertSequence.TabIndex = 70
        Me.btnInsertSequence.Text = "Insert"
        '
        'btnAddSequence
        '
        Me.btnAddSequence.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnAddSequence.Location = New System.Drawing.Point(0, 0)
        Me.btnAddSequence.Name = "btnAddSequence"
        Me.btnAddSequence.Size = New System.Drawing.Size(100, 25)
        Me.btnAddSequence.TabIndex = 65
        Me.btnAddSequence.Text = "Add"
        '
        'tpgMovie
        '
        Me.tpgMovie.Controls.Add(Me.panMovie)
        Me.tpgMovie.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tpgMovie.Location = New System.Drawing.Point(4, 22)
        Me.tpgMovie.Name = "tpgMovie"
        Me.tpgMovie.Size = New System.Drawing.Size(394, 394)
        Me.tpgMovie.TabIndex = 4
        Me.tpgMovie.Text = "Movie"
        '
        'panMovie
        '
        Me.panMovie.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panMovie.Controls.Add(Me.grpMovie)
        Me.panMovie.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panMovie.Location = New System.Drawing.Point(0, 0)
        Me.panMovie.Name = "panMovie"
        Me.panMovie.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.panMovie.Size = New System.Drawing.Size(394, 394)
        Me.panMovie.TabIndex = 0
        '
        'grpMovie
        '
        Me.grpMovie.Controls.Add(Me.radMovieTemplate)
        Me.grpMovie.Controls.Add(Me.radMovieFullScreen)
        Me.grpMovie.Controls.Add(Me.panMovieAllignment)
        Me.grpMovie.Controls.Add(Me.chkMovieSound)
        Me.grpMovie.Controls.Add(Me.chkStreaming)
        Me.grpMovie.Controls.Add(Me.chkMovieLoop)
        Me.grpMovie.Controls.Add(Me.txtMovieFileName)
        Me.grpMovie.Controls.Add(Me.txtHTTPMovieURL)
        Me.grpMovie.Controls.Add(Me.chkNetSource)
        Me.grpMovie.Controls.Add(Me.btnSelectMovie)
        Me.grpMovie.Controls.Add(Me.labMovieBuffer)
        Me.grpMovie.Controls.Add(Me.labMovieBufferBytes)
        Me.grpMovie.Controls.Add(Me.txtMovieBuffer)
        Me.grpMovie.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpMovie.Location = New System.Drawing.Point(0, 5)
        Me.grpMovie.Name = "grpMovie"
        Me.grpMovie.Size = New System.Drawing.Size(392, 387)
        Me.grpMovie.TabIndex = 72
        Me.grpMovie.TabStop = False
        Me.grpMovie.Text = "Load (*.avi; *.flv; *.mov; *.mp*; *.wmv)"
        '
        'radMovieTemplate
        '
        Me.radMovieTemplate.AutoSize = True
        Me.radMovieTemplate.Location = New System.Drawing.Point(6, 94)
        Me.radMovieTemplate.Name = "radMovieTemplate"
        Me.radMovieTemplate.Size = New System.Drawing.Size(152, 17)
        Me.radMovieTemplate.TabIndex = 25
        Me.radMovieTemplate.TabStop = True
        Me.radMovieTemplate.Text = "Load values from template"
        Me.radMovieTemplate.UseVisualStyleBackColor = True
        '
        'radMovieFullScreen
        '
        Me.radMovieFullScreen.AutoSize = True
        Me.radMovieFullScreen.Location = New System.Drawing.Point(6, 73)
        Me.radMovieFullScreen.Name = "radMovieFullScreen"
        Me.radMovieFullScreen.Size = New System.Drawing.Size(76, 17)
        Me.radMovieFullScreen.TabIndex = 24
        Me.radMovieFullScreen.TabStop = True
        Me.radMovieFullScreen.Text = "Full screen"
        Me.radMovieFullScreen.UseVisualStyleBackColor = True
        '
        'panMovieAllignment
        '
        Me.panMovieAllignment.Controls.Add(Me.panShowMovie)
        Me.panMovieAllignment.Controls.Add(Me.tlpMovieValues)
        Me.panMovieAllignment.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panMovieAllignment.Location = New System.Drawing.Point(3, 112)
        Me.panMovieAllignment.Name = "panMovieAllignment"
        Me.panMovieAllignment.Size = New System.Drawing.Size(386, 272)
        Me.panMovieAllignment.TabIndex = 16
        '
        'panShowMovie
        '
        Me.panShowMovie.BackColor = System.Drawing.SystemColors.ControlDark
        Me.panShowMovie.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panShowMovie.Controls.Add(Me.panMoviePosition)
        Me.panShowMovie.Controls.Add(Me.picMovie)
        Me.panShowMovie.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panShowMovie.Location = New System.Drawing.Point(0, 0)
        Me.panShowMovie.Name = "panShowMovie"
        Me.panShowMovie.Size = New System.Drawing.Size(386, 215)
        Me.panShowMovie.TabIndex = 29
        '
        'panMoviePosition
        '
        Me.panMoviePosition.BackColor = System.Drawing.Color.DodgerBlue
        Me.panMoviePosition.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panMoviePosition.Controls.Add(Me.labMoviePreview)
        Me.panMoviePosition.Location = New System.Drawing.Point(74, 53)
        Me.panMoviePosition.Name = "panMoviePosition"
        Me.panMoviePosition.Size = New System.Drawing.Size(245, 104)
        Me.panMoviePosition.TabIndex = 62
        '
        'labMoviePreview
        '
        Me.labMoviePreview.BackColor = System.Drawing.Color.Transparent
        Me.labMoviePreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.labMoviePreview.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labMoviePreview.ForeColor = System.Drawing.Color.White
        Me.labMoviePreview.Location = New System.Drawing.Point(0, 0)
        Me.labMoviePreview.Name = "labMoviePreview"
        Me.labMoviePreview.Padding = New System.Windows.Forms.Padding(5)
        Me.labMoviePreview.Size = New System.Drawing.Size(241, 100)
        Me.labMoviePreview.TabIndex = 0
        Me.labMoviePreview.Text = "Movie"
        Me.labMoviePreview.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'picMovie
        '
        Me.picMovie.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.picMovie.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picMovie.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picMovie.Location = New System.Drawing.Point(52, 25)
        Me.picMovie.Name = "picMovie"
        Me.picMovie.Size = New System.Drawing.Size(287, 158)
        Me.picMovie.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picMovie.TabIndex = 61
        Me.picMovie.TabStop = False
        '
        'tlpMovieValues
        '
        Me.tlpMovieValues.ColumnCount = 6
        Me.tlpMovieValues.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 70.0!))
        Me.tlpMovieValues.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.tlpMovieValues.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 70.0!))
        Me.tlpMovieValues.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.tlpMovieValues.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpMovieValues.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.tlpMovieValues.Controls.Add(Me.labResVertical, 1, 2)
        Me.tlpMovieValues.Controls.Add(Me.labMoviePositionY, 5, 2)
        Me.tlpMovieValues.Controls.Add(Me.labResHorizontal, 1, 1)
        Me.tlpMovieValues.Controls.Add(Me.Label1, 1, 0)
        Me.tlpMovieValues.Controls.Add(Me.Label4, 0, 1)
        Me.tlpMovieValues.Controls.Add(Me.Label5, 0, 2)
        Me.tlpMovieValues.Controls.Add(Me.Label2, 5, 0)
        Me.tlpMovieValues.Controls.Add(Me.Label3, 3, 0)
        Me.tlpMovieValues.Controls.Add(Me.labMoviePxText, 4, 1)
        Me.tlpMovieValues.Controls.Add(Me.labMovieW, 2, 1)
        Me.tlpMovieValues.Controls.Add(Me.labMovieH, 2, 2)
        Me.tlpMovieValues.Controls.Add(Me.labMoviePyText, 4, 2)
        Me.tlpMovieValues.Controls.Add(Me.labMovieWidth, 3, 1)
        Me.tlpMovieValues.Controls.Add(Me.labMovieHeight, 3, 2)
        Me.tlpMovieValues.Controls.Add(Me.labMoviePositionX, 5, 1)
        Me.tlpMovieValues.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tlpMovieValues.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tlpMovieValues.Location = New System.Drawing.Point(0, 215)
        Me.tlpMovieValues.Name = "tlpMovieValues"
        Me.tlpMovieValues.RowCount = 3
        Me.tlpMovieValues.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpMovieValues.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpMovieValues.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpMovieValues.Size = New System.Drawing.Size(386, 57)
        Me.tlpMovieValues.TabIndex = 28
        '
        'labResVertical
        '
        Me.labResVertical.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.labResVertical.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.labResVertical.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labResVertical.Location = New System.Drawing.Point(73, 39)
        Me.labResVertical.Name = "labResVertical"
        Me.labResVertical.Size = New System.Drawing.Size(53, 17)
        Me.labResVertical.TabIndex = 13
        Me.labResVertical.Text = "0"
        Me.labResVertical.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'labMoviePositionY
        '
        Me.labMoviePositionY.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.labMoviePositionY.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.labMoviePositionY.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labMoviePositionY.Location = New System.Drawing.Point(315, 39)
        Me.labMoviePositionY.Name = "labMoviePositionY"
        Me.labMoviePositionY.Size = New System.Drawing.Size(53, 17)
        Me.labMoviePositionY.TabIndex = 25
        Me.labMoviePositionY.Text = "0"
        Me.labMoviePositionY.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'labResHorizontal
        '
        Me.labResHorizontal.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.labResHorizontal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.labResHorizontal.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labResHorizontal.Location = New System.Drawing.Point(73, 21)
        Me.labResHorizontal.Name = "labResHorizontal"
        Me.labResHorizontal.Size = New System.Drawing.Size(53, 16)
        Me.labResHorizontal.TabIndex = 12
        Me.labResHorizontal.Text = "0"
        Me.labResHorizontal.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(73, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(70, 20)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "resolution"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label4.Location = New System.Drawing.Point(3, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 18)
        Me.Label4.TabIndex = 29
        Me.Label4.Text = "horizontal"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label5.Location = New System.Drawing.Point(3, 38)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 19)
        Me.Label5.TabIndex = 29
        Me.Label5.Text = "vertical"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(315, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(70, 20)
        Me.Label2.TabIndex = 29
        Me.Label2.Text = "position"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(219, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(70, 20)
        Me.Label3.TabIndex = 30
        Me.Label3.Text = "size"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'labMoviePxText
        '
        Me.labMoviePxText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.labMoviePxText.Location = New System.Drawing.Point(295, 20)
        Me.labMoviePxText.Name = "labMoviePxText"
        Me.labMoviePxText.Size = New System.Drawing.Size(14, 18)
        Me.labMoviePxText.TabIndex = 4
        Me.labMoviePxText.Text = "X"
        Me.labMoviePxText.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labMovieW
        '
        Me.labMovieW.Dock = System.Windows.Forms.DockStyle.Fill
        Me.labMovieW.Location = New System.Drawing.Point(149, 20)
        Me.labMovieW.Name = "labMovieW"
        Me.labMovieW.Size = New System.Drawing.Size(64, 18)
        Me.labMovieW.TabIndex = 11
        Me.labMovieW.Text = "width"
        Me.labMovieW.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labMovieH
        '
        Me.labMovieH.Dock = System.Windows.Forms.DockStyle.Fill
        Me.labMovieH.Location = New System.Drawing.Point(149, 38)
        Me.labMovieH.Name = "labMovieH"
        Me.labMovieH.Size = New System.Drawing.Size(64, 19)
        Me.labMovieH.TabIndex = 5
        Me.labMovieH.Text = "height"
        Me.labMovieH.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labMoviePyText
        '
        Me.labMoviePyText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.labMoviePyText.Location = New System.Drawing.Point(295, 38)
        Me.labMoviePyText.Name = "labMoviePyText"
        Me.labMoviePyText.Size = New System.Drawing.Size(14, 19)
        Me.labMoviePyText.TabIndex = 5
        Me.labMoviePyText.Text = "Y"
        Me.labMoviePyText.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labMovieWidth
        '
        Me.labMovieWidth.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.labMovieWidth.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.labMovieWidth.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labMovieWidth.Location = New System.Drawing.Point(219, 21)
        Me.labMovieWidth.Name = "labMovieWidth"
        Me.labMovieWidth.Size = New System.Drawing.Size(53, 16)
        Me.labMovieWidth.TabIndex = 26
        Me.labMovieWidth.Text = "0"
        Me.labMovieWidth.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'labMovieHeight
        '
        Me.labMovieHeight.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.labMovieHeight.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.labMovieHeight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labMovieHeight.Location = New System.Drawing.Point(219, 39)
        Me.labMovieHeight.Name = "labMovieHeight"
        Me.labMovieHeight.Size = New System.Drawing.Size(53, 17)
        Me.labMovieHeight.TabIndex = 27
        Me.labMovieHeight.Text = "0"
        Me.labMovieHeight.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'labMoviePositionX
        '
        Me.labMoviePositionX.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.labMoviePositionX.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.labMoviePositionX.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labMoviePositionX.Location = New System.Drawing.Point(315, 21)
        Me.labMoviePositionX.Name = "labMoviePositionX"
        Me.labMoviePositionX.Size = New System.Drawing.Size(53, 16)
        Me.labMoviePositionX.TabIndex = 24
        Me.labMoviePositionX.Text = "0"
        Me.labMoviePositionX.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkMovieSound
        '
        Me.chkMovieSound.Location = New System.Drawing.Point(180, 71)
        Me.chkMovieSound.Name = "chkMovieSound"
        Me.chkMovieSound.Size = New System.Drawing.Size(92, 21)
        Me.chkMovieSound.TabIndex = 20
        Me.chkMovieSound.Text = "Enable sound"
        '
        'chkStreaming
        '
        Me.chkStreaming.Location = New System.Drawing.Point(6, 21)
        Me.chkStreaming.Name = "chkStreaming"
        Me.chkStreaming.Size = New System.Drawing.Size(82, 21)
        Me.chkStreaming.TabIndex = 3
        Me.chkStreaming.Text = "Streaming"
        '
        'chkMovieLoop
        '
        Me.chkMovieLoop.Location = New System.Drawing.Point(98, 71)
        Me.chkMovieLoop.Name = "chkMovieLoop"
        Me.chkMovieLoop.Size = New System.Drawing.Size(76, 21)
        Me.chkMovieLoop.TabIndex = 19
        Me.chkMovieLoop.Text = "Loop"
        '
        'txtMovieFileName
        '
        Me.txtMovieFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMovieFileName.Enabled = False
        Me.txtMovieFileName.Location = New System.Drawing.Point(98, 20)
        Me.txtMovieFileName.MaxLength = 255
        Me.txtMovieFileName.Name = "txtMovieFileName"
        Me.txtMovieFileName.Size = New System.Drawing.Size(219, 21)
        Me.txtMovieFileName.TabIndex = 2
        '
        'txtHTTPMovieURL
        '
        Me.txtHTTPMovieURL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtHTTPMovieURL.Location = New System.Drawing.Point(98, 46)
        Me.txtHTTPMovieURL.MaxLength = 255
        Me.txtHTTPMovieURL.Name = "txtHTTPMovieURL"
        Me.txtHTTPMovieURL.Size = New System.Drawing.Size(287, 21)
        Me.txtHTTPMovieURL.TabIndex = 5
        '
        'chkNetSource
        '
        Me.chkNetSource.Location = New System.Drawing.Point(6, 46)
        Me.chkNetSource.Name = "chkNetSource"
        Me.chkNetSource.Size = New System.Drawing.Size(82, 21)
        Me.chkNetSource.TabIndex = 4
        Me.chkNetSource.Text = "Net source"
        '
        'btnSelectMovie
        '
        Me.btnSelectMovie.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSelectMovie.BackColor = System.Drawing.SystemColors.Control
        Me.btnSelectMovie.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSelectMovie.Location = New System.Drawing.Point(323, 20)
        Me.btnSelectMovie.Name = "btnSelectMovie"
        Me.btnSelectMovie.Size = New System.Drawing.Size(62, 21)
        Me.btnSelectMovie.TabIndex = 1
        Me.btnSelectMovie.Text = "Select"
        Me.btnSelectMovie.UseVisualStyleBackColor = False
        '
        'labMovieBuffer
        '
        Me.labMovieBuffer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labMovieBuffer.Location = New System.Drawing.Point(263, 71)
        Me.labMovieBuffer.Name = "labMovieBuffer"
        Me.labMovieBuffer.Size = New System.Drawing.Size(58, 21)
        Me.labMovieBuffer.TabIndex = 22
        Me.labMovieBuffer.Text = "Buffer"
        Me.labMovieBuffer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labMovieBufferBytes
        '
        Me.labMovieBufferBytes.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labMovieBufferBytes.Location = New System.Drawing.Point(363, 71)
        Me.labMovieBufferBytes.Name = "labMovieBufferBytes"
        Me.labMovieBufferBytes.Size = New System.Drawing.Size(22, 21)
        Me.labMovieBufferBytes.TabIndex = 23
        Me.labMovieBufferBytes.Text = "kb"
        Me.labMovieBufferBytes.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtMovieBuffer
        '
        Me.txtMovieBuffer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMovieBuffer.Location = New System.Drawing.Point(325, 71)
        Me.txtMovieBuffer.MaxLength = 4
        Me.txtMovieBuffer.Name = "txtMovieBuffer"
        Me.txtMovieBuffer.Size = New System.Drawing.Size(32, 21)
        Me.txtMovieBuffer.TabIndex = 21
        Me.txtMovieBuffer.Text = "2048"
        Me.txtMovieBuffer.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'panStatusLEDColor
        '
        Me.panStatusLEDColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panStatusLEDColor.Dock = System.Windows.Forms.DockStyle.Top
        Me.panStatusLEDColor.Location = New System.Drawing.Point(0, 92)
        Me.panStatusLEDColor.Name = "panStatusLEDColor"
        Me.panStatusLEDColor.Size = New System.Drawing.Size(402, 8)
        Me.panStatusLEDColor.TabIndex = 70
        '
        'panTiming
        '
        Me.panTiming.Controls.Add(Me.chkDisableEventSignage)
        Me.panTiming.Controls.Add(Me.chkDateTo)
        Me.panTiming.Controls.Add(Me.cdtTimeTo)
        Me.panTiming.Controls.Add(Me.cdtTimeFrom)
        Me.panTiming.Controls.Add(Me.dtpDateTo)
        Me.panTiming.Controls.Add(Me.dtpDateFrom)
        Me.panTiming.Controls.Add(Me.labTimeFrom)
        Me.panTiming.Controls.Add(Me.labTimeTo)
        Me.panTiming.Controls.Add(Me.labDateFrom)
        Me.panTiming.Controls.Add(Me.grpRecurrent)
        Me.panTiming.Dock = System.Windows.Forms.DockStyle.Top
        Me.panTiming.Location = New System.Drawing.Point(0, 0)
        Me.panTiming.Name = "panTiming"
        Me.panTiming.Size = New System.Drawing.Size(402, 92)
        Me.panTiming.TabIndex = 68
        '
        'chkDisableEventSignage
        '
        Me.chkDisableEventSignage.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkDisableEventSignage.CheckAlign = System.Drawing.ContentAlignment.TopRight
        Me.chkDisableEventSignage.Enabled = False
        Me.chkDisableEventSignage.Location = New System.Drawing.Point(331, 6)
        Me.chkDisableEventSignage.Name = "chkDisableEventSignage"
        Me.chkDisableEventSignage.Size = New System.Drawing.Size(64, 46)
        Me.chkDisableEventSignage.TabIndex = 27
        Me.chkDisableEventSignage.Text = "Disable event signage"
        Me.chkDisableEventSignage.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'chkDateTo
        '
        Me.chkDateTo.Location = New System.Drawing.Point(8, 30)
        Me.chkDateTo.Name = "chkDateTo"
        Me.chkDateTo.Size = New System.Drawing.Size(64, 21)
        Me.chkDateTo.TabIndex = 26
        Me.chkDateTo.Text = "Date to"
        Me.chkDateTo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cdtTimeTo
        '
        Me.cdtTimeTo.Calendar.DayNameLength = 1
        Me.cdtTimeTo.CustomFormat = "HH':'mm"
        Me.cdtTimeTo.FormatType = C1.Win.C1Input.FormatTypeEnum.CustomFormat
        Me.cdtTimeTo.Location = New System.Drawing.Point(220, 31)
        Me.cdtTimeTo.Name = "cdtTimeTo"
        Me.cdtTimeTo.Size = New System.Drawing.Size(70, 21)
        Me.cdtTimeTo.TabIndex = 23
        Me.cdtTimeTo.Tag = Nothing
        Me.cdtTimeTo.Value = New Date(2004, 12, 14, 0, 0, 0, 0)
        Me.cdtTimeTo.VisibleButtons = C1.Win.C1Input.DropDownControlButtonFlags.UpDown
        '
        'cdtTimeFrom
        '
        Me.cdtTimeFrom.Calendar.DayNameLength = 1
        Me.cdtTimeFrom.CustomFormat = "HH':'mm"
        Me.cdtTimeFrom.FormatType = C1.Win.C1Input.FormatTypeEnum.CustomFormat
        Me.cdtTimeFrom.Location = New System.Drawing.Point(220, 5)
        Me.cdtTimeFrom.Name = "cdtTimeFrom"
        Me.cdtTimeFrom.Size = New System.Drawing.Size(70, 21)
        Me.cdtTimeFrom.TabIndex = 22
        Me.cdtTimeFrom.Tag = Nothing
        Me.cdtTimeFrom.Value = New Date(2004, 12, 14, 0, 0, 0, 0)
        Me.cdtTimeFrom.VisibleButtons = C1.Win.C1Input.DropDownControlButtonFlags.UpDown
        '
        'dtpDateTo
        '
        Me.dtpDateTo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpDateTo.Location = New System.Drawing.Point(74, 31)
        Me.dtpDateTo.Name = "dtpDateTo"
        Me.dtpDateTo.Size = New System.Drawing.Size(82, 21)
        Me.dtpDateTo.TabIndex = 20
        '
        'dtpDateFrom
        '
        Me.dtpDateFrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpDateFrom.Location = New System.Drawing.Point(74, 5)
        Me.dtpDateFrom.Name = "dtpDateFrom"
        Me.dtpDateFrom.Size = New System.Drawing.Size(82, 21)
        Me.dtpDateFrom.TabIndex = 17
        '
        'labTimeFrom
        '
        Me.labTimeFrom.Location = New System.Drawing.Point(156, 6)
        Me.labTimeFrom.Name = "labTimeFrom"
        Me.labTimeFrom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labTimeFrom.Size = New System.Drawing.Size(62, 21)
        Me.labTimeFrom.TabIndex = 18
        Me.labTimeFrom.Text = "Time from"
        Me.labTimeFrom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labTimeTo
        '
        Me.labTimeTo.Location = New System.Drawing.Point(156, 32)
        Me.labTimeTo.Name = "labTimeTo"
        Me.labTimeTo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labTimeTo.Size = New System.Drawing.Size(62, 21)
        Me.labTimeTo.TabIndex = 21
        Me.labTimeTo.Text = "Time to"
        Me.labTimeTo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labDateFrom
        '
        Me.labDateFrom.Location = New System.Drawing.Point(8, 5)
        Me.labDateFrom.Name = "labDateFrom"
        Me.labDateFrom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labDateFrom.Size = New System.Drawing.Size(64, 21)
        Me.labDateFrom.TabIndex = 16
        Me.labDateFrom.Text = "Date from"
        Me.labDateFrom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'grpRecurrent
        '
        Me.grpRecurrent.Controls.Add(Me.chkSunday)
        Me.grpRecurrent.Controls.Add(Me.chkSaturday)
        Me.grpRecurrent.Controls.Add(Me.chkFriday)
        Me.grpRecurrent.Controls.Add(Me.chkThursday)
        Me.grpRecurrent.Controls.Add(Me.chkWednesday)
        Me.grpRecurrent.Controls.Add(Me.chkTuesday)
        Me.grpRecurrent.Controls.Add(Me.chkMonday)
        Me.grpRecurrent.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.grpRecurrent.Location = New System.Drawing.Point(0, 58)
        Me.grpRecurrent.Name = "grpRecurrent"
        Me.grpRecurrent.Size = New System.Drawing.Size(402, 34)
        Me.grpRecurrent.TabIndex = 25
        Me.grpRecurrent.TabStop = False
        Me.grpRecurrent.Text = "Recurrent"
        '
        'chkSunday
        '
        Me.chkSunday.Location = New System.Drawing.Point(332, 14)
        Me.chkSunday.Name = "chkSunday"
        Me.chkSunday.Size = New System.Drawing.Size(50, 18)
        Me.chkSunday.TabIndex = 7
        Me.chkSunday.Tag = "0"
        Me.chkSunday.Text = "Sun"
        '
        'chkSaturday
        '
        Me.chkSaturday.Location = New System.Drawing.Point(278, 14)
        Me.chkSaturday.Name = "chkSaturday"
        Me.chkSaturday.Size = New System.Drawing.Size(50, 18)
        Me.chkSaturday.TabIndex = 6
        Me.chkSaturday.Tag = "6"
        Me.chkSaturday.Text = "Sat"
        '
        'chkFriday
        '
        Me.chkFriday.Location = New System.Drawing.Point(224, 14)
        Me.chkFriday.Name = "chkFriday"
        Me.chkFriday.Size = New System.Drawing.Size(50, 18)
        Me.chkFriday.TabIndex = 5
        Me.chkFriday.Tag = "5"
        Me.chkFriday.Text = "Fri"
        '
        'chkThursday
        '
        Me.chkThursday.Location = New System.Drawing.Point(170, 14)
        Me.chkThursday.Name = "chkThursday"
        Me.chkThursday.Size = New System.Drawing.Size(50, 18)
        Me.chkThursday.TabIndex = 4
        Me.chkThursday.Tag = "4"
        Me.chkThursday.Text = "Thu"
        '
        'chkWednesday
        '
        Me.chkWednesday.Location = New System.Drawing.Point(116, 14)
        Me.chkWednesday.Name = "chkWednesday"
        Me.chkWednesday.Size = New System.Drawing.Size(50, 18)
        Me.chkWednesday.TabIndex = 3
        Me.chkWednesday.Tag = "3"
        Me.chkWednesday.Text = "Wed"
        '
        'chkTuesday
        '
        Me.chkTuesday.Location = New System.Drawing.Point(62, 14)
        Me.chkTuesday.Name = "chkTuesday"
        Me.chkTuesday.Size = New System.Drawing.Size(50, 18)
        Me.chkTuesday.TabIndex = 26
        Me.chkTuesday.Tag = "2"
        Me.chkTuesday.Text = "Tue"
        '
        'chkMonday
        '
        Me.chkMonday.Location = New System.Drawing.Point(8, 14)
        Me.chkMonday.Name = "chkMonday"
        Me.chkMonday.Size = New System.Drawing.Size(50, 18)
        Me.chkMonday.TabIndex = 2
        Me.chkMonday.Tag = "1"
        Me.chkMonday.Text = "Mon"
        '
        'frmDirectDisplayAccess
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(947, 579)
        Me.Controls.Add(Me.panMain)
        Me.Controls.Add(Me.panButtons)
        Me.Controls.Add(Me.labHeader)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDirectDisplayAccess"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Direct Display Access"
        Me.panButtons.ResumeLayout(False)
        Me.panMain.ResumeLayout(False)
        Me.panLeft.ResumeLayout(False)
        Me.panListView.ResumeLayout(False)
        Me.cmnTasks.ResumeLayout(False)
        Me.panDisplay.ResumeLayout(False)
        Me.panRight.ResumeLayout(False)
        Me.panTab.ResumeLayout(False)
        Me.tabMedia.ResumeLayout(False)
        Me.tpgImage.ResumeLayout(False)
        Me.panImage.ResumeLayout(False)
        Me.grpImage.ResumeLayout(False)
        Me.panShowImage.ResumeLayout(False)
        CType(Me.picImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panImagePreviewFunction.ResumeLayout(False)
        Me.tpgSequence.ResumeLayout(False)
        Me.panSequence.ResumeLayout(False)
        Me.grpSequence.ResumeLayout(False)
        Me.panSequenceImage.ResumeLayout(False)
        CType(Me.picSequenceImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panSequenceSettings.ResumeLayout(False)
        Me.panSequenceSettings.PerformLayout()
        CType(Me.picSequenceTemp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panShowSequence.ResumeLayout(False)
        Me.tpgMovie.ResumeLayout(False)
        Me.panMovie.ResumeLayout(False)
        Me.grpMovie.ResumeLayout(False)
        Me.grpMovie.PerformLayout()
        Me.panMovieAllignment.ResumeLayout(False)
        Me.panShowMovie.ResumeLayout(False)
        Me.panMoviePosition.ResumeLayout(False)
        CType(Me.picMovie, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tlpMovieValues.ResumeLayout(False)
        Me.panTiming.ResumeLayout(False)
        CType(Me.cdtTimeTo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cdtTimeFrom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpRecurrent.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
