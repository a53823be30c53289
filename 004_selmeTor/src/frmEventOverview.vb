' Shows one day of info-board events as a grid with one row per room and one column per half hour,
' and lets the user add, edit, copy and delete events and rebuild the displays. FillGrid drives
' every rebuild. LoadGridHeader and LoadFlex write the header cells, whose UserData holds times on
' the selected date. DrawRow adds one row per visible room, with the room ID in column 0. Each
' event covering the date is then painted into the slots it fully covers, with its ID stored in
' UserData. Selection and click handlers read those UserData values to show a preview, enable copy
' and delete, and open the detail forms. The shared mUpdateComplete flag records whether the
' displays are current: a delete clears it and turns the commit button red, BuildDisplays sets it
' again, and closing the form with auto-update on rebuilds the displays if the flag is still
' clear.
Imports C1.Win.C1FlexGrid
Imports System.IO
Imports System.Data.SqlClient

Public Class frmEventOverview
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Makes the first two grid rows fixed (the time header and a 2-pixel spacer row) and makes
    ''' column 0 fixed to hold the room names. Merging is restricted to columns, so equal adjacent
    ''' cells merge only within a row where merging is switched on.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        GridActivity.Rows.Fixed = 2
        GridActivity.Cols.Fixed = 1
        GridActivity.Styles.Normal.Border.Color = Color.Red
        GridActivity.Styles.Normal.Border.Width = 2
        GridActivity.Styles.Normal.TextAlign = TextAlignEnum.CenterCenter
        GridActivity.AllowMerging = AllowMergingEnum.RestrictCols

    End Sub

    ''' <summary>
    ''' Shared by all instances through UpdateComplete. True means the built displays match the
    ''' stored events.
    ''' </summary>
    Private Shared mUpdateComplete As Boolean
    ''' <summary>
    ''' Starts True so that the first activation runs the one-time grid sizing in the Activated
    ''' handler.
    ''' </summary>
    Private bolChanged As Boolean = True
    Private bolAutoBD As Boolean
    ''' <summary>
    ''' Set by ReadConfig and passed unchanged to the event detail form.
    ''' </summary>
    Private bolIncludeAllRoom As Boolean
    ''' <summary>
    ''' Holds the selected event's ID, or -1 when the selected cell has no event. It is only written
    ''' here, in the SelChange handler.
    ''' </summary>
    Private intInfoBoardID As Integer = -1
    ''' <summary>
    ''' Number of days ahead that BuildDisplays asks the public, group and cluster displays to
    ''' cover.
    ''' </summary>
    Private intDaysInAdvance As Integer = 5
    Private intGridWidth As Integer
    ''' <summary>
    ''' Holds "add", "edit" or "copy" for the next detail form. btnCopy sets "copy", and the
    ''' DoubleClick handler resets it to "add" after each dialog.
    ''' </summary>
    Private Mode As String = "add"

    Private strModule As String = frmMain.viewMAXModule
    Private strDBConnection As String = frmMain.strDBConnection

    ''' <summary>
    ''' Lets other code read or set the build state. The Activated handler reapplies it, so a change
    ''' made while this form was inactive shows up on the commit button.
    ''' </summary>
    Public Shared Property UpdateComplete() As Boolean
        Get
            UpdateComplete = mUpdateComplete
        End Get
        Set(ByVal Value As Boolean)
            mUpdateComplete = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting DateSelected raises ValueChanged, which fills the grid. ReadConfig then loads the
    ''' auto-build and all-room flags and the initial button state.
    ''' </summary>
    Private Sub frmEventOverview_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Activity : Load Screen

        DateSelected.Value = Now
        ReadConfig()
        GridActivity.AllowEditing = False
        GridActivity.AllowSorting = AllowSortingEnum.None
        GridActivity.AllowMerging = AllowMergingEnum.RestrictCols
        GridActivity.Dock = DockStyle.Fill
        ' The import button is available only when the main form's interface license flag is set.
        If frmMain.bolLicenseInterface Then
            btnImport.Enabled = True
        Else
            btnImport.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' The first activation fills the grid and sizes the tab control to it. Every activation then
    ''' reapplies the shared build flag and rebuilds the grid again through RefreshScreen.
    ''' </summary>
    Private Sub frmEventOverview_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Activity : Activated Screen

        If bolChanged Then
            bolChanged = False
            FillGrid()
            ' Width is the room column plus 48 slot columns plus a margin. For example, 200 + 48 ×
            ' 10 + 40 = 720 when DrawRow chose a room column 200 wide.
            intGridWidth = (GridActivity.Cols(0).Width + 48 * GridActivity.Cols(1).Width + 40)
            tabRoomGroups.Width = intGridWidth
            tabRoomGroups.MinimumSize = New System.Drawing.Size(intGridWidth, tabRoomGroups.Height)
            tabRoomGroups.Visible = True
            panStatusLEDColor.BackColor = Color.FromKnownColor(KnownColor.Control)

            ' Gives the empty preview box a default 800×600 frame shape until an event is
            ' selected.
            ResizePreviewImage(picPreview, panPreview, 0, 800, 600)
        End If

        EventsUpdated(mUpdateComplete)
        RefreshScreen()

    End Sub

    ''' <summary>
    ''' Rebuilds the whole grid for DateSelected. The header and room rows must exist first, because
    ''' the event loop matches rooms by row caption and times by header UserData.
    ''' </summary>
    Private Sub FillGrid()
        ' Activity : Fill calendar grid with events

        GridActivity.Clear()
        LoadGridHeader()

        DrawRow()

        Dim conn As New SqlConnection
        Dim cmd As SqlCommand = Nothing
        Dim Reader As SqlDataReader = Nothing

        Try

            conn = New SqlConnection(strDBConnection)
            conn.Open()

            ' Create Select String
            Dim strSQL As String
            strSQL = "select "
            strSQL &= "NVInfoBoard.id InfoBoardID, "
            strSQL &= "NVInfoBoard.Datetime_From, NVInfoBoard.Datetime_to, "
            strSQL &= "NVRoom.name roomname, NVInfoBoard.BigDisplayText "
            strSQL &= "from NVInfoBoard, NVRoom "
            strSQL &= "where NVInfoBoard.NVRoomID = NVRoom.id "
            ' Both sides are yyyyMMdd strings (SQL style 112), so a plain string comparison orders
            ' them by date. Any event whose From..To days include the selected day is returned,
            ' including multi-day events.
            strSQL &= "and @SelectedDate "
            strSQL &= "between CONVERT(varchar(8), Datetime_From, 112) "
            strSQL &= "and CONVERT(varchar(8), Datetime_to, 112)"


            cmd = New SqlCommand(strSQL, conn)
            cmd.Parameters.AddWithValue("@SelectedDate", Format(DateSelected.Value, "yyyyMMdd"))
            Reader = cmd.ExecuteReader()

            Dim r As Integer
            Dim c As Integer
            Dim intMod As Integer
            Dim bolCol As Boolean

            While Reader.Read

                bolCol = True
                ' The bound is evaluated once. bolCol is True at that point, so the loop covers
                ' every room row from 2 to the last.
                For r = 2 To GridActivity.Rows.Count - 1 And bolCol
                    ' Events are matched to rows by room name, not by ID. Once an event has filled
                    ' a cell, bolCol turns False and no later row with the same caption is filled.
                    If GridActivity.Rows(r).Caption = Reader("roomname").ToString And bolCol Then
                        GridActivity.Rows(r).AllowMerging = True

                        For c = 1 To GridActivity.Cols.Count - 2
                            ' A slot column c is filled only when the event covers the whole
                            ' interval from header c to header c+1. For example, an event from
                            ' 09:00 to 10:30 fills columns 19, 20 and 21 (09:00, 09:30, 10:00) but
                            ' not column 22, because it ends before 11:00.
                            If CDate(Reader("Datetime_From")) <= GridActivity.GetCellRange(0, c).UserData And CDate(Reader("Datetime_To")) >= GridActivity.GetCellRange(0, c + 1).UserData Then
                                Dim rngCurrFrom As CellRange = GridActivity.GetCellRange(r, c)

                                If (Trim(Reader("BigDisplayText").ToString) = "") Then
                                    GridActivity.Item(r, c) = "No Public Display"
                                Else
                                    GridActivity.Item(r, c) = Reader("BigDisplayText").ToString
                                End If
                                ' The event ID stored here is what the selection, preview,
                                ' double-click and delete handlers read back.
                                rngCurrFrom.UserData = Reader("InfoBoardID").ToString

                                ' Alternating shades by row parity. Room rows start at 2, so the
                                ' first room row is light steel blue.
                                intMod = rngCurrFrom.r1 Mod 2

                                If intMod = 0 Then
                                    rngCurrFrom.StyleNew.BackColor = Color.LightSteelBlue
                                Else
                                    rngCurrFrom.StyleNew.BackColor = Color.SteelBlue
                                End If

                                intMod = 0
                                rngCurrFrom = Nothing
                                ' This does not stop the column loop, so all covered slots in this
                                ' row are still filled. It only blocks further rows.
                                bolCol = False
                            End If
                        Next
                    End If
                Next

            End While
            Reader.Close()
            cmd.Dispose()

        Catch Ex As Exception
            Console.WriteLine(Ex.ToString)
            frmMain.LogMessage("ERROR > " & Ex.ToString)
        Finally
            ' Cleanup Objects
            If Not Reader Is Nothing Then
                If Not Reader.IsClosed Then Reader.Close()
            End If
            If Not cmd Is Nothing Then
                cmd.Dispose()
            End If
            If Not conn Is Nothing Then
                If conn.State <> ConnectionState.Closed Then conn.Close()
                conn.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Reads the first NVConfig row into the form's flags and sets the commit button state. If
    ''' there is no row, the flags keep their defaults. On error the user sees a message box. The
    ''' return value is never set to True.
    ''' </summary>
    Private Function ReadConfig() As Boolean
        ' Activity : Read Config Table
        ' Inputs   : none
        ' Returns  : Boolean for success
        ReadConfig = Nothing

        ' Initialize Database Objects
        Dim conn As New SqlConnection
        Dim cmd As SqlCommand = Nothing
        Dim Reader As SqlDataReader = Nothing

        Try

            conn = New SqlConnection(strDBConnection)
            conn.Open()

            ' Create Select String
            Dim strSQL As String
            strSQL = "select "
            strSQL &= "AutoUpdateBigDisp, BigDisplayUpdated, BigDispAllRoom, "
            strSQL &= "EventDefaultStartTime, EventDefaultEndTime "
            strSQL &= "from NVConfig "

            cmd = New SqlCommand(strSQL, conn)
            Reader = cmd.ExecuteReader()

            If Reader.Read() Then

                ' Any non-zero value turns on the rebuild on close. Null or 0 turns it off.
                If Not IsDBNull(Reader("AutoUpdateBigDisp")) Then
                    If CInt(Reader("AutoUpdateBigDisp")) = 0 Then
                        bolAutoBD = False
                    Else
                        bolAutoBD = True
                    End If
                Else
                    bolAutoBD = False
                End If

                ' The mapping is inverted: 0 or Null sets bolIncludeAllRoom to True, and any other
                ' value sets it to False.
                If Not IsDBNull(Reader("BigDispAllRoom")) Then
                    If CInt(Reader("BigDispAllRoom")) = 0 Then
                        bolIncludeAllRoom = True
                    Else
                        bolIncludeAllRoom = False
                    End If
                Else
                    bolIncludeAllRoom = True
                End If

                ' A stored non-zero value means the displays are already current. Null or 0 marks
                ' them stale and paints the commit button red.
                If Not IsDBNull(Reader("BigDisplayUpdated")) Then
                    If CInt(Reader("BigDisplayUpdated")) = 0 Then
                        EventsUpdated(False)
                    Else
                        EventsUpdated(True)
                    End If
                Else
                    EventsUpdated(False)
                End If

            End If

        Catch Ex As Exception
            MsgBox(Ex.Message, vbOKOnly + vbCritical, "SQL Error")
            Console.WriteLine(Ex.ToString)
        Finally
            ' Cleanup Objects
            If Not Reader Is Nothing Then
                If Not Reader.IsClosed Then Reader.Close()
            End If
            If Not cmd Is Nothing Then
                cmd.Dispose()
            End If
            If Not conn Is Nothing Then
                If conn.State <> ConnectionState.Closed Then conn.Close()
                conn.Dispose()
            End If

        End Try

    End Function

    ''' <summary>
    ''' Builds 49 header labels and times. Each hour label appears twice, so merging in row 0 joins
    ''' the hour's two half-hour columns. Column 49 is labelled "h" with time 23:59 and serves as
    ''' the end bound of the last slot.
    ''' </summary>
    Private Sub LoadGridHeader()
        Dim TextArray(48) As String
        Dim TextArray2(48) As String
        Dim lop As Int16

        For lop = 2 To 48 Step 2
            ' lop/2-1 gives the hour. For lop = 20 that is 9, and padding "00"&9 and taking the
            ' right two characters gives "09".
            TextArray(lop - 2) = Strings.Right("00" & ((lop / 2) - 1), 2)
            TextArray(lop - 1) = Strings.Right("00" & ((lop / 2) - 1), 2)
            TextArray2(lop - 2) = Strings.Right("00" & ((lop / 2) - 1), 2) & ":00"
            ' Even indices get ":00" and odd indices ":30", so index i maps to i×30 minutes. For
            ' example, index 19 gives 09:30.
            TextArray2(lop - 1) = Strings.Right("00" & ((lop / 2) - 1), 2) & ":30"
        Next
        TextArray(48) = "h"
        TextArray2(0) = "00:00"
        TextArray2(48) = "23:59"

        ' All 49 values fit into row 0, because colCount equals the array length.
        LoadFlex(True, 49, TextArray, TextArray2)
    End Sub

    ''' <summary>
    ''' Resets the grid to the two fixed rows and sets the slot columns to 10 pixels. Column 49 gets
    ''' zero width, so it is hidden but its time is still readable. When forUserData is set, data
    ''' goes into the header text and data1 goes into UserData.
    ''' </summary>
    Private Sub LoadFlex(ByVal forUserData As Boolean, ByVal colCount As Integer, ByVal data() As String, ByVal data1() As String)
        Dim i As Integer
        Dim byt As Integer
        Dim current As Integer
        Dim tempDate As Date
        Dim row As Integer

        byt = data.Length

        ' Drops all room rows. DrawRow sets the row count again afterwards.
        GridActivity.Rows.Count = 2 'Set rows to show header and one event row

        GridActivity.Cols(0).Width = 400
        For i = 1 To 48
            GridActivity.Cols(i).Width = 10
        Next
        GridActivity.Cols(49).Width = 0

        GridActivity.Rows(0).Height = 50
        GridActivity.Rows(1).Height = 2

        If forUserData = True Then
            Dim rngFrom As CellRange
            For i = 0 To byt - 1
                ' With colCount 49 and 49 items, row is always 0 and current runs from 0 to 48,
                ' which fills columns 1 to 49.
                row = Math.Floor(i / colCount)
                current = (i Mod colCount)
                GridActivity.Rows(row).AllowMerging = True
                GridActivity.Item(row, current + 1) = data(i)
                rngFrom = GridActivity.GetCellRange(row, current + 1)
                ' Joins the selected date with the "HH:mm" text and converts the string to a Date.
                ' This gives the slot boundaries on the selected day that FillGrid and the
                ' DoubleClick handler compare against.
                tempDate = DateSelected.Value.Date & " " & data1(i)
                rngFrom.UserData = tempDate
            Next
        End If

    End Sub

    ''' <summary>
    ''' Sizes the grid to the visible rooms (hide not 1, or Null). It writes each room name as the
    ''' row caption and each room ID as column 0 UserData, then shades the default working hours.
    ''' </summary>
    Private Sub DrawRow()
        ' Activity : fill grid rooms, set default colors

        Dim conn As New SqlConnection
        Dim cmd As SqlCommand = Nothing
        Dim Reader As SqlDataReader = Nothing

        Try

            conn = New SqlConnection(strDBConnection)
            conn.Open()

            ' Create Select String
            Dim strSQL As String
            strSQL = "select "
            strSQL &= "Count(1) as CountRooms "
            strSQL &= "from NVroom "
            strSQL &= "where (hide <> 1) "
            strSQL &= "or (hide is null) "

            cmd = New SqlCommand(strSQL, conn)
            Reader = cmd.ExecuteReader()

            Reader.Read()
            ' Adds two rows for the header and spacer. Room rows therefore run from index 2 to
            ' Count-1.
            GridActivity.Rows.Count = Reader("CountRooms") + 2 'Set rows to show header and one event row

            Reader.Close()
            cmd.Dispose()

            Dim r As Integer
            Dim c As Integer

            strSQL = "select "
            strSQL &= "ID, Name "
            strSQL &= "from NVroom "
            strSQL &= "where hide <> 1 "
            strSQL &= "or hide is null "
            strSQL &= "order by DispOrder, Name "

            cmd = New SqlCommand(strSQL, conn)
            Reader = cmd.ExecuteReader()

            ' fill room in row
            GridActivity.Rows(0).Caption = "Rooms \ Time"
            ' Rooms are written in DispOrder then Name order, starting below the two fixed rows.
            r = 2
            While Reader.Read
                GridActivity.Rows(r).Caption = Reader("Name").ToString
                Dim rngRow As CellRange = GridActivity.GetCellRange(r, 0)
                rngRow.UserData = Reader("ID").ToString
                r += 1
            End While

            ' Up to 10 rooms (12 rows) get 35-pixel rows. More rooms get 25-pixel rows.
            If GridActivity.Rows.Count <= 12 Then
                For l As Integer = 2 To GridActivity.Rows.Count - 1
                    GridActivity.Rows(l).Height = 35
                Next
            Else
                For l As Integer = 2 To GridActivity.Rows.Count - 1
                    GridActivity.Rows(l).Height = 25
                Next
            End If

            ' Up to 14 rooms keep a 200-pixel name column. More rooms narrow it to 174. This
            ' overrides the 400 set in LoadFlex.
            If GridActivity.Rows.Count <= 16 Then
                GridActivity.Cols(0).Width = 200
            Else
                GridActivity.Cols(0).Width = 174
            End If

            GridActivity.BackColor = Color.FromKnownColor(KnownColor.ControlLight)
            ' Setting grid default colors
            For r = 2 To GridActivity.Rows.Count - 1
                ' Hours are converted to slot columns. For a start of 8.0 and an end of 18.0,
                ' columns 17 (08:00) to 36 (17:30) are shaded lighter than the grid background.
                For c = CInt(frmMain.dblDefaultStartTime * 2) + 1 To frmMain.dblDefaultEndTime * 2 'skip first column event name
                    Dim rngFrom As CellRange = GridActivity.GetCellRange(r, c)
                    rngFrom.StyleNew.BackColor = Color.FromKnownColor(KnownColor.ControlLightLight)
                    rngFrom = Nothing
                Next
            Next

            Reader.Close()
            cmd.Dispose()

        Catch Ex As Exception
            Console.WriteLine(Ex.ToString)
            frmMain.LogMessage("ERROR > " & Ex.ToString)
        Finally
            ' Cleanup Objects
            If Not Reader Is Nothing Then
                If Not Reader.IsClosed Then Reader.Close()
            End If
            If Not cmd Is Nothing Then
                cmd.Dispose()
            End If
            If Not conn Is Nothing Then
                If conn.State <> ConnectionState.Closed Then conn.Close()
                conn.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Clears the preview, the LED colour and the time labels. When the current cell holds an event
    ''' ID, it then loads that event's image and times. Otherwise it resets the preview frame.
    ''' </summary>
    Private Sub GridActivity_AfterRowColChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles GridActivity.AfterRowColChange
        ' Activity : Handle selection changed in Grid

        If GridActivity.Rows.Count > 1 Then
            ' The old image is detached before it is disposed, so the picture box never paints a
            ' disposed image.
            Dim imgOld As Image = picPreview.Image
            picPreview.Image = Nothing
            If Not imgOld Is Nothing Then imgOld.Dispose()
            panStatusLEDColor.BackColor = Color.FromKnownColor(KnownColor.Control)

            labEventTimeFrom.Text = ""
            labEventTimeTo.Text = ""
            labDisplayTimeFrom.Text = ""
            labDisplayTimeTo.Text = ""


            Dim r As CellRange = GridActivity.GetCellRange(GridActivity.Row, GridActivity.Col)

            Dim bolDelOK As Integer
            If (GridActivity.Row > 0 And GridActivity.Col > -1) Then
                bolDelOK = 1
            Else
                bolDelOK = 0
            End If

            ' UserData holds the event ID as a string, which is compared numerically. Empty slots
            ' have no UserData and fail this test.
            If CBool(bolDelOK) And r.UserData > 0 Then
                Dim strSQL As String

                Try

                    Using conn As New SqlConnection(strDBConnection)
                        conn.Open()

                        ' Create Select String
                        strSQL = "select "
                        strSQL &= "NVImages.Image, "
                        strSQL &= "NVInfoBoard.ID, EventDtTime_From, EventDtTime_To, "
                        strSQL &= "NVInfoBoard.DateTime_From DateTime_From, NVInfoBoard.DateTime_To DateTime_To, "
                        strSQL &= "NVRoom.name RoomName, "
                        strSQL &= "Rotate, Res_Horizontal, Res_Vertical, "
                        strSQL &= "StatusLEDColor "
                        strSQL &= "from NVImages "
                        strSQL &= "inner join NVInfoBoard "
                        strSQL &= "on NVImages.NVInfoBoardID = NVInfoBoard.ID "
                        strSQL &= "inner join NVRoom "
                        strSQL &= "on NVInfoBoard.NVRoomID = NVRoom.ID "
                        strSQL &= "inner join NVTerminal "
                        strSQL &= "on NVTerminal.NVRoomID = NVRoom.ID "
                        strSQL &= "inner join NVFTPUpload "
                        strSQL &= "on NVImages.ID = NVFTPUpload.NVImageID "
                        ' The inner joins require a terminal for the room and an upload record for
                        ' the image. Without them no row is returned and the default frame is
                        ' shown.
                        strSQL = strSQL & "where NVInfoBoard.ID = @InfoBoardID"

                        Using cmd As New SqlCommand(strSQL, conn)
                            cmd.Parameters.AddWithValue("@InfoBoardID", r.UserData)

                            Using Reader As SqlDataReader = cmd.ExecuteReader()

                                ' Only the first joined row is used, even if the room has several
                                ' terminals or uploads.
                                If Reader.Read() Then

                                    Dim imageData As Byte() = DirectCast(Reader("Image"), Byte())
                                    ' The stream is not disposed here, because an Image created by
                                    ' FromStream needs its stream to stay open while the image is
                                    ' used.
                                    Dim ms As New MemoryStream(imageData)

                                    ' The stored value is treated as a packed ARGB colour.
                                    panStatusLEDColor.BackColor = Color.FromArgb(CType(Reader("StatusLEDColor"), Long))

                                    PreviewImage(picPreview, panPreview, ms)
                                    ' Sizes the frame from the stored display resolution and
                                    ' applies the stored rotation to the loaded bitmap.
                                    ResizePreviewImage(picPreview, panPreview, Reader("Rotate"), Reader("Res_Horizontal"), Reader("Res_Vertical"))
                                    labEventTimeFrom.Text = Format(Reader("EventDtTime_From"), "dd.MM.yyyy HH:mm")
                                    labEventTimeTo.Text = Format(Reader("EventDtTime_To"), "dd.MM.yyyy HH:mm")
                                    labDisplayTimeFrom.Text = Format(Reader("DateTime_From"), "dd.MM.yyyy HH:mm")
                                    labDisplayTimeTo.Text = Format(Reader("DateTime_To"), "dd.MM.yyyy HH:mm")

                                Else
                                    ResizePreviewImage(picPreview, panPreview, 0, 800, 600)
                                End If

                            End Using

                        End Using

                    End Using
                    btnActivity.Focus()

                Catch e1 As Exception
                    Console.WriteLine(e1.ToString)
                    frmMain.LogMessage("ERROR > " & e1.ToString)
                End Try

            Else
                ResizePreviewImage(picPreview, panPreview, 0, 800, 600)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Fits a box with the resolution's aspect ratio into the panel, minus 10 pixels, and centres
    ''' it. The bitmap is rotated in place, so each call with a non-zero intRotate turns the current
    ''' image again.
    ''' </summary>
    Private Sub ResizePreviewImage(ByVal picImage As PictureBox, ByVal panPanel As Panel, ByVal intRotate As Integer, ByVal intResHorizontal As Integer, ByVal intResVertical As Integer)
        Try
            Dim intAreaWidth As Integer = panPanel.Width - 10
            Dim intAreaHeight As Integer = panPanel.Height - 10

            With picImage
                ' The tighter dimension decides the fit. For a 400×300 area and a 1080×1920
                ' resolution, 300/1920 is less than 400/1080, so height is 300 and width is
                ' Int(1080/6.4) = 168.
                If (intAreaHeight / intResVertical) < (intAreaWidth / intResHorizontal) Then
                    .Height = intAreaHeight
                    .Width = Int(intResHorizontal / (intResVertical / intAreaHeight))
                Else
                    .Width = intAreaWidth
                    .Height = Int(intResVertical / (intResHorizontal / intAreaWidth))
                End If
                ' Centres the box in the full panel, then shifts it 3 pixels up and left.
                .Top = Int(panPanel.Height / 2 - .Height / 2) - 3
                .Left = Int(panPanel.Width / 2 - .Width / 2) - 3
                If Not .Image Is Nothing Then
                    ' 1 rotates the bitmap 270° clockwise, 2 rotates it 180°, and 3 rotates it
                    ' 90°. Any other value leaves it unrotated.
                    Select Case intRotate
                        Case 1
                            .Image.RotateFlip(RotateFlipType.Rotate270FlipNone)
                        Case 2
                            .Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
                        Case 3
                            .Image.RotateFlip(RotateFlipType.Rotate90FlipNone)
                    End Select
                End If

            End With
        Catch Ex As Exception
            Console.WriteLine(Ex.ToString)
            MsgBox(Ex.Message, vbOKOnly + vbCritical, "General Error")
        End Try
    End Sub

    ''' <summary>
    ''' Hides the box while swapping images. The image is stretched to fill the frame that
    ''' ResizePreviewImage sets afterwards.
    ''' </summary>
    Private Sub PreviewImage(ByRef picImage As PictureBox, ByVal panPanel As Panel, ByVal ms As MemoryStream)

        With picImage
            ' Allow Change on Image during Preview and reset image, if changed
            .Visible = False
            .SizeMode = PictureBoxSizeMode.StretchImage
            .Image = System.Drawing.Image.FromStream(ms)
            .BorderStyle = BorderStyle.Fixed3D
            .Visible = True
        End With

    End Sub

    ''' <summary>
    ''' Opens the import dialog modally and brings this form back in front after it closes.
    ''' </summary>
    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        ' Activity : opens import window

        Dim DataImport As New frmDataImport
        DataImport.ShowDialog()
        DataImport.Dispose()
        Me.BringToFront()

    End Sub

    ''' <summary>
    ''' When a row below the header is current, copies the grid's AllowDelete setting into
    ''' AllowAddNew.
    ''' </summary>
    Private Sub GridActivity_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GridActivity.MouseUp

        If (GridActivity.Row > 0 AndAlso GridActivity.Col > -1) Then
            Dim r As CellRange = GridActivity.Selection
            GridActivity.AllowAddNew = GridActivity.AllowDelete
        End If
    End Sub


    ''' <summary>
    ''' Each date change, including those from the arrow buttons, rebuilds the grid for the new day.
    ''' </summary>
    Private Sub DateSelected_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateSelected.ValueChanged
        FillGrid()
    End Sub

    ''' <summary>
    ''' Resets every non-fixed row across the slot columns to white, empty text and UserData 0. The
    ''' hidden column 49 is left as it is.
    ''' </summary>
    Private Sub ClearData()
        ' Activity : cleanup list far deleting

        picPreview.Image = Nothing

        For r As Integer = GridActivity.Rows.Fixed To GridActivity.Rows.Count - 1
            For c As Integer = GridActivity.Cols.Fixed To GridActivity.Cols.Count - 2
                Dim rngCurr As CellRange = GridActivity.GetCellRange(r, c)

                rngCurr.StyleNew.BackColor = Color.White
                GridActivity.Item(r, c) = ""
                rngCurr.UserData = 0
                rngCurr = Nothing
            Next
        Next

    End Sub

    ''' <summary>
    ''' Shows the same Image instance in a separate modal Preview form at its natural size.
    ''' </summary>
    Private Sub picPreview_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles picPreview.DoubleClick
        Dim frmPreview As New Preview
        frmPreview.picPreview.Image = picPreview.Image
        frmPreview.picPreview.SizeMode = PictureBoxSizeMode.AutoSize
        frmPreview.ShowDialog()
        frmPreview.Dispose()
    End Sub

    ''' <summary>
    ''' Shows a wait cursor on the delete button while the grid is rebuilt from the database.
    ''' </summary>
    Private Sub RefreshScreen()

        ' Activity : update entries in Grid and Set Focus
        ' Desp     : Refreshes the status of all text items on screen.

        btnDelete.Cursor = System.Windows.Forms.Cursors.WaitCursor

        FillGrid()

        btnDelete.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    Private Sub btnActivity_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnActivity.Click
        GridActivity_DoubleClick(sender, e)
    End Sub

    ''' <summary>
    ''' Setting Mode before the shared handler makes an existing event open in copy mode instead of
    ''' edit mode.
    ''' </summary>
    Private Sub btnCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopy.Click
        Mode = "copy"
        GridActivity_DoubleClick(sender, e)
    End Sub

    ''' <summary>
    ''' The delete and copy buttons and their context-menu items are enabled only when the selection
    ''' carries an event ID.
    ''' </summary>
    Private Sub GridActivity_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridActivity.SelChange
        Dim r As CellRange = GridActivity.Selection
        If r.UserData > 0 Then
            intInfoBoardID = r.UserData.ToString
            btnCopy.Enabled = True
            btnDelete.Enabled = True
            cmnCopy.Enabled = True
            cmnDelete.Enabled = True
        Else
            intInfoBoardID = -1
            btnCopy.Enabled = False
            btnDelete.Enabled = False
            cmnCopy.Enabled = False
            cmnDelete.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Opens the detail form for the current cell and refreshes after it closes. The form stays
    ''' disabled while the dialog is open.
    ''' </summary>
    Private Sub GridActivity_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridActivity.DoubleClick
        ' Activity : open event screen

        Dim frmEvent As frmEventDetails
        Dim frmRoomLabels As frmRoomLabeler
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Try
            Dim r As CellRange = GridActivity.Selection
            Console.WriteLine(GridActivity.Row & "," & GridActivity.Col)

            ' Columns 2 and up open the event form. Column 1 in a room row opens the room labeler
            ' instead, see below.
            If GridActivity.Row > 0 AndAlso GridActivity.Col > 1 Then
                frmEvent = New frmEventDetails
                ' An existing event is passed by ID together with its row's room ID. A pending
                ' "copy" mode is kept.
                If r.UserData > 0 Then
                    If Mode <> "copy" Then
                        Mode = "edit"
                    End If
                    frmEvent.Mode = Mode
                    frmEvent.IncludeAllRoom = bolIncludeAllRoom
                    frmEvent.intInfoID = r.UserData.ToString

                    frmEvent.intRoomID = GridActivity.GetCellRange(GridActivity.Row, 0).UserData
                Else
                    Mode = "add"
                    frmEvent.Mode = Mode
                    frmEvent.IncludeAllRoom = bolIncludeAllRoom
                    frmEvent.datFromDate = DateSelected.Value
                    frmEvent.datToDate = DateSelected.Value
                    ' A new event starts at the selected slot's header time on the selected date.
                    frmEvent.datFromTime = GridActivity.GetCellRange(0, r.c1).UserData

                    ' The end time is the header time of the column after the last selected slot.
                    ' For example, selecting columns 19 to 21 gives 09:00 to 10:30. Column 49
                    ' already holds the last bound (23:59), so it is used directly.
                    If r.c2 >= 49 Then
                        frmEvent.datToTime = GridActivity.GetCellRange(0, r.c2).UserData
                    Else
                        frmEvent.datToTime = GridActivity.GetCellRange(0, r.c2 + 1).UserData
                    End If


                    frmEvent.intRoomID = GridActivity.GetCellRange(GridActivity.Row, 0).UserData
                End If
                frmEvent.ShowDialog()
                If frmEvent.DialogResult <> DialogResult.Cancel Then RefreshScreen()
                frmEvent.Dispose()

            ElseIf GridActivity.Row > 1 AndAlso GridActivity.Col = 1 Then
                ' Column 1 of a room row opens the room labeler for that room's ID, taken from
                ' column 0 UserData.
                frmRoomLabels = New frmRoomLabeler
                frmRoomLabels.intRoomID = GridActivity.GetCellRange(GridActivity.Row, 0).UserData

                frmRoomLabels.ShowDialog()
                If frmRoomLabels.DialogResult <> DialogResult.Cancel Then RefreshScreen()
                frmRoomLabels.Dispose()

            End If

            ' Resetting Mode here makes a "copy" request apply to one dialog only.
            Mode = "add"
        Catch Ex As Exception
            MsgBox(Ex.Message, vbOKOnly + vbCritical, "General Error")
        End Try
        ' The grid is rebuilt even after a cancel or an error, before the form is re-enabled.
        RefreshScreen()
        Me.Enabled = True
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Deletes the selected event after confirmation. The stored ID comes from the selection's
    ''' UserData.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        ' Activity : delete event and room if event is last event deleted for this room

        Try


            Dim r As CellRange = GridActivity.Selection

            If GridActivity.Row > 0 AndAlso GridActivity.Col > -1 AndAlso r.UserData > 0 Then

                Dim strEventMessage As String
                strEventMessage = "Do you really want to delete the selected event?"

                ' After the delete, the grid is rebuilt and a 0 update flag is written through
                ' SetPDUdateFlag. The displays are then marked stale, so the commit button turns
                ' red until BuildDisplays runs.
                If MsgBox(strEventMessage, vbOKCancel, "Delete Event") = vbOK Then

                    ' Database Commit : delete selected event
                    Call talvaTix.viewMAXEvent.EventDBTask.DeleteEvent(strModule, strDBConnection, r.UserData)

                    ' Screen Update
                    RefreshScreen()

                    ' Database Commit : set private display upadte
                    Call talvaTix.viewMAXEvent.EventDBTask.SetPDUdateFlag(strModule, strDBConnection, 0)

                    ' Screen Update
                    EventsUpdated(False)

                End If

            End If

        Catch Ex As Exception

            Console.WriteLine(Ex.ToString)
            MsgBox(Ex.Message, vbOKOnly + vbCritical, "General Error")

        End Try

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Activity : Close

        Console.WriteLine(Me.Width)
        ' Closing raises the Closed handler, which may rebuild the displays before the form goes
        ' away.
        Me.Enabled = False
        Me.Close()

    End Sub

    ''' <summary>
    ''' The form is disabled during the rebuild and brought back to the front afterwards.
    ''' </summary>
    Private Sub btnCommit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCommit.Click
        Me.Enabled = False
        Call BuildDisplays()
        Me.Enabled = True
        Me.BringToFront()
    End Sub

    ''' <summary>
    ''' Stores the build state in the shared flag and styles the commit button to match: normal for
    ''' current, crimson bold for stale. Focus ends on btnActivity in both cases.
    ''' </summary>
    Private Sub EventsUpdated(ByVal bolValue As Boolean)
        ' Activity : changes "Build Screens" buttons appearance
        ' Inputs   : bolValue - True or False. If False changes button to red

        mUpdateComplete = bolValue

        If bolValue Then
            With btnCommit
                .ForeColor = Color.Black
                .BackColor = Color.FromKnownColor(KnownColor.Control)
                .Font = New Font("Tahoma", 8, FontStyle.Regular)
            End With
        Else
            With btnCommit
                .Focus()
                .ForeColor = Color.White
                .BackColor = Color.Crimson
                .Font = New Font("Tahoma", 9, FontStyle.Bold)
            End With
        End If

        btnActivity.Focus()

    End Sub

    ''' <summary>
    ''' If auto-build is on and the displays are still stale when the form closes, they are rebuilt.
    ''' </summary>
    Private Sub frmEventOverview_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Activity : screen is closed and autoupdate setting is set, rebuild  displays
        If bolAutoBD And Not mUpdateComplete Then
            BuildDisplays()
        End If
    End Sub

    ''' <summary>
    ''' Changing the date raises ValueChanged, which refills the grid.
    ''' </summary>
    Private Sub btnDateUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDateUp.Click
        ' Activity : one day forward
        DateSelected.Value = DateSelected.Value.AddDays(1)
    End Sub

    Private Sub btnDateDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDateDown.Click
        ' Activity : one day backward
        DateSelected.Value = DateSelected.Value.AddDays(-1)
    End Sub

    ''' <summary>
    ''' Context-menu entries forward to the matching buttons, so both paths run the same checks.
    ''' </summary>
    Private Sub cmnActivity_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnActivity.Click
        btnActivity_Click(conEvent, New EventArgs())
    End Sub

    Private Sub cmnCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnCopy.Click
        btnCopy_Click(conEvent, New EventArgs())
    End Sub

    Private Sub cmnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnDelete.Click
        btnDelete_Click(conEvent, New EventArgs())
    End Sub

    ''' <summary>
    ''' Rebuilds room, public, group and cluster displays in that order, showing each stage in a
    ''' wait window. The display settings all come from the main form's values.
    ''' </summary>
    Private Sub BuildDisplays()

        ' Activity : build displays
        Dim frmWait As frmPleaseWait = Nothing
        Try

            frmWait = New frmPleaseWait
            frmWait.StartPosition = FormStartPosition.CenterScreen
            ' Most constructor arguments are taken from the main form at the time of the call.
            ' Only the connection string comes from this form.
            Dim Displays As New talvaTix.belvaRaScreen.Displays(frmMain.bolLicenseValid, frmMain.strDoNotShow, frmMain.bolShowNextEvent, frmMain.intPreStart, frmMain.intPostEnd, frmMain.intQuality, frmMain.intBrightness, frmMain.viewMAXModule, frmMain.dblDefaultStartTime, frmMain.dblDefaultEndTime, strDBConnection)

            frmWait.Show("Creating Room Boards")
            Displays.UpdateRoomBoards()

            frmWait.Show("Creating Public Display")
            Displays.UpdatePublicDisplays(intDaysInAdvance)

            frmWait.Show("Creating Group Display")
            Displays.UpdateGroupDisplays(intDaysInAdvance)

            frmWait.Show("Creating Display Cluster")
            Displays.UpdateClusterDisplays(intDaysInAdvance)

            ' The config update and the current state are recorded only after all four display
            ' stages finish without an exception.
            Displays.UpdateConfig(1)
            EventsUpdated(True)
            Displays.ResetRooms()

            frmWait.Close()
            Me.Show()

        Catch Ex As Exception
            Console.WriteLine(Ex.ToString)
            frmMain.LogMessage("ERROR > " & Ex.ToString)
            ' On failure the wait window is closed and the build flag keeps its previous value, so
            ' the button stays red if it was.
            If Not frmWait Is Nothing Then frmWait.Close()
            MsgBox(Ex.Message, MsgBoxStyle.Critical, "General Error")
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the grid for the current date from the database.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click

        ' Activity : update entries in Grid
        ' Desp     : Refreshes the status of all text items on screen.

        RefreshScreen()

    End Sub
End Class
