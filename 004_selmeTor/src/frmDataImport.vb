' Imports event bookings from a user-chosen file into the NVInfoBoard table and first shows a
' preview of which rows can be used. On load the form reads the interface settings from NVConfig.
' Opening a file hands its path, interface type and import table to gedSource. LoadFile then maps
' each returned row through the column schema into EventItem objects in evcImport, marking rows
' invalid when the room is unknown, a date does not parse or the event falls outside the chosen
' day window. Pressing Import runs Transfer2viewMAX, which rereads NVConfig for the time offsets
' and writes each event with a known room, optionally clearing rooms or replacing overlapping
' entries first. Each database helper opens and closes its own connection from strDBConnection;
' failures are caught, logged to the console and reported through a message box, return values or
' status text rather than raised.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

Partial Public Class frmDataImport

    ''' <summary>
    ''' Positions of the preview columns, in the same order as the headings in strIFCColumns;
    ''' vmRoomID (9) has no heading there.
    ''' </summary>
    Public Enum ImportColumn As Integer
        vmNumber = 0
        vmID = 1
        vmRoomName = 2
        vmDateTimeFrom = 3
        vmDateTimeTo = 4
        vmNotes1 = 5
        vmNotes2 = 6
        vmNotes3 = 7
        vmTimeStamp = 8
        vmRoomID = 9
    End Enum

    ''' <summary>
    ''' Values that NVConfig.IFCType is compared against in btnOpenFile_Click; only vmCSVImport and
    ''' vmMSExcelImport get a file filter there, and every other type opens the dialog unfiltered.
    ''' </summary>
    Public Enum InterfaceType As Integer

        vmNone = 0
        vmMicrosFidelioV8 = 1
        vmMicrosFidelioOpera = 2
        vmMSExcelImport = 3
        vmCynoRia = 4
        vmCSVImport = 5
        vmProtelXML = 6
        vmWebInterface = 7
        vmBankettProfi = 8
    End Enum

    ''' <summary>
    ''' Interface type read from NVConfig.IFCType by LoadConfig; it chooses the file filter and is
    ''' handed to gedSource before each file import.
    ''' </summary>
    Private intIFCTypeID As Integer = 0
    ''' <summary>
    ''' Comma-separated list of "columnIndex:FieldName" pairs that tells LoadFile which column of
    ''' each source row feeds which event field; loaded by LoadConfig and reloaded by ReadConfig.
    ''' </summary>
    Private strIFCDataSchema As String
    ''' <summary>
    ''' Minutes subtracted from the event start for the public start time when next-day publishing
    ''' is off; filled by ReadConfig.
    ''' </summary>
    Private intPublicPreStart As Integer = 0
    ''' <summary>
    ''' Minutes added to the event end to give PublicDatetime_To in AddInfoBoard.
    ''' </summary>
    Private intPublicPostEnd As Integer = 0
    ''' <summary>
    ''' Minutes subtracted from the event start and, in intPostEnd, added to its end to give the
    ''' stored Datetime_From and Datetime_To in AddInfoBoard.
    ''' </summary>
    Private intPreStart As Integer = 0
    Private intPostEnd As Integer = 0
    ''' <summary>
    ''' When True, AddInfoBoard takes the public start from datEventNextDayTime instead of from
    ''' intPublicPreStart; only the time of day of that value is used.
    ''' </summary>
    Private bolEventNextDay As Boolean = False
    Private datEventNextDayTime As DateTime = Nothing
    ''' <summary>
    ''' Preview column headings; SetupEventList leaves out the last entry, so TimeStamp gets no
    ''' column.
    ''' </summary>
    Private strIFCColumns As String = "No.,ID,Room,from,to,Notes 1,Notes 2,Notes 3,TimeStamp"
    ''' <summary>
    ''' Events parsed by LoadFile, valid or not; Transfer2viewMAX writes only those whose RoomID is
    ''' above zero. Cleared at each file open.
    ''' </summary>
    Private evcImport As New ImportEvent.EventCollection
    ''' <summary>
    ''' Reads the chosen file; LoadFile iterates its EventDataArray, where each entry is an
    ''' ArrayList of column values for one source row.
    ''' </summary>
    Private gedSource As New ImportEvent.GetEventData
    ''' <summary>
    ''' Copied from frmMain when the form is created, so a later assignment there does not reach
    ''' this form.
    ''' </summary>
    Private strDBConnection As String = frmMain.strDBConnection

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#Region " Main Functions "

    ''' <summary>
    ''' Starts collapsed with the details panel hidden and Import disabled; LoadConfig must run
    ''' before a file is opened because the interface type and column schema come from it.
    ''' </summary>
    Private Sub frmDataImport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        panDetails.Visible = False
        Me.Height = 120
        CenterToParent()
        btnImport.Enabled = False
        LoadConfig()
        SetupEventList()
    End Sub

    ''' <summary>
    ''' Reads the first row of NVConfig joined with NVInterfaceTypes to fill the interface labels,
    ''' the type ID and the column schema. A null column leaves the previous value in place, and
    ''' with no row at all nothing changes and no error is shown; a query failure is shown in a
    ''' message box.
    ''' </summary>
    Private Sub LoadConfig()
        Dim cmdCommand As SqlCommand
        Dim conConnection As SqlConnection = New SqlConnection
        cmdCommand = Nothing
        Dim drrReader As SqlDataReader = Nothing
        Dim strQuery As String = ""
        Try
            conConnection = New SqlConnection(strDBConnection)
            conConnection.Open()
            strQuery += "select "
            strQuery += "IFCType, IFCAddress, IFCDataSchema, IFCImportTable, "
            strQuery += "NVInterfaceTypes.Name as InterfaceName "
            strQuery += "from NVConfig "
            strQuery += "inner join NVInterfaceTypes "
            strQuery += "on NVConfig.IFCType = NVInterfaceTypes.ID "
            cmdCommand = New SqlCommand(strQuery, conConnection)
            drrReader = cmdCommand.ExecuteReader
            If drrReader.Read Then
                If Not IsDBNull(drrReader.Item("IFCType")) Then intIFCTypeID = CInt(drrReader.Item("IFCType"))
                If Not IsDBNull(drrReader.Item("InterfaceName")) Then lblIFCName.Text = drrReader.Item("InterfaceName").ToString
                If Not IsDBNull(drrReader.Item("IFCAddress")) Then lblIFCAddress.Text = drrReader.Item("IFCAddress").ToString
                If Not IsDBNull(drrReader.Item("IFCImportTable")) Then lblImportTable.Text = drrReader.Item("IFCImportTable").ToString
                If Not IsDBNull(drrReader.Item("IFCDataSchema")) Then strIFCDataSchema = drrReader.Item("IFCDataSchema").ToString
            End If
            drrReader.Close()
            cmdCommand.Dispose()
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        Finally
            ' Cleanup repeats the closes from the try block so the reader, command and connection
            ' are released also when a step above throws; the IsClosed and State checks skip what
            ' was already closed.
            If drrReader IsNot Nothing Then If Not drrReader.IsClosed Then drrReader.Close()
            If cmdCommand IsNot Nothing Then cmdCommand.Dispose()
            If conConnection IsNot Nothing Then
                If conConnection.State <> ConnectionState.Closed Then conConnection.Close()
                conConnection.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Builds the detail-view headings from strIFCColumns, each 85 pixels wide and left-aligned.
    ''' </summary>
    Private Sub SetupEventList()
        Dim intA As Integer
        Dim strValue As String
        Dim strTemp() As String = Split(strIFCColumns, ",")
        Dim chlValues As ArrayList = New ArrayList()
        lsvEvents.Columns.Clear()
        lsvEvents.View = View.Details
        ' Stops one short of the last index: the nine headings give indices 0 to 8, so 0 to 7 adds
        ' eight columns and TimeStamp is dropped. LoadFile fills sub-items 1 to 7, matching these
        ' columns.
        For intA = 0 To UBound(strTemp) - 1
            chlValues.Add(strTemp(intA))
        Next
        For Each strValue In chlValues
            lsvEvents.Columns.Add(strValue, 85, HorizontalAlignment.Left)
        Next
        chlValues = Nothing
    End Sub

    ''' <summary>
    ''' Resets the preview, lets the user pick a file and hands it to gedSource, with the file
    ''' filter depending on the interface type.
    ''' </summary>
    Private Sub btnOpenFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenFile.Click
        ResetForm()
        Dim diaBrowseFile As OpenFileDialog = New OpenFileDialog
        Dim strFilePath As String = ""
        Try
            ' Import data from imported file
            diaBrowseFile.RestoreDirectory = False
            ' Clear all arraylist arrays
            evcImport.Clear()
            ' Select IFC type
            Select Case intIFCTypeID
                Case InterfaceType.vmCSVImport
                    diaBrowseFile.Filter = "Image Files (*.txt;*.csv)|*.txt;*.csv;"

                Case InterfaceType.vmMSExcelImport
                    diaBrowseFile.Filter = "Image Files (*.xls)|*.xls;"

                Case InterfaceType.vmCynoRia
                    diaBrowseFile.Filter = ""

                Case Else
                    diaBrowseFile.Filter = ""
            End Select
            diaBrowseFile.FilterIndex = 1
            ' If the dialog is cancelled, gedSource keeps the path and settings from the previous
            ' selection, and the import below still runs with them.
            If diaBrowseFile.ShowDialog = DialogResult.OK Then
                strFilePath = diaBrowseFile.FileName
                gedSource.FilePath = strFilePath
                gedSource.IFCTypeID = intIFCTypeID
                gedSource.ImportTable = lblImportTable.Text
            End If
            ' An empty string from ImportFromFile is taken as success and leads to the preview;
            ' any other text is shown as an orange status message and Import stays disabled.
            If gedSource.ImportFromFile = "" Then
                LoadFile()
            Else
                WriteStatus(Color.Orange, gedSource.ImportFromFile)
                btnImport.Enabled = False
            End If
        Catch ex As Exception
            ' Errors go only to the console, leaving the form as ResetForm left it.
            Console.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Turns each source row into an EventItem, shows it in the preview list and counts the valid
    ''' ones. A row is valid only when its room is found in NVRoom, both dates parse and the event
    ''' lies in the window from now to nudDays days ahead. Invalid rows are still listed in red and
    ''' kept in evcImport with RoomID -1, which Transfer2viewMAX skips.
    ''' </summary>
    Private Sub LoadFile()
        Dim chlValues As ArrayList = New ArrayList()
        Dim blnValid As Boolean
        Dim intA As Integer
        Dim intB As Integer = -1
        Dim strTemp() As String
        Dim evtRows As ImportEvent.EventItem
        Dim eviItem As ListViewItem
        Dim strDateFrom As String
        Dim strTimeFrom As String
        Dim strDateTo As String
        Dim strTimeTo As String
        Dim strDateTimeFrom As String
        Dim strDateTimeTo As String
        Dim intX As Integer
        Dim intY As Integer
        Dim strDataColumn() As String
        Dim intColID As Integer
        Dim intD As Integer
        Try
            lblImportFile.Text = gedSource.FilePath
            chlValues.Clear()
            ' The loop variable reuses chlValues, so each pass works on one row's ArrayList of
            ' column values.
            For Each chlValues In gedSource.EventDataArray
                blnValid = True
                ' Lets the form repaint while long files are processed.
                Application.DoEvents()
                intA += 1
                ' Grab values for fields
                evtRows = New ImportEvent.EventItem
                Try
                    ' Example: a schema of "0:InterfaceID,2:RoomName,5:Notes1" takes column 0 as
                    ' the ID, column 2 as the room and column 5 as the first note; field names not
                    ' listed in the Select Case below are ignored.
                    strTemp = Split(strIFCDataSchema, ",")
                    ' Per-row values are reset here so a field missing from the schema cannot
                    ' carry over from the previous row.
                    intB = -1
                    strDateFrom = ""
                    strTimeFrom = ""
                    strDateTo = ""
                    strTimeTo = ""
                    strDateTimeFrom = ""
                    strDateTimeTo = ""
                    For intX = 0 To UBound(strTemp)
                        Application.DoEvents()
                        strDataColumn = Split(strTemp(intX), ":")
                        ' A non-numeric index, a missing colon or an index past the end of the row
                        ' throws and is caught below, which marks the whole row invalid.
                        intColID = CInt(strDataColumn(0))
                        Select Case strDataColumn(1)
                            Case "InterfaceID"
                                evtRows.ID = chlValues(intColID).ToString
                            Case "RoomName"
                                evtRows.RoomName = chlValues(intColID).ToString
                                ' The room column's value is looked up against NVRoom.InterfaceID;
                                ' -1 means no match or a query error.
                                intB = CheckRoom(chlValues(intColID).ToString)
                                If intB = -1 Then blnValid = False
                            Case "Notes1"
                                evtRows.Notes1 = chlValues(intColID).ToString
                            Case "Notes2"
                                evtRows.Notes2 = chlValues(intColID).ToString
                            Case "Notes3"
                                evtRows.Notes3 = chlValues(intColID).ToString
                            Case "TimeStamp"
                                ' A non-numeric timestamp is dropped without affecting validity.
                                If IsNumeric(chlValues(intColID).ToString) Then
                                    evtRows.TimeStamp = chlValues(intColID).ToString
                                End If
                            Case "DateTimeFrom"
                                ' A combined date-and-time column is kept as text and used only
                                ' when no separate DateFrom or DateTo column supplies a date.
                                If IsDate(chlValues(intColID).ToString) Then strDateTimeFrom = chlValues(intColID).ToString
                            Case "DateTimeTo"
                                If IsDate(chlValues(intColID).ToString) Then strDateTimeTo = chlValues(intColID).ToString
                            Case "DateFrom"
                                ' Normalized to yyyy-MM-dd so it can be joined with the time text
                                ' below.
                                If IsDate(chlValues(intColID).ToString) Then strDateFrom = Format(DateValue(chlValues(intColID).ToString), "yyyy-MM-dd")
                            Case "TimeFrom"
                                ' A time that does not parse is kept as raw text; if the joined
                                ' string then fails CDate, the row becomes invalid.
                                If IsDate(chlValues(intColID).ToString) Then strTimeFrom = CDate(chlValues(intColID).ToString).ToShortTimeString Else strTimeFrom = chlValues(intColID).ToString
                            Case "DateTo"
                                If IsDate(chlValues(intColID).ToString) Then strDateTo = Format(DateValue(chlValues(intColID).ToString), "yyyy-MM-dd")
                            Case "TimeTo"
                                If IsDate(chlValues(intColID).ToString) Then strTimeTo = CDate(chlValues(intColID).ToString).ToShortTimeString Else strTimeTo = Trim(chlValues(intColID).ToString)
                        End Select
                    Next
                    ' A separate date takes precedence over DateTimeFrom: the result is the
                    ' yyyy-MM-dd date, a space and the time text, replacing any combined value.
                    If strDateFrom <> "" Then strDateTimeFrom = strDateFrom & " " & strTimeFrom
                    If strDateTo <> "" Then strDateTimeTo = strDateTo & " " & strTimeTo
                    ' CDate on an empty string throws, so a row with no usable start or end ends
                    ' up in the Catch and is invalid.
                    evtRows.DateTimeFrom = CDate(strDateTimeFrom)
                    evtRows.DateTimeTo = CDate(strDateTimeTo)
                    ' Window test: the event must start before now plus nudDays days and end after
                    ' now. Example with nudDays = 2: an event that started an hour ago and ends in
                    ' an hour passes, while one that has already ended, or starts in three days,
                    ' fails.
                    If Not (CDate(strDateTimeFrom) < DateAdd(DateInterval.Day, Convert.ToDouble(nudDays.Value), Now) And CDate(strDateTimeTo) > Now) Then blnValid = False
                Catch ex As Exception
                    ' A parse or lookup failure invalidates only this row; the loop goes on with
                    ' the next one.
                    blnValid = False
                    Console.WriteLine(ex.ToString)
                End Try
                ' RoomID carries the validity forward: the looked-up room for valid rows and -1
                ' otherwise, even when the room itself exists.
                If blnValid = True Then
                    intD = intD + 1
                    evtRows.RoomID = intB
                Else
                    evtRows.RoomID = -1
                End If
                eviItem = New ListViewItem
                ' The item text is the 1-based source row number.
                eviItem = lsvEvents.Items.Add((intA).ToString)
                If blnValid = False Then
                    lsvEvents.Items(lsvEvents.Items.Count - 1).ForeColor = Color.Red
                End If
                ' Odd row numbers get a tinted background so rows alternate in colour.
                If intA Mod 2 = 1 Then
                    lsvEvents.Items(lsvEvents.Items.Count - 1).BackColor = Color.FromArgb(255, 224, 240, 255)
                End If
                ' Adds one empty sub-item per column; together with the item text that gives one
                ' more slot than needed, so indices 1 to 7 below always exist.
                For intY = 1 To lsvEvents.Columns.Count
                    eviItem.SubItems.Add("")
                Next
                eviItem.SubItems(1).Text = evtRows.ID
                eviItem.SubItems(2).Text = evtRows.RoomName
                eviItem.SubItems(3).Text = evtRows.DateTimeFrom.ToString
                eviItem.SubItems(4).Text = evtRows.DateTimeTo.ToString
                eviItem.SubItems(5).Text = evtRows.Notes1
                eviItem.SubItems(6).Text = evtRows.Notes2
                eviItem.SubItems(7).Text = evtRows.Notes3
                eviItem.ImageIndex = 0

                ' Add Event object to collection
                evcImport.Add(evtRows)
            Next
            chlValues = Nothing
            ' The status shows valid and total counts, for example "7 of 10 events are valid for
            ' import".
            WriteStatus(Color.Green, intD.ToString & " of " & gedSource.EventDataArray.Count & " events are valid for import")
            ' Import is enabled only when at least one row is valid; the counters turn green when
            ' every row is valid and gold when some are not.
            If intD > 0 Then
                labTotalRows.Text = gedSource.EventDataArray.Count.ToString
                labValidEvents.Text = intD.ToString
                btnImport.Enabled = True
                If gedSource.EventDataArray.Count = intD Then
                    labTotalRows.BackColor = Color.LightGreen
                    labValidEvents.BackColor = Color.LightGreen
                Else
                    labTotalRows.BackColor = Color.Gold
                    labValidEvents.BackColor = Color.Gold
                End If
            Else
                ' With no valid row, the total count label stays empty.
                labValidEvents.Text = "0"
                labValidEvents.BackColor = Color.Crimson
                btnImport.Enabled = False
            End If
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the preview, counters, file label and status log and disables Import. evcImport is
    ''' not cleared here; btnOpenFile_Click does that.
    ''' </summary>
    Private Sub ResetForm()
        lsvEvents.Items.Clear()
        labTotalRows.BackColor = Color.FromKnownColor(KnownColor.Control)
        labTotalRows.Text = ""
        labValidEvents.BackColor = Color.FromKnownColor(KnownColor.Control)
        labValidEvents.Text = ""
        labImportedEvents.BackColor = Color.FromKnownColor(KnownColor.Control)
        labImportedEvents.Text = ""
        btnImport.Enabled = False
        lblImportFile.Text = ""
        rtbStatus.Clear()
    End Sub

    ''' <summary>
    ''' Returns the ID of the first NVRoom row whose InterfaceID equals the given value, or -1 when
    ''' none matches or the query fails.
    ''' </summary>
    Private Function CheckRoom(ByVal strInterfaceID As String) As Integer
        Dim cmdCommand As SqlCommand
        Dim conConnection As SqlConnection = New SqlConnection
        cmdCommand = Nothing
        Dim drrReader As SqlDataReader = Nothing
        Dim strQuery As String
        Dim intID As Integer = -1
        Try
            conConnection.ConnectionString = strDBConnection
            conConnection.Open()
            strQuery = "select "
            strQuery += "ID, Name "
            strQuery += "from NVRoom "
            strQuery += "where InterfaceID = @InterfaceID "
            cmdCommand = New SqlCommand(strQuery, conConnection)
            cmdCommand.Parameters.AddWithValue("@InterfaceID", If(strInterfaceID, ""))
            ' CloseConnection closes the connection as soon as the reader is closed.
            drrReader = cmdCommand.ExecuteReader(CommandBehavior.CloseConnection)
            If drrReader.Read = True Then
                intID = CInt(drrReader.Item("ID").ToString)
            End If
            drrReader.Close()
            cmdCommand.Dispose()
        Catch ex As Exception
            intID = -1
            Console.WriteLine(ex.ToString)
        Finally
            If drrReader IsNot Nothing Then If Not drrReader.IsClosed Then drrReader.Close()
            If cmdCommand IsNot Nothing Then cmdCommand.Dispose()
            If conConnection IsNot Nothing Then
                If conConnection.State <> ConnectionState.Closed Then conConnection.Close()
                conConnection.Dispose()
            End If
        End Try
        Return intID
    End Function

    ''' <summary>
    ''' Disables Import before the transfer so the same preview is not written twice; only a new
    ''' file load enables it again. The returned text is logged: empty on success, the full
    ''' exception text on failure.
    ''' </summary>
    Private Sub btnImport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnImport.Click
        btnImport.Enabled = False
        WriteStatus(Color.Black, Transfer2viewMAX())
    End Sub

    ''' <summary>
    ''' Writes the events in evcImport with a known room to NVInfoBoard. It first refreshes the time
    ''' offsets through ReadConfig and stops with that error text if this fails. With chkClearRoom
    ''' each affected room is emptied first and events are added regardless of overlaps; otherwise
    ''' an overlapping entry is either replaced (chkOverwriteOld) or reported, and the event is
    ''' skipped. Returns an empty string or the exception text.
    ''' </summary>
    Public Function Transfer2viewMAX() As String
        Dim strResult As String = ""
        Dim intA As Integer = 0
        Dim chlRecord As ArrayList = New ArrayList()
        Dim conConnection As SqlConnection = New SqlConnection
        Dim cmdCommand As SqlCommand = Nothing
        Dim drrReader As SqlDataReader = Nothing
        Try
            conConnection.ConnectionString = strDBConnection
            conConnection.Open()
            Dim strQuery As String = "select "
            strQuery += "InterfaceID, CCMID, RoomID, DateCreated, DateTimeFrom, DateTimeTo, RoomName, "
            strQuery += "PublishingType, CustomerName, DisplayText, Notes1, Notes2, Notes3, Status, CheckSum "
            strQuery += "from NVInterface "
            strQuery += "where Status = '1' "
            cmdCommand = New SqlCommand(strQuery, conConnection)
            drrReader = cmdCommand.ExecuteReader()
            Do
            Loop While drrReader.Read
            ' ReadConfig fills the offset fields and next-day settings that AddInfoBoard uses, so
            ' it must run before any insert.
            strResult = ReadConfig()
            If strResult <> "" Then
                Throw New Exception(strResult)
            End If
            ' All deletions finish before the insert loop starts; otherwise a second event for the
            ' same room would wipe the first one just added.
            If chkClearRoom.Checked Then
                For Each evtRecord As ImportEvent.EventItem In evcImport
                    ' RoomID -1 marks rows that LoadFile found invalid, so they are skipped here
                    ' and in the next loop.
                    If evtRecord.RoomID > 0 Then
                        Dim intX As Integer = DeleteRoomEvents(evtRecord.RoomID)
                        If intX > 0 Then WriteStatus(Color.Black, intX & " events deleted from room '" & evtRecord.RoomName & "'")
                        RoomChanged(evtRecord.RoomID)
                    End If
                Next
            End If
            For Each eviRecord As ImportEvent.EventItem In evcImport
                If eviRecord.RoomID > 0 Then
                    ' Returns the ID of one overlapping entry or -1; a failed query also yields
                    ' -1, so the event is then treated as free.
                    Dim intExists As Integer = CheckOverlapping(eviRecord.RoomID, eviRecord.DateTimeFrom, eviRecord.DateTimeTo)
                    If chkClearRoom.Checked Then
                        ' RoomChanged was already called for this room in the clearing loop above.
                        If AddInfoBoard(eviRecord) > 0 Then intA += 1
                    Else
                        If intExists > 0 Then
                            If chkOverwriteOld.Checked Then
                                WriteStatus(Color.Black, "Overwrite existing event: " & intExists)
                                ' Only the one entry reported by CheckOverlapping is deleted; any
                                ' further entries the new event overlaps stay.
                                If intExists > 0 Then DeleteInfoBoard(intExists)
                                If AddInfoBoard(eviRecord) > 0 Then
                                    intA += 1
                                    RoomChanged(eviRecord.RoomID)
                                End If
                            Else
                                If intExists > 0 Then
                                    ' The event is skipped and not counted, which shows up below
                                    ' as a shortfall against the valid count.
                                    WriteStatus(Color.Red, "Overlapping events: " & intExists)
                                Else
                                    If AddInfoBoard(eviRecord) > 0 Then
                                        intA += 1
                                        RoomChanged(eviRecord.RoomID)
                                    End If
                                End If
                            End If
                        Else
                            If AddInfoBoard(eviRecord) > 0 Then
                                intA += 1
                                RoomChanged(eviRecord.RoomID)
                            End If
                        End If
                    End If
                End If
            Next
            WriteStatus(Color.DarkGreen, intA.ToString & " events successfully imported")
            labTotalRows.BackColor = Color.FromKnownColor(KnownColor.Control)
            If intA > 0 Then
                labImportedEvents.Text = intA.ToString
                ' Compares with the valid count from LoadFile: for example, 8 valid and 6 imported
                ' gives gold counters and a message that 2 events couldn't be imported.
                If intA = CInt(labValidEvents.Text) Then
                    labImportedEvents.BackColor = Color.LightGreen
                    labValidEvents.BackColor = Color.LightGreen
                    MsgBox("Event import successful", MsgBoxStyle.Information, "Import Report")
                Else
                    labImportedEvents.BackColor = Color.Gold
                    labValidEvents.BackColor = Color.Gold
                    MsgBox((CInt(labValidEvents.Text) - intA).ToString & " event(s) couldn't be imported", MsgBoxStyle.Exclamation, "Import Report")
                End If
            Else
                labImportedEvents.BackColor = Color.Crimson
                MsgBox("Error importing events", MsgBoxStyle.Critical, "Import Report")
            End If
            ' Runs only after at least one insert: resets the big-display flag in NVConfig through
            ' SetUpdateFlag and sets UpdateComplete on frmEventOverview to False.
            If intA > 0 Then
                SetUpdateFlag()
                frmEventOverview.UpdateComplete = False
            End If
            drrReader.Close()
            cmdCommand.Dispose()
        Catch ex As Exception
            ' Otherwise: Error
            strResult = ex.ToString()
            Console.WriteLine(ex.ToString)
        Finally
            If drrReader IsNot Nothing Then If Not drrReader.IsClosed Then drrReader.Close()
            If cmdCommand IsNot Nothing Then cmdCommand.Dispose()
            If conConnection IsNot Nothing Then
                If conConnection.State <> ConnectionState.Closed Then conConnection.Close()
                conConnection.Dispose()
            End If
        End Try
        Return strResult
    End Function

    ''' <summary>
    ''' Reloads the schema, the four minute offsets and the next-day publishing settings from the
    ''' first NVConfig row. Returns an empty string on success. A missing row, a null that CInt,
    ''' CBool or CDate cannot convert, or a connection error returns the exception text instead.
    ''' </summary>
    Private Function ReadConfig() As String
        Dim strResult As String = ""
        Dim conConnection As SqlConnection = New SqlConnection
        Dim cmdCommand As SqlCommand = Nothing
        Dim drrReader As SqlDataReader = Nothing
        Try
            conConnection.ConnectionString = strDBConnection
            conConnection.Open()
            Dim strQuery As String = "select "
            strQuery += "IFCDataSchema, EventNextDayPublishEnabled, EventNextDayPublishTime, "
            strQuery += "PublicPreStartTime, PublicPostEndTime, PreStartTime, PostEndTime "
            strQuery += "from NVConfig "
            cmdCommand = New SqlCommand(strQuery, conConnection)
            drrReader = cmdCommand.ExecuteReader
            If drrReader.Read Then
                ' Read global configuration parameters
                strIFCDataSchema = drrReader.Item("IFCDataSchema").ToString
                intPublicPreStart = CInt(drrReader.Item("PublicPreStartTime"))
                intPublicPostEnd = CInt(drrReader.Item("PublicPostEndTime"))
                intPreStart = CInt(drrReader.Item("PreStartTime"))
                intPostEnd = CInt(drrReader.Item("PostEndTime"))
                bolEventNextDay = CBool(drrReader.Item("EventNextDayPublishEnabled"))
                ' Only the time of day of this value is used, in AddInfoBoard.
                datEventNextDayTime = CDate(drrReader.Item("EventNextDayPublishTime"))
            Else
                Throw New Exception("Configuration parameters not available")
            End If
            drrReader.Close()
            cmdCommand.Dispose()
        Catch ex As Exception
            ' Otherwise: Error
            strResult = ex.ToString()
            Console.WriteLine(ex.ToString)
        Finally
            If drrReader IsNot Nothing Then If Not drrReader.IsClosed Then drrReader.Close()
            If cmdCommand IsNot Nothing Then cmdCommand.Dispose()
            If conConnection IsNot Nothing Then
                If conConnection.State <> ConnectionState.Closed Then conConnection.Close()
                conConnection.Dispose()
            End If
        End Try
        Return strResult
    End Function

    ''' <summary>
    ''' Returns "ID;Name" of the first NVRoom row with the given InterfaceID, for example "12;Room
    ''' 1", or Nothing when none matches or the query fails.
    ''' </summary>
    Private Function GetRoomDetails(ByVal strInterfaceID As String) As String
        Dim cmdCommand As SqlCommand
        Dim conConnection As SqlConnection = New SqlConnection
        cmdCommand = Nothing
        Dim drrReader As SqlDataReader = Nothing
        Dim strQuery As String
        Dim strResult As String
        Try
            conConnection.ConnectionString = strDBConnection
            conConnection.Open()
            strQuery = "select "
            strQuery += "ID, Name "
            strQuery += "from NVRoom "
            strQuery += "where InterfaceID = @InterfaceID "
            cmdCommand = New SqlCommand(strQuery, conConnection)
            cmdCommand.Parameters.AddWithValue("@InterfaceID", If(strInterfaceID, ""))
            drrReader = cmdCommand.ExecuteReader(CommandBehavior.CloseConnection)
            If drrReader.Read = True Then
                strResult = drrReader.Item("ID").ToString & ";" & drrReader.Item("Name").ToString
            Else
                strResult = Nothing
            End If
            drrReader.Close()
            cmdCommand.Dispose()
        Catch ex As Exception
            strResult = Nothing
            Console.WriteLine(ex.ToString)
        Finally
            If drrReader IsNot Nothing Then If Not drrReader.IsClosed Then drrReader.Close()
            If cmdCommand IsNot Nothing Then cmdCommand.Dispose()
            If conConnection IsNot Nothing Then
                If conConnection.State <> ConnectionState.Closed Then conConnection.Close()
                conConnection.Dispose()
            End If
        End Try
        Return strResult
    End Function

    ''' <summary>
    ''' Returns the ID of an existing NVInfoBoard entry in the room that overlaps the given period,
    ''' or -1 when there is none or the query fails. Entries in rooms whose MultiOccupancy is
    ''' anything other than 0 or null never count as overlapping.
    ''' </summary>
    Private Function CheckOverlapping(ByVal intRoomID As Integer, _
    ByVal datDateTimeFrom As DateTime, _
    ByVal datDateTimeTo As DateTime) As Integer
        Dim cmdCommand As SqlCommand
        Dim conConnection As SqlConnection = New SqlConnection
        cmdCommand = Nothing
        Dim drrReader As SqlDataReader = Nothing
        Dim strQuery As String
        Dim intResult As Integer = -1
        ' Formatted as yyyy-MM-dd HH:mm:ss, the same fixed-width layout as SQL Server style 120,
        ' so the text comparisons in the query order the same way as the times do.
        Dim strDateFrom As String = Format(datDateTimeFrom, "yyyy-MM-dd HH:mm:ss")
        Dim strDateTo As String = Format(datDateTimeTo, "yyyy-MM-dd HH:mm:ss")
        Try
            conConnection.ConnectionString = strDBConnection
            conConnection.Open()
            strQuery = "select "
            strQuery += "NVInfoBoard.ID as InfoboardID "
            strQuery += "from NVInfoBoard, NVRoom "
            strQuery += "where NVInfoBoard.NVRoomID = NVRoom.ID "
            strQuery += "and NVRoom.ID = " & intRoomID & " "
            strQuery += "and (MultiOccupancy = 0 "
            strQuery += "or MultiOccupancy is null) "
            ' Three overlap cases, inclusive through BETWEEN: the new start lies inside an entry,
            ' the new end lies inside it, or the new period encloses it. Example with an entry
            ' from 10:00 to 12:00 on the same day: 11:00–13:00 and 09:00–11:00 match, 09:00–13:00
            ' matches through the third case, and 12:00–14:00 also matches because the bounds are
            ' inclusive. The entry times compared are Datetime_From and Datetime_To, which
            ' AddInfoBoard stores with the pre-start and post-end offsets applied.
            strQuery += "and (("
            strQuery += "CONVERT(varchar,'" & strDateFrom & "',120) "
            strQuery += "between CONVERT(varchar, NVInfoBoard.Datetime_From, 120) "
            strQuery += "and CONVERT(varchar, NVInfoBoard.Datetime_To, 120) "
            strQuery += "or "
            strQuery += "CONVERT(varchar,'" & strDateTo & "',120) "
            strQuery += "between CONVERT(varchar, NVInfoBoard.Datetime_From, 120) "
            strQuery += "and CONVERT(varchar, NVInfoBoard.Datetime_To, 120) "
            strQuery += "or "
            strQuery += "CONVERT(varchar,'" & strDateFrom & "',120) < CONVERT(varchar, NVInfoBoard.Datetime_From, 120) "
            strQuery += "and CONVERT(varchar,'" & strDateTo & "',120) > CONVERT(varchar, NVInfoBoard.Datetime_To, 120))) "
            cmdCommand = New SqlCommand(strQuery, conConnection)
            drrReader = cmdCommand.ExecuteReader()
            ' Only the first returned row is read, and the query has no ORDER BY, so with several
            ' overlaps any one of their IDs may come back.
            If drrReader.Read Then
                intResult = CInt(drrReader.Item("InfoboardID"))
            End If
            drrReader.Close()
            cmdCommand.Dispose()
        Catch ex As Exception
            ' Otherwise: error
            intResult = -1
            Console.WriteLine(ex.ToString)
        Finally
            If drrReader IsNot Nothing Then If Not drrReader.IsClosed Then drrReader.Close()
            If cmdCommand IsNot Nothing Then cmdCommand.Dispose()
            If conConnection IsNot Nothing Then
                If conConnection.State <> ConnectionState.Closed Then conConnection.Close()
                conConnection.Dispose()
            End If
        End Try
        Return intResult
    End Function

    ''' <summary>
    ''' Inserts one NVInfoBoard entry for the event and returns its new ID, or -1 on any failure.
    ''' Display text and icons come from the NVCustomers row whose Name matches Notes1; without a
    ''' match, Notes1 itself becomes the display text and both icons are null. The template comes
    ''' from the event's room.
    ''' </summary>
    Private Function AddInfoBoard(ByVal eviImport As ImportEvent.EventItem) As Integer
        Dim bytLargeImage() As Byte = Nothing
        Dim bytSmallImage() As Byte = Nothing
        Dim cmdCommand As SqlCommand
        Dim conConnection As SqlConnection = New SqlConnection
        Dim strQuery As String
        Dim intTemplateID As Integer = 0
        Dim drrReader As SqlDataReader = Nothing
        Dim intInfoID As Integer = -1
        Dim strDisplayText As String = ""
        Dim datPublicFrom As DateTime = Nothing
        cmdCommand = Nothing
        drrReader = Nothing
        Try
            conConnection.ConnectionString = strDBConnection
            conConnection.Open()
            strQuery = "select "
            strQuery += "ID, Name, PublicDisplay, Image_Large, Image_Small "
            strQuery += "from NVCustomers "
            strQuery += "where Name = @Name "
            cmdCommand = New SqlCommand(strQuery, conConnection)
            ' Apostrophes in Notes1 are replaced by an acute accent before matching, so only
            ' customer names stored in that form match.
            cmdCommand.Parameters.AddWithValue("@Name", If(Replace(eviImport.Notes1, "'", "´"), ""))
            drrReader = cmdCommand.ExecuteReader()
            If drrReader.Read Then
                WriteStatus(Color.Blue, "InterfaceID: " & eviImport.ID & " ... Customer found: '" & eviImport.Notes1 & "'")
                If Not IsDBNull(drrReader.Item("Image_large")) Then bytLargeImage = CType(drrReader.Item("Image_large"), Byte())
                If Not IsDBNull(drrReader.Item("Image_small")) Then bytSmallImage = CType(drrReader.Item("Image_small"), Byte())
                If Not IsDBNull(drrReader.Item("PublicDisplay")) Then strDisplayText = drrReader.Item("PublicDisplay").ToString
            Else
                strDisplayText = eviImport.Notes1
            End If
            drrReader.Close()
            cmdCommand.Dispose()
            strQuery = "select "
            strQuery += "NVTemplateID "
            strQuery += "from NVRoom "
            strQuery += "where ID = " & eviImport.RoomID
            cmdCommand = New SqlCommand(strQuery, conConnection)
            drrReader = cmdCommand.ExecuteReader
            ' A room without a template gives -1; if the room row is missing altogether, the
            ' template stays 0.
            If drrReader.Read Then
                If Not IsDBNull(drrReader.Item("NVTemplateID")) Then
                    intTemplateID = CInt(drrReader.Item("NVTemplateID"))
                Else
                    intTemplateID = -1
                End If
            End If
            drrReader.Close()
            cmdCommand.Dispose()
            ' In next-day mode, an event dated after today becomes public today at the configured
            ' time; any other event becomes public from yesterday at that time, so it is already
            ' public. Example with a configured 18:00: tomorrow's event is public from 18:00
            ' today. Without next-day mode, the public start is the event start minus
            ' intPublicPreStart minutes, so 30 minutes before a 10:00 start gives 09:30.
            If bolEventNextDay Then
                If DateValue(eviImport.DateTimeFrom.ToString) > DateValue(Now.ToString) Then
                    ' Date and time are joined as text and reparsed, so this depends on CDate
                    ' reading the current culture's date and short time formats.
                    datPublicFrom = CDate(DateValue(Now.ToString) & " " & datEventNextDayTime.ToShortTimeString)
                Else
                    datPublicFrom = CDate(DateValue(Now.AddDays(-1).ToString) & " " & datEventNextDayTime.ToShortTimeString)
                End If
            Else
                datPublicFrom = eviImport.DateTimeFrom.AddMinutes(0 - intPublicPreStart)
            End If
            strQuery = "INSERT "
            strQuery += "NVInfoBoard ("
            strQuery += "PublicDatetime_From, PublicDatetime_To, "
            strQuery += "Datetime_From, Datetime_To, EventDTtime_From, EventDTtime_To, "
            strQuery += "NVRoomID, Status, Description, CCMID, InterfaceID, Icon, PDIcon, NVTemplateID, "
            strQuery += "BigDisplayText, BigDisplayText2, BigDisplayText3, "
            strQuery += "RoomDisplayText, RoomDisplayText2, RoomDisplayText3 ) "
            strQuery += "VALUES ("
            strQuery += "@PublicDatetime_From, @PublicDatetime_To, "
            strQuery += "@Datetime_From, @Datetime_To, @EventDTtime_From, @EventDTtime_To, "
            strQuery += "@NVRoomID, @Status, @Description, @CCMID, @InterfaceID, @Icon, @PDIcon, @NVTemplateID, "
            strQuery += "@BigDisplayText, @BigDisplayText2, @BigDisplayText3, "
            strQuery += "@RoomDisplayText, @RoomDisplayText2, @RoomDisplayText3 ) "
            ' The SELECT runs in the same batch and reads @@IDENTITY, so ExecuteScalar returns the
            ' ID created by this INSERT.
            strQuery += "SELECT id FROM NVInfoBoard WHERE id = @@IDENTITY"
            cmdCommand = New SqlCommand(strQuery, conConnection)
            With cmdCommand
                ' Three period pairs are stored: the public period with the public offsets,
                ' Datetime_From and Datetime_To with the pre-start and post-end offsets, and the
                ' unchanged event times.
                .Parameters.Add(New SqlParameter("@PublicDatetime_From", SqlDbType.DateTime, 8)).Value = datPublicFrom
                .Parameters.Add(New SqlParameter("@PublicDatetime_To", SqlDbType.DateTime, 8)).Value = eviImport.DateTimeTo.AddMinutes(intPublicPostEnd)
                .Parameters.Add(New SqlParameter("@Datetime_From", SqlDbType.DateTime, 8)).Value = eviImport.DateTimeFrom.AddMinutes(0 - intPreStart)
                .Parameters.Add(New SqlParameter("@Datetime_To", SqlDbType.DateTime, 8)).Value = eviImport.DateTimeTo.AddMinutes(intPostEnd)
                .Parameters.Add(New SqlParameter("@EventDTtime_From", SqlDbType.DateTime, 8)).Value = eviImport.DateTimeFrom
                .Parameters.Add(New SqlParameter("@EventDTtime_To", SqlDbType.DateTime, 8)).Value = eviImport.DateTimeTo
                .Parameters.Add(New SqlParameter("@NVRoomID", SqlDbType.Int)).Value = eviImport.RoomID
                ' New entries get status N and CCMID -1.
                .Parameters.Add(New SqlParameter("@Status", SqlDbType.Char)).Value = "N"
                .Parameters.Add(New SqlParameter("@NVTemplateID", SqlDbType.Int)).Value = intTemplateID
                .Parameters.Add(New SqlParameter("@BigDisplayText", SqlDbType.VarChar, 255)).Value = strDisplayText
                .Parameters.Add(New SqlParameter("@BigDisplayText2", SqlDbType.VarChar, 255)).Value = eviImport.Notes2
                .Parameters.Add(New SqlParameter("@BigDisplayText3", SqlDbType.VarChar, 255)).Value = eviImport.Notes3
                .Parameters.Add(New SqlParameter("@RoomDisplayText", SqlDbType.VarChar, 255)).Value = strDisplayText
                .Parameters.Add(New SqlParameter("@RoomDisplayText2", SqlDbType.VarChar, 255)).Value = eviImport.Notes2
                .Parameters.Add(New SqlParameter("@RoomDisplayText3", SqlDbType.VarChar, 255)).Value = eviImport.Notes3
                .Parameters.Add(New SqlParameter("@CCMID", SqlDbType.Int)).Value = -1
                .Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.VarChar, 30)).Value = eviImport.ID
                .Parameters.Add(New SqlParameter("@Description", SqlDbType.VarChar, 255)).Value = "Import Entry: " & eviImport.ID
                ' A missing customer image is stored as a database null rather than an empty
                ' array.
                If bytLargeImage IsNot Nothing Then
                    .Parameters.Add(New SqlParameter("@Icon", SqlDbType.Image)).Value = bytLargeImage
                Else
                    .Parameters.Add(New SqlParameter("@Icon", SqlDbType.Image)).Value = DBNull.Value
                End If
                If bytSmallImage IsNot Nothing Then
                    .Parameters.Add(New SqlParameter("@PDIcon", SqlDbType.Image)).Value = bytSmallImage
                Else
                    .Parameters.Add(New SqlParameter("@PDIcon", SqlDbType.Image)).Value = DBNull.Value
                End If
            End With
            ' CInt fails if no ID comes back; the Catch then leaves the result at -1, which
            ' callers count as not imported.
            intInfoID = CInt(cmdCommand.ExecuteScalar)
            cmdCommand.Dispose()
        Catch ex As Exception
            ' Otherwise: error
            Console.WriteLine(ex.ToString)
        Finally
            If drrReader IsNot Nothing Then If Not drrReader.IsClosed Then drrReader.Close()
            If cmdCommand IsNot Nothing Then cmdCommand.Dispose()
            If conConnection IsNot Nothing Then
                If conConnection.State <> ConnectionState.Closed Then conConnection.Close()
                conConnection.Dispose()
            End If
        End Try
        Return intInfoID
    End Function

    ''' <summary>
    ''' Deletes one NVInfoBoard entry together with its NVFTPUpload and NVImages rows, removing the
    ''' dependent rows before the entry they refer to. Errors are only logged, so a failure part-way
    ''' can leave some of the rows already deleted.
    ''' </summary>
    Private Sub DeleteInfoBoard(ByVal intInfoID As Integer)
        Dim cmdCommand As SqlCommand = Nothing
        Dim conConnection As SqlConnection = New SqlConnection
        Dim strQuery As String
        Try
            conConnection.ConnectionString = strDBConnection
            conConnection.Open()
            strQuery = "DELETE FROM NVFTPUpload WHERE NVInfoBoardID = " & intInfoID
            cmdCommand = New SqlCommand(strQuery, conConnection)
            cmdCommand.ExecuteNonQuery()
            cmdCommand.Dispose()
            strQuery = "DELETE FROM NVImages WHERE NVInfoBoardID = " & intInfoID
            cmdCommand = New SqlCommand(strQuery, conConnection)
            cmdCommand.ExecuteNonQuery()
            cmdCommand.Dispose()
            strQuery = "DELETE FROM NVInfoBoard WHERE ID = " & intInfoID
            cmdCommand = New SqlCommand(strQuery, conConnection)
            cmdCommand.ExecuteNonQuery()
            cmdCommand.Dispose()
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
        Finally
            If cmdCommand IsNot Nothing Then cmdCommand.Dispose()
            If conConnection IsNot Nothing Then
                If conConnection.State <> ConnectionState.Closed Then conConnection.Close()
                conConnection.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Deletes every NVInfoBoard entry of the room along with their upload and image rows, in the
    ''' same dependent-first order as DeleteInfoBoard. Returns the number of NVInfoBoard rows
    ''' deleted, or 0 on error even if earlier deletes succeeded.
    ''' </summary>
    Private Function DeleteRoomEvents(ByVal intRoomID As Integer) As Integer
        Dim intRows As Integer = 0
        Dim cmdCommand As SqlCommand = Nothing
        Dim conConnection As SqlConnection = New SqlConnection
        Dim strQuery As String
        Try
            conConnection.ConnectionString = strDBConnection
            conConnection.Open()
            strQuery = "delete from NVFTPUpload "
            strQuery += "where NVInfoBoardID in ("
            strQuery += "select ID from NVInfoBoard where NVInfoBoard.NVRoomID = " & intRoomID.ToString
            strQuery += ")"
            cmdCommand = New SqlCommand(strQuery, conConnection)
            cmdCommand.ExecuteNonQuery()
            cmdCommand.Dispose()
            strQuery = "delete from NVImages "
            strQuery += "where NVInfoBoardID in ("
            strQuery += "select ID from NVInfoBoard where NVInfoBoard.NVRoomID = " & intRoomID.ToString
            strQuery += ")"
            cmdCommand = New SqlCommand(strQuery, conConnection)
            cmdCommand.ExecuteNonQuery()
            cmdCommand.Dispose()
            strQuery = "delete from NVInfoBoard "
            strQuery += "where NVRoomID = " & intRoomID.ToString
            cmdCommand = New SqlCommand(strQuery, conConnection)
            intRows = cmdCommand.ExecuteNonQuery()
            cmdCommand.Dispose()
        Catch ex As Exception
            intRows = 0
            Console.WriteLine(ex.ToString)
        Finally
            If cmdCommand IsNot Nothing Then cmdCommand.Dispose()
            If conConnection IsNot Nothing Then
                If conConnection.State <> ConnectionState.Closed Then conConnection.Close()
                conConnection.Dispose()
            End If
        End Try
        Return intRows
    End Function

    ''' <summary>
    ''' The colour is set before appending so the appended text is drawn in it; each message ends
    ''' with a line break.
    ''' </summary>
    Private Sub WriteStatus(ByVal colText As Color, ByVal strText As String)
        rtbStatus.SelectionColor = colText
        rtbStatus.AppendText(strText)
        rtbStatus.AppendText(Environment.NewLine)
    End Sub

    ''' <summary>
    ''' Sets NVRoom.Changed to 1 for a room whose events were added or deleted by this form.
    ''' </summary>
    Private Sub RoomChanged(ByVal intRoomID As Integer)
        Dim cmdCommand As SqlCommand = Nothing
        Dim conConnection As SqlConnection = New SqlConnection
        Dim strQuery As String
        Try
            conConnection.ConnectionString = strDBConnection
            conConnection.Open()
            strQuery = "update "
            strQuery += "NVRoom set "
            strQuery += "Changed = 1 "
            strQuery += "where ID = " & intRoomID.ToString & " "
            cmdCommand = New SqlCommand(strQuery, conConnection)
            cmdCommand.ExecuteNonQuery()
            cmdCommand.Dispose()
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
        Finally
            If cmdCommand IsNot Nothing Then cmdCommand.Dispose()
            If conConnection IsNot Nothing Then
                If conConnection.State <> ConnectionState.Closed Then conConnection.Close()
                conConnection.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Sets BigDisplayUpdated to 0 on every NVConfig row, since the statement has no WHERE clause.
    ''' </summary>
    Public Sub SetUpdateFlag()
        Dim cmdCommand As SqlCommand = Nothing
        Dim conConnection As SqlConnection = New SqlConnection
        Dim strQuery As String
        Try
            conConnection.ConnectionString = strDBConnection
            conConnection.Open()
            strQuery = "update "
            strQuery += "NVConfig set "
            strQuery += "BigDisplayUpdated = 0 "
            cmdCommand = New SqlCommand(strQuery, conConnection)
            cmdCommand.ExecuteNonQuery()
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
        Finally
            If cmdCommand IsNot Nothing Then cmdCommand.Dispose()
            If conConnection IsNot Nothing Then
                If conConnection.State <> ConnectionState.Closed Then conConnection.Close()
                conConnection.Dispose()
            End If
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Drops the reference to the file reader when the form closes.
    ''' </summary>
    Private Sub frmDataImport_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        gedSource = Nothing
    End Sub

    ''' <summary>
    ''' Changing the day window clears the preview and disables Import, so the file must be reopened
    ''' and revalidated against the new window.
    ''' </summary>
    Private Sub nudDays_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudDays.ValueChanged
        ResetForm()
    End Sub

    ''' <summary>
    ''' Overwriting plays no part when rooms are cleared first, so that option is disabled while
    ''' clearing is on.
    ''' </summary>
    Private Sub chkClearRoom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkClearRoom.CheckedChanged
        If chkClearRoom.Checked Then
            chkOverwriteOld.Enabled = False
        Else
            chkOverwriteOld.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Shows the details panel in a taller window, hides it in the compact one, and recentres the
    ''' form over its parent either way.
    ''' </summary>
    Private Sub chkDetails_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDetails.CheckedChanged
        If chkDetails.Checked Then
            panDetails.Visible = True
            Me.Height = 500
        Else
            panDetails.Visible = False
            Me.Height = 120
        End If
        CenterToParent()
    End Sub

#End Region

End Class
