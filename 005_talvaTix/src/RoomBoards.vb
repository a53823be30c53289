' Builds the room info-board screens for a list of display terminals, reading everything from SQL
' Server through queries assembled as text. Create drives the run: for each terminal it clears old
' image, movie and upload rows, shows a reset screen when no board is active right now, then walks
' every current or future board for the terminal and its child terminals in start-time order.
' GetInfoBoardData loads one board into an EventItem, hands it to CreateScreens, optionally looks
' up the next board in the same room for a next-event screen, and otherwise falls back to
' CreateDefaultScreens. The shared intOldInfoBoardID carries a next-board ID from one
' GetInfoBoardData call to a later one, which is why boards must arrive in start order. Each
' method catches its own exceptions, writes them to the console and the log, and returns without
' rethrowing. Option Strict Off lets the Object values from the data readers pass straight into
' Integer, Date and Byte() variables and parameters.
Option Strict Off
Imports System.Data.SqlClient
Imports talvaTix.viewMAXEvent
Imports System.IO
Public Class RoomBoards

#Region "Variables"
    Private Shared bolStandAlone As Boolean = True
    Private Shared bolSendDefaultScreen As Boolean
    Private Shared intTerminalID As Integer
    ''' <summary>
    ''' Shared between calls: -1 means no next board is pending; otherwise it holds the ID of the
    ''' board that an earlier GetInfoBoardData call found as the next event in the same room, so
    ''' that board's own call builds only its event-start screen.
    ''' </summary>
    Private Shared intOldInfoBoardID As Integer

    ''' <summary>
    ''' With an upper bound of 5 the array has six slots, indices 0 through 5.
    ''' </summary>
    Private Shared strInfoText(5) As String

    Private Shared intFTPUploadID As Integer
    ''' <summary>
    ''' Set at the end of each GetInfoBoardData call to the loaded board's event start time
    ''' (EventDtTime_From).
    ''' </summary>
    Private Shared datOldStartDate As Date
#End Region

    ''' <summary>
    ''' One connection is opened here for the per-terminal queries; every callee opens its own
    ''' connection, so nested calls never need this one while its reader is still open.
    ''' </summary>
    Public Shared Sub Create(ByVal viewMAXModule As String, ByVal strDBConnection As String, ByVal bolLicenseValid As Boolean, _
                            ByVal arrTerminals As ArrayList, ByVal bolShowNextEvent As Boolean, ByVal intPostEnd As Integer, _
                            ByVal intQuality As Integer, ByVal intBrightness As Integer, _
                            ByVal strDoNotShow As String, ByVal dblDefaultStartTime As Double, ByVal dblDefaultEndTime As Double)

        '****************************************************************************************
        'Purpose:  creates the Info board screens
        'Inputs:   ViewMAX Module, DBConnection, Terminal ID, Display Next Events, Post End, Quality, Brightness, DoNotShow
        'Outputs:  ---
        'Created:  2011-01-01
        '****************************************************************************************
        Dim intTerminalID As Integer = -1
        Dim strSQLTerminals As String = ""
        Try
            ' Reset once per run, not per terminal, so a next-board ID left by the last board of
            ' one terminal is still set when the first board of the following terminal is
            ' processed.
            intOldInfoBoardID = -1
            Using conSQL As New SqlConnection(strDBConnection)
                conSQL.Open()
                ' Each ArrayList element is an Object converted to Integer here; an element that
                ' cannot be converted throws, and the catch below then ends the run for all
                ' remaining terminals.
                For Each intTerminalID In arrTerminals
                    ' Old movie rows and their upload jobs are cleared first, then old default,
                    ' event and ad images with their upload jobs, before any new screen is built
                    ' for the terminal.
                    DeleteOldMovies(viewMAXModule, strDBConnection, intTerminalID)
                    DeleteOldFTPjobs(viewMAXModule, strDBConnection, intTerminalID)
                    ' Tests whether any board is active right now in the room of this terminal or
                    ' of any terminal whose parent is this one. Both sides are converted with
                    ' style 120, which gives yyyy-mm-dd hh:mi:ss text in 24-hour time, so the
                    ' string BETWEEN orders the same way the datetimes would.
                    strSQLTerminals = "select "
                    strSQLTerminals = strSQLTerminals & "NVInfoBoard.ID as InfoBoardID "
                    strSQLTerminals = strSQLTerminals & "from NVInfoBoard "
                    strSQLTerminals = strSQLTerminals & "inner join NVRoom "
                    strSQLTerminals = strSQLTerminals & "on NVInfoBoard.NVRoomID = NVRoom.ID "
                    strSQLTerminals = strSQLTerminals & "inner join NVTerminal "
                    strSQLTerminals = strSQLTerminals & "on NVRoom.ID = NVTerminal.NVRoomID "
                    strSQLTerminals = strSQLTerminals & "where (NVTerminal.ID = " & intTerminalID & " "
                    strSQLTerminals = strSQLTerminals & "or NVTerminal.NVParentTerminalID = " & intTerminalID & ") "
                    strSQLTerminals = strSQLTerminals & "and (Convert(varchar, getdate(), 120) "
                    strSQLTerminals = strSQLTerminals & "between CONVERT(varchar,NVInfoBoard.Datetime_From,120) "
                    strSQLTerminals = strSQLTerminals & "and CONVERT(varchar,NVInfoBoard.Datetime_To,120)) "
                    Using cmdSQLTerminals As New SqlCommand(strSQLTerminals, conSQL)
                        Using readSQLTerminals As SqlDataReader = cmdSQLTerminals.ExecuteReader
                            ' No active board means the terminal gets a reset screen; the loop
                            ' still goes on to the second query, so boards that start later are
                            ' built as well.
                            If readSQLTerminals.Read = False Then
                                ResetScreen(viewMAXModule, strDBConnection, bolLicenseValid, intTerminalID, _
                                               intQuality, intBrightness, dblDefaultStartTime, dblDefaultEndTime)
                            End If
                            readSQLTerminals.Close()
                        End Using
                    End Using
                    ' Selects boards that are active now or start later, for the same terminal
                    ' set. The OR sits inside the parentheses, so the terminal filter applies to
                    ' both cases. Ordering by DateTime_From ascending lets an intOldInfoBoardID
                    ' set while handling one board match a board handled later in this loop.
                    strSQLTerminals = "select "
                    strSQLTerminals = strSQLTerminals & "NVInfoBoard.ID as InfoBoardID, Datetime_From, Datetime_To "
                    strSQLTerminals = strSQLTerminals & "from NVInfoBoard "
                    strSQLTerminals = strSQLTerminals & "inner join NVRoom "
                    strSQLTerminals = strSQLTerminals & "on NVInfoBoard.NVRoomID = NVRoom.ID "
                    strSQLTerminals = strSQLTerminals & "inner join NVTerminal "
                    strSQLTerminals = strSQLTerminals & "on NVRoom.ID = NVTerminal.NVRoomID "
                    strSQLTerminals = strSQLTerminals & "where (NVTerminal.ID = " & intTerminalID & " "
                    strSQLTerminals = strSQLTerminals & "or NVTerminal.NVParentTerminalID = " & intTerminalID & ") "
                    strSQLTerminals = strSQLTerminals & "and (Convert(varchar, getdate(), 120) "
                    strSQLTerminals = strSQLTerminals & "between CONVERT(varchar,Datetime_From,120) "
                    strSQLTerminals = strSQLTerminals & "and CONVERT(varchar,Datetime_To,120) "
                    strSQLTerminals = strSQLTerminals & "or CONVERT(varchar,Datetime_From,120) >= Convert(varchar, getdate(), 120)) "
                    strSQLTerminals = strSQLTerminals & "order by DateTime_From asc"
                    Using cmdSQLTerminals As New SqlCommand(strSQLTerminals, conSQL)
                        Using readSQLTerminals As SqlDataReader = cmdSQLTerminals.ExecuteReader
                            ' GetInfoBoardData runs while this reader is still open; because it
                            ' opens its own connection, its queries do not compete with this
                            ' reader on conSQL.
                            While readSQLTerminals.Read
                                ' The reader values are passed as Object and converted at the
                                ' call; a NULL Datetime_To on a future board cannot be converted
                                ' to Date, and the exception ends the loop through the catch
                                ' below.
                                GetInfoBoardData(viewMAXModule, strDBConnection, bolLicenseValid, intTerminalID, readSQLTerminals("InfoBoardID"), _
                                                 readSQLTerminals("Datetime_From"), readSQLTerminals("Datetime_To"), _
                                                 bolShowNextEvent, intPostEnd, intQuality, intBrightness, _
                                                 strDoNotShow, dblDefaultStartTime, dblDefaultEndTime)
                            End While
                            readSQLTerminals.Close()
                        End Using
                    End Using
                Next
            End Using
        Catch ex As Exception
            ' A failure here stops the remaining terminals; failures inside the callees are caught
            ' there and never reach this handler.
            Console.WriteLine(ex.ToString)
            viewMAXLog.WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Loads one board, builds its screens and then chooses between a next-event screen and a
    ''' default screen. DateTimeFrom and DateTimeTo are the board's display window as read in
    ''' Create; they bound the next-board search below.
    ''' </summary>
    Private Shared Sub GetInfoBoardData(ByVal viewMAXModule As String, ByVal strDBConnection As String, ByVal bolLicenseValid As Boolean, _
                                         ByVal intTerminalID As Integer, ByVal intInfoBoardID As Integer, _
                                         ByVal DateTimeFrom As Date, ByVal DateTimeTo As Date, _
                                         ByVal bolShowNextEvent As Boolean, ByVal intPostEnd As Integer, _
                                         ByVal intQuality As Integer, ByVal intBrightness As Integer, _
                                         ByVal strDoNotShow As String, ByVal dblDefaultStartTime As Double, _
                                         ByVal dblDefaultEndTime As Double)

        '****************************************************************************************
        'Purpose:  creates the Info board screens
        'Inputs:   ViewMAX Module, DBConnection, Terminal ID, Display Next Events, Post End, Quality, Brightness, DoNotShow
        'Outputs:  ---
        'Created:  2011-01-01
        '****************************************************************************************

        Dim eviEventItem As New EventItem

        Dim strSQLInfoBoard As String = ""
        Try
            Using conSQL As New SqlConnection(strDBConnection)
                conSQL.Open()
                ' Reads the board and its room by board ID; if no row comes back, no screen is
                ' built for the board itself.
                strSQLInfoBoard = "select "
                strSQLInfoBoard &= "NVRoom.ID RoomID, NVRoom.Name RoomName, NVRoom.Description RoomText, NVRoom.Symbol RoomSymbol, "
                strSQLInfoBoard &= "NVInfoBoard.ID InfoBoardID, NVInfoBoard.NVTemplateID TemplateID, "
                strSQLInfoBoard &= "RoomDisplayText, RoomDisplayText2, RoomDisplayText3, "
                strSQLInfoBoard &= "DateTime_From, EventDtTime_From, EventDtTime_To, Icon "
                strSQLInfoBoard &= "from NVInfoBoard "
                strSQLInfoBoard &= "inner join NVRoom "
                strSQLInfoBoard &= "on NVInfoBoard.NVRoomID = NVRoom.ID "
                strSQLInfoBoard &= "where NVInfoBoard.ID = " & intInfoBoardID.ToString() & " "
                Using cmdSQLInfoBoard As New SqlCommand(strSQLInfoBoard, conSQL)
                    Using readSQLInfoBoard As SqlDataReader = cmdSQLInfoBoard.ExecuteReader
                        If readSQLInfoBoard.Read Then
                            With eviEventItem
                                ' Numeric and date columns are assigned without a NULL check, so a
                                ' NULL there throws; the text columns below go through ToString,
                                ' which turns a DBNull into an empty string.
                                .ID = readSQLInfoBoard("InfoBoardID")
                                .RoomID = readSQLInfoBoard("RoomID")
                                .TemplateID = readSQLInfoBoard("TemplateID")
                                .RoomName = readSQLInfoBoard("RoomName").ToString
                                .RoomText = readSQLInfoBoard("RoomText").ToString
                                .RoomSymbol = readSQLInfoBoard("RoomSymbol").ToString
                                .DisplayText1 = readSQLInfoBoard("RoomDisplayText").ToString
                                .DisplayText2 = readSQLInfoBoard("RoomDisplayText2").ToString
                                .DisplayText3 = readSQLInfoBoard("RoomDisplayText3").ToString
                                .DateTimeFrom = readSQLInfoBoard("EventDtTime_From")
                                .DateTimeTo = readSQLInfoBoard("EventDtTime_To")
                                ' Icon is optional; when it is NULL the Logo property keeps
                                ' whatever the new EventItem held.
                                If Not IsDBNull(readSQLInfoBoard("Icon")) Then
                                    .Logo = CType(readSQLInfoBoard("Icon"), Byte())
                                End If
                            End With
                            ' When an earlier call found this board as its next event, that call
                            ' already built a screen starting at this board's DateTime_From, so
                            ' only the event-start screen is built. Example: board A (ID 3) finds
                            ' board B (ID 8) as next, so intOldInfoBoardID is 8; when B's turn
                            ' comes, 8 = 8 holds and B gets one screen instead of two.
                            If intOldInfoBoardID = intInfoBoardID Then
                                CreateScreens(viewMAXModule, strDBConnection, bolLicenseValid, intTerminalID, eviEventItem, readSQLInfoBoard("EventDtTime_From"), intPostEnd, intQuality, intBrightness, strDoNotShow, dblDefaultStartTime, dblDefaultEndTime)
                            Else
                                ' Otherwise two screens are built from the same EventItem: one
                                ' starting when the board begins to display (DateTime_From) and
                                ' one starting when the event itself begins (EventDtTime_From).
                                CreateScreens(viewMAXModule, strDBConnection, bolLicenseValid, intTerminalID, eviEventItem, readSQLInfoBoard("DateTime_From"), intPostEnd, intQuality, intBrightness, strDoNotShow, dblDefaultStartTime, dblDefaultEndTime)
                                CreateScreens(viewMAXModule, strDBConnection, bolLicenseValid, intTerminalID, eviEventItem, readSQLInfoBoard("EventDtTime_From"), intPostEnd, intQuality, intBrightness, strDoNotShow, dblDefaultStartTime, dblDefaultEndTime)
                            End If
                        End If
                        readSQLInfoBoard.Close()
                    End Using
                End Using

                ' Looks for another board in the same room whose display start lies after this
                ' board's start and no later than its end, that is in (DateTimeFrom, DateTimeTo].
                ' Both dates are formatted as yyyy-MM-dd HH:mm:ss to match CONVERT style 120, so
                ' the string comparison follows time order. Only the first row returned is used.
                If bolShowNextEvent Then
                    strSQLInfoBoard = "select "
                    strSQLInfoBoard &= "NVRoom.ID RoomID, NVRoom.Description RoomName, "
                    strSQLInfoBoard &= "NVInfoBoard.ID InfoBoardID, "
                    strSQLInfoBoard &= "RoomDisplayText, RoomDisplayText2, RoomDisplayText3, "
                    strSQLInfoBoard &= "DateTime_From, EventDtTime_From, EventDtTime_To "
                    strSQLInfoBoard &= "from NVInfoBoard "
                    strSQLInfoBoard &= "inner join NVRoom "
                    strSQLInfoBoard &= "on NVInfoBoard.NVRoomID = NVRoom.ID "
                    strSQLInfoBoard &= "where NVRoom.ID = " & eviEventItem.RoomID & " "
                    strSQLInfoBoard &= "and NVInfoBoard.ID <> " & intInfoBoardID.ToString & " "
                    strSQLInfoBoard &= "and CONVERT(varchar,DateTime_From,120) <= '" & Format(DateTimeTo, "yyyy-MM-dd HH:mm:ss") & "' "
                    strSQLInfoBoard &= "and CONVERT(varchar,DateTime_From,120) > '" & Format(DateTimeFrom, "yyyy-MM-dd HH:mm:ss") & "' "
                    Using cmdSQLInfoBoard As New SqlCommand(strSQLInfoBoard, conSQL)
                        Using readSQLInfoBoard As SqlDataReader = cmdSQLInfoBoard.ExecuteReader
                            If readSQLInfoBoard.Read Then
                                ' Storing the next board's ID tells that board's own later call to
                                ' skip its DateTime_From screen, because the screen built just
                                ' below already starts at that time.
                                intOldInfoBoardID = readSQLInfoBoard("InfoBoardID")
                                With eviEventItem
                                    .NextDisplayText1 = readSQLInfoBoard("RoomDisplayText").ToString
                                    .NextDisplayText2 = readSQLInfoBoard("RoomDisplayText2").ToString
                                    .NextDisplayText3 = readSQLInfoBoard("RoomDisplayText3").ToString
                                    .NextDateTimeFrom = readSQLInfoBoard("EventDtTime_From")
                                    .NextDateTimeTo = readSQLInfoBoard("EventDtTime_To")
                                End With
                                ' The EventItem now carries both the current event and the Next
                                ' fields, and the screen starts at the next board's DateTime_From;
                                ' CreateScreens sees the non-empty NextDisplayText1 and picks the
                                ' next-event template.
                                CreateScreens(viewMAXModule, strDBConnection, bolLicenseValid, intTerminalID, eviEventItem, readSQLInfoBoard("DateTime_From"), intPostEnd, intQuality, intBrightness, strDoNotShow, dblDefaultStartTime, dblDefaultEndTime)
                            Else
                                ' -1 marks that no next board was found, which leads to the
                                ' default screen below.
                                intOldInfoBoardID = -1
                            End If
                        End Using
                    End Using
                Else
                    ' Without the next-event option no next board is tracked, so every board
                    ' handled this way also gets a default screen.
                    intOldInfoBoardID = -1
                End If
                ' Reached with -1 only when this call built no next-event screen;
                ' CreateDefaultScreens times the default screen from the current event's end plus
                ' the post-end minutes.
                If intOldInfoBoardID = -1 Then
                    'Default Screen
                    CreateDefaultScreens(viewMAXModule, strDBConnection, bolLicenseValid, intTerminalID, eviEventItem, _
                                         intPostEnd, intQuality, intBrightness, strDoNotShow, dblDefaultStartTime, dblDefaultEndTime)
                End If

                ' Updated only when the steps above did not throw, since an exception jumps
                ' straight to the catch.
                datOldStartDate = eviEventItem.DateTimeFrom
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            viewMAXLog.WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Picks a template and builds at most one screen through belvaRaScreen.Screen for the board's
    ''' room, using the settings of a child terminal of intTerminalID in that room.
    ''' </summary>
    Private Shared Sub CreateScreens(ByVal viewMAXModule As String, ByVal strDBConnection As String, ByVal bolLicenseValid As Boolean, _
                                      ByVal intTerminalID As Integer, ByVal eviEventItem As EventItem, ByVal datStartDate As Date, _
                                      ByVal intPostEnd As Integer, ByVal intQuality As Integer, ByVal intBrightness As Integer, _
                                      ByVal strDoNotShow As String, ByVal dblDefaultStartTime As Double, ByVal dblDefaultEndTime As Double)

        '****************************************************************************************
        'Purpose:  creates the screens
        'Inputs:   ViewMAX Module, DBConnection, Terminal ID, RoomItem, Start date, Post End, Quality, Brightness, DoNotShow, DefaultStartTime, DefaultEndTime
        'Outputs:  ---
        'Created:  2011-01-01
        '****************************************************************************************
        Dim intTemplateID As Integer = 0
        Dim intJobID As Integer = -1
        Dim intNextEventID As Integer = 0
        Dim datPostEnd As Date
        Dim strSQLTerminal As String = ""
        ' DateValue(Now.ToString) is today at midnight, so any start before today becomes today
        ' 00:00 while starts earlier today are kept. Example: a start of yesterday 18:00 becomes
        ' today 00:00; a start of today 06:00 stays as it is.
        If datStartDate < DateValue(Now.ToString) Then
            datStartDate = DateValue(Now.ToString)
        End If
        ' Event end plus intPostEnd minutes: an end of 22:00 with 30 gives 22:30, and a negative
        ' intPostEnd moves it earlier.
        datPostEnd = DateAdd(DateInterval.Minute, intPostEnd, eviEventItem.DateTimeTo)
        Try
            Using conSQL As New SqlConnection(strDBConnection)
                conSQL.Open()
                ' Selects terminals in the board's room whose parent is intTerminalID, together
                ' with the room's template and that template's next-event template. The inner join
                ' drops rooms whose template has no NVTemplate row, and the terminal intTerminalID
                ' itself does not match unless it is its own parent.
                strSQLTerminal = "select "
                strSQLTerminal = strSQLTerminal & "NVTerminal.ID TerminalID, NVTerminal.Name TerminalName, "
                strSQLTerminal = strSQLTerminal & "senddef, Protocol, Rotate, NVParentTerminalID, "
                strSQLTerminal = strSQLTerminal & "NVRoom.Name RoomName, NVRoom.Description RoomText, NVRoom.Symbol RoomSymbol, NVRoom.NVTemplateID TemplateID, "
                strSQLTerminal = strSQLTerminal & "StatusLEDColor, StatusLEDLevel, NVTemplate.NVNextEventTemplateID NextEventTemplateID "
                strSQLTerminal = strSQLTerminal & "from NVTerminal "
                strSQLTerminal = strSQLTerminal & "inner join NVRoom "
                strSQLTerminal = strSQLTerminal & "on NVTerminal.NVRoomID = NVRoom.ID "
                strSQLTerminal = strSQLTerminal & "inner join NVTemplate "
                strSQLTerminal = strSQLTerminal & "on NVRoom.NVTemplateID = NVTemplate.ID "
                strSQLTerminal = strSQLTerminal & "where NVRoom.ID = " & eviEventItem.RoomID & " "
                strSQLTerminal = strSQLTerminal & "and NVTerminal.NVParentTerminalID = " & intTerminalID & " "
                Using cmdSQLTerminal As New SqlCommand(strSQLTerminal, conSQL)
                    Using readSQLTerminal As SqlDataReader = cmdSQLTerminal.ExecuteReader
                        ' Only the first matching terminal row is read; its Protocol, Rotate, name
                        ' and status LED values feed the screen, while the screen is still created
                        ' for intTerminalID.
                        If readSQLTerminal.Read Then
                            ' When the board uses the room's own template, a board with next-event
                            ' text switches to the room template's next-event template, and a
                            ' board without it keeps intTemplateID at 0. Example: room and board
                            ' template 5, next text set, next-event template 7 gives 7; with
                            ' next-event template -1 nothing is built.
                            If eviEventItem.TemplateID = CInt(readSQLTerminal("TemplateID")) Then
                                If eviEventItem.NextDisplayText1 <> "" Then
                                    ' A next-event template of -1 means none is set, and no screen
                                    ' is built in that case.
                                    If CInt(readSQLTerminal("NextEventTemplateID")) > -1 Then
                                        intTemplateID = readSQLTerminal("NextEventTemplateID")
                                        With New belvaRaScreen.Screen(bolLicenseValid, intTerminalID, readSQLTerminal("Protocol"), readSQLTerminal("Rotate"), _
                                                                     readSQLTerminal("TerminalName").ToString, intTemplateID, datStartDate, intQuality, intBrightness, _
                                                                     eviEventItem, strDoNotShow, dblDefaultStartTime, dblDefaultEndTime, _
                                                                     readSQLTerminal("StatusLEDColor"), readSQLTerminal("StatusLEDLevel"), _
                                                                     viewMAXModule, strDBConnection)
                                            .Create(intTerminalID)
                                            intJobID = .JobID
                                        End With
                                    End If
                                Else
                                    ' intTemplateID is still 0 on this path, so the screen is
                                    ' built with template 0.
                                    With New belvaRaScreen.Screen(bolLicenseValid, intTerminalID, readSQLTerminal("Protocol"), readSQLTerminal("Rotate"), _
                                                                 readSQLTerminal("TerminalName").ToString, intTemplateID, datStartDate, intQuality, intBrightness, _
                                                                 eviEventItem, strDoNotShow, dblDefaultStartTime, dblDefaultEndTime, _
                                                                 readSQLTerminal("StatusLEDColor"), readSQLTerminal("StatusLEDLevel"), _
                                                                 viewMAXModule, strDBConnection)
                                        .Create(intTerminalID)
                                        intJobID = .JobID
                                    End With
                                End If
                            Else
                                ' A board whose template differs from the room's is rendered with
                                ' its own template, whatever its next-event text; a board template
                                ' of 9 gives 9.
                                intTemplateID = eviEventItem.TemplateID
                                With New belvaRaScreen.Screen(bolLicenseValid, intTerminalID, readSQLTerminal("Protocol"), readSQLTerminal("Rotate"), _
                                                         readSQLTerminal("TerminalName").ToString, intTemplateID, datStartDate, intQuality, intBrightness, _
                                                         eviEventItem, strDoNotShow, dblDefaultStartTime, dblDefaultEndTime, _
                                                         readSQLTerminal("StatusLEDColor"), readSQLTerminal("StatusLEDLevel"), _
                                                         viewMAXModule, strDBConnection)
                                    .Create(intTerminalID)
                                    intJobID = .JobID
                                End With
                            End If
                        End If
                        readSQLTerminal.Close()
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            viewMAXLog.WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one default screen for the board's room, timed by datPostEnd, using the first
    ''' terminal row in that room that is flagged to receive defaults.
    ''' </summary>
    Private Shared Sub CreateDefaultScreens(ByVal viewMAXModule As String, ByVal strDBConnection As String, ByVal bolLicenseValid As Boolean, _
                                              ByVal intTerminalID As Integer, ByVal eviEventItem As EventItem, _
                                              ByVal intPostEnd As Integer, ByVal intQuality As Integer, ByVal intBrightness As Integer, _
                                              ByVal strDoNotShow As String, ByVal dblDefaultStartTime As Double, ByVal dblDefaultEndTime As Double)

        '****************************************************************************************
        'Purpose:  creates the default screens
        'Inputs:   ViewMAX Module, DBConnection, Terminal ID, RoomItem, Post End, Quality, Brightness, DoNotShow, DefaultStartTime, DefaultEndTime
        'Outputs:  ---
        'Created:  2011-01-01
        '****************************************************************************************
        Dim intJobID As Integer = -1
        Dim datPostEnd As Date
        Dim strSQLTerminal As String = ""
        ' Default screen time is the event end plus intPostEnd minutes, for example an end of
        ' 21:00 with 15 gives 21:15.
        datPostEnd = DateAdd(DateInterval.Minute, intPostEnd, eviEventItem.DateTimeTo)
        Try
            Using conSQL As New SqlConnection(strDBConnection)
                conSQL.Open()
                strSQLTerminal = "select "
                strSQLTerminal &= "NVTerminal.ID TerminalID, NVTerminal.Name TerminalName, "
                strSQLTerminal &= "Protocol, Rotate, NVParentTerminalID, "
                strSQLTerminal &= "NVRoom.Name RoomName, NVRoom.Description RoomText, NVRoom.Symbol RoomSymbol, NVRoom.NVTemplateID TemplateID, "
                strSQLTerminal &= "StatusLEDColor, StatusLEDLevel "
                strSQLTerminal &= "from NVTerminal "
                strSQLTerminal &= "inner join NVRoom "
                strSQLTerminal &= "on NVTerminal.NVRoomID = NVRoom.ID "
                ' The left outer join keeps terminals without a default screen template, and no
                ' NVTemplate column is selected, so it does not filter or add data.
                strSQLTerminal &= "left outer join NVTemplate "
                strSQLTerminal &= "on NVTerminal.NVDefaultScreenID = NVTemplate.ID "
                strSQLTerminal &= "where NVRoom.ID = " & eviEventItem.RoomID & " "
                ' Only terminals with senddef = 1 qualify; unlike CreateScreens this query does
                ' not filter by parent terminal.
                strSQLTerminal &= "and senddef = 1 "
                Using cmdSQLTerminal As New SqlCommand(strSQLTerminal, conSQL)
                    Using readSQLTerminal As SqlDataReader = cmdSQLTerminal.ExecuteReader
                        If readSQLTerminal.Read Then
                            ' Passes -1 as job ID, the board ID and datPostEnd as the screen time,
                            ' with the terminal row's Protocol, Rotate and LED values, while the
                            ' screen itself is created for intTerminalID rather than for the row
                            ' that was read.
                            With New viewMAXScreen.DefaultScreen(bolLicenseValid, intJobID, intTerminalID, viewMAXDrawing.ImageType.vmDefaultScreen, readSQLTerminal("Protocol"), eviEventItem.ID, datPostEnd, "", _
                                                                readSQLTerminal("Rotate"), intQuality, intBrightness, _
                                                                dblDefaultStartTime, dblDefaultEndTime, _
                                                                readSQLTerminal("StatusLEDColor"), readSQLTerminal("StatusLEDLevel"), _
                                                                viewMAXModule, strDBConnection)
                                .Create(viewMAXModule)
                            End With
                        End If
                        readSQLTerminal.Close()
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            viewMAXLog.WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Clears images of the default, event and ad screen types for the terminal first, then the
    ''' upload jobs of the same types. Each enum value joined with &amp; becomes its numeric value
    ''' in the SQL text. The inner join to NVTerminal leaves rows untouched when their terminal ID
    ''' has no NVTerminal row.
    ''' </summary>
    Public Shared Sub DeleteOldFTPjobs(ByVal viewMAXModule As String, ByVal strDBConnection As String, ByVal intTerminalID As Integer)

        '****************************************************************************************
        'Purpose:  deletes old FTP jobs
        'Inputs:   ViewMAX Module, DBConnection, Terminal ID
        'Outputs:  ---
        'Created:  2012-01-01
        '*****************************************************************************************
        Dim strSQLScreens As String = ""
        Dim intReturn As Integer = 0
        Try
            Using conSQL As New SqlConnection(strDBConnection)
                conSQL.Open()
                'First delete all the *.Jpg files (Default and Event) of these terminals
                strSQLScreens = "delete NVImages "
                strSQLScreens &= "from NVImages "
                strSQLScreens &= "inner join NVTerminal "
                strSQLScreens &= "on NVImages.NVTerminalID = NVTerminal.ID "
                strSQLScreens &= "where (Type = " & TalvaTix.viewMAXResourceList.ScreenType.DefaultScreen & " "
                strSQLScreens &= "or Type = " & TalvaTix.viewMAXResourceList.ScreenType.EventScreen & " "
                strSQLScreens &= "or Type = " & TalvaTix.viewMAXResourceList.ScreenType.AdScreen & ") "
                strSQLScreens &= "and (NVTerminalID = " & intTerminalID.ToString() & " "
                strSQLScreens &= "or NVTerminalID = " & intTerminalID.ToString() & ") "
                Using cmdSQLScreens As New SqlCommand(strSQLScreens, conSQL)
                    ' ExecuteNonQuery returns the number of deleted rows; the value is overwritten
                    ' by the next delete.
                    intReturn = cmdSQLScreens.ExecuteNonQuery()
                End Using

                'Then delete all the FTP jobs for these terminals
                strSQLScreens = "delete NVFTPUpload "
                strSQLScreens &= "from NVFTPUpload "
                strSQLScreens &= "inner join NVTerminal "
                strSQLScreens &= "on NVFTPUpload.NVTerminalID = NVTerminal.ID "
                strSQLScreens &= "where (Type = " & TalvaTix.viewMAXResourceList.ScreenType.DefaultScreen & " "
                strSQLScreens &= "or Type = " & TalvaTix.viewMAXResourceList.ScreenType.EventScreen & " "
                strSQLScreens &= "or Type = " & TalvaTix.viewMAXResourceList.ScreenType.AdScreen & ") "
                strSQLScreens &= "and (NVTerminalID = " & intTerminalID.ToString() & " "
                strSQLScreens &= "or NVTerminalID = " & intTerminalID.ToString() & ") "
                Using cmdSQLScreens As New SqlCommand(strSQLScreens, conSQL)
                    intReturn = cmdSQLScreens.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            viewMAXLog.WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the movie rows linked to this terminal's movie-type upload jobs, then those jobs
    ''' themselves.
    ''' </summary>
    Public Shared Sub DeleteOldMovies(ByVal viewMAXModule As String, ByVal strDBConnection As String, ByVal intTerminalID As Integer)
        'Delete old Movies and old FTP jobs for the given terminal
        Try
            Dim i As Integer
            Using conSQL As New SqlConnection(strDBConnection)
                Dim strSQLJobs As String
                conSQL.Open()
                'Delete all the movies of this Info Board first
                strSQLJobs = "delete Movie "
                ' Movies must go before the upload jobs, because the join to NVFTPUpload is the
                ' only link that picks which movies belong to the terminal; deleting the jobs
                ' first would leave those movies unmatched by this query.
                strSQLJobs &= "from NVMovies as Movie "
                strSQLJobs &= "inner join NVFTPUpload "
                strSQLJobs &= "on Movie.ID = NVFTPUpload.NVMovieID "
                strSQLJobs &= "where NVTerminalID = " & intTerminalID.ToString & " "
                strSQLJobs &= "and Type = " & TalvaTix.viewMAXResourceList.ScreenType.MovieScreen & " "
                Using cmdSQLJobs As New SqlCommand(strSQLJobs, conSQL)
                    i = cmdSQLJobs.ExecuteNonQuery
                End Using
                strSQLJobs = "delete "
                strSQLJobs &= "from NVFTPUpload "
                ' This delete filters by terminal ID directly, without the NVTerminal join used in
                ' DeleteOldFTPjobs.
                strSQLJobs &= "where NVTerminalID = " & intTerminalID.ToString & " "
                strSQLJobs &= "and Type = " & TalvaTix.viewMAXResourceList.ScreenType.MovieScreen & " "
                Using cmdSQLJobs As New SqlCommand(strSQLJobs, conSQL)
                    i = cmdSQLJobs.ExecuteNonQuery
                End Using
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            viewMAXLog.WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a default screen stamped with the current time for the terminal itself, used by
    ''' Create when no board is active for it. Only a terminal with senddef = 1 gets one, and the
    ''' While loop builds one screen for each row the ID filter returns.
    ''' </summary>
    Private Shared Sub ResetScreen(ByVal viewMAXModule As String, ByVal strDBConnection As String, ByVal bolLicenseValid As Boolean, _
                                   ByVal intTerminalID As Integer, ByVal intQuality As Integer, ByVal intBrightness As Integer, _
                                   ByVal dblDefaultStartTime As Double, ByVal dblDefaultEndTime As Double)

        '****************************************************************************************
        'Purpose:  create reset screen
        'Inputs:   ViewMAX Module, DBConnection, Terminal ID, Quality, Brightness
        'Outputs:  ---
        'Created:  2011-01-01
        '****************************************************************************************
        Dim strSQLTerminals As String = ""
        Try
            Using conSQL As New SqlConnection(strDBConnection)
                conSQL.Open()
                strSQLTerminals = "select "
                strSQLTerminals = strSQLTerminals & "Protocol, Rotate "
                strSQLTerminals = strSQLTerminals & "from NVTerminal "
                strSQLTerminals = strSQLTerminals & "where NVTerminal.ID = " & intTerminalID & " "
                strSQLTerminals = strSQLTerminals & "and senddef = 1 "
                Using cmdSQLTerminals As New SqlCommand(strSQLTerminals, conSQL)
                    Using readSQLTerminals As SqlDataReader = cmdSQLTerminals.ExecuteReader
                        While readSQLTerminals.Read
                            ' This DefaultScreen constructor takes no job ID, board ID or status
                            ' LED values, unlike the one used in CreateDefaultScreens.
                            With New viewMAXScreen.DefaultScreen(bolLicenseValid, intTerminalID, viewMAXDrawing.ImageType.vmDefaultScreen, readSQLTerminals("Protocol"), Now(), readSQLTerminals("Rotate"), _
                                                                 intQuality, intBrightness, dblDefaultStartTime, dblDefaultEndTime, _
                                                                 viewMAXModule, strDBConnection)
                                .Create(viewMAXModule)
                            End With
                        End While
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' A failure is logged here, and Create carries on with its second query for the same
            ' terminal.
            Console.WriteLine(ex.ToString)
            viewMAXLog.WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & ex.ToString)
        End Try
    End Sub

End Class
