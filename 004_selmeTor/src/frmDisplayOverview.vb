' Shows one day of display schedules as a grid: rows are the terminals from NVTerminal, columns
' are the 48 half-hour slots of the selected date, and each schedule spanning that date marks a
' cell in its terminal's row. On load, ReadConfig sets the default working hours before the date
' picker is set. Each date change runs LoadGridHeader, DrawRow and FillGrid in that order, because
' FillGrid matches against the header times and row captions the first two write. Double-clicking
' a cell opens frmDisplayScheduler to update the schedule held in the cell's UserData, or to add
' one for the selected slots, and then rebuilds the grid. DrawGrid separately lays out a fixed
' 30-room by 24-hour panel of clickable labels over a painted hour ruler.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Drawing.Printing
Imports C1.Win.C1FlexGrid

Public Class frmDisplayOverview

    Public Shared bolBDUpdated As Boolean
    Private bolAutoBD As Boolean
    Private bolIncludeAllRoom As Boolean

    Private bolPaintLocked As Boolean = False
    Private intDaysInAdvance As Integer = 5
    Private dblDefaultStartTime As Double
    Private dblDefaultEndTime As Double

    ''' <summary>
    ''' Copied from frmMain when the form is created; every query here opens and closes its own
    ''' connection with it.
    ''' </summary>
    Private strDBConnection As String = frmMain.strDBConnection

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ' Initialize grid header
        GridActivity.Rows.Fixed = 2
        ' Row 0 holds the hour header and row 1 a 2-pixel spacer sized in LoadFlex, so terminal
        ' data starts at row 2; column 0 holds terminal names and their IDs.
        GridActivity.Cols.Fixed = 1

        GridActivity.Styles.Normal.TextAlign = TextAlignEnum.CenterCenter
        ' With merging allowed on row 0 (set in LoadFlex), adjacent header cells with the same
        ' hour text, such as the two "07" cells, show as one hour label.
        GridActivity.AllowMerging = AllowMergingEnum.RestrictCols
    End Sub

    Private Sub GridActivityDetail_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.ResizeRedraw = False
        panTimeGrid.Dock = DockStyle.Fill

        ' Set default value
        ' Retrieve require information from config table
        ReadConfig()

        ' ReadConfig must run before this line: setting Value raises ValueChanged when it differs
        ' from the current value, and the rebuild that follows uses the default start and end
        ' times in DrawRow.
        DateSelected.Value = Now

        ' Initialise the Flex Grid Control
        GridActivity.AllowEditing = False
        GridActivity.AllowSorting = AllowSortingEnum.None
        GridActivity.AllowMerging = AllowMergingEnum.RestrictCols
        GridActivity.Cols(0).Width = 140

        Call DrawGrid()
    End Sub

    ''' <summary>
    ''' Loads the display flags and default working hours from the first NVConfig row. If no row
    ''' comes back, nothing is set; if the query throws, the error is logged and the fields keep
    ''' their values, so on first load the two times stay 0.
    ''' </summary>
    Private Function ReadConfig() As Boolean

        Dim cn As New SqlConnection()
        Dim cm As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        Dim sql As String

        Try
            cn = New SqlConnection(strDBConnection)
            cn.Open()

            sql = "select "
            sql = sql & "AutoUpdateBigDisp, BigDisplayUpdated, BigDispAllRoom, "
            sql = sql & "EventDefaultStartTime, EventDefaultEndTime "
            sql = sql & "from NVConfig "

            cm = New SqlCommand(sql, cn)
            dr = cm.ExecuteReader()

            'Read the schedule in.  Should only have one record.
            If dr.Read Then

                'Are we automatically updating the big display after a schedule change?
                If Not IsDBNull(dr("AutoUpdateBigDisp")) Then
                    ' Any nonzero value turns automatic updating on; NULL turns it off.
                    If CInt(dr("AutoUpdateBigDisp")) = 0 Then bolAutoBD = False Else bolAutoBD = True
                Else
                    bolAutoBD = False
                End If

                'Are we adverstising this event across all locations?
                If Not IsDBNull(dr("BigDispAllRoom")) Then
                    ' The flag is inverted: 0 or NULL sets bolIncludeAllRoom to True, any other
                    ' value sets it to False.
                    If CInt(dr("BigDispAllRoom")) = 0 Then bolIncludeAllRoom = True Else bolIncludeAllRoom = False
                Else
                    bolIncludeAllRoom = True
                End If


                ' Get the configured default event start time
                If Not IsDBNull(dr("EventDefaultStartTime")) Then
                    ' For example "07:45" becomes 7.5 and "19:10" becomes 19; DrawRow doubles
                    ' these values to choose the white columns.
                    dblDefaultStartTime = Me.ConvertTimeToDouble(dr("EventDefaultStartTime").ToString)
                Else
                    ' Fallback working hours of 07:00 to 19:00 when the configured times are NULL.
                    dblDefaultStartTime = 7
                End If

                ' Get the configured default event end time
                If Not IsDBNull(dr("EventDefaultEndTime")) Then
                    dblDefaultEndTime = Me.ConvertTimeToDouble(dr("EventDefaultEndTime").ToString)
                Else
                    dblDefaultEndTime = 19
                End If
            End If

            dr.Close()
            cm.Dispose()

        Catch ex As Exception

            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)
        Finally
            ' Runs on success and failure alike; each check allows for the reader, command or
            ' connection never having been created or already being closed.
            If (Not (dr) Is Nothing) Then
                If Not dr.IsClosed Then dr.Close()
            End If

            If Not cm Is Nothing Then
                cm.Dispose()
            End If

            If Not cn Is Nothing Then
                If cn.State <> ConnectionState.Closed Then
                    cn.Close()
                End If
                cn.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Turns an "HH:MM" string into hours rounded down to the half hour: the first two characters
    ''' are the hour and characters 4 and 5 the minutes, with 30 or more adding 0.5. Short or
    ''' non-numeric input makes CDbl throw; the error goes to the console and the function falls
    ''' through, returning 0.
    ''' </summary>
    Private Function ConvertTimeToDouble(ByVal strTime As String) As Double
        Dim dbl As Double

        Try
            dbl = CDbl(Strings.Left(strTime, 2))
            If CDbl(Mid(strTime, 4, 2)) >= 30 Then
                dbl = dbl + 0.5
            End If
            Return dbl
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Builds the room/hour panel once: 30 room buttons down the left edge, 24 labels per room to
    ''' their right, and a ruler of hour lines and "00" to "23" captions painted into the panel's
    ''' background bitmap. Cell width is the panel width less the 150-pixel button column, split
    ''' into 24; for an 870-pixel panel that is (870 - 150) / 24 = 30 pixels.
    ''' </summary>
    Private Sub DrawGrid()
        Console.WriteLine(Me.Width)

        ' Draw Scheduler Panel
        Dim collctls As Control.ControlCollection
        Dim g As System.Drawing.Graphics
        Dim m As Rectangle
        Dim e As PaintEventArgs
        Dim stf As StringFormat
        Dim f As Font
        Dim ff As Integer
        Dim fg As Integer
        Dim intSlot As Integer
        Dim intRowPadding As Integer = 150


        Dim intCellWidth As Integer

        ' Int applies only to the width difference; the division yields a Double that is rounded
        ' when stored, so a 160-pixel remainder gives 6.67, stored as 7.
        intCellWidth = Int(panTimeGrid.Width - intRowPadding) / 24

        ' Drawing goes onto the panel's background image, which the panel paints again on every
        ' repaint.
        panTimeGrid.BackgroundImage = New Bitmap(panTimeGrid.Width, panTimeGrid.Height)
        g = Graphics.FromImage(panTimeGrid.BackgroundImage)
        m = New Rectangle(0, 0, panTimeGrid.Width, panTimeGrid.Height)
        ' The PaintEventArgs only wraps the bitmap's Graphics for the drawing calls below; it is
        ' not passed to any Paint handler.
        e = New PaintEventArgs(g, m)

        e.Graphics.Clear(Color.FromKnownColor(KnownColor.Control))

        ' Create a stringformat for centering the text for the panels
        stf = New StringFormat()
        stf.Alignment = StringAlignment.Center
        stf.LineAlignment = StringAlignment.Center
        stf.FormatFlags = StringFormatFlags.FitBlackBox

        ' Create font
        ff = 8
        f = New Font("Tahoma", ff, FontStyle.Regular)
        ' The panel stays hidden while the 30 buttons and 720 labels are added and is shown again
        ' once all are in place.
        panTimeGrid.Visible = False

        For fg = 1 To 30
            Dim but As New Button
            With but
                .Height = 20
                .Width = intRowPadding
                ' Rooms start at y = 20 (fg times the 20-pixel height), leaving the top 20 pixels
                ' for the hour captions painted below.
                .Top = fg * .Height
                .Left = 0
                .Tag = fg 'mapping to database id
                .Parent = panTimeGrid
                .Text = "Room" & fg.ToString
            End With
            AddHandler but.Click, AddressOf butRoom_click


            For intSlot = 0 To 23
                Dim labelTime As New Label
                With labelTime
                    ' Name and Tag carry the same sequential number, counting 24 per room: room 2,
                    ' slot 5 gives (2 - 1) * 24 + 5 + 1 = 30.
                    .Name = ((fg - 1) * 24 + intSlot + 1).ToString
                    .Height = 20
                    .Width = intCellWidth
                    .Top = fg * .Height
                    .Left = but.Width + (intSlot * intCellWidth)
                    .Tag = (fg - 1) * 24 + intSlot + 1 'mapping to database id
                    .Parent = panTimeGrid
                    .Text = intSlot.ToString
                    .Font = New Font("Tahoma", 8, FontStyle.Regular)
                    .BackColor = Color.FromKnownColor(KnownColor.Window)
                    .FlatStyle = FlatStyle.Flat
                End With
                ' The click handler reports the label's Name, so the message shows this sequential
                ' number.
                AddHandler labelTime.Click, AddressOf butRoomTime_click
            Next
        Next
        panTimeGrid.Visible = True

        ' Draw Grid Line
        Dim lpen As Drawing.Pen
        lpen = New Drawing.Pen(Color.FromArgb(127, 0, 0, 0))

        ' Darker lines mark each cell boundary, starting one pixel past the button column and
        ' running down from y = 15; with 30-pixel cells they fall at x = 151, 181, 211 and so on.
        For fg = 1 To panTimeGrid.Width - intCellWidth Step intCellWidth
            e.Graphics.DrawLine(lpen, fg + intRowPadding, 15, fg + intRowPadding, panTimeGrid.Height)
        Next
        lpen.Dispose()
        lpen = New Drawing.Pen(Color.FromArgb(63, 0, 0, 0))

        ' Lighter lines mark half-hour midpoints: starting fg at cell width + 1 and subtracting
        ' half a cell puts the first at x = 31 - 15 + 150 = 166, the middle of the first hour
        ' cell.
        For fg = intCellWidth + 1 To panTimeGrid.Width - intCellWidth * 2 Step intCellWidth
            e.Graphics.DrawLine(lpen, fg - CInt(intCellWidth / 2) + intRowPadding, 20, fg - CInt(intCellWidth / 2) + intRowPadding, panTimeGrid.Height)
        Next

        For fg = 0 To 23
            Dim dptext As Drawing.Brush
            Dim drect As RectangleF
            Dim intStringPosition As Integer
            lpen.Dispose()
            lpen = New Drawing.Pen(Color.FromArgb(255, 0, 0, 0))
            dptext = New SolidBrush(Color.FromArgb(255, 0, 0, 0))
            ' Each caption is centred in a 25-pixel-high box over its hour column; Right("0" & fg,
            ' 2) zero-pads single digits, so 7 prints as "07".
            intStringPosition = fg * intCellWidth + intRowPadding + 1

            drect = New RectangleF(intStringPosition, 0, intCellWidth, 25)
            e.Graphics.DrawString(Strings.Right("0" & fg.ToString, 2), f, dptext, drect, stf)
            dptext.Dispose()
        Next

        collctls = panTimeGrid.Controls
        lpen.Dispose()
        f.Dispose()
        ' The bitmap is kept as the panel's BackgroundImage; only the drawing objects made here
        ' are released.
        g.Dispose()
    End Sub

    ''' <summary>
    ''' Every room button is wired to this handler; it has no body, so a room click has no effect.
    ''' </summary>
    Private Sub butRoom_click(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Private Sub butRoomTime_click(ByVal sender As Object, ByVal e As EventArgs)
        MsgBox(String.Format("You clicked {0}", CType(sender, Control).Name), MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' Builds two parallel 49-entry arrays for header row 0: Intervals holds the hour text shown in
    ''' each half-hour column and Descr the time that column starts at. For i = 14 the loop fills
    ''' indexes 12 and 13 with "06", and with "06:00" and "06:30"; index 48 is a final "h" entry
    ''' whose 23:59 time gives the 23:30 slot an end bound.
    ''' </summary>
    Private Sub LoadGridHeader()

        ' Initialise variables
        Dim Intervals(48) As String
        Dim Descr(48) As String
        Dim i As Short

        For i = 2 To 48 Step 2
            Intervals(i - 2) = Strings.Right("00" & CStr((i / 2) - 1), 2)
            Intervals(i - 1) = Strings.Right("00" & CStr((i / 2) - 1), 2)
            Descr(i - 2) = Strings.Right("00" & CStr((i / 2) - 1), 2) & ":00"
            Descr(i - 1) = Strings.Right("00" & CStr((i / 2) - 1), 2) & ":30"

        Next i


        Intervals(48) = "h"
        ' Descr(0) already holds "00:00" from the first loop pass; Descr(48) is the end bound read
        ' by FillGrid and the double-click handler.
        Descr(0) = "00:00"
        Descr(48) = "23:59"

        ' Create on row data on the Grid
        LoadFlex(True, 49, Intervals, Descr)

    End Sub

    ''' <summary>
    ''' Resets the grid to its two header rows and writes the data into the header, giving each
    ''' filled cell the selected date plus the time from data1 as its UserData. Entries are laid out
    ''' colCount per row from column 1, so with 49 entries and a colCount of 49 every entry lands in
    ''' row 0 and entry i goes to column i + 1. The grid must already have at least 50 columns,
    ''' since column 49 is sized here.
    ''' </summary>
    Private Sub LoadFlex(ByVal forUserData As Boolean, ByVal colCount As Integer, ByVal data() As String, ByVal data1() As String)
        Dim total As Integer
        Dim Row As Integer
        Dim Col As Integer

        total = data.Length

        ' GridRow count property is 1 based
        GridActivity.Rows.Count = 2

        ' Set the default column width
        For Col = 1 To 48
            ' Column index is 0 based
            GridActivity.Cols(Col).Width = 8
        Next Col
        ' Column 49 holds the 23:59 bound; width 0 hides it while keeping its time available for
        ' lookups.
        GridActivity.Cols(49).Width = 0

        ' Set the header width
        GridActivity.Rows(0).Height = 50
        ' Row 1 is the 2-pixel spacer between the header and the terminal rows.
        GridActivity.Rows(1).Height = 2
        If forUserData Then
            Dim i As Integer
            Dim ri As CellRange
            Dim TheDate As Date
            For i = 0 To total - 1
                ' If we are print out a row of data, how many row do we have?
                Row = Math.Floor(i / colCount)
                ' If we are printing out a row of data, how many column do we go across?
                Col = (i Mod colCount)

                GridActivity.Rows(Row).AllowMerging = True
                GridActivity(Row, Col + 1) = data(i)
                ri = GridActivity.GetCellRange(Row, Col + 1)

                ' The time text is appended to the date's string form and parsed back, so "07:30"
                ' becomes the selected day at 07:30.
                TheDate = CDate(DateSelected.Value.Date & " " & data1(i))
                ri.UserData = TheDate
            Next
        End If
    End Sub

    ''' <summary>
    ''' Sizes the grid to two header rows plus one row per NVTerminal record with SubDisplay = 0,
    ''' then captions those rows with terminal names, ordered by type and then name, and stores each
    ''' terminal ID in the row's column-0 UserData. Row height and name-column width follow from the
    ''' row count, and the default working hours are painted white over a Gainsboro background.
    ''' </summary>
    Private Sub DrawRow()

        ' Retrieve all active terminal
        Dim cn As New SqlConnection()
        Dim cm As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        Dim sql As String

        Try
            cn = New SqlConnection(strDBConnection)
            cn.Open()
            sql = "select "
            sql = sql & "Count(1) as CountTerminals "
            sql = sql & "from NVTerminal "
            sql = sql & "where SubDisplay = 0 "

            cm = New SqlCommand(sql, cn)
            dr = cm.ExecuteReader()
            dr.Read()

            ' The count is read first so that every terminal row exists before the second query
            ' writes captions from row 2 onward.
            GridActivity.Rows.Count = CInt(dr("CountTerminals")) + 2
            dr.Close()
            cm.Dispose()

            Dim ri As CellRange

            sql = "select "
            sql = sql & "ID, Name "
            sql = sql & "from NVTerminal "
            sql = sql & "where SubDisplay = 0 "
            sql = sql & "order by TerminalType, Name "

            cm = New SqlCommand(sql, cn)
            dr = cm.ExecuteReader()
            GridActivity.Rows(0).Caption = "Displays \ Time"
            Dim i As Integer = 2
            Dim j As Integer
            Dim k As Integer
            While dr.Read
                GridActivity.Rows(i).Caption = dr("Name").ToString 'this will create the horizontal rows
                ri = GridActivity.GetCellRange(i, 0)
                ri.UserData = dr("ID").ToString
                i = i + 1
            End While

            'get each termal grid height
            If GridActivity.Rows.Count <= 12 Then
                For j = 2 To GridActivity.Rows.Count - 1
                    GridActivity.Rows(j).Height = 35
                Next
            Else
                For j = 2 To GridActivity.Rows.Count - 1
                    GridActivity.Rows(j).Height = 25
                Next
            End If

            'get each termal grid width
            If GridActivity.Rows.Count <= 16 Then ' max 16 row
                GridActivity.Cols(0).Width = 140
            Else
                GridActivity.Cols(0).Width = 124
            End If

            ' Set the background colour
            GridActivity.BackColor = Color.Gainsboro
            For j = 2 To GridActivity.Rows.Count - 1
                ' Column k starts at (k - 1) / 2 hours, so with the defaults 7 and 19 columns 15
                ' to 38 are whitened, covering the slots from 07:00 through 18:30.
                For k = CInt(dblDefaultStartTime * 2) + 1 To dblDefaultEndTime * 2
                    ri = GridActivity.GetCellRange(j, k)
                    ri.StyleNew.BackColor = Color.White
                    ri = Nothing
                Next
            Next

            dr.Close()
            cm.Dispose()

        Catch ex As Exception

            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)

        Finally
            If (Not (dr) Is Nothing) Then
                If Not dr.IsClosed Then dr.Close()
            End If

            If Not cm Is Nothing Then
                cm.Dispose()
            End If

            If Not cn Is Nothing Then
                If cn.State <> ConnectionState.Closed Then
                    cn.Close()
                End If
                cn.Dispose()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Marks schedules that span the selected date: the query returns each NVTerminalSchedule whose
    ''' From and To dates enclose that day, joined to its terminal's name. Rows are matched by
    ''' caption text, so a schedule only reaches the first row whose caption equals its terminal
    ''' name.
    ''' </summary>
    Private Sub FillGrid()

        ' Retrieve all active  schedule with its respective details
        Dim cm As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        Dim cn As New SqlConnection()
        Dim sql As String
        Dim i, xx, Col As Integer
        Dim Draw As Boolean
        Dim ri As CellRange

        Try
            sql = "select "
            sql = sql & "NVTerminalSchedule.id, "
            sql = sql & "NVTerminalSchedule.Datetime_From, NVTerminalSchedule.Datetime_to, "
            sql = sql & "NVTerminal.name terminalname, NVTerminal.ID "
            sql = sql & "from NVTerminalSchedule inner join NVTerminal "
            sql = sql & "on NVTerminalSchedule.NVTerminalID = NVTerminal.id "
            ' CONVERT style 112 yields yyyymmdd text, matching the yyyyMMdd parameter, so the test
            ' compares dates alone as strings and ignores times.
            sql = sql & "where @SelectedDate "
            sql = sql & "between CONVERT(varchar(8), Datetime_From, 112) "
            sql = sql & "and CONVERT(varchar(8), Datetime_to, 112)"

            cn = New SqlConnection(strDBConnection)
            cn.Open()

            cm = New SqlCommand(sql, cn)
            cm.Parameters.AddWithValue("@SelectedDate", Format(DateSelected.Value, "yyyyMMdd"))
            dr = cm.ExecuteReader()


            While dr.Read

                ' Draw limits each schedule to one marked cell: once it is False, the remaining
                ' columns and rows are skipped for this record.
                Draw = True
                For i = 2 To GridActivity.Rows.Count - 1
                    'Update the grid row
                    If GridActivity.Rows(i).Caption = dr("terminalname").ToString And Draw Then
                        GridActivity.Rows(i).AllowMerging = True
                        'determine the column index
                        For Col = 1 To GridActivity.Cols.Count - 2
                            ' A slot is taken only if the schedule covers it completely, starting
                            ' at or before this column's time and ending at or after the next
                            ' column's; a 07:15 to 09:00 schedule skips the 07:00 column and marks
                            ' 07:30.
                            If (CDate(dr("Datetime_From")) <= CDate(GridActivity.GetCellRange(0, Col).UserData)) And (CDate(dr("Datetime_To")) >= CDate(GridActivity.GetCellRange(0, Col + 1).UserData)) Then

                                ri = GridActivity.GetCellRange(i, Col)
                                GridActivity(i, Col) = "..."
                                ri.UserData = dr("ID").ToString
                                ' Row parity picks the colour so neighbouring rows alternate: row
                                ' 2 gets PaleVioletRed and row 3 Crimson.
                                xx = ri.r1 Mod 2
                                If xx = 0 Then
                                    ri.StyleNew.BackColor = Color.PaleVioletRed
                                Else
                                    ri.StyleNew.BackColor = Color.Crimson
                                End If
                                xx = 0
                                ri = Nothing
                                Draw = False
                            End If
                        Next
                    End If
                Next

            End While


            dr.Close()
            cm.Dispose()

        Catch ex As Exception

            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)


        Finally
            If (Not (dr) Is Nothing) Then
                If Not dr.IsClosed Then dr.Close()
            End If

            If Not cm Is Nothing Then
                cm.Dispose()
            End If

            If Not cn Is Nothing Then
                If cn.State <> ConnectionState.Closed Then
                    cn.Close()
                End If
                cn.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' For clicks below the top header row, copies the grid's AllowDelete setting into AllowAddNew.
    ''' </summary>
    Private Sub GridActivity_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GridActivity.MouseUp
        If GridActivity.Row > 0 AndAlso GridActivity.Col > -1 Then
            Dim ri As CellRange
            'get the last selection
            ri = GridActivity.Selection
            GridActivity.AllowAddNew = GridActivity.AllowDelete
        End If
    End Sub

    ''' <summary>
    ''' Every date change, whether from the picker, the up/down buttons or the Now set in Load,
    ''' rebuilds the grid; LoadGridHeader must run first because it drops the old terminal rows and
    ''' writes the new date's column times that FillGrid compares against.
    ''' </summary>
    Private Sub DateSelected_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateSelected.ValueChanged
        Call LoadGridHeader()
        Call DrawRow()
        Call FillGrid()
    End Sub

    ''' <summary>
    ''' Blanks each data cell from the first non-fixed row and column up to the second-last column:
    ''' white background, empty text and a UserData of 0, which the double-click handler treats as
    ''' an empty slot.
    ''' </summary>
    Private Sub ClearData()
        Dim row As Integer
        Dim Col As Integer
        Dim ri As CellRange

        For row = GridActivity.Rows.Fixed To GridActivity.Rows.Count - 1
            For Col = GridActivity.Cols.Fixed To GridActivity.Cols.Count - 2
                'set per grid cell property
                ri = GridActivity.GetCellRange(row, Col)
                ri.StyleNew.BackColor = Color.White
                GridActivity(row, Col) = ""
                ri.UserData = 0
            Next
        Next
    End Sub

    ''' <summary>
    ''' Same rebuild sequence as a date change, for the date already selected.
    ''' </summary>
    Private Sub RefreshScreen()
        Call LoadGridHeader()
        Call DrawRow()
        Call FillGrid()
    End Sub

    Private Sub btnDisable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisable.Click
        ' The button reuses the double-click flow and acts on the grid's current selection.
        GridActivity_DoubleClick(sender, e)

    End Sub
    ''' <summary>
    ''' Opens frmDisplayScheduler for the selection: a positive UserData set by FillGrid opens
    ''' Update mode for that schedule, while an empty cell, whose missing UserData CInt turns into
    ''' 0, opens Add mode. The form is disabled with a wait cursor while the dialog is open.
    ''' </summary>
    Private Sub GridActivity_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridActivity.DoubleClick
        Dim oScheduler As frmDisplayScheduler
        Dim ri As CellRange

        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor

        Try
            ri = GridActivity.Selection
            If GridActivity.Row > 0 AndAlso GridActivity.Col > -1 Then
                oScheduler = New frmDisplayScheduler

                If CInt(ri.UserData) > 0 Then
                    oScheduler.Mode = "Update"
                    oScheduler.intScheduleID = CInt(ri.UserData)
                    ' The terminal ID comes from column 0 of the current row, where DrawRow stored
                    ' it.
                    oScheduler.intTerminalID = CInt(GridActivity.GetCellRange(GridActivity.Row, 0).UserData)
                Else
                    oScheduler.Mode = "Add"
                    oScheduler.datFromDate = DateSelected.Value
                    oScheduler.datToDate = DateSelected.Value
                    ' Slot times come from header row 0: selecting columns 15 to 18 gives a 07:00
                    ' start and takes the end from column 19, which is 09:00.
                    oScheduler.datFromTime = CDate(GridActivity.GetCellRange(0, ri.c1).UserData)
                    ' Column 49 is the last column, so its own 23:59 time is used as there is no
                    ' column after it.
                    If ri.c2 >= 49 Then
                        ' Column 48 is not a valid critierai
                        oScheduler.datToTime = CDate(GridActivity.GetCellRange(0, ri.c2).UserData)
                    Else
                        oScheduler.datToTime = CDate(GridActivity.GetCellRange(0, (ri.c2 + 1)).UserData)
                    End If

                    oScheduler.intTerminalID = CInt(GridActivity.GetCellRange(GridActivity.Row, 0).UserData)

                End If

                oScheduler.ShowDialog()

                ' Rebuilds when the dialog was not cancelled; the rebuild after the Try block then
                ' runs as well.
                If oScheduler.DialogResult <> Windows.Forms.DialogResult.Cancel Then
                    Call RefreshScreen()
                End If

                oScheduler.Dispose()

            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        End Try

        ' Runs in every case, including after a cancelled dialog or a shown error, before the form
        ' is enabled again.
        Call RefreshScreen()
        Me.Enabled = True
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Enabled = False
        Me.Close()
    End Sub

    Private Sub btnDateUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDateUp.Click
        ' Setting Value raises ValueChanged, which rebuilds the grid for the next day; the down
        ' button does the same for the previous day.
        DateSelected.Value = DateSelected.Value.AddDays(1)
    End Sub

    Private Sub btnDateDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDateDown.Click
        DateSelected.Value = DateSelected.Value.AddDays(-1)
    End Sub

    Private Sub cmnDisable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnDisable.Click
        ' The menu item goes through btnDisable_Click, so it also ends in the double-click flow.
        btnDisable_Click(conEvent, New System.EventArgs)
    End Sub

    Private Sub frmDisplayOverview_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
    End Sub

    ''' <summary>
    ''' The panel's drawing lives in its BackgroundImage, set up by DrawGrid, so this handler draws
    ''' nothing.
    ''' </summary>
    Private Sub panTimeGrid_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles panTimeGrid.Paint

    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click

    End Sub
End Class
