Imports System
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Data.SqlClient

''' <summary>
''' Has no instance members: every field and method is Shared, so one copy of the run state is
''' shared by all callers, and a second CreatePublicDisplay started before the first ends would
''' overwrite the item list, page count and layout values the first is still reading.
''' </summary>
Public Class PublicDisplay
    Inherits Object


    ''' <summary>
    ''' Sort orders held as integers in NVTemplate.SortOrder. vmNone, and any value not listed, adds
    ''' no ORDER BY; GetRoomsToShow has no vmTime branch either, so rooms then come in whatever
    ''' order the database returns.
    ''' </summary>
    Public Enum eOrder
        vmNone = 0
        vmAlphabetical = 1
        ''' <summary>
        ''' Sorts events by PublicDatetime_From first, then by room order and text.
        ''' </summary>
        vmTime = 2
        vmSortOrder = 3
    End Enum

    ''' <summary>
    ''' vmFTP is compared against NVTerminal.Protocol in AddMovieToDB; the SMIL players there are
    ''' found by the NVTerminal.Protocol values of belvaRaScreen.eProtocol.
    ''' </summary>
    Public Enum eProtocol
        vmFTP = 0
        vmSMIL = 1
        vmUNC = 2
        vmMoDi_E = 3
        vmMoDi_LC = 4
        vmSMILRest = 5
        vmSMILad = 6
    End Enum

    Private Shared bolStandAlone As Boolean = False
    ''' <summary>
    ''' Taken from the template's senddef column; when it is set and no items were found, the
    ''' terminal's default screen is rendered instead of any content template.
    ''' </summary>
    Private Shared bolSendDefaultScreen As Boolean
    Private Shared bolInfoText As Boolean
    ''' <summary>
    ''' Indexes 1 to 5 hold the current info texts for the {$InfoText1} to {$InfoText5} tokens and
    ''' index 0 is never used. GetInfoText re-creates the array on every run, so texts from a
    ''' previous run never reach the next one.
    ''' </summary>
    Private Shared strInfoText(5) As String
    ''' <summary>
    ''' Set once per run by CreatePublicDisplay and read by every query and insert that filters or
    ''' tags by terminal; methods that take their own intTerminalID parameter shadow it with that
    ''' argument.
    ''' </summary>
    Private Shared intTerminalID As Integer
    Private Shared intClusterID As Integer
    ''' <summary>
    ''' Items per page from the current template; GetTemplate turns 0 or null into 999 with a single
    ''' page, so every item then lands on page 1.
    ''' </summary>
    Private Shared intMaxRowsPerScreen As Integer
    ''' <summary>
    ''' Vertical step in pixels used by WriteEventDetails and WriteRoomDetails when a row wraps; 0
    ''' means step by the text box height plus one pixel.
    ''' </summary>
    Private Shared intRowsHeight As Integer
    Private Shared intResolutionX As Integer
    Private Shared intResolutionY As Integer
    ''' <summary>
    ''' Player type read by GetTerminalDetails; AddMovieToDB refreshes it before copying it into
    ''' each NVMovies row.
    ''' </summary>
    Private Shared intPlayerType As Integer
    Private Shared intDailyEvents As Integer
    ''' <summary>
    ''' Cells per grid row for the event and room writers; with 0 or 1 every item moves straight to
    ''' a new row, because the column count starts at 1 and the move-right test needs it to be
    ''' smaller.
    ''' </summary>
    Private Shared intColumnsPerRow As Integer
    ''' <summary>
    ''' Horizontal step between cells in pixels; 0 means step by the text box width plus one pixel.
    ''' </summary>
    Private Shared intColumnsWidth As Integer
    ''' <summary>
    ''' Position of the next cell within its row, counted from 1; reset to 1 at the start of each
    ''' writer call and after each row wrap.
    ''' </summary>
    Private Shared intColumnCount As Integer
    ''' <summary>
    ''' Left edge of the current text box, saved by each writer call so the cursor can return there
    ''' when a row wraps.
    ''' </summary>
    Private Shared intXOldPosition As Integer
    ''' <summary>
    ''' Number of IDs in arrItems for this run; compared with zero for the default-screen choice and
    ''' with the low-occupancy threshold.
    ''' </summary>
    Private Shared intItemCount As Integer
    ''' <summary>
    ''' Page count of the current content template, set in GetTemplate before its page loop and read
    ''' by {$LastPage}, {$Sequence}, the single-image test and UpdateSequence.
    ''' </summary>
    Private Shared intPageCount As Integer
    ''' <summary>
    ''' Blending settings from the template, reset to 0 at each run so a null column leaves 0; they
    ''' go into the parameter XML and into new NVSequences rows.
    ''' </summary>
    Private Shared intBlendingType As Integer
    Private Shared intBlendingTime As Integer
    ''' <summary>
    ''' Parameter XML built from the blending settings just before a screen is rendered and stored
    ''' with every image or sequence upload row; AddMovieToDB uses a local of the same name instead.
    ''' </summary>
    Private Shared strParameterXML As String
    ''' <summary>
    ''' Event or room IDs for the current run in display order. The list object is replaced by
    ''' GetEventsToShow or GetRoomsToShow, which receive this field by reference, and GetTemplate
    ''' slices it into pages.
    ''' </summary>
    Private Shared arrItems As ArrayList
    Private Shared arrMultiScreen As ArrayList

#Region " CREATE MEDIA CONTENT PLAYER "
    ''' <summary>
    ''' Builds the public display for one terminal. It reads the settings of the template linked to
    ''' the terminal's room, fills arrItems with current events or with all linked rooms, loads info
    ''' texts, then renders the default screen, the low-occupancy template or the standard template.
    ''' datReference is the moment being shown: it selects events and info texts and is written as
    ''' DateTime_From of every upload row. strDoNotShow is a BigDisplayText value that hides an
    ''' event, and bolLicenseValid False adds the demo overlay to every rendered image.
    ''' </summary>
    Public Shared Sub CreatePublicDisplay(ByVal viewMAXModule As String, ByVal strDBConnection As String, _
                                          ByVal TerminalID As Integer, ByVal datReference As Date, _
                                          ByVal bolLicenseValid As Boolean, ByVal strDoNotShow As String)

        Dim strSQL As String
        Dim bolShowAllRooms As Boolean = False
        ' With a null SortOrder the item queries get no ORDER BY.
        Dim intSortOrder As Integer = eOrder.vmNone
        ' Stays 1 only when the settings query returns no row; a row with a null template ID sets
        ' 0.
        Dim intTemplateID As Integer = 1
        ' Without a settings row these keep 0 and -1, so with zero items the low-occupancy test
        ' below passes and GetTemplate is asked for template -1.
        Dim intLowOccupancyRowsThreshold As Integer = 0
        Dim intLowOccupancyTemplateID As Integer = -1

        ' Shared values are reset here because a null column is simply skipped below, and without
        ' the reset the previous run's value would be kept.
        intColumnCount = 0
        intTerminalID = TerminalID
        bolSendDefaultScreen = False
        intBlendingType = 0
        intBlendingTime = 0
        strSQL = ""

        Try
            Using frjConnPD As New SqlConnection(strDBConnection)
                frjConnPD.Open()

                ' The template comes from the terminal's room, through NVTerminal.NVRoomID and
                ' NVRoom.NVTemplateID, not from the terminal row itself.
                strSQL = "select "
                strSQL &= "NVTemplate.ID as TemplateID, "
                strSQL &= "SortOrder, BlendingType, BlendingTime, "
                strSQL &= "senddef, LowOccupancyRowsThreshold, NVLowOccupancyTemplateID, "
                strSQL &= "ShowAllRooms "
                strSQL &= "from NVTemplate, NVRoom, NVTerminal "
                strSQL &= "where NVTemplate.ID = NVRoom.NVTemplateID "
                strSQL &= "and NVRoom.ID = NVTerminal.NVRoomID "
                strSQL &= "and NVTerminal.ID = " & intTerminalID
                Using frjCommPD As New SqlCommand(strSQL, frjConnPD)
                    Using frjDtReaderPD As SqlDataReader = frjCommPD.ExecuteReader()
                        ' Only the first row is read; with none, every setting keeps the default
                        ' set above.
                        If frjDtReaderPD.Read() Then

                            'Get default template
                            If Not frjDtReaderPD.IsDBNull(frjDtReaderPD.GetOrdinal("TemplateID")) Then
                                intTemplateID = frjDtReaderPD("TemplateID")
                            Else
                                intTemplateID = 0
                            End If

                            'Get send default
                            If Not frjDtReaderPD.IsDBNull(frjDtReaderPD.GetOrdinal("senddef")) Then
                                bolSendDefaultScreen = frjDtReaderPD("senddef")
                            End If

                            'Get Sort Order 
                            If Not frjDtReaderPD.IsDBNull(frjDtReaderPD.GetOrdinal("SortOrder")) Then
                                intSortOrder = frjDtReaderPD("SortOrder")
                            End If

                            'Get BlendingType
                            If Not frjDtReaderPD.IsDBNull(frjDtReaderPD.GetOrdinal("BlendingType")) Then
                                intBlendingType = frjDtReaderPD("BlendingType")
                            End If

                            'Get BlendingTime
                            If Not frjDtReaderPD.IsDBNull(frjDtReaderPD.GetOrdinal("BlendingTime")) Then
                                intBlendingTime = frjDtReaderPD("BlendingTime")
                            End If

                            'Get LowOccupancyRowsThreshold 
                            If Not frjDtReaderPD.IsDBNull(frjDtReaderPD.GetOrdinal("LowOccupancyRowsThreshold")) Then
                                intLowOccupancyRowsThreshold = frjDtReaderPD("LowOccupancyRowsThreshold")
                            Else
                                ' A null threshold becomes 99, so up to 99 items still select the
                                ' low-occupancy template whenever one is set.
                                intLowOccupancyRowsThreshold = 99
                            End If

                            'Get low occupancy template ID
                            If Not frjDtReaderPD.IsDBNull(frjDtReaderPD.GetOrdinal("NVLowOccupancyTemplateID")) Then
                                intLowOccupancyTemplateID = frjDtReaderPD("NVLowOccupancyTemplateID")
                            Else
                                ' A low-occupancy template ID of 0 means there is no low-occupancy
                                ' template, and the choice below never picks it.
                                intLowOccupancyTemplateID = 0
                            End If

                            ' True switches the whole run to rooms: GetRoomsToShow builds the list
                            ' and WriteRoomDetails later draws the field texts.
                            If Not frjDtReaderPD.IsDBNull(frjDtReaderPD.GetOrdinal("ShowAllRooms")) Then
                                bolShowAllRooms = frjDtReaderPD("ShowAllRooms")
                            Else
                                bolShowAllRooms = False
                            End If
                        End If

                        frjDtReaderPD.Close()
                    End Using
                End Using
            End Using

            'Are there any events to show?
            If bolShowAllRooms = True Then
                ' arrItems is passed by reference, so this call replaces the shared list itself;
                ' the count it returns becomes intItemCount.
                intItemCount = GetRoomsToShow(viewMAXModule, _
                                                strDBConnection, _
                                                arrItems, _
                                                datReference, _
                                                intSortOrder, _
                                                strDoNotShow)
            Else
                ' Same contract for events: the shared list is replaced with the current event IDs
                ' in the chosen order.
                intItemCount = GetEventsToShow(viewMAXModule, _
                                                strDBConnection, _
                                                arrItems, _
                                                datReference, _
                                                intSortOrder, _
                                                strDoNotShow)
            End If

            ' Loaded before any rendering because the text renderers read strInfoText for
            ' {$InfoText1} to {$InfoText5}.
            bolInfoText = GetInfoText(viewMAXModule, strDBConnection, datReference, intTerminalID)

            ' The default screen is used only when nothing matched and the template asks for it;
            ' otherwise even zero items render a content template with no cells.
            If intItemCount = 0 And bolSendDefaultScreen Then
                'Send Default screen
                GetDefaultTemplate(viewMAXModule, strDBConnection, datReference, bolLicenseValid)
            Else
                ' Example: threshold 5 with 3 items and low-occupancy template 12 renders template
                ' 12, while 6 items use the standard template. The comparison is inclusive, so
                ' exactly 5 items still count as low.
                If intLowOccupancyRowsThreshold >= intItemCount And Not intLowOccupancyTemplateID = 0 Then
                    'Use low occupancy template
                    GetTemplate(viewMAXModule, strDBConnection, intLowOccupancyTemplateID, datReference, bolShowAllRooms, bolLicenseValid)
                Else
                    'Use standard template
                    GetTemplate(viewMAXModule, strDBConnection, intTemplateID, datReference, bolShowAllRooms, bolLicenseValid)
                End If
            End If

        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Returns how many event IDs it put into arrItems: NVInfoBoard rows of rooms linked to this
    ''' terminal through NVTermiRoom whose public window contains datReference and whose
    ''' BigDisplayText is set, not empty and not equal to strDoNotShow. On a failure the list keeps
    ''' the IDs read so far and their count is returned.
    ''' </summary>
    Private Shared Function GetEventsToShow(ByVal viewMAXModule As String, _
                                            ByVal strDBConnection As String, _
                                            ByRef arrItems As ArrayList, _
                                            ByVal datReference As Date, _
                                            ByVal intOrder As Integer, _
                                            ByVal strDoNotShow As String) As Integer
        Dim i As Integer = 0
        Dim strSQL As String = ""

        ' A fresh list is assigned even if the query then fails, so the caller never sees items
        ' from an earlier run.
        arrItems = New ArrayList

        Try
            Using cnnViewMAX As New SqlConnection(strDBConnection)
                cnnViewMAX.Open()

                ' distinct collapses rows the joins repeat with identical values; the sort columns
                ' are selected too, because with distinct the ORDER BY may only use selected
                ' columns.
                strSQL = "select distinct "
                strSQL &= "NVRoom.ID as RoomID, NVRoom.DispOrder, NVRoom.Name, "
                strSQL &= "NVInfoBoard.ID as EventID, NVTerminal.SendDef, DateTime_from, PublicDatetime_From, "
                strSQL &= "NVInfoBoard.BigDisplayText "
                strSQL &= "from NVInfoBoard, NVRoom, NVTermiRoom, NVTerminal "
                strSQL &= "where NVRoom.ID = NVInfoBoard.NVRoomID "
                strSQL &= "and NVRoom.ID = NVTermiRoom.NVRoomID "
                strSQL &= "and NVTerminal.ID = NVTermiRoom.NVTerminalID "

                ' Times are compared as text: style 112 gives yyyymmdd and style 120 gives
                ' fixed-width yyyy-mm-dd hh:mi:ss, and Format renders datReference the same way,
                ' so string order matches time order. An event shows from PublicDatetime_From
                ' inclusive until PublicDatetime_To exclusive.
                strSQL &= "and ((CONVERT(varchar,PublicDatetime_To,112) >= '" & Format(datReference, "yyyyMMdd") & "') "
                strSQL &= "and (CONVERT(varchar,PublicDatetime_From,120) <= '" & Format(datReference, "yyyy-MM-dd HH:mm:ss") & "') "
                strSQL &= "and (CONVERT(varchar,PublicDatetime_To,120) > '" & Format(datReference, "yyyy-MM-dd HH:mm:ss") & "') "
                strSQL &= "and NVInfoBoard.BigDisplayText IS NOT NULL "
                ' Compared through a parameter, so quotes or other characters in strDoNotShow need
                ' no escaping; equality follows the column's collation.
                strSQL &= "and NVInfoBoard.BigDisplayText <> @DoNotShow "
                strSQL &= "and NVInfoBoard.BigDisplayText <> '') "
                ' Uses the shared intTerminalID, so this must run after CreatePublicDisplay has
                ' set it.
                strSQL &= "and NVTermiRoom.NVTerminalID = " & intTerminalID & " "


                ' Each order ends with tie-breakers, so rows with equal first keys are ordered by
                ' room and time; vmNone or an unknown value adds no ORDER BY.
                Select Case intOrder
                    Case talvaTix.PublicDisplay.eOrder.vmAlphabetical
                        strSQL &= "order by NVInfoBoard.BigDisplayText, NVRoom.DispOrder, NVRoom.Name, NVInfoBoard.PublicDatetime_From "
                    Case talvaTix.PublicDisplay.eOrder.vmTime
                        strSQL &= "order by NVInfoBoard.PublicDatetime_From, NVRoom.DispOrder, NVInfoBoard.BigDisplayText, NVRoom.Name "
                    Case talvaTix.PublicDisplay.eOrder.vmSortOrder
                        strSQL &= "order by NVRoom.DispOrder, NVRoom.Name, NVInfoBoard.PublicDatetime_From "
                End Select

                Using cmdGetPD As New SqlCommand(strSQL, cnnViewMAX)
                    ' If(strDoNotShow, "") maps Nothing to an empty string, which the <> '' test
                    ' already excludes, so a missing value hides nothing extra.
                    cmdGetPD.Parameters.Add(New SqlParameter("@DoNotShow", SqlDbType.NVarChar)).Value = If(strDoNotShow, "")

                    Using readGetPD As SqlDataReader = cmdGetPD.ExecuteReader()
                        i = 0
                        While readGetPD.Read()
                            ' Only the event ID is kept; WriteEventDetails re-reads each event's
                            ' fields when the cell is drawn.
                            arrItems.Add(readGetPD("EventID"))
                            i += 1
                        End While

                        readGetPD.Close()
                    End Using
                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & ex.ToString)
        End Try

        ' The count equals the number of IDs added, and after a failure it still matches the
        ' partial list.
        Return i

    End Function


    ''' <summary>
    ''' Fills arrItems with every room linked to this terminal through NVTermiRoom and returns their
    ''' count. Rooms are listed whether or not they have current events; datReference and
    ''' strDoNotShow do not filter them.
    ''' </summary>
    Private Shared Function GetRoomsToShow(ByVal viewMAXModule As String, _
                                           ByVal strDBConnection As String, _
                                           ByRef arrItems As ArrayList, _
                                           ByVal datReference As Date, _
                                           ByVal intOrder As Integer, _
                                           ByVal strDoNotShow As String) As Integer

        Dim i As Integer
        Dim strSql As String = ""

        i = 0
        ' A new list replaces the shared one before the query, so a failure leaves it empty or
        ' partly filled, never holding the previous run's IDs.
        arrItems = New ArrayList

        Try

            Using frjConnPD As New SqlConnection(strDBConnection)
                frjConnPD.Open()

                ' Inner joins yield one row per NVTermiRoom link, so only rooms that exist and are
                ' linked to the terminal are listed, once per link.
                strSql = "select  "
                strSql &= "NVRoom.ID as RoomID "
                strSql &= "from NVTermiRoom "
                strSql &= "inner join NVRoom "
                strSql &= "on NVRoom.ID  = NVTermiRoom.NVRoomID  "
                strSql &= "inner join NVTerminal "
                strSql &= "on NVTerminal.ID = NVTermiRoom.NVTerminalID "
                strSql &= "where NVTerminal.ID = " & intTerminalID & " "

                ' vmTime has no case here, so time order, like vmNone, leaves rooms in the
                ' database's order.
                Select Case intOrder
                    Case talvaTix.PublicDisplay.eOrder.vmAlphabetical
                        strSql &= "order by  NVRoom.Name, NVRoom.DispOrder "
                    Case talvaTix.PublicDisplay.eOrder.vmSortOrder
                        strSql &= "order by NVRoom.DispOrder, NVRoom.Name "
                End Select

                Using frjCommPD As New SqlCommand(strSql, frjConnPD)
                    Using frjDtReaderPD As SqlDataReader = frjCommPD.ExecuteReader()
                        i = 0
                        While frjDtReaderPD.Read()
                            ' Only the room ID is kept; WriteRoomDetails reads names, directions
                            ' and the current event when drawing.
                            arrItems.Add(frjDtReaderPD("RoomID"))
                            i += 1
                        End While

                        frjDtReaderPD.Close()
                    End Using
                End Using

            End Using


        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & ex.ToString)
        End Try

        Return i

    End Function

#End Region

#Region " DEFAULT TEMPLATE "

    ''' <summary>
    ''' Renders the terminal's own default screen, the template in NVTerminal.NVDefaultScreenID, as
    ''' one image: background, template pictures, static texts from GetDefaultTemplateText, optional
    ''' demo overlay and rotation. The image is stored with AddSingleImage and queued as
    ''' ImageType.vmAdPanels. Only a terminal with TerminalType 1 matches the query; for any other
    ''' terminal nothing is rendered or queued.
    ''' </summary>
    Private Shared Sub GetDefaultTemplate(ByVal viewMAXModule As String, _
                                          ByVal strDBConnection As String, _
                                          ByVal datReference As Date, _
                                          ByVal bolLicenseValid As Boolean)

        Dim strSql As String = ""
        Dim intRotation As Integer = 0
        Dim intDefaultScreenID As Integer = -1
        Dim intImageID As Integer = -1
        Dim strImageName As String = ""
        Dim TmpBitmap As Drawing.Bitmap = Nothing
        Dim TmpGraph As Drawing.Graphics = Nothing
        Dim TmpRect As Drawing.Rectangle = Nothing
        ' Turns the shared blending values into the parameter XML stored with the upload row.
        Dim objParameter As New xmlParameter

        Try
            Using cnnViewMAX As New SqlConnection(strDBConnection)
                cnnViewMAX.Open()

                strSql = "select "
                strSql &= "NVTemplate.ID TemplateID, NVTemplate.Name TempName, "
                strSql &= "PicSize, BackGroundType, color1, color2, "
                strSql &= "GradientType, smallimage, fullimage, StatusLEDColor, StatusLEDLevel, "
                strSql &= "NVTerminal.ID NVTerminalID, NVDefaultScreenID, "
                strSql &= "NVTerminal.Name TerminalName, Rotate "
                strSql &= "from NVTemplate, NVTerminal "
                strSql &= "where NVTerminal.NVDefaultScreenID = NVTemplate.ID "
                strSql &= "and NVTerminal.TerminalType = 1 "
                strSql &= "and NVTerminal.ID = " & intTerminalID

                Using cmdGetTD As New SqlCommand(strSql, cnnViewMAX)
                    Using readGetTD As SqlDataReader = cmdGetTD.ExecuteReader()

                        ' At most one row is used; with none, the method ends without output.
                        If readGetTD.Read() Then
                            'Add Screen parameter
                            objParameter.Blending_Type = intBlendingType
                            ' The XML goes into the shared strParameterXML because
                            ' AddSingleScreenToFTPuploader reads it from there, so it must be
                            ' built before that call.
                            objParameter.Blending_Time = intBlendingTime
                            strParameterXML = objParameter.Create

                            'Set picture size
                            PictureSize(viewMAXModule, strDBConnection, readGetTD("PicSize"), TmpBitmap, TmpRect)

                            'Create Graphic
                            TmpGraph = Drawing.Graphics.FromImage(TmpBitmap)
                            ' Drawing quality for the background and pictures;
                            ' GetDefaultTemplateText also sets text hinting for each box.
                            TmpGraph.InterpolationMode = InterpolationMode.HighQualityBicubic
                            TmpGraph.SmoothingMode = SmoothingMode.AntiAlias

                            'Set Background
                            If CInt(readGetTD("BackGroundType")) = 0 Then
                                ' color
                                'Fill background with color
                                Dim c1 As Drawing.Color
                                Dim c2 As Drawing.Color

                                ' Colours are stored as 32-bit ARGB integers; a null colour
                                ' becomes white, so a background with both colours null is plain
                                ' white.
                                If Not readGetTD.IsDBNull(readGetTD.GetOrdinal("color1")) Then
                                    c1 = Drawing.Color.FromArgb(readGetTD("color1"))
                                Else
                                    c1 = Color.White
                                End If

                                If Not readGetTD.IsDBNull(readGetTD.GetOrdinal("color2")) Then
                                    c2 = Drawing.Color.FromArgb(readGetTD("color2"))
                                Else
                                    c2 = Drawing.Color.White
                                End If

                                ' ChangeColor is given GradientType plus one, so a stored 0 is
                                ' passed as 1.
                                ChangeColor(TmpGraph, TmpRect, c1, c2, CInt(readGetTD("GradientType")) + 1)
                            ElseIf CInt(readGetTD("BackGroundType")) = 1 Then
                                ' image
                                Dim bBackGroundImage() As Byte = readGetTD("fullimage")
                                Dim TmpBitmap1 As Drawing.Bitmap

                                ' fullimage is decoded and stretched over the whole TmpRect, so
                                ' its proportions follow the canvas, not the stored picture.
                                TmpBitmap1 = New Drawing.Bitmap(New MemoryStream(bBackGroundImage))
                                TmpGraph.DrawImage(TmpBitmap1, TmpRect)
                                ' The decoded bitmap is needed only for this one draw and is
                                ' released right after it.
                                TmpBitmap1.Dispose()

                            ElseIf CInt(readGetTD("BackGroundType")) = 2 Then
                                ' Texture
                                Dim bBackGroundImage() As Byte = readGetTD("smallimage")
                                Dim mstrmBackGroundImage As MemoryStream
                                Dim TmpTexture As Drawing.TextureBrush

                                ' smallimage becomes a texture brush, which tiles by default, so
                                ' the small picture repeats across TmpRect.
                                mstrmBackGroundImage = New MemoryStream(bBackGroundImage)
                                TmpTexture = New TextureBrush(Drawing.Image.FromStream(mstrmBackGroundImage))
                                mstrmBackGroundImage.Close()
                                TmpGraph.FillRectangle(TmpTexture, TmpRect)
                                TmpTexture.Dispose()
                            End If

                            'Get template ID
                            intDefaultScreenID = readGetTD("NVDefaultScreenID")

                            'Get template pictures
                            TmpGraph = GetTemplatePic(viewMAXModule, strDBConnection, intDefaultScreenID, TmpGraph)

                            'Add events/rooms
                            TmpGraph = GetDefaultTemplateText(viewMAXModule, _
                                                       strDBConnection, _
                                                       intDefaultScreenID, _
                                                       TmpGraph, _
                                                       datReference)

                            'Demo text
                            If bolLicenseValid = False Then
                                ' Without a valid license the translucent overlay is drawn last,
                                ' above pictures and texts, and before rotation, so it turns with
                                ' the page.
                                TmpGraph = WriteDemoText(viewMAXModule, strDBConnection, TmpGraph, TmpRect)
                            End If

                            'Save Template
                            strImageName = "PD (default): [" & readGetTD("TerminalName") & "]"

                            ' A null Rotate means no rotation.
                            If Not readGetTD.IsDBNull(readGetTD.GetOrdinal("Rotate")) Then
                                intRotation = readGetTD("Rotate")
                            Else
                                intRotation = 0
                            End If

                            ' Rotation is applied to the finished bitmap, so templates are
                            ' designed in unrotated coordinates. Codes 1, 2 and 3 turn clockwise
                            ' by 90, 180 and 270 degrees and any other value leaves the image as
                            ' drawn; a 1920x1080 page rotated with code 1 is stored as 1080x1920.
                            Select Case intRotation
                                Case 0
                                    TmpBitmap.RotateFlip(RotateFlipType.RotateNoneFlipNone)
                                Case 1
                                    TmpBitmap.RotateFlip(RotateFlipType.Rotate90FlipNone)
                                Case 2
                                    TmpBitmap.RotateFlip(RotateFlipType.Rotate180FlipNone)
                                Case 3
                                    TmpBitmap.RotateFlip(RotateFlipType.Rotate270FlipNone)
                                Case Else
                                    TmpBitmap.RotateFlip(RotateFlipType.RotateNoneFlipNone)
                            End Select

                            ' Returns the new NVImages ID, or -1 after a failed insert; the upload
                            ' row below is written in both cases. The name looks like "PD
                            ' (default): [Lobby]" for a terminal called Lobby.
                            intImageID = AddSingleImage(viewMAXModule, _
                                                        strDBConnection, _
                                                        TmpBitmap, _
                                                        strImageName)

                            ' Queued as ImageType.vmAdPanels while AddSingleImage tags the image
                            ' row itself as vmPublicScreen; DeleteOldFTPjobs clears both types.
                            ' StatusLEDColor and StatusLEDLevel pass straight from the template
                            ' row.
                            AddSingleScreenToFTPuploader(viewMAXModule, _
                                                         strDBConnection, _
                                                         intImageID, _
                                                         strImageName, _
                                                         datReference, _
                                                         readGetTD("StatusLEDColor"), _
                                                         readGetTD("StatusLEDLevel"), _
                                                         ImageType.vmAdPanels)
                            'Release memory
                            TmpGraph.Dispose()
                            TmpBitmap.Dispose()
                        End If
                        readGetTD.Close()
                    End Using
                End Using
            End Using


        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Draws every NVTempText box of a template onto objGraphic and returns the same object. Texts
    ''' starting with # may hold date, time-stamp, info-text and movie tokens; any other text, and
    ''' any # text without such a token, is drawn as stored minus the leading #. Every drawn box
    ''' first gets its background fill. It serves the default screen and the start image, so it
    ''' fills neither event fields nor page tokens such as {$PageNumber}, which stay as literal
    ''' text.
    ''' </summary>
    Private Shared Function GetDefaultTemplateText(ByVal viewMAXModule As String, _
                                                   ByVal strDBConnection As String, _
                                                   ByVal intTemplateID As Integer, _
                                                   ByVal objGraphic As Graphics, _
                                                   ByVal datReference As Date) As System.Drawing.Graphics

        Dim strSQLText As String = ""
        Dim intFontHeight As Integer = 0
        Dim intFontWidth As Integer = 0
        Dim strTemplateID As String = ""
        Dim strMovieLocation As String = ""

        Try
            Using frjConnDT As New SqlConnection(strDBConnection)
                frjConnDT.Open()

                'Write texts
                strSQLText = "select "
                ' Boxes come in the database's order, and later ones overdraw earlier ones where
                ' they overlap.
                strSQLText &= "ID, name, DefValue, "
                strSQLText &= "Xval, YVal, bcolor, fcolor, Width, Height,  "
                strSQLText &= "fontsize, fontname, fontstyle, TextAlign "
                strSQLText &= "from NVTempText "
                strSQLText &= "where NVTemplateID = " & intTemplateID

                Using frjCommDT As New SqlCommand(strSQLText, frjConnDT)
                    Using frjDtReaderDT As SqlDataReader = frjCommDT.ExecuteReader()
                        While frjDtReaderDT.Read()

                            'Set template ID
                            strTemplateID = intTemplateID.ToString

                            ' fcolor is the text colour and bcolor the box fill, both ARGB
                            ' integers.
                            Dim cBG As Drawing.Color = Drawing.Color.FromArgb(frjDtReaderDT("fcolor"))
                            Dim solidBrush1 As Drawing.SolidBrush = New Drawing.SolidBrush(cBG)
                            Dim fname As String = frjDtReaderDT("fontname").ToString()
                            Dim fsize As Integer = frjDtReaderDT("fontsize")
                            ' fontstyle goes through Enum.Parse, so it may hold a FontStyle name
                            ' such as Bold or its number.
                            Dim fstyle As Drawing.FontStyle = [Enum].Parse(GetType(Drawing.FontStyle), frjDtReaderDT("fontstyle"))
                            ' The font size is in points, so its pixel height depends on the
                            ' resolution of the canvas bitmap.
                            Dim myFont As New Drawing.Font(fname, fsize, fstyle, Drawing.GraphicsUnit.Point)

                            objGraphic.InterpolationMode = InterpolationMode.HighQualityBicubic
                            objGraphic.SmoothingMode = SmoothingMode.AntiAlias
                            ' These settings stay on the Graphics after the box, so everything
                            ' drawn later, including the demo overlay, uses them too.
                            objGraphic.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

                            ' Box position and size in pixels of the canvas before rotation.
                            Dim hBox As Integer = frjDtReaderDT("Height")
                            Dim wBox As Integer = frjDtReaderDT("Width")
                            Dim xBox As Integer = frjDtReaderDT("xval")
                            Dim yBox As Integer = frjDtReaderDT("yval")

                            Dim myRect As New Drawing.RectangleF(xBox, yBox, wBox, hBox)
                            Dim formatDrawString As New Drawing.StringFormat()
                            ' Vertical centring stays for TextAlign values outside the nine
                            ' ContentAlignment members, and horizontal alignment then keeps
                            ' StringFormat's default, Near.
                            formatDrawString.LineAlignment = Drawing.StringAlignment.Center
                            ' TextAlign stores a ContentAlignment value; this Select takes its
                            ' column part and the next one its row part. For example 32
                            ' (MiddleCenter) gives Center and Center, and 1024 (BottomRight) gives
                            ' Far and Far.
                            Select Case CInt(frjDtReaderDT("TextAlign"))
                                Case System.Drawing.ContentAlignment.TopLeft, _
                                         System.Drawing.ContentAlignment.MiddleLeft, _
                                         System.Drawing.ContentAlignment.BottomLeft
                                    formatDrawString.Alignment = Drawing.StringAlignment.Near
                                Case System.Drawing.ContentAlignment.TopCenter, _
                                         System.Drawing.ContentAlignment.MiddleCenter, _
                                         System.Drawing.ContentAlignment.BottomCenter
                                    formatDrawString.Alignment = Drawing.StringAlignment.Center
                                Case System.Drawing.ContentAlignment.TopRight, _
                                         System.Drawing.ContentAlignment.MiddleRight, _
                                         System.Drawing.ContentAlignment.BottomRight
                                    formatDrawString.Alignment = Drawing.StringAlignment.Far
                            End Select
                            Select Case CInt(frjDtReaderDT("TextAlign"))
                                Case System.Drawing.ContentAlignment.TopLeft, _
                                          System.Drawing.ContentAlignment.TopCenter, _
                                          System.Drawing.ContentAlignment.TopRight
                                    formatDrawString.LineAlignment = Drawing.StringAlignment.Near
                                Case System.Drawing.ContentAlignment.MiddleLeft, _
                                         System.Drawing.ContentAlignment.MiddleCenter, _
                                         System.Drawing.ContentAlignment.MiddleRight
                                    formatDrawString.LineAlignment = Drawing.StringAlignment.Center
                                Case System.Drawing.ContentAlignment.BottomLeft, _
                                         System.Drawing.ContentAlignment.BottomCenter, _
                                         System.Drawing.ContentAlignment.BottomRight
                                    formatDrawString.LineAlignment = Drawing.StringAlignment.Far
                            End Select

                            Dim cBC As Drawing.Color = Drawing.Color.FromArgb(frjDtReaderDT("bcolor"))
                            Dim solidBrush2 As Drawing.SolidBrush = New Drawing.SolidBrush(cBC)

                            ' ToString turns a null DefValue into an empty string, so such a box
                            ' is filled but shows no text.
                            Dim strDefaultValue As String = frjDtReaderDT("DefValue").ToString()

                            ' Only texts starting with # are scanned for tokens; other texts are
                            ' drawn exactly as stored. TrimStart removes every leading #, not just
                            ' one.
                            If strDefaultValue.StartsWith("#") Then
                                strDefaultValue = strDefaultValue.TrimStart(CChar("#"))


                                '----------------------------------------------------------------------------
                                If InStr(strDefaultValue, "{$Today}") > 0 Then
                                    ' Dates come from datReference in the current culture's short
                                    ' or long format, while {$TimeStamp} below uses the clock at
                                    ' render time.
                                    strDefaultValue = strDefaultValue.Replace("{$Today}", datReference.ToShortDateString)
                                End If

                                If InStr(strDefaultValue, "{$Today(long)}") > 0 Then
                                    strDefaultValue = strDefaultValue.Replace("{$Today(long)}", datReference.ToLongDateString)
                                End If

                                If InStr(strDefaultValue, "{$TimeStamp}") > 0 Then
                                    strDefaultValue = strDefaultValue.Replace("{$TimeStamp}", Now.ToString)
                                End If

                                If InStr(strDefaultValue, "{$InfoText1}") > 0 Then
                                    ' If GetInfoText found no schedule the entry is Nothing, and
                                    ' String.Replace with a null replacement removes the token, so
                                    ' the box shows the rest of its text.
                                    strDefaultValue = strDefaultValue.Replace("{$InfoText1}", strInfoText(1))
                                End If

                                If InStr(strDefaultValue, "{$InfoText2}") > 0 Then
                                    strDefaultValue = strDefaultValue.Replace("{$InfoText2}", strInfoText(2))
                                End If

                                If InStr(strDefaultValue, "{$InfoText3}") > 0 Then
                                    strDefaultValue = strDefaultValue.Replace("{$InfoText3}", strInfoText(3))
                                End If

                                If InStr(strDefaultValue, "{$InfoText4}") > 0 Then
                                    strDefaultValue = strDefaultValue.Replace("{$InfoText4}", strInfoText(4))
                                End If

                                If InStr(strDefaultValue, "{$InfoText5}") > 0 Then
                                    strDefaultValue = strDefaultValue.Replace("{$InfoText5}", strInfoText(5))
                                End If

                                If InStr(strDefaultValue, "{$Movie}") > 0 Then
                                    strDefaultValue = strDefaultValue.Replace("{$Movie}", "")
                                    ' {$Movie} hides the whole box: myRect becomes an empty
                                    ' rectangle, which the test below treats as Nothing, so
                                    ' neither fill nor text is drawn.
                                    myRect = New RectangleF
                                End If

                                If InStr(strDefaultValue, "{$Error}") > 0 Then
                                    ' {$Error} is simply removed and the rest of the text is
                                    ' drawn.
                                    strDefaultValue = strDefaultValue.Replace("{$Error}", "")
                                End If

                                If InStr(strDefaultValue, "{$Movie(") > 0 Then
                                    ' Extracts the text between "{$Movie(" and the next ")": for
                                    ' "{$Movie(clip)}" the token starts at 1, Mid starts at 9 and
                                    ' takes 13 - 1 - 8 = 4 characters, giving "clip".
                                    strMovieLocation = Mid(strDefaultValue, InStr(strDefaultValue, "{$Movie(") + 8, _
                                        InStr(InStr(strDefaultValue, "{$Movie("), strDefaultValue, ")") - _
                                        InStr(strDefaultValue, "{$Movie(") - 8)

                                    ' STOP queues an empty movie entry with zero size and
                                    ' position; any other location queues that movie at this text
                                    ' box's position and size.
                                    If strMovieLocation = "STOP" Then
                                        'Stops the movie
                                        AddMovieToDB(viewMAXModule, strDBConnection, intTerminalID, datReference, _
                                                        "", 0, 0, 0, 0)
                                    Else
                                        'Plays the movie
                                        AddMovieToDB(viewMAXModule, strDBConnection, intTerminalID, datReference, _
                                                        strMovieLocation, hBox, wBox, xBox, yBox)
                                    End If

                                    ' Removes the whole token including its closing brace, so the
                                    ' box's remaining text is drawn normally.
                                    strDefaultValue = strDefaultValue.Replace("{$Movie(" & strMovieLocation & ")}", "")
                                End If
                            End If

                            ' A RectangleF compared with Nothing equals the all-zero rectangle, so
                            ' this skips boxes cleared by {$Movie} and any box stored with zero
                            ' position and size.
                            If myRect <> Nothing Then
                                objGraphic.FillRectangle(solidBrush2, myRect)
                                objGraphic.DrawString(strDefaultValue, myFont, solidBrush1, myRect, formatDrawString)
                            End If
                        End While

                        frjDtReaderDT.Close()
                    End Using
                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & ex.ToString)
        End Try

        ' The caller keeps drawing on the returned object, which is the one it passed in.
        Return objGraphic

    End Function
#End Region

#Region " Create Content Template "
    ''' <summary>
    ''' Renders the content template page by page. It reads the terminal name and rotation, then the
    ''' template's layout values into shared fields, computes intPageCount from arrItems, and for
    ''' each page slices its IDs, draws background, pictures, texts and event or room cells, adds
    ''' the demo overlay and rotates. One page without a start template becomes a single
    ''' vmPublicScreen image; otherwise the first page creates an NVSequences row and an optional
    ''' start image, each page is stored in order, and the last page completes the sequence and
    ''' queues it. It relies on arrItems and the blending values set earlier in the run.
    ''' </summary>
    Private Shared Sub GetTemplate(ByVal viewMAXModule As String, _
                                   ByVal strDBConnection As String, _
                                   ByVal intTemplateID As Integer, _
                                   ByVal datReference As Date, _
                                   ByVal bolShowAllRooms As Boolean, _
                                   ByVal bolLicenseValid As Boolean)

        Dim strSql As String
        Dim TmpBitmap As Drawing.Bitmap
        Dim i As Integer = 0
        Dim strTerminalName As String = ""
        Dim intRow As Integer
        Dim intRotation As Integer = 0
        Dim intStartTemplateID As Integer = -1
        Dim intImageID As Integer = -1
        Dim intAddStartTemplate As Integer = 0
        Dim intSequenceID As Integer
        Dim intEntryCount As Integer = 0
        Dim strImageName As String = ""
        Dim arrEvents As ArrayList = Nothing
        Dim TmpGraph As Drawing.Graphics = Nothing
        Dim TmpRect As Drawing.Rectangle = Nothing
        Dim objParameter As New xmlParameter

        strSql = ""

        Try
            Using frjConnPD As New SqlConnection(strDBConnection)
                frjConnPD.Open()

                'Get terminal details
                strSql = "select "
                strSql &= "Name, Rotate "
                strSql &= "from NVTerminal "
                strSql &= "where NVTerminal.ID = " & intTerminalID
                Using frjCommPD As New SqlCommand(strSql, frjConnPD)
                    Using frjDtReaderPD As SqlDataReader = frjCommPD.ExecuteReader()
                        If frjDtReaderPD.Read() Then
                            ' Used inside every image and sequence name, such as "PD: [Lobby]".
                            strTerminalName = frjDtReaderPD("Name")

                            If Not frjDtReaderPD.IsDBNull(frjDtReaderPD.GetOrdinal("Rotate")) Then
                                intRotation = frjDtReaderPD("Rotate")
                            Else
                                intRotation = 0
                            End If
                        End If
                        frjDtReaderPD.Close()
                    End Using
                End Using

                'Determine amount of pages to show
                intEntryCount = arrItems.Count

                'Get template details
                strSql = "select "
                strSql &= "NVTemplate.ID TemplateID, NVTemplate.Name TempName, "
                strSql &= "MaxRowsPerScreen, RowsHeight, ColumnsWidth, ColumnsPerRow, " _
                    & "PicSize, BackGroundType, color1, color2, GradientType, " _
                    & "smallimage, fullimage, StatusLEDColor, StatusLEDLevel, NVStartTemplateID "
                strSql &= "from NVTemplate "
                strSql &= "where NVTemplate.ID = " & intTemplateID

                Using cmdGetTD As New SqlCommand(strSql, frjConnPD)
                    Using frjDtReaderTD As SqlDataReader = cmdGetTD.ExecuteReader()
                        ' The template is read by ID only; without a row the page loop never runs
                        ' and nothing is stored or queued.
                        If frjDtReaderTD.Read() Then

                            'Get start template
                            If Not frjDtReaderTD.IsDBNull(frjDtReaderTD.GetOrdinal("NVStartTemplateID")) Then
                                ' A null start template becomes 0, meaning no start image;
                                ' together with a single page that selects the single-image path
                                ' below.
                                intStartTemplateID = frjDtReaderTD("NVStartTemplateID")
                            Else
                                intStartTemplateID = 0
                            End If

                            'Set RowsHeight
                            If frjDtReaderTD.IsDBNull(frjDtReaderTD.GetOrdinal("RowsHeight")) Then
                                ' Layout values go to shared fields because WriteEventDetails and
                                ' WriteRoomDetails read them directly; a null becomes 0, which
                                ' there means step by the box size.
                                intRowsHeight = 0
                            Else
                                intRowsHeight = frjDtReaderTD("RowsHeight")
                            End If

                            'Set MaxRowsPerScreen
                            If frjDtReaderTD.IsDBNull(frjDtReaderTD.GetOrdinal("MaxRowsPerScreen")) Then
                                intMaxRowsPerScreen = 0
                            Else
                                intMaxRowsPerScreen = frjDtReaderTD("MaxRowsPerScreen")
                            End If

                            'Set ColumnsWidth
                            If frjDtReaderTD.IsDBNull(frjDtReaderTD.GetOrdinal("ColumnsWidth")) Then
                                intColumnsWidth = 0
                            Else
                                intColumnsWidth = frjDtReaderTD("ColumnsWidth")
                            End If
                            'Set ColumnsPerRow
                            If frjDtReaderTD.IsDBNull(frjDtReaderTD.GetOrdinal("ColumnsPerRow")) Then
                                intColumnsPerRow = 0
                            Else
                                intColumnsPerRow = frjDtReaderTD("ColumnsPerRow")
                            End If

                            'calculate amount of pages
                            If intMaxRowsPerScreen = 0 Then
                                ' No row limit: 999 rows per page and exactly one page, so all
                                ' items land on page 1.
                                intMaxRowsPerScreen = 999
                                intPageCount = 1
                            Else
                                ' Pages are rounded up: 7 items at 3 per page give Ceiling(7/3) =
                                ' 3 pages. With no items the result is 0, raised to 1 so an empty
                                ' page is still rendered.
                                intPageCount = CInt(Math.Ceiling(intEntryCount / intMaxRowsPerScreen))
                                If intPageCount = 0 Then
                                    intPageCount = 1
                                End If
                            End If

                            If intEntryCount < intMaxRowsPerScreen Then
                                intEntryCount = intMaxRowsPerScreen
                            End If

                            'Add Screens
                            objParameter.Blending_Type = intBlendingType
                            ' Built once before the loop, so every image and sequence upload of
                            ' this run carries the same strParameterXML.
                            objParameter.Blending_Time = intBlendingTime
                            strParameterXML = objParameter.Create

                            ' -1 until the first page of a sequence creates the NVSequences row.
                            intSequenceID = -1

                            ' The template reader stays on its row for the whole loop, so every
                            ' page reads PicSize, background and LED values from the same row.
                            For i = 0 To intPageCount - 1
                                TmpBitmap = Nothing
                                ' Initialize page array 
                                arrEvents = New ArrayList
                                ' Page i covers items i*max to i*max+max-1; with 7 items and 3 per
                                ' page, page index 2 takes only item 6 because the loop stops at
                                ' arrItems.Count.
                                For intRow = i * intMaxRowsPerScreen To (i * intMaxRowsPerScreen) + (intMaxRowsPerScreen - 1)
                                    If intRow >= arrItems.Count Then Exit For
                                    arrEvents.Add(arrItems(intRow))
                                Next

                                'Set picture size
                                PictureSize(viewMAXModule, strDBConnection, frjDtReaderTD("PicSize"), TmpBitmap, TmpRect)

                                'Create Graphic
                                TmpGraph = Drawing.Graphics.FromImage(TmpBitmap)
                                ' Each page gets a fresh canvas and fresh quality settings,
                                ' including text hinting for the texts drawn on it.
                                TmpGraph.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                                TmpGraph.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighQuality
                                TmpGraph.InterpolationMode = InterpolationMode.HighQualityBicubic
                                TmpGraph.SmoothingMode = SmoothingMode.AntiAlias

                                'Set Background
                                If CInt(frjDtReaderTD("BackGroundType")) = 0 Then
                                    ' color
                                    'Fill background with color
                                    Dim c1 As Drawing.Color
                                    Dim c2 As Drawing.Color

                                    If Not frjDtReaderTD.IsDBNull(frjDtReaderTD.GetOrdinal("color1")) Then
                                        c1 = Drawing.Color.FromArgb(frjDtReaderTD("color1"))
                                    Else
                                        c1 = Drawing.Color.White
                                    End If

                                    If Not frjDtReaderTD.IsDBNull(frjDtReaderTD.GetOrdinal("color2")) Then
                                        c2 = Drawing.Color.FromArgb(frjDtReaderTD("color2"))
                                    Else
                                        c2 = Drawing.Color.White
                                    End If

                                    ' Backgrounds follow the same three types as the default
                                    ' screen and are redrawn for each page.
                                    ChangeColor(TmpGraph, TmpRect, c1, c2, CInt(frjDtReaderTD("GradientType")) + 1)

                                ElseIf CInt(frjDtReaderTD("BackGroundType")) = 1 Then
                                    ' image

                                    Dim bBackGroundImage() As Byte = frjDtReaderTD("fullimage")
                                    Dim TmpBitmap1 As Drawing.Bitmap

                                    TmpBitmap1 = New Drawing.Bitmap(New MemoryStream(bBackGroundImage))
                                    ' fullimage is stretched over the whole page, as on the
                                    ' default screen.
                                    TmpGraph.DrawImage(TmpBitmap1, TmpRect)
                                    TmpBitmap1.Dispose()

                                ElseIf CInt(frjDtReaderTD("BackGroundType")) = 2 Then
                                    ' Texture 
                                    Dim bBackGroundImage() As Byte = frjDtReaderTD("smallimage")
                                    Dim mstrmBackGroundImage As MemoryStream
                                    Dim TmpTexture As Drawing.TextureBrush

                                    mstrmBackGroundImage = New MemoryStream(bBackGroundImage)
                                    ' The tiled texture is rebuilt from smallimage for every page.
                                    TmpTexture = New TextureBrush(Drawing.Image.FromStream(mstrmBackGroundImage))
                                    mstrmBackGroundImage.Close()
                                    TmpGraph.FillRectangle(TmpTexture, TmpRect)
                                    TmpTexture.Dispose()

                                End If

                                'Get template ID
                                intTemplateID = frjDtReaderTD("TemplateID")

                                'Get template pictures
                                TmpGraph = GetTemplatePic(viewMAXModule, strDBConnection, intTemplateID, TmpGraph)

                                'Add events/rooms
                                TmpGraph = GetTemplateText(viewMAXModule, _
                                                           strDBConnection, _
                                                           intTemplateID, _
                                                           i + 1, _
                                                           arrEvents, _
                                                           TmpGraph, _
                                                           bolShowAllRooms, _
                                                           datReference, _
                                                           intRowsHeight)

                                'Demo text
                                If bolLicenseValid = False Then
                                    TmpGraph = WriteDemoText(viewMAXModule, strDBConnection, TmpGraph, TmpRect)
                                End If

                                'rotate picture

                                Select Case intRotation
                                    ' Same clockwise codes as the default screen; rotation comes
                                    ' after the demo overlay, so the overlay turns with the page.
                                    Case 0
                                        TmpBitmap.RotateFlip(RotateFlipType.RotateNoneFlipNone)
                                    Case 1
                                        TmpBitmap.RotateFlip(RotateFlipType.Rotate90FlipNone)
                                    Case 2
                                        TmpBitmap.RotateFlip(RotateFlipType.Rotate180FlipNone)
                                    Case 3
                                        TmpBitmap.RotateFlip(RotateFlipType.Rotate270FlipNone)

                                    Case Else
                                        TmpBitmap.RotateFlip(RotateFlipType.RotateNoneFlipNone)
                                End Select

                                'Save Template
                                If intPageCount = 1 And intStartTemplateID = 0 Then
                                    ' A single page with no start template becomes one image
                                    ' queued as vmPublicScreen; every other case, including one
                                    ' page plus a start template, becomes a sequence.
                                    strImageName = "PD: [" & strTerminalName & "]"

                                    ' AddSingleImage returns the new image ID that the upload row
                                    ' below points to.
                                    intImageID = AddSingleImage(viewMAXModule, _
                                                                strDBConnection, _
                                                                TmpBitmap, _
                                                                strImageName)
                                    ' Queued with the template's LED values as a vmPublicScreen
                                    ' upload.
                                    AddSingleScreenToFTPuploader(viewMAXModule, _
                                                                 strDBConnection, _
                                                                 intImageID, _
                                                                 strImageName, _
                                                                 datReference, _
                                                                 frjDtReaderTD("StatusLEDColor"), _
                                                                 frjDtReaderTD("StatusLEDLevel"), _
                                                                 ImageType.vmPublicScreen)
                                Else
                                    ' The sequence row and the optional start image are created
                                    ' only with the first page; later pages reuse intSequenceID.
                                    If i = 0 Then
                                        strImageName = "PD: [" & strTerminalName & "]"
                                        ' AddSequence returns the new NVSequences ID, or -1 if the
                                        ' insert failed, in which case the images are stored with
                                        ' sequence ID -1.
                                        intSequenceID = AddSequence(viewMAXModule, strDBConnection, strImageName)

                                        'Add Start image
                                        strImageName = "PD (" & intSequenceID.ToString & "): [" & strTerminalName & "]"
                                        ' Returns 1 if the start template was rendered as sequence
                                        ' image 1 and 0 otherwise, which shifts the pages: with a
                                        ' start image page i is stored at order i+2, without it at
                                        ' i+1. strImageName was just set to, for example, "PD
                                        ' (42): [Lobby]" for sequence 42 and keeps that value for
                                        ' every page and for the upload note.
                                        intAddStartTemplate = GetStartTemplate(viewMAXModule, _
                                                             strDBConnection, _
                                                             datReference, _
                                                             intSequenceID, _
                                                             intStartTemplateID, _
                                                             strTerminalName, _
                                                             intRotation, _
                                                             bolLicenseValid)
                                    End If

                                    'Add image
                                    intImageID = AddMultiImage(viewMAXModule, _
                                                               strDBConnection, _
                                                               intSequenceID, _
                                                               TmpBitmap, _
                                                               strImageName, _
                                                               i + 1 + intAddStartTemplate)

                                    'update sequence
                                    If i = intPageCount - 1 Then
                                        ' After the last page the sequence gets its image count
                                        ' and a single vmPublicMultiScreen upload row; the count
                                        ' is intPageCount and leaves out the start image.
                                        UpdateSequence(viewMAXModule, strDBConnection, intSequenceID)

                                        'AddSequence to FTP uploder
                                        AddMultiScreenToFTPuploader(viewMAXModule, _
                                                                    strDBConnection, _
                                                                    intSequenceID, _
                                                                    strImageName, _
                                                                    datReference)
                                    End If
                                End If

                                'Release memory
                                TmpGraph.Dispose()
                                TmpBitmap.Dispose()
                                ' Cleared so the next page's PictureSize call starts from Nothing,
                                ' as at the top of the loop.
                                TmpBitmap = Nothing

                            Next
                        End If
                    End Using
                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Renders a start image for a sequence from intTemplateID: background, pictures, static texts
    ''' through GetDefaultTemplateText, demo overlay and the terminal's rotation, then stores it as
    ''' image 1 of intSequenceID. Returns 1 once a template row was found and the image was handed
    ''' to AddMultiImage, and 0 when no row matched or an error occurred.
    ''' </summary>
    Private Shared Function GetStartTemplate(ByVal viewMAXModule As String, _
                                             ByVal strDBConnection As String, _
                                             ByVal datReference As Date, _
                                             ByVal intSequenceID As Integer, _
                                             ByVal intTemplateID As Integer, _
                                             ByVal strTerminalName As String, _
                                             ByVal intRotate As Integer, _
                                             ByVal bolLicenseValid As Boolean) As Integer

        Dim strSql As String
        Dim intImageID As Integer = -1
        Dim intReturnCode As Integer
        Dim strImageName As String = ""
        Dim TmpBitmap As Drawing.Bitmap = Nothing
        Dim TmpGraph As Drawing.Graphics = Nothing
        Dim TmpRect As Drawing.Rectangle = Nothing

        strSql = ""

        Try
            Using frjConnPD As New SqlConnection(strDBConnection)
                frjConnPD.Open()

                'Get template details
                strSql = "select "
                strSql &= "NVTemplate.ID TemplateID, NVTemplate.Name TempName, "
                strSql &= "PicSize, BackGroundType, color1, color2, "
                strSql &= "GradientType, smallimage, fullimage "
                strSql &= "from NVTemplate  "
                ' A template ID of 0 is queried like any other; GetTemplate passes 0 when no start
                ' template is set, so then only a template row with ID 0 would produce a start
                ' image.
                strSql &= "where ID = " & intTemplateID
                Using cmdGetTD As New SqlCommand(strSql, frjConnPD)
                    Using frjDtReaderTD As SqlDataReader = cmdGetTD.ExecuteReader()
                        ' Only pictures and static texts are drawn, through
                        ' GetDefaultTemplateText, so event fields and page tokens such as
                        ' {$PageNumber} are not filled on the start image.
                        If frjDtReaderTD.Read() Then

                            'Set picture size
                            PictureSize(viewMAXModule, strDBConnection, frjDtReaderTD("PicSize"), TmpBitmap, TmpRect)

                            'Create Graphic
                            TmpGraph = Drawing.Graphics.FromImage(TmpBitmap)
                            TmpGraph.InterpolationMode = InterpolationMode.HighQualityBicubic
                            TmpGraph.SmoothingMode = SmoothingMode.AntiAlias

                            'Set Background
                            If CInt(frjDtReaderTD("BackGroundType")) = 0 Then
                                ' color
                                'Fill background with color
                                Dim c1 As Drawing.Color
                                Dim c2 As Drawing.Color

                                If Not frjDtReaderTD.IsDBNull(frjDtReaderTD.GetOrdinal("color1")) Then
                                    c1 = Drawing.Color.FromArgb(frjDtReaderTD("color1"))
                                Else
                                    c1 = Color.White
                                End If

                                If Not frjDtReaderTD.IsDBNull(frjDtReaderTD.GetOrdinal("color2")) Then
                                    c2 = Drawing.Color.FromArgb(frjDtReaderTD("color2"))
                                Else
                                    c2 = Drawing.Color.White
                                End If

                                ChangeColor(TmpGraph, TmpRect, c1, c2, CInt(frjDtReaderTD("GradientType")) + 1)

                            ElseIf CInt(frjDtReaderTD("BackGroundType")) = 1 Then
                                ' image

                                Dim bBackGroundImage() As Byte = frjDtReaderTD("fullimage")
                                Dim TmpBitmap1 As Drawing.Bitmap

                                TmpBitmap1 = New Drawing.Bitmap(New MemoryStream(bBackGroundImage))
                                TmpGraph.DrawImage(TmpBitmap1, TmpRect)
                                TmpBitmap1.Dispose()

                            ElseIf CInt(frjDtReaderTD("BackGroundType")) = 2 Then
                                ' Texture 
                                Dim bBackGroundImage() As Byte = frjDtReaderTD("smallimage")
                                Dim mstrmBackGroundImage As MemoryStream
                                Dim TmpTexture As Drawing.TextureBrush

                                mstrmBackGroundImage = New MemoryStream(bBackGroundImage)
                                TmpTexture = New TextureBrush(Drawing.Image.FromStream(mstrmBackGroundImage))
                                mstrmBackGroundImage.Close()
                                TmpGraph.FillRectangle(TmpTexture, TmpRect)
                                TmpTexture.Dispose()

                            End If

                            'Get template pictures
                            TmpGraph = GetTemplatePic(viewMAXModule, strDBConnection, intTemplateID, TmpGraph)

                            'Add events/rooms
                            TmpGraph = GetDefaultTemplateText(viewMAXModule, _
                                                              strDBConnection, _
                                                              intTemplateID, _
                                                              TmpGraph, _
                                                              datReference)

                            'Demo text
                            If bolLicenseValid = False Then
                                TmpGraph = WriteDemoText(viewMAXModule, strDBConnection, TmpGraph, TmpRect)
                            End If


                            'Save Template
                            strImageName = "PD (Start " & intSequenceID.ToString & "): [" & strTerminalName & "]"

                            'rotate picture
                            Select Case intRotate
                                ' Uses the rotation GetTemplate already read, so the start image
                                ' turns like the pages.
                                Case 0
                                    TmpBitmap.RotateFlip(RotateFlipType.RotateNoneFlipNone)
                                Case 1
                                    TmpBitmap.RotateFlip(RotateFlipType.Rotate90FlipNone)
                                Case 2
                                    TmpBitmap.RotateFlip(RotateFlipType.Rotate180FlipNone)
                                Case 3
                                    TmpBitmap.RotateFlip(RotateFlipType.Rotate270FlipNone)

                                Case Else
                                    TmpBitmap.RotateFlip(RotateFlipType.RotateNoneFlipNone)
                            End Select

                            ' Always stored as SequenceOrder 1, ahead of the pages, whose orders
                            ' GetTemplate shifts by this method's return value.
                            intImageID = AddMultiImage(viewMAXModule, _
                                                                  strDBConnection, _
                                                                  intSequenceID, _
                                                                  TmpBitmap, _
                                                                  strImageName, _
                                                                  1)

                            'Release memory
                            TmpGraph.Dispose()
                            TmpBitmap.Dispose()
                            intReturnCode = 1
                            ' Returning from inside the Using blocks still closes the reader and
                            ' the connection.
                            Return intReturnCode
                        End If
                        frjDtReaderTD.Close()
                    End Using
                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & ex.ToString)
        End Try

        ' 0 when no template row matched or rendering failed; GetTemplate then numbers the pages
        ' from 1.
        Return 0

    End Function
#End Region

#Region " Create Template Pictures "

    ''' <summary>
    ''' Draws every NVTempPic picture of a template onto objGraphic and returns the same object.
    ''' Each row holds the picture bytes and a box; AutoSize decides whether the picture is
    ''' stretched to the box, fitted at its top-left corner, or fitted and centred. Fitting keeps
    ''' the picture's proportions and never enlarges it.
    ''' </summary>
    Private Shared Function GetTemplatePic(ByVal viewMAXModule As String, _
                                           ByVal strDBConnection As String, _
                                           ByVal intTemplateID As Integer, _
                                           ByVal objGraphic As Graphics) As System.Drawing.Graphics

        Dim strTemplateID As String
        Dim strSqlPic As String = ""
        Dim intFontHeight As Integer = 0
        Dim intFontWidth As Integer = 0

        strTemplateID = ""

        Try
            Using frjConnDT As New SqlConnection(strDBConnection)
                frjConnDT.Open()

                'Write Pictures
                strSqlPic = "select "
                ' Pictures come in the database's order, and later ones cover earlier ones where
                ' they overlap.
                strSqlPic &= "Name, Xval, YVal, Width, Height, AutoSize, Image "
                strSqlPic &= "from NVTempPic "
                strSqlPic &= "where NVTemplateID = " & intTemplateID
                Using frjCommIT As New SqlCommand(strSqlPic, frjConnDT)
                    Using frjDtReaderIT As SqlDataReader = frjCommIT.ExecuteReader()
                        Dim Drawing_Bitmap As Drawing.Bitmap
                        Dim bImageData() As Byte
                        Dim intHeight As Integer
                        Dim mstrmImageData As MemoryStream
                        Dim xBox As Integer
                        Dim yBox As Integer
                        Dim wBox As Integer
                        Dim myRect As Drawing.Rectangle
                        Dim intScHeight As Integer
                        Dim intScWidth As Integer

                        While frjDtReaderIT.Read()

                            bImageData = frjDtReaderIT("image")
                            mstrmImageData = New System.IO.MemoryStream(bImageData)
                            Drawing_Bitmap = New Drawing.Bitmap(New System.IO.MemoryStream(bImageData))
                            mstrmImageData.Close()

                            xBox = frjDtReaderIT("Xval")
                            yBox = frjDtReaderIT("yval")
                            wBox = frjDtReaderIT("Width")
                            intHeight = frjDtReaderIT("Height")

                            ' A null AutoSize behaves like 1: the picture is stretched to the full
                            ' box.
                            If frjDtReaderIT.IsDBNull(frjDtReaderIT.GetOrdinal("AutoSize")) Then

                                ' Stretched to exactly the stored box, whatever the picture's
                                ' proportions.
                                objGraphic.DrawImage(Drawing_Bitmap, xBox, yBox, wBox, intHeight)

                            ElseIf CInt(frjDtReaderIT("AutoSize")) = 1 Then

                                objGraphic.DrawImage(Drawing_Bitmap, xBox, yBox, wBox, intHeight)

                            ElseIf CInt(frjDtReaderIT("AutoSize")) = 0 Then

                                ' automatic size to screen 
                                ' keep aspect ratio
                                ' No Stretch - No Cut

                                With Drawing_Bitmap

                                    ' Fitting first limits the height: box 300x100 and picture
                                    ' 600x400 give height 100 and width 100/400*600 = 150, which
                                    ' fits within 300.
                                    If .Height > intHeight Then
                                        intScHeight = intHeight
                                        ' The Double result is rounded to Integer on assignment.
                                        intScWidth = intHeight / .Height * .Width
                                    Else
                                        ' A picture that fits in height keeps its own size and is
                                        ' never enlarged.
                                        intScHeight = .Height
                                        intScWidth = .Width
                                    End If

                                    ' Second pass for width: box 100x100 and picture 300x150 first
                                    ' give 200x100, then height 100/200*100 = 50 and width 100.
                                    If intScWidth > wBox Then
                                        intScHeight = wBox / intScWidth * intScHeight
                                        intScWidth = wBox
                                    End If
                                End With

                                ' Drawn at the box's top-left corner with the fitted size; unused
                                ' box space keeps whatever was drawn before.
                                objGraphic.DrawImage(Drawing_Bitmap, xBox, yBox, intScWidth, intScHeight)

                            Else
                                ' automatic size to screen 
                                ' keep aspect ratio
                                ' centered in the box

                                With Drawing_Bitmap
                                    If .Height > intHeight Then
                                        intScHeight = intHeight
                                        intScWidth = intHeight / .Height * .Width
                                    Else
                                        intScHeight = .Height
                                        intScWidth = .Width
                                    End If

                                    If intScWidth > wBox Then
                                        intScHeight = wBox / intScWidth * intScHeight
                                        intScWidth = wBox
                                    End If

                                    ' center screen
                                    myRect = New Drawing.Rectangle(xBox + ((wBox - intScWidth) \ 2), yBox + ((intHeight - intScHeight) \ 2), intScWidth, intScHeight)

                                    ' Centred by half the spare space using integer division: a
                                    ' fitted width of 150 in a 300-wide box starts 75 pixels in.
                                    objGraphic.DrawImage(Drawing_Bitmap, myRect)
                                End With

                            End If
                            Drawing_Bitmap.Dispose()
                        End While
                    End Using
                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & ex.ToString)
        End Try

        Return objGraphic

    End Function

#End Region

#Region " Create Template Texts "

    ''' <summary>
    ''' Draws every NVTempText box of a content template for one page and returns objGraphic, or
    ''' Nothing after an error. Plain texts and # texts with page-level tokens ({$Today},
    ''' {$PageNumber}, {$LastPage}, {$Sequence}, info texts, movie tokens) are drawn once; a # text
    ''' without such a token is a field template, repeated for each ID in arrPageItems by
    ''' WriteEventDetails or, when bolShowAllRooms is set, WriteRoomDetails. It runs once per page,
    ''' so a movie token queues its movie once for every page.
    ''' </summary>
    Private Shared Function GetTemplateText(ByVal viewMAXModule As String, _
                                            ByVal strDBConnection As String, _
                                            ByVal intTemplateID As Integer, _
                                            ByVal intCurrentPage As Integer, _
                                            ByVal arrPageItems As ArrayList, _
                                            ByVal objGraphic As Graphics, _
                                            ByVal bolShowAllRooms As Boolean, _
                                            ByVal datReference As Date, _
                                            ByVal intRowsHeight As Integer) As Graphics

        Dim strSQLText As String
        Dim strTemplateID As String
        Dim strMovieLocation As String

        Try
            Using frjConnDT As New SqlConnection(strDBConnection)
                frjConnDT.Open()

                'Write texts
                strSQLText = "select "
                strSQLText &= "ID, name, DefValue, "
                strSQLText &= "Xval, YVal, bcolor, fcolor, Width, Height,  "
                strSQLText &= "fontsize, fontname, fontstyle, TextAlign "
                strSQLText &= "from NVTempText "
                strSQLText &= "where NVTemplateID = " & intTemplateID

                Using frjCommDT As New SqlCommand(strSQLText, frjConnDT)
                    Using frjDtReaderDT As SqlDataReader = frjCommDT.ExecuteReader()
                        Dim bolShowStatic As Boolean
                        Dim cBG As Drawing.Color
                        Dim cBC As Drawing.Color
                        Dim solidBrush1 As Drawing.SolidBrush
                        Dim solidBrush2 As Drawing.SolidBrush
                        Dim formatDrawString As Drawing.StringFormat
                        Dim myFont As System.Drawing.Font
                        Dim strDefaultValue As String
                        Dim strSlide As String
                        Dim XLoop As Integer
                        Dim hBox As Integer
                        Dim wBox As Integer
                        Dim xBox As Integer
                        Dim yBox As Integer
                        Dim fname As String
                        Dim fsize As Integer
                        Dim fstyle As System.Drawing.FontStyle
                        Dim myRect As Drawing.RectangleF

                        ' Each row is one text box; the brushes, font and format built for it are
                        ' also handed to the cell writers.
                        While frjDtReaderDT.Read()

                            'Set template ID
                            strTemplateID = intTemplateID.ToString

                            ' fcolor becomes the text brush and bcolor the fill brush; static
                            ' texts here use only the text brush.
                            cBG = Drawing.Color.FromArgb(frjDtReaderDT("fcolor"))
                            cBC = Drawing.Color.FromArgb(frjDtReaderDT("bcolor"))
                            solidBrush1 = New Drawing.SolidBrush(cBG)
                            solidBrush2 = New Drawing.SolidBrush(cBC)

                            fname = frjDtReaderDT("fontname").ToString()
                            fsize = frjDtReaderDT("fontsize")
                            fstyle = [Enum].Parse(GetType(Drawing.FontStyle), frjDtReaderDT("fontstyle"))
                            myFont = New Drawing.Font(fname, fsize, fstyle, Drawing.GraphicsUnit.Point)

                            objGraphic.InterpolationMode = InterpolationMode.HighQualityBicubic
                            objGraphic.SmoothingMode = SmoothingMode.AntiAlias
                            objGraphic.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

                            hBox = frjDtReaderDT("Height")
                            wBox = frjDtReaderDT("Width")
                            xBox = frjDtReaderDT("xval")
                            yBox = frjDtReaderDT("yval")

                            myRect = New Drawing.RectangleF(xBox, yBox, wBox, hBox)
                            formatDrawString = New Drawing.StringFormat()
                            ' Center is kept for TextAlign values outside ContentAlignment; the
                            ' two Selects then set the column and row parts as on the default
                            ' screen.
                            formatDrawString.LineAlignment = Drawing.StringAlignment.Center
                            Select Case CInt(frjDtReaderDT("TextAlign"))
                                Case System.Drawing.ContentAlignment.TopLeft, _
                                        System.Drawing.ContentAlignment.MiddleLeft, _
                                        System.Drawing.ContentAlignment.BottomLeft
                                    formatDrawString.Alignment = Drawing.StringAlignment.Near
                                Case System.Drawing.ContentAlignment.TopCenter, _
                                         System.Drawing.ContentAlignment.MiddleCenter, _
                                         System.Drawing.ContentAlignment.BottomCenter
                                    formatDrawString.Alignment = Drawing.StringAlignment.Center
                                Case System.Drawing.ContentAlignment.TopRight, _
                                         System.Drawing.ContentAlignment.MiddleRight, _
                                         System.Drawing.ContentAlignment.BottomRight
                                    formatDrawString.Alignment = Drawing.StringAlignment.Far
                            End Select
                            Select Case CInt(frjDtReaderDT("TextAlign"))
                                Case System.Drawing.ContentAlignment.TopLeft, _
                                          System.Drawing.ContentAlignment.TopCenter, _
                                          System.Drawing.ContentAlignment.TopRight
                                    formatDrawString.LineAlignment = Drawing.StringAlignment.Near
                                Case System.Drawing.ContentAlignment.MiddleLeft, _
                                         System.Drawing.ContentAlignment.MiddleCenter, _
                                         System.Drawing.ContentAlignment.MiddleRight
                                    formatDrawString.LineAlignment = Drawing.StringAlignment.Center
                                Case System.Drawing.ContentAlignment.BottomLeft, _
                                         System.Drawing.ContentAlignment.BottomCenter, _
                                         System.Drawing.ContentAlignment.BottomRight
                                    formatDrawString.LineAlignment = Drawing.StringAlignment.Far
                            End Select

                            strDefaultValue = frjDtReaderDT("DefValue").ToString()
                            ' Plain text is static; a # text is static only if it holds at least
                            ' one page-level token, otherwise it is a per-item field template
                            ' handed to the event or room writer.
                            bolShowStatic = True
                            If strDefaultValue.StartsWith("#") Then
                                'Field text, not ordinary static text
                                bolShowStatic = False
                                ' Leading # characters are removed before the token checks; the
                                ' cell writers later remove any further #.
                                strDefaultValue = strDefaultValue.TrimStart(CChar("#"))

                                'Replace field names...

                                '----------------------------------------------------------------------------

                                If InStr(strDefaultValue, "{$Today}") > 0 Then
                                    strDefaultValue = strDefaultValue.Replace("{$Today}", datReference.ToShortDateString)
                                    bolShowStatic = True
                                End If

                                If InStr(strDefaultValue, "{$Today(long)}") > 0 Then
                                    strDefaultValue = strDefaultValue.Replace("{$Today(long)}", datReference.ToLongDateString)
                                    bolShowStatic = True
                                End If

                                If InStr(strDefaultValue, "{$TimeStamp}") > 0 Then
                                    strDefaultValue = strDefaultValue.Replace("{$TimeStamp}", Now.ToString)
                                    bolShowStatic = True
                                End If

                                ' {$PageNumber} counts from 1, coming from GetTemplate's i + 1,
                                ' and {$LastPage} reads the shared intPageCount.
                                If InStr(strDefaultValue, "{$PageNumber}") > 0 Then
                                    strDefaultValue = strDefaultValue.Replace("{$PageNumber}", intCurrentPage.ToString)
                                    bolShowStatic = True
                                End If

                                If InStr(strDefaultValue, "{$LastPage}") > 0 Then
                                    strDefaultValue = strDefaultValue.Replace("{$LastPage}", intPageCount.ToString)
                                    bolShowStatic = True
                                End If

                                ' The page indicator switches the box's font to a symbol font at
                                ' the same size and style, then builds one character per page.
                                If InStr(strDefaultValue, "{$Sequence}") > 0 Then
                                    myFont = New System.Drawing.Font("Wingdings", fsize, fstyle)

                                    strSlide = ""
                                    ' The current page uses character code 139 plus its number and
                                    ' the others 128 plus theirs: page 2 of 3 gives codes 129, 141
                                    ' and 131.
                                    For XLoop = 1 To intPageCount
                                        If intCurrentPage = XLoop Then
                                            strSlide &= Chr(139 + XLoop)
                                        Else
                                            strSlide &= Chr(128 + XLoop)
                                        End If
                                    Next XLoop

                                    ' The indicator string replaces the token, and any other text
                                    ' in the box is drawn in the symbol font too.
                                    strDefaultValue = strDefaultValue.Replace("{$Sequence}", strSlide)
                                    bolShowStatic = True
                                End If

                                ' Info-text tokens are filled from strInfoText as GetInfoText left
                                ' it; a missing schedule removes the token and still counts as
                                ' page-level, so the box is drawn once.
                                If InStr(strDefaultValue, "{$InfoText1}") > 0 Then
                                    strDefaultValue = strDefaultValue.Replace("{$InfoText1}", strInfoText(1))
                                    bolShowStatic = True
                                End If

                                If InStr(strDefaultValue, "{$InfoText2}") > 0 Then
                                    strDefaultValue = strDefaultValue.Replace("{$InfoText2}", strInfoText(2))
                                    bolShowStatic = True
                                End If

                                If InStr(strDefaultValue, "{$InfoText3}") > 0 Then
                                    strDefaultValue = strDefaultValue.Replace("{$InfoText3}", strInfoText(3))
                                    bolShowStatic = True
                                End If

                                If InStr(strDefaultValue, "{$InfoText4}") > 0 Then
                                    strDefaultValue = strDefaultValue.Replace("{$InfoText4}", strInfoText(4))
                                    bolShowStatic = True
                                End If

                                If InStr(strDefaultValue, "{$InfoText5}") > 0 Then
                                    strDefaultValue = strDefaultValue.Replace("{$InfoText5}", strInfoText(5))
                                    bolShowStatic = True
                                End If

                                ' Unlike the default-screen renderer, {$Movie} here only removes
                                ' the token; the box is still drawn.
                                If InStr(strDefaultValue, "{$Movie}") > 0 Then
                                    strDefaultValue = strDefaultValue.Replace("{$Movie}", "")
                                    bolShowStatic = True
                                End If

                                If InStr(strDefaultValue, "{$Error}") > 0 Then
                                    ' {$Error} is removed and marks the text as static, so the box
                                    ' shows its remaining text once.
                                    strDefaultValue = strDefaultValue.Replace("{$Error}", "")
                                    bolShowStatic = True
                                End If

                                ' Each page's pass queues the movie again: a template with three
                                ' pages writes three movie and upload rows for the same location.
                                If InStr(strDefaultValue, "{$Movie(") > 0 Then
                                    strMovieLocation = Mid(strDefaultValue, InStr(strDefaultValue, "{$Movie(") + 8, _
                                        InStr(InStr(strDefaultValue, "{$Movie("), strDefaultValue, ")") - _
                                        InStr(strDefaultValue, "{$Movie(") - 8)

                                    If strMovieLocation = "STOP" Then
                                        'Stops the movie
                                        AddMovieToDB(viewMAXModule, strDBConnection, intTerminalID, datReference, _
                                                        "", 0, 0, 0, 0)
                                    Else
                                        'Plays the movie
                                        AddMovieToDB(viewMAXModule, strDBConnection, intTerminalID, datReference, _
                                                        strMovieLocation, hBox, wBox, xBox, yBox)
                                    End If

                                    strDefaultValue = strDefaultValue.Replace("{$Movie(" & strMovieLocation & ")}", "")
                                    bolShowStatic = True
                                End If
                            End If

                            ' Static texts are drawn once; field templates are repeated for each
                            ' item by the writers, which fill each cell's background.
                            If bolShowStatic = True Then
                                ' Drawn without a background fill, unlike boxes on the default
                                ' screen.
                                objGraphic.DrawString(strDefaultValue, myFont, solidBrush1, myRect, formatDrawString)
                            ElseIf bolShowAllRooms = True Then
                                ' The room writer receives room IDs and fills event fields from
                                ' one current event of each room.
                                objGraphic = WriteRoomDetails(viewMAXModule, _
                                                               strDBConnection, _
                                                               arrPageItems, _
                                                               objGraphic, _
                                                               strDefaultValue, _
                                                               myFont, _
                                                               solidBrush1, _
                                                               solidBrush2, _
                                                               myRect, _
                                                               formatDrawString, _
                                                               datReference)
                            Else
                                ' Event cells are drawn from the page's event IDs; the writer
                                ' returns the Graphics it was given.
                                objGraphic = WriteEventDetails(viewMAXModule, _
                                                               strDBConnection, _
                                                               arrPageItems, _
                                                               objGraphic, _
                                                               strDefaultValue, _
                                                               myFont, _
                                                               solidBrush1, _
                                                               solidBrush2, _
                                                               myRect, _
                                                               formatDrawString, _
                                                               datReference)
                            End If
                        End While
                    End Using
                End Using
            End Using
            Return objGraphic

        Catch ex As Exception
            WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & ex.ToString)
            ' After an exception the caller receives Nothing instead of the Graphics.
            Return Nothing
        End Try

    End Function

#End Region

#Region " WRITE TEXT PUBLIC DISPLAY "

    ''' <summary>
    ''' Repeats one field template for each event ID of the page, laying cells out in a grid that
    ''' starts at recBox. Each event is re-read with its room and terminal link; the cell background
    ''' is filled, room, time, text, marker, direction and logo tokens are replaced, and the text is
    ''' drawn before the cursor moves right or wraps to the next row. recBox is a structure passed
    ''' by value, so moving it never changes the caller's rectangle.
    ''' </summary>
    Private Shared Function WriteEventDetails(ByVal viewMAXModule As String, _
                                              ByVal strDBConnection As String, _
                                              ByVal arrPageEvents As ArrayList, _
                                              ByVal objGraphic As Graphics, _
                                              ByVal strDefaultValue As String, _
                                              ByVal myfont As Font, _
                                              ByVal bruFGColor As Brush, _
                                              ByVal bruBGColor As Brush, _
                                              ByVal recBox As RectangleF, _
                                              ByVal drawFormat As Drawing.StringFormat, _
                                              ByVal datReference As Date) As Graphics

        Dim strSql As String = ""
        Dim i As Integer = 0
        Dim strThisText As String
        Dim strStrippedText As String
        Dim dblAspectRatio As Double
        Dim dblImageAspectRatio As Double
        Dim objTmpRect As RectangleF
        Dim bImageData() As Byte
        Dim Drawing_Bitmap As Drawing.Bitmap

        Try
            ' copy text into a temporary string variable
            strThisText = strDefaultValue

            ' One connection serves every event of the page; each event gets its own command and
            ' reader.
            Using frjConnPD As New SqlConnection(strDBConnection)
                frjConnPD.Open()

                ' Grid state restarts for each text box: the first cell, and the box's left edge
                ' remembered for row wraps.
                intColumnCount = 1
                intXOldPosition = recBox.X
                ' Keeps the box font so a marker font chosen for one item does not carry into the
                ' next.
                Dim fntText As Font = myfont

                ' Index order keeps the sort order chosen in GetEventsToShow.
                For i = 0 To arrPageEvents.Count - 1
                    strSql = "select "
                    strSql &= "NVRoom.name RoomName, NVRoom.Description RoomText, NVRoom.Symbol RoomSymbol, "
                    strSql &= "NVTermiRoom.NVTerminalID, NVTermiRoom.NVRoomID, NVTermiRoom.MarkerCode, "
                    strSql &= "NVTermiRoom.Direction, NVTermiRoom.Direction_2, NVTermiRoom.Direction_3, "
                    strSql &= "NVInfoBoard.BigDisplayText, NVInfoBoard.BigDisplayText2, NVInfoBoard.BigDisplayText3, "
                    strSql &= "NVInfoBoard.ID as EventID, NVInfoBoard.EventDtTime_From, NVInfoBoard.EventDtTime_To, "
                    strSql &= "NVInfoBoard.PublicDatetime_From, NVInfoBoard.PublicDatetime_to, NVInfoBoard.PDIcon, "
                    strSql &= "NVRoom.DispOrder "
                    strSql &= "from NVInfoBoard, NVRoom, NVTermiRoom "
                    strSql &= "where NVTermiRoom.NVRoomID = NVInfoBoard.NVRoomID "
                    strSql &= "and NVRoom.ID = NVTermiRoom.NVRoomID "
                    ' The public window is checked again with the same datReference, so an event
                    ' that no longer matches is skipped, takes no cell and leaves no gap in the
                    ' grid.
                    strSql &= "and ((CONVERT(varchar,PublicDatetime_To,112) >= '" & Format(datReference, "yyyyMMdd") & "') "
                    strSql &= "and (CONVERT(varchar,PublicDatetime_From,120) <= '" & Format(datReference, "yyyy-MM-dd HH:mm:ss") & "') "
                    strSql &= "and (CONVERT(varchar,PublicDatetime_To,120) > '" & Format(datReference, "yyyy-MM-dd HH:mm:ss") & "')) "
                    ' The ID is written into the query as text; IDs come from GetEventsToShow.
                    strSql &= "and NVInfoBoard.ID = " & arrPageEvents(i).ToString & " "
                    strSql &= "and NVTermiRoom.NVTerminalID = " & intTerminalID & " "

                    Using frjCommPD As New SqlCommand(strSql, frjConnPD)
                        Using frjDtReaderPD As SqlDataReader = frjCommPD.ExecuteReader()
                            If frjDtReaderPD.Read() Then
                                ' first draws the background color

                                objGraphic.FillRectangle(bruBGColor, recBox)

                                ' Reset per item, undoing a marker font chosen for the previous
                                ' event.
                                myfont = fntText
                                ' Removes every #, including ones inside the text, not only a
                                ' leading one.
                                strStrippedText = strThisText.Replace("#", "")

                                ' Tokens are case-sensitive plain replacements; a null column
                                ' turns its token into empty text.
                                strStrippedText = strStrippedText.Replace("{RoomName}", frjDtReaderPD("RoomName"))
                                If Not frjDtReaderPD.IsDBNull(frjDtReaderPD.GetOrdinal("RoomText")) Then
                                    strStrippedText = strStrippedText.Replace("{RoomText}", frjDtReaderPD("RoomText").ToString())
                                Else
                                    strStrippedText = strStrippedText.Replace("{RoomText}", "")
                                End If

                                If Not frjDtReaderPD.IsDBNull(frjDtReaderPD.GetOrdinal("RoomSymbol")) Then
                                    strStrippedText = strStrippedText.Replace("{RoomSymbol}", frjDtReaderPD("RoomSymbol").ToString())
                                Else
                                    strStrippedText = strStrippedText.Replace("{RoomSymbol}", "")
                                End If

                                If Not frjDtReaderPD.IsDBNull(frjDtReaderPD.GetOrdinal("EventDtTime_From")) Then
                                    ' Times print as 24-hour HH:mm and dates in the culture's
                                    ' short format, taken from the event times rather than the
                                    ' public display window.
                                    strStrippedText = strStrippedText.Replace("{TimeFrom}", CDate(frjDtReaderPD("EventDtTime_From")).ToString("HH:mm"))
                                Else
                                    strStrippedText = strStrippedText.Replace("{TimeFrom}", "")
                                End If

                                If Not frjDtReaderPD.IsDBNull(frjDtReaderPD.GetOrdinal("EventDtTime_To")) Then
                                    strStrippedText = strStrippedText.Replace("{TimeTo}", CDate(frjDtReaderPD("EventDtTime_To")).ToString("HH:mm"))
                                Else
                                    strStrippedText = strStrippedText.Replace("{TimeTo}", "")
                                End If

                                If Not frjDtReaderPD.IsDBNull(frjDtReaderPD.GetOrdinal("EventDtTime_From")) Then
                                    strStrippedText = strStrippedText.Replace("{DateFrom}", CDate(frjDtReaderPD("EventDtTime_From")).ToShortDateString())
                                Else
                                    strStrippedText = strStrippedText.Replace("{DateFrom}", "")
                                End If

                                If Not frjDtReaderPD.IsDBNull(frjDtReaderPD.GetOrdinal("EventDtTime_To")) Then
                                    strStrippedText = strStrippedText.Replace("{DateTo}", CDate(frjDtReaderPD("EventDtTime_To")).ToShortDateString())
                                Else
                                    strStrippedText = strStrippedText.Replace("{DateTo}", "")
                                End If

                                ' {BigDisplayText1} maps to the BigDisplayText column, the one the
                                ' event list already required to be set and not hidden.
                                If Not frjDtReaderPD.IsDBNull(frjDtReaderPD.GetOrdinal("BigDisplayText")) Then
                                    strStrippedText = strStrippedText.Replace("{BigDisplayText1}", frjDtReaderPD("BigDisplayText"))
                                Else
                                    strStrippedText = strStrippedText.Replace("{BigDisplayText1}", "")
                                End If

                                If Not frjDtReaderPD.IsDBNull(frjDtReaderPD.GetOrdinal("BigDisplayText2")) Then
                                    strStrippedText = strStrippedText.Replace("{BigDisplayText2}", frjDtReaderPD("BigDisplayText2"))
                                Else
                                    strStrippedText = strStrippedText.Replace("{BigDisplayText2}", "")
                                End If

                                If Not frjDtReaderPD.IsDBNull(frjDtReaderPD.GetOrdinal("BigDisplayText3")) Then
                                    strStrippedText = strStrippedText.Replace("{BigDisplayText3}", frjDtReaderPD("BigDisplayText3"))
                                Else
                                    strStrippedText = strStrippedText.Replace("{BigDisplayText3}", "")
                                End If

                                ' The marker test ignores case. A non-null MarkerCode is put in as
                                ' the character with that code and the cell switches to a marker
                                ' font; a null one just removes the token.
                                If InStr(strStrippedText, "{marker}", CompareMethod.Text) > 0 Then
                                    ' the template includes the marker.
                                    ' check if there is a marker

                                    If Not frjDtReaderPD.IsDBNull(frjDtReaderPD.GetOrdinal("MarkerCode")) Then
                                        ' replace {Marker} with the character
                                        strStrippedText = strStrippedText.Replace("{Marker}", ChrW(frjDtReaderPD("MarkerCode")))
                                        ' Built from a family name and size only, so the style
                                        ' becomes regular while the size stays.
                                        myfont = New Font("viewMAX", myfont.Size)
                                    Else
                                        strStrippedText = strStrippedText.Replace("{Marker}", "")
                                    End If
                                End If

                                ' Directions come from the terminal's link to the room, so the
                                ' same room can show different directions on different terminals.
                                If Not frjDtReaderPD.IsDBNull(frjDtReaderPD.GetOrdinal("Direction")) Then
                                    strStrippedText = strStrippedText.Replace("{Direction1}", frjDtReaderPD("Direction"))
                                Else
                                    strStrippedText = strStrippedText.Replace("{Direction1}", "")
                                End If

                                If Not frjDtReaderPD.IsDBNull(frjDtReaderPD.GetOrdinal("Direction_2")) Then
                                    strStrippedText = strStrippedText.Replace("{Direction2}", frjDtReaderPD("Direction_2"))
                                Else
                                    strStrippedText = strStrippedText.Replace("{Direction2}", "")
                                End If

                                If Not frjDtReaderPD.IsDBNull(frjDtReaderPD.GetOrdinal("Direction_3")) Then
                                    strStrippedText = strStrippedText.Replace("{Direction3}", frjDtReaderPD("Direction_3"))
                                Else
                                    strStrippedText = strStrippedText.Replace("{Direction3}", "")
                                End If

                                ' The logo is fitted into the whole cell keeping its proportions,
                                ' centred along the axis with spare room; the token is removed
                                ' whether or not a logo exists.
                                If InStr(strStrippedText, "{Logo}", CompareMethod.Text) > 0 Then
                                    ' the template includes the Logo.
                                    ' check if there is a Logo
                                    If Not frjDtReaderPD.IsDBNull(frjDtReaderPD.GetOrdinal("PDIcon")) Then

                                        bImageData = frjDtReaderPD("PDIcon")
                                        ' Logo bytes come from PDIcon and are decoded each time
                                        ' the cell is drawn.
                                        Drawing_Bitmap = New Drawing.Bitmap(New System.IO.MemoryStream(bImageData))

                                        objTmpRect = recBox
                                        ' Example: cell 200x100 and logo 400x100 give ratios 2 and
                                        ' 1, so the width binds: height 100/2 = 50 and Y moves
                                        ' down (100-50)/2 = 25.
                                        dblImageAspectRatio = Drawing_Bitmap.Width / recBox.Width
                                        dblAspectRatio = Drawing_Bitmap.Height / recBox.Height
                                        If dblImageAspectRatio > dblAspectRatio Then
                                            objTmpRect.Y = objTmpRect.Y + (objTmpRect.Height - CInt(Drawing_Bitmap.Height / dblImageAspectRatio)) / 2
                                            objTmpRect.Height = CInt(Drawing_Bitmap.Height / dblImageAspectRatio)
                                        Else
                                            ' Otherwise the height binds: a 100x200 logo in a
                                            ' 200x100 cell gives ratios 0.5 and 2, so width
                                            ' becomes 100/2 = 50 and X moves right (200-50)/2 =
                                            ' 75.
                                            objTmpRect.X = objTmpRect.X + (objTmpRect.Width - CInt(Drawing_Bitmap.Width / dblAspectRatio)) / 2
                                            objTmpRect.Width = CInt(Drawing_Bitmap.Width / dblAspectRatio)
                                        End If

                                        ' The logo is drawn before the text, so the text lies on
                                        ' top of it.
                                        objGraphic.DrawImage(Drawing_Bitmap, objTmpRect)
                                        objTmpRect = Nothing
                                        Drawing_Bitmap.Dispose()
                                        Drawing_Bitmap = Nothing
                                        bImageData = Nothing
                                    End If
                                    ' Removed whether a logo exists or not.
                                    strStrippedText = strStrippedText.Replace("{Logo}", "")
                                End If

                                ' <br> becomes a line break after all other replacements, so field
                                ' values may also contain it.
                                strStrippedText = strStrippedText.Replace("<br>", vbNewLine)

                                ' A cell whose text ends up empty still gets its background and
                                ' still advances the grid.
                                If strStrippedText <> "" Then
                                    objGraphic.DrawString(strStrippedText, myfont, bruFGColor, recBox, drawFormat)
                                End If

                                'Handle columns and rows
                                If intColumnCount < intColumnsPerRow Then

                                    'Set X value
                                    If intColumnsWidth > 0 Then
                                        ' With 3 columns per row, a box 200 wide at X 10 and no
                                        ' column width, cells fall at X 10, 211 and 412; the
                                        ' fourth wraps to X 10 one row lower.
                                        recBox.X = recBox.X + intColumnsWidth
                                    Else
                                        recBox.X = recBox.X + recBox.Width + 1
                                    End If
                                    intColumnCount += 1
                                Else

                                    'Set Y Value
                                    If intRowsHeight > 0 Then
                                        ' Row step is intRowsHeight when set, otherwise the box
                                        ' height plus one pixel; the cursor then returns to the
                                        ' saved left edge.
                                        recBox.Y = recBox.Y + intRowsHeight
                                    Else
                                        recBox.Y = recBox.Y + recBox.Height + 1
                                    End If

                                    'Set X
                                    recBox.X = intXOldPosition

                                    intColumnCount = 1
                                End If
                            End If

                            frjDtReaderPD.Close()
                        End Using
                    End Using
                Next i
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & ex.ToString)
        End Try

        Return objGraphic

    End Function

    ''' <summary>
    ''' Repeats one field template for each room ID of the page, using the same grid layout as
    ''' WriteEventDetails. Room name, text, symbol, marker and directions come from the room and its
    ''' terminal link; time, date, text and logo tokens come from one current NVInfoBoard entry of
    ''' that room, or become empty when the room has none. Rooms no longer linked to the terminal
    ''' are skipped without taking a cell.
    ''' </summary>
    Private Shared Function WriteRoomDetails(ByVal viewMAXModule As String, _
                                             ByVal strDBConnection As String, _
                                             ByVal arrPageRooms As ArrayList, _
                                             ByVal objGraphic As Graphics, _
                                             ByVal strDefaultValue As String, _
                                             ByVal myfont As Font, _
                                             ByVal bruFGColor As Brush, _
                                             ByVal bruBGColor As Brush, _
                                             ByVal recBox As RectangleF, _
                                             ByVal drawFormat As Drawing.StringFormat, _
                                             ByVal datReference As Date) As Graphics

        Dim strSql As String = ""
        Dim i As Integer = 0
        Dim strThisText As String
        Dim strStrippedText As String
        Dim dblAspectRatio As Double
        Dim dblImageAspectRatio As Double
        Dim objTmpRect As RectangleF
        Dim bImageData() As Byte
        Dim Drawing_Bitmap As Drawing.Bitmap

        Try
            ' copy text into a temporary string variable
            strThisText = strDefaultValue

            Using frjConnPD As New SqlConnection(strDBConnection)

                frjConnPD.Open()
                intColumnCount = 1
                intXOldPosition = recBox.X
                ' Kept so a marker font chosen for one room does not carry into the next.
                Dim fntText As Font = myfont

                For i = 0 To arrPageRooms.Count - 1
                    strSql = "select "
                    strSql &= "NVRoom.name RoomName, NVRoom.Description RoomText, NVRoom.Symbol RoomSymbol, "
                    strSql &= "NVTermiRoom.NVTerminalID, NVTermiRoom.NVRoomID, NVTermiRoom.MarkerCode, "
                    strSql &= "NVTermiRoom.Direction, NVTermiRoom.Direction_2, NVTermiRoom.Direction_3, "
                    strSql &= "NVRoom.DispOrder "
                    strSql &= "from NVRoom "
                    strSql &= "inner join NVTermiRoom "
                    strSql &= "on NVRoom.ID = NVTermiRoom.NVRoomID "
                    ' Room ID from GetRoomsToShow, checked again against this terminal's links.
                    strSql &= "where NVRoom.ID = " & arrPageRooms(i).ToString & " "
                    strSql &= "and NVTermiRoom.NVTerminalID = " & intTerminalID & " "

                    Using frjCommPD As New SqlCommand(strSql, frjConnPD)
                        Using frjDtReaderPD As SqlDataReader = frjCommPD.ExecuteReader()
                            If frjDtReaderPD.Read() Then
                                ' first draws the background color

                                objGraphic.FillRectangle(bruBGColor, recBox)
                                myfont = fntText

                                ' As in the event writer, every # is removed, not only a leading
                                ' one.
                                strStrippedText = strThisText.Replace("#", "")

                                ' Room tokens are filled before the event lookup, so they stay
                                ' filled even if that lookup fails.
                                strStrippedText = strStrippedText.Replace("{RoomName}", frjDtReaderPD("RoomName"))
                                If Not frjDtReaderPD.IsDBNull(frjDtReaderPD.GetOrdinal("RoomText")) Then
                                    strStrippedText = strStrippedText.Replace("{RoomText}", frjDtReaderPD("RoomText").ToString())
                                Else
                                    strStrippedText = strStrippedText.Replace("{RoomText}", "")
                                End If

                                If Not frjDtReaderPD.IsDBNull(frjDtReaderPD.GetOrdinal("RoomSymbol")) Then
                                    strStrippedText = strStrippedText.Replace("{RoomSymbol}", frjDtReaderPD("RoomSymbol").ToString())
                                Else
                                    strStrippedText = strStrippedText.Replace("{RoomSymbol}", "")
                                End If

                                ' Marker handling matches the event writer: the check ignores case
                                ' and a marker switches this cell to the marker font.
                                If InStr(strStrippedText, "{marker}", CompareMethod.Text) > 0 Then
                                    ' the template includes the marker.
                                    ' check if there is a marker

                                    If Not frjDtReaderPD.IsDBNull(frjDtReaderPD.GetOrdinal("MarkerCode")) Then
                                        ' replace {Marker} with the character
                                        strStrippedText = strStrippedText.Replace("{Marker}", ChrW(frjDtReaderPD("MarkerCode")))
                                        myfont = New Font("viewMAX", myfont.Size)
                                    Else
                                        strStrippedText = strStrippedText.Replace("{Marker}", "")
                                    End If
                                End If

                                If Not frjDtReaderPD.IsDBNull(frjDtReaderPD.GetOrdinal("Direction")) Then
                                    strStrippedText = strStrippedText.Replace("{Direction1}", frjDtReaderPD("Direction"))
                                Else
                                    strStrippedText = strStrippedText.Replace("{Direction1}", "")
                                End If

                                If Not frjDtReaderPD.IsDBNull(frjDtReaderPD.GetOrdinal("Direction_2")) Then
                                    strStrippedText = strStrippedText.Replace("{Direction2}", frjDtReaderPD("Direction_2"))
                                Else
                                    strStrippedText = strStrippedText.Replace("{Direction2}", "")
                                End If

                                If Not frjDtReaderPD.IsDBNull(frjDtReaderPD.GetOrdinal("Direction_3")) Then
                                    strStrippedText = strStrippedText.Replace("{Direction3}", frjDtReaderPD("Direction_3"))
                                Else
                                    strStrippedText = strStrippedText.Replace("{Direction3}", "")
                                End If

                                'Find events within room
                                Dim dscConnection As SqlConnection = New SqlConnection
                                ' Events are read on a second connection because the room reader
                                ' is still open on the first.
                                Dim dscCount As SqlCommand = Nothing
                                Dim dscReader As SqlDataReader = Nothing

                                Try
                                    dscConnection.ConnectionString = strDBConnection
                                    dscConnection.Open()

                                    strSql = "select "
                                    strSql &= "NVInfoBoard.BigDisplayText, NVInfoBoard.BigDisplayText2, NVInfoBoard.BigDisplayText3, "
                                    strSql &= "NVInfoBoard.ID as EventID, NVInfoBoard.EventDtTime_From, NVInfoBoard.EventDtTime_To, "
                                    strSql &= "NVInfoBoard.PublicDatetime_From, NVInfoBoard.PublicDatetime_to, NVInfoBoard.PDIcon "
                                    strSql &= "from NVInfoBoard "
                                    strSql &= "where NVInfoBoard.NVRoomID = " & arrPageRooms(i).ToString & " "
                                    ' Same public-window filter as the event list, but with no
                                    ' ORDER BY; only the first returned row fills the fields, so
                                    ' for a room with several current events the database decides
                                    ' which one is shown.
                                    strSql &= "and ((CONVERT(varchar,PublicDatetime_To,112) >= '" & Format(datReference, "yyyyMMdd") & "') "
                                    strSql &= "and (CONVERT(varchar,PublicDatetime_From,120) <= '" & Format(datReference, "yyyy-MM-dd HH:mm:ss") & "') "
                                    strSql &= "and (CONVERT(varchar,PublicDatetime_To,120) > '" & Format(datReference, "yyyy-MM-dd HH:mm:ss") & "')) "

                                    dscCount = New SqlCommand(strSql, dscConnection)
                                    dscReader = dscCount.ExecuteReader

                                    ' With a current event its fields fill the tokens; without one
                                    ' every event token is removed, so the room cell still shows
                                    ' its name and directions.
                                    If dscReader.Read() Then

                                        ' Times and dates are formatted as in the event writer.
                                        If Not dscReader.IsDBNull(dscReader.GetOrdinal("EventDtTime_From")) Then
                                            strStrippedText = strStrippedText.Replace("{TimeFrom}", CDate(dscReader("EventDtTime_From")).ToString("HH:mm"))
                                        Else
                                            strStrippedText = strStrippedText.Replace("{TimeFrom}", "")
                                        End If

                                        If Not dscReader.IsDBNull(dscReader.GetOrdinal("EventDtTime_To")) Then
                                            strStrippedText = strStrippedText.Replace("{TimeTo}", CDate(dscReader("EventDtTime_To")).ToString("HH:mm"))
                                        Else
                                            strStrippedText = strStrippedText.Replace("{TimeTo}", "")
                                        End If

                                        If Not dscReader.IsDBNull(dscReader.GetOrdinal("EventDtTime_From")) Then
                                            strStrippedText = strStrippedText.Replace("{DateFrom}", CDate(dscReader("EventDtTime_From")).ToShortDateString())
                                        Else
                                            strStrippedText = strStrippedText.Replace("{DateFrom}", "")
                                        End If

                                        If Not dscReader.IsDBNull(dscReader.GetOrdinal("EventDtTime_To")) Then
                                            strStrippedText = strStrippedText.Replace("{DateTo}", CDate(dscReader("EventDtTime_To")).ToShortDateString())
                                        Else
                                            strStrippedText = strStrippedText.Replace("{DateTo}", "")
                                        End If

                                        If Not dscReader.IsDBNull(dscReader.GetOrdinal("BigDisplayText")) Then
                                            strStrippedText = strStrippedText.Replace("{BigDisplayText1}", dscReader("BigDisplayText"))
                                        Else
                                            strStrippedText = strStrippedText.Replace("{BigDisplayText1}", "")
                                        End If

                                        If Not dscReader.IsDBNull(dscReader.GetOrdinal("BigDisplayText2")) Then
                                            strStrippedText = strStrippedText.Replace("{BigDisplayText2}", dscReader("BigDisplayText2"))
                                        Else
                                            strStrippedText = strStrippedText.Replace("{BigDisplayText2}", "")
                                        End If

                                        If Not dscReader.IsDBNull(dscReader.GetOrdinal("BigDisplayText3")) Then
                                            strStrippedText = strStrippedText.Replace("{BigDisplayText3}", dscReader("BigDisplayText3"))
                                        Else
                                            strStrippedText = strStrippedText.Replace("{BigDisplayText3}", "")
                                        End If

                                        ' The logo is fitted to the cell exactly as in the event
                                        ' writer.
                                        If InStr(strStrippedText, "{Logo}", CompareMethod.Text) > 0 Then
                                            ' the template includes the Logo.
                                            ' check if there is a Logo
                                            If Not dscReader.IsDBNull(dscReader.GetOrdinal("PDIcon")) Then

                                                bImageData = dscReader("PDIcon")
                                                Drawing_Bitmap = New Drawing.Bitmap(New System.IO.MemoryStream(bImageData))

                                                objTmpRect = recBox
                                                dblImageAspectRatio = Drawing_Bitmap.Width / recBox.Width
                                                dblAspectRatio = Drawing_Bitmap.Height / recBox.Height
                                                If dblImageAspectRatio > dblAspectRatio Then
                                                    objTmpRect.Y = objTmpRect.Y + (objTmpRect.Height - CInt(Drawing_Bitmap.Height / dblImageAspectRatio)) / 2
                                                    objTmpRect.Height = CInt(Drawing_Bitmap.Height / dblImageAspectRatio)
                                                Else
                                                    objTmpRect.X = objTmpRect.X + (objTmpRect.Width - CInt(Drawing_Bitmap.Width / dblAspectRatio)) / 2
                                                    objTmpRect.Width = CInt(Drawing_Bitmap.Width / dblAspectRatio)
                                                End If

                                                objGraphic.DrawImage(Drawing_Bitmap, objTmpRect)
                                                objTmpRect = Nothing
                                                Drawing_Bitmap.Dispose()
                                                Drawing_Bitmap = Nothing
                                                bImageData = Nothing
                                            End If
                                            strStrippedText = strStrippedText.Replace("{Logo}", "")
                                        End If
                                    Else
                                        ' No events within this room
                                        strStrippedText = strStrippedText.Replace("{TimeFrom}", "")
                                        strStrippedText = strStrippedText.Replace("{TimeTo}", "")
                                        strStrippedText = strStrippedText.Replace("{DateFrom}", "")
                                        strStrippedText = strStrippedText.Replace("{DateTo}", "")
                                        strStrippedText = strStrippedText.Replace("{BigDisplayText1}", "")
                                        strStrippedText = strStrippedText.Replace("{BigDisplayText2}", "")
                                        strStrippedText = strStrippedText.Replace("{BigDisplayText3}", "")
                                        strStrippedText = strStrippedText.Replace("{Logo}", "")
                                    End If

                                    dscReader.Close()
                                    dscCount.Dispose()

                                Catch ex As Exception
                                    Console.WriteLine(ex.ToString())
                                    WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & ex.ToString)
                                Finally
                                    'Close the reader and the database connection
                                    If dscReader IsNot Nothing AndAlso Not dscReader.IsClosed Then
                                        ' The Finally closes whatever is still open, also after an
                                        ' error, and drawing then continues, so a failed event
                                        ' lookup still leaves the room's cell drawn with the
                                        ' tokens replaced so far.
                                        dscReader.Close()
                                    End If
                                    If dscCount IsNot Nothing Then dscCount.Dispose()
                                    If dscConnection IsNot Nothing Then
                                        If dscConnection.State <> ConnectionState.Closed Then
                                            dscConnection.Close()
                                        End If
                                        dscConnection.Dispose()
                                    End If
                                End Try

                                strStrippedText = strStrippedText.Replace("<br>", vbNewLine)

                                If strStrippedText <> "" Then
                                    objGraphic.DrawString(strStrippedText, myfont, bruFGColor, recBox, drawFormat)
                                End If

                                'Handle columns and rows
                                If intColumnCount < intColumnsPerRow Then

                                    'Set X value
                                    If intColumnsWidth > 0 Then
                                        ' Grid stepping matches WriteEventDetails and uses the
                                        ' same shared column and row values.
                                        recBox.X = recBox.X + intColumnsWidth
                                    Else
                                        recBox.X = recBox.X + recBox.Width + 1
                                    End If
                                    intColumnCount += 1
                                Else

                                    'Set Y Value
                                    If intRowsHeight > 0 Then
                                        recBox.Y = recBox.Y + intRowsHeight
                                    Else
                                        recBox.Y = recBox.Y + recBox.Height + 1
                                    End If

                                    'Set X
                                    recBox.X = intXOldPosition

                                    intColumnCount = 1
                                End If
                            End If

                            frjDtReaderPD.Close()
                        End Using
                    End Using
                Next i
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & ex.ToString)
        End Try

        Return objGraphic

    End Function

#End Region

#Region " Write Text Demo-Version "

    ''' <summary>
    ''' Draws the word DEMO twice in a bold 100-point font inside a 600x400 box placed from Rect's
    ''' right and bottom edges: a dark copy one pixel up-left and a light copy one pixel down-right,
    ''' both at alpha 48 of 255. Returns objGraphic, or Nothing after an error.
    ''' </summary>
    Private Shared Function WriteDemoText(ByVal viewMAXModule As String, _
                                          ByVal strDBConnection As String, _
                                          ByVal objGraphic As Graphics, _
                                          ByVal Rect As Rectangle) As System.Drawing.Graphics
        Try
            objGraphic.InterpolationMode = InterpolationMode.HighQualityBicubic
            objGraphic.SmoothingMode = SmoothingMode.AntiAlias
            objGraphic.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

            Dim hBox As Integer = 400
            Dim wBox As Integer = 600
            Dim xBox As Integer
            Dim yBox As Integer

            Dim formatDrawString As New Drawing.StringFormat()
            formatDrawString.Alignment = Drawing.StringAlignment.Center
            formatDrawString.LineAlignment = Drawing.StringAlignment.Center
            Dim myFont As New Drawing.Font("Tahoma", 100.0, Drawing.FontStyle.Bold)

            ' For a 1920x1080 rectangle at the origin, Y = Int(680/2) - 1 = 339 and X =
            ' Int(1320/2) - 1 = 659.
            yBox = Int((Rect.Bottom - hBox) / 2) - 1
            xBox = Int((Rect.Right - wBox) / 2) - 1
            Dim solidBrush1 As Drawing.SolidBrush = New Drawing.SolidBrush(Drawing.Color.FromArgb(48, 0, 0, 0))
            Dim myRect1 As New Drawing.RectangleF(xBox, yBox, wBox, hBox)
            objGraphic.DrawString("DEMO", myFont, solidBrush1, myRect1, formatDrawString)

            ' The light copy lands at 341 and 661, two pixels right and down of the dark one, and
            ' both are drawn after all template content.
            yBox = Int((Rect.Bottom - hBox) / 2) + 1
            xBox = Int((Rect.Right - wBox) / 2) + 1
            Dim solidBrush2 As Drawing.SolidBrush = New Drawing.SolidBrush(Drawing.Color.FromArgb(48, 255, 255, 255))
            Dim myRect2 As New Drawing.RectangleF(xBox, yBox, wBox, hBox)
            objGraphic.DrawString("DEMO", myFont, solidBrush2, myRect2, formatDrawString)

            Return objGraphic

        Catch ex As Exception
            WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & ex.ToString)
            Return Nothing
        End Try

    End Function

#End Region

#Region " WRITE IMAGES TO DB AND Add TO FTP UPLOAD "

    ''' <summary>
    ''' Encodes the bitmap as JPEG at quality 95, inserts it into NVImages for the shared terminal
    ''' with type vmPublicScreen and the given name, and returns the new row ID, or -1 if encoding
    ''' or the insert failed.
    ''' </summary>
    Private Shared Function AddSingleImage(ByVal viewMAXModule As String, _
                                           ByVal strDBConnection As String, _
                                           ByVal TmpBitmap As Bitmap, _
                                           ByVal strImageName As String) As Integer

        Dim bBuffer() As Byte
        Dim objMStream As New System.IO.MemoryStream()
        Dim strSql As String = ""
        Dim intImageID As Integer = -1

        Try
            Using cnnDefaultImage As New SqlConnection(strDBConnection)

                cnnDefaultImage.Open()

                Dim myEncoderParameters As New EncoderParameters(1)
                ' Quality is on the encoder's 0 to 100 scale.
                Dim myEncoderParameter2 As New EncoderParameter(Encoder.Quality, 95L)
                myEncoderParameters.Param(0) = myEncoderParameter2
                Dim jgpEncoder As ImageCodecInfo = GetEncoderInfo("image/jpeg")

                ' The page is stored as JPEG whatever format the background pictures had, so
                ' transparency is not kept.
                TmpBitmap.Save(objMStream, jgpEncoder, myEncoderParameters)

                bBuffer = objMStream.ToArray()
                objMStream.Close()

                strSql = "insert "
                strSql &= "into NVImages "
                strSql &= "(NVTerminalID, Type, Image, Name) "
                strSql &= "values "
                strSql &= "(@NVTerminalID, @Type, @Image, @Name); "
                ' The select in the same batch returns the new ID through @@IDENTITY, which
                ' ExecuteScalar hands back.
                strSql &= "select ID from NVImages where ID = @@IDENTITY "

                Using cmdDefaultImage As New SqlCommand(strSql, cnnDefaultImage)
                    With cmdDefaultImage
                        .Parameters.Add(New SqlParameter("@NVTerminalID", SqlDbType.BigInt)).Value = intTerminalID
                        ' The type is always vmPublicScreen here, whichever upload type the caller
                        ' then uses.
                        .Parameters.Add(New SqlParameter("@Type", SqlDbType.Int)).Value = ImageType.vmPublicScreen
                        .Parameters.Add(New SqlParameter("@Image", SqlDbType.Image)).Value = bBuffer
                        .Parameters.Add(New SqlParameter("@Name", SqlDbType.NVarChar)).Value = strImageName
                    End With

                    intImageID = cmdDefaultImage.ExecuteScalar()
                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & ex.ToString)
        End Try

        Return intImageID

    End Function

    ''' <summary>
    ''' Queues one stored image for upload: a new NVFTPUpload row with datReference as start time,
    ''' the shared terminal ID, the given type and image ID, the LED values and the shared parameter
    ''' XML, with the image name as the note.
    ''' </summary>
    Private Shared Sub AddSingleScreenToFTPuploader(ByVal viewMAXModule As String, _
                                                    ByVal strDBConnection As String, _
                                                    ByVal intImageID As Integer, _
                                                    ByVal strImageName As String, _
                                                    ByVal datReference As Date, _
                                                    ByVal StatusLEDColor As Long, _
                                                    ByVal StatusLEDLevel As Integer, _
                                                    ByVal intImageType As Integer)

        Dim strSql As String = ""

        Try
            Using frjConnFTP As New SqlConnection(strDBConnection)
                frjConnFTP.Open()

                strSql = "insert "
                strSql &= "NVFTPUpload ("
                strSql &= "DateTime_From, NVTerminalID, Type, "
                strSql &= "NVImageID, Status, ParameterXML, StatusLEDColor, StatusLEDLevel, "
                strSql &= "Note, Counter) "
                strSql &= "values ("
                strSql &= "@DateTime_From, @NVTerminalID, @Type, "
                strSql &= "@NVImageID, @Status, @ParameterXML, @StatusLEDColor, @StatusLEDLevel,  "
                strSql &= "@Note, @Counter) "

                Using frjCommFTP As New SqlCommand(strSql, frjConnFTP)
                    With frjCommFTP
                        .Parameters.Add(New SqlParameter("@DateTime_From", SqlDbType.DateTime, 8)).Value = datReference
                        .Parameters.Add(New SqlParameter("@NVTerminalID", SqlDbType.Int)).Value = intTerminalID
                        .Parameters.Add(New SqlParameter("@Type", SqlDbType.Int)).Value = intImageType
                        ' Every new job starts with Status N and Counter 0.
                        .Parameters.Add(New SqlParameter("@Status", SqlDbType.Char)).Value = "N"
                        .Parameters.Add(New SqlParameter("@Note", SqlDbType.VarChar, 100)).Value = strImageName
                        .Parameters.Add(New SqlParameter("@Counter", SqlDbType.Int)).Value = 0

                        .Parameters.Add(New SqlParameter("@NVImageID", SqlDbType.Int)).Value = intImageID
                        .Parameters.Add(New SqlParameter("@StatusLEDColor", SqlDbType.Int)).Value = StatusLEDColor
                        .Parameters.Add(New SqlParameter("@StatusLEDLevel", SqlDbType.Int)).Value = StatusLEDLevel
                        ' Reads the shared XML, so the caller must build it before this call.
                        .Parameters.Add(New SqlParameter("@ParameterXML", SqlDbType.VarChar)).Value = strParameterXML
                    End With

                    frjCommFTP.ExecuteNonQuery()
                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Creates an NVSequences row of type vmPublicMultiScreen for the shared terminal, carrying the
    ''' blending type and time as BlendingType and Interval, and returns its ID or -1 after a
    ''' failure. ImageCount is filled later by UpdateSequence.
    ''' </summary>
    Private Shared Function AddSequence(ByVal viewMAXModule As String, _
                                        ByVal strDBConnection As String, _
                                        ByVal strSequenceName As String) As Integer

        Dim strSql As String = ""
        Dim intSequenceID As Integer = 0
        Dim intReturnCode As Integer = -1
        Dim strReturnText As String

        strReturnText = ""

        Try
            Using cnnSequences As New SqlConnection(strDBConnection)

                cnnSequences.Open()

                strSql = "insert "
                strSql &= "into NVSequences "
                strSql &= "(NVTerminalID, Type, Name, BlendingType, Interval) "
                strSql &= "values "
                strSql &= "(@NVTerminalID, @Type, @Name, @BlendingType, @Interval); "
                strSql &= "select ID from NVSequences where ID = @@IDENTITY "

                Using cmdSequences As New SqlCommand(strSql, cnnSequences)
                    With cmdSequences

                        .Parameters.Add(New SqlParameter("@NVTerminalID", SqlDbType.BigInt)).Value = intTerminalID
                        .Parameters.Add(New SqlParameter("@Type", SqlDbType.Int)).Value = ImageType.vmPublicMultiScreen
                        .Parameters.Add(New SqlParameter("@Name", SqlDbType.NVarChar)).Value = strSequenceName
                        .Parameters.Add(New SqlParameter("@BlendingType", SqlDbType.Int)).Value = intBlendingType
                        .Parameters.Add(New SqlParameter("@Interval", SqlDbType.Int)).Value = intBlendingTime
                    End With

                    ' ExecuteScalar returns the new ID from the identity select in the same batch.
                    intReturnCode = cmdSequences.ExecuteScalar()
                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & ex.ToString)
        End Try

        Return intReturnCode

    End Function

    ''' <summary>
    ''' Stores the shared intPageCount as the sequence's ImageCount; GetTemplate calls it after the
    ''' last page, when the count is final.
    ''' </summary>
    Private Shared Sub UpdateSequence(ByVal viewMAXModule As String, _
                                      ByVal strDBConnection As String, _
                                      ByVal intSequenceID As Integer)
        Dim strSql As String = ""

        Try
            Using cnnSequences As New SqlConnection(strDBConnection)

                cnnSequences.Open()

                strSql = "update "
                strSql &= "NVSequences set "
                ' The start image is not included: three pages plus a start image store 3.
                strSql &= "ImageCount = " & intPageCount & " "
                strSql &= "where ID = " & intSequenceID & " "

                Using cmdSequences As New SqlCommand(strSql, cnnSequences)
                    cmdSequences.ExecuteNonQuery()
                    cnnSequences.Close()
                End Using
            End Using

        Catch ex As Exception
            WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Encodes the bitmap as JPEG at quality 95 and inserts it into NVImages as part of sequence
    ''' intSequenceID with type vmPublicMultiScreen and SequenceOrder intOrder; returns the new ID
    ''' or -1. GetStartTemplate uses order 1 and GetTemplate numbers the pages after it.
    ''' </summary>
    Private Shared Function AddMultiImage(ByVal viewMAXModule As String, _
                                          ByVal strDBConnection As String, _
                                          ByVal intSequenceID As Integer, _
                                          ByVal TmpBitmap As Bitmap, _
                                          ByVal strImageName As String, _
                                          ByVal intOrder As Integer) As Integer

        Dim bBuffer() As Byte
        Dim objMStream As New System.IO.MemoryStream()
        Dim strSql As String = ""
        Dim intImageID As Integer = -1

        Try
            Using cnnDefaultImage As New SqlConnection(strDBConnection)
                cnnDefaultImage.Open()

                Dim myEncoderParameters As New EncoderParameters(1)
                Dim myEncoderParameter2 As New EncoderParameter(Encoder.Quality, 95L)
                myEncoderParameters.Param(0) = myEncoderParameter2
                Dim jgpEncoder As ImageCodecInfo = GetEncoderInfo("image/jpeg")

                TmpBitmap.Save(objMStream, jgpEncoder, myEncoderParameters)

                bBuffer = objMStream.ToArray()
                objMStream.Close()

                strSql = "insert "
                strSql &= "into NVImages "
                strSql &= "(NVTerminalID, NVSequenceID, Type, Image, Name, SequenceOrder) "
                strSql &= "values "
                strSql &= "(@NVTerminalID, @NVSequenceID, @Type, @Image, @Name, @SequenceOrder); "
                strSql &= "select ID from NVImages where ID = @@IDENTITY "

                Using cmdDefaultImage As New SqlCommand(strSql, cnnDefaultImage)
                    With cmdDefaultImage
                        .Parameters.Add(New SqlParameter("@NVTerminalID", SqlDbType.BigInt)).Value = intTerminalID
                        ' The sequence ID links every page image and the start image to one
                        ' NVSequences row.
                        .Parameters.Add(New SqlParameter("@NVSequenceID", SqlDbType.BigInt)).Value = intSequenceID
                        .Parameters.Add(New SqlParameter("@Type", SqlDbType.Int)).Value = ImageType.vmPublicMultiScreen
                        .Parameters.Add(New SqlParameter("@Image", SqlDbType.Image)).Value = bBuffer
                        .Parameters.Add(New SqlParameter("@Name", SqlDbType.NVarChar)).Value = strImageName
                        .Parameters.Add(New SqlParameter("@SequenceOrder", SqlDbType.BigInt)).Value = intOrder
                    End With

                    intImageID = cmdDefaultImage.ExecuteScalar()
                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & ex.ToString)
        End Try

        Return intImageID

    End Function

    ''' <summary>
    ''' Queues a whole sequence as one NVFTPUpload row of type vmPublicMultiScreen, with the shared
    ''' parameter XML and no image ID; GetTemplate calls it once, after the last page.
    ''' </summary>
    Private Shared Sub AddMultiScreenToFTPuploader(ByVal viewMAXModule As String, _
                                                   ByVal strDBConnection As String, _
                                                   ByVal intSequenceID As Integer, _
                                                   ByVal strImageName As String, _
                                                   ByVal datReference As Date)

        Dim strSql As String = ""

        Try
            Using frjConnFTP As New SqlConnection(strDBConnection)
                frjConnFTP.Open()

                strSql = "insert "
                strSql &= "NVFTPUpload ("
                strSql &= "DateTime_From, NVTerminalID, Type, "
                strSql &= "NVSequenceID, Status, ParameterXML, "
                strSql &= "Note, Counter) "
                strSql &= "values ("
                strSql &= "@DateTime_From, @NVTerminalID, @Type, "
                strSql &= "@NVSequenceID, @Status, @ParameterXML, "
                strSql &= "@Note, @Counter) "

                Using frjCommFTP As New SqlCommand(strSql, frjConnFTP)
                    With frjCommFTP
                        .Parameters.Add(New SqlParameter("@DateTime_From", SqlDbType.DateTime, 8)).Value = datReference
                        .Parameters.Add(New SqlParameter("@NVTerminalID", SqlDbType.Int)).Value = intTerminalID
                        .Parameters.Add(New SqlParameter("@Type", SqlDbType.Int)).Value = ImageType.vmPublicMultiScreen
                        .Parameters.Add(New SqlParameter("@Status", SqlDbType.Char)).Value = "N"
                        .Parameters.Add(New SqlParameter("@Note", SqlDbType.VarChar)).Value = strImageName
                        .Parameters.Add(New SqlParameter("@Counter", SqlDbType.Int)).Value = 0

                        .Parameters.Add(New SqlParameter("@NVSequenceID", SqlDbType.Int)).Value = intSequenceID
                        .Parameters.Add(New SqlParameter("@ParameterXML", SqlDbType.VarChar)).Value = strParameterXML
                    End With

                    frjCommFTP.ExecuteNonQuery()
                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the terminal's Protocol column, or -1 when no row matches or the read fails;
    ''' AddMovieToDB compares the result with protocol values.
    ''' </summary>
    Private Shared Function GetTerminalProtocol(ByVal viewMAXModule As String, _
                                                ByVal strDBConnection As String, _
                                                ByVal intTerminalID As Integer) As Integer
        Dim intRet As Integer = -1

        Try
            Dim strSql As String

            Using frjConnPD As New SqlConnection(strDBConnection)

                frjConnPD.Open()

                strSql = "select Protocol  "
                strSql &= "from NVTerminal "
                strSql &= "where ID = " & intTerminalID.ToString & " "

                Using frjCommPD As New SqlCommand(strSql, frjConnPD)
                    Using frjDtReaderPD As SqlDataReader = frjCommPD.ExecuteReader()
                        If frjDtReaderPD.Read() Then
                            ' The value goes through ToString and back to Integer; a null Protocol
                            ' gives an empty string whose conversion throws, so -1 is returned and
                            ' the error is shown in a message box.
                            intRet = frjDtReaderPD("Protocol").ToString
                        End If
                    End Using
                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            MsgBox(ex.Message, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "General Error")
        End Try

        Return intRet

    End Function

    ''' <summary>
    ''' Queues a movie for the terminal: refreshes the shared player type, inserts an NVMovies row
    ''' with the location as name and URL and the text box's position and size, builds a parameter
    ''' XML that depends on the terminal protocol, and inserts an NVFTPUpload row of type vmMovieSys
    ''' pointing at the movie. An empty location with zero size is how the renderers ask to stop the
    ''' movie. Loop and sound are always on and the buffer is 4096.
    ''' </summary>
    Private Shared Sub AddMovieToDB(ByVal viewMAXModule As String, _
                                    ByVal strDBConnection As String, _
                                    ByVal intTerminalID As Integer, _
                                    ByVal datReference As Date, _
                                    ByVal strMovieLocation As String, _
                                    ByVal intMovieHeight As Integer, _
                                    ByVal intMovieWidth As Integer, _
                                    ByVal intPositionX As Integer, _
                                    ByVal intPositionY As Integer)

        Dim bolLocal As Boolean = True
        Dim bolLoop As Boolean = True
        Dim bolSound As Boolean = True
        Dim strSQL As String = ""
        Dim intRotate As Integer
        Dim intNVMovieID As Integer = -1
        Dim intNVImageID As Integer = -1
        Dim intPlayerType As Integer = -1
        Dim intBuffer As Integer = 4096
        Dim bytRecurrence As Integer = 0
        Dim intRecurr_Parameter_1 As Integer
        Dim intRecurr_Parameter_2 As Integer
        ' A local that shadows the shared strParameterXML, so movie uploads never change the XML
        ' used for image uploads; it stays empty for protocols no Case matches.
        Dim strParameterXML As String = ""

        Try
            Using frjConnPD As New SqlConnection(strDBConnection)

                frjConnPD.Open()

                'Publish Movie in Terminal Header
                GetTerminalDetails(viewMAXModule, strDBConnection, intTerminalID)
                ' GetTerminalDetails has just refreshed the shared intPlayerType, which is copied
                ' into this local of the same name.
                intPlayerType = PublicDisplay.intPlayerType

                'Publish Movie in Terminal Body
                strSQL = "insert "
                strSQL &= "into NVMovies "
                strSQL &= "(Name, PhysicalPath, Local, URL, Rotate, X, Y, Width, Height, PlayerType, Loop, Sound, Buffer) "
                strSQL &= "values "
                ' The identity select returns the new movie ID used by the upload row.
                strSQL &= "(@Name, @PhysicalPath, @Local, @URL, @Rotate, @X, @Y, @Width, @Height, @PlayerType, @Loop, @Sound, @Buffer) "
                strSQL &= "select ID from NVMovies where ID = @@IDENTITY"

                Using cmdAddMovie As New SqlCommand(strSQL, frjConnPD)
                    With cmdAddMovie
                        ' The location string is stored both as Name and as URL, with an empty
                        ' PhysicalPath and Local False.
                        .Parameters.Add(New SqlParameter("@Name", SqlDbType.VarChar)).Value = strMovieLocation
                        .Parameters.Add(New SqlParameter("@PhysicalPath", SqlDbType.VarChar)).Value = ""
                        .Parameters.Add(New SqlParameter("@Local", SqlDbType.Bit)).Value = False
                        .Parameters.Add(New SqlParameter("@URL", SqlDbType.VarChar)).Value = strMovieLocation
                        .Parameters.Add(New SqlParameter("@Rotate", SqlDbType.Int)).Value = intRotate
                        .Parameters.Add(New SqlParameter("@X", SqlDbType.Int)).Value = intPositionX
                        .Parameters.Add(New SqlParameter("@Y", SqlDbType.Int)).Value = intPositionY
                        .Parameters.Add(New SqlParameter("@Width", SqlDbType.Int)).Value = intMovieWidth
                        .Parameters.Add(New SqlParameter("@Height", SqlDbType.Int)).Value = intMovieHeight
                        .Parameters.Add(New SqlParameter("@PlayerType", SqlDbType.Int)).Value = intPlayerType
                        .Parameters.Add(New SqlParameter("@Loop", SqlDbType.Bit)).Value = True
                        .Parameters.Add(New SqlParameter("@Sound", SqlDbType.Bit)).Value = True
                        .Parameters.Add(New SqlParameter("@Buffer", SqlDbType.Int)).Value = intBuffer
                    End With

                    intNVMovieID = cmdAddMovie.ExecuteScalar()
                End Using

                'Add Movie to FTP Uploader
                'Set FTP Parameter File
                Select Case GetTerminalProtocol(viewMAXModule, strDBConnection, intTerminalID)
                    ' vmFTP gets the FTP parameter file and the SMIL case matches the
                    ' belvaRaScreen.eProtocol values vmSMILre and vmSMILad; -1 from a failed
                    ' lookup, or any other protocol, leaves the XML empty.
                    Case talvaTix.PublicDisplay.eProtocol.vmFTP
                        Dim objHTMLParameterFile As New xmlMovie.FTPParameterFile(bolLoop, intRecurr_Parameter_1, intRecurr_Parameter_2, _
                                                                                  intPositionX, intPositionY, intRotate, _
                                                                                  intMovieWidth, intMovieHeight, intBuffer, _
                                                                                  bolSound, bytRecurrence, strMovieLocation)
                        strParameterXML = objHTMLParameterFile.Create
                    Case talvaTix.belvaRaScreen.eProtocol.vmSMILre, _
                                talvaTix.belvaRaScreen.eProtocol.vmSMILad
                        Dim objSmilParameterFile As New xmlMovie.SMILParameterFile(bolLoop, intRecurr_Parameter_1, intRecurr_Parameter_2, _
                                                                                   intPositionX, intPositionY, _
                                                                                   intMovieWidth, intMovieHeight, strMovieLocation)
                        strParameterXML = objSmilParameterFile.Create
                End Select

                strSQL = "insert "
                strSQL &= "into NVFTPUpload "
                strSQL &= "(DateTime_From, NVTerminalID, NVInfoBoardID, NVMovieID, "
                strSQL &= "Type, Status, Note, Counter, RecurrentDay, ParameterXML) "
                strSQL &= "values "
                strSQL &= "(@DateTime_From, @NVTerminalID, @NVInfoBoardID, @NVMovieID, "
                strSQL &= "@Type, @Status, @Note, @Counter, @RecurrentDay, @ParameterXML); "
                strSQL &= "select ID from NVFTPUpload where ID = @@IDENTITY "

                Using cmdAddMovie As New SqlCommand(strSQL, frjConnPD)
                    With cmdAddMovie
                        .Parameters.Add(New SqlParameter("@DateTime_From", SqlDbType.DateTime, 8)).Value = datReference
                        .Parameters.Add(New SqlParameter("@NVTerminalID", SqlDbType.Int)).Value = intTerminalID
                        ' Template-text movies are stored with NVInfoBoardID -1, so the second
                        ' delete in DeleteOldMovies, which needs a positive ID, leaves these
                        ' upload rows.
                        .Parameters.Add(New SqlParameter("@NVInfoBoardID", SqlDbType.Int)).Value = -1
                        .Parameters.Add(New SqlParameter("@NVMovieID", SqlDbType.Int)).Value = intNVMovieID

                        ' vmMovieSys is the type DeleteOldMovies filters on.
                        .Parameters.Add(New SqlParameter("@Type", SqlDbType.Int)).Value = ImageType.vmMovieSys
                        .Parameters.Add(New SqlParameter("@Status", SqlDbType.Char)).Value = "N"
                        ' The note joins terminal ID and location, for example "ID:7 - Movie
                        ' clip".
                        .Parameters.Add(New SqlParameter("@Note", SqlDbType.NVarChar)).Value = "ID:" & intTerminalID & " - Movie " & strMovieLocation
                        .Parameters.Add(New SqlParameter("@Counter", SqlDbType.Int)).Value = 0
                        .Parameters.Add(New SqlParameter("@RecurrentDay", SqlDbType.VarChar)).Value = ""
                        .Parameters.Add(New SqlParameter("@ParameterXML", SqlDbType.VarChar)).Value = strParameterXML
                    End With

                    intNVImageID = cmdAddMovie.ExecuteScalar()
                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & ex.ToString)
        End Try

    End Sub

#End Region

#Region " DELETE FTPUpload records"

    ''' <summary>
    ''' Removes this terminal's earlier public-display output: NVImages rows, NVSequences rows and
    ''' NVFTPUpload rows whose type is vmPublicScreen, vmPublicMultiScreen or vmAdPanels. Movie
    ''' uploads, typed vmMovieSys, are left for DeleteOldMovies.
    ''' </summary>
    Public Shared Sub DeleteOldFTPjobs(ByVal viewMAXModule As String, _
                                       ByVal strDBConnection As String, _
                                       ByVal intTerminalID As Integer)

        Dim intReturnCode As Integer = 0
        Dim strSql As String = ""

        Try
            Using cnnFTPUpload As New SqlConnection(strDBConnection)

                cnnFTPUpload.Open()

                ' Image rows go first, then sequence rows, then the upload jobs that pointed at
                ' them.
                strSql = "delete "
                strSql &= "from NVImages "

                strSql &= "where (Type = " & ImageType.vmPublicScreen & " "
                strSql &= "or Type = " & ImageType.vmPublicMultiScreen & " "
                strSql &= "or Type = " & ImageType.vmAdPanels & ") "

                strSql &= "and NVTerminalID = " & intTerminalID & " "

                Using cmdConnection As New SqlCommand(strSql, cnnFTPUpload)
                    intReturnCode = cmdConnection.ExecuteNonQuery()
                End Using

                ' The delete-with-from form here acts like a plain delete with the same filter.
                strSql = "delete NVSequences "
                strSql &= "from NVSequences "

                strSql &= "where (Type = " & ImageType.vmPublicScreen & " "
                strSql &= "or Type = " & ImageType.vmPublicMultiScreen & " "
                strSql &= "or Type = " & ImageType.vmAdPanels & ") "

                strSql &= "and NVTerminalID = " & intTerminalID & " "

                Using frjCommFTP As New SqlCommand(strSql, cnnFTPUpload)
                    intReturnCode = frjCommFTP.ExecuteNonQuery()
                End Using

                strSql = "delete "
                strSql &= "from NVFTPUpload "

                strSql &= "where (Type = " & ImageType.vmPublicScreen & " "
                strSql &= "or Type = " & ImageType.vmPublicMultiScreen & " "
                strSql &= "or Type = " & ImageType.vmAdPanels & ") "

                strSql &= "and NVTerminalID = " & intTerminalID & " "

                Using frjCommFTP As New SqlCommand(strSql, cnnFTPUpload)
                    intReturnCode = frjCommFTP.ExecuteNonQuery()
                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Removes this terminal's movie output: first every NVMovies row referenced by one of its
    ''' vmMovieSys upload rows, then those upload rows whose NVInfoBoardID is positive.
    ''' </summary>
    Public Shared Sub DeleteOldMovies(ByVal viewMAXModule As String, _
                                      ByVal strDBConnection As String, _
                                      ByVal intTerminalID As Integer)

        Dim intReturnCode As Integer = 0
        Dim strSql As String = ""

        Try
            Using cnnMovies As New SqlConnection(strDBConnection)

                cnnMovies.Open()

                ' The join reaches movies through the upload rows, so it has to run before the
                ' second delete removes them.
                strSql = "delete Movie "
                strSql &= "from NVMovies as Movie "
                strSql &= "inner join NVFTPUpload "
                strSql &= "on Movie.ID = NVFTPUpload.NVMovieID "
                strSql &= "where NVTerminalID = " & intTerminalID & " "
                strSql &= "and Type = " & ImageType.vmMovieSys & " "

                Using cmdConnection As New SqlCommand(strSql, cnnMovies)
                    intReturnCode = cmdConnection.ExecuteNonQuery()
                End Using

                strSql = "delete "
                strSql &= "from NVFTPUpload "
                strSql &= "where NVTerminalID = " & intTerminalID & " "
                strSql &= "and Type = " & ImageType.vmMovieSys & " "
                strSql &= "and NVInfoBoardID > 0 "

                Using cmdConnection As New SqlCommand(strSql, cnnMovies)
                    intReturnCode = cmdConnection.ExecuteNonQuery()
                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & ex.ToString)
        End Try

    End Sub

#End Region

#Region " GET INFOTEXT "
    ''' <summary>
    ''' Loads the five info texts of the earliest schedule entry that is published, allowed and
    ''' active at datReference for this terminal into strInfoText(1) to strInfoText(5). Returns True
    ''' when such an entry exists.
    ''' </summary>
    Private Shared Function GetInfoText(ByVal viewMAXModule As String, _
                                        ByVal strDBConnection As String, _
                                        ByVal datReference As Date, _
                                        ByVal intTerminalID As Integer) As Boolean

        Dim strSql As String = ""
        Dim bolInfoText As Boolean = False

        ' ReDim without Preserve clears all six slots to Nothing, so a run without a schedule
        ' keeps no text from the previous one.
        ReDim strInfoText(5)

        Try
            Using frjConnPD As New SqlConnection(strDBConnection)
                frjConnPD.Open()

                strSql = "select "
                strSql &= "InfoText1, InfoText2, InfoText3, InfoText4, InfoText5, Published "
                strSql &= "from NVInfoText, NVInfoTextSchedule, NVTerminal "
                strSql &= "where NVInfoTextSchedule.NVTerminalID = NVTerminal.ID "
                strSql &= "and NVInfoTextSchedule.NVInfoTextID = NVInfoText.ID "
                strSql &= "and NVInfoTextSchedule.NVTerminalID = " & intTerminalID & " "
                ' Active means Datetime_From at or before datReference and Datetime_To after it,
                ' compared as style-120 text as in the event query.
                strSql &= "and (CONVERT(varchar,Datetime_From,120) <= '" & Format(datReference, "yyyy-MM-dd HH:mm:ss") & "') "
                strSql &= "and (CONVERT(varchar,Datetime_To,120) > '" & Format(datReference, "yyyy-MM-dd HH:mm:ss") & "') "
                strSql &= "and Published = 1 "
                strSql &= "and AllowInfoText = 1 "
                ' Ordering by start time makes the earliest active entry win when several overlap.
                strSql &= "order by DateTime_From "

                Using frjCommPD As New SqlCommand(strSql, frjConnPD)
                    Using frjDtReaderPD As SqlDataReader = frjCommPD.ExecuteReader()
                        If frjDtReaderPD.Read() Then
                            bolInfoText = True
                            ' DBNull.ToString gives an empty string, so a null text removes its
                            ' token just like a missing schedule.
                            strInfoText(1) = (frjDtReaderPD("InfoText1").ToString)
                            strInfoText(2) = (frjDtReaderPD("InfoText2").ToString)
                            strInfoText(3) = (frjDtReaderPD("InfoText3").ToString)
                            strInfoText(4) = (frjDtReaderPD("InfoText4").ToString)
                            strInfoText(5) = (frjDtReaderPD("InfoText5").ToString)
                        End If
                        frjDtReaderPD.Close()
                    End Using
                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & ex.ToString)
        End Try

        If Not bolInfoText Then Return False

        Return True

    End Function

#End Region

    ''' <summary>
    ''' Reads the terminal's horizontal and vertical resolution and player type into shared fields;
    ''' AddMovieToDB calls it for the player type. Without a row the fields keep their previous
    ''' values.
    ''' </summary>
    Private Shared Sub GetTerminalDetails(ByVal viewMAXModule As String, _
                                          ByVal strDBConnection As String, _
                                          ByVal intTerminalID As Integer)
        Dim strSql As String = ""

        Try
            Using frjConnPD As New SqlConnection(strDBConnection)

                frjConnPD.Open()

                strSql = "select "
                strSql &= "Res_Horizontal, Res_Vertical, PlayerType "
                strSql &= "from NVTerminal "
                strSql &= "where ID = " & intTerminalID & " "

                Using frjCommPD As New SqlCommand(strSql, frjConnPD)
                    Using frjDtReaderPD As SqlDataReader = frjCommPD.ExecuteReader()

                        If frjDtReaderPD.Read() Then
                            'Determine Resolution
                            intResolutionX = frjDtReaderPD("Res_Horizontal")
                            intResolutionY = frjDtReaderPD("Res_Vertical")
                            intPlayerType = frjDtReaderPD("PlayerType")
                        End If

                        frjDtReaderPD.Close()
                    End Using
                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & ex.ToString)
        End Try

    End Sub

End Class
