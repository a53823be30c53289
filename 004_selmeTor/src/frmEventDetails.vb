''' <summary>
''' Edits one scheduled event row in NVInfoBoard in one of three modes the caller sets before
''' showing the form: add, edit or copy. Load fills the room, template and, when licensed, customer
''' combos from the database. InitForm then seeds the pickers from the public date and time fields,
''' and for edit and copy FillForm overwrites them from the stored row. The event start and end plus
''' four minute offsets (room pre-start and post-end, public pre-start and post-end) are the shared
''' state: saving turns them into absolute window times and loading turns those back into offsets.
''' Combo handlers keep intRoomID, intTemplateID and intInfoID in step with the controls, and
''' FindItemByID, which changes selections in code, also triggers those handlers.
''' </summary>
Public Class frmEventDetails

#Region "Definitions"

    ''' <summary>
    ''' Holds "add", "edit" or "copy". InitForm looks up the room's default template only for "add".
    ''' SaveEvent inserts for "add" and "copy" and updates for anything else.
    ''' </summary>
    Public Mode As String = "add"
    ''' <summary>
    ''' Primary key of the NVInfoBoard row on the form. It stays 0 for a new event until
    ''' AddInfoBoard stores the identity returned by the insert. It becomes -1 for a copy, and it is
    ''' replaced whenever the user picks another entry in cboDailyEvents.
    ''' </summary>
    Public intInfoID As Integer = 0
    ''' <summary>
    ''' Room of the event. FillForm loads it from the row, and the room combo handler replaces it
    ''' with the chosen item's ID. FillDailyEventsCombo, CheckOverlapping and the Changed flag in
    ''' SaveEvent all read this field rather than the combo.
    ''' </summary>
    Public intRoomID As Integer
    ''' <summary>
    ''' Chosen template ID, where -1 stands for the "--- none ---" entry at index 0 of
    ''' cboTemplateSelect; FillForm also reads a NULL template column back as -1.
    ''' </summary>
    Public intTemplateID As Integer
    ''' <summary>
    ''' These four values are the starting values InitForm copies into the date and time pickers, so
    ''' a caller sets them before the form loads. FormatFormula reads these fields, not the pickers.
    ''' </summary>
    Public datFromDate As DateTime = DateTime.Now
    Public datToDate As DateTime = DateTime.Now
    Public datFromTime As DateTime = DateTime.Now
    ''' <summary>
    ''' The end time defaults to one hour after the current time, so a new event starts one hour
    ''' long.
    ''' </summary>
    Public datToTime As DateTime = DateTime.Now.AddHours(1)
    ''' <summary>
    ''' Previous value of the start-date picker, kept so dtpEventDateFrom_ValueChanged can tell
    ''' whether the end date still matched the old start date.
    ''' </summary>
    Public datOldEventDateFrom As DateTime = datFromDate
    ''' <summary>
    ''' Set by FillForm and by FindItemByID from the text of whichever combo it searched.
    ''' FormatFormula substitutes it for {RoomName}.
    ''' </summary>
    Public strRoomName As String = ""
    Public strRoomText As String = ""
    ''' <summary>
    ''' Text1 through Attendees are the values FormatFormula substitutes for {Text1} to {Text5},
    ''' {Randomtext} and {Attendees}.
    ''' </summary>
    Public Text1 As String = ""
    Public Text2 As String = ""
    Public Text3 As String = ""
    Public Text4 As String = ""
    Public Text5 As String = ""
    Public RandomText As String = ""
    Public Attendees As String = ""
    Public Messages As String = ""
    Public NextEvent As String = ""
    ''' <summary>
    ''' Mirrors the first public display text of the loaded event. FillForm sets it only when that
    ''' column is non-empty, so an empty column keeps the value from before.
    ''' </summary>
    Public BigDisplayText As String = ""
    Public AutoUpdateBDisp As Boolean = False
    Public IncludeAllRoom As Boolean = True

    Public BigDispUpdated As Boolean = False
    Public DemoComment As Boolean = False
    Private HasConnected As Boolean = False

    ''' <summary>
    ''' The selected room's default template (the Parameter of its combo item), compared with
    ''' intTemplateID to decide whether chkDefaultTemplate is ticked.
    ''' </summary>
    Private intDefaultTemplateID As Integer
    ''' <summary>
    ''' Room the event belonged to when FillForm loaded it; if SaveEvent finds intRoomID differs, it
    ''' flags this old room as Changed too.
    ''' </summary>
    Private intOldRoomID As Integer

    Private intFirstTextIndex As Integer = -1
    Private intFormHeight As Integer
    ''' <summary>
    ''' Both values are copied from frmMain when the form object is constructed, since field
    ''' initialisers run then; a later change on frmMain does not reach an already created form.
    ''' </summary>
    Private strModule As String = frmMain.viewMAXModule
    Private strDBConnection As String = frmMain.strDBConnection

#End Region

#Region "Form Loading/Activation"

    ''' <summary>
    ''' Order matters here: the room and template combos must be filled before InitForm and
    ''' FindItemByID search them, and in add mode ReadConfig must set the offset combos before
    ''' InitForm turns them into pre-start times.
    ''' </summary>
    Private Sub frmEventDetails_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Adjust position and size of customer frame
        intFormHeight = Me.Height
        Me.Top += CInt((intFormHeight - Me.Height) / 2)
        ' Rights are a bit mask and both low bits must be set: rights 7 gives 7 And 3 = 3, so the
        ' template panel is enabled, while rights 1 gives 1 and the panel is disabled.
        If ((frmMain.intUserRights And 3) = 3) Then    ' View and Modify Rights
            panTemplate.Enabled = True
        Else
            panTemplate.Enabled = False
        End If
        If frmMain.bolLicenseCustomer Then
            panCustomers.Enabled = True
            FillCustomerCombo()
        Else
            ' Without the customer licence the form is shrunk by the customer panel's height,
            ' hiding it, and the customer combo is never filled.
            Me.Height = intFormHeight - panCustomers.Height
            panCustomers.Enabled = False
        End If

        FillRoomCombo()
        FillTemplateCombo()

        Select Case Mode

            Case "add"

                labHeader.Text = "[NEW] Event"
                ReadConfig()
                InitForm()
                ' A new event has no stored entry to switch between, so the day's event selector
                ' stays disabled.
                cboDailyEvents.Enabled = False

            Case "edit"

                labHeader.Text = "[EDIT] Event"
                InitForm()
                ' FillForm replaces intRoomID and intTemplateID with the stored values, so the
                ' combos are synchronised to them afterwards; FillDailyEventsCombo runs after
                ' FillForm because it needs the loaded room and start date.
                FillForm(intInfoID)
                FillDailyEventsCombo()
                FindItemByID(cboRoomSelect, intRoomID)
                FindItemByID(cboTemplateSelect, intTemplateID)

            Case "copy"

                labHeader.Text = "[COPY] Event"
                InitForm()
                FillForm(intInfoID)
                FillDailyEventsCombo()
                FindItemByID(cboRoomSelect, intRoomID)
                FindItemByID(cboTemplateSelect, intTemplateID)
                cboDailyEvents.Enabled = False
                ' The stored row only serves as a pattern; with intInfoID at -1 SaveEvent inserts
                ' a new row, and the overlap query excludes no row loaded by this form.
                intInfoID = -1

        End Select

    End Sub

    Private Sub frmEventDetails_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        cboRoomSelect.Focus()

    End Sub

#End Region

#Region "Form Initialization Handling"

    ''' <summary>
    ''' Resets the pickers to the date and time fields and re-selects the room, day event and
    ''' template. It runs before FillForm both at load and when another day event is chosen, so
    ''' anything FillForm does not overwrite comes from these fields. An exception is shown in a
    ''' message box and the remaining steps are skipped.
    ''' </summary>
    Private Sub InitForm()

        Try

            ' set the initial template - does not check rights!
            dtpEventDateFrom.Value = datFromDate
            ' Recorded after setting the picker, so the start-date handler compares later changes
            ' against this date.
            datOldEventDateFrom = dtpEventDateFrom.Value
            dtpEventDateTo.Value = datToDate
            cdeEventTimeFrom.Value = datFromTime
            cdeEventTimeTo.Value = datToTime
            ' The pre-start time is the event start minus the combo's minute count, parsed from
            ' the date and time texts joined by a space: start 10:00 with PreStart 15 gives 09:45.
            ' Non-numeric combo text throws here and the catch reports it.
            cdePreStart.Value = DateAdd(DateInterval.Minute, -CDbl(cboPreStart.Text), CDate(dtpEventDateFrom.Text & " " & cdeEventTimeFrom.Text))
            cdePublicPreStart.Value = DateAdd(DateInterval.Minute, -CDbl(cboPublicPreStart.Text), CDate(dtpEventDateFrom.Text & " " & cdeEventTimeFrom.Text))

            ' Selecting a room through FindItemByID can fire cboRoomSelect_SelectedIndexChanged,
            ' which rewrites intRoomID, intTemplateID and intDefaultTemplateID.
            If intRoomID > 0 Then
                FindItemByID(cboRoomSelect, intRoomID)
                strRoomName = cboRoomSelect.Text
            Else
                cboRoomSelect.SelectedIndex = -1
            End If

            If intInfoID > 0 Then
                FindItemByID(cboDailyEvents, intInfoID)
            Else
                cboDailyEvents.SelectedIndex = -1
            End If

            ' Only a new event takes the room's template from NVRoom; edit and copy keep the
            ' template read from the stored row.
            If Mode = "add" Then
                intTemplateID = GetTemplate(intRoomID)
            End If

            ' -1 means no template, which is the "--- none ---" entry FillTemplateCombo always
            ' places at index 0.
            If intTemplateID = -1 Then
                cboTemplateSelect.SelectedIndex = 0
            Else
                FindItemByID(cboTemplateSelect, intTemplateID)
            End If

        Catch ex As Exception

            Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")

        End Try

    End Sub

    ''' <summary>
    ''' Loads one event joined with its room and pushes the values into the controls. The stored
    ''' window columns are turned back into minute offsets, the reverse of what AddInfoBoard and
    ''' ModInfoBoard compute on save.
    ''' </summary>
    Private Sub FillForm(ByVal intInfoID As Integer)

        Try

            Using objDBCN As New SqlClient.SqlConnection(strDBConnection)

                objDBCN.Open()

                Dim selectSQL As String = "select "
                selectSQL &= "NVInfoBoard.id, NVInfoBoard.Description, Icon, PDIcon, notes, "
                selectSQL &= "RoomDisplayText, RoomDisplayText2, RoomDisplayText3, "
                selectSQL &= "BigDisplayText, BigDisplayText2, BigDisplayText3, "
                selectSQL &= "NVInfoBoard.Datetime_From, NVInfoBoard.Datetime_to, "
                selectSQL &= "NVInfoBoard.EventDtTime_From, NVInfoBoard.EventDtTime_To, "
                selectSQL &= "NVInfoBoard.PublicDateTime_From, NVInfoBoard.PublicDateTime_To, "
                selectSQL &= "NVInfoBoard.NVTemplateID as TemplateID, "
                selectSQL &= "NVRoom.name RoomName, NVRoom.ID RoomID, NVRoom.Description RoomText "
                selectSQL &= "from NVInfoBoard, NVRoom "
                selectSQL &= "where NVInfoBoard.NVroomID = NVRoom.ID "
                selectSQL &= "and NVInfoBoard.id = @InfoID"

                ' read event info general
                Using commandNVInfo As New SqlClient.SqlCommand(selectSQL, objDBCN)

                    commandNVInfo.Parameters.Add(New SqlClient.SqlParameter("@InfoID", SqlDbType.Int)).Value = intInfoID

                    Using readerNVInfo As SqlClient.SqlDataReader = commandNVInfo.ExecuteReader()

                        ' No row leaves every control unchanged. The text boxes and logos are
                        ' cleared before loading, so switching events through cboDailyEvents
                        ' carries nothing over from the previous event.
                        If readerNVInfo.Read() Then

                            ' room info
                            intRoomID = CType(readerNVInfo("RoomID"), Integer)
                            ' Remembered so SaveEvent can also flag the previous room when the
                            ' user moves the event to another room.
                            intOldRoomID = intRoomID
                            strRoomName = readerNVInfo("RoomName").ToString
                            strRoomText = readerNVInfo("RoomText").ToString
                            ' template info
                            If Not IsDBNull(readerNVInfo("TemplateID")) Then
                                intTemplateID = CType(readerNVInfo("TemplateID"), Integer)
                            Else
                                intTemplateID = -1
                            End If

                            'date and time from/to
                            dtpEventDateFrom.Text = (CType(readerNVInfo("EventDtTime_From"), DateTime).ToShortDateString)
                            dtpEventDateTo.Text = (CType(readerNVInfo("EventDtTime_To"), DateTime).ToShortDateString)
                            ' Date and time sit in separate controls; every later calculation
                            ' rebuilds the full value by joining the date text and time text with
                            ' a space and parsing it with CDate.
                            cdeEventTimeFrom.Value = (CType(readerNVInfo("EventDtTime_From"), DateTime).ToShortTimeString)
                            cdeEventTimeTo.Value = (CType(readerNVInfo("EventDtTime_To"), DateTime).ToShortTimeString)
                            ' Each offset is a minute difference between an event time and a
                            ' stored window edge: event start 10:00 with Datetime_From 09:45 gives
                            ' PreStart 15, and event end 11:00 with Datetime_To 11:30 gives
                            ' PostEnd 30. The public pair is derived the same way from the
                            ' PublicDateTime columns.
                            cboPreStart.Text = DateDiff(DateInterval.Minute, CType(readerNVInfo("DateTime_From"), DateTime), CType(readerNVInfo("EventDtTime_From"), DateTime))
                            cboPostEnd.Text = DateDiff(DateInterval.Minute, CType(readerNVInfo("EventDtTime_To"), DateTime), CType(readerNVInfo("DateTime_To"), DateTime))
                            cboPublicPreStart.Text = DateDiff(DateInterval.Minute, CType(readerNVInfo("PublicDateTime_From"), DateTime), CType(readerNVInfo("EventDtTime_From"), DateTime))
                            cboPublicPostEnd.Text = DateDiff(DateInterval.Minute, CType(readerNVInfo("EventDtTime_To"), DateTime), CType(readerNVInfo("PublicDateTime_To"), DateTime))
                            cdePreStart.Value = DateAdd(DateInterval.Minute, -CDbl(cboPreStart.Text), CDate(dtpEventDateFrom.Text & " " & cdeEventTimeFrom.Text))
                            cdePublicPreStart.Value = DateAdd(DateInterval.Minute, -CDbl(cboPublicPreStart.Text), CDate(dtpEventDateFrom.Text & " " & cdeEventTimeFrom.Text))

                            ' get display text details
                            txtRDText1.Text = ""
                            txtRDText2.Text = ""
                            txtRDText3.Text = ""
                            txtPDText1.Text = ""
                            txtPDText2.Text = ""
                            txtPDText3.Text = ""
                            TxtBRemark.Text = ""
                            ' DBNull.ToString yields an empty string, so a NULL column and an
                            ' empty column both leave the text box blank.
                            If readerNVInfo("RoomDisplayText").ToString <> "" Then
                                txtRDText1.Text = readerNVInfo("RoomDisplayText").ToString
                            End If
                            If readerNVInfo("RoomDisplayText2").ToString <> "" Then
                                txtRDText2.Text = readerNVInfo("RoomDisplayText2").ToString
                            End If
                            If readerNVInfo("RoomDisplayText3").ToString <> "" Then
                                txtRDText3.Text = readerNVInfo("RoomDisplayText3").ToString
                            End If

                            If readerNVInfo("BigDisplayText").ToString <> "" Then
                                txtPDText1.Text = readerNVInfo("BigDisplayText").ToString
                                ' Only the first public text is mirrored into the BigDisplayText
                                ' field; the second and third go to their boxes alone.
                                BigDisplayText = readerNVInfo("BigDisplayText").ToString
                            End If
                            If readerNVInfo("BigDisplayText2").ToString <> "" Then
                                txtPDText2.Text = readerNVInfo("BigDisplayText2").ToString
                            End If
                            If readerNVInfo("BigDisplayText3").ToString <> "" Then
                                txtPDText3.Text = readerNVInfo("BigDisplayText3").ToString
                            End If

                            If Not IsDBNull(readerNVInfo("Description")) Then
                                If readerNVInfo("Description").ToString <> "" Then
                                    TxtBRemark.Text = readerNVInfo("Description").ToString
                                End If
                            End If

                            ' display logo preview
                            picRoomLogoPreview.Image = Nothing
                            If Not IsDBNull(readerNVInfo("Icon")) Then
                                Dim MyData() As Byte = CType(readerNVInfo("Icon"), Byte())
                                Using mstream As New System.IO.MemoryStream(MyData)
                                    ' The decoded image is copied into a new Bitmap so it no
                                    ' longer depends on the memory stream, which the Using block
                                    ' disposes right after.
                                    picRoomLogoPreview.Image = New Bitmap(Image.FromStream(mstream))
                                    picRoomLogoPreview.Invalidate()
                                End Using
                            End If

                            ' display public display logo preview
                            picPDLogoPreview.Image = Nothing
                            If Not IsDBNull(readerNVInfo("PDIcon")) Then
                                Dim MyData() As Byte = CType(readerNVInfo("PDIcon"), Byte())
                                Using mstream As New System.IO.MemoryStream(MyData)
                                    picPDLogoPreview.Image = New Bitmap(Image.FromStream(mstream))
                                    picPDLogoPreview.Invalidate()
                                End Using
                            End If

                        End If

                    End Using

                End Using

            End Using

        Catch ex As Exception

            Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")

        End Try

    End Sub

    ''' <summary>
    ''' Lists rooms with Hide = 0 in DispOrder. Each item holds the room name, its ID and, as its
    ''' third value, the room's default template ID, or -1 when the room has none; the room combo
    ''' handler reads that value as Parameter.
    ''' </summary>
    Private Sub FillRoomCombo()

        Try

            Dim roomInfo As DisplayItem
            Dim tempate As Integer

            Using objDBCN As New SqlClient.SqlConnection(strDBConnection)

                objDBCN.Open()

                Dim selectSQL As String = "select ID, Name, NVTemplateID "
                selectSQL &= "from NVroom "
                selectSQL &= "where Hide = 0 "
                selectSQL &= "order by DispOrder "

                Using roomCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(selectSQL, objDBCN)

                    ' Process query
                    Using roomReader As SqlClient.SqlDataReader = roomCommand.ExecuteReader

                        cboRoomSelect.Items.Clear()
                        Do While roomReader.Read
                            ' create the room infos
                            If IsDBNull(roomReader("NVTemplateID")) Then
                                tempate = -1
                            Else
                                tempate = CType(roomReader("NVTemplateID"), Integer)
                            End If
                            roomInfo = New DisplayItem(roomReader("Name").ToString, CType(roomReader("ID"), Integer), tempate)
                            cboRoomSelect.Items.Add(roomInfo)
                        Loop

                    End Using

                End Using

            End Using

        Catch ex As Exception

            Console.WriteLine(ex.ToString)
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "General Error")

        End Try

    End Sub

    ''' <summary>
    ''' Fills the customer combo with a "--- select ---" entry of ID 0 at index 0, then customers by
    ''' name. Selecting index 0 at the end loads nothing, because the customer handler acts only on
    ''' indexes above 0.
    ''' </summary>
    Private Sub FillCustomerCombo()

        Try

            Dim customerItem As DisplayItem

            Using objDBCN As New SqlClient.SqlConnection(strDBConnection)

                objDBCN.Open()

                Dim selectSQL As String = "select "
                selectSQL &= "NVCustomers.ID, NVCustomers.name "
                selectSQL &= "from NVCustomers "
                selectSQL &= "order by NVCustomers.Name "

                Using customerCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(selectSQL, objDBCN)

                    ' Process query
                    Using customerReader As SqlClient.SqlDataReader = customerCommand.ExecuteReader

                        cboCustomers.Items.Clear()
                        customerItem = New DisplayItem("--- select ---", 0)
                        cboCustomers.Items.Add(customerItem)
                        Do While customerReader.Read
                            ' create the customer items
                            customerItem = New DisplayItem(customerReader("Name").ToString, CType(customerReader("ID"), Integer))
                            cboCustomers.Items.Add(customerItem)
                        Loop
                        cboCustomers.SelectedIndex = 0

                    End Using

                End Using

            End Using

        Catch ex As Exception

            Console.WriteLine(ex.ToString)
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "General Error")

        End Try

    End Sub

    ''' <summary>
    ''' Lists stored events of intRoomID whose Datetime_From falls on the start picker's date,
    ''' compared as yyyyMMdd text (style 112). The filter uses the window start, not the event
    ''' start: an event at 00:10 with a 15-minute pre-start has Datetime_From 23:55 the day before
    ''' and is listed under that earlier day. Each entry reads "HH:mm - first public text", with the
    ''' window start as the time.
    ''' </summary>
    Private Sub FillDailyEventsCombo()

        Try

            Dim eventInfo As DisplayItem

            Using objDBCN As New SqlClient.SqlConnection(strDBConnection)
                objDBCN.Open()

                Dim selectSQL As String = "select "
                selectSQL &= "ID, DateTime_From, BigDisplayText "
                selectSQL &= "from NVInfoBoard "
                selectSQL &= "where NVRoomID = @RoomID "
                selectSQL &= "and CONVERT(varchar(8), DateTime_From, 112) = @EventDate "
                selectSQL &= "order by DateTime_From "

                Using dailyInfoCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(selectSQL, objDBCN)

                    dailyInfoCommand.Parameters.Add(New SqlClient.SqlParameter("@RoomID", SqlDbType.Int)).Value = intRoomID
                    dailyInfoCommand.Parameters.Add(New SqlClient.SqlParameter("@EventDate", SqlDbType.VarChar, 8)).Value = Format(dtpEventDateFrom.Value, "yyyyMMdd")

                    ' Process query
                    Using dailyInfoReader As SqlClient.SqlDataReader = dailyInfoCommand.ExecuteReader

                        cboDailyEvents.Items.Clear()
                        Do While dailyInfoReader.Read

                            ' create the event info
                            eventInfo = New DisplayItem(CType(dailyInfoReader("DateTime_From"), DateTime).ToString("HH:mm") & " - " & dailyInfoReader("BigDisplayText").ToString, CType(dailyInfoReader("ID"), Integer))
                            cboDailyEvents.Items.Add(eventInfo)

                        Loop

                    End Using

                End Using

            End Using

            ' Re-selects the current event in the rebuilt list; when that changes the selected
            ' index, the day-event handler reloads the form for that ID.
            FindItemByID(cboDailyEvents, intInfoID)

        Catch ex As Exception

            Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")

        End Try

    End Sub

    ''' <summary>
    ''' Fills the template combo behind a "--- none ---" entry of ID -1, listing each template with
    ''' its screen size name, smallest pixel count (Height * Width) first and then by name.
    ''' </summary>
    Private Sub FillTemplateCombo()

        Try

            Dim templateInfo As DisplayItem

            Using objDBCN As New SqlClient.SqlConnection(strDBConnection)

                objDBCN.Open()

                Dim selectSQL As String = "select "
                selectSQL &= "NVTemplate.ID as TemplateID, NVTemplate.Name as TemplateName, "
                selectSQL &= "NVScreenSizes.Name as SizeName, Height * Width as Pixels "
                selectSQL &= "from NVTemplate, NVScreenSizes "
                selectSQL &= "where NVTemplate.PicSize = NVScreenSizes.ID "
                selectSQL &= "order by Pixels, TemplateName "

                Using templateCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(selectSQL, objDBCN)

                    ' Process query
                    Using templateReader As SqlClient.SqlDataReader = templateCommand.ExecuteReader

                        cboTemplateSelect.Items.Clear()

                        ' add an empty item
                        templateInfo = New DisplayItem("--- none ---", -1)
                        cboTemplateSelect.Items.Add(templateInfo)
                        ' fill the template combo
                        Do While templateReader.Read
                            ' create the template items
                            templateInfo = New DisplayItem(templateReader("TemplateName").ToString & " - " & templateReader("SizeName").ToString, CType(templateReader("TemplateID"), Integer))
                            cboTemplateSelect.Items.Add(templateInfo)
                        Loop

                    End Using

                End Using

            End Using

        Catch ex As Exception

            Console.WriteLine(ex.ToString)
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "General Error")

        End Try

    End Sub

    ''' <summary>
    ''' Selects the first item whose DisplayItem ID equals intID, or clears the selection when none
    ''' does. An empty combo is left as it is. A changed selection fires that combo's
    ''' SelectedIndexChanged handler.
    ''' </summary>
    Private Sub FindItemByID(ByVal cbCombo As ComboBox, ByVal intID As Integer)

        Dim bIDFound As Boolean

        Try

            Dim i As Integer
            Dim itmRoom As New DisplayItem

            ' test if the combo box contains items
            If cbCombo.Items.Count > 0 Then

                ' find room and select it
                i = 0
                Do While Not bIDFound And i <= cbCombo.Items.Count - 1
                    itmRoom = cbCombo.Items(i)
                    If itmRoom.ID = intID Then
                        cbCombo.SelectedIndex = i
                        bIDFound = True
                    End If
                    i += 1
                Loop
                ' strRoomName takes the text of the combo just searched, whichever combo that is,
                ' before an unsuccessful search clears the selection.
                strRoomName = cbCombo.Text

                ' set index -1 is room not found in combo
                If bIDFound = False Then cbCombo.SelectedIndex = -1

            End If

        Catch ex As Exception

            Console.WriteLine(ex.ToString)
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "General Error")

        End Try

    End Sub

    ''' <summary>
    ''' Copies default offsets in minutes from the first NVConfig row into the four offset combos,
    ''' writing "0" for each NULL column; with no row the combos keep their current text. Load calls
    ''' it only in add mode, before InitForm reads the combos.
    ''' </summary>
    Private Function ReadConfig() As Boolean

        Try

            Dim selectSQL As String

            Using objDBCN As New SqlClient.SqlConnection(strDBConnection)
                objDBCN.Open()

                selectSQL = "select "
                selectSQL &= "PreStartTime, PostEndTime, "
                selectSQL &= "PublicPreStartTime, PublicPostEndTime "
                selectSQL &= "from NVConfig "

                ' read the config
                Using commandNVInfo As New SqlClient.SqlCommand(selectSQL, objDBCN)
                    Using readerNVConfig As SqlClient.SqlDataReader = commandNVInfo.ExecuteReader

                        If readerNVConfig.Read Then

                            ' set the room and event prestart
                            If Not IsDBNull(readerNVConfig("PreStartTime")) Then
                                cboPreStart.Text = readerNVConfig("PreStartTime").ToString
                            Else
                                cboPreStart.Text = "0"
                            End If
                            If Not IsDBNull(readerNVConfig("PostEndTime")) Then
                                cboPostEnd.Text = readerNVConfig("PostEndTime").ToString
                            Else
                                cboPostEnd.Text = "0"
                            End If
                            ' set the public display prestart
                            If Not IsDBNull(readerNVConfig("PublicPreStartTime")) Then
                                cboPublicPreStart.Text = readerNVConfig("PublicPreStartTime").ToString
                            Else
                                cboPublicPreStart.Text = "0"
                            End If
                            If Not IsDBNull(readerNVConfig("PublicPostEndTime")) Then
                                cboPublicPostEnd.Text = readerNVConfig("PublicPostEndTime").ToString
                            Else
                                cboPublicPostEnd.Text = "0"
                            End If

                        End If

                    End Using

                End Using

            End Using

        Catch ex As Exception

            Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")

        End Try

    End Function

    ''' <summary>
    ''' Returns the template linked to a room through NVRoom.NVTemplateID. It returns -1 when the
    ''' room has none, when no room matches (a new event with no preset room passes 0), or when the
    ''' query fails. The inner join also drops a room whose template ID matches no NVTemplate row.
    ''' </summary>
    Private Function GetTemplate(ByVal intRoomID As Integer) As Integer

        GetTemplate = -1

        Try

            Using objDBCN As New SqlClient.SqlConnection(strDBConnection)

                objDBCN.Open()

                Dim selectSQL As String = "select "
                selectSQL &= "NVTemplate.ID TemplateID "
                selectSQL &= "from NVTemplate "
                selectSQL &= "inner join NVRoom "
                selectSQL &= "on NVRoom.NVTemplateID = NVTemplate.ID "
                selectSQL &= "where NVRoom.ID = @RoomID "

                ' read the room template
                Using commandNVInfo As New SqlClient.SqlCommand(selectSQL, objDBCN)

                    commandNVInfo.Parameters.Add(New SqlClient.SqlParameter("@RoomID", SqlDbType.Int)).Value = intRoomID

                    Using readerNVInfo As SqlClient.SqlDataReader = commandNVInfo.ExecuteReader()
                        If readerNVInfo.Read() Then

                            Return CType(readerNVInfo("TemplateID"), Integer)

                        Else

                            Return -1

                        End If

                    End Using

                End Using

            End Using

        Catch ex As Exception

            Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")

        End Try

    End Function

    Private Sub FillPublicFields()

        Text1 = Text

    End Sub

    ''' <summary>
    ''' Fills a display text pattern from the form's fields. Every "#" is removed first,
    ''' "&lt;br&gt;" becomes a line feed, and then each placeholder is replaced literally and
    ''' case-sensitively. With strRoomName "Hall A", datFromTime 09:00 and datToTime 10:00,
    ''' "{RoomName}&lt;br&gt;{TimeFrom}-{TimeTo}" becomes "Hall A", a line feed, and "09:00-10:00".
    ''' Times and dates come from the fields, not from the pickers.
    ''' </summary>
    Private Function FormatFormula(ByVal FormulaString As String) As String

        Dim sFormulated As String

        sFormulated = FormulaString.Replace("#", "")
        sFormulated = sFormulated.Replace("<br>", vbLf)

        sFormulated = sFormulated.Replace("{RoomName}", strRoomName)
        ' "{$Today}" is not a substring of "{$Today(long)}", because the closing brace differs, so
        ' replacing the short form first leaves the long form intact.
        sFormulated = sFormulated.Replace("{$Today}", datFromDate.ToShortDateString)
        sFormulated = sFormulated.Replace("{$Today(long)}", datFromDate.ToLongDateString)
        sFormulated = sFormulated.Replace("{TimeFrom}", datFromTime.ToString("HH:mm"))
        sFormulated = sFormulated.Replace("{TimeTo}", datToTime.ToString("HH:mm"))
        sFormulated = sFormulated.Replace("{DateFrom}", datFromDate.ToShortDateString)
        sFormulated = sFormulated.Replace("{DateTo}", datToDate.ToShortDateString)
        sFormulated = sFormulated.Replace("{Text1}", Text1)
        sFormulated = sFormulated.Replace("{Text2}", Text2)
        sFormulated = sFormulated.Replace("{Text3}", Text3)
        sFormulated = sFormulated.Replace("{Text4}", Text4)
        sFormulated = sFormulated.Replace("{Text5}", Text5)
        sFormulated = sFormulated.Replace("{Randomtext}", RandomText)
        sFormulated = sFormulated.Replace("{Attendees}", Attendees)

        Return sFormulated

    End Function

#End Region

#Region "Remove Images"

    ''' <summary>
    ''' Sets the stored room logo of row intInfoID to NULL straight away, without waiting for Save;
    ''' the remove button calls it outside add mode.
    ''' </summary>
    Private Sub RemoveRoomLogo()

        Try
            Dim strUpdate As String
            Using objDBCN As New SqlClient.SqlConnection(strDBConnection)
                objDBCN.Open()
                strUpdate = "UPDATE NVInfoBoard SET Icon = null where NVInfoBoard.ID = @InfoID"
                Using updateCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strUpdate, objDBCN)
                    updateCommand.Parameters.Add(New SqlClient.SqlParameter("@InfoID", SqlDbType.Int)).Value = intInfoID
                    ' execute the update
                    updateCommand.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        End Try

    End Sub

    ''' <summary>
    ''' Same immediate NULL update as RemoveRoomLogo, applied to the public display logo column
    ''' PDIcon.
    ''' </summary>
    Private Sub RemovePDLogo()

        Try
            Dim strUpdate As String
            Using objDBCN As New SqlClient.SqlConnection(strDBConnection)
                objDBCN.Open()
                strUpdate = "UPDATE NVInfoBoard SET PDIcon = null where NVInfoBoard.ID = @InfoID"
                Using updateCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strUpdate, objDBCN)
                    updateCommand.Parameters.Add(New SqlClient.SqlParameter("@InfoID", SqlDbType.Int)).Value = intInfoID
                    ' execute the update
                    updateCommand.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        End Try

    End Sub

#End Region

#Region "Handle Events"

    ''' <summary>
    ''' The steps run in order: validate, write the row, flag the rooms as Changed, then reload the
    ''' day's event list. The Finally block runs on every exit after validation, including the early
    ''' Return False paths, so the buttons are always re-enabled. Mode becomes "edit" only once the
    ''' event is stored, so a failed insert is tried again as an insert.
    ''' </summary>
    Private Function SaveEvent() As Boolean

        SaveEvent = False

        Dim anEvent As New talvaTix.viewMAXEvent.EventItem
        Dim frmPleaseWait As New frmPleaseWait

        ' disable button panel to prevent double click
        panButtons.Enabled = False
        panButtons.Cursor = Cursors.WaitCursor


        If Not ValidateForm() Then
            frmPleaseWait.Close()
            panButtons.Enabled = True
            panButtons.Cursor = Cursors.Default
            Me.Show()
            Return False
        End If

        Try
            Dim strUpdate As String

            frmPleaseWait.Show("Saving Schedule")

            Using objDBCN As New SqlClient.SqlConnection(strDBConnection)

                objDBCN.Open()

                With anEvent
                    .RoomName = strRoomName
                    .RoomText = strRoomText
                    .DisplayText1 = txtRDText1.Text
                    .DisplayText2 = txtRDText2.Text
                    .DisplayText3 = txtRDText3.Text
                    .DateTimeFrom = CDate(dtpEventDateFrom.Text & " " & cdeEventTimeFrom.Text)
                    .DateTimeTo = CDate(dtpEventDateTo.Text & " " & cdeEventTimeTo.Text)
                End With

                ' A copy is stored exactly like a new event, since intInfoID no longer points at
                ' the source row.
                If (Mode = "add") Or (Mode = "copy") Then

                    ' When the insert fails, no room is flagged and nothing else is written.
                    If Not AddInfoBoard() Then
                        panButtons.Enabled = True
                        panButtons.Cursor = Cursors.Default
                        Return False
                    End If

                Else
                    ' Moving an event to another room flags the room it left, in addition to the
                    ' current room flagged after this branch.
                    If intRoomID <> intOldRoomID Then
                        strUpdate = "update "
                        strUpdate &= "NVRoom "
                        strUpdate &= "set Changed = 1  "
                        strUpdate &= "where ID = @RoomID "
                        Using updateCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strUpdate, objDBCN)
                            updateCommand.Parameters.Add(New SqlClient.SqlParameter("@RoomID", SqlDbType.Int)).Value = intOldRoomID
                            ' execute the update
                            updateCommand.ExecuteNonQuery()
                        End Using
                    End If

                    If Not ModInfoBoard() Then
                        panButtons.Enabled = True
                        panButtons.Cursor = Cursors.Default
                        Return False
                    End If
                End If

                ' The current room is flagged after either an insert or an update, so every
                ' successful save marks the event's room as Changed.
                strUpdate = "update "
                strUpdate &= "NVRoom set "
                strUpdate &= "Changed = 1 "
                strUpdate &= "where ID = @RoomID "
                Using updateCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strUpdate, objDBCN)
                    updateCommand.Parameters.Add(New SqlClient.SqlParameter("@RoomID", SqlDbType.Int)).Value = intRoomID
                    ' execute the update
                    updateCommand.ExecuteNonQuery()
                End Using

            End Using

            ' SetPDUdateFlag is called with the module, the connection and 0, and
            ' frmEventOverview.UpdateComplete is cleared. Both happen only when every database
            ' step above succeeded, because a failure returns or jumps to the catch first.
            talvaTix.viewMAXEvent.EventDBTask.SetPDUdateFlag(strModule, strDBConnection, 0)

            frmEventOverview.UpdateComplete = False

            ' Rebuilding the list makes a newly inserted event appear, and because intInfoID now
            ' holds its new ID, the list re-selects it.
            FillDailyEventsCombo()

            Mode = "edit"
            Return True

        Catch ex As Exception

            Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")

        Finally

            frmPleaseWait.Close()
            panButtons.Enabled = True
            panButtons.Cursor = Cursors.Default
            Me.Show()

        End Try

        Return False

    End Function

    ''' <summary>
    ''' Inserts a row built from the controls and stores its identity in intInfoID. Window times are
    ''' absolute: Datetime_From is start minus PreStart and Datetime_to is end plus PostEnd, and the
    ''' public pair is built the same way. With start 10:00, end 11:00, PreStart 15 and PostEnd 30
    ''' the row gets 09:45 and 11:30. Status is "N" and FTPDateTime equals Datetime_From. After an
    ''' exception the function returns its default value, False.
    ''' </summary>
    Private Function AddInfoBoard() As Boolean

        Try
            Dim imageArray() As Byte = Nothing
            Dim PDimageArray() As Byte = Nothing
            Using objDBCN As New SqlClient.SqlConnection(strDBConnection)

                objDBCN.Open()

                Dim strInsert As String
                strInsert = "insert "
                strInsert &= "NVInfoBoard ( "
                strInsert &= "EventDtTime_From, EventDtTime_To, Datetime_From, Datetime_to, "
                strInsert &= "PublicDatetime_From, PublicDatetime_to, "
                strInsert &= "NVRoomID, NVTemplateID, Status, FTPDateTime, Description, "
                ' Icon and PDIcon appear in the column list only when a preview image exists;
                ' otherwise their null parameters are still added but the statement never refers
                ' to them.
                If picRoomLogoPreview.Image IsNot Nothing Then strInsert &= "Icon, "
                If picPDLogoPreview.Image IsNot Nothing Then strInsert &= "PDIcon, "
                strInsert &= "RoomDisplayText, RoomDisplayText2, RoomDisplayText3, "
                strInsert &= "BigDisplayText, BigDisplayText2, BigDisplayText3 ) "
                strInsert &= "values ( "
                strInsert &= "@EventDtTime_From, @EventDtTime_To, @Datetime_From, @Datetime_to, "
                strInsert &= "@PublicDatetime_From, @PublicDatetime_to, "
                strInsert &= "@NVRoomID, @NVTemplateID, @Status, @FTPDateTime, @Description, "
                If picRoomLogoPreview.Image IsNot Nothing Then strInsert &= "@Icon, "
                If picPDLogoPreview.Image IsNot Nothing Then strInsert &= "@PDIcon, "
                strInsert &= "@RoomDisplayText, @RoomDisplayText2, @RoomDisplayText3, "
                strInsert &= "@BigDisplayText, @BigDisplayText2, @BigDisplayText3 ); "
                ' The second statement selects the identity just generated on this connection,
                ' which ExecuteScalar reads into intInfoID.
                strInsert &= "select ID from NVInfoBoard where ID = @@IDENTITY"

                Using cmdInsert As SqlClient.SqlCommand = New SqlClient.SqlCommand(strInsert, objDBCN)

                    With cmdInsert
                        .Parameters.Add(New SqlClient.SqlParameter("@EventDtTime_From", SqlDbType.DateTime, 8)).Value = CDate(dtpEventDateFrom.Text & " " & cdeEventTimeFrom.Text)
                        .Parameters.Add(New SqlClient.SqlParameter("@EventDtTime_To", SqlDbType.DateTime, 8)).Value = CDate(dtpEventDateTo.Text & " " & cdeEventTimeTo.Text)
                        .Parameters.Add(New SqlClient.SqlParameter("@Datetime_From", SqlDbType.DateTime, 8)).Value = CDate(dtpEventDateFrom.Text & " " & cdeEventTimeFrom.Text).AddMinutes(-CDbl(cboPreStart.Text))
                        .Parameters.Add(New SqlClient.SqlParameter("@Datetime_to", SqlDbType.DateTime, 8)).Value = CDate(dtpEventDateTo.Text & " " & cdeEventTimeTo.Text).AddMinutes(CDbl(cboPostEnd.Text))
                        .Parameters.Add(New SqlClient.SqlParameter("@PublicDatetime_From", SqlDbType.DateTime, 8)).Value = CDate(dtpEventDateFrom.Text & " " & cdeEventTimeFrom.Text).AddMinutes(-CDbl(cboPublicPreStart.Text))
                        .Parameters.Add(New SqlClient.SqlParameter("@PublicDatetime_to", SqlDbType.DateTime, 8)).Value = CDate(dtpEventDateTo.Text & " " & cdeEventTimeTo.Text).AddMinutes(CDbl(cboPublicPostEnd.Text))
                        ' Room and template IDs come from the selected combo items, so picking
                        ' "--- none ---" stores -1 as NVTemplateID. ValidateForm has already made
                        ' sure a room is selected.
                        .Parameters.Add(New SqlClient.SqlParameter("@NVRoomID", SqlDbType.Int)).Value = CType(cboRoomSelect.Items(cboRoomSelect.SelectedIndex), DisplayItem).ID
                        .Parameters.Add(New SqlClient.SqlParameter("@NVTemplateID", SqlDbType.Int)).Value = CType(cboTemplateSelect.Items(cboTemplateSelect.SelectedIndex), DisplayItem).ID
                        .Parameters.Add(New SqlClient.SqlParameter("@Status", SqlDbType.Char)).Value = "N"
                        .Parameters.Add(New SqlClient.SqlParameter("@FTPDateTime", SqlDbType.DateTime, 8)).Value = CDate(dtpEventDateFrom.Text & " " & cdeEventTimeFrom.Text).AddMinutes(-CDbl(cboPreStart.Text))

                        If picRoomLogoPreview.Image IsNot Nothing Then
                            Using stream As New System.IO.MemoryStream()
                                picRoomLogoPreview.Invalidate()
                                ' Whatever format the image was loaded from, it is re-encoded as
                                ' PNG before it is stored.
                                picRoomLogoPreview.Image.Save(stream, Imaging.ImageFormat.Png)
                                imageArray = stream.ToArray()
                                .Parameters.Add(New SqlClient.SqlParameter("@Icon", SqlDbType.Image, imageArray.Length)).Value = imageArray
                            End Using
                        Else
                            .Parameters.Add(New SqlClient.SqlParameter("@Icon", SqlDbType.Image)).Value = SqlTypes.SqlBinary.Null
                        End If

                        If picPDLogoPreview.Image IsNot Nothing Then
                            Using stream As New System.IO.MemoryStream()
                                picPDLogoPreview.Invalidate()
                                picPDLogoPreview.Image.Save(stream, Imaging.ImageFormat.Png)
                                PDimageArray = stream.ToArray()
                                .Parameters.Add(New SqlClient.SqlParameter("@PDIcon", SqlDbType.Image, PDimageArray.Length)).Value = PDimageArray
                            End Using
                        Else
                            .Parameters.Add(New SqlClient.SqlParameter("@PDIcon", SqlDbType.Image)).Value = SqlTypes.SqlBinary.Null
                        End If

                        .Parameters.Add(New SqlClient.SqlParameter("@RoomDisplayText", SqlDbType.VarChar, 255)).Value = txtRDText1.Text
                        .Parameters.Add(New SqlClient.SqlParameter("@RoomDisplayText2", SqlDbType.VarChar, 255)).Value = txtRDText2.Text
                        .Parameters.Add(New SqlClient.SqlParameter("@RoomDisplayText3", SqlDbType.VarChar, 255)).Value = txtRDText3.Text

                        .Parameters.Add(New SqlClient.SqlParameter("@BigDisplayText", SqlDbType.VarChar, 255)).Value = txtPDText1.Text
                        .Parameters.Add(New SqlClient.SqlParameter("@BigDisplayText2", SqlDbType.VarChar, 255)).Value = txtPDText2.Text
                        .Parameters.Add(New SqlClient.SqlParameter("@BigDisplayText3", SqlDbType.VarChar, 255)).Value = txtPDText3.Text

                        .Parameters.Add(New SqlClient.SqlParameter("@Description", SqlDbType.NText)).Value = TxtBRemark.Text

                    End With

                    ' execute the insert and read the Primary key
                    intInfoID = cmdInsert.ExecuteScalar()

                End Using

            End Using

            Return True

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        End Try

    End Function

    ''' <summary>
    ''' Overwrites every field of row intInfoID from the controls. Unlike the insert, Icon and
    ''' PDIcon are always written, so an empty preview sets the column to NULL. It returns True
    ''' unless the database step throws. The FTPDateTime calculation sits before the Try, so an
    ''' exception there reaches SaveEvent's catch instead.
    ''' </summary>
    Private Function ModInfoBoard() As Boolean

        ModInfoBoard = True

        Dim imageArray() As Byte = Nothing
        Dim PDimageArray() As Byte = Nothing

        ' FTPDateTime depends on the current time. Take an event from 10:00 to 11:00 with PreStart
        ' 15 and PostEnd 30. At 12:00 the window has ended, so it is 11:30. At 10:20 the window
        ' has begun but not ended, so it is now plus two minutes, 10:22. At 08:00 the window has
        ' not begun, so it is 09:45.
        Dim datFTPDateTime As DateTime

        ' The last end of the event facility shall be FTP-ed to the system
        If DateAdd(DateInterval.Minute, CDbl(cboPostEnd.Text), CDate(dtpEventDateTo.Text & " " & cdeEventTimeTo.Text)) < Date.Now Then

            datFTPDateTime = DateAdd(DateInterval.Minute, CDbl(cboPostEnd.Text), CDate(dtpEventDateTo.Text & " " & cdeEventTimeTo.Text))

        Else

            ' The next start of the event facility shall be FTP-ed to the system
            If DateAdd(DateInterval.Minute, -CDbl(cboPreStart.Text), CDate(dtpEventDateFrom.Text & " " & cdeEventTimeFrom.Text)) < Date.Now Then

                datFTPDateTime = Date.Now.AddMinutes(2)

            Else

                datFTPDateTime = DateAdd(DateInterval.Minute, -CDbl(cboPreStart.Text), CDate(dtpEventDateFrom.Text & " " & cdeEventTimeFrom.Text))

            End If

        End If

        Try
            Using objDBCN As New SqlClient.SqlConnection(strDBConnection)

                objDBCN.Open()

                Dim strUpdate As String
                strUpdate = "UPDATE "
                strUpdate &= "NVInfoBoard SET "
                strUpdate &= "EventDtTime_From = @EventDtTime_From, "
                strUpdate &= "EventDtTime_To = @EventDtTime_To, "
                strUpdate &= "Datetime_From = @Datetime_From, "
                strUpdate &= "Datetime_to = @Datetime_to, "
                strUpdate &= "PublicDatetime_From = @PublicDatetime_From, "
                strUpdate &= "PublicDatetime_to = @PublicDatetime_to, "
                strUpdate &= "Status = @Status, "
                strUpdate &= "NVRoomID = @NVRoomID, "
                strUpdate &= "NVTemplateID = @NVTemplateID, "
                strUpdate &= "FTPDateTime = @FTPDateTime, "
                strUpdate &= "Icon = @Icon, "
                strUpdate &= "PDIcon = @PDIcon, "
                strUpdate &= "RoomDisplayText = @RoomDisplayText, "
                strUpdate &= "RoomDisplayText2 = @RoomDisplayText2, "
                strUpdate &= "RoomDisplayText3 = @RoomDisplayText3, "
                strUpdate &= "BigDisplayText = @BigDisplayText, "
                strUpdate &= "BigDisplayText2 = @BigDisplayText2, "
                strUpdate &= "BigDisplayText3 = @BigDisplayText3, "
                strUpdate &= "Description = @Description "
                strUpdate &= "WHERE ID = @InfoID"

                Using cmdUpdate As SqlClient.SqlCommand = New SqlClient.SqlCommand(strUpdate, objDBCN)

                    With cmdUpdate
                        .Parameters.Add(New SqlClient.SqlParameter("@EventDtTime_From", SqlDbType.DateTime, 8)).Value = CDate(dtpEventDateFrom.Text & " " & cdeEventTimeFrom.Text)
                        .Parameters.Add(New SqlClient.SqlParameter("@EventDtTime_To", SqlDbType.DateTime, 8)).Value = CDate(dtpEventDateTo.Text & " " & cdeEventTimeTo.Text)
                        .Parameters.Add(New SqlClient.SqlParameter("@Datetime_From", SqlDbType.DateTime, 8)).Value = CDate(dtpEventDateFrom.Text & " " & cdeEventTimeFrom.Text).AddMinutes(-CDbl(cboPreStart.Text))
                        .Parameters.Add(New SqlClient.SqlParameter("@Datetime_to", SqlDbType.DateTime)).Value = CDate(dtpEventDateTo.Text & " " & cdeEventTimeTo.Text).AddMinutes(CDbl(cboPostEnd.Text))
                        .Parameters.Add(New SqlClient.SqlParameter("@PublicDatetime_From", SqlDbType.DateTime, 8)).Value = CDate(dtpEventDateFrom.Text & " " & cdeEventTimeFrom.Text).AddMinutes(-CDbl(cboPublicPreStart.Text))
                        .Parameters.Add(New SqlClient.SqlParameter("@PublicDatetime_to", SqlDbType.DateTime, 8)).Value = CDate(dtpEventDateTo.Text & " " & cdeEventTimeTo.Text).AddMinutes(CDbl(cboPublicPostEnd.Text))
                        .Parameters.Add(New SqlClient.SqlParameter("@Status", SqlDbType.Char)).Value = "N"
                        .Parameters.Add(New SqlClient.SqlParameter("@NVRoomID", SqlDbType.Int)).Value = CType(cboRoomSelect.Items(cboRoomSelect.SelectedIndex), DisplayItem).ID
                        .Parameters.Add(New SqlClient.SqlParameter("@NVTemplateID", SqlDbType.Int)).Value = CType(cboTemplateSelect.Items(cboTemplateSelect.SelectedIndex), DisplayItem).ID
                        ' The update stores the time chosen above, whereas the insert always
                        ' stores Datetime_From.
                        .Parameters.Add(New SqlClient.SqlParameter("@FTPDateTime", SqlDbType.DateTime, 8)).Value = datFTPDateTime

                        If picRoomLogoPreview.Image IsNot Nothing Then
                            Using stream As New System.IO.MemoryStream()
                                picRoomLogoPreview.Invalidate()
                                picRoomLogoPreview.Image.Save(stream, Imaging.ImageFormat.Png)
                                imageArray = stream.ToArray()
                                .Parameters.Add(New SqlClient.SqlParameter("@Icon", SqlDbType.Image, imageArray.Length)).Value = imageArray
                            End Using
                        Else
                            .Parameters.Add(New SqlClient.SqlParameter("@Icon", SqlDbType.Image)).Value = SqlTypes.SqlBinary.Null
                        End If

                        If picPDLogoPreview.Image IsNot Nothing Then
                            Using stream As New System.IO.MemoryStream()
                                picPDLogoPreview.Invalidate()
                                picPDLogoPreview.Image.Save(stream, Imaging.ImageFormat.Png)
                                PDimageArray = stream.ToArray()
                                .Parameters.Add(New SqlClient.SqlParameter("@PDIcon", SqlDbType.Image, PDimageArray.Length)).Value = PDimageArray
                            End Using
                        Else
                            .Parameters.Add(New SqlClient.SqlParameter("@PDIcon", SqlDbType.Image)).Value = SqlTypes.SqlBinary.Null
                        End If

                        .Parameters.Add(New SqlClient.SqlParameter("@RoomDisplayText", SqlDbType.NVarChar, 255)).Value = txtRDText1.Text
                        .Parameters.Add(New SqlClient.SqlParameter("@RoomDisplayText2", SqlDbType.NVarChar, 255)).Value = txtRDText2.Text
                        .Parameters.Add(New SqlClient.SqlParameter("@RoomDisplayText3", SqlDbType.NVarChar, 255)).Value = txtRDText3.Text

                        .Parameters.Add(New SqlClient.SqlParameter("@BigDisplayText", SqlDbType.NVarChar, 255)).Value = txtPDText1.Text
                        .Parameters.Add(New SqlClient.SqlParameter("@BigDisplayText2", SqlDbType.NVarChar, 255)).Value = txtPDText2.Text
                        .Parameters.Add(New SqlClient.SqlParameter("@BigDisplayText3", SqlDbType.NVarChar, 255)).Value = txtPDText3.Text

                        .Parameters.Add(New SqlClient.SqlParameter("@Description", SqlDbType.NText)).Value = TxtBRemark.Text

                        .Parameters.Add(New SqlClient.SqlParameter("@InfoID", SqlDbType.Int)).Value = intInfoID

                    End With

                    ' execute the update
                    cmdUpdate.ExecuteNonQuery()

                End Using

            End Using

        Catch ex As Exception

            ' A False result makes SaveEvent return before flagging any room.
            ModInfoBoard = False

            Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")

        End Try

    End Function

#End Region

#Region "Validate Form"

    ''' <summary>
    ''' Checks run in order: numeric room offsets, end not before start, a room chosen, then
    ''' overlap. The first check that fails shows its message and returns False. Only cboPreStart
    ''' and cboPostEnd are tested for numbers here.
    ''' </summary>
    Private Function ValidateForm() As Boolean

        Try

            If Not IsNumeric(cboPreStart.Text) Or Not IsNumeric(cboPostEnd.Text) Then
                MsgBox("Please enter a valid numeric value", vbExclamation, Text)
                Return False
            End If
            ' Equal start and end pass; only an end strictly before the start is rejected.
            If CDate(dtpEventDateTo.Text & " " & cdeEventTimeTo.Text) < CDate(dtpEventDateFrom.Text & " " & cdeEventTimeFrom.Text) Then
                MsgBox("End date before start date", vbExclamation, Text)
                Return False
            End If

            If cboRoomSelect.SelectedIndex = -1 Then
                MsgBox("No room has been selected", vbExclamation, Text)
                Return False
            End If

            ' When frmMain.bolShowNextEvent is set, overlapping events are allowed and no overlap
            ' query runs.
            If Not frmMain.bolShowNextEvent Then
                If CheckOverlapping() Then
                    MsgBox("Overlapping events", vbExclamation, Text)
                    Return False
                End If
            End If

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Returns True when another stored event in the same room overlaps this one's window, ignoring
    ''' this event's own row. Rooms are checked only when MultiOccupancy is 0 or NULL. The result
    ''' starts as True, so a query failure, which is only logged through frmMain.LogMessage, also
    ''' counts as an overlap.
    ''' </summary>
    Private Function CheckOverlapping() As Boolean

        CheckOverlapping = True

        Try
            ' If Extra Prestart/Postend Time is available it is needed to change the sql statement or the time handling
            Dim dtFrom As String = Format(CDate(dtpEventDateFrom.Text & " " & cdeEventTimeFrom.Text).AddMinutes(-CDbl(cboPreStart.Text) + 1), "yyyy-MM-dd HH:mm:ss")
            Dim dtTo As String = Format(CDate(dtpEventDateTo.Text & " " & cdeEventTimeTo.Text).AddMinutes(CDbl(cboPostEnd.Text) - 1), "yyyy-MM-dd HH:mm:ss")
            Dim selectSQL As String

            Using objDBCN As New SqlClient.SqlConnection(strDBConnection)

                objDBCN.Open()

                selectSQL = "select "
                selectSQL &= "NVInfoBoard.ID "
                selectSQL &= "from NVInfoBoard, NVRoom "
                selectSQL &= "where NVInfoBoard.NVRoomID = NVRoom.ID "
                selectSQL &= "and NVInfoBoard.ID <> @InfoID "
                selectSQL &= "and NVRoom.ID = @RoomID "
                selectSQL &= "and (MultiOccupancy = 0 "
                selectSQL &= "or MultiOccupancy is null) "
                ' Times are compared as "yyyy-MM-dd HH:mm:ss" strings against CONVERT style 120,
                ' which has the same fixed-width layout, so text order equals time order. A row
                ' matches when the new start lies inside its window, when the new end does, or
                ' when the new window encloses it.
                selectSQL &= "and (("
                selectSQL &= "@DateFrom "
                selectSQL &= "between CONVERT(varchar, NVInfoBoard.Datetime_From, 120) "
                selectSQL &= "and CONVERT(varchar, NVInfoBoard.Datetime_To, 120) "
                selectSQL &= "or "
                selectSQL &= "@DateTo "
                selectSQL &= "between CONVERT(varchar, NVInfoBoard.Datetime_From, 120) "
                selectSQL &= "and CONVERT(varchar, NVInfoBoard.Datetime_To, 120) "
                selectSQL &= "or "
                selectSQL &= "@DateFrom < CONVERT(varchar, NVInfoBoard.Datetime_From, 120) "
                selectSQL &= "and @DateTo > CONVERT(varchar, NVInfoBoard.Datetime_To, 120))) "

                Using objCmd As New SqlClient.SqlCommand(selectSQL, objDBCN)
                    ' For a new event intInfoID is still 0, and for a copy it is -1.
                    objCmd.Parameters.Add(New SqlClient.SqlParameter("@InfoID", SqlDbType.Int)).Value = intInfoID
                    objCmd.Parameters.Add(New SqlClient.SqlParameter("@RoomID", SqlDbType.Int)).Value = intRoomID
                    objCmd.Parameters.Add(New SqlClient.SqlParameter("@DateFrom", SqlDbType.VarChar, 19)).Value = dtFrom
                    objCmd.Parameters.Add(New SqlClient.SqlParameter("@DateTo", SqlDbType.VarChar, 19)).Value = dtTo

                    Using objMyReader As SqlClient.SqlDataReader = objCmd.ExecuteReader

                        ' Only an empty result clears the overlap flag.
                        If Not objMyReader.Read Then
                            CheckOverlapping = False
                        End If

                    End Using

                End Using

            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)
        End Try

    End Function

#End Region

#Region "Button handling"

    ''' <summary>
    ''' Puts a chosen image into the room logo preview; nothing is stored until Save. A failure is
    ''' written to the console only, and the preview keeps its earlier image.
    ''' </summary>
    Private Sub btnRoomLogoSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRoomLogoSelect.Click

        Try
            With OpenFileDialog1
                .RestoreDirectory = False
                .Filter = "Image Files (*.bmp;*.jpg;*.gif;*.png)|*.bmp;*.jpg;*.gif;*.png"
                .FilterIndex = 1
            End With

            If OpenFileDialog1.ShowDialog = DialogResult.OK Then
                ' load the selected image
                picRoomLogoPreview.Image = Image.FromFile(OpenFileDialog1.FileName)
            End If
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Outside add mode the stored logo is cleared at once, so closing the form without saving
    ''' still leaves it removed in the database.
    ''' </summary>
    Private Sub btnRoomLogoRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRoomLogoRemove.Click
        picRoomLogoPreview.Image = Nothing
        If Mode <> "add" Then
            RemoveRoomLogo()
        End If
    End Sub

    Private Sub btnRoomLogoCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRoomLogoCopy.Click
        ' After this both previews refer to the same Image object.
        picPDLogoPreview.Image = picRoomLogoPreview.Image
    End Sub

    Private Sub btnPDLogoSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPDLogoSelect.Click

        Try

            With OpenFileDialog1
                .RestoreDirectory = False
                .Filter = "Image Files (*.bmp;*.jpg;*.gif;*.png)|*.bmp;*.jpg;*.gif;*.png"
                .FilterIndex = 1
            End With

            If OpenFileDialog1.ShowDialog = DialogResult.OK Then

                ' load the selected image
                picPDLogoPreview.Image = Image.FromFile(OpenFileDialog1.FileName)

            End If

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
        End Try

    End Sub

    Private Sub btnPDLogoRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPDLogoRemove.Click
        picPDLogoPreview.Image = Nothing
        If Mode <> "add" Then
            RemovePDLogo()
        End If
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' The result is ignored, so the form stays open whether or not the save worked.
        Call SaveEvent()
    End Sub

    Private Sub btnSaveClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveClose.Click
        ' The form closes only when SaveEvent returns True, so a validation or database failure
        ' keeps the user's input on screen.
        If SaveEvent() Then Me.Close()
    End Sub

    ''' <summary>
    ''' After confirmation, deletes row intInfoID through DeleteEvent, calls SetPDUdateFlag as
    ''' SaveEvent does, and closes.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        If MsgBox("Do you really want to delete the selected event?", MsgBoxStyle.OkCancel, "Delete Event") = MsgBoxResult.Ok Then
            talvaTix.viewMAXEvent.EventDBTask.DeleteEvent(strModule, strDBConnection, intInfoID)
            talvaTix.viewMAXEvent.EventDBTask.SetPDUdateFlag(strModule, strDBConnection, 0)
            Close()
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Close()
    End Sub

#End Region

#Region "Change of choice"

    ''' <summary>
    ''' Reads the room ID and its default template (the item's Parameter) from the selected item. A
    ''' room without a template disables the room display group and selects "--- none ---".
    ''' Otherwise the default template is selected, which fires the template handler and ticks
    ''' chkDefaultTemplate.
    ''' </summary>
    Private Sub cboRoomSelect_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboRoomSelect.SelectedIndexChanged

        intRoomID = CType(cboRoomSelect.Items(cboRoomSelect.SelectedIndex), DisplayItem).ID
        intTemplateID = CType(cboRoomSelect.Items(cboRoomSelect.SelectedIndex), DisplayItem).Parameter
        intDefaultTemplateID = intTemplateID

        If intTemplateID = -1 Then

            grpRoomDisplays.Enabled = False
            cboTemplateSelect.SelectedIndex = 0

        Else

            grpRoomDisplays.Enabled = True
            FindItemByID(cboTemplateSelect, intTemplateID)

        End If

    End Sub

    ''' <summary>
    ''' Switching to another event of the same day reloads the whole form for it, dropping unsaved
    ''' edits. InitForm first resets the pickers to the date and time fields, then FillForm
    ''' overwrites them from the chosen row.
    ''' </summary>
    Private Sub cboDailyEvents_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDailyEvents.SelectedIndexChanged
        intInfoID = CType(cboDailyEvents.Items(cboDailyEvents.SelectedIndex), DisplayItem).ID
        InitForm()
        FillForm(intInfoID)
    End Sub


    ''' <summary>
    ''' chkDefaultTemplate ends up ticked exactly when the chosen template equals the room's
    ''' default.
    ''' </summary>
    Private Sub cboTemplateSelect_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTemplateSelect.SelectedIndexChanged

        intTemplateID = CType(cboTemplateSelect.Items(cboTemplateSelect.SelectedIndex), DisplayItem).ID

        If intTemplateID = intDefaultTemplateID Then
            chkDefaultTemplate.Checked = True
        Else
            chkDefaultTemplate.Checked = False
        End If

    End Sub

    ''' <summary>
    ''' Index 0 is the "--- select ---" entry, so only a real customer loads details.
    ''' </summary>
    Private Sub cboCustomers_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCustomers.SelectedIndexChanged
        If cboCustomers.SelectedIndex > 0 Then
            LoadCustomerDetails()
        End If
    End Sub

    ''' <summary>
    ''' This reacts only while the user is in the start time or pre-start minutes field, so values
    ''' set in code by InitForm or FillForm do not trigger a recalculation. The IsNumeric and IsDate
    ''' guards keep CDbl and CDate from throwing. Both pre-start times are recomputed: start 10:00
    ''' with PublicPreStart 30 gives a public pre-start of 09:30.
    ''' </summary>
    Private Sub cdeEventTimeFrom_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cdeEventTimeFrom.TextChanged
        If cboPreStart.Focused Or cdeEventTimeFrom.Focused Then
            If IsNumeric(cboPreStart.Text) AndAlso IsDate(dtpEventDateFrom.Text & " " & cdeEventTimeFrom.Text) Then
                cdePreStart.Value = DateAdd(DateInterval.Minute, -CDbl(cboPreStart.Text), CDate(dtpEventDateFrom.Text & " " & cdeEventTimeFrom.Text))
            End If
            If IsNumeric(cboPublicPreStart.Text) AndAlso IsDate(dtpEventDateFrom.Text & " " & cdeEventTimeFrom.Text) Then
                cdePublicPreStart.Value = DateAdd(DateInterval.Minute, -CDbl(cboPublicPreStart.Text), CDate(dtpEventDateFrom.Text & " " & cdeEventTimeFrom.Text))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Changing the room minute count recomputes only the room pre-start time; the public one has
    ''' its own handler.
    ''' </summary>
    Private Sub cboPreStart_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboPreStart.TextChanged
        If cboPreStart.Focused Or cdeEventTimeFrom.Focused Then
            If IsNumeric(cboPreStart.Text) AndAlso IsDate(dtpEventDateFrom.Text & " " & cdeEventTimeFrom.Text) Then
                cdePreStart.Value = DateAdd(DateInterval.Minute, -CDbl(cboPreStart.Text), CDate(dtpEventDateFrom.Text & " " & cdeEventTimeFrom.Text))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike the room handler, this one reacts only while its own combo has focus.
    ''' </summary>
    Private Sub cboPublicPreStart_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboPublicPreStart.TextChanged
        If cboPublicPreStart.Focused Then
            If IsNumeric(cboPublicPreStart.Text) AndAlso IsDate(dtpEventDateFrom.Text & " " & cdeEventTimeFrom.Text) Then
                cdePublicPreStart.Value = DateAdd(DateInterval.Minute, -CDbl(cboPublicPreStart.Text), CDate(dtpEventDateFrom.Text & " " & cdeEventTimeFrom.Text))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Works in reverse: typing a pre-start time sets the minute count to the start minus that
    ''' time, both taken on the start date. 09:30 against a 10:00 start gives 30. 10:15 gives -15,
    ''' so the count is set to 0 and the time is reset to the start. A pre-start on the previous
    ''' evening cannot be entered, since 23:50 against 00:10 also comes out negative.
    ''' </summary>
    Private Sub cdePreStart_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cdePreStart.TextChanged
        If cdePreStart.Focused Then
            If IsDate(dtpEventDateFrom.Text & " " & cdePreStart.Text) Then
                If DateDiff(DateInterval.Minute, CDate(dtpEventDateFrom.Text & " " & cdePreStart.Text), CDate(dtpEventDateFrom.Text & " " & cdeEventTimeFrom.Text)) >= 0 Then
                    cboPreStart.Text = DateDiff(DateInterval.Minute, CDate(dtpEventDateFrom.Text & " " & cdePreStart.Text), CDate(dtpEventDateFrom.Text & " " & cdeEventTimeFrom.Text)).ToString
                Else
                    cboPreStart.Text = "0"
                    cdePreStart.Value = cdeEventTimeFrom.Value
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same reverse calculation for the public display, but the result is not clamped: 10:15
    ''' against a 10:00 start writes -15.
    ''' </summary>
    Private Sub cdePublicPreStart_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cdePublicPreStart.TextChanged
        If cdePublicPreStart.Focused Then
            If IsDate(dtpEventDateFrom.Text & " " & cdePublicPreStart.Text) Then
                cboPublicPreStart.Text = DateDiff(DateInterval.Minute, CDate(dtpEventDateFrom.Text & " " & cdePublicPreStart.Text), CDate(dtpEventDateFrom.Text & " " & cdeEventTimeFrom.Text)).ToString
            End If
        End If
    End Sub

#End Region

#Region "Load Customer Details"

    ''' <summary>
    ''' Copies the chosen customer into the form. Room text 1 gets the customer name and public text
    ''' 1 its PublicDisplay text. The large image becomes the room logo and the small one the public
    ''' display logo. Nothing is stored until Save.
    ''' </summary>
    Private Sub LoadCustomerDetails()

        Try

            txtRDText1.Text = cboCustomers.Text

            Using objDBCN As New SqlClient.SqlConnection(strDBConnection)

                objDBCN.Open()

                Dim selectSQL As String = "select "
                selectSQL &= "ID, Name, PublicDisplay, Image_large, Image_small "
                selectSQL &= "from NVCustomers "
                selectSQL &= "where ID = @CustomerID"

                Using custCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(selectSQL, objDBCN)

                    custCommand.Parameters.Add(New SqlClient.SqlParameter("@CustomerID", SqlDbType.Int)).Value = CType(cboCustomers.Items(cboCustomers.SelectedIndex), DisplayItem).ID

                    Using custReader As SqlClient.SqlDataReader = custCommand.ExecuteReader

                        If custReader.Read Then

                            ' get the public display text and the logos
                            txtPDText1.Text = custReader("PublicDisplay").ToString
                            ' Both previews are cleared before loading, so a customer without an
                            ' image leaves that preview empty instead of keeping the previous
                            ' logo.
                            picRoomLogoPreview.Image = Nothing
                            If Not IsDBNull(custReader("image_large")) Then

                                Dim MyData() As Byte = CType(custReader("image_large"), Byte())
                                Using mstream As New System.IO.MemoryStream(MyData)
                                    picRoomLogoPreview.Image = New Bitmap(Image.FromStream(mstream))
                                    picRoomLogoPreview.Invalidate()
                                End Using

                            End If
                            picPDLogoPreview.Image = Nothing
                            If Not IsDBNull(custReader("image_small")) Then

                                Dim MyData2() As Byte = CType(custReader("image_small"), Byte())
                                Using mstream As New System.IO.MemoryStream(MyData2)
                                    picPDLogoPreview.Image = New Bitmap(Image.FromStream(mstream))
                                    picPDLogoPreview.Invalidate()
                                End Using

                            End If

                        End If

                    End Using

                End Using

            End Using

        Catch ex As Exception

            Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")

        End Try

    End Sub

    ''' <summary>
    ''' On leaving a room text box, its text is copied to the matching public box only if that box
    ''' is empty, so typed public text is kept. The copy buttons below overwrite it unconditionally.
    ''' </summary>
    Private Sub txtRDText1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRDText1.LostFocus
        If txtPDText1.Text = "" Then
            txtPDText1.Text = txtRDText1.Text
        End If
    End Sub

    Private Sub txtRDText2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRDText2.LostFocus
        If txtPDText2.Text = "" Then
            txtPDText2.Text = txtRDText2.Text
        End If
    End Sub

    Private Sub txtRDText3_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRDText3.LostFocus
        If txtPDText3.Text = "" Then
            txtPDText3.Text = txtRDText3.Text
        End If
    End Sub

    Private Sub btnCopyText1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCopyText1.Click
        txtPDText1.Text = txtRDText1.Text
    End Sub

    Private Sub btnCopyText2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCopyText2.Click
        txtPDText2.Text = txtRDText2.Text
    End Sub

    Private Sub btnCopyText3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCopyText3.Click
        txtPDText3.Text = txtRDText3.Text
    End Sub

#End Region

    ''' <summary>
    ''' Ticking the box restores the room's default template and disables the box, so it cannot be
    ''' unticked directly. Choosing any other template unticks it through the template handler,
    ''' which enables it again.
    ''' </summary>
    Private Sub chkDefaultTemplate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDefaultTemplate.CheckedChanged
        If chkDefaultTemplate.Checked Then
            chkDefaultTemplate.Enabled = False
            If intTemplateID <> intDefaultTemplateID Then
                FindItemByID(cboTemplateSelect, intDefaultTemplateID)
            End If
        Else
            chkDefaultTemplate.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' While event preview is ticked, the current-day timing panel cannot be edited.
    ''' </summary>
    Private Sub chkEventPreview_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEventPreview.CheckedChanged
        If chkEventPreview.Checked Then
            panPDCurrentDayTiming.Enabled = False
        Else
            panPDCurrentDayTiming.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' The end date follows the start date only while the two were equal. With both on a Monday,
    ''' moving the start to Tuesday moves the end too, but an end already on Wednesday stays. The
    ''' comparison uses the full picker values, time of day included.
    ''' </summary>
    Private Sub dtpEventDateFrom_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpEventDateFrom.ValueChanged
        If datOldEventDateFrom = dtpEventDateTo.Value Then
            dtpEventDateTo.Value = dtpEventDateFrom.Value
        End If
        datOldEventDateFrom = dtpEventDateFrom.Value
    End Sub

End Class
