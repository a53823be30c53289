' Renders the event listings of one cluster of display terminals into JPEG images stored in
' NVImages, and queues each image in NVFTPUpload. CreateClusterDisplays runs the steps in a fixed
' order. It loads the cluster settings and event IDs into Shared fields, may let a low-occupancy
' template replace the normal one, and uses the Allocation string to pick which terminals show
' listing pages. Each of those terminals draws the next page through GetTemplate, GetTemplatePic,
' GetTemplateText and WriteEventDetails, and every other cluster terminal gets its default screen.
' Because every step reads and writes the same Shared fields, the result depends on that order.
Imports System.Drawing.Imaging
Imports System.Data.SqlClient

Public Class ClusterDisplay

#Region "Declares"


    ''' <summary>
    ''' Chooses the order of the event query: True sorts by BigDisplayText first. GetClusterDetails
    ''' sets it, and GetLOTemplate overwrites it when the low-occupancy template takes over, so the
    ''' second event load can come back in a different order.
    ''' </summary>
    Private Shared bolAlphabetical As Boolean
    Private Shared bolSendDefaultScreen As Boolean
    ''' <summary>
    ''' Template used for listing pages. It starts as the cluster's NVTemplateID and is replaced by
    ''' intLowOccupancyTemplateID when the low-occupancy test passes. GetTemplate receives it as a
    ''' parameter and reads its layout, pictures and text boxes from it.
    ''' </summary>
    Private Shared intTemplateID As Integer
    ''' <summary>
    ''' Copy of the cluster being rendered, kept here because WriteEventDetails filters its
    ''' per-event query on it and takes no cluster parameter.
    ''' </summary>
    Private Shared intClusterID As Integer

    ''' <summary>
    ''' Events per listing page; a null or zero value in the database becomes 99. It drives both the
    ''' page count in GetActiveTerminals and the slice of arrEvents that GetTemplate gives each
    ''' page, so both must see the same value.
    ''' </summary>
    Private Shared intMaxRowsPerScreen As Integer
    ''' <summary>
    ''' Upper bound on the average number of events per terminal at which the low-occupancy template
    ''' is used. It is 99 when null, so with a low-occupancy template set, the switch happens unless
    ''' a cluster averages more than 99 events per terminal.
    ''' </summary>
    Private Shared intLowOccupancyRowsThreshold As Integer
    ''' <summary>
    ''' Template ID for low occupancy; 0, which is also what a null becomes, turns the switch off.
    ''' </summary>
    Private Shared intLowOccupancyTemplateID As Integer

    ''' <summary>
    ''' How many event boxes WriteEventDetails places side by side before it moves down a row. It is
    ''' read from the page template and is 0 when null; 0 and 1 both put every event on its own row.
    ''' </summary>
    Private Shared intColumnsPerRow As Integer
    ''' <summary>
    ''' Horizontal step between columns in WriteEventDetails; when 0, the step is the box width plus
    ''' one pixel.
    ''' </summary>
    Private Shared intColumnsWidth As Integer

    ''' <summary>
    ''' 1-based column of the next event box within the current row. WriteEventDetails resets it to
    ''' 1 on each call, so each event-template text box lays out its own grid.
    ''' </summary>
    Private Shared intColumnCount As Integer
    ''' <summary>
    ''' Left edge of the first column, restored to the box each time WriteEventDetails wraps to a
    ''' new row.
    ''' </summary>
    Private Shared intXOldPosition As Integer

    ''' <summary>
    ''' Number of event IDs read by the latest GetEventsToShow; CreateClusterDisplays divides it by
    ''' the terminal count for the low-occupancy test.
    ''' </summary>
    Private Shared intItemCount As Integer
    ''' <summary>
    ''' 1-based page that the next GetTemplate call draws. CreateClusterDisplays sets it to 1 and
    ''' adds 1 after each active terminal, so the nth terminal in the chosen allocation group shows
    ''' page n. GetTemplateText reads it for {$PageNumber} and to decide where the {$Error} text
    ''' appears.
    ''' </summary>
    Private Shared intCurrentPage As Integer
    ''' <summary>
    ''' Number of listing pages, set in GetActiveTerminals and possibly capped there at the number
    ''' of allocation groups. {$LastPage} shows it, and the {$Error} text is drawn only on the page
    ''' equal to it.
    ''' </summary>
    Private Shared intPageCount As Integer
    ''' <summary>
    ''' Parameter XML built by GetTemplate or GetDefaultTemplate just before they write their upload
    ''' row. AddClusterScreenToFTPuploader reads it from here, so each drawing call must build it
    ''' before queuing its image.
    ''' </summary>
    Private Shared strParameterXML As String

    ''' <summary>
    ''' Raw Allocation text of the cluster; GetActiveTerminals splits it into groups on ':' and into
    ''' terminal IDs on ','. A null column becomes an empty string.
    ''' </summary>
    Private Shared strAllocation As String

    ''' <summary>
    ''' Set by GetActiveTerminals when the events overflow, and cleared at the start of each
    ''' CreateClusterDisplays run.
    ''' </summary>
    Private Shared strError As String
    ''' <summary>
    ''' Event IDs in display order for the whole cluster, replaced on each GetEventsToShow call.
    ''' GetTemplate slices it into pages, and WriteEventDetails queries each ID again for its
    ''' fields.
    ''' </summary>
    Private Shared arrEvents As ArrayList
    Private Shared arrTerminals As ArrayList

    ''' <summary>
    ''' Only GetActiveTerminals reads this field, for its error log; every other method takes a
    ''' parameter of the same name that hides it.
    ''' </summary>
    Private Shared strDBConnection As String
    Private Shared bolStandAlone As Boolean = True

    ''' <summary>
    ''' Info texts of the terminal being drawn: elements 1 to 5 hold InfoText1 to InfoText5, and
    ''' element 0 is never read. GetInfoText replaces the array before each terminal, so one
    ''' terminal's texts do not carry over to the next.
    ''' </summary>
    Private Shared strInfoText(5) As String

#End Region

    ''' <summary>
    ''' Renders every terminal of one cluster for the moment datReference. It adds new NVImages and
    ''' NVFTPUpload rows per terminal and leaves existing rows alone. strDoNotShow names a
    ''' BigDisplayText value to leave out of the listing, and bolLicenseValid False stamps every
    ''' image with the demo overlay. Any exception that reaches the Catch ends the whole run, so
    ''' terminals after the failing step get no image.
    ''' </summary>
    Public Shared Sub CreateClusterDisplays(ByVal belvaRaModule As String, _
                                            ByVal strDBConnection As String, _
                                            ByVal ClusterID As Integer, _
                                            ByVal datReference As DateTime, _
                                            ByVal bolIncludeAllRoom As Boolean, _
                                            ByVal bolLicenseValid As Boolean, _
                                            ByVal strDoNotShow As String)

        ' Cleared first so an overflow message from an earlier run cannot show. GetActiveTerminals
        ' sets it again only when the events need more pages than the Allocation has groups.
        strError = ""

        Dim intTerminal As Integer = -1
        Dim arrAllTerm As New ArrayList

        Dim arrActiveTerm As New ArrayList

        ' Stored in the Shared field before any other step, since WriteEventDetails reads it when
        ' it fills event rows.
        intClusterID = ClusterID

        ' GetClusterDetails must run before the first event load: it sets the sort flag passed to
        ' GetEventsToShow and the rows-per-screen value that later decides the page count.
        Try

            ' Find the cluster attributes
            GetClusterDetails(belvaRaModule, strDBConnection, intClusterID)

            'Get all the events to be shown
            GetEventsToShow(belvaRaModule, strDBConnection, intClusterID, datReference, bolAlphabetical, strDoNotShow)

            ' With an empty terminal list, the low-occupancy quotient below is a floating division
            ' by zero, giving Infinity or NaN. Both compare False, so the normal template stays,
            ' and the loops below draw no terminal.
            arrAllTerm = GetAllTerminals(belvaRaModule, strDBConnection, intClusterID)

            'Check if lowoccupancy - threshold = reached
            If intItemCount / arrAllTerm.Count <= intLowOccupancyRowsThreshold And intLowOccupancyTemplateID <> 0 Then
                ' Reached when the average number of events per terminal is at or below the
                ' threshold and a low-occupancy template is set. With 6 events, 3 terminals and
                ' threshold 2, the quotient 2.0 passes; with 7 events it is about 2.33 and the
                ' normal template stays. GetLOTemplate then replaces the sort flag and rows per
                ' screen with the low-occupancy template's values.
                GetLOTemplate(belvaRaModule, strDBConnection, intLowOccupancyTemplateID)
                ' Loaded again because the new sort flag can change the order. The filters are the
                ' same, so the set of events and intItemCount stay as they were; only their order
                ' can differ.
                GetEventsToShow(belvaRaModule, strDBConnection, intClusterID, datReference, bolAlphabetical, strDoNotShow)
                ' From here on, GetTemplate draws with the low-occupancy template instead of the
                ' cluster's own.
                intTemplateID = intLowOccupancyTemplateID
            End If

            ' Find out which terminals can show everything
            arrActiveTerm = GetActiveTerminals(belvaRaModule)

            ' Active terminals (can show everything)
            intCurrentPage = 1
            ' The order of IDs in the chosen allocation group decides the page: with the group
            ' "4,7", terminal 4 draws page 1 and terminal 7 draws page 2. If GetActiveTerminals
            ' returned Nothing after an error, this For Each throws, and the Catch ends the run
            ' before any default screen is drawn.
            For Each intTerminal In arrActiveTerm
                ' Loaded before drawing because the text placeholders read the Shared strInfoText
                ' array, which holds only one terminal's texts at a time.
                GetInfoText(belvaRaModule, strDBConnection, datReference, intTerminal)
                ' Draws the page in the Shared intCurrentPage rather than a page passed as an
                ' argument; IncludeAllRoom is passed as False here.
                GetTemplate(belvaRaModule, strDBConnection, intTerminal, intTemplateID, datReference, False, bolLicenseValid)

                ' Moves to the next page for the next active terminal.
                intCurrentPage = intCurrentPage + 1
            Next

            ' Other terminals (CurrenPage > PageCount : can not show everything)
            For Each intTerminal In arrAllTerm
                ' Terminals outside the chosen allocation group get their default screen instead
                ' of a listing page; when there are no events, that is every terminal. Contains
                ' finds a match because both lists hold boxed Integers, which it compares by
                ' value.
                If Not arrActiveTerm.Contains(intTerminal) Then
                    GetInfoText(belvaRaModule, strDBConnection, datReference, intTerminal)
                    ' Info texts were loaded just before, so the default screen can show this
                    ' terminal's {$InfoText} values too.
                    GetDefaultTemplate(belvaRaModule, strDBConnection, intTerminal, datReference, bolLicenseValid)
                End If
            Next

            If intItemCount = 0 And bolSendDefaultScreen Then
                Exit Sub
            End If

        Catch ex As Exception
            ' Failures are written to the console and the log but not raised, so the caller cannot
            ' tell from this method whether all terminals were drawn.
            Console.WriteLine(ex.ToString)
            viewMAXLog.WriteToLog(belvaRaModule, strDBConnection, "ERROR > " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the cluster joined with its template and stores the sort order, allocation, rows per
    ''' screen, low-occupancy settings and template ID in the Shared fields. When no row matches, or
    ''' the query fails, the fields keep whatever a previous run left in them.
    ''' </summary>
    Public Shared Sub GetClusterDetails(ByVal belvaRaModule As String, _
                        ByVal strDBConnection As String, _
                        ByVal intClusterID As Integer)

        Dim strSQL As String = ""

        Try
            Using oConn As New SqlConnection(strDBConnection)
                oConn.Open()

                ' Get the template data
                strSQL = "select "
                strSQL &= "SortAlphabetical, Allocation, MaxRowsPerScreen, "
                strSQL &= "LowOccupancyRowsThreshold, NVLowOccupancyTemplateID, NVTemplateID "
                strSQL &= "from NVClusters, NVTemplate "
                strSQL &= "where NVClusters.NVTemplateID = NVTemplate.ID "
                ' The cluster ID is an Integer, so it is written into the SQL as digits.
                strSQL &= "and NVClusters.ID = " & intClusterID & " "

                ' Execute Select
                Using cmd As New SqlCommand(strSQL, oConn)
                    Using rdr As SqlDataReader = cmd.ExecuteReader
                        ' Only the first row is read, since the cluster ID selects a single
                        ' cluster.
                        If rdr.Read() Then

                            ' A null SortAlphabetical is treated as False.
                            bolAlphabetical = False
                            If Not IsDBNull(rdr("SortAlphabetical")) Then
                                If CBool(rdr("SortAlphabetical")) Then
                                    bolAlphabetical = True
                                End If
                            End If

                            strAllocation = rdr("Allocation").ToString
                            intTemplateID = CInt(rdr("NVTemplateID"))

                            If Not IsDBNull(rdr("MaxRowsPerScreen")) Then
                                ' Zero and null both lead to 99 rows per page, so 150 events give
                                ' 2 pages.
                                If CInt(rdr("MaxRowsPerScreen")) = 0 Then
                                    intMaxRowsPerScreen = 99
                                Else
                                    intMaxRowsPerScreen = CInt(rdr("MaxRowsPerScreen"))
                                End If
                            Else
                                intMaxRowsPerScreen = 99
                            End If

                            If Not IsDBNull(rdr("LowOccupancyRowsThreshold")) Then
                                intLowOccupancyRowsThreshold = CInt(rdr("LowOccupancyRowsThreshold"))
                            Else
                                intLowOccupancyRowsThreshold = 99
                            End If

                            If Not IsDBNull(rdr("NVLowOccupancyTemplateID")) Then
                                intLowOccupancyTemplateID = CInt(rdr("NVLowOccupancyTemplateID"))
                            Else
                                intLowOccupancyTemplateID = 0
                            End If

                        End If

                        ' The reader is closed before the Using blocks end, as in the other query
                        ' methods; disposal would close it as well.
                        rdr.Close()

                    End Using
                End Using
            End Using

        Catch ex As Exception
            ' Logged, not raised: CreateClusterDisplays goes on to the event query with whatever
            ' Shared values are already set.
            Console.WriteLine(ex.ToString)
            viewMAXLog.WriteToLog(belvaRaModule, strDBConnection, "ERROR > " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the IDs of all terminals linked to the cluster, in the order the database returns
    ''' them. On an error the list holds the IDs read so far, possibly none, and the error is only
    ''' logged. CreateClusterDisplays and DeleteOldFTPjobs both rely on this list.
    ''' </summary>
    Public Shared Function GetAllTerminals(ByVal belvaRaModule As String, _
                            ByVal strDBConnection As String, _
                            ByVal intClusterID As Integer) As ArrayList

        Dim ArrAllTerminals As New ArrayList
        Dim strSQL As String = ""

        Try
            Using oConn As New SqlConnection(strDBConnection)
                oConn.Open()

                strSQL = "select "
                strSQL &= "NVTerminalID "
                strSQL &= "from NVClusterTerminals "
                strSQL &= "where NVClusterTerminals.NVClusterID = " & intClusterID & " "

                Using cmd As New SqlCommand(strSQL, oConn)
                    Using rdr As SqlDataReader = cmd.ExecuteReader
                        While rdr.Read()
                            ' Stored as a boxed Integer, so ArrayList.Contains in
                            ' CreateClusterDisplays can match it against the Integers taken from
                            ' the Allocation string.
                            ArrAllTerminals.Add(CInt(rdr("NVTerminalID")))

                        End While

                        rdr.Close()

                    End Using
                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            viewMAXLog.WriteToLog(belvaRaModule, strDBConnection, "ERROR > " & ex.ToString)
        End Try

        Return ArrAllTerminals

    End Function

    ''' <summary>
    ''' Fills arrEvents with the IDs of events that belong to a room of the cluster and whose public
    ''' window contains datReference. Their BigDisplayText must not be null, empty or equal to
    ''' strDoNotShow. The bolAlphabetical parameter hides the Shared field of the same name; callers
    ''' pass the field.
    ''' </summary>
    Private Shared Sub GetEventsToShow(ByVal belvaRaModule As String, _
                        ByVal strDBConnection As String, _
                        ByVal intClusterID As Integer, _
                        ByVal datReference As DateTime, _
                        ByVal bolAlphabetical As Boolean, _
                        ByVal strDoNotShow As String)
        'Haalt de events op voor een template.

        arrEvents = New ArrayList

        Dim strSQL As String = ""

        Try
            Using oConn As New SqlConnection(strDBConnection)
                oConn.Open()

                ' With SELECT DISTINCT, SQL Server requires every ORDER BY column to be in the
                ' select list. That is why DispOrder, Name, BigDisplayText and PublicDatetime_From
                ' are selected, though only EventID is read.
                strSQL = "select distinct "
                strSQL &= "NVRoom.ID as RoomID, NVRoom.DispOrder, NVRoom.Name, "
                strSQL &= "NVInfoBoard.ID as EventID, NVInfoBoard.BigDisplayText, NVInfoBoard.PublicDatetime_From, "
                strSQL &= "NVClusters.Allocation, NVClusters.Name "
                strSQL &= "from NVInfoBoard, NVRoom, NVClusterRooms, NVClusters "
                strSQL &= "where NVInfoBoard.NVRoomID = NVRoom.ID "
                strSQL &= "and NVRoom.ID = NVClusterRooms.NVRoomID "
                strSQL &= "and NVClusters.ID = NVClusterRooms.NVClusterID "

                'Always check the RowTerminal(0) Datetimestamp to prevent different current-dates per mod/terminal 
                strSQL &= "and ((CONVERT(varchar,PublicDatetime_To,112) >= '" & Format(datReference, "yyyyMMdd") & "') "
                ' Style 120 renders a datetime as 'yyyy-mm-dd hh:mi:ss', the same layout Format
                ' builds from datReference, so comparing the two strings orders them as the times
                ' themselves. Together with the next line, this keeps events whose public window
                ' has started and not yet ended; the style 112 test before it compares only the
                ' date part of PublicDatetime_To.
                strSQL &= "and (CONVERT(varchar,PublicDatetime_From,120) <= '" & Format(datReference, "yyyy-MM-dd HH:mm:ss") & "') "
                strSQL &= "and (CONVERT(varchar,PublicDatetime_To,120) > '" & Format(datReference, "yyyy-MM-dd HH:mm:ss") & "') "

                'Check on the value (text) of the BigDisplayText
                strSQL &= "and NVInfoBoard.BigDisplayText IS NOT NULL "
                ' Compared through a parameter, so strDoNotShow is matched as a plain value. When
                ' it is Nothing, the parameter becomes an empty string and this test repeats the
                ' empty-text check.
                strSQL &= "and NVInfoBoard.BigDisplayText <> @DoNotShow "
                ' Closes the parenthesis opened with the date tests, so the window and text
                ' filters form one group before the cluster condition.
                strSQL &= "and NVInfoBoard.BigDisplayText <> '') "
                strSQL &= "and NVClusterRooms.NVClusterID = " & intClusterID & " "

                'Sequence questioned ...
                If bolAlphabetical Then
                    ' Alphabetical order sorts on the event text first and then falls back to room
                    ' order; within a room, events are ordered by public start time.
                    strSQL &= "order by NVInfoBoard.BigDisplayText, NVRoom.DispOrder, NVRoom.Name, NVInfoBoard.PublicDatetime_From "
                Else
                    strSQL &= "order by NVRoom.DispOrder, NVRoom.Name, NVInfoBoard.PublicDatetime_From "
                End If

                Using cmd As New SqlCommand(strSQL, oConn)
                    cmd.Parameters.AddWithValue("@DoNotShow", If(strDoNotShow, ""))
                    Using rdr As SqlDataReader = cmd.ExecuteReader
                        ' Counts rows as they are added, so it equals arrEvents.Count when the
                        ' loop ends.
                        Dim intPos As Integer = 0

                        While rdr.Read()
                            ' Kept as the boxed value the reader returns; WriteEventDetails turns
                            ' it back into text with ToString for its own query.
                            arrEvents.Add(rdr("EventID"))
                            intPos = intPos + 1
                        End While

                        ' Assigned only after the whole read succeeds. On an error, intItemCount
                        ' keeps its earlier value while arrEvents holds the rows read so far.
                        intItemCount = intPos

                        rdr.Close()
                    End Using
                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            viewMAXLog.WriteToLog(belvaRaModule, strDBConnection, "ERROR > " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Works out how many listing pages the events need and returns the terminal IDs of the
    ''' Allocation group for that count. It reads the Shared arrEvents, intMaxRowsPerScreen and
    ''' strAllocation, so GetClusterDetails, GetEventsToShow and any low-occupancy switch must run
    ''' first. It writes intPageCount and, on overflow, strError.
    ''' </summary>
    Public Shared Function GetActiveTerminals(ByVal belvaRaModule As String) As ArrayList

        Dim TMPactiveTerminals As ArrayList

        Dim intAllocation As Integer = 0
        Dim arrAvailable As New ArrayList


        Try

            ' Rounded up: 7 events at 3 rows give 2.33, so 3 pages. With no events the count is 0,
            ' no group index matches in the loop below, and the empty result sends every terminal
            ' to its default screen.
            intPageCount = CInt(Math.Ceiling(arrEvents.Count / intMaxRowsPerScreen))

            ' Get allocation
            Dim arrTemp() As String = Split(strAllocation, ":")
            ' Allocation is split on ':' into groups, each a comma list of terminal IDs; group k
            ' (counted from 0) serves a page count of k+1. This branch is taken only when the page
            ' count is at most the number of groups. With
            ' "1:1,2:1,2,3", a count of 2 selects "1,2".
            If Not intPageCount > arrTemp.GetUpperBound(0) + 1 Then
                ' Only the index equal to intPageCount - 1 matches, so exactly one group is added.
                For intAllocation = 0 To arrTemp.GetUpperBound(0)
                    If intPageCount = intAllocation + 1 Then
                        Dim arrTerminals() As String = Split(arrTemp(intPageCount - 1), ",")
                        For intPos = 0 To arrTerminals.GetUpperBound(0)
                            ' Each entry is converted with CInt; an entry that is not a number
                            ' throws, and the Catch then returns Nothing.
                            arrAvailable.Add(CInt(arrTerminals(intPos)))
                        Next
                    End If
                Next

            Else ' Too many pages
                ' This branch runs when the page count passes the number of groups. It
                ' uses the last group, caps the count at the group count and sets the text shown
                ' for {$Error}. With "1:1,2:1,2,3" and 3 rows per screen, 10 events (4 pages)
                ' end here with 3 pages, and events after page 3 are not
                ' drawn.
                Dim arrTerminals() As String = Split(arrTemp(arrTemp.GetUpperBound(0)), ",")
                For intPos = 0 To arrTerminals.GetUpperBound(0)
                    arrAvailable.Add(CInt(arrTerminals(intPos)))
                Next
                ' After the cap, {$LastPage} shows the group count, and the {$Error} text appears
                ' on the last of the capped pages.
                intPageCount = arrTemp.GetUpperBound(0) + 1
                strError = "To many events for this amount of cluster displays"
            End If

            TMPactiveTerminals = arrAvailable

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            viewMAXLog.WriteToLog(belvaRaModule, strDBConnection, "ERROR > " & ex.ToString)
            ' Nothing is returned on failure; CreateClusterDisplays loops over the result without
            ' checking it.
            TMPactiveTerminals = Nothing
        End Try

        Return TMPactiveTerminals

    End Function

    ''' <summary>
    ''' Runs only on the low-occupancy path and replaces the sort flag and rows per screen with
    ''' those of the given template, using the same null and zero rules as GetClusterDetails. The
    ''' parameter hides the Shared intTemplateID, which the caller updates itself. If the template
    ''' row is missing, both Shared values stay as they were.
    ''' </summary>
    Public Shared Sub GetLOTemplate(ByVal belvaRaModule As String, _
            ByVal strDBConnection As String, _
            ByVal intTemplateID As Integer)

        Dim strSQL As String = ""

        Try
            Using oConn As New SqlConnection(strDBConnection)
                oConn.Open()

                ' Get the template data
                strSQL = "select "
                strSQL &= "SortAlphabetical, MaxRowsPerScreen "
                strSQL &= "from NVTemplate "
                strSQL &= "where ID = " & intTemplateID & " "

                ' Execute Select
                Using cmd As New SqlCommand(strSQL, oConn)
                    Using rdr As SqlDataReader = cmd.ExecuteReader
                        If rdr.Read() Then

                            bolAlphabetical = False
                            If Not IsDBNull(rdr("SortAlphabetical")) Then
                                If CBool(rdr("SortAlphabetical")) Then
                                    bolAlphabetical = True
                                End If
                            End If

                            If Not IsDBNull(rdr("MaxRowsPerScreen")) Then
                                ' 0 or null again means 99 rows per page.
                                If CInt(rdr("MaxRowsPerScreen")) = 0 Then
                                    intMaxRowsPerScreen = 99
                                Else
                                    intMaxRowsPerScreen = CInt(rdr("MaxRowsPerScreen"))
                                End If
                            Else
                                intMaxRowsPerScreen = 99
                            End If

                        End If

                        rdr.Close()

                    End Using
                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            viewMAXLog.WriteToLog(belvaRaModule, strDBConnection, "ERROR > " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Draws the terminal's default screen, the template named by NVTerminal.NVDefaultScreenID,
    ''' with its background, pictures, fixed texts and info texts, then stores and queues it as a
    ''' default-screen image. A row is found only when the terminal appears in NVClusterTerminals,
    ''' and only the first row of the result is used. With no row, nothing is drawn or queued.
    ''' </summary>
    Private Shared Sub GetDefaultTemplate(ByVal belvaRaModule As String, _
                                          ByVal strDBConnection As String, _
                                          ByVal intTerminalID As Integer, _
                                          ByVal datReference As DateTime, _
                                          ByVal bolLicenseValid As Boolean)
        'draws a default screen.

        Dim objBmp As Bitmap = Nothing
        Dim intImageID As Integer = -1
        Dim intRotate As Integer = 0

        Dim intDefTemplateID As Integer = -1
        Dim objGraphic As Graphics = Nothing

        Dim objBmpRectangle As Rectangle = Nothing
        Dim strImageName As String = ""
        Dim xmlPar As New xmlParameter
        Dim strSQL As String = ""

        Try

            Using oConn As New SqlConnection(strDBConnection)

                oConn.Open()

                strSQL = "select "
                strSQL &= "NVTemplate.ID TemplateID, NVTemplate.Name TempName, "
                strSQL &= "PicSize, BackGroundType, color1, color2, "
                strSQL &= "GradientType, smallimage, fullimage, "
                strSQL &= "NVTerminal.Name TerminalName, NVDefaultScreenID, "
                strSQL &= "NVTerminal.ID NVTerminalID, Rotate "
                strSQL &= "from NVTemplate, NVClusters, NVClusterTerminals, NVTerminal "
                strSQL &= "where NVTemplate.ID = NVTerminal.NVDefaultScreenID "
                strSQL &= "and NVClusterTerminals.NVTerminalID = NVTerminal.ID "
                strSQL &= "and NVTerminal.ID = " & intTerminalID

                Using cmd As New SqlCommand(strSQL, oConn)
                    Using rdr As SqlDataReader = cmd.ExecuteReader

                        If rdr.Read Then

                            intDefTemplateID = CInt(rdr("NVDefaultScreenID"))

                            ' Both blending values are 0 for cluster images. The XML is kept in
                            ' the Shared strParameterXML, which AddClusterScreenToFTPuploader
                            ' writes into the upload row later in this method.
                            xmlPar.Blending_Type = 0
                            xmlPar.Blending_Time = 0
                            strParameterXML = xmlPar.Create

                            'giving back the Rectangle (objBmpRectangle) for the creation of the background
                            viewMAXDrawing.PictureSize(belvaRaModule, _
                                                   strDBConnection, _
                                                   CInt(rdr("PicSize")), _
                                                   objBmp, _
                                                   objBmpRectangle)

                            ' The bitmap handed back by PictureSize is the canvas for every
                            ' drawing step that follows.
                            objGraphic = System.Drawing.Graphics.FromImage(objBmp)

                            'Background
                            If CInt(rdr("BackGroundType")) = 0 Then
                                ' BackGroundType 0 is a colour fill through ChangeColor from
                                ' color1 to color2; null colours fall back to white. GradientType
                                ' is passed plus one, so a stored 0 arrives as 1.
                                Dim Color1 As Color
                                Dim Color2 As Color

                                If Not IsDBNull(rdr("color1")) Then
                                    Color1 = Color.FromArgb(CInt(rdr("color1")))
                                Else
                                    Color1 = Color.White
                                End If

                                If Not IsDBNull(rdr("color2")) Then
                                    Color2 = Color.FromArgb(CInt(rdr("color2")))
                                Else
                                    Color2 = Color.White
                                End If

                                Dim intGradient As Integer
                                intGradient = CInt(rdr("GradientType"))

                                viewMAXDrawing.ChangeColor(objGraphic, objBmpRectangle, Color1, Color2, intGradient + 1)

                            ElseIf CInt(rdr("BackGroundType")) = 1 Then
                                'fullimage()
                                Dim bImage() As Byte
                                ' BackGroundType 1: the stored full image is decoded and stretched
                                ' over the whole rectangle.
                                bImage = CType(rdr("fullimage"), Byte())
                                Dim objBMPpic As New System.Drawing.Bitmap(New System.IO.MemoryStream(bImage))
                                objGraphic.DrawImage(objBMPpic, objBmpRectangle)
                                objBMPpic.Dispose()

                            ElseIf CInt(rdr("BackGroundType")) = 2 Then
                                Dim Bitmapimage() As Byte
                                ' BackGroundType 2: the small image is tiled across the rectangle
                                ' with a TextureBrush. Any other BackGroundType leaves the bitmap
                                ' as PictureSize returned it.
                                Bitmapimage = CType(rdr("smallimage"), Byte())
                                Dim strmImage As New System.IO.MemoryStream(Bitmapimage)
                                Dim myBrush As TextureBrush
                                myBrush = New TextureBrush(Image.FromStream(strmImage))
                                strmImage.Close()
                                objGraphic.FillRectangle(myBrush, objBmpRectangle)
                                myBrush.Dispose()
                            End If

                            'Pen quality TEXT and PICS
                            objGraphic.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                            ' Set before the pictures are drawn, so scaled template images use
                            ' bicubic interpolation.
                            objGraphic.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

                            'Pic    'check for larep
                            objGraphic = GetTemplatePic(belvaRaModule, strDBConnection, intDefTemplateID, objGraphic)
                            'Text   'NOTE no CurrnetPage
                            objGraphic = GetDefaultTemplateText(belvaRaModule, strDBConnection, intDefTemplateID, objGraphic, datReference)

                            ' Drawn after everything else, so the demo overlay lies on top of the
                            ' template.
                            If Not bolLicenseValid Then
                                objGraphic = WriteDemoText(belvaRaModule, strDBConnection, objGraphic, objBmpRectangle)
                            End If

                            ' Used as both the NVImages name and the upload note; the "(default)"
                            ' prefix sets default screens apart from listing pages.
                            strImageName = "CLUSTER (default): [" & CStr(rdr("TerminalName")) & "]"

                            ' Rotate 1, 2 and 3 turn the finished bitmap 90, 180 and 270 degrees
                            ' clockwise; null, 0 and any other value leave it as is. Because
                            ' rotation happens after drawing, template coordinates always refer to
                            ' the unrotated layout, and a 90 or 270 degree turn swaps the image's
                            ' width and height.
                            If Not IsDBNull(rdr("Rotate")) Then
                                intRotate = CInt(rdr("Rotate"))
                            Else
                                intRotate = 0
                            End If

                            Select Case intRotate
                                Case 0
                                    objBmp.RotateFlip(RotateFlipType.RotateNoneFlipNone)
                                Case 1
                                    'rotate 90 CW
                                    objBmp.RotateFlip(RotateFlipType.Rotate90FlipNone)
                                Case 2
                                    'rotate 180 CW
                                    objBmp.RotateFlip(RotateFlipType.Rotate180FlipNone)
                                Case 3
                                    'rotate 270 CW
                                    objBmp.RotateFlip(RotateFlipType.Rotate270FlipNone)
                                Case Else
                                    'no change
                                    objBmp.RotateFlip(RotateFlipType.RotateNoneFlipNone)
                            End Select

                            ' Stores the bitmap as a JPEG and returns the new NVImages ID, or -1
                            ' if the insert failed.
                            intImageID = AddSingleImage(belvaRaModule, strDBConnection, intTerminalID, objBmp, strImageName)

                            ' The upload row gets the default-screen type passed here, while the
                            ' NVImages row gets the type that AddSingleImage sets itself.
                            AddClusterScreenToFTPuploader(belvaRaModule, strDBConnection, intTerminalID, intImageID, strImageName, datReference, viewMAXDrawing.ImageType.vmPublicDefaultScreen)

                            objGraphic.Dispose()
                            objBmp.Dispose()

                        End If

                        rdr.Close()

                    End Using
                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            viewMAXLog.WriteToLog(belvaRaModule, strDBConnection, "ERROR > " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Draws each text box of the default template, first the box colour and then the text. Values
    ''' starting with '#' get the date, timestamp and info-text placeholders filled, and {$Movie}
    ''' and {$Error} removed. Page and event tokens such as {$PageNumber} or {RoomName} are left as
    ''' written, and values without '#' are drawn literally.
    ''' </summary>
    Private Shared Function GetDefaultTemplateText(ByVal belvaRaModule As String, _
                                                   ByVal strDBConnection As String, _
                                                   ByVal intTemplateID As Integer, _
                                                   ByVal objGraphic As Graphics, _
                                                   ByVal datReference As DateTime) As Graphics
        'Haalt de info van de text op voor een template

        Dim intPos As Integer = 0
        Dim strTemplateID As String = ""
        Dim strTemplTextSQL As String = ""

        Try

            Using oConn As New SqlConnection(strDBConnection)

                oConn.Open()

                strTemplTextSQL = "select "
                strTemplTextSQL &= "ID, name, DefValue, "
                strTemplTextSQL &= "Xval, YVal, bcolor, fcolor, Width, Height,  "
                strTemplTextSQL &= "fontsize, fontname, fontstyle, TextAlign "
                strTemplTextSQL &= "from NVTempText "
                strTemplTextSQL &= "where NVTemplateID = " & intTemplateID

                'Execute Select
                Using cmd As New SqlCommand(strTemplTextSQL, oConn)

                    Using rdr As SqlDataReader = cmd.ExecuteReader
                        While rdr.Read()

                            strTemplateID = intTemplateID.ToString()

                            'Text
                            Dim objTXTcolor As Color
                            Dim objTXTSolidbrush As SolidBrush = Nothing
                            Dim strFontName As String
                            Dim intFontSize As Integer
                            Dim objfontstyle As FontStyle
                            Dim objFont As Font

                            ' fcolor and bcolor are stored as 32-bit ARGB integers; a stored value
                            ' with alpha 0 draws nothing visible.
                            objTXTcolor = Color.FromArgb(CInt(rdr("fcolor")))
                            objTXTSolidbrush = New SolidBrush(objTXTcolor)
                            strFontName = rdr("fontname").ToString
                            intFontSize = CInt(rdr("fontsize"))
                            ' Enum.Parse accepts a single name such as "Bold" or a comma list such
                            ' as "Bold, Italic", which gives the combined style. An unknown name
                            ' throws and ends the loop through the Catch.
                            objfontstyle = CType([Enum].Parse(GetType(FontStyle), CStr(rdr("fontstyle"))), FontStyle)

                            objFont = New Font(strFontName, intFontSize, objfontstyle, GraphicsUnit.Point)

                            objGraphic.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                            objGraphic.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                            objGraphic.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

                            ' Boxes & text

                            Dim intBoxH As Integer
                            Dim intBoxW As Integer
                            Dim intXval As Integer
                            Dim intYval As Integer

                            intBoxH = CInt(rdr("Height"))
                            intBoxW = CInt(rdr("Width"))
                            intXval = CInt(rdr("xval"))
                            intYval = CInt(rdr("yval"))

                            Dim BoxRectangle As New RectangleF(intXval, intYval, intBoxW, intBoxH)
                            Dim drawFormat As New StringFormat

                            'Horizontal = datatypes tinyint not null use codes
                            Select Case CInt(rdr("TextAlign"))
                                ' TextAlign holds a ContentAlignment value: this Select takes its
                                ' column (left, centre, right) and the next one its row (top,
                                ' middle, bottom). MiddleRight, for example, gives Far
                                ' horizontally and Center vertically. A value outside the enum
                                ' leaves the StringFormat defaults, which are top-left.
                                Case ContentAlignment.TopLeft, ContentAlignment.MiddleLeft, ContentAlignment.BottomLeft
                                    drawFormat.Alignment = StringAlignment.Near
                                Case ContentAlignment.TopCenter, ContentAlignment.MiddleCenter, ContentAlignment.BottomCenter
                                    drawFormat.Alignment = StringAlignment.Center
                                Case ContentAlignment.TopRight, ContentAlignment.MiddleRight, ContentAlignment.BottomRight
                                    drawFormat.Alignment = StringAlignment.Far
                            End Select
                            'Vertical = datatypes tinyint not null use codes
                            Select Case CInt(rdr("TextAlign"))
                                Case ContentAlignment.TopLeft, ContentAlignment.TopCenter, ContentAlignment.TopRight
                                    drawFormat.LineAlignment = StringAlignment.Near
                                Case ContentAlignment.MiddleLeft, ContentAlignment.MiddleCenter, ContentAlignment.MiddleRight
                                    drawFormat.LineAlignment = StringAlignment.Center
                                Case ContentAlignment.BottomLeft, ContentAlignment.BottomCenter, ContentAlignment.BottomRight
                                    drawFormat.LineAlignment = StringAlignment.Far
                            End Select

                            Dim objTXTBoxcolor As Color
                            Dim objTXTBoxSolidbrush As SolidBrush

                            objTXTBoxcolor = Color.FromArgb(CInt(rdr("bcolor")))
                            objTXTBoxSolidbrush = New SolidBrush(objTXTBoxcolor)

                            ' The whole box is filled with bcolor before the text, so an opaque
                            ' bcolor hides anything drawn there earlier by the background or
                            ' pictures.
                            objGraphic.FillRectangle(objTXTBoxSolidbrush, BoxRectangle)

                            Dim strPlaceHolderSource As String
                            strPlaceHolderSource = rdr("DefValue").ToString

                            If strPlaceHolderSource.StartsWith("#") Then

                                ' TrimStart removes every leading '#', so "##{$Today}" also
                                ' becomes "{$Today}".
                                strPlaceHolderSource = strPlaceHolderSource.TrimStart("#"c)

                                If InStr(strPlaceHolderSource, "{$Today}") > 0 Then
                                    ' Dates come from datReference in the current culture's short
                                    ' or long date format, so the screen shows the same date the
                                    ' events were filtered on.
                                    strPlaceHolderSource = strPlaceHolderSource.Replace("{$Today}", datReference.ToShortDateString)
                                End If

                                If InStr(strPlaceHolderSource, "{$Today(long)}") > 0 Then
                                    strPlaceHolderSource = strPlaceHolderSource.Replace("{$Today(long)}", datReference.ToLongDateString)
                                End If

                                If InStr(strPlaceHolderSource, "{$TimeStamp}") > 0 Then
                                    ' {$TimeStamp} uses the clock at drawing time, not
                                    ' datReference.
                                    strPlaceHolderSource = strPlaceHolderSource.Replace("{$TimeStamp}", Now.ToString)
                                End If

                                If InStr(strPlaceHolderSource, "{$InfoText1}") > 0 Then
                                    ' strInfoText elements hold Nothing for a terminal without a
                                    ' current info text, and String.Replace with Nothing removes
                                    ' the placeholder.
                                    strPlaceHolderSource = strPlaceHolderSource.Replace("{$InfoText1}", strInfoText(1))
                                End If
                                If InStr(strPlaceHolderSource, "{$InfoText2}") > 0 Then
                                    strPlaceHolderSource = strPlaceHolderSource.Replace("{$InfoText2}", strInfoText(2))
                                End If
                                If InStr(strPlaceHolderSource, "{$InfoText3}") > 0 Then
                                    strPlaceHolderSource = strPlaceHolderSource.Replace("{$InfoText3}", strInfoText(3))
                                End If
                                If InStr(strPlaceHolderSource, "{$InfoText4}") > 0 Then
                                    strPlaceHolderSource = strPlaceHolderSource.Replace("{$InfoText4}", strInfoText(4))
                                End If
                                If InStr(strPlaceHolderSource, "{$InfoText5}") > 0 Then
                                    strPlaceHolderSource = strPlaceHolderSource.Replace("{$InfoText5}", strInfoText(5))
                                End If

                                'remove no needed placeholders 
                                If InStr(strPlaceHolderSource, "{$Movie}") > 0 Then
                                    ' Both are blanked on default screens, which carry no overflow
                                    ' message.
                                    strPlaceHolderSource = strPlaceHolderSource.Replace("{$Movie}", "")
                                End If
                                If InStr(strPlaceHolderSource, "{$Error}") > 0 Then
                                    strPlaceHolderSource = strPlaceHolderSource.Replace("{$Error}", "")
                                End If

                            End If

                            ' DrawString wraps the text inside the box; text beyond the box is
                            ' clipped, because the default StringFormat flags do not include
                            ' NoClip.
                            objGraphic.DrawString(strPlaceHolderSource, objFont, objTXTSolidbrush, BoxRectangle, drawFormat)

                        End While

                        rdr.Close()
                    End Using
                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            viewMAXLog.WriteToLog(belvaRaModule, strDBConnection, "ERROR > " & ex.ToString)
        End Try

        Return objGraphic

    End Function

    ''' <summary>
    ''' Draws one listing page for a terminal. It reads the terminal's name and rotation, then the
    ''' page template's layout values, and takes the slice of arrEvents for intCurrentPage. It then
    ''' paints the background, pictures, texts, event rows and, if needed, the demo overlay, rotates
    ''' the bitmap, and stores and queues it as a public screen. It relies on the Shared
    ''' intCurrentPage, intMaxRowsPerScreen and arrEvents set by CreateClusterDisplays.
    ''' </summary>
    Private Shared Sub GetTemplate(ByVal belvaRaModule As String, _
                                   ByVal strDBConnection As String, _
                                   ByVal intTerminalID As Integer, _
                                   ByVal intTemplateID As Integer, _
                                   ByVal datReference As DateTime, _
                                   ByVal IncludeAllRoom As Boolean, _
                                   ByVal bolLicenseValid As Boolean)

        'Haalt de events op voor een template.

        Dim intPos As Integer = 0

        Dim arrPageEvents As ArrayList

        Dim intImageID As Integer = -1
        Dim intRowsHeight As Integer = 0

        Dim objGraphic As Graphics = Nothing
        Dim objBmpRectangle As Rectangle = Nothing
        Dim strImageName As String = ""
        Dim strTerminalName As String = ""
        Dim intRotate As Integer = 0
        Dim bImage() As Byte

        Dim objBmp As Bitmap = Nothing

        Dim xmlPar As New xmlParameter
        Dim strSQL As String = ""

        Try

            Using oConn As New SqlConnection(strDBConnection)
                oConn.Open()

                'PART 1 Get Terminal    
                strSQL = "select "
                strSQL &= "Name, ID, Rotate "
                strSQL &= "from NVTerminal "
                strSQL &= "where ID = " & intTerminalID

                Using cmd As New SqlCommand(strSQL, oConn)
                    Using rdr As SqlDataReader = cmd.ExecuteReader

                        If rdr.Read() Then
                            ' Name and rotation come from the terminal itself, so terminals of one
                            ' cluster can be mounted differently and still share one template.
                            strTerminalName = CStr(rdr("Name"))

                            If Not IsDBNull(rdr("Rotate")) Then
                                intRotate = CInt(rdr("Rotate"))
                            Else
                                intRotate = 0
                            End If
                        End If

                        rdr.Close()
                    End Using
                End Using

                'PART 3 Get Template
                strSQL = "select "
                strSQL &= "NVTemplate.ID TemplateID, NVTemplate.Name TempName, "
                strSQL &= "MaxRowsPerScreen, RowsHeight, ColumnsWidth, ColumnsPerRow, "
                strSQL &= "PicSize, BackGroundType, color1, color2, GradientType, "
                strSQL &= "smallimage, fullimage "
                strSQL &= "from NVTemplate "
                strSQL &= "where NVTemplate.ID = " & intTemplateID

                Using cmd As New SqlCommand(strSQL, oConn)
                    Using rdr As SqlDataReader = cmd.ExecuteReader

                        If rdr.Read Then

                            ' RowsHeight stays local and is passed down to WriteEventDetails,
                            ' while column width and count go to the Shared fields that method
                            ' reads. A 0 in any of them means the box size decides the step.
                            If IsDBNull(rdr("RowsHeight")) Then
                                intRowsHeight = 0
                            Else
                                intRowsHeight = CInt(rdr("RowsHeight"))
                            End If

                            If IsDBNull(rdr("ColumnsWidth")) Then
                                intColumnsWidth = 0
                            Else
                                intColumnsWidth = CInt(rdr("ColumnsWidth"))
                            End If

                            If IsDBNull(rdr("ColumnsPerRow")) Then
                                intColumnsPerRow = 0
                            Else
                                intColumnsPerRow = CInt(rdr("ColumnsPerRow"))
                            End If

                            xmlPar.Blending_Type = 0
                            xmlPar.Blending_Time = 0
                            ' Built with the same fixed blending values as the default screen; it
                            ' must be ready before AddClusterScreenToFTPuploader runs further
                            ' down.
                            strParameterXML = xmlPar.Create

                            'Get evenID's for template
                            arrPageEvents = New ArrayList

                            ' Page p covers indices (p-1)*m to p*m-1 of arrEvents. With m = 3 and
                            ' 7 events, page 2 takes indices 3 to 5, and page 3 takes only 6
                            ' before the loop stops at 7.
                            For intPos = (intCurrentPage - 1) * intMaxRowsPerScreen To (intCurrentPage - 1) * intMaxRowsPerScreen + intMaxRowsPerScreen - 1
                                If intPos >= arrEvents.Count Then
                                    Exit For
                                End If
                                arrPageEvents.Add(arrEvents(intPos))
                            Next

                            'giving back the Rectangle (objBmpRectangle) for the creation of the background
                            viewMAXDrawing.PictureSize(belvaRaModule, _
                                                   strDBConnection, _
                                                   CInt(rdr("PicSize")), _
                                                   objBmp, _
                                                   objBmpRectangle)

                            objGraphic = System.Drawing.Graphics.FromImage(objBmp)

                            'Background
                            If CInt(rdr("BackGroundType")) = 0 Then
                                'gradient/plain background   Colors and gradient Type are NOT NULL
                                Dim Color1 As Color
                                Dim Color2 As Color

                                ' Same background rules as the default screen: 0 is a colour fill,
                                ' 1 a stretched image, 2 a tiled image, and anything else leaves
                                ' the bitmap untouched.
                                If Not IsDBNull(rdr("color1")) Then
                                    Color1 = Color.FromArgb(CInt(rdr("color1")))
                                Else
                                    Color1 = Color.White
                                End If

                                If Not IsDBNull(rdr("color2")) Then
                                    Color2 = Color.FromArgb(CInt(rdr("color2")))
                                Else
                                    Color2 = Color.White
                                End If

                                Dim intGradient As Integer
                                intGradient = CInt(rdr("GradientType"))

                                viewMAXDrawing.ChangeColor(objGraphic, objBmpRectangle, Color1, Color2, intGradient + 1)

                            ElseIf CInt(rdr("BackGroundType")) = 1 Then
                                'fullimage()
                                bImage = CType(rdr("fullimage"), Byte())

                                Dim objBMPpic As New System.Drawing.Bitmap(New System.IO.MemoryStream(bImage))
                                objGraphic.DrawImage(objBMPpic, objBmpRectangle)
                                objBMPpic.Dispose()

                            ElseIf CInt(rdr("BackGroundType")) = 2 Then
                                'smalimage()
                                Dim Bitmapimage() As Byte
                                Bitmapimage = CType(rdr("smallimage"), Byte())
                                Dim strmImage As New System.IO.MemoryStream(Bitmapimage)
                                Dim myBrush As TextureBrush
                                Dim objTileImage As Image = Image.FromStream(strmImage)
                                myBrush = New TextureBrush(objTileImage)
                                objTileImage.Dispose()
                                strmImage.Close()
                                objGraphic.FillRectangle(myBrush, objBmpRectangle)
                                myBrush.Dispose()

                            End If

                            'Pen quality TEXT and PICS
                            objGraphic.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                            objGraphic.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

                            'Pic   'checkforlarep
                            objGraphic = GetTemplatePic(belvaRaModule, strDBConnection, intTemplateID, objGraphic)

                            'Text
                            objGraphic = GetTemplateText(belvaRaModule, strDBConnection, intTemplateID, arrPageEvents, objGraphic, IncludeAllRoom, datReference, intRowsHeight)

                            ' Applied last among the drawing steps, so the overlay sits above the
                            ' event rows.
                            If Not bolLicenseValid Then
                                objGraphic = WriteDemoText(belvaRaModule, strDBConnection, objGraphic, objBmpRectangle)
                            End If

                        End If

                        ' Uses the rotation read in part 1; 0, null and unknown values leave the
                        ' bitmap as drawn.
                        Select Case intRotate
                            Case 0
                                'no change
                                objBmp.RotateFlip(RotateFlipType.RotateNoneFlipNone)
                            Case 1
                                'rotate 90 CW
                                objBmp.RotateFlip(RotateFlipType.Rotate90FlipNone)
                            Case 2
                                'rotate 180 CW
                                objBmp.RotateFlip(RotateFlipType.Rotate180FlipNone)
                            Case 3
                                'rotate 270 CW
                                objBmp.RotateFlip(RotateFlipType.Rotate270FlipNone)
                            Case Else
                                'no change
                                objBmp.RotateFlip(RotateFlipType.RotateNoneFlipNone)
                        End Select


                        ' "CLUSTER: [name]" serves as both the NVImages name and the upload note.
                        strImageName = "CLUSTER: [" & strTerminalName & "]"

                        intImageID = AddSingleImage(belvaRaModule, strDBConnection, intTerminalID, objBmp, strImageName)

                        ' Queued with the public-screen type and the strParameterXML built above
                        ' for this page.
                        AddClusterScreenToFTPuploader(belvaRaModule, strDBConnection, intTerminalID, intImageID, strImageName, datReference, viewMAXDrawing.ImageType.vmPublicScreen)

                        objGraphic.Dispose()

                        objBmp.Dispose()
                        ' Reset so the Finally block skips a second disposal of the bitmap.
                        objBmp = Nothing

                        rdr.Close()
                    End Using
                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            viewMAXLog.WriteToLog(belvaRaModule, strDBConnection, "ERROR > " & ex.ToString)
        Finally
            ' Releases the drawing objects when an exception stops the method between creating and
            ' disposing them.
            If objGraphic IsNot Nothing Then objGraphic.Dispose()
            If objBmp IsNot Nothing Then objBmp.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Draws every picture row of the template onto the given Graphics and returns the same object.
    ''' AutoSize null or 1 stretches the picture to its box. AutoSize 0 shrinks it to fit while
    ''' keeping its aspect ratio and places it at the box's top-left; any other value shrinks it the
    ''' same way and centres it. In those last two modes, pictures smaller than the box keep their
    ''' size.
    ''' </summary>
    Private Shared Function GetTemplatePic(ByVal belvaRaModule As String, _
                                           ByVal strDBConnection As String, _
                                           ByVal intTemplateID As Integer, _
                                           ByVal objGraphic As Graphics) As Graphics
        'Haalt de plaatjes op voor een template

        Dim strSQL As String = ""
        Dim strPicSQL As String = ""

        Dim intOrgHeight As Integer
        Dim intOrgWidth As Integer
        Dim intNewHeight As Integer = 0
        Dim intNewWidth As Integer = 0

        Dim bImage() As Byte

        Try

            Using oConn As New SqlConnection(strDBConnection)
                oConn.Open()

                strPicSQL = "select "
                strPicSQL &= "Name, Xval, YVal, Width, Height, AutoSize, Image "
                strPicSQL &= "from NVTempPic "
                strPicSQL &= "where NVTemplateID = " & intTemplateID

                'Execute Select
                Using cmd As New SqlCommand(strPicSQL, oConn)
                    Using rdr As SqlDataReader = cmd.ExecuteReader

                        While rdr.Read()

                            bImage = CType(rdr("image"), Byte())
                            Dim strmPic As New System.IO.MemoryStream(bImage)
                            ' The Bitmap is built on its own stream, which stays open, because
                            ' GDI+ needs the source stream for the bitmap's lifetime.
                            Dim objBMP2pic As New System.Drawing.Bitmap(New System.IO.MemoryStream(bImage))
                            strmPic.Close()

                            'Pics
                            Dim intYval As Integer
                            Dim intXval As Integer
                            Dim intBoxH As Integer
                            Dim intBoxW As Integer

                            intXval = CInt(rdr("Xval"))
                            intYval = CInt(rdr("yval"))
                            intBoxW = CInt(rdr("Width"))
                            intBoxH = CInt(rdr("Height"))

                            If IsDBNull(rdr("AutoSize")) Then
                                objGraphic.DrawImage(objBMP2pic, intXval, intYval, intBoxW, intBoxH)
                            Else
                                If CInt(rdr("AutoSize")) = 1 Then
                                    'autosize = 1
                                    objGraphic.DrawImage(objBMP2pic, intXval, intYval, intBoxW, intBoxH)

                                ElseIf CInt(rdr("AutoSize")) = 0 Then
                                    'autosize=  0 no stretching og rotation
                                    With objBMP2pic
                                        ' Fits to height first: a 400 x 200 picture in a 100 x 100
                                        ' box becomes 200 x 100 here, and the width check below
                                        ' then scales it to 100 x 50.
                                        If .Height > intBoxH Then
                                            intOrgHeight = intBoxH
                                            intOrgWidth = CInt((intBoxH / .Height) * .Width)
                                        Else
                                            intOrgHeight = .Height
                                            intOrgWidth = .Width
                                        End If
                                    End With

                                    If intOrgWidth > intBoxW Then
                                        intOrgHeight = CInt((intBoxW / intOrgWidth) * intOrgHeight)
                                        intOrgWidth = intBoxW
                                    End If
                                    objGraphic.DrawImage(objBMP2pic, intXval, intYval, intOrgWidth, intOrgHeight)

                                Else
                                    'autosize = 2 
                                    'keep aspect ratio, centered
                                    'make it place in the available space 
                                    With objBMP2pic
                                        ' Same height-then-width fit as AutoSize 0; only the
                                        ' placement below differs.
                                        If .Height > intBoxH Then
                                            intNewHeight = intBoxH
                                            intNewWidth = CInt((intBoxH / .Height) * .Width)
                                        Else
                                            intNewHeight = .Height
                                            intNewWidth = .Width
                                        End If
                                    End With

                                    If intNewWidth > intBoxW Then
                                        intNewHeight = CInt((intBoxW / intNewWidth) * intNewHeight)
                                        intNewWidth = intBoxW
                                    End If

                                    ' Centred using integer halves of the spare space: the 100 x
                                    ' 50 result in a 100 x 100 box at (x, y) is drawn at (x, y +
                                    ' 25).
                                    Dim objPicSize As New Rectangle(intXval + ((intBoxW - intNewWidth) \ 2), intYval + ((intBoxH - intNewHeight) \ 2), intNewWidth, intNewHeight)
                                    objGraphic.DrawImage(objBMP2pic, objPicSize)

                                End If
                            End If

                            ' Each decoded picture is released right after it is drawn.
                            objBMP2pic.Dispose()

                        End While

                        rdr.Close()
                    End Using
                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            viewMAXLog.WriteToLog(belvaRaModule, strDBConnection, "ERROR > " & ex.ToString)
        End Try

        Return (objGraphic)

    End Function

    ''' <summary>
    ''' Draws each text box of the page template and decides for each box whether it is drawn once
    ''' or repeated for the page's events. A value without '#' is drawn as written. A '#' value
    ''' containing any page-level placeholder ({$Error}, {$Today}, {$PageNumber}, info texts and the
    ''' like) is filled in and drawn once. A '#' value containing none of them is treated as an
    ''' event row template and handed to WriteEventDetails with arrPageEvents.
    ''' </summary>
    Private Shared Function GetTemplateText(ByVal belvaRaModule As String, _
                                            ByVal strDBConnection As String, _
                                            ByVal intTemplateID As Integer, _
                                            ByVal arrPageEvents As ArrayList, _
                                            ByVal objGraphic As Graphics, _
                                            ByVal IncludeAllRoom As Boolean, _
                                            ByVal datReference As Date, _
                                            ByVal intRowsHeight As Integer) As Graphics
        'Haalt de info van de text op voor een template

        Dim intPos As Integer = 0
        Dim strTemplateID As String = ""

        Dim strTemplTextSQL As String = ""

        Try

            Using oConn As New SqlConnection(strDBConnection)
                oConn.Open()

                strTemplTextSQL = "select "
                strTemplTextSQL &= "ID, name, DefValue, "
                strTemplTextSQL &= "Xval, YVal, bcolor, fcolor, Width, Height,  "
                strTemplTextSQL &= "fontsize, fontname, fontstyle, TextAlign "
                strTemplTextSQL &= "from NVTempText "
                strTemplTextSQL &= "where NVTemplateID = " & intTemplateID

                'Execute Select
                Using cmd As New SqlCommand(strTemplTextSQL, oConn)
                    Using rdr As SqlDataReader = cmd.ExecuteReader

                        While rdr.Read()
                            strTemplateID = intTemplateID.ToString()

                            'Text
                            Dim objTXTcolor As Color
                            Dim objTXTSolidbrush As SolidBrush
                            Dim strFontName As String
                            Dim intFontSize As Integer
                            Dim objfontstyle As FontStyle
                            Dim objFont As Font

                            objTXTcolor = Color.FromArgb(CInt(rdr("fcolor")))
                            objTXTSolidbrush = New SolidBrush(objTXTcolor)
                            strFontName = rdr("fontname").ToString
                            intFontSize = CInt(rdr("fontsize"))
                            objfontstyle = CType([Enum].Parse(GetType(FontStyle), CStr(rdr("fontstyle"))), FontStyle)

                            objFont = New Font(strFontName, intFontSize, objfontstyle, GraphicsUnit.Point)

                            objGraphic.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                            objGraphic.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                            objGraphic.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

                            'Boxes & text

                            Dim intBoxH As Integer
                            Dim intBoxW As Integer
                            Dim intXval As Integer
                            Dim intYval As Integer

                            intBoxH = CInt(rdr("Height"))
                            intBoxW = CInt(rdr("Width"))
                            intXval = CInt(rdr("xval"))
                            intYval = CInt(rdr("yval"))

                            Dim BoxRectangle As New RectangleF(intXval, intYval, intBoxW, intBoxH)
                            Dim drawFormat As New StringFormat

                            'Horizontal = datatypes tinyint not null use codes
                            Select Case CInt(rdr("TextAlign"))
                                Case ContentAlignment.TopLeft, ContentAlignment.MiddleLeft, ContentAlignment.BottomLeft
                                    drawFormat.Alignment = StringAlignment.Near
                                Case ContentAlignment.TopCenter, ContentAlignment.MiddleCenter, ContentAlignment.BottomCenter
                                    drawFormat.Alignment = StringAlignment.Center
                                Case ContentAlignment.TopRight, ContentAlignment.MiddleRight, ContentAlignment.BottomRight
                                    drawFormat.Alignment = StringAlignment.Far
                            End Select
                            'Vertical = datatypes tinyint not null use codes
                            Select Case CInt(rdr("TextAlign"))
                                Case ContentAlignment.TopLeft, ContentAlignment.TopCenter, ContentAlignment.TopRight
                                    drawFormat.LineAlignment = StringAlignment.Near
                                Case ContentAlignment.MiddleLeft, ContentAlignment.MiddleCenter, ContentAlignment.MiddleRight
                                    drawFormat.LineAlignment = StringAlignment.Center
                                Case ContentAlignment.BottomLeft, ContentAlignment.BottomCenter, ContentAlignment.BottomRight
                                    drawFormat.LineAlignment = StringAlignment.Far
                            End Select

                            'box background
                            Dim objTXTBoxcolor As Color
                            Dim objTXTBoxSolidbrush As SolidBrush

                            objTXTBoxcolor = System.Drawing.Color.FromArgb(CInt(rdr("bcolor")))
                            objTXTBoxSolidbrush = New SolidBrush(objTXTBoxcolor)

                            objGraphic.FillRectangle(objTXTBoxSolidbrush, BoxRectangle)

                            Dim strPlaceHolderSource As String
                            Dim bolWriteText As Boolean

                            strPlaceHolderSource = rdr("DefValue").ToString

                            bolWriteText = True

                            If strPlaceHolderSource.StartsWith("#") Then

                                ' Starts out as an event row; any page-level placeholder found
                                ' below switches the box back to a single drawing.
                                bolWriteText = False
                                strPlaceHolderSource = strPlaceHolderSource.TrimStart("#"c)

                                If InStr(strPlaceHolderSource, "{$Error}") > 0 Then
                                    ' The overflow message goes only on the last page. With the
                                    ' group "1,2,3" and 3 capped pages, terminal 3 draws page 3
                                    ' and shows it, while the other pages get the placeholder
                                    ' removed. strError is empty unless GetActiveTerminals capped
                                    ' the pages.
                                    If intCurrentPage = intPageCount Then
                                        strPlaceHolderSource = strPlaceHolderSource.Replace("{$Error}", strError)
                                    Else
                                        strPlaceHolderSource = strPlaceHolderSource.Replace("{$Error}", "")
                                    End If

                                    bolWriteText = True
                                End If

                                If InStr(strPlaceHolderSource, "{$Today}") > 0 Then
                                    strPlaceHolderSource = strPlaceHolderSource.Replace("{$Today}", datReference.ToShortDateString)
                                    bolWriteText = True
                                End If

                                If InStr(strPlaceHolderSource, "{$Today(long)}") > 0 Then
                                    strPlaceHolderSource = strPlaceHolderSource.Replace("{$Today(long)}", datReference.ToLongDateString)
                                    bolWriteText = True
                                End If

                                If InStr(strPlaceHolderSource, "{$TimeStamp}") > 0 Then
                                    strPlaceHolderSource = strPlaceHolderSource.Replace("{$TimeStamp}", Now.ToString)
                                    bolWriteText = True
                                End If

                                If InStr(strPlaceHolderSource, "{$PageNumber}") > 0 Then
                                    ' With "#Page {$PageNumber} of {$LastPage}" on the second of
                                    ' three pages, the box reads "Page 2 of 3".
                                    strPlaceHolderSource = strPlaceHolderSource.Replace("{$PageNumber}", intCurrentPage.ToString)
                                    bolWriteText = True
                                End If

                                If InStr(strPlaceHolderSource, "{$LastPage}") > 0 Then
                                    strPlaceHolderSource = strPlaceHolderSource.Replace("{$LastPage}", intPageCount.ToString)
                                    bolWriteText = True
                                End If

                                If InStr(strPlaceHolderSource, "{$Sequence}") > 0 Then
                                    ' {$Sequence} is blanked, but it still marks the box as a
                                    ' single text.
                                    strPlaceHolderSource = strPlaceHolderSource.Replace("{$Sequence}", "")
                                    bolWriteText = True
                                End If

                                If InStr(strPlaceHolderSource, "{$InfoText1}") > 0 Then
                                    strPlaceHolderSource = strPlaceHolderSource.Replace("{$InfoText1}", strInfoText(1))
                                    bolWriteText = True
                                End If
                                If InStr(strPlaceHolderSource, "{$InfoText2}") > 0 Then
                                    strPlaceHolderSource = strPlaceHolderSource.Replace("{$InfoText2}", strInfoText(2))
                                    bolWriteText = True
                                End If
                                If InStr(strPlaceHolderSource, "{$InfoText3}") > 0 Then
                                    strPlaceHolderSource = strPlaceHolderSource.Replace("{$InfoText3}", strInfoText(3))
                                    bolWriteText = True
                                End If
                                If InStr(strPlaceHolderSource, "{$InfoText4}") > 0 Then
                                    strPlaceHolderSource = strPlaceHolderSource.Replace("{$InfoText4}", strInfoText(4))
                                    bolWriteText = True
                                End If
                                If InStr(strPlaceHolderSource, "{$InfoText5}") > 0 Then
                                    strPlaceHolderSource = strPlaceHolderSource.Replace("{$InfoText5}", strInfoText(5))
                                    bolWriteText = True
                                End If

                                'remove no needed placeholders 
                                If InStr(strPlaceHolderSource, "{$Movie}") > 0 Then
                                    strPlaceHolderSource = strPlaceHolderSource.Replace("{$Movie}", "")
                                    bolWriteText = True
                                End If
                                If InStr(strPlaceHolderSource, "{$Error}") > 0 Then
                                    strPlaceHolderSource = strPlaceHolderSource.Replace("{$Error}", "")
                                    bolWriteText = True
                                End If

                            End If

                            ' A box that mixes a page placeholder with event tokens, such as
                            ' "#{$PageNumber} {RoomName}", is drawn once with "{RoomName}" left in
                            ' the text, because any page placeholder sets bolWriteText.
                            If bolWriteText Then
                                objGraphic.DrawString(strPlaceHolderSource, objFont, objTXTSolidbrush, BoxRectangle, drawFormat)
                            Else
                                'roep hier andere functie
                                objGraphic = WriteEventDetails(belvaRaModule, strDBConnection, arrPageEvents, objGraphic, strPlaceHolderSource, objFont, objTXTSolidbrush, BoxRectangle, drawFormat, IncludeAllRoom, datReference, intRowsHeight)
                            End If

                        End While

                        rdr.Close()
                    End Using
                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            viewMAXLog.WriteToLog(belvaRaModule, strDBConnection, "ERROR > " & ex.ToString)
        End Try

        Return objGraphic

    End Function

    ''' <summary>
    ''' Draws one copy of the row template for each event on the page, starting in the template box
    ''' and stepping right by column, then down by row. Each event is queried again with the same
    ''' public window and cluster filter, and its room, times, texts, marker, directions and logo
    ''' replace the tokens. BoxRectangle is a structure passed ByVal, so moving it here leaves the
    ''' caller's box untouched for the next template text.
    ''' </summary>
    Private Shared Function WriteEventDetails(ByVal belvaRaModule As String, _
                                              ByVal strDBConnection As String, _
                                              ByVal arrPageEvents As ArrayList, _
                                              ByVal objGraphic As Graphics, _
                                              ByVal strDefaultValue As String, _
                                              ByVal myfont As Font, _
                                              ByVal BrushCol As Brush, _
                                              ByVal BoxRectangle As RectangleF, _
                                              ByVal drawFormat As StringFormat, _
                                              ByVal IncludeAllRoom As Boolean, _
                                              ByVal datReference As Date, _
                                              ByVal intRowsHeight As Integer) As Graphics
        'Haalt de info van de text op voor de te displayen events


        Dim intPos As Integer

        ' Kept unchanged; each event starts from this template, so tokens replaced for one event
        ' do not carry over to the next.
        Dim strNewString As String = strDefaultValue
        Dim strSQL As String = ""

        Try

            Using oConn As New SqlConnection(strDBConnection)
                oConn.Open()

                Dim Bitmapimage() As Byte

                intColumnCount = 1
                ' Left edge of the template box, restored on every row wrap.
                intXOldPosition = CInt(BoxRectangle.X)

                ' The original font is kept so that a marker's font swap lasts only for the event
                ' that needs it.
                Dim fntText As Font = myfont
                For intPos = 0 To arrPageEvents.Count - 1

                    strSQL = "select "
                    strSQL = strSQL & "NVRoom.name RoomName, NVRoom.Description RoomText, NVRoom.Symbol RoomSymbol, "
                    strSQL = strSQL & "NVClusterRooms.MarkerCode, "
                    strSQL = strSQL & "NVClusterRooms.Direction, NVClusterRooms.Direction_2, NVClusterRooms.Direction_3, "
                    strSQL = strSQL & "NVInfoBoard.BigDisplayText, NVInfoBoard.BigDisplayText2, NVInfoBoard.BigDisplayText3, "
                    strSQL = strSQL & "NVInfoBoard.ID as EventID, NVInfoBoard.EventDtTime_From, NVInfoBoard.EventDtTime_To, "
                    strSQL = strSQL & "NVInfoBoard.PublicDatetime_From, NVInfoBoard.PublicDatetime_to, NVInfoBoard.PDIcon, "
                    strSQL = strSQL & "NVRoom.DispOrder "
                    strSQL = strSQL & "from NVInfoBoard, NVRoom, NVClusterRooms "
                    strSQL = strSQL & "where NVClusterRooms.NVRoomID = NVInfoBoard.NVRoomID "
                    strSQL = strSQL & "and NVRoom.ID = NVClusterRooms.NVRoomID "

                    ' The window is checked again at drawing time. An event whose public window
                    ' ended after GetEventsToShow returns no row and is not drawn; the box does
                    ' not advance, so the next event takes its place.
                    strSQL = strSQL & "and ((CONVERT(varchar,PublicDatetime_To,112) >= '" & Format(datReference, "yyyyMMdd") & "') "
                    strSQL = strSQL & "and (CONVERT(varchar,PublicDatetime_From,120) <= '" & Format(datReference, "yyyy-MM-dd HH:mm:ss") & "') "
                    strSQL = strSQL & "and (CONVERT(varchar,PublicDatetime_To,120) > '" & Format(datReference, "yyyy-MM-dd HH:mm:ss") & "')) "

                    strSQL = strSQL & "and NVInfoBoard.ID = " & arrPageEvents(intPos).ToString & " "
                    strSQL = strSQL & "and NVClusterRooms.NVClusterID = " & intClusterID & " "

                    'Execute Select          
                    Using cmd As New SqlCommand(strSQL, oConn)
                        Using rdr As SqlDataReader = cmd.ExecuteReader

                            If rdr.Read Then
                                ' Restores the template font before each event, undoing a marker
                                ' font set for the previous one.
                                myfont = fntText

                                Dim strNewString1 As String
                                ' Removes every '#', not only leading ones, so a '#' inside the
                                ' event text template is dropped too.
                                strNewString1 = strNewString.Replace("#", "")

                                ' Token replacement is case-sensitive, so a template must spell
                                ' {RoomName}, {TimeFrom} and the other tokens exactly.
                                strNewString1 = strNewString1.Replace("{RoomName}", CStr(rdr("RoomName")))

                                If Not IsDBNull(rdr("RoomText")) Then
                                    strNewString1 = strNewString1.Replace("{RoomText}", rdr("RoomText").ToString)
                                Else
                                    strNewString1 = strNewString1.Replace("{RoomText}", "")
                                End If

                                'Logo
                                If Not IsDBNull(rdr("RoomSymbol")) Then
                                    strNewString1 = strNewString1.Replace("{RoomSymbol}", rdr("RoomSymbol").ToString)
                                Else
                                    strNewString1 = strNewString1.Replace("{RoomSymbol}", "")
                                End If

                                'Time 
                                'Event = eventdttime_From
                                If Not IsDBNull(rdr("EventDtTime_From")) Then
                                    ' Times use 24-hour HH:mm, so an event starting at 14:05 shows
                                    ' "14:05".
                                    strNewString1 = strNewString1.Replace("{TimeFrom}", CDate(rdr("EventDtTime_From")).ToString("HH:mm"))
                                Else
                                    strNewString1 = strNewString1.Replace("{TimeFrom}", "")
                                End If

                                'Event = eventdttime_to
                                If Not IsDBNull(rdr("EventDtTime_To")) Then
                                    strNewString1 = strNewString1.Replace("{TimeTo}", CDate(rdr("EventDtTime_To")).ToString("HH:mm"))
                                Else
                                    strNewString1 = strNewString1.Replace("{TimeTo}", "")
                                End If

                                'Date 
                                'Event = eventdttime_From
                                If Not IsDBNull(rdr("EventDtTime_From")) Then
                                    ' Dates use the current culture's short date format.
                                    strNewString1 = strNewString1.Replace("{DateFrom}", CDate(rdr("EventDtTime_From")).ToShortDateString)
                                Else
                                    strNewString1 = strNewString1.Replace("{DateFrom}", "")
                                End If

                                'Event = eventdttime_To
                                If Not IsDBNull(rdr("EventDtTime_To")) Then
                                    strNewString1 = strNewString1.Replace("{DateTo}", CDate(rdr("EventDtTime_To")).ToShortDateString)
                                Else
                                    strNewString1 = strNewString1.Replace("{DateTo}", "")
                                End If

                                'Add Text
                                'Big
                                If Not IsDBNull(rdr("BigDisplayText")) Then
                                    ' A null big display text becomes a single space rather than
                                    ' an empty string, as do null directions below; null room text
                                    ' and symbol, and missing times and dates, become empty.
                                    strNewString1 = strNewString1.Replace("{BigDisplayText1}", CStr(rdr("BigDisplayText")))
                                Else
                                    strNewString1 = strNewString1.Replace("{BigDisplayText1}", " ")
                                End If
                                If Not IsDBNull(rdr("BigDisplayText2")) Then
                                    strNewString1 = strNewString1.Replace("{BigDisplayText2}", CStr(rdr("BigDisplayText2")))
                                Else
                                    strNewString1 = strNewString1.Replace("{BigDisplayText2}", " ")
                                End If
                                If Not IsDBNull(rdr("BigDisplayText3")) Then
                                    strNewString1 = strNewString1.Replace("{BigDisplayText3}", CStr(rdr("BigDisplayText3")))
                                Else
                                    strNewString1 = strNewString1.Replace("{BigDisplayText3}", " ")
                                End If

                                'Marker
                                If InStr(strNewString1, "{marker}", vbTextCompare) > 0 Then
                                    If Not IsDBNull(rdr("MarkerCode")) Then
                                        ' MarkerCode is a character code, drawn with the
                                        ' "belvaRa" font at the field's size.
                                        strNewString1 = strNewString1.Replace("{Marker}", CStr(ChrW(CInt(rdr("MarkerCode")))))
                                        'kijken welke font
                                        myfont = New Font("belvaRa", myfont.Size)
                                    Else
                                        ' Without a marker code, the token is removed and the
                                        ' template font stays in use.
                                        strNewString1 = strNewString1.Replace("{Marker}", "")
                                    End If
                                End If

                                'DIRECTIONS
                                If Not IsDBNull(rdr("Direction")) Then
                                    strNewString1 = strNewString1.Replace("{Direction1}", CStr(rdr("Direction")))
                                Else
                                    strNewString1 = strNewString1.Replace("{Direction1}", " ")
                                End If

                                If Not IsDBNull(rdr("Direction_2")) Then
                                    strNewString1 = strNewString1.Replace("{Direction2}", CStr(rdr("Direction_2")))
                                Else
                                    strNewString1 = strNewString1.Replace("{Direction2}", " ")
                                End If

                                If Not IsDBNull(rdr("Direction_3")) Then
                                    strNewString1 = strNewString1.Replace("{Direction3}", CStr(rdr("Direction_3")))
                                Else
                                    strNewString1 = strNewString1.Replace("{Direction3}", " ")
                                End If

                                ' {Logo} draws the event's PDIcon stretched over the whole box
                                ' before the text, so the row's text lands on top of the icon;
                                ' without an icon, only the token is removed.
                                If InStr(strNewString1, "{Logo}", Microsoft.VisualBasic.CompareMethod.Text) > 0 Then
                                    If Not IsDBNull(rdr("PDIcon")) Then
                                        Bitmapimage = CType(rdr("PDIcon"), Byte())
                                        Dim myBrush As System.Drawing.Bitmap
                                        myBrush = New Bitmap(New System.IO.MemoryStream(Bitmapimage))
                                        objGraphic.DrawImage(myBrush, BoxRectangle)
                                    End If
                                    strNewString1 = strNewString1.Replace("{Logo}", "")
                                End If

                                'vervangen van <br> door crlf
                                strNewString1 = strNewString1.Replace("<br>", vbCrLf)

                                ' <br> in the template was turned into a line break above, so one
                                ' event row can span several lines within the box.
                                objGraphic.DrawString(strNewString1, myfont, BrushCol, BoxRectangle, drawFormat)

                                ' Columns fill first. With ColumnsPerRow 3, a box 200 wide at X 10
                                ' and ColumnsWidth 0, events go to X 10, 211 and 412, and the
                                ' fourth wraps back to X 10 one row lower. With ColumnsWidth 250,
                                ' the columns start at 10, 260 and 510.
                                If intColumnCount < intColumnsPerRow Then
                                    'Extra tabel ==> rows per screen wordt niet doorgegeven maar berekend !!
                                    If intColumnsWidth > 0 Then
                                        'width based on the Width of the line/box whick the user created
                                        'shall be only used for one line, location and sice of multiple lines 
                                        'is calculated by the minimum Height 
                                        '(box size in opmaak module, row hight in selecting the output module)
                                        BoxRectangle.X = BoxRectangle.X + intColumnsWidth
                                    Else
                                        BoxRectangle.X = BoxRectangle.X + BoxRectangle.Width + 1
                                    End If

                                    intColumnCount = intColumnCount + 1
                                Else
                                    ' RowsHeight from the page template sets the vertical step;
                                    ' when it is 0, the step is the box height plus one pixel.
                                    If intRowsHeight > 0 Then
                                        BoxRectangle.Y = BoxRectangle.Y + intRowsHeight
                                    Else
                                        BoxRectangle.Y = BoxRectangle.Y + BoxRectangle.Height + 1
                                    End If

                                    BoxRectangle.X = intXOldPosition

                                    intColumnCount = 1

                                End If

                                'Extra tabel einde

                            End If
                            rdr.Close()

                        End Using
                    End Using
                Next

            End Using

        Catch ex As Exception
            ' An error ends the loop; the rows drawn so far stay on the Graphics, which is still
            ' returned.
            Console.WriteLine(ex.ToString)
            viewMAXLog.WriteToLog(belvaRaModule, strDBConnection, "ERROR > " & ex.ToString)
        End Try

        Return objGraphic

    End Function


    ''' <summary>
    ''' Stamps a faint "DEMO" twice: first in translucent black one pixel up and left of centre,
    ''' then in translucent white one pixel down and right, which gives an embossed look over any
    ''' background. The 600 x 400 box is centred in Rect: for a 1920 x 1080 rectangle, the two boxes
    ''' start at (659, 339) and (661, 341). Alpha 48 of 255 keeps the content readable. On an error
    ''' it returns Nothing instead of the Graphics.
    ''' </summary>
    Private Shared Function WriteDemoText(ByVal belvaRaModule As String, _
                                          ByVal strDBConnection As String, _
                                          ByVal objGraphic As Graphics, _
                                          ByVal Rect As Rectangle) As Graphics
        'Toont een demo-waarschuwing

        Dim intRectHeight As Integer = 400
        Dim intRectWidth As Integer = 600

        Try

            objGraphic.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            objGraphic.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            objGraphic.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

            Dim objSolidbrush As SolidBrush
            Dim objSolidbrush2 As SolidBrush

            Dim BoxRectangle As RectangleF
            Dim drawFormat As New StringFormat
            Dim objFont As New Font("Tahoma", 100, FontStyle.Bold)

            Dim intYPos As Integer
            Dim intXPos As Integer

            drawFormat.Alignment = StringAlignment.Center
            drawFormat.LineAlignment = StringAlignment.Center

            intYPos = CInt(Int((Rect.Bottom - intRectHeight) / 2) - 1)
            intXPos = CInt(Int((Rect.Right - intRectWidth) / 2) - 1)
            objSolidbrush = New SolidBrush(Color.FromArgb(48, 0, 0, 0))
            BoxRectangle = New RectangleF(intXPos, intYPos, intRectWidth, intRectHeight)
            objGraphic.DrawString("DEMO", objFont, objSolidbrush, BoxRectangle, drawFormat)

            intYPos = CInt(Int((Rect.Bottom - intRectHeight) / 2) + 1)
            intXPos = CInt(Int((Rect.Right - intRectWidth) / 2) + 1)
            objSolidbrush2 = New SolidBrush(Color.FromArgb(48, 255, 255, 255))
            BoxRectangle = New RectangleF(intXPos, intYPos, intRectWidth, intRectHeight)
            objGraphic.DrawString("DEMO", objFont, objSolidbrush2, BoxRectangle, drawFormat)

            Return objGraphic

        Catch ex As Exception
            viewMAXLog.WriteToLog(belvaRaModule, strDBConnection, "ERROR > " & ex.ToString)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Encodes the finished bitmap as a JPEG at quality 95, inserts it into NVImages for the
    ''' terminal and returns the new row's ID. The Type column is always vmPublicScreen, whatever
    ''' kind of screen the caller drew. On failure the error is shown in a message box rather than
    ''' logged, and -1 is returned.
    ''' </summary>
    Private Shared Function AddSingleImage(ByVal belvaRaModule As String, _
                                           ByVal strDBConnection As String, _
                                           ByVal intTerminalID As Integer, _
                                           ByVal TmpBitmap As Bitmap, _
                                           ByVal strImageName As String) As Integer

        Dim intPos As Integer = 0
        Dim ms As New System.IO.MemoryStream
        Dim intImageID As Integer = -1

        Dim strSQL As String = ""

        Try

            Using oConn As New SqlConnection(strDBConnection)

                oConn.Open()

                Dim bJpgImage() As Byte
                Dim ePara As EncoderParameter
                Dim ePAra2 As EncoderParameters
                Dim eInfo As ImageCodecInfo

                ePAra2 = New EncoderParameters(1)
                ' The quality encoder parameter takes a Long, hence 95L.
                ePara = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 95L)

                ePAra2.Param(0) = ePara
                eInfo = viewMAXDrawing.GetEncoderInfo("image/jpeg")

                TmpBitmap.Save(ms, eInfo, ePAra2)

                bJpgImage = ms.ToArray
                ms.Close()

                strSQL = "insert "
                strSQL &= "into NVImages "
                strSQL &= "(NVTerminalID, Type, Image, Name) "
                strSQL &= "values "
                strSQL &= "(@NVTerminalID, @Type, @Image, @Name); "
                ' The second statement returns the ID equal to @@IDENTITY, the last identity value
                ' produced on this connection, which ExecuteScalar reads as the first column of
                ' the first row.
                strSQL &= "select ID from NVImages where ID = @@IDENTITY "

                Using cmd As New SqlCommand(strSQL, oConn)

                    ' Add Parameters
                    With cmd

                        .Parameters.Add(New SqlParameter("@NVTerminalID", SqlDbType.BigInt)).Value = intTerminalID
                        .Parameters.Add(New SqlParameter("@Type", SqlDbType.Int)).Value = viewMAXDrawing.ImageType.vmPublicScreen
                        .Parameters.Add(New SqlParameter("@Image", SqlDbType.Image)).Value = CType(bJpgImage, Object)
                        .Parameters.Add(New SqlParameter("@Name", SqlDbType.NVarChar)).Value = strImageName

                    End With

                    ' Execute Select
                    intImageID = CInt(cmd.ExecuteScalar())

                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        End Try

        Return intImageID

    End Function

    ''' <summary>
    ''' Queues an image for upload by inserting an NVFTPUpload row with status 'N', counter 0 and
    ''' start time datReference, and with the image name as its note. The parameter XML comes from
    ''' the Shared strParameterXML, so the drawing method must have built it first.
    ''' </summary>
    Private Shared Sub AddClusterScreenToFTPuploader(ByVal belvaRaModule As String, _
                                                     ByVal strDBConnection As String, _
                                                     ByVal intTerminalID As Integer, _
                                                     ByVal intImageID As Integer, _
                                                     ByVal strImageName As String, _
                                                     ByVal datReference As DateTime, _
                                                     ByVal intType As Integer)

        Dim strSQL As String = ""

        Try

            Using oConn As New SqlConnection(strDBConnection)
                oConn.Open()

                strSQL = "insert "
                strSQL &= "NVFTPUpload ("
                strSQL &= "DateTime_From, NVTerminalID, Type, "
                strSQL &= "NVImageID, Status, ParameterXML, "
                strSQL &= "Note, Counter) "
                strSQL &= "values ("
                strSQL &= "@DateTime_From, @NVTerminalID, @Type, "
                strSQL &= "@NVImageID, @Status, @ParameterXML, "
                strSQL &= "@Note, @Counter) "

                Using cmd As New SqlCommand(strSQL, oConn)
                    With cmd
                        .Parameters.Add(New SqlParameter("@DateTime_From", SqlDbType.DateTime, 8)).Value = datReference
                        .Parameters.Add(New SqlParameter("@NVTerminalID", SqlDbType.Int)).Value = intTerminalID
                        .Parameters.Add(New SqlParameter("@Type", SqlDbType.Int)).Value = intType
                        .Parameters.Add(New SqlParameter("@Status", SqlDbType.Char)).Value = "N"
                        ' With a size of 100, the parameter cuts longer image names to 100
                        ' characters.
                        .Parameters.Add(New SqlParameter("@Note", SqlDbType.VarChar, 100)).Value = strImageName
                        .Parameters.Add(New SqlParameter("@Counter", SqlDbType.Int)).Value = 0

                        .Parameters.Add(New SqlParameter("@NVImageID", SqlDbType.Int)).Value = intImageID
                        .Parameters.Add(New SqlParameter("@ParameterXML", SqlDbType.VarChar)).Value = strParameterXML

                    End With

                    cmd.ExecuteNonQuery()

                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        End Try

    End Sub

    ''' <summary>
    ''' For every terminal of the cluster, removes the stored images and queued uploads of the three
    ''' public screen types, covering listing pages and default screens. It gets the terminals from
    ''' GetAllTerminals, so an empty or failed terminal lookup deletes nothing.
    ''' </summary>
    Public Shared Sub DeleteOldFTPjobs(ByVal belvaRaModule As String, _
                                       ByVal strDBConnection As String, _
                                       ByVal intClusterID As Integer)

        Dim intReturnValue As Integer = 0
        Dim intPos As Integer = -1
        Dim ArrAllTerminals As New ArrayList

        'Get all terminals
        ArrAllTerminals = GetAllTerminals(belvaRaModule, strDBConnection, intClusterID)

        Dim strSQL As String = ""

        Try

            Using oConn As New SqlConnection(strDBConnection)

                oConn.Open()

                ' For each terminal, images are deleted before upload rows, with both deletes on
                ' the one open connection.
                For Each intPos In ArrAllTerminals

                    ' Delete old images
                    strSQL = "delete "
                    strSQL &= "from NVImages "
                    strSQL &= "where (Type = " & viewMAXDrawing.ImageType.vmPublicScreen & " "
                    strSQL &= "or Type = " & viewMAXDrawing.ImageType.vmPublicMultiScreen & " "
                    strSQL &= "or Type = " & viewMAXDrawing.ImageType.vmPublicDefaultScreen & ") "
                    strSQL &= "and NVTerminalID = " & intPos & " "

                    Using cmd As New SqlCommand(strSQL, oConn)
                        intReturnValue = cmd.ExecuteNonQuery()
                    End Using

                    ' Delete old ftp jobs
                    strSQL = "delete "
                    strSQL &= "from NVFTPUpload "
                    strSQL &= "where (Type = " & viewMAXDrawing.ImageType.vmPublicScreen & " "
                    strSQL &= "or Type = " & viewMAXDrawing.ImageType.vmPublicMultiScreen & " "
                    strSQL &= "or Type = " & viewMAXDrawing.ImageType.vmPublicDefaultScreen & ") "
                    strSQL &= "and NVTerminalID = " & intPos & " "

                    Using cmd2 As New SqlCommand(strSQL, oConn)
                        intReturnValue = cmd2.ExecuteNonQuery()
                    End Using

                Next
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        End Try

    End Sub


    ''' <summary>
    ''' Loads the five info texts for one terminal into strInfoText. They come from the
    ''' earliest-starting published schedule whose window contains datReference, and only where
    ''' AllowInfoText = 1. The placeholder code in both text methods reads the array afterwards.
    ''' </summary>
    Private Shared Sub GetInfoText(ByVal belvaRaModule As String, _
                        ByVal strDBConnection As String, _
                        ByVal datReference As DateTime, _
                        ByVal intTerminalID As Integer)

        ' ReDim gives a fresh array of Nothing, so a terminal with no current schedule shows no
        ' info text instead of the previous terminal's.
        ReDim strInfoText(5)
        Dim strSQL As String = ""

        Try

            Using oConn As New SqlConnection(strDBConnection)
                oConn.Open()

                strSQL = "select "
                strSQL &= "InfoText1, InfoText2, InfoText3, InfoText4, InfoText5, Published "
                strSQL &= "from NVInfoText, NVInfoTextSchedule, NVTerminal "
                strSQL &= "where NVInfoTextSchedule.NVTerminalID = NVTerminal.ID "
                strSQL &= "and NVInfoTextSchedule.NVInfoTextID = NVInfoText.ID "
                strSQL &= "and NVInfoTextSchedule.NVTerminalID = " & intTerminalID & " "

                strSQL &= "and (CONVERT(varchar,Datetime_From,120) <= '" & Format(datReference, "yyyy-MM-dd HH:mm:ss") & "') "
                strSQL &= "and (CONVERT(varchar,Datetime_To,120) > '" & Format(datReference, "yyyy-MM-dd HH:mm:ss") & "') "

                strSQL &= "and Published = 1 "
                strSQL &= "and AllowInfoText = 1 "
                ' Ordered by start time so that, when schedules overlap, the one that began first
                ' is the one read.
                strSQL &= "order by DateTime_From "

                Using cmd As New SqlCommand(strSQL, oConn)

                    Using rdr As SqlDataReader = cmd.ExecuteReader

                        If rdr.Read Then
                            ' A null column becomes an empty string through DBNull.ToString.
                            strInfoText(1) = rdr("InfoText1").ToString
                            strInfoText(2) = rdr("InfoText2").ToString
                            strInfoText(3) = rdr("InfoText3").ToString
                            strInfoText(4) = rdr("InfoText4").ToString
                            strInfoText(5) = rdr("InfoText5").ToString
                        End If

                        rdr.Close()
                    End Using
                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            viewMAXLog.WriteToLog(belvaRaModule, strDBConnection, "ERROR > " & ex.ToString)
        End Try

    End Sub


End Class
