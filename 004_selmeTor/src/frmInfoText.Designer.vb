<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInfoText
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
    Friend WithEvents panLeft As System.Windows.Forms.Panel
    Friend WithEvents labHeader As System.Windows.Forms.Label
    Friend WithEvents labInfoText1 As System.Windows.Forms.Label
    Friend WithEvents txtInfoText1 As System.Windows.Forms.TextBox
    Friend WithEvents labInfoText2 As System.Windows.Forms.Label
    Friend WithEvents labInfoText4 As System.Windows.Forms.Label
    Friend WithEvents labInfoText3 As System.Windows.Forms.Label
    Friend WithEvents labInfoText5 As System.Windows.Forms.Label
    Friend WithEvents panInfoText As System.Windows.Forms.Panel
    Friend WithEvents txtInfoText5 As System.Windows.Forms.TextBox
    Friend WithEvents txtInfoText4 As System.Windows.Forms.TextBox
    Friend WithEvents txtInfoText3 As System.Windows.Forms.TextBox
    Friend WithEvents txtInfoText2 As System.Windows.Forms.TextBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents colInfoTextID As System.Windows.Forms.ColumnHeader
    Friend WithEvents dtpSelectDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents labDate As System.Windows.Forms.Label
    Friend WithEvents lsvInfoTextTasks As System.Windows.Forms.ListView
    Friend WithEvents panDateTime As System.Windows.Forms.Panel
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents panFunction As System.Windows.Forms.Panel
    Friend WithEvents panSelect As System.Windows.Forms.Panel
    Friend WithEvents labRemark As System.Windows.Forms.Label
    Friend WithEvents txtRemark As System.Windows.Forms.TextBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents cdtTimeFrom As C1.Win.C1Input.C1DateEdit
    Friend WithEvents dtpDateTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpDateFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents cdtTimeTo As C1.Win.C1Input.C1DateEdit
    Friend WithEvents colInfoText As System.Windows.Forms.ColumnHeader
    Friend WithEvents colStartTime As System.Windows.Forms.ColumnHeader
    Friend WithEvents labTimeFrom As System.Windows.Forms.Label
    Friend WithEvents labTimeTo As System.Windows.Forms.Label
    Friend WithEvents labDateFrom As System.Windows.Forms.Label
    Friend WithEvents labDateTo As System.Windows.Forms.Label
    Friend WithEvents radToday As System.Windows.Forms.RadioButton
    Friend WithEvents radTomorrow As System.Windows.Forms.RadioButton
    Friend WithEvents radCustom As System.Windows.Forms.RadioButton
    Friend WithEvents colEndDateTime As System.Windows.Forms.ColumnHeader
    Friend WithEvents colStartDateTime As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnCommit As System.Windows.Forms.Button
    Friend WithEvents clbDisplays As System.Windows.Forms.CheckedListBox
    Friend WithEvents panTop As System.Windows.Forms.Panel
    Friend WithEvents panInfo As System.Windows.Forms.Panel
    Friend WithEvents panNewButton As System.Windows.Forms.Panel
    Friend WithEvents grpDisplays As System.Windows.Forms.GroupBox
    Friend WithEvents colDisplays As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnDateDown As System.Windows.Forms.Button
    Friend WithEvents btnDateUp As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInfoText))
        Me.labInfoText1 = New System.Windows.Forms.Label
        Me.txtInfoText1 = New System.Windows.Forms.TextBox
        Me.panLeft = New System.Windows.Forms.Panel
        Me.panDateTime = New System.Windows.Forms.Panel
        Me.radTomorrow = New System.Windows.Forms.RadioButton
        Me.radCustom = New System.Windows.Forms.RadioButton
        Me.radToday = New System.Windows.Forms.RadioButton
        Me.labDateTo = New System.Windows.Forms.Label
        Me.cdtTimeTo = New C1.Win.C1Input.C1DateEdit
        Me.cdtTimeFrom = New C1.Win.C1Input.C1DateEdit
        Me.dtpDateTo = New System.Windows.Forms.DateTimePicker
        Me.dtpDateFrom = New System.Windows.Forms.DateTimePicker
        Me.labTimeFrom = New System.Windows.Forms.Label
        Me.labTimeTo = New System.Windows.Forms.Label
        Me.labDateFrom = New System.Windows.Forms.Label
        Me.panSelect = New System.Windows.Forms.Panel
        Me.btnDateDown = New System.Windows.Forms.Button
        Me.btnDateUp = New System.Windows.Forms.Button
        Me.labDate = New System.Windows.Forms.Label
        Me.dtpSelectDate = New System.Windows.Forms.DateTimePicker
        Me.btnNew = New System.Windows.Forms.Button
        Me.lsvInfoTextTasks = New System.Windows.Forms.ListView
        Me.colInfoTextID = New System.Windows.Forms.ColumnHeader
        Me.colStartTime = New System.Windows.Forms.ColumnHeader
        Me.colDisplays = New System.Windows.Forms.ColumnHeader
        Me.colInfoText = New System.Windows.Forms.ColumnHeader
        Me.colEndDateTime = New System.Windows.Forms.ColumnHeader
        Me.colStartDateTime = New System.Windows.Forms.ColumnHeader
        Me.labHeader = New System.Windows.Forms.Label
        Me.grpDisplays = New System.Windows.Forms.GroupBox
        Me.clbDisplays = New System.Windows.Forms.CheckedListBox
        Me.panInfoText = New System.Windows.Forms.Panel
        Me.labRemark = New System.Windows.Forms.Label
        Me.txtRemark = New System.Windows.Forms.TextBox
        Me.labInfoText5 = New System.Windows.Forms.Label
        Me.txtInfoText5 = New System.Windows.Forms.TextBox
        Me.labInfoText4 = New System.Windows.Forms.Label
        Me.txtInfoText4 = New System.Windows.Forms.TextBox
        Me.labInfoText3 = New System.Windows.Forms.Label
        Me.txtInfoText3 = New System.Windows.Forms.TextBox
        Me.labInfoText2 = New System.Windows.Forms.Label
        Me.txtInfoText2 = New System.Windows.Forms.TextBox
        Me.panFunction = New System.Windows.Forms.Panel
        Me.btnCommit = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.panInfo = New System.Windows.Forms.Panel
        Me.panTop = New System.Windows.Forms.Panel
        Me.panNewButton = New System.Windows.Forms.Panel
        Me.panLeft.SuspendLayout()
        Me.panDateTime.SuspendLayout()
        CType(Me.cdtTimeTo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cdtTimeFrom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panSelect.SuspendLayout()
        Me.grpDisplays.SuspendLayout()
        Me.panInfoText.SuspendLayout()
        Me.panFunction.SuspendLayout()
        Me.panInfo.SuspendLayout()
        Me.panTop.SuspendLayout()
        Me.panNewButton.SuspendLayout()
        Me.SuspendLayout()
        '
        'labInfoText1
        '
        Me.labInfoText1.Location = New System.Drawing.Point(18, 6)
        Me.labInfoText1.Name = "labInfoText1"
        Me.labInfoText1.Size = New System.Drawing.Size(54, 21)
        Me.labInfoText1.TabIndex = 0
        Me.labInfoText1.Text = "InfoText 1"
        Me.labInfoText1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtInfoText1
        '
        Me.txtInfoText1.Location = New System.Drawing.Point(76, 6)
        Me.txtInfoText1.MaxLength = 50
        Me.txtInfoText1.Name = "txtInfoText1"
        Me.txtInfoText1.Size = New System.Drawing.Size(220, 20)
        Me.txtInfoText1.TabIndex = 0
        '
        'panLeft
        '
        Me.panLeft.Controls.Add(Me.panDateTime)
        Me.panLeft.Controls.Add(Me.panSelect)
        Me.panLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.panLeft.Location = New System.Drawing.Point(0, 0)
        Me.panLeft.Name = "panLeft"
        Me.panLeft.Size = New System.Drawing.Size(330, 114)
        Me.panLeft.TabIndex = 2
        '
        'panDateTime
        '
        Me.panDateTime.Controls.Add(Me.radTomorrow)
        Me.panDateTime.Controls.Add(Me.radCustom)
        Me.panDateTime.Controls.Add(Me.radToday)
        Me.panDateTime.Controls.Add(Me.labDateTo)
        Me.panDateTime.Controls.Add(Me.cdtTimeTo)
        Me.panDateTime.Controls.Add(Me.cdtTimeFrom)
        Me.panDateTime.Controls.Add(Me.dtpDateTo)
        Me.panDateTime.Controls.Add(Me.dtpDateFrom)
        Me.panDateTime.Controls.Add(Me.labTimeFrom)
        Me.panDateTime.Controls.Add(Me.labTimeTo)
        Me.panDateTime.Controls.Add(Me.labDateFrom)
        Me.panDateTime.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panDateTime.Location = New System.Drawing.Point(0, 32)
        Me.panDateTime.Name = "panDateTime"
        Me.panDateTime.Size = New System.Drawing.Size(330, 82)
        Me.panDateTime.TabIndex = 1
        '
        'radTomorrow
        '
        Me.radTomorrow.Location = New System.Drawing.Point(244, 10)
        Me.radTomorrow.Name = "radTomorrow"
        Me.radTomorrow.Size = New System.Drawing.Size(70, 18)
        Me.radTomorrow.TabIndex = 12
        Me.radTomorrow.Text = "Next Day"
        '
        'radCustom
        '
        Me.radCustom.Checked = True
        Me.radCustom.Location = New System.Drawing.Point(76, 10)
        Me.radCustom.Name = "radCustom"
        Me.radCustom.Size = New System.Drawing.Size(70, 18)
        Me.radCustom.TabIndex = 10
        Me.radCustom.TabStop = True
        Me.radCustom.Text = "Custom"
        '
        'radToday
        '
        Me.radToday.Location = New System.Drawing.Point(160, 10)
        Me.radToday.Name = "radToday"
        Me.radToday.Size = New System.Drawing.Size(70, 18)
        Me.radToday.TabIndex = 11
        Me.radToday.Text = "This Day"
        '
        'labDateTo
        '
        Me.labDateTo.Location = New System.Drawing.Point(8, 54)
        Me.labDateTo.Name = "labDateTo"
        Me.labDateTo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labDateTo.Size = New System.Drawing.Size(64, 21)
        Me.labDateTo.TabIndex = 24
        Me.labDateTo.Text = "Date To"
        Me.labDateTo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cdtTimeTo
        '
        Me.cdtTimeTo.Calendar.DayNameLength = 1
        CType(Me.cdtTimeTo, C1.Win.C1Input.C1TextBox).CustomFormat = "HH':'mm"
        Me.cdtTimeTo.FormatType = C1.Win.C1Input.FormatTypeEnum.CustomFormat
        Me.cdtTimeTo.Location = New System.Drawing.Point(260, 54)
        Me.cdtTimeTo.Name = "cdtTimeTo"
        Me.cdtTimeTo.Size = New System.Drawing.Size(52, 20)
        Me.cdtTimeTo.TabIndex = 16
        CType(Me.cdtTimeTo, C1.Win.C1Input.C1TextBox).Tag = Nothing
        CType(Me.cdtTimeTo, C1.Win.C1Input.C1TextBox).Value = New Date(2004, 12, 14, 0, 0, 0, 0)
        Me.cdtTimeTo.VisibleButtons = C1.Win.C1Input.DropDownControlButtonFlags.UpDown
        '
        'cdtTimeFrom
        '
        Me.cdtTimeFrom.Calendar.DayNameLength = 1
        CType(Me.cdtTimeFrom, C1.Win.C1Input.C1TextBox).CustomFormat = "HH':'mm"
        Me.cdtTimeFrom.FormatType = C1.Win.C1Input.FormatTypeEnum.CustomFormat
        Me.cdtTimeFrom.Location = New System.Drawing.Point(260, 30)
        Me.cdtTimeFrom.Name = "cdtTimeFrom"
        Me.cdtTimeFrom.Size = New System.Drawing.Size(52, 20)
        Me.cdtTimeFrom.TabIndex = 14
        CType(Me.cdtTimeFrom, C1.Win.C1Input.C1TextBox).Tag = Nothing
        CType(Me.cdtTimeFrom, C1.Win.C1Input.C1TextBox).Value = New Date(2004, 12, 14, 0, 0, 0, 0)
        Me.cdtTimeFrom.VisibleButtons = C1.Win.C1Input.DropDownControlButtonFlags.UpDown
        '
        'dtpDateTo
        '
        Me.dtpDateTo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpDateTo.Location = New System.Drawing.Point(76, 54)
        Me.dtpDateTo.Name = "dtpDateTo"
        Me.dtpDateTo.Size = New System.Drawing.Size(82, 20)
        Me.dtpDateTo.TabIndex = 15
        '
        'dtpDateFrom
        '
        Me.dtpDateFrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpDateFrom.Location = New System.Drawing.Point(76, 30)
        Me.dtpDateFrom.Name = "dtpDateFrom"
        Me.dtpDateFrom.Size = New System.Drawing.Size(82, 20)
        Me.dtpDateFrom.TabIndex = 13
        '
        'labTimeFrom
        '
        Me.labTimeFrom.Location = New System.Drawing.Point(198, 30)
        Me.labTimeFrom.Name = "labTimeFrom"
        Me.labTimeFrom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labTimeFrom.Size = New System.Drawing.Size(60, 21)
        Me.labTimeFrom.TabIndex = 18
        Me.labTimeFrom.Text = "Time From"
        Me.labTimeFrom.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'labTimeTo
        '
        Me.labTimeTo.Location = New System.Drawing.Point(198, 54)
        Me.labTimeTo.Name = "labTimeTo"
        Me.labTimeTo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labTimeTo.Size = New System.Drawing.Size(60, 21)
        Me.labTimeTo.TabIndex = 21
        Me.labTimeTo.Text = "Time To"
        Me.labTimeTo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'labDateFrom
        '
        Me.labDateFrom.Location = New System.Drawing.Point(8, 30)
        Me.labDateFrom.Name = "labDateFrom"
        Me.labDateFrom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labDateFrom.Size = New System.Drawing.Size(64, 21)
        Me.labDateFrom.TabIndex = 16
        Me.labDateFrom.Text = "Date From"
        Me.labDateFrom.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panSelect
        '
        Me.panSelect.Controls.Add(Me.btnDateDown)
        Me.panSelect.Controls.Add(Me.btnDateUp)
        Me.panSelect.Controls.Add(Me.labDate)
        Me.panSelect.Controls.Add(Me.dtpSelectDate)
        Me.panSelect.Dock = System.Windows.Forms.DockStyle.Top
        Me.panSelect.Location = New System.Drawing.Point(0, 0)
        Me.panSelect.Name = "panSelect"
        Me.panSelect.Size = New System.Drawing.Size(330, 32)
        Me.panSelect.TabIndex = 0
        '
        'btnDateDown
        '
        Me.btnDateDown.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnDateDown.Font = New System.Drawing.Font("Webdings", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.btnDateDown.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.btnDateDown.Location = New System.Drawing.Point(270, 6)
        Me.btnDateDown.Name = "btnDateDown"
        Me.btnDateDown.Size = New System.Drawing.Size(20, 20)
        Me.btnDateDown.TabIndex = 1
        Me.btnDateDown.Text = "3"
        Me.btnDateDown.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnDateUp
        '
        Me.btnDateUp.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnDateUp.Font = New System.Drawing.Font("Webdings", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.btnDateUp.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.btnDateUp.Location = New System.Drawing.Point(292, 6)
        Me.btnDateUp.Name = "btnDateUp"
        Me.btnDateUp.Size = New System.Drawing.Size(20, 20)
        Me.btnDateUp.TabIndex = 2
        Me.btnDateUp.Text = "4"
        Me.btnDateUp.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labDate
        '
        Me.labDate.Location = New System.Drawing.Point(8, 6)
        Me.labDate.Name = "labDate"
        Me.labDate.Size = New System.Drawing.Size(54, 21)
        Me.labDate.TabIndex = 7
        Me.labDate.Text = "Date"
        Me.labDate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dtpSelectDate
        '
        Me.dtpSelectDate.Location = New System.Drawing.Point(76, 6)
        Me.dtpSelectDate.Name = "dtpSelectDate"
        Me.dtpSelectDate.Size = New System.Drawing.Size(190, 20)
        Me.dtpSelectDate.TabIndex = 0
        '
        'btnNew
        '
        Me.btnNew.AccessibleDescription = "Add Button"
        Me.btnNew.AccessibleName = "Add Button"
        Me.btnNew.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnNew.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNew.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnNew.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnNew.Location = New System.Drawing.Point(0, 0)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(588, 26)
        Me.btnNew.TabIndex = 0
        Me.btnNew.Text = "&New"
        '
        'lsvInfoTextTasks
        '
        Me.lsvInfoTextTasks.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colInfoTextID, Me.colStartTime, Me.colDisplays, Me.colInfoText, Me.colEndDateTime, Me.colStartDateTime})
        Me.lsvInfoTextTasks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lsvInfoTextTasks.FullRowSelect = True
        Me.lsvInfoTextTasks.GridLines = True
        Me.lsvInfoTextTasks.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lsvInfoTextTasks.Location = New System.Drawing.Point(0, 82)
        Me.lsvInfoTextTasks.Name = "lsvInfoTextTasks"
        Me.lsvInfoTextTasks.Size = New System.Drawing.Size(592, 135)
        Me.lsvInfoTextTasks.TabIndex = 0
        Me.lsvInfoTextTasks.UseCompatibleStateImageBehavior = False
        Me.lsvInfoTextTasks.View = System.Windows.Forms.View.Details
        '
        'colInfoTextID
        '
        Me.colInfoTextID.Text = "InfoTextID"
        Me.colInfoTextID.Width = 0
        '
        'colStartTime
        '
        Me.colStartTime.Text = "Time"
        Me.colStartTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.colStartTime.Width = 80
        '
        'colDisplays
        '
        Me.colDisplays.Text = "Displays"
        Me.colDisplays.Width = 212
        '
        'colInfoText
        '
        Me.colInfoText.Text = "InfoText"
        Me.colInfoText.Width = 271
        '
        'colEndDateTime
        '
        Me.colEndDateTime.Text = "EndDateTime"
        Me.colEndDateTime.Width = 0
        '
        'colStartDateTime
        '
        Me.colStartDateTime.Text = "StartDateTime"
        Me.colStartDateTime.Width = 0
        '
        'labHeader
        '
        Me.labHeader.BackColor = System.Drawing.Color.LightSteelBlue
        Me.labHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.labHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labHeader.ForeColor = System.Drawing.Color.MidnightBlue
        Me.labHeader.Location = New System.Drawing.Point(0, 0)
        Me.labHeader.Name = "labHeader"
        Me.labHeader.Size = New System.Drawing.Size(592, 24)
        Me.labHeader.TabIndex = 3
        Me.labHeader.Text = "Enter Public Information"
        Me.labHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'grpDisplays
        '
        Me.grpDisplays.Controls.Add(Me.clbDisplays)
        Me.grpDisplays.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpDisplays.Location = New System.Drawing.Point(330, 0)
        Me.grpDisplays.Name = "grpDisplays"
        Me.grpDisplays.Size = New System.Drawing.Size(262, 114)
        Me.grpDisplays.TabIndex = 2
        Me.grpDisplays.TabStop = False
        Me.grpDisplays.Text = "Displays"
        '
        'clbDisplays
        '
        Me.clbDisplays.Dock = System.Windows.Forms.DockStyle.Fill
        Me.clbDisplays.Location = New System.Drawing.Point(3, 16)
        Me.clbDisplays.Name = "clbDisplays"
        Me.clbDisplays.Size = New System.Drawing.Size(256, 95)
        Me.clbDisplays.TabIndex = 0
        '
        'panInfoText
        '
        Me.panInfoText.Controls.Add(Me.labRemark)
        Me.panInfoText.Controls.Add(Me.txtRemark)
        Me.panInfoText.Controls.Add(Me.labInfoText5)
        Me.panInfoText.Controls.Add(Me.txtInfoText5)
        Me.panInfoText.Controls.Add(Me.labInfoText4)
        Me.panInfoText.Controls.Add(Me.txtInfoText4)
        Me.panInfoText.Controls.Add(Me.labInfoText3)
        Me.panInfoText.Controls.Add(Me.txtInfoText3)
        Me.panInfoText.Controls.Add(Me.labInfoText2)
        Me.panInfoText.Controls.Add(Me.txtInfoText2)
        Me.panInfoText.Controls.Add(Me.labInfoText1)
        Me.panInfoText.Controls.Add(Me.txtInfoText1)
        Me.panInfoText.Dock = System.Windows.Forms.DockStyle.Top
        Me.panInfoText.Enabled = False
        Me.panInfoText.Location = New System.Drawing.Point(0, 0)
        Me.panInfoText.Name = "panInfoText"
        Me.panInfoText.Size = New System.Drawing.Size(592, 82)
        Me.panInfoText.TabIndex = 5
        '
        'labRemark
        '
        Me.labRemark.Location = New System.Drawing.Point(308, 54)
        Me.labRemark.Name = "labRemark"
        Me.labRemark.Size = New System.Drawing.Size(54, 21)
        Me.labRemark.TabIndex = 10
        Me.labRemark.Text = "Remark"
        Me.labRemark.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtRemark
        '
        Me.txtRemark.Location = New System.Drawing.Point(366, 54)
        Me.txtRemark.MaxLength = 200
        Me.txtRemark.Name = "txtRemark"
        Me.txtRemark.Size = New System.Drawing.Size(220, 20)
        Me.txtRemark.TabIndex = 5
        '
        'labInfoText5
        '
        Me.labInfoText5.Location = New System.Drawing.Point(308, 30)
        Me.labInfoText5.Name = "labInfoText5"
        Me.labInfoText5.Size = New System.Drawing.Size(54, 21)
        Me.labInfoText5.TabIndex = 8
        Me.labInfoText5.Text = "InfoText 5"
        Me.labInfoText5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtInfoText5
        '
        Me.txtInfoText5.Location = New System.Drawing.Point(366, 30)
        Me.txtInfoText5.MaxLength = 50
        Me.txtInfoText5.Name = "txtInfoText5"
        Me.txtInfoText5.Size = New System.Drawing.Size(220, 20)
        Me.txtInfoText5.TabIndex = 4
        '
        'labInfoText4
        '
        Me.labInfoText4.Location = New System.Drawing.Point(308, 6)
        Me.labInfoText4.Name = "labInfoText4"
        Me.labInfoText4.Size = New System.Drawing.Size(54, 21)
        Me.labInfoText4.TabIndex = 6
        Me.labInfoText4.Text = "InfoText 4"
        Me.labInfoText4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtInfoText4
        '
        Me.txtInfoText4.Location = New System.Drawing.Point(366, 6)
        Me.txtInfoText4.MaxLength = 50
        Me.txtInfoText4.Name = "txtInfoText4"
        Me.txtInfoText4.Size = New System.Drawing.Size(220, 20)
        Me.txtInfoText4.TabIndex = 3
        '
        'labInfoText3
        '
        Me.labInfoText3.Location = New System.Drawing.Point(18, 54)
        Me.labInfoText3.Name = "labInfoText3"
        Me.labInfoText3.Size = New System.Drawing.Size(54, 21)
        Me.labInfoText3.TabIndex = 4
        Me.labInfoText3.Text = "InfoText 3"
        Me.labInfoText3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtInfoText3
        '
        Me.txtInfoText3.Location = New System.Drawing.Point(76, 54)
        Me.txtInfoText3.MaxLength = 50
        Me.txtInfoText3.Name = "txtInfoText3"
        Me.txtInfoText3.Size = New System.Drawing.Size(220, 20)
        Me.txtInfoText3.TabIndex = 2
        '
        'labInfoText2
        '
        Me.labInfoText2.Location = New System.Drawing.Point(18, 30)
        Me.labInfoText2.Name = "labInfoText2"
        Me.labInfoText2.Size = New System.Drawing.Size(54, 21)
        Me.labInfoText2.TabIndex = 2
        Me.labInfoText2.Text = "InfoText 2"
        Me.labInfoText2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtInfoText2
        '
        Me.txtInfoText2.Location = New System.Drawing.Point(76, 30)
        Me.txtInfoText2.MaxLength = 50
        Me.txtInfoText2.Name = "txtInfoText2"
        Me.txtInfoText2.Size = New System.Drawing.Size(220, 20)
        Me.txtInfoText2.TabIndex = 1
        '
        'panFunction
        '
        Me.panFunction.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panFunction.Controls.Add(Me.btnCommit)
        Me.panFunction.Controls.Add(Me.btnDelete)
        Me.panFunction.Controls.Add(Me.btnCancel)
        Me.panFunction.Controls.Add(Me.btnSave)
        Me.panFunction.Controls.Add(Me.btnClose)
        Me.panFunction.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panFunction.Location = New System.Drawing.Point(0, 385)
        Me.panFunction.Name = "panFunction"
        Me.panFunction.Size = New System.Drawing.Size(592, 32)
        Me.panFunction.TabIndex = 5
        '
        'btnCommit
        '
        Me.btnCommit.BackColor = System.Drawing.SystemColors.Control
        Me.btnCommit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCommit.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCommit.ForeColor = System.Drawing.Color.Black
        Me.btnCommit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCommit.Location = New System.Drawing.Point(160, 0)
        Me.btnCommit.Name = "btnCommit"
        Me.btnCommit.Size = New System.Drawing.Size(268, 28)
        Me.btnCommit.TabIndex = 4
        Me.btnCommit.Text = "Build Screens"
        Me.btnCommit.UseVisualStyleBackColor = False
        '
        'btnDelete
        '
        Me.btnDelete.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnDelete.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDelete.Location = New System.Drawing.Point(80, 0)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(80, 28)
        Me.btnDelete.TabIndex = 3
        Me.btnDelete.Text = "&Delete"
        '
        'btnCancel
        '
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(0, 0)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 28)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "&Cancel"
        '
        'btnSave
        '
        Me.btnSave.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.Location = New System.Drawing.Point(428, 0)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(80, 28)
        Me.btnSave.TabIndex = 0
        Me.btnSave.Text = "&Save"
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnClose.Location = New System.Drawing.Point(508, 0)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(80, 28)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "Close"
        '
        'panInfo
        '
        Me.panInfo.Controls.Add(Me.lsvInfoTextTasks)
        Me.panInfo.Controls.Add(Me.panInfoText)
        Me.panInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panInfo.Location = New System.Drawing.Point(0, 168)
        Me.panInfo.Name = "panInfo"
        Me.panInfo.Size = New System.Drawing.Size(592, 217)
        Me.panInfo.TabIndex = 6
        '
        'panTop
        '
        Me.panTop.Controls.Add(Me.grpDisplays)
        Me.panTop.Controls.Add(Me.panLeft)
        Me.panTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.panTop.Location = New System.Drawing.Point(0, 24)
        Me.panTop.Name = "panTop"
        Me.panTop.Size = New System.Drawing.Size(592, 114)
        Me.panTop.TabIndex = 7
        '
        'panNewButton
        '
        Me.panNewButton.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panNewButton.Controls.Add(Me.btnNew)
        Me.panNewButton.Dock = System.Windows.Forms.DockStyle.Top
        Me.panNewButton.Location = New System.Drawing.Point(0, 138)
        Me.panNewButton.Name = "panNewButton"
        Me.panNewButton.Size = New System.Drawing.Size(592, 30)
        Me.panNewButton.TabIndex = 3
        '
        'frmInfoText
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(592, 417)
        Me.Controls.Add(Me.panInfo)
        Me.Controls.Add(Me.panNewButton)
        Me.Controls.Add(Me.panTop)
        Me.Controls.Add(Me.labHeader)
        Me.Controls.Add(Me.panFunction)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmInfoText"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Info Text"
        Me.panLeft.ResumeLayout(False)
        Me.panDateTime.ResumeLayout(False)
        CType(Me.cdtTimeTo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cdtTimeFrom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panSelect.ResumeLayout(False)
        Me.grpDisplays.ResumeLayout(False)
        Me.panInfoText.ResumeLayout(False)
        Me.panInfoText.PerformLayout()
        Me.panFunction.ResumeLayout(False)
        Me.panInfo.ResumeLayout(False)
        Me.panTop.ResumeLayout(False)
        Me.panNewButton.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
