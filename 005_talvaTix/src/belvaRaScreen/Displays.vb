' Rebuilds what room phone boards, public displays, group displays and cluster displays show,
' using scheduling rows in a SQL Server database, and keeps the NVConfig and NVRoom flags that
' steer those rebuilds. The constructor copies its settings into Shared fields that every Shared
' method reads, so an instance must be created before any method is called. UpdateRoomBoards
' gathers terminal IDs from the info-text flag and the room Changed flag and passes them to
' RoomBoards.Create in one call; ResetRooms clears the Changed flags that UpdateRoomBoards reads.
' The three Update...Displays methods follow one pattern: for each terminal or cluster they
' collect the future moments when shown content starts or ends, append a midnight for each day
' ahead, and call the matching builder once per moment. Each Update and Reset method catches its
' own exceptions, writes them to the console and to viewMAXLog, and returns normally.
Imports System.Drawing.Drawing2D
Imports System.Data.SqlClient

Namespace belvaRaScreen
''' <summary>
''' Instances exist only to fill the Shared settings, and all work runs through Shared methods, so
''' two instances with different settings cannot be in effect at the same time.
''' </summary>
Public Class Displays
    ''' <summary>
    ''' Every field is Shared, so the last constructor call sets the values that all callers of the
    ''' Shared methods see. This flag is passed unchanged to each display-building call.
    ''' </summary>
    Shared mLicenseValid As Boolean
    ''' <summary>
    ''' Passed unchanged to every display-building call; this class never reads it itself.
    ''' </summary>
    Shared mDoNotShow As String
    ''' <summary>
    ''' Passed only to RoomBoards.Create.
    ''' </summary>
    Shared mShowNextEvent As Boolean
    Shared mPreStart As Integer
    Shared mPostEnd As Integer
    Shared mQuality As Integer
    Shared mBrightness As Integer
    Shared mModule As String
    ''' <summary>
    ''' This value and mDefaultEndTime are passed only to RoomBoards.Create.
    ''' </summary>
    Shared mDefaultStartTime As Double
    Shared mDefaultEndTime As Double
    ''' <summary>
    ''' Connection string each method opens its own SqlConnection with; it is also passed to
    ''' viewMAXLog and to every builder, so it must be set before any Shared method runs.
    ''' </summary>
    Shared mDBConnection As String
    '
    Public Sub New(ByVal LicenseValid As Boolean, ByVal DoNotShow As String, ByVal ShowNextEvent As Boolean, ByVal PreStart As Integer, ByVal PostEnd As Integer, ByVal Quality As Integer, ByVal Brightness As Integer, ByVal vmModule As String, ByVal DefaultStartTime As Double, ByVal DefaultEndTime As Double, ByVal DBConnection As String)
        ' Overwrites the Shared settings for every caller, not just this instance.
        mLicenseValid = LicenseValid
        mDoNotShow = DoNotShow
        mShowNextEvent = ShowNextEvent
        mPreStart = PreStart
        mPostEnd = PostEnd
        mQuality = Quality
        mBrightness = Brightness
        mModule = vmModule
        mDefaultStartTime = DefaultStartTime
        mDefaultEndTime = DefaultEndTime
        mDBConnection = DBConnection
    End Sub
    '
    Public Shared Sub UpdateRoomBoards()
        Dim strSQL As String
        Dim intTerminalID As Integer
        ' Holds boxed Integer terminal IDs from both queries below, with no duplicates; order
        ' follows the order in which rows are read.
        Dim arrTerminals As New ArrayList
        ' Starts as False, so a missing NVConfig row or a NULL flag means the info text is treated
        ' as unchanged and the first terminal query is skipped.
        Dim blnHasChanged As Boolean
        '
        Try
            'Room display with room phones and touch screens
            ' ------------------------------------------------------------------------------------
            Using cn As New SqlClient.SqlConnection(mDBConnection)
                ' One connection serves all three queries; each reader is disposed before the next
                ' command runs, because a connection without MARS allows only one open reader.
                cn.Open()
                ' See if infotext has been updated
                strSQL = "select "
                strSQL += "InfoTextUpdated "
                strSQL += "from NVConfig "
                Using sqlCom As New SqlClient.SqlCommand(strSQL, cn)
                    Using objRead As SqlClient.SqlDataReader = sqlCom.ExecuteReader
                        ' Only the first NVConfig row is read; any further rows are ignored.
                        If objRead.Read = True Then
                            If Not IsDBNull(objRead.Item("InfoTextUpdated")) Then
                                ' The column value is converted implicitly to Boolean, so a bit
                                ' value of 1 gives True.
                                blnHasChanged = objRead.Item("InfoTextUpdated")
                            Else
                                blnHasChanged = False
                            End If
                        End If
                    End Using
                End Using
                '
                If blnHasChanged = True Then
                    ' InfoText has been updated, find all boards that allow info text
                    strSQL = "select "
                    ' Picks phone terminals in rooms that allow info text but are not flagged
                    ' Changed. Changed rooms come in through the second query, which maps
                    ' terminals to their parents, whereas these are added under their own ID.
                    strSQL += "NVTerminal.ID TerminalID "
                    strSQL += "from NVRoom "
                    strSQL += "inner join  NVTerminal "
                    strSQL += "on NVRoom.ID = NVTerminal.NVRoomID "
                    strSQL += "where AllowInfoText = 1 "
                    ' The & operator inserts the enum's numeric value into the SQL text.
                    strSQL += "and NVTerminal.TerminalType = " & NVTerminalTypes.TerminalPhone & " "
                    strSQL += "and Changed = 0 "
                    Using sqlCom As New SqlClient.SqlCommand(strSQL, cn)
                        Using objRead As SqlClient.SqlDataReader = sqlCom.ExecuteReader
                            Do While objRead.Read
                                ' CInt makes every entry a boxed Integer, the same type as intTerminalID
                                ' below, so Contains matches IDs across both queries.
                                If Not arrTerminals.Contains(CInt(objRead.Item("TerminalID"))) Then
                                    arrTerminals.Add(CInt(objRead.Item("TerminalID")))
                                End If
                            Loop
                        End Using
                    End Using
                End If
                ' Select terminal either changed rooms or info text
                ' ------------------------------------------------------------------------------------
                strSQL = "select "
                ' Worked example: rows (TerminalID 7, parent 3), (3, 3) and (9, NULL) give 3, 3
                ' and 9 in turn, so arrTerminals gains 3 and 9 only, after any IDs from the first
                ' query.
                strSQL += "NVTerminal.ID as TerminalID, NVParentTerminalID "
                strSQL += "from NVRoom "
                strSQL += "inner join  NVTerminal "
                strSQL += "on NVRoom.ID = NVTerminal.NVRoomID "
                strSQL += "where NVTerminal.TerminalType = " & NVTerminalTypes.TerminalPhone & " "
                ' Only rooms still flagged Changed count here; ResetRooms clears this flag, so
                ' calling it before this method leaves this query empty.
                strSQL += "and NVRoom.Changed = 1 "
                Using sqlCom As New SqlClient.SqlCommand(strSQL, cn)
                    Using objRead As SqlClient.SqlDataReader = sqlCom.ExecuteReader
                        Do While objRead.Read
                            ' A terminal whose parent ID differs from its own is rebuilt through
                            ' its parent, so all children of one parent collapse into one entry. A
                            ' NULL NVParentTerminalID is treated as the terminal's own ID.
                            If Not IsDBNull(objRead.Item("NVParentTerminalID")) AndAlso CInt(objRead.Item("TerminalID")) <> CInt(objRead.Item("NVParentTerminalID")) Then
                                intTerminalID = objRead.Item("NVParentTerminalID")
                            Else
                                intTerminalID = objRead.Item("TerminalID")
                            End If
                            If Not arrTerminals.Contains(intTerminalID) Then
                                arrTerminals.Add(intTerminalID)
                            End If
                        Loop
                    End Using
                End Using
            End Using
            '
            ' Update Room displays
            ' ------------------------------------------------------------------------------------
            RoomBoards.Create(mModule, mDBConnection, mLicenseValid, arrTerminals, mShowNextEvent, mPostEnd, mQuality, mBrightness, mDoNotShow, mDefaultStartTime, mDefaultEndTime)
        Catch ex As Exception
            ' Any failure, including one inside RoomBoards.Create, is logged and swallowed; the
            ' caller gets no sign that boards were not rebuilt.
            Console.WriteLine(ex.ToString)
            viewMAXLog.WriteToLog(mModule, mDBConnection, "ERROR > " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' For each public-display terminal, builds one display per moment at which its shown content
    ''' can change, plus one per day ahead. An intDaysInAdvance of zero or less adds no day entries.
    ''' </summary>
    Public Shared Sub UpdatePublicDisplays(ByVal intDaysInAdvance As Integer)
        Dim blnShowAllRooms As Boolean
        Dim strSQL As String
        Dim i As Integer
        Dim blnNoInfoAtAll As Boolean
        Dim arrChangeTimes As ArrayList
        '
        Console.WriteLine("PD Start time: {0}", Now)
        Try
            ' The outer connection stays busy with the terminal reader for the whole loop, so the
            ' per-terminal queries run on cnSub; a second reader cannot be opened on a connection
            ' that already has one open without MARS.
            Using cn As New SqlClient.SqlConnection(mDBConnection)
                cn.Open()
                strSQL = "select "
                strSQL += "ID, Name, ShowAllRooms "
                strSQL += "from NVTerminal "
                strSQL += "where NVTerminal.TerminalType = " & NVTerminalTypes.PublicDisplay
                Using objCommand As New SqlCommand(strSQL, cn)
                    Using objRead As SqlDataReader = objCommand.ExecuteReader
                        ' This Try encloses the whole loop, so an exception for one terminal ends
                        ' processing of all remaining terminals for this run, after being logged.
                        Try
                            Using cnSub As New SqlConnection(mDBConnection)
                                cnSub.Open()
                                Do While objRead.Read
                                    ' --------------------------------------------------------------------------------------
                                    ' GET Terminals with -Displays that flash all Rooms"- selected
                                    ' --------------------------------------------------------------------------------------
                                    If Not IsDBNull(objRead.Item("ShowAllRooms")) Then blnShowAllRooms = objRead.Item("ShowAllRooms") Else blnShowAllRooms = False
                                    blnNoInfoAtAll = True
                                    ' A fresh list per terminal keeps change times from one
                                    ' terminal out of the next.
                                    arrChangeTimes = New ArrayList

                                    ' Get all schedules for board and display
                                    strSQL = "select distinct "
                                    strSQL += "convert(varchar,PublicDateTime_From,112) as ThisDay, "
                                    strSQL += "NVInfoBoard.ID, PublicDateTime_From, PublicDateTime_To "
                                    strSQL += "from NVInfoBoard, NVTermiRoom "
                                    strSQL += "where NVInfoBoard.NVRoomID = NVTermiRoom.NVRoomID "
                                    strSQL += "and CONVERT(varchar,PublicDateTime_To,120) >= CONVERT(varchar,getdate(),120) "
                                    strSQL += "and BigDisplayText <> '' "
                                    strSQL += "and NVTermiRoom.NVTerminalID = @TerminalID "
                                    Using objCommandSub As New SqlCommand(strSQL, cnSub)
                                        ' The terminal ID is passed as a parameter rather than
                                        ' joined into the SQL text.
                                        objCommandSub.Parameters.AddWithValue("@TerminalID", objRead.Item("ID"))
                                        Using objReadSub As SqlDataReader = objCommandSub.ExecuteReader
                                            ' The current moment is always the first entry, so the
                                            ' terminal gets a display for now even when no
                                            ' schedule rows are found.
                                            arrChangeTimes.Add(Now)
                                            Do While objReadSub.Read
                                                blnNoInfoAtAll = False
                                                ' Repeats the end-time test against Now at full
                                                ' precision, since the SQL compares only to the
                                                ' whole second.
                                                If CDate(objReadSub.Item("PublicDateTime_To")) > Now() Then
                                                    ' A start is added only if it is new and still
                                                    ' ahead; a slot already running is covered by the
                                                    ' Now entry. Contains relies on boxed DateTime
                                                    ' values comparing by value.
                                                    If Not arrChangeTimes.Contains(objReadSub.Item("PublicDateTime_From")) Then
                                                        If CDate(objReadSub.Item("PublicDateTime_From")) > Now Then
                                                            arrChangeTimes.Add(objReadSub.Item("PublicDateTime_From"))
                                                        End If
                                                    End If
                                                    ' Every future end is a change point, because
                                                    ' content disappears then, and the Contains check
                                                    ' keeps ends shared with other rows from repeating.
                                                    If Not arrChangeTimes.Contains(objReadSub.Item("PublicDateTime_To")) Then
                                                        arrChangeTimes.Add(objReadSub.Item("PublicDateTime_To"))
                                                    End If
                                                End If
                                            Loop
                                        End Using
                                    End Using
                                    ' ------------------------------------------------------------------------------------
                                    ' Get Info Text schedule for specific room
                                    ' ------------------------------------------------------------------------------------
                                    strSQL = "select distinct "
                                    strSQL += "convert(varchar,DateTime_From,112) as ThisDay, "
                                    strSQL += "DateTime_From, DateTime_To "
                                    strSQL += "from NVInfoText, NVInfoTextSchedule, NVTerminal "
                                    strSQL += "where NVInfoTextSchedule.NVTerminalID = NVTerminal.ID "
                                    strSQL += "and NVInfoTextSchedule.NVInfoTextID = NVInfoText.ID "
                                    strSQL += "and NVInfoTextSchedule.NVTerminalID = @TerminalID "
                                    strSQL += "and CONVERT(varchar,DateTime_To,120) >= CONVERT(varchar,getdate(),120) "
                                    strSQL += "and AllowInfoText = 1 "
                                    Using objCommandSub As New SqlCommand(strSQL, cnSub)
                                        objCommandSub.Parameters.AddWithValue("@TerminalID", objRead.Item("ID"))
                                        Using objReadSub As SqlDataReader = objCommandSub.ExecuteReader
                                            Do While objReadSub.Read
                                                ' Rows from this query also clear blnNoInfoAtAll, as
                                                ' rows from the info-board query do.
                                                blnNoInfoAtAll = False
                                                If CDate(objReadSub.Item("DateTime_To")) > Now() Then
                                                    If Not arrChangeTimes.Contains(objReadSub.Item("DateTime_From")) Then
                                                        If CDate(objReadSub.Item("DateTime_From")) > Now Then
                                                            arrChangeTimes.Add(objReadSub.Item("DateTime_From"))
                                                        End If
                                                    End If
                                                    If Not arrChangeTimes.Contains(objReadSub.Item("DateTime_To")) Then
                                                        arrChangeTimes.Add(objReadSub.Item("DateTime_To"))
                                                    End If
                                                End If
                                            Loop
                                        End Using
                                    End Using
                                    ' Sorts the collected times chronologically. Example at 10:00
                                    ' with a board row 09:00 to 12:00 and a text slot 14:00 to
                                    ' 16:00: the list becomes 10:00, 12:00, 14:00, 16:00, and
                                    ' 09:00 is dropped because it has passed.
                                    arrChangeTimes.Sort()
                                    ' DateValue of the current time string gives today at
                                    ' midnight, so AddDays(i) yields midnight of each following
                                    ' day. These entries are appended after the sort; with
                                    ' intDaysInAdvance = 2 the example list ends with tomorrow
                                    ' 00:00 and the day after 00:00.
                                    For i = 1 To intDaysInAdvance
                                        arrChangeTimes.Add(DateValue(Now.ToString).AddDays(i))
                                    Next i
                                    ' Create public displays for calculated dates
                                    PublicDisplay.DeleteOldMovies(mModule, mDBConnection, objRead.Item("ID"))
                                    PublicDisplay.DeleteOldFTPjobs(mModule, mDBConnection, objRead.Item("ID"))
                                    ' One build call per list entry in list order, each given the
                                    ' entry as a boxed DateTime.
                                    For i = 0 To arrChangeTimes.Count - 1
                                        PublicDisplay.CreatePublicDisplay(mModule, mDBConnection, objRead.Item("ID"), arrChangeTimes.Item(i), mLicenseValid, mDoNotShow)
                                    Next i
                                    arrChangeTimes.Sort()
                                Loop
                            End Using
                        Catch ex As Exception
                            Console.WriteLine(ex.ToString)
                            viewMAXLog.WriteToLog(mModule, mDBConnection, "ERROR > " & ex.ToString)
                        End Try
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            viewMAXLog.WriteToLog(mModule, mDBConnection, "ERROR > " & ex.ToString)
        End Try
        Console.WriteLine("PD End time: {0}", Now)
    End Sub
    ''' <summary>
    ''' Same flow as UpdatePublicDisplays, but for group terminals, whose rooms come from the groups
    ''' assigned to each terminal.
    ''' </summary>
    Public Shared Sub UpdateGroupDisplays(ByVal intDaysInAdvance As Integer)
        Dim strSQL As String
        Dim i As Integer
        Dim blnNoInfoAtAll As Boolean
        Dim arrChangeTimes As ArrayList
        '
        Try
            ' Get all info text terminals
            Using cn As New SqlClient.SqlConnection(mDBConnection)
                cn.Open()
                strSQL = "select "
                strSQL += "ID "
                strSQL += "from NVTerminal "
                ' Only terminals of the Group type are processed; each is handled independently of
                ' the others.
                strSQL += "where NVTerminal.TerminalType = " & NVTerminalTypes.Group
                Using objCommand As New SqlCommand(strSQL, cn)
                    Using objRead As SqlDataReader = objCommand.ExecuteReader
                        ' As in UpdatePublicDisplays, an exception here ends processing of the
                        ' remaining group terminals for this run.
                        Try
                            Using cnSub As New SqlConnection(mDBConnection)
                                cnSub.Open()
                                Do While objRead.Read
                                    ' ------------------------------------------------------------------------------------
                                    ' Get Info Boards for specific infotext display
                                    ' ------------------------------------------------------------------------------------
                                    arrChangeTimes = New ArrayList
                                    blnNoInfoAtAll = True

                                    ' Get all schedules for board and display
                                    strSQL = "select distinct "
                                    strSQL += "convert(varchar,PublicDateTime_From,112) as ThisDay, "
                                    strSQL += "NVInfoBoard.ID, PublicDateTime_From, PublicDateTime_To "
                                    strSQL += "from NVInfoBoard, NVTerminalGroups, NVGroupsRooms "
                                    strSQL += "where NVInfoBoard.NVRoomID = NVGroupsRooms.NVRoomID "
                                    strSQL += "and NVGroupsRooms.NVGroupID = NVTerminalGroups.NVGroupID "
                                    strSQL += "and CONVERT(varchar,PublicDateTime_To,120) >= CONVERT(varchar,getdate(),120) "
                                    strSQL += "and BigDisplayText <> '' "
                                    strSQL += "and NVTerminalGroups.NVTerminalID = @TerminalID "
                                    Using objCommandSub As New SqlCommand(strSQL, cnSub)
                                        objCommandSub.Parameters.AddWithValue("@TerminalID", objRead.Item("ID"))
                                        Using objReadSub As SqlDataReader = objCommandSub.ExecuteReader
                                            ' Now is the first entry, so each group terminal gets
                                            ' a display for the present moment.
                                            arrChangeTimes.Add(Now)
                                            Do While objReadSub.Read
                                                blnNoInfoAtAll = False
                                                If CDate(objReadSub.Item("PublicDateTime_To")) > Now() Then
                                                    If Not arrChangeTimes.Contains(objReadSub.Item("PublicDateTime_From")) Then
                                                        If CDate(objReadSub.Item("PublicDateTime_From")) > Now Then
                                                            arrChangeTimes.Add(objReadSub.Item("PublicDateTime_From"))
                                                        End If
                                                    End If
                                                    If Not arrChangeTimes.Contains(objReadSub.Item("PublicDateTime_To")) Then
                                                        arrChangeTimes.Add(objReadSub.Item("PublicDateTime_To"))
                                                    End If
                                                End If
                                            Loop
                                        End Using
                                    End Using
                                    ' ------------------------------------------------------------------------------------
                                    ' Get Info Text schedule for specific room
                                    ' ------------------------------------------------------------------------------------
                                    strSQL = "select distinct "
                                    strSQL += "convert(varchar,DateTime_From,112) as ThisDay, "
                                    strSQL += "DateTime_From, DateTime_To "
                                    strSQL += "from NVInfoText, NVInfoTextSchedule, NVTerminal "
                                    strSQL += "where NVInfoTextSchedule.NVTerminalID = NVTerminal.ID "
                                    strSQL += "and NVInfoTextSchedule.NVInfoTextID = NVInfoText.ID "
                                    strSQL += "and NVInfoTextSchedule.NVTerminalID = @TerminalID "
                                    strSQL += "and CONVERT(varchar,DateTime_To,120) >= CONVERT(varchar,getdate(),120) "
                                    strSQL += "and AllowInfoText = 1 "
                                    Using objCommandSub As New SqlCommand(strSQL, cnSub)
                                        objCommandSub.Parameters.AddWithValue("@TerminalID", objRead.Item("ID"))
                                        Using objReadSub As SqlDataReader = objCommandSub.ExecuteReader
                                            Do While objReadSub.Read
                                                blnNoInfoAtAll = False
                                                If CDate(objReadSub.Item("DateTime_To")) > Now() Then
                                                    If Not arrChangeTimes.Contains(objReadSub.Item("DateTime_From")) Then
                                                        If CDate(objReadSub.Item("DateTime_From")) > Now Then
                                                            arrChangeTimes.Add(objReadSub.Item("DateTime_From"))
                                                        End If
                                                    End If
                                                    If Not arrChangeTimes.Contains(objReadSub.Item("DateTime_To")) Then
                                                        arrChangeTimes.Add(objReadSub.Item("DateTime_To"))
                                                    End If
                                                End If
                                            Loop
                                        End Using
                                    End Using
                                    ' Sorts the collected times before the day-ahead midnights are
                                    ' appended, as in UpdatePublicDisplays.
                                    arrChangeTimes.Sort()
                                    For i = 1 To intDaysInAdvance
                                        arrChangeTimes.Add(DateValue(Now.ToString).AddDays(i))
                                    Next i
                                    ' Create group displays for calculated dates
                                    GroupDisplay.DeleteOldFTPjobs(mModule, mDBConnection, objRead.Item("ID"))
                                    For i = 0 To arrChangeTimes.Count - 1
                                        ' Unlike the other builders, each time is passed as text,
                                        ' formatted with the current culture by ToString.
                                        GroupDisplay.CreateGroupDisplay(mModule, mDBConnection, objRead.Item("ID"), arrChangeTimes.Item(i).ToString, mLicenseValid, mDoNotShow)
                                    Next i
                                    arrChangeTimes.Sort()
                                Loop
                            End Using
                        Catch ex As Exception
                            Console.WriteLine(ex.ToString)
                            viewMAXLog.WriteToLog(mModule, mDBConnection, "ERROR > " & ex.ToString)
                        End Try
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            viewMAXLog.WriteToLog(mModule, mDBConnection, "ERROR > " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Works per cluster, not per terminal: each row of NVClusters gets its own list of change
    ''' times and its own set of builds.
    ''' </summary>
    Public Shared Sub UpdateClusterDisplays(ByVal intDaysInAdvance As Integer)
        Dim blnShowAllRooms As Boolean
        Dim strSQL As String
        Dim i As Integer
        Dim blnNoInfoAtAll As Boolean
        Dim arrChangeTimes As ArrayList
        '
        Try
            ' Connect to cluster database table
            Using cn As New SqlClient.SqlConnection(mDBConnection)
                cn.Open()
                ' Every cluster is read, with no filter on terminal type or content.
                strSQL = "select "
                strSQL += "ID as ClusterID "
                strSQL += "from NVClusters "
                Using objCommand As New SqlCommand(strSQL, cn)
                    Using objRead As SqlDataReader = objCommand.ExecuteReader
                        ' An exception for one cluster ends processing of the remaining clusters,
                        ' after being logged.
                        Try
                            Using cnSub As New SqlConnection(mDBConnection)
                                cnSub.Open()
                                Do While objRead.Read
                                    ' --------------------------------------------------------------------------------------
                                    ' Get all boards that have info board or info text
                                    ' --------------------------------------------------------------------------------------
                                    arrChangeTimes = New ArrayList
                                    blnNoInfoAtAll = True
                                    ' --------------------------------------------------------------------------------------
                                    ' Get Info Board schedule for specific room
                                    ' --------------------------------------------------------------------------------------
                                    strSQL = "select distinct "
                                    strSQL += "convert(varchar,PublicDateTime_From,112) as ThisDay, "
                                    strSQL += "NVInfoBoard.ID, PublicDateTime_From, PublicDateTime_To "
                                    strSQL += "from NVInfoBoard, NVClusterTerminals, NVClusterRooms "
                                    strSQL += "where NVInfoBoard.NVRoomID = NVClusterRooms.NVRoomID "
                                    strSQL += "and NVClusterRooms.NVClusterID = NVClusterTerminals.NVClusterID "
                                    strSQL += "and CONVERT(varchar,PublicDateTime_To,120) >= CONVERT(varchar,getdate(),120) "
                                    strSQL += "and BigDisplayText <> '' "
                                    strSQL += "and NVClusterTerminals.NVClusterID = @ClusterID "
                                    Using objCommandSub As New SqlCommand(strSQL, cnSub)
                                        ' The cluster ID, not a terminal ID, is the query
                                        ' parameter.
                                        objCommandSub.Parameters.AddWithValue("@ClusterID", objRead.Item("ClusterID"))
                                        Using objReadSub As SqlDataReader = objCommandSub.ExecuteReader
                                            ' The list always begins with the current moment, as
                                            ' for the other display kinds.
                                            arrChangeTimes.Add(Now)
                                            Do While objReadSub.Read
                                                blnNoInfoAtAll = False
                                                If CDate(objReadSub.Item("PublicDateTime_To")) > Now() Then
                                                    If Not arrChangeTimes.Contains(objReadSub.Item("PublicDateTime_From")) Then
                                                        If CDate(objReadSub.Item("PublicDateTime_From")) > Now Then
                                                            arrChangeTimes.Add(objReadSub.Item("PublicDateTime_From"))
                                                        End If
                                                    End If
                                                    If Not arrChangeTimes.Contains(objReadSub.Item("PublicDateTime_To")) Then
                                                        arrChangeTimes.Add(objReadSub.Item("PublicDateTime_To"))
                                                    End If
                                                End If
                                            Loop
                                        End Using
                                    End Using
                                    ' ------------------------------------------------------------------------------------
                                    ' Get Info Text schedule for specific room
                                    ' ------------------------------------------------------------------------------------
                                    strSQL = "select distinct "
                                    strSQL += "convert(varchar,DateTime_From,112) as ThisDay, "
                                    strSQL += "DateTime_From, DateTime_To "
                                    strSQL += "from NVInfoText, NVTerminal, NVClusterTerminals, NVInfoTextSchedule "
                                    strSQL += "where NVInfoTextSchedule.NVTerminalID = NVTerminal.ID "
                                    strSQL += "and NVTerminal.ID = NVClusterTerminals.NVTerminalID "
                                    strSQL += "and NVInfoTextSchedule.NVInfoTextID = NVInfoText.ID "
                                    strSQL += "and NVClusterTerminals.NVClusterID = @ClusterID "
                                    strSQL += "and CONVERT(varchar,DateTime_To,120) >= CONVERT(varchar,getdate(),120) "
                                    strSQL += "and AllowInfoText = 1 "
                                    Using objCommandSub As New SqlCommand(strSQL, cnSub)
                                        objCommandSub.Parameters.AddWithValue("@ClusterID", objRead.Item("ClusterID"))
                                        Using objReadSub As SqlDataReader = objCommandSub.ExecuteReader
                                            Do While objReadSub.Read
                                                blnNoInfoAtAll = False
                                                If CDate(objReadSub.Item("DateTime_To")) > Now() Then
                                                    If Not arrChangeTimes.Contains(objReadSub.Item("DateTime_From")) Then
                                                        If CDate(objReadSub.Item("DateTime_From")) > Now Then
                                                            arrChangeTimes.Add(objReadSub.Item("DateTime_From"))
                                                        End If
                                                    End If
                                                    If Not arrChangeTimes.Contains(objReadSub.Item("DateTime_To")) Then
                                                        arrChangeTimes.Add(objReadSub.Item("DateTime_To"))
                                                    End If
                                                End If
                                            Loop
                                        End Using
                                    End Using
                                    ' Sorted before the day-ahead midnights are appended, which
                                    ' therefore sit at the end of the list.
                                    arrChangeTimes.Sort()
                                    For i = 1 To intDaysInAdvance
                                        arrChangeTimes.Add(DateValue(Now.ToString).AddDays(i))
                                    Next i
                                    ' Create public displays for calculated dates
                                    ClusterDisplay.DeleteOldFTPjobs(mModule, mDBConnection, objRead.Item("ClusterID"))
                                    For i = 0 To arrChangeTimes.Count - 1
                                        ' Builds one cluster display per entry, passing the entry
                                        ' as a boxed DateTime along with the cluster ID.
                                        ClusterDisplay.CreateClusterDisplays(mModule, mDBConnection, objRead.Item("ClusterID"), arrChangeTimes.Item(i), blnShowAllRooms, mLicenseValid, mDoNotShow)
                                    Next i
                                    arrChangeTimes.Sort()
                                Loop
                            End Using
                        Catch ex As Exception
                            Console.WriteLine(ex.ToString)
                            viewMAXLog.WriteToLog(mModule, mDBConnection, "ERROR > " & ex.ToString)
                        End Try
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            viewMAXLog.WriteToLog(mModule, mDBConnection, "ERROR > " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Sets BigDisplayUpdated on NVConfig to intValue; a value of 1 also resets InfoTextUpdated to
    ''' 0 first.
    ''' </summary>
    Public Shared Sub UpdateConfig(ByVal intValue As Integer)
        Dim strSQL As String
        '
        Try
            If intValue = 1 Then
                ' UpdateInfoText catches its own errors, so a failure there is logged and this
                ' method still goes on to write BigDisplayUpdated.
                UpdateInfoText(0)
            End If
            Using cn As New SqlClient.SqlConnection(mDBConnection)
                cn.Open()
                ' There is no where clause, so every NVConfig row gets the new value.
                strSQL = "update "
                strSQL += "NVConfig set "
                strSQL += "BigDisplayUpdated = @Value "
                Using objCommand As New SqlClient.SqlCommand(strSQL, cn)
                    objCommand.Parameters.AddWithValue("@Value", intValue)
                    objCommand.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            viewMAXLog.WriteToLog(mModule, mDBConnection, "ERROR > " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the InfoTextUpdated flag that UpdateRoomBoards reads to decide whether info-text
    ''' terminals need rebuilding.
    ''' </summary>
    Public Shared Sub UpdateInfoText(ByVal intValue As Integer)
        Dim strSQL As String
        '
        Try
            Using cn As New SqlClient.SqlConnection(mDBConnection)
                cn.Open()
                strSQL = "update "
                strSQL += "NVConfig "
                ' Again without a where clause, so all NVConfig rows are set.
                strSQL += "set InfoTextUpdated = @Value "
                Using objCommand As New SqlClient.SqlCommand(strSQL, cn)
                    objCommand.Parameters.AddWithValue("@Value", intValue)
                    objCommand.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            viewMAXLog.WriteToLog(mModule, mDBConnection, "ERROR > " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Clears the Changed flag that the second query in UpdateRoomBoards selects on, so rooms
    ''' flagged before this call are no longer picked up there.
    ''' </summary>
    Public Shared Sub ResetRooms()
        Dim strSQL As String
        '
        Try
            Using cn As New SqlClient.SqlConnection(mDBConnection)
                cn.Open()
                strSQL = "update "
                strSQL += "NVRoom set "
                strSQL += "Changed = 0 "
                ' Limits the update to flagged rooms, so rooms already at 0 are not rewritten.
                strSQL += "where Changed = 1 "
                Using objCommand As New SqlClient.SqlCommand(strSQL, cn)
                    objCommand.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            viewMAXLog.WriteToLog(mModule, mDBConnection, "ERROR > " & ex.ToString)
        End Try
    End Sub
    '
End Class
End Namespace
