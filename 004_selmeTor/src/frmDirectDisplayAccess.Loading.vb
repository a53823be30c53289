' Loads lookup data and the task list for a direct-display form from SQL Server. On load it resets
' the date picker, hides the movie and sequence tab pages, creates an empty sequence collection,
' fills the display and blending-type combo boxes, and disables the input fields. Each fill
' routine opens its own connection from strDBConnection and turns rows into DisplayItem entries or
' ListViewItems. Exceptions are written to the console and to frmMain.LogMessage instead of being
' raised, so a failed query leaves the control empty or partly filled. FindItemByID selects a
' combo entry by the ID held in its DisplayItem.
Imports C1.Win.C1FlexGrid

Imports System.Data.SqlClient

Imports selmeTor.viewMAXSequence

Partial Public Class frmDirectDisplayAccess
    Inherits System.Windows.Forms.Form

    Private Sub frmDirectDisplayAccess_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The picker starts at the current date and time; FillFTPuploadListView later reduces it
        ' to a yyyyMMdd string and a weekday number.
        dtpSelectDate.Value = Now

        tpgMovie.Visible = False
        tpgSequence.Visible = False
        ' Each load starts with a fresh, empty sequence collection.
        seqSequence = New selmeTor.viewMAXSequence.SequenceCollection()

        FillDisplayCombo()
        FillBlendingTypesCombo()

        EnableFields(False)

    End Sub

    ''' <summary>
    ''' Lists only top-level terminals, sorted by name, after a "--- show all ---" entry with ID 0.
    ''' Because that entry is added before the loop, index 0 can be selected even when the query
    ''' returns no rows.
    ''' </summary>
    Private Sub FillDisplayCombo()

        Dim conSQL As New SqlConnection
        Dim cmdSQL As SqlCommand = Nothing
        Dim readrSQL As SqlDataReader = Nothing
        With conSQL
            Dim liItem As DisplayItem
            Dim strSQL As String

            Try
                .ConnectionString = strDBConnection
                .Open()


                strSQL = "select "
                strSQL = strSQL & "ID, Name "
                strSQL = strSQL & "from NVTerminal "
                ' Rows whose SubDisplay is 1 or any other non-zero value are left out, so
                ' sub-displays never appear in the combo.
                strSQL = strSQL & "where (NVTerminal.SubDisplay is null or NVTerminal.SubDisplay = 0) "
                strSQL = strSQL & "order by Name "

                cmdSQL = New SqlCommand(strSQL, conSQL)
                readrSQL = cmdSQL.ExecuteReader()

                cboSelectDisplay.Text = ""
                cboSelectDisplay.Items.Clear()
                ' ID 0 marks the show-all entry; FindItemByID returns at once for ID 0, so it can
                ' never reselect this entry.
                liItem = New DisplayItem("--- show all ---", 0)
                cboSelectDisplay.Items.Add(liItem)

                While readrSQL.Read
                    liItem = New DisplayItem(readrSQL("Name").ToString, readrSQL("ID"))
                    cboSelectDisplay.Items.Add(liItem)
                End While
                cboSelectDisplay.SelectedIndex = 0

                ' Closed here on success; the Finally block checks IsClosed so the reader is not
                ' closed a second time.
                readrSQL.Close()
                cmdSQL.Dispose()

            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                frmMain.LogMessage("ERROR > " & ex.ToString)
            Finally
                ' Runs on success and on failure, releasing reader, command and connection in that
                ' order; the connection is closed only if it is still open, then disposed.
                If Not readrSQL Is Nothing Then
                    If Not readrSQL.IsClosed Then
                        readrSQL.Close()
                    End If
                End If

                If Not cmdSQL Is Nothing Then
                    cmdSQL.Dispose()
                End If

                If Not conSQL Is Nothing Then
                    If Not .State = ConnectionState.Closed Then
                        .Close()
                    End If
                    .Dispose()
                End If
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Rebuilds lsvTasks with upload jobs for the picked day, using Using blocks so the reader,
    ''' command and connection are released even when a row throws.
    ''' </summary>
    Private Sub FillFTPuploadListView()
        Dim item As ListViewItem
        Dim strSQL As String

        Try
            Using conSQL As New SqlConnection(strDBConnection)
                conSQL.Open()

                strSQL = "select "
                ' Style 108 turns DateTime_From into zero-padded 24-hour hh:mi:ss text, so
                ' ordering by StartTime as text still gives time order.
                strSQL = strSQL & "NVFTPUpload.ID as FTPUploadID, CONVERT(varchar,NVFTPUpload.DateTime_From,108) StartTime, NVFTPUpload.DateTime_To EndTime, Counter, "
                strSQL = strSQL & "NVFTPUpload.Note, NVFTPUpload.Type JobType, NVFTPUpload.Status, NVTerminalScheduleID, StatusLEDColor, "
                strSQL = strSQL & "NVFTPUpload.NVInfoBoardID, NVFTPUpload.RecurrentDay, "
                strSQL = strSQL & "NVTerminal.Name DisplayName, NVTerminal.ID TerminalID, "
                strSQL = strSQL & "NVImages.ID ImageID "
                strSQL = strSQL & "from NVFTPUpload "
                strSQL = strSQL & "inner join NVTerminal "
                strSQL = strSQL & "on NVFTPUpload.NVTerminalID = NVTerminal.ID "
                strSQL = strSQL & "left outer join NVImages "
                strSQL = strSQL & "on NVFTPUpload.NVImageID = NVImages.ID "

                strSQL = strSQL & "where (("
                ' Style 112 yields yyyymmdd text, which must match the yyyyMMdd string passed as
                ' @SelectDate. Only non-recurring rows are matched by date.
                strSQL = strSQL & "CONVERT(varchar,NVFTPUpload.DateTime_From,112 ) = @SelectDate "
                strSQL = strSQL & "and (RecurrentDay is null or RecurrentDay = '') "
                strSQL = strSQL & ") or "
                ' A recurring row matches on any date whose weekday digit appears in RecurrentDay;
                ' for a Wednesday @DayOfWeek is "3", so RecurrentDay "135" matches. A NULL
                ' RecurrentDay never satisfies LIKE, so such rows come only through the date
                ' branch.
                strSQL = strSQL & "RecurrentDay like '%' + @DayOfWeek + '%' "
                strSQL = strSQL & ") "

                ' With a preselected terminal, the list keeps that terminal's own jobs and those
                ' of terminals whose parent it is.
                If intPreSelectedTerminalID > 0 Then
                    strSQL = strSQL & "and (NVTerminal.NVParentTerminalID = @TerminalID "
                    strSQL = strSQL & "or NVTerminal.ID = @TerminalID) "
                End If

                strSQL = strSQL & "order by StartTime, FTPUploadID "

                Using cmdSQL As New SqlCommand(strSQL, conSQL)
                    cmdSQL.Parameters.AddWithValue("@SelectDate", Format(dtpSelectDate.Value, "yyyyMMdd"))
                    ' CInt on DayOfWeek gives 0 for Sunday through 6 for Saturday; it is sent as a
                    ' string so the SQL concatenation with '%' works.
                    cmdSQL.Parameters.AddWithValue("@DayOfWeek", CStr(CInt(dtpSelectDate.Value.DayOfWeek)))
                    If intPreSelectedTerminalID > 0 Then
                        cmdSQL.Parameters.AddWithValue("@TerminalID", intPreSelectedTerminalID)
                    End If
                    Using readrSQL As SqlDataReader = cmdSQL.ExecuteReader()

                        ' The list is cleared only after the query has run, so a failure while
                        ' opening or executing keeps the previous rows on screen.
                        lsvTasks.Items.Clear()
                        While readrSQL.Read
                            item = New ListViewItem

                            ' Colour is chosen by job type; any type not listed, including an
                            ' unknown number, gets ControlDark.
                            Select Case CInt(readrSQL("JobType"))

                                Case viewMAXJobs.CommandType.DirectDisplay_Announcement
                                    item.ForeColor = Color.FromKnownColor(KnownColor.LimeGreen)
                                Case viewMAXJobs.CommandType.DirectDisplay_Image
                                    item.ForeColor = Color.FromKnownColor(KnownColor.ForestGreen)
                                Case viewMAXJobs.CommandType.DirectDisplay_Message
                                    item.ForeColor = Color.FromKnownColor(KnownColor.DarkGreen)
                                Case viewMAXJobs.CommandType.DirectDisplay_MjpegMovie
                                    item.ForeColor = Color.FromKnownColor(KnownColor.DarkOrange)
                                Case viewMAXJobs.CommandType.DirectDisplay_MediaMovie
                                    item.ForeColor = Color.FromKnownColor(KnownColor.Chocolate)
                                Case viewMAXJobs.CommandType.DirectDisplay_Movie
                                    item.ForeColor = Color.FromKnownColor(KnownColor.SaddleBrown)
                                Case viewMAXJobs.CommandType.DirectDisplay_Screen
                                    item.ForeColor = Color.FromKnownColor(KnownColor.DeepSkyBlue)
                                Case viewMAXJobs.CommandType.DirectDisplay_Sequence
                                    item.ForeColor = Color.FromKnownColor(KnownColor.RoyalBlue)
                                Case viewMAXJobs.CommandType.DirectDisplay_Template
                                    item.ForeColor = Color.FromKnownColor(KnownColor.MidnightBlue)
                                Case viewMAXJobs.CommandType.DirectDisplay_WebPage
                                    item.ForeColor = Color.FromKnownColor(KnownColor.DarkViolet)
                                Case viewMAXJobs.CommandType.DirectDisplay_Clock
                                    item.ForeColor = Color.FromKnownColor(KnownColor.Magenta)
                                Case viewMAXJobs.CommandType.Refresh
                                    item.ForeColor = Color.FromKnownColor(KnownColor.Red)
                                Case Else
                                    item.ForeColor = Color.FromKnownColor(KnownColor.ControlDark)
                            End Select

                            ' Recurring jobs override the type colour with white text on dim gray,
                            ' so they stand out whatever their type.
                            If Not IsDBNull(readrSQL("RecurrentDay")) Then
                                If readrSQL("RecurrentDay").ToString <> "" Then
                                    item.ForeColor = Color.FromKnownColor(KnownColor.White)
                                    item.BackColor = Color.FromKnownColor(KnownColor.DimGray)
                                End If
                            End If

                            ' A new ListViewItem already holds SubItems(0), so each Add("") runs
                            ' one step ahead and the line after it fills the previous slot. The
                            ' result is 0 upload ID, 1 info board, 2 terminal, 3 start, 4 end, 5
                            ' display name, 6 job type, 7 note, 8 status, 9 counter, 10 schedule
                            ' ID, 11 LED colour, plus a trailing empty subitem; the index of each
                            ' field is fixed by this order.
                            With item
                                .Text = readrSQL("FTPUploadID").ToString
                                .SubItems.Add("")
                                .SubItems(0).Text = readrSQL("FTPUploadID").ToString
                                .SubItems.Add("")
                                .SubItems(1).Text = readrSQL("NVInfoBoardID").ToString
                                .SubItems.Add("")
                                .SubItems(2).Text = readrSQL("TerminalID").ToString
                                .SubItems.Add("")
                                ' StartTime is hh:mi:ss text, which CType parses into a Date
                                ' before formatting it in the current culture. A NULL
                                ' DateTime_From throws here, and the outer Catch then stops the
                                ' loop, leaving only the rows already added.
                                .SubItems(3).Text = CType(readrSQL("StartTime"), Date).ToShortTimeString
                                .SubItems.Add("")
                                ' EndTime is the raw datetime value, formatted by ToString with
                                ' both date and time.
                                .SubItems(4).Text = readrSQL("EndTime").ToString
                                .SubItems.Add("")
                                .SubItems(5).Text = readrSQL("DisplayName").ToString
                                .SubItems.Add("")
                                .SubItems(6).Text = readrSQL("JobType").ToString
                                .SubItems.Add("")
                                .SubItems(7).Text = readrSQL("Note").ToString
                                .SubItems.Add("")

                                ' Trimmed so status codes stored with trailing padding still
                                ' match; any other code is shown as "unknown".
                                Select Case Trim(readrSQL("Status").ToString)
                                    Case "NW"
                                        .SubItems(8).Text = "new"
                                    Case "AC"
                                        .SubItems(8).Text = "active"
                                    Case "SF"
                                        .SubItems(8).Text = "fail"
                                    Case "S"
                                        .SubItems(8).Text = "sent"
                                    Case "N"
                                        .SubItems(8).Text = "waiting"
                                    Case "EX"
                                        .SubItems(8).Text = "expired"
                                    Case "PA"
                                        .SubItems(8).Text = "paused"
                                    Case "DE"
                                        .SubItems(8).Text = "deleted"
                                    Case "SP"
                                        .SubItems(8).Text = "stopping"
                                    Case "SD"
                                        .SubItems(8).Text = "stopped"
                                    Case Else
                                        .SubItems(8).Text = "unknown"
                                End Select

                                ' A counter of zero is shown as a blank cell; a NULL counter makes
                                ' CInt throw and ends the fill.
                                If CInt(readrSQL("Counter")) = 0 Then
                                    .SubItems(9).Text = ""
                                    .SubItems.Add("")
                                Else
                                    .SubItems(9).Text = readrSQL("Counter").ToString
                                    .SubItems.Add("")
                                End If

                                ' A missing schedule link is shown as "-1" rather than left blank.
                                If Not IsDBNull(readrSQL("NVTerminalScheduleID")) Then
                                    .SubItems(10).Text = readrSQL("NVTerminalScheduleID").ToString
                                    .SubItems.Add("")
                                Else
                                    .SubItems(10).Text = "-1"
                                    .SubItems.Add("")
                                End If

                                .SubItems(11).Text = readrSQL("StatusLEDColor").ToString
                                .SubItems.Add("")
                            End With
                            lsvTasks.Items.Add(item)
                        End While
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ' Rows added before the failure remain in the list.
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same open, read and release pattern as FillDisplayCombo, but adds no show-all
    ''' entry and has no ORDER BY, so entries appear in whatever order the server returns. If the
    ''' table is empty, SelectedIndex = 0 throws and the error is only logged.
    ''' </summary>
    Private Sub FillBlendingTypesCombo()

        Dim conSQL As New SqlConnection
        Dim cmdSQL As SqlCommand = Nothing
        Dim readrSQL As SqlDataReader = Nothing

        With conSQL
            Dim liItem As DisplayItem
            Dim strSQL As String

            Try
                .ConnectionString = strDBConnection
                .Open()

                strSQL = "Select "
                strSQL = strSQL & "ID, Name "
                strSQL = strSQL & "from NVBlendigTypes "

                cmdSQL = New SqlCommand(strSQL, conSQL)
                readrSQL = cmdSQL.ExecuteReader()

                cboBlendingTypes.Items.Clear()

                While readrSQL.Read
                    liItem = New DisplayItem(readrSQL("Name").ToString, readrSQL("ID"))
                    cboBlendingTypes.Items.Add(liItem)
                End While
                cboBlendingTypes.SelectedIndex = 0

                readrSQL.Close()
                cmdSQL.Dispose()

            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                frmMain.LogMessage("ERROR > " & ex.ToString)
            Finally
                If Not readrSQL Is Nothing Then
                    If Not readrSQL.IsClosed Then
                        readrSQL.Close()
                    End If
                End If

                If Not cmdSQL Is Nothing Then
                    cmdSQL.Dispose()
                End If

                If Not conSQL Is Nothing Then
                    If Not .State = ConnectionState.Closed Then
                        .Close()
                    End If
                    .Dispose()
                End If
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Selects the first entry whose DisplayItem ID equals intID. Every entry must be a DisplayItem.
    ''' </summary>
    Private Sub FindItemByID(ByVal cboCombo As ComboBox, ByVal intID As Integer)
        ' A linear search that stops at the first matching ID.
        Dim liItem As New DisplayItem()
        Dim i As Integer
        Dim blnFound As Boolean

        ' ID 0 leaves the current selection unchanged instead of searching.
        If intID = 0 Then
            Return
        End If
        cboCombo.Refresh()

        i = 0
        While (Not blnFound And i <= cboCombo.Items.Count - 1)
            liItem = cboCombo.Items(i)
            If liItem.ID = intID Then
                cboCombo.SelectedIndex = i
                blnFound = True
            End If
            i = i + 1
        End While
        ' With no match the selection is cleared to -1, so a stale earlier selection does not
        ' remain.
        If Not blnFound Then
            cboCombo.SelectedIndex = -1
        End If
    End Sub
End Class
