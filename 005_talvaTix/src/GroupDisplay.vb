' Renders the public event display of one terminal into JPEG screens, stores them in NVImages and
' queues them in NVFTPUpload. CreateGroupDisplay drives one pass. It reads the blending settings,
' GetTemplate loads layout values into shared fields, GetAllGroups and GetRooms4Group collect the
' current events per group into belvaRaGroupItems, and GetInfoText loads five info texts. Then
' GetDefaultTemplate or GetTemplateDetails paints the background, the template pictures, the text
' and an optional demo overlay, rotates the bitmap and passes it to the insert methods. All state
' is held in Shared fields, so each step relies on the fields that earlier steps of the same pass
' set.
Imports System.Data.SqlClient
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.IO
Imports talvaTix.viewMAXGroups

''' <summary>
''' All members are Shared, so the class holds one set of rendering state for the whole process.
''' Each method catches its own exceptions, writes them to the console and to viewMAXLog, and
''' returns, so a failing step does not stop the pass. Later steps then work with whatever values
''' the shared fields still hold, which can include values left from a previous pass.
''' </summary>
Public Class GroupDisplay

    Private Shared bolStandAlone As Boolean = False
    ''' <summary>
    ''' Comes from the senddef column of the terminal's template. When it is True and no items were
    ''' collected, the pass draws the default screen instead of the paged listing.
    ''' </summary>
    Private Shared bolSendDefaultScreen As Boolean
    Private Shared bolGroupAllowSplit As Boolean
    ''' <summary>
    ''' The terminal being rendered. CreateGroupDisplay sets it once per pass. The insert methods,
    ''' GetDefaultTemplate and GetTemplateDetails read it directly because they take no terminal
    ''' parameter.
    ''' </summary>
    Private Shared intTerminalID As Integer
    Private Shared intClusterID As Integer
    ''' <summary>
    ''' The NVTemplate ID of the terminal's room, filled by GetTemplate and passed on to
    ''' GetTemplateDetails. When GetTemplate finds no row, the field keeps its value from the
    ''' previous pass.
    ''' </summary>
    Private Shared intTemplateID As Integer
    ''' <summary>
    ''' The template of a start screen placed before the pages of a sequence; zero means there is
    ''' none. Together with a page count of one, a zero here selects the single-image path in
    ''' GetTemplateDetails.
    ''' </summary>
    Private Shared intStartTemplateID As Integer
    ''' <summary>
    ''' The number of start screens actually stored, either 0 or 1, as returned by GetStartTemplate
    ''' on the first page. It is added to each page's SequenceOrder so that the pages come after the
    ''' start screen.
    ''' </summary>
    Private Shared intAddStartTemplate As Integer
    ''' <summary>
    ''' Rotation code applied after drawing. 1 turns the bitmap by 90 degrees, 2 by 180 and 3 by
    ''' 270; any other value leaves it unrotated.
    ''' </summary>
    Private Shared intRotate As Integer
    ''' <summary>
    ''' Items per page. GetTemplateDetails turns a zero from the database into 999 and writes that
    ''' back here, so WriteEventDetails pages with the same size that the page count was based on.
    ''' </summary>
    Private Shared intMaxRows As Integer
    ''' <summary>
    ''' Vertical step between rows of the same group in WriteEventDetails. Zero means the step is
    ''' the text box height plus one pixel.
    ''' </summary>
    Private Shared intRowsHeight As Integer
    ''' <summary>
    ''' Counts the items added to belvaRaGroupItems during the current pass. GetDefaultTemplateText
    ''' and GetTemplatePic declare a local of the same name, which hides this field inside them.
    ''' </summary>
    Private Shared intRowCount As Integer
    ''' <summary>
    ''' Extra vertical offset applied in WriteEventDetails when the row list moves from one group to
    ''' the next.
    ''' </summary>
    Private Shared intGroupSectionHeight As Integer
    Private Shared intGroupSpacing As Integer
    Private Shared intGroupMaxRows As Integer
    Private Shared intYPosition As Integer
    Private Shared intOldYPosition As Integer
    Private Shared intItemCount As Integer
    ''' <summary>
    ''' The number of listing pages, set in GetTemplateDetails. GetTemplateText reads it for
    ''' {$LastPage} and {$Sequence}, and UpdateSequence stores it as ImageCount.
    ''' </summary>
    Private Shared intPageCount As Integer
    ''' <summary>
    ''' The transition type and the time read per terminal. Both go into the XML parameter of every
    ''' upload job, and into the BlendingType and Interval columns of each new NVSequences row.
    ''' </summary>
    Private Shared intBlendingType As Integer
    Private Shared intBlendingTime As Integer
    ''' <summary>
    ''' Entries 1 to 5 hold the texts that replace {$InfoText1} to {$InfoText5}; entry 0 is never
    ''' filled. GetInfoText reallocates the array on every pass.
    ''' </summary>
    Private Shared strInfoText(5) As String
    Private Shared strTerminalName As String
    ''' <summary>
    ''' The result of xmlParameter.Create for the current blending values. It is built in
    ''' GetTemplate or GetDefaultTemplate and stored with each upload job.
    ''' </summary>
    Private Shared strParameterXML As String
    Private Shared arrItems As ArrayList
    Private Shared arrMultiScreen As ArrayList

    ''' <summary>
    ''' Holds the items of the current pass in insertion order: groups in GroupOrder, and within a
    ''' group by display text, room order and room name. WriteEventDetails reads it by index, one
    ''' page slice at a time.
    ''' </summary>
    Private Shared belvaRaGroupItems As New GroupCollection()

    Private Shared strDBConnection As String

    'Everything starts here (Multi Screen)
    Public Shared Sub CreateGroupDisplay(ByVal belvaRaModule As String, ByVal strDBConnection As String, ByVal TerminalID As Integer, ByVal datReference As DateTime, ByVal bolLicenseValid As Boolean, ByVal strDoNotShow As String)

        Dim bolSortAlphabetical As Boolean = False
        intTerminalID = TerminalID
        ' These shared values are reset before the query. A terminal with no matching template row
        ' then gets False and zeros instead of the previous terminal's values.
        bolSendDefaultScreen = False
        intBlendingType = 0
        intBlendingTime = 0
        Dim cmd As SqlCommand
        Dim strSQL As String = ""

        Try

            Using cn As New SqlConnection(strDBConnection)

                cn.Open()
                ' The joins go from terminal to room to template. A terminal without a room, or a
                ' room without a template, returns no row, and the reset defaults stay. The
                ' terminal ID is appended as an integer literal.
                strSQL = "select "
                strSQL = strSQL & "SortAlphabetical, BlendingType, BlendingTime, senddef "
                strSQL = strSQL & "from NVTemplate, NVRoom, NVTerminal "
                strSQL = strSQL & "where NVTemplate.ID = NVRoom.NVTemplateID "
                strSQL = strSQL & "and NVRoom.ID = NVTerminal.NVRoomID "
                strSQL = strSQL & "and NVTerminal.ID = " & intTerminalID
                cmd = New SqlCommand(strSQL, cn)

                Using rcdset = cmd.ExecuteReader()

                    ' Only the first row is used. Each column is copied only when it is not null,
                    ' so a null keeps the default set above.
                    If rcdset.Read Then

                        If Not IsDBNull(rcdset.Item("senddef")) Then
                            bolSendDefaultScreen = rcdset.Item("senddef")
                        End If

                        bolSortAlphabetical = False
                        If Not IsDBNull(rcdset.Item("SortAlphabetical")) Then
                            If rcdset.Item("SortAlphabetical") Then
                                bolSortAlphabetical = True
                            End If
                        End If

                        If Not IsDBNull(rcdset.Item("BlendingType")) Then
                            intBlendingType = rcdset.Item("BlendingType")
                        End If

                        If Not IsDBNull(rcdset.Item("BlendingTime")) Then
                            intBlendingTime = rcdset.Item("BlendingTime")
                        End If

                    End If

                    rcdset.Close()

                End Using

            End Using

            ' The order of these calls matters. GetTemplate builds strParameterXML from the
            ' blending values read above. GetAllGroups must fill belvaRaGroupItems before
            ' GetTemplateDetails derives the page count from it. GetInfoText must fill strInfoText
            ' before any template text is drawn.
            GetTemplate(belvaRaModule, strDBConnection, intTerminalID, bolLicenseValid)
            GetAllGroups(belvaRaModule, strDBConnection, intTerminalID, datReference, strDoNotShow)
            GetInfoText(belvaRaModule, strDBConnection, datReference, intTerminalID)

            ' GetAllGroups counts the items in intRowCount. It holds at least one item per
            ' assigned group, because groups without events get a default-text item.
            If intRowCount = 0 And bolSendDefaultScreen Then
                ' The default path draws only the template that NVTerminal.NVDefaultScreenID
                ' refers to. It produces one image and one upload job and never creates a
                ' sequence.
                GetDefaultTemplate(belvaRaModule, strDBConnection, datReference, bolLicenseValid)
            Else
                ' Uses the intTemplateID that GetTemplate loaded. When groups exist but have no
                ' events, the listing is still drawn, showing each group's default text.
                GetTemplateDetails(belvaRaModule, strDBConnection, intTemplateID, datReference, bolLicenseValid)
            End If

        Catch exp As Exception
            Console.WriteLine(exp.ToString)
            ' Reached mainly when the first query fails, because each called method catches its
            ' own exceptions. In that case none of the later steps run for this terminal.
            viewMAXLog.WriteToLog(belvaRaModule, strDBConnection, "ERROR > " & exp.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Loads the room template's layout settings into shared fields and builds strParameterXML.
    ''' Null columns become 0, except GroupAllowSplit, which becomes True. When no row matches, none
    ''' of these fields is touched.
    ''' </summary>
    Private Shared Sub GetTemplate(ByVal belvaRaModule As String, ByVal strDBConnection As String, ByVal intTerminalID As Integer, ByVal bolLicenseValid As Boolean)

        Dim cmd As SqlCommand
        Dim param As New xmlParameter
        Dim strSQL As String = ""

        Try

            Using cn As New SqlConnection(strDBConnection)

                cn.Open()
                strSQL = "select "
                strSQL = strSQL & "NVTemplate.ID TemplateID, MaxRowsPerScreen, RowsHeight, NVStartTemplateID, "
                strSQL = strSQL & "GroupAllowSplit, GroupSectionHeight, GroupMaxRows, GroupSpacing, "
                strSQL = strSQL & "NVTerminal.Name TerminalName, NVTerminal.ID NVTerminalID, Rotate "
                strSQL = strSQL & "from NVTemplate, NVTerminal, NVRoom "
                strSQL = strSQL & "where NVRoom.NVTemplateID = NVTemplate.ID "
                strSQL = strSQL & "and NVRoom.ID = NVTerminal.NVRoomID "
                strSQL = strSQL & "and NVTerminal.ID = " & intTerminalID
                cmd = New SqlCommand(strSQL, cn)

                Using rcdset = cmd.ExecuteReader()

                    If rcdset.Read Then

                        ' The XML is built from intBlendingType and intBlendingTime, so
                        ' GetTemplate must run after CreateGroupDisplay's first query has set
                        ' them.
                        param.Blending_Type = intBlendingType
                        param.Blending_Time = intBlendingTime
                        strParameterXML = param.Create

                        ' strTerminalName is set here, but the image names in GetTemplateDetails
                        ' use that method's own local, which it reads from its own query.
                        intTemplateID = rcdset.Item("TemplateID")
                        strTerminalName = rcdset.Item("TerminalName")

                        If IsDBNull(rcdset.Item("TemplateID")) Then
                            intStartTemplateID = 0
                        Else
                            intStartTemplateID = rcdset.Item("TemplateID")
                        End If

                        ' intStartTemplateID ends up holding NVStartTemplateID, or 0 when that
                        ' column is null. Zero means GetTemplateDetails prepends no start screen.
                        If IsDBNull(rcdset.Item("NVStartTemplateID")) Then
                            intStartTemplateID = 0
                        Else
                            intStartTemplateID = rcdset.Item("NVStartTemplateID")
                        End If

                        If IsDBNull(rcdset.Item("RowsHeight")) Then
                            intRowsHeight = 0
                        Else
                            intRowsHeight = rcdset.Item("RowsHeight")
                        End If

                        If IsDBNull(rcdset.Item("MaxRowsPerScreen")) Then
                            intMaxRows = 0
                        Else
                            intMaxRows = rcdset.Item("MaxRowsPerScreen")
                        End If

                        ' A null GroupAllowSplit is read as True, unlike the numeric columns,
                        ' which fall back to 0.
                        If IsDBNull(rcdset.Item("GroupAllowSplit")) Then
                            bolGroupAllowSplit = True
                        Else
                            bolGroupAllowSplit = rcdset.Item("GroupAllowSplit")
                        End If

                        If IsDBNull(rcdset.Item("GroupSectionHeight")) Then
                            intGroupSectionHeight = 0
                        Else
                            intGroupSectionHeight = rcdset.Item("GroupSectionHeight")
                        End If

                        If IsDBNull(rcdset.Item("GroupSpacing")) Then
                            intGroupSpacing = 0
                        Else
                            intGroupSpacing = rcdset.Item("GroupSpacing")
                        End If

                        If IsDBNull(rcdset.Item("GroupMaxRows")) Then
                            intGroupMaxRows = 0
                        Else
                            intGroupMaxRows = rcdset.Item("GroupMaxRows")
                        End If

                        ' This rotation applies to the paged listing. GetDefaultTemplate reads
                        ' Rotate again from its own row before rotating the default screen.
                        If Not IsDBNull(rcdset.Item("Rotate")) Then
                            intRotate = rcdset.Item("Rotate")
                        Else
                            intRotate = 0
                        End If

                    End If

                    rcdset.Close()

                End Using

            End Using

        Catch exp As Exception
            Console.WriteLine(exp.ToString)
            viewMAXLog.WriteToLog(belvaRaModule, strDBConnection, "ERROR > " & exp.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds belvaRaGroupItems and intRowCount for the terminal, one group at a time in
    ''' GroupOrder.
    ''' </summary>
    Private Shared Sub GetAllGroups(ByVal belvaRaModule As String, ByVal strDBConnection As String, ByVal intTerminalID As Integer, ByVal datReference As DateTime, ByVal strDoNotShow As String)

        Dim cmd As SqlCommand
        ' The collection and the counter are cleared before the query, so even when the query
        ' fails no items from the previous pass remain.
        belvaRaGroupItems.Clear()
        Dim intGroupID As Integer = -1
        Dim strDefaultText As String = ""
        intRowCount = 0
        Dim strSQL As String = ""

        Try

            Using cn As New SqlConnection(strDBConnection)

                cn.Open()
                strSQL = "select "
                strSQL = strSQL & "NVGroups.ID GroupID, NVGroups.DisplayName, NVGroups.DefaultText as DefaultText "
                strSQL = strSQL & "from "
                strSQL = strSQL & "NVTerminalGroups, NVGroups, NVTerminal "
                strSQL = strSQL & "where NVTerminalGroups.NVGroupID = NVGroups.ID "
                strSQL = strSQL & "and NVTerminalGroups.NVTerminalID = NVTerminal.ID "
                strSQL = strSQL & "and NVTerminal.ID = " & intTerminalID & " "
                ' Because items are appended group by group inside this loop, GroupOrder decides
                ' the order in which the groups appear across the pages.
                strSQL = strSQL & "order by GroupOrder "
                cmd = New SqlCommand(strSQL, cn)

                Using rcdset = cmd.ExecuteReader()

                    While rcdset.Read

                        intGroupID = rcdset.Item("GroupID")

                        ' A null DefaultText becomes an empty string. A group without events still
                        ' gets its one item, which then shows empty text.
                        If Not IsDBNull(rcdset.Item("DefaultText")) Then
                            strDefaultText = rcdset.Item("DefaultText").ToString
                        Else
                            strDefaultText = ""
                        End If

                        ' GetRooms4Group opens its own connection while this reader is still open,
                        ' so two connections are in use for each group. Each call appends at least
                        ' one item unless its own query throws.
                        GetRooms4Group(belvaRaModule, strDBConnection, intGroupID, datReference, strDoNotShow, strDefaultText)

                    End While

                    rcdset.Close()

                End Using

            End Using

        Catch exp As Exception
            Console.WriteLine(exp.ToString)
            viewMAXLog.WriteToLog(belvaRaModule, strDBConnection, "ERROR > " & exp.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Adds one item per current event of the group to belvaRaGroupItems. If the group has no
    ''' current event, it adds a single item holding strDefaultText.
    ''' </summary>
    Private Shared Sub GetRooms4Group(ByVal belvaRaModule As String, ByVal strDBConnection As String, ByVal intGroupID As Integer, ByVal datReference As DateTime, ByVal strDoNotShow As String, ByVal strDefaultText As String)

        Dim cmd As SqlCommand
        Dim intRoomOrder As Integer = 0
        Dim belvaRaGroupItem As viewMAXGroups.GroupItems = Nothing
        Dim strSQL As String = ""

        Try

            Using cn As New SqlConnection(strDBConnection)

                cn.Open()

                ' The select collects each event of the group whose public window covers
                ' datReference. It also brings the room's order and name, which are used for
                ' sorting and for {RoomName}.
                strSQL = "select "
                strSQL = strSQL & "NVInfoBoard.ID EventID, DefaultText, NVGroupsRooms.NVGroupID GroupID, "
                strSQL = strSQL & "BigDisplayText, BigDisplayText2, BigDisplayText3, "
                strSQL = strSQL & "EventDtTime_From, EventDtTime_To, "
                strSQL = strSQL & "NVRoom.DispOrder, NVRoom.Name RoomName "
                strSQL = strSQL & "from NVInfoBoard, NVRoom, NVGroupsRooms, NVGroups "
                strSQL = strSQL & "where NVRoom.ID = NVInfoBoard.NVRoomID "
                strSQL = strSQL & "and NVRoom.ID = NVGroupsRooms.NVRoomID "
                strSQL = strSQL & "and NVGroupsRooms.NVGroupID = NVGroups.ID "
                ' The date columns are compared as strings. Style 112 gives yyyymmdd and style 120
                ' gives yyyy-mm-dd hh:mi:ss, and both are fixed-width and zero-padded, so string
                ' order equals date order. The Format patterns on datReference produce the same
                ' layouts. An event counts when PublicDatetime_To falls on or after the reference
                ' day, PublicDatetime_From is at or before the reference time, and
                ' PublicDatetime_To is strictly after it.
                strSQL = strSQL & "and ((CONVERT(varchar,PublicDatetime_To,112) >= '" & Format(datReference, "yyyyMMdd") & "') "
                strSQL = strSQL & "and (CONVERT(varchar,PublicDatetime_From,120) <= '" & Format(datReference, "yyyy-MM-dd HH:mm:ss") & "') "
                strSQL = strSQL & "and (CONVERT(varchar,PublicDatetime_To,120) > '" & Format(datReference, "yyyy-MM-dd HH:mm:ss") & "') "
                ' Events whose BigDisplayText is null, empty or './.' are treated as absent. A
                ' group whose only events look like that shows its default text instead.
                strSQL = strSQL & "and NVInfoBoard.BigDisplayText IS NOT NULL "
                strSQL = strSQL & "and NVInfoBoard.BigDisplayText <> './.' "
                strSQL = strSQL & "and NVInfoBoard.BigDisplayText <> '') "
                strSQL = strSQL & "and NVGroups.ID = " & intGroupID & " "
                ' Sorting by BigDisplayText first puts a group's rows in text order. DispOrder and
                ' the room name only break ties between equal texts.
                strSQL = strSQL & "order by NVInfoBoard.BigDisplayText, NVRoom.DispOrder, NVRoom.Name "

                cmd = New SqlCommand(strSQL, cn)

                Using rcdset = cmd.ExecuteReader()

                    ' The first Read decides between the default item and the event items. That is
                    ' why the first event row is copied here, outside the While loop, which would
                    ' otherwise skip it.
                    If Not rcdset.Read Then

                        belvaRaGroupItem = New viewMAXGroups.GroupItems()

                        ' The default item carries only the group ID and the text. Its room name,
                        ' times and second and third texts are not assigned here, and
                        ' WriteEventDetails still substitutes them into the row template.
                        belvaRaGroupItem.ID = intGroupID
                        belvaRaGroupItem.DisplayText1 = strDefaultText

                        belvaRaGroupItems.Add(belvaRaGroupItem)

                        intRowCount = intRowCount + 1

                    Else

                        belvaRaGroupItem = New viewMAXGroups.GroupItems()

                        belvaRaGroupItem.ID = intGroupID
                        belvaRaGroupItem.RoomName = rcdset.Item("RoomName").ToString
                        ' Each event row becomes its own item, even when several rooms share the
                        ' same text. For example, three matching events give three rows, and
                        ' intRowCount grows by 3 for this group.
                        belvaRaGroupItem.DateTimeFrom = rcdset.Item("EventDtTime_From")
                        belvaRaGroupItem.DateTimeTo = rcdset.Item("EventDtTime_To")
                        belvaRaGroupItem.DisplayText1 = rcdset.Item("BigDisplayText").ToString
                        belvaRaGroupItem.DisplayText2 = rcdset.Item("BigDisplayText2").ToString
                        belvaRaGroupItem.DisplayText3 = rcdset.Item("BigDisplayText3").ToString

                        belvaRaGroupItems.Add(belvaRaGroupItem)

                        intRowCount = intRowCount + 1

                        While rcdset.Read

                            belvaRaGroupItem = New viewMAXGroups.GroupItems()

                            belvaRaGroupItem.ID = intGroupID
                            belvaRaGroupItem.RoomName = rcdset.Item("RoomName").ToString
                            belvaRaGroupItem.DateTimeFrom = rcdset.Item("EventDtTime_From")
                            belvaRaGroupItem.DateTimeTo = rcdset.Item("EventDtTime_To")
                            belvaRaGroupItem.DisplayText1 = rcdset.Item("BigDisplayText").ToString
                            belvaRaGroupItem.DisplayText2 = rcdset.Item("BigDisplayText2").ToString
                            belvaRaGroupItem.DisplayText3 = rcdset.Item("BigDisplayText3").ToString

                            belvaRaGroupItems.Add(belvaRaGroupItem)

                            intRowCount = intRowCount + 1

                        End While

                    End If

                    rcdset.Close()

                End Using

            End Using

        Catch exp As Exception
            Console.WriteLine(exp.ToString)
            viewMAXLog.WriteToLog(belvaRaModule, strDBConnection, "ERROR > " & exp.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Draws the terminal's single default screen from the template that NVDefaultScreenID refers
    ''' to, but only for terminals with TerminalType 1. It stores the screen as one image and queues
    ''' one upload job of type vmPublicDefaultScreen. When no row matches, nothing is stored. The
    ''' local intTemplateID hides the shared field of the same name.
    ''' </summary>
    Private Shared Sub GetDefaultTemplate(ByVal belvaRaModule As String, ByVal strDBConnection As String, ByVal datReference As DateTime, ByVal bolLicenseValid As Boolean)

        Dim cmd As SqlCommand

        Dim intImageID As Integer = -1
        Dim intTemplateID As Integer = -1
        Dim strImageName As String = ""
        Dim TmpBitmap As Bitmap = Nothing
        Dim imgScreenGraphic As Graphics = Nothing
        Dim rectBitmap As New Rectangle
        Dim param As New xmlParameter
        Dim strSQL As String = ""

        Try

            Using cn As New SqlConnection(strDBConnection)

                cn.Open()

                strSQL = "select "
                strSQL = strSQL & "NVTemplate.ID TemplateID, NVTemplate.Name TempName, "
                strSQL = strSQL & "PicSize, BackGroundType, color1, color2, "
                strSQL = strSQL & "GradientType, smallimage, fullimage, "
                strSQL = strSQL & "NVTerminal.ID NVTerminalID, NVDefaultScreenID, "
                strSQL = strSQL & "NVTerminal.Name TerminalName, Rotate "
                strSQL = strSQL & "from NVTemplate, NVTerminal "
                strSQL = strSQL & "where NVTerminal.NVDefaultScreenID = NVTemplate.ID "
                strSQL = strSQL & "and NVTerminal.TerminalType = 1 "
                strSQL = strSQL & "and NVTerminal.ID = " & intTerminalID

                cmd = New SqlCommand(strSQL, cn)

                Using rcdset = cmd.ExecuteReader()

                    If rcdset.Read Then

                        ' The same blending values from CreateGroupDisplay are rebuilt into
                        ' strParameterXML, so the upload job of this path carries them as well.
                        param.Blending_Type = intBlendingType
                        param.Blending_Time = intBlendingTime
                        strParameterXML = param.Create

                        ' PictureSize receives the PicSize code and is relied on to create
                        ' TmpBitmap and to set rectBitmap. TmpBitmap is still Nothing here, and
                        ' Graphics.FromImage needs it on the next line.
                        viewMAXDrawing.PictureSize(belvaRaModule, strDBConnection, CInt(rcdset.Item("PicSize")), TmpBitmap, rectBitmap)

                        imgScreenGraphic = Graphics.FromImage(TmpBitmap)

                        ' BackGroundType 0 paints a two-color fill through ChangeColor, 1
                        ' stretches fullimage over the whole rectangle, and 2 tiles smallimage
                        ' with a TextureBrush. Any other value leaves the bitmap as PictureSize
                        ' created it.
                        If CInt(rcdset.Item("BackGroundType")) = 0 Then

                            Dim color1 As Color
                            If Not IsDBNull(rcdset.Item("color1")) Then
                                ' The colors are stored as ARGB integers, and a null column falls
                                ' back to white. Two nulls therefore give a plain white fill
                                ' whatever the gradient type.
                                color1 = Color.FromArgb(rcdset.Item("color1"))
                            Else
                                color1 = Color.White
                            End If
                            Dim color2 As Color
                            If Not IsDBNull(rcdset.Item("color2")) Then
                                color2 = Color.FromArgb(rcdset.Item("color2"))
                            Else
                                color2 = Color.White
                            End If

                            Dim gtype As Integer = rcdset.Item("GradientType")
                            ' The stored GradientType is passed on increased by one, so a stored 0
                            ' reaches ChangeColor as 1.
                            viewMAXDrawing.ChangeColor(imgScreenGraphic, rectBitmap, color1, color2, gtype + 1)

                        ElseIf CInt(rcdset.Item("BackGroundType")) = 1 Then

                            Dim TempBitmap As Bitmap
                            Dim rawData As Byte()
                            rawData = CType(rcdset.Item("fullimage"), Byte())
                            TempBitmap = New Bitmap(New MemoryStream(rawData))
                            imgScreenGraphic.DrawImage(TempBitmap, rectBitmap)
                            TempBitmap.Dispose()

                        ElseIf CInt(rcdset.Item("BackGroundType")) = 2 Then

                            Dim rawData As Byte()
                            Dim backImage As MemoryStream

                            rawData = CType(rcdset.Item("smallimage"), Byte())
                            backImage = New MemoryStream(rawData)
                            ' The bytes are decoded into an image and wrapped in a TextureBrush.
                            ' FillRectangle then repeats that picture across rectBitmap.
                            Dim bruTexture As New TextureBrush(Image.FromStream(backImage))
                            backImage.Close()
                            imgScreenGraphic.FillRectangle(bruTexture, rectBitmap)
                            bruTexture.Dispose()

                        End If

                        ' The quality modes are set before the template pictures are drawn, so
                        ' they also apply to the DrawImage calls in GetTemplatePic.
                        imgScreenGraphic.InterpolationMode = InterpolationMode.HighQualityBicubic
                        imgScreenGraphic.SmoothingMode = SmoothingMode.AntiAlias

                        intTemplateID = rcdset.Item("NVDefaultScreenID")

                        ' The layers are painted in a fixed order: background, template pictures,
                        ' text, then the demo overlay. Each later layer covers the earlier ones
                        ' where they overlap.
                        imgScreenGraphic = GetTemplatePic(belvaRaModule, strDBConnection, intTemplateID, imgScreenGraphic)
                        ' The default text variant only fills in the date and info-text tokens. It
                        ' draws no event rows, because this path is taken only when there are no
                        ' items.
                        imgScreenGraphic = GetDefaultTemplateText(belvaRaModule, strDBConnection, intTemplateID, imgScreenGraphic, datReference)

                        ' The DEMO overlay is drawn before rotation, so it is turned together with
                        ' the rest of the screen.
                        If Not bolLicenseValid Then
                            imgScreenGraphic = WriteDemoText(belvaRaModule, strDBConnection, imgScreenGraphic, rectBitmap)
                        End If

                        ' The name is stored with the image and reused as the Note of the upload
                        ' job.
                        strImageName = "PD (default): [" & CStr(rcdset.Item("TerminalName")) & "]"

                        If Not IsDBNull(rcdset.Item("Rotate")) Then
                            intRotate = rcdset.Item("Rotate")
                        Else
                            intRotate = 0
                        End If

                        ' Rotation comes last, so the template coordinates always refer to the
                        ' unrotated bitmap. For codes 1 and 3, width and height swap.
                        Select Case intRotate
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

                        ' AddSingleImage stores the image with Type vmPublicScreen. The upload job
                        ' receives vmPublicDefaultScreen, which is passed in explicitly here.
                        intImageID = AddSingleImage(belvaRaModule, strDBConnection, TmpBitmap, strImageName)
                        AddSingleScreenToFTPuploader(belvaRaModule, strDBConnection, intImageID, strImageName, datReference, viewMAXDrawing.ImageType.vmPublicDefaultScreen)

                        ' The Graphics is disposed before the bitmap it draws on, and both only
                        ' after the image has been encoded and stored.
                        imgScreenGraphic.Dispose()
                        TmpBitmap.Dispose()

                    End If

                    rcdset.Close()

                End Using

            End Using

        Catch exp As Exception
            Console.WriteLine(exp.ToString)
            viewMAXLog.WriteToLog(belvaRaModule, strDBConnection, "ERROR > " & exp.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Draws every NVTempText field of a template as one text. A DefValue that starts with "#"
    ''' loses its leading "#" characters and gets its date and info-text tokens replaced. Any other
    ''' text, including other brace tokens, is drawn exactly as stored. The Graphics passed in is
    ''' returned so the caller can chain further drawing.
    ''' </summary>
    Private Shared Function GetDefaultTemplateText(ByVal belvaRaModule As String, ByVal strDBConnection As String, ByVal intTemplateID As Integer, ByVal objGraphic As Graphics, ByVal datReference As DateTime) As Graphics

        Dim cmd As SqlCommand
        Dim i As Integer = 0
        Dim intRowCount As Integer = 0
        Dim strDisplayID As String = ""
        Dim strSQL As String = ""

        Try

            Using cn As New SqlConnection(strDBConnection)

                cn.Open()

                strSQL = "select "
                strSQL = strSQL & "ID, name, DefValue, "
                strSQL = strSQL & "Xval, YVal, bcolor, fcolor, Width, Height,  "
                strSQL = strSQL & "fontsize, fontname, fontstyle, TextAlign "
                strSQL = strSQL & "from NVTempText "
                strSQL = strSQL & "where NVTemplateID = " & intTemplateID

                cmd = New SqlCommand(strSQL, cn)

                Using rcdset = cmd.ExecuteReader()

                    While rcdset.Read

                        strDisplayID = intTemplateID.ToString

                        ' fcolor and bcolor are ARGB integers. A bcolor with alpha 0 fills nothing
                        ' visible, so the background shows through the text box.
                        Dim Col As Color = Color.FromArgb(rcdset.Item("fcolor"))
                        Dim fcolor As SolidBrush = New SolidBrush(Col)

                        Dim strFont As String = rcdset.Item("fontname").ToString
                        Dim intFontSize As Integer = rcdset.Item("fontsize")
                        ' The fontstyle column holds FontStyle names as text for Enum.Parse, such
                        ' as "Bold" or "Bold, Italic". A name it cannot parse throws, which ends
                        ' the loop, so the remaining fields of the template are not drawn.
                        Dim fsyFontStyle As FontStyle = [Enum].Parse(GetType(FontStyle), CStr(rcdset.Item("fontstyle")))
                        Dim myfont As Font = New Font(strFont, intFontSize, fsyFontStyle, GraphicsUnit.Point)

                        objGraphic.InterpolationMode = InterpolationMode.HighQualityBicubic
                        objGraphic.SmoothingMode = SmoothingMode.AntiAlias

                        objGraphic.TextRenderingHint = TextRenderingHint.AntiAlias

                        Dim height As Integer = rcdset.Item("Height")
                        Dim width As Integer = rcdset.Item("Width")
                        Dim X_Axsis As Integer = rcdset.Item("xval")
                        Dim Y_Axsis As Integer = rcdset.Item("yval")


                        Dim BoxRectangle As New RectangleF(X_Axsis, Y_Axsis, width, height)

                        Dim drawFormat As New StringFormat()
                        ' TextAlign picks both axes. 1, 2 and 4 are top left, top center and top
                        ' right; 16, 32 and 64 the middle row; 256, 512 and 1024 the bottom row.
                        ' For example, 32 gives Center in both directions. Any other value keeps
                        ' the StringFormat defaults.
                        Select Case CInt(rcdset.Item("TextAlign"))
                            Case 1, 16, 256
                                drawFormat.Alignment = StringAlignment.Near
                            Case 2, 32, 512
                                drawFormat.Alignment = StringAlignment.Center
                            Case 4, 64, 1024
                                drawFormat.Alignment = StringAlignment.Far
                        End Select

                        Select Case CInt(rcdset.Item("TextAlign"))
                            Case 1, 2, 4
                                drawFormat.LineAlignment = StringAlignment.Near
                            Case 16, 32, 64
                                drawFormat.LineAlignment = StringAlignment.Center
                            Case 256, 512, 1024
                                drawFormat.LineAlignment = StringAlignment.Far
                        End Select

                        Dim Col2 As Color = Color.FromArgb(rcdset.Item("bcolor"))
                        Dim mybrush As SolidBrush = New SolidBrush(Col2)
                        ' The box is filled with the background color before the text is drawn, so
                        ' the text sits on it.
                        objGraphic.FillRectangle(mybrush, BoxRectangle)

                        Dim strDraw As String = rcdset.Item("DefValue").ToString

                        ' TrimStart removes every leading "#". For example, "#Today: {$Today}"
                        ' becomes "Today: " followed by datReference as a short date in the
                        ' current culture. Info tokens are filled from strInfoText, which
                        ' GetInfoText loads earlier in the pass.
                        If strDraw.StartsWith("#") Then
                            strDraw = strDraw.TrimStart("#"c)
                            If InStr(strDraw, "{$Today}") > 0 Then
                                strDraw = strDraw.Replace("{$Today}", datReference.ToShortDateString)
                            End If
                            If InStr(strDraw, "{$Today(long)}") > 0 Then
                                strDraw = strDraw.Replace("{$Today(long)}", datReference.ToLongDateString)
                            End If
                            If InStr(strDraw, "{$InfoText1}") > 0 Then
                                strDraw = strDraw.Replace("{$InfoText1}", strInfoText(1))
                            End If
                            If InStr(strDraw, "{$InfoText2}") > 0 Then
                                strDraw = strDraw.Replace("{$InfoText2}", strInfoText(2))
                            End If
                            If InStr(strDraw, "{$InfoText3}") > 0 Then
                                strDraw = strDraw.Replace("{$InfoText3}", strInfoText(3))
                            End If
                            If InStr(strDraw, "{$InfoText4}") > 0 Then
                                strDraw = strDraw.Replace("{$InfoText4}", strInfoText(4))
                            End If
                            If InStr(strDraw, "{$InfoText5}") > 0 Then
                                strDraw = strDraw.Replace("{$InfoText5}", strInfoText(5))
                            End If
                        End If

                        ' DrawString wraps the text inside BoxRectangle and places it according to
                        ' drawFormat. Text that does not fit inside the box is cut off at its
                        ' edges.
                        objGraphic.DrawString(strDraw, myfont, fcolor, BoxRectangle, drawFormat)

                    End While

                    rcdset.Close()

                End Using

            End Using

        Catch exp As Exception
            Console.WriteLine(exp.ToString)
            viewMAXLog.WriteToLog(belvaRaModule, strDBConnection, "ERROR > " & exp.ToString)
        End Try

        Return objGraphic

    End Function

    ''' <summary>
    ''' Draws the paged listing for the terminal. The page count is the number of items divided by
    ''' intMaxRows and rounded up; for example, 7 items with 3 per page give 3 pages. Each page gets
    ''' a fresh bitmap with the same background and template. One page without a start template is
    ''' stored as a single image. Otherwise a sequence is created that holds an optional start
    ''' screen followed by every page.
    ''' </summary>
    Private Shared Sub GetTemplateDetails(ByVal belvaRaModule As String, ByVal strDBConnection As String, ByVal intTemplateID As Integer, ByVal datReference As DateTime, ByVal bolLicenseValid As Boolean)

        Dim cmd As SqlCommand

        Dim intCurrentPage As Integer = 0
        Dim intTotalRows As Integer = 0
        Dim intImageID As Integer = -1
        Dim strTerminalName As String = ""
        Dim strImageName As String = ""
        Dim imgScreenGraphic As Graphics = Nothing
        Dim rectBitmap As New Rectangle
        Dim param As New xmlParameter
        Dim strSQL As String = ""

        Try

            Using cn As New SqlConnection(strDBConnection)

                cn.Open()
                ' The count includes the default-text items of groups without events, so each
                ' assigned group takes at least one row.
                intTotalRows = belvaRaGroupItems.Count

                strSQL = "select "
                strSQL = strSQL & "NVTemplate.ID TemplateID, NVTemplate.Name TempName, "
                strSQL = strSQL & "RowsHeight, PicSize, BackGroundType, color1, color2, GradientType, "
                strSQL = strSQL & "smallimage, fullimage, "
                strSQL = strSQL & "NVTerminal.Name TerminalName, NVTerminal.ID NVTerminalID, Rotate "
                strSQL = strSQL & "from NVTemplate, NVTerminal, NVroom "
                strSQL = strSQL & "where NVRoom.NVTemplateID = NVTemplate.ID "
                strSQL = strSQL & "and NVRoom.ID = NVTerminal.NVRoomID "
                strSQL = strSQL & "and NVTerminal.ID = " & intTerminalID

                cmd = New SqlCommand(strSQL, cn)
                Using rcdset = cmd.ExecuteReader()

                    If rcdset.Read Then

                        strTerminalName = rcdset.Item("TerminalName")

                        ' A zero limit becomes 999, and exactly one page is drawn. This field is
                        ' shared, so WriteEventDetails uses 999 as its page size too.
                        If intMaxRows = 0 Then
                            intMaxRows = 999
                            intPageCount = 1
                        Else
                            ' Dividing two Integers with "/" gives a Double, which Ceiling rounds
                            ' up. Zero items give 0 pages, which is raised to 1 so at least one
                            ' screen is drawn.
                            intPageCount = System.Math.Ceiling(intTotalRows / intMaxRows)
                            If intPageCount = 0 Then
                                intPageCount = 1
                            End If
                        End If

                        If intTotalRows < intMaxRows Then
                            intTotalRows = intMaxRows
                        End If

                        ' Each page reads the same template row again and draws a new bitmap, so
                        ' no drawing carries over from one page to the next.
                        For intCurrentPage = 0 To intPageCount - 1

                            Dim TmpBitmap As Bitmap = Nothing
                            ' TmpBitmap is declared with an initializer, so it starts as Nothing
                            ' on every pass through the loop.
                            viewMAXDrawing.PictureSize(belvaRaModule, strDBConnection, CInt(rcdset.Item("PicSize")), TmpBitmap, rectBitmap)
                            imgScreenGraphic = Graphics.FromImage(TmpBitmap)

                            If CInt(rcdset.Item("BackGroundType")) = 0 Then

                                Dim color1 As Color
                                If Not IsDBNull(rcdset.Item("color1")) Then
                                    color1 = Color.FromArgb(rcdset.Item("color1"))
                                Else
                                    color1 = Color.White
                                End If
                                Dim color2 As Color
                                If Not IsDBNull(rcdset.Item("color2")) Then
                                    color2 = Color.FromArgb(rcdset.Item("color2"))
                                Else
                                    color2 = Color.White
                                End If

                                Dim gtype As Integer = rcdset.Item("GradientType")
                                viewMAXDrawing.ChangeColor(imgScreenGraphic, rectBitmap, color1, color2, gtype + 1)

                            ElseIf CInt(rcdset.Item("BackGroundType")) = 1 Then

                                Dim TempBitmap As Bitmap
                                Dim rawData As Byte()
                                rawData = CType(rcdset.Item("fullimage"), Byte())
                                TempBitmap = New Bitmap(New MemoryStream(rawData))
                                imgScreenGraphic.DrawImage(TempBitmap, rectBitmap)
                                TempBitmap.Dispose()

                            ElseIf CInt(rcdset.Item("BackGroundType")) = 2 Then

                                Dim rawData As Byte()
                                Dim backImage As MemoryStream

                                rawData = CType(rcdset.Item("smallimage"), Byte())
                                backImage = New MemoryStream(rawData)
                                Dim bruTexture As New TextureBrush(Image.FromStream(backImage))
                                backImage.Close()
                                imgScreenGraphic.FillRectangle(bruTexture, rectBitmap)
                                bruTexture.Dispose()

                            End If

                            imgScreenGraphic.InterpolationMode = InterpolationMode.HighQualityBicubic
                            imgScreenGraphic.SmoothingMode = SmoothingMode.AntiAlias

                            ' GetTemplateText receives a 1-based page number. WriteEventDetails
                            ' uses it to choose the page's slice of belvaRaGroupItems, and
                            ' {$PageNumber} prints it.
                            imgScreenGraphic = GetTemplatePic(belvaRaModule, strDBConnection, intTemplateID, imgScreenGraphic)
                            imgScreenGraphic = GetTemplateText(belvaRaModule, strDBConnection, intTemplateID, intCurrentPage + 1, imgScreenGraphic, datReference, intRowsHeight)

                            If Not bolLicenseValid Then
                                imgScreenGraphic = WriteDemoText(belvaRaModule, strDBConnection, imgScreenGraphic, rectBitmap)
                            End If

                            Select Case intRotate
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

                            ' The single-image path needs both conditions to hold. With a start
                            ' template, even a one-page listing is stored as a two-image sequence.
                            If intPageCount = 1 And intStartTemplateID = 0 Then

                                strImageName = "PD: [" & strTerminalName & "]"
                                intImageID = AddSingleImage(belvaRaModule, strDBConnection, TmpBitmap, strImageName)
                                AddSingleScreenToFTPuploader(belvaRaModule, strDBConnection, intImageID, strImageName, datReference, viewMAXDrawing.ImageType.vmPublicScreen)

                            Else

                                ' intSequenceID is declared without an initializer inside the
                                ' loop. Visual Basic keeps the value of such a local across
                                ' iterations, so pages after the first reuse the sequence ID and
                                ' the image name set on page 0.
                                Dim intSequenceID As Integer
                                If intCurrentPage = 0 Then
                                    strImageName = "PD: [" & strTerminalName & "]"
                                    intSequenceID = AddSequence(belvaRaModule, strDBConnection, strImageName)
                                    strImageName = "PD (" & intSequenceID.ToString & "): [" & strTerminalName & "]"
                                    ' GetStartTemplate stores the start screen at SequenceOrder 1
                                    ' and returns 1. It returns 0 when the template row is missing
                                    ' or drawing fails.
                                    intAddStartTemplate = GetStartTemplate(belvaRaModule, strDBConnection, datReference, intSequenceID, intStartTemplateID, strTerminalName, intRotate, bolLicenseValid)
                                End If
                                ' With a start screen and 3 pages, the orders are 1 for the start
                                ' screen, then 2, 3 and 4 for the pages. Without a start screen,
                                ' the pages get 1, 2 and 3.
                                intImageID = AddMultiImage(belvaRaModule, strDBConnection, intSequenceID, TmpBitmap, strImageName, intCurrentPage + 1 + intAddStartTemplate)
                                ' The ImageCount update and the upload job wait until the last
                                ' page has been stored, so the job is queued only after every
                                ' image of the sequence exists.
                                If intCurrentPage = intPageCount - 1 Then
                                    UpdateSequence(belvaRaModule, strDBConnection, intSequenceID)
                                    AddMultiScreenToFTPuploader(belvaRaModule, strDBConnection, intSequenceID, strImageName, datReference)
                                End If

                            End If

                            ' Each page's Graphics and bitmap are disposed before the next page is
                            ' drawn, so only one page bitmap is in memory at a time.
                            imgScreenGraphic.Dispose()
                            TmpBitmap.Dispose()
                            TmpBitmap = Nothing

                        Next intCurrentPage

                    End If

                    rcdset.Close()

                End Using

            End Using

        Catch exp As Exception
            Console.WriteLine(exp.ToString)
            viewMAXLog.WriteToLog(belvaRaModule, strDBConnection, "ERROR > " & exp.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Draws the start screen from the template passed in, with background, pictures and text, and
    ''' stores it at order 1 in the sequence. intAdd is set to 1 only after the image has been
    ''' stored and the objects disposed. A missing template row, or an exception before that point,
    ''' makes the function return 0.
    ''' </summary>
    Private Shared Function GetStartTemplate(ByVal belvaRaModule As String, ByVal strDBConnection As String, ByVal datReference As DateTime, ByVal intSequenceID As Integer, ByVal intTemplateID As Integer, ByVal strTerminalName As String, ByVal intRotate As Integer, ByVal bolLicenseValid As Boolean) As Integer

        Dim intAdd As Integer = 0
        Dim cmd As SqlCommand

        Dim intImageID As Integer = -1
        Dim strImageName As String = ""
        Dim TmpBitmap As Bitmap = Nothing
        Dim imgScreenGraphic As Graphics = Nothing
        Dim rectBitmap As New Rectangle
        Dim strSQL As String = ""

        Try

            Using cn As New SqlConnection(strDBConnection)

                cn.Open()

                strSQL = "select "
                strSQL = strSQL & "NVTemplate.ID TemplateID, NVTemplate.Name TempName, "
                strSQL = strSQL & "PicSize, BackGroundType, color1, color2, "
                strSQL = strSQL & "GradientType, smallimage, fullimage "
                strSQL = strSQL & "from NVTemplate  "
                ' The template is looked up directly by its ID, without the joins to terminal and
                ' room used elsewhere.
                strSQL = strSQL & "where ID = " & intTemplateID

                cmd = New SqlCommand(strSQL, cn)

                Using rcdset = cmd.ExecuteReader()

                    If rcdset.Read Then

                        viewMAXDrawing.PictureSize(belvaRaModule, strDBConnection, CInt(rcdset.Item("PicSize")), TmpBitmap, rectBitmap)

                        imgScreenGraphic = Graphics.FromImage(TmpBitmap)

                        If CInt(rcdset.Item("BackGroundType")) = 0 Then

                            Dim color1 As Color
                            If Not IsDBNull(rcdset.Item("color1")) Then
                                color1 = Color.FromArgb(rcdset.Item("color1"))
                            Else
                                color1 = Color.White
                            End If
                            Dim color2 As Color
                            If Not IsDBNull(rcdset.Item("color2")) Then
                                color2 = Color.FromArgb(rcdset.Item("color2"))
                            Else
                                color2 = Color.White
                            End If

                            Dim gtype As Integer = rcdset.Item("GradientType")
                            viewMAXDrawing.ChangeColor(imgScreenGraphic, rectBitmap, color1, color2, gtype + 1)

                        ElseIf CInt(rcdset.Item("BackGroundType")) = 1 Then

                            Dim TempBitmap As Bitmap
                            Dim rawData As Byte()
                            rawData = CType(rcdset.Item("fullimage"), Byte())
                            TempBitmap = New Bitmap(New MemoryStream(rawData))
                            imgScreenGraphic.DrawImage(TempBitmap, rectBitmap)
                            TempBitmap.Dispose()

                        ElseIf CInt(rcdset.Item("BackGroundType")) = 2 Then

                            Dim rawData As Byte()
                            Dim backImage As MemoryStream

                            rawData = CType(rcdset.Item("smallimage"), Byte())
                            backImage = New MemoryStream(rawData)
                            Dim bruTexture As New TextureBrush(Image.FromStream(backImage))
                            backImage.Close()
                            imgScreenGraphic.FillRectangle(bruTexture, rectBitmap)
                            bruTexture.Dispose()

                        End If

                        imgScreenGraphic.InterpolationMode = InterpolationMode.HighQualityBicubic
                        imgScreenGraphic.SmoothingMode = SmoothingMode.AntiAlias

                        imgScreenGraphic = GetTemplatePic(belvaRaModule, strDBConnection, intTemplateID, imgScreenGraphic)
                        ' The start screen uses the default text variant, so listing tokens such
                        ' as {$PageNumber} or {$Sequence} are drawn literally there.
                        imgScreenGraphic = GetDefaultTemplateText(belvaRaModule, strDBConnection, intTemplateID, imgScreenGraphic, datReference)

                        If Not bolLicenseValid Then
                            imgScreenGraphic = WriteDemoText(belvaRaModule, strDBConnection, imgScreenGraphic, rectBitmap)
                        End If

                        strImageName = "PD (Start " & intSequenceID.ToString & "): [" & strTerminalName & "]"

                        Select Case intRotate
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

                        Console.WriteLine("st: " & TmpBitmap.Width.ToString & " x " & TmpBitmap.Height.ToString)
                        ' The start screen is always stored at order 1. GetTemplateDetails shifts
                        ' the listing pages behind it using the value this function returns.
                        intImageID = AddMultiImage(belvaRaModule, strDBConnection, intSequenceID, TmpBitmap, strImageName, 1)

                        imgScreenGraphic.Dispose()
                        TmpBitmap.Dispose()
                        intAdd = 1

                    End If

                    rcdset.Close()

                End Using

            End Using

        Catch exp As Exception
            Console.WriteLine(exp.ToString)
            viewMAXLog.WriteToLog(belvaRaModule, strDBConnection, "ERROR > " & exp.ToString)
        End Try

        Return intAdd

    End Function

    ''' <summary>
    ''' Draws every NVTempPic picture of a template at its stored position, sized by AutoSize. A
    ''' null or 1 stretches the picture to Width by Height. A 0 scales it down, keeping its aspect
    ''' ratio, anchored at the top left. Any other value scales it down the same way and centers it
    ''' in the box. In the last two cases a picture smaller than the box keeps its own size.
    ''' </summary>
    Private Shared Function GetTemplatePic(ByVal belvaRaModule As String, ByVal strDBConnection As String, ByVal intTemplateID As Integer, ByVal objGraphic As Graphics) As Graphics

        Dim cmd As SqlCommand
        Dim i As Integer = 0
        Dim intRowCount As Integer = 0
        Dim strDisplayID As String = ""
        Dim strSQL As String = ""

        Try

            Using cn As New SqlConnection(strDBConnection)

                cn.Open()
                strSQL = "select "
                strSQL = strSQL & "Name, Xval, YVal, Width, Height, AutoSize, Image "
                strSQL = strSQL & "from NVTempPic "
                strSQL = strSQL & "where NVTemplateID = " & intTemplateID
                cmd = New SqlCommand(strSQL, cn)

                Using rcdset = cmd.ExecuteReader()

                    While rcdset.Read

                        Dim width As Integer
                        Dim height As Integer
                        Dim X_Axsis As Integer
                        Dim Y_axsis As Integer

                        Dim rawData As Byte()
                        Dim BackImage As MemoryStream
                        ' The picture is decoded from the bytes stored in the Image column. The
                        ' bitmap is disposed once it has been drawn.
                        rawData = CType(rcdset.Item("image"), Byte())
                        BackImage = New MemoryStream(rawData)

                        Dim TempBitmap As Bitmap = New Bitmap(New MemoryStream(rawData))
                        BackImage.Close()

                        X_Axsis = rcdset.Item("Xval")
                        Y_axsis = rcdset.Item("yval")
                        width = rcdset.Item("Width")
                        height = rcdset.Item("Height")

                        If IsDBNull(rcdset.Item("AutoSize")) Then
                            objGraphic.DrawImage(TempBitmap, X_Axsis, Y_axsis, width, height)
                        Else

                            Select Case CInt(rcdset.Item("AutoSize"))
                                Case 1
                                    objGraphic.DrawImage(TempBitmap, X_Axsis, Y_axsis, width, height)
                                Case 0
                                    Dim newPic As Bitmap = TempBitmap
                                    Dim newPicHeight As Integer
                                    Dim newPicWidth As Integer

                                    ' The picture is first fitted to the height, then to the
                                    ' width. A 400x200 picture in a 100x100 box becomes 200x100
                                    ' after the height step and 100x50 after the width step. The
                                    ' "/" results are Doubles, rounded when they are assigned to
                                    ' the Integer variables.
                                    If newPic.Height > height Then
                                        newPicHeight = height
                                        newPicWidth = height / newPic.Height * newPic.Width
                                    Else
                                        newPicHeight = newPic.Height
                                        newPicWidth = newPic.Width
                                    End If

                                    If newPicWidth > width Then
                                        newPicHeight = width / newPicWidth * newPicHeight
                                        newPicWidth = width
                                    End If

                                    objGraphic.DrawImage(TempBitmap, X_Axsis, Y_axsis, newPicWidth, newPicHeight)

                                    newPic = Nothing

                                Case Else

                                    Dim newPic As Bitmap = TempBitmap
                                    Dim newPicHeight As Integer
                                    Dim newPicWidth As Integer

                                    If newPic.Height > height Then
                                        newPicHeight = height
                                        newPicWidth = height / newPic.Height * newPic.Width
                                    Else
                                        newPicHeight = newPic.Height
                                        newPicWidth = newPic.Width
                                    End If

                                    If newPicWidth > width Then
                                        newPicHeight = width / newPicWidth * newPicHeight
                                        newPicWidth = width
                                    End If

                                    ' The centering offsets use integer division. For the 100x50
                                    ' result in a 100x100 box they are (100-100)\2 = 0 and
                                    ' (100-50)\2 = 25, so the picture is drawn at X and Y+25.
                                    Dim ImageFit As New Rectangle((X_Axsis + ((width - newPicWidth) \ 2)), (Y_axsis + ((height - newPicHeight) \ 2)), newPicWidth, newPicHeight)

                                    objGraphic.DrawImage(TempBitmap, ImageFit)

                                    newPic = Nothing

                            End Select

                        End If

                        TempBitmap.Dispose()

                    End While

                    rcdset.Close()

                End Using

            End Using

        Catch exp As Exception
            Console.WriteLine(exp.ToString)
            viewMAXLog.WriteToLog(belvaRaModule, strDBConnection, "ERROR > " & exp.ToString)
        End Try

        Return objGraphic

    End Function

    ''' <summary>
    ''' Works like GetDefaultTemplateText, but treats a DefValue that starts with "#{" as token
    ''' text. If that text contains a page-level token, it is filled in and drawn once. If it
    ''' contains none, it is a row template and is handed to WriteEventDetails to draw once per item
    ''' of the page.
    ''' </summary>
    Private Shared Function GetTemplateText(ByVal belvaRaModule As String, ByVal strDBConnection As String, ByVal intTemplateID As Integer, ByVal intCurrentPage As Integer, ByVal objGraphic As Graphics, ByVal datReference As DateTime, ByVal intRowsHeight As Integer) As Graphics

        Dim cmd As SqlCommand
        Dim i As Integer = 0
        Dim strDisplayID As String = ""
        Dim strSQL As String = ""

        Try

            Using cn As New SqlConnection(strDBConnection)

                cn.Open()

                strSQL = "select "
                strSQL = strSQL & "ID, name, DefValue, "
                strSQL = strSQL & "Xval, YVal, bcolor, fcolor, Width, Height,  "
                strSQL = strSQL & "fontsize, fontname, fontstyle, TextAlign "
                strSQL = strSQL & "from NVTempText "
                strSQL = strSQL & "where NVTemplateID = " & intTemplateID

                cmd = New SqlCommand(strSQL, cn)

                Using rcdset = cmd.ExecuteReader()

                    While rcdset.Read

                        strDisplayID = intTemplateID.ToString

                        Dim Col As Color = Color.FromArgb(rcdset.Item("fcolor"))
                        Dim fcolor As SolidBrush = New SolidBrush(Col)

                        Dim strFont As String = rcdset.Item("fontname").ToString
                        Dim intFontSize As Integer = rcdset.Item("fontsize")
                        Dim fsyFontStyle As FontStyle = [Enum].Parse(GetType(FontStyle), CStr(rcdset.Item("fontstyle")))
                        Dim myfont As Font = New Font(strFont, intFontSize, fsyFontStyle, GraphicsUnit.Point)

                        objGraphic.InterpolationMode = InterpolationMode.HighQualityBicubic
                        objGraphic.SmoothingMode = SmoothingMode.AntiAlias

                        objGraphic.TextRenderingHint = TextRenderingHint.AntiAlias

                        Dim height As Integer = rcdset.Item("Height")
                        Dim width As Integer = rcdset.Item("Width")
                        Dim X_Axsis As Integer = rcdset.Item("xval")
                        Dim Y_Axsis As Integer = rcdset.Item("yval")

                        Dim BoxRectangle As New RectangleF(X_Axsis, Y_Axsis, width, height)

                        Dim drawFormat As New StringFormat()
                        Select Case CInt(rcdset.Item("TextAlign"))
                            Case 1, 16, 256
                                drawFormat.Alignment = StringAlignment.Near
                            Case 2, 32, 512
                                drawFormat.Alignment = StringAlignment.Center
                            Case 4, 64, 1024
                                drawFormat.Alignment = StringAlignment.Far
                        End Select

                        Select Case CInt(rcdset.Item("TextAlign"))
                            Case 1, 2, 4
                                drawFormat.LineAlignment = StringAlignment.Near
                            Case 16, 32, 64
                                drawFormat.LineAlignment = StringAlignment.Center
                            Case 256, 512, 1024
                                drawFormat.LineAlignment = StringAlignment.Far
                        End Select

                        Dim Col2 As Color = Color.FromArgb(rcdset.Item("bcolor"))
                        Dim mybrush As SolidBrush = New SolidBrush(Col2)
                        objGraphic.FillRectangle(mybrush, BoxRectangle)

                        Dim strDraw As String = rcdset.Item("DefValue").ToString
                        Dim bolNormalText As Boolean = True

                        ' This path needs "#{" as a prefix, not just "#". A value like "#Today" is
                        ' drawn literally, including its "#".
                        If strDraw.StartsWith("#{") Then

                            ' bolNormalText turns False here and back to True when any page-level
                            ' token is found, so one field cannot mix page tokens with row tokens.
                            ' For example, "#{$PageNumber}/{$LastPage}" on page 2 of 3 draws "2/3"
                            ' once. "#{RoomName} {TimeFrom}" matches no page token and is drawn
                            ' per item.
                            bolNormalText = False
                            strDraw = strDraw.TrimStart("#"c)

                            If InStr(strDraw, "{$Today}") > 0 Then
                                strDraw = strDraw.Replace("{$Today}", datReference.ToShortDateString)
                                bolNormalText = True
                            End If

                            If InStr(strDraw, "{$Today(long)}") > 0 Then
                                strDraw = strDraw.Replace("{$Today(long)}", datReference.ToLongDateString)
                                bolNormalText = True
                            End If

                            If InStr(strDraw, "{$Timestamp}") > 0 Then
                                ' {$Timestamp} uses the current clock time, unlike the {$Today}
                                ' tokens, which use datReference.
                                strDraw = strDraw.Replace("{$Timestamp}", Now.ToString)
                                bolNormalText = True
                            End If

                            If InStr(strDraw, "{$PageNumber}") > 0 Then
                                strDraw = strDraw.Replace("{$PageNumber}", intCurrentPage.ToString)
                                bolNormalText = True
                            End If

                            If InStr(strDraw, "{$LastPage}") > 0 Then
                                strDraw = strDraw.Replace("{$LastPage}", intPageCount.ToString)
                                bolNormalText = True
                            End If

                            If InStr(strDraw, "{$Sequence}") > 0 Then
                                ' The sign string has one character per page, drawn in Wingdings
                                ' at the field's size and style. The current page gets code 139+i
                                ' and every other page 128+i. For 3 pages with page 2 current, the
                                ' codes are 129, 141 and 131, converted by Chr through the current
                                ' ANSI code page.
                                myfont = New Font("Wingdings", intFontSize, fsyFontStyle)
                                Dim strSign As String = ""
                                For i = 1 To intPageCount
                                    If intCurrentPage = i Then
                                        strSign = strSign & Chr(139 + i)
                                    Else
                                        strSign = strSign & Chr(128 + i)
                                    End If
                                Next
                                strDraw = strDraw.Replace("{$Sequence}", strSign)
                                bolNormalText = True
                            End If

                            If InStr(strDraw, "{$InfoText1}") > 0 Then
                                strDraw = strDraw.Replace("{$InfoText1}", strInfoText(1))
                                bolNormalText = True
                            End If

                            If InStr(strDraw, "{$InfoText2}") > 0 Then
                                strDraw = strDraw.Replace("{$InfoText2}", strInfoText(2))
                                bolNormalText = True
                            End If

                            If InStr(strDraw, "{$InfoText3}") > 0 Then
                                strDraw = strDraw.Replace("{$InfoText3}", strInfoText(3))
                                bolNormalText = True
                            End If

                            If InStr(strDraw, "{$InfoText4}") > 0 Then
                                strDraw = strDraw.Replace("{$InfoText4}", strInfoText(4))
                                bolNormalText = True
                            End If

                            If InStr(strDraw, "{$InfoText5}") > 0 Then
                                strDraw = strDraw.Replace("{$InfoText5}", strInfoText(5))
                                bolNormalText = True
                            End If

                        End If

                        If bolNormalText Then
                            objGraphic.DrawString(strDraw, myfont, fcolor, BoxRectangle, drawFormat)
                        Else
                            ' strDraw has lost its leading "#" here. The result of
                            ' WriteEventDetails replaces objGraphic, and the rows of the following
                            ' fields are drawn through it.
                            objGraphic = WriteEventDetails(belvaRaModule, strDBConnection, objGraphic, strDraw, myfont, fcolor, BoxRectangle, drawFormat, datReference, intCurrentPage)
                        End If

                    End While

                    rcdset.Close()

                End Using

            End Using

        Catch exp As Exception
            Console.WriteLine(exp.ToString)
            viewMAXLog.WriteToLog(belvaRaModule, strDBConnection, "ERROR > " & exp.ToString)
        End Try

        Return objGraphic

    End Function

    ''' <summary>
    ''' Draws strDefaultValue once for each item of page intCurrentPage (1-based, intMaxRows items a
    ''' page) in belvaRaGroupItems, filling in the item's tokens. Rows start at BoxRectangle and move
    ''' down according to the group and row spacing.
    ''' </summary>
    Private Shared Function WriteEventDetails(ByVal belvaRaModule As String, ByVal strDBConnection As String, ByVal objGraphic As Graphics, ByVal strDefaultValue As String, ByVal myfont As Font, ByVal BrushCol As Brush, ByVal BoxRectangle As RectangleF, ByVal drawFormat As StringFormat, ByVal datReference As DateTime, ByVal intCurrentPage As Integer) As Graphics

        Dim intCounter As Integer = 0
        Dim intGroupID As Integer = -1
        Dim intYPosition As Integer = 0
        Dim strString As String

        Try

            strString = strDefaultValue

            ' The slice covers indices (page-1)*intMaxRows up to the smaller of page*intMaxRows
            ' and the item count, minus one. With 7 items and 3 per page, page 3 covers only index
            ' 6. A page beyond the items draws nothing.
            For intCounter = (intCurrentPage - 1) * intMaxRows To System.Math.Min(intCurrentPage * intMaxRows, belvaRaGroupItems.Count) - 1

                Dim strRowDisplayText As String
                ' Every "#" in the template is removed, not only the leading one, so a "#" cannot
                ' appear in row text.
                strRowDisplayText = strString.Replace("#", "")

                ' When the template has both {TimeFrom} and {TimeTo} and an item starts and ends
                ' at the same moment, the whole row text is cleared. The row still takes its
                ' vertical slot below.
                If InStr(strString, "{TimeFrom}") > 0 And InStr(strString, "{TimeTo}") > 0 Then
                    If belvaRaGroupItems.Item(intCounter).DateTimeFrom = belvaRaGroupItems.Item(intCounter).DateTimeTo Then
                        strRowDisplayText = ""
                    End If
                End If

                strRowDisplayText = strRowDisplayText.Replace("{RoomName}", belvaRaGroupItems.Item(intCounter).RoomName)

                If Not IsDBNull(belvaRaGroupItems.Item(intCounter).RoomText) Then
                    strRowDisplayText = strRowDisplayText.Replace("{RoomText}", belvaRaGroupItems.Item(intCounter).RoomText)
                Else
                    strRowDisplayText = strRowDisplayText.Replace("{RoomText}", "")
                End If

                If Not IsDBNull(belvaRaGroupItems.Item(intCounter).RoomSymbol) Then
                    strRowDisplayText = strRowDisplayText.Replace("{RoomSymbol}", belvaRaGroupItems.Item(intCounter).RoomSymbol)
                Else
                    strRowDisplayText = strRowDisplayText.Replace("{RoomSymbol}", "")
                End If

                If Not IsDBNull(belvaRaGroupItems.Item(intCounter).DateTimeFrom) Then
                    ' Times are printed in 24-hour "HH:mm" form, while {DateFrom} and {DateTo} use
                    ' the short date pattern of the current culture.
                    strRowDisplayText = strRowDisplayText.Replace("{TimeFrom}", belvaRaGroupItems.Item(intCounter).DateTimeFrom.ToString("HH:mm"))
                Else
                    strRowDisplayText = strRowDisplayText.Replace("{TimeFrom}", "")
                End If

                If Not IsDBNull(belvaRaGroupItems.Item(intCounter).DateTimeTo) Then
                    strRowDisplayText = strRowDisplayText.Replace("{TimeTo}", belvaRaGroupItems.Item(intCounter).DateTimeTo.ToString("HH:mm"))
                Else
                    strRowDisplayText = strRowDisplayText.Replace("{TimeTo}", "")
                End If

                If Not IsDBNull(belvaRaGroupItems.Item(intCounter).DateTimeFrom) Then
                    strRowDisplayText = strRowDisplayText.Replace("{DateFrom}", belvaRaGroupItems.Item(intCounter).DateTimeFrom.ToShortDateString)
                Else
                    strRowDisplayText = strRowDisplayText.Replace("{DateFrom}", "")
                End If

                If Not IsDBNull(belvaRaGroupItems.Item(intCounter).DateTimeTo) Then
                    strRowDisplayText = strRowDisplayText.Replace("{DateTo}", belvaRaGroupItems.Item(intCounter).DateTimeTo.ToShortDateString)
                Else
                    strRowDisplayText = strRowDisplayText.Replace("{DateTo}", "")
                End If

                If Not IsDBNull(belvaRaGroupItems.Item(intCounter).DisplayText1) Then
                    strRowDisplayText = strRowDisplayText.Replace("{GroupDisplayText1}", belvaRaGroupItems.Item(intCounter).DisplayText1)
                Else
                    ' When the value is missing, the display text tokens become a single space
                    ' instead of an empty string.
                    strRowDisplayText = strRowDisplayText.Replace("{GroupDisplayText1}", " ")
                End If

                If Not IsDBNull(belvaRaGroupItems.Item(intCounter).DisplayText2) Then
                    strRowDisplayText = strRowDisplayText.Replace("{GroupDisplayText2}", belvaRaGroupItems.Item(intCounter).DisplayText2)
                Else
                    strRowDisplayText = strRowDisplayText.Replace("{GroupDisplayText2}", " ")
                End If

                If Not IsDBNull(belvaRaGroupItems.Item(intCounter).DisplayText3) Then
                    strRowDisplayText = strRowDisplayText.Replace("{GroupDisplayText3}", belvaRaGroupItems.Item(intCounter).DisplayText3)
                Else
                    strRowDisplayText = strRowDisplayText.Replace("{GroupDisplayText3}", " ")
                End If

                If InStr(strRowDisplayText, "{marker}", CompareMethod.Text) > 0 Then
                    If Not IsDBNull(belvaRaGroupItems.Item(intCounter).Marker) Then
                        ' The Marker value is used as a character code drawn in the font named
                        ' "belvaRa" at the current size. myfont is reassigned here, so all
                        ' following rows also use that font.
                        strRowDisplayText = strRowDisplayText.Replace("{Marker}", ChrW(CInt(belvaRaGroupItems.Item(intCounter).Marker)))
                        myfont = New Font("belvaRa", myfont.Size)
                    Else
                        strRowDisplayText = strRowDisplayText.Replace("{Marker}", "")
                    End If
                End If

                ' "<br>" becomes a line break, so one row template can span several lines inside
                ' its box.
                strRowDisplayText = strRowDisplayText.Replace("<br>", ControlChars.CrLf)

                ' BoxRectangle is a structure passed ByVal, so these moves do not affect the
                ' caller, and each page starts at the field's own Y. With Y=100, Height=40,
                ' intRowsHeight 0 and a section height of 60, two rows of group A go to 100 and
                ' 141, and the next group's first row goes to 201. The first item gets no section
                ' offset, because intGroupID starts at -1.
                If intGroupID <> belvaRaGroupItems.Item(intCounter).ID Then
                    intYPosition = BoxRectangle.Y
                    If intGroupID > 0 Then
                        BoxRectangle.Y = intYPosition + intGroupSectionHeight
                    End If
                    intGroupID = belvaRaGroupItems.Item(intCounter).ID
                Else
                    ' This reads the shared intRowsHeight, the value GetTemplate loaded for the
                    ' terminal.
                    If intRowsHeight > 0 Then
                        BoxRectangle.Y = BoxRectangle.Y + intRowsHeight
                    Else
                        BoxRectangle.Y = BoxRectangle.Y + BoxRectangle.Height + 1
                    End If
                End If

                ' Each row is drawn into a box of the field's full height. When the step is
                ' smaller than that height, neighbouring rows can overlap.
                objGraphic.DrawString(strRowDisplayText, myfont, BrushCol, BoxRectangle, drawFormat)

            Next

            Return objGraphic

        Catch exp As Exception
            Console.WriteLine(exp.ToString)
            viewMAXLog.WriteToLog(belvaRaModule, strDBConnection, "ERROR > " & exp.ToString)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Draws "DEMO" twice in 100-point bold Tahoma: first in black, then in white, both at alpha 48
    ''' and two pixels apart. The 600x400 box is centered using Rect.Right and Rect.Bottom. For a
    ''' 1920x1080 rectangle, the first copy's box starts at 659,339 and the second at 661,341.
    ''' </summary>
    Private Shared Function WriteDemoText(ByVal belvaRaModule As String, ByVal strDBConnection As String, ByVal objGraphic As Graphics, ByVal Rect As Rectangle) As Graphics

        Try

            objGraphic.InterpolationMode = InterpolationMode.HighQualityBicubic
            objGraphic.SmoothingMode = SmoothingMode.AntiAlias
            objGraphic.TextRenderingHint = TextRenderingHint.AntiAlias

            Dim numH1 As Integer = 400
            Dim numW1 As Integer = 600
            Dim drawFormat As New StringFormat()
            drawFormat.Alignment = StringAlignment.Center
            drawFormat.LineAlignment = StringAlignment.Center
            Dim fontvm As New Font("Tahoma", 100, FontStyle.Bold)

            Dim numY As Integer = Int((Rect.Bottom - numH1) / 2) - 1
            Dim numX As Integer = Int((Rect.Right - numW1) / 2) - 1
            Dim Brushvm As New SolidBrush(Color.FromArgb(48, 0, 0, 0))
            Dim textBox As New RectangleF(numX, numY, numW1, numH1)
            objGraphic.DrawString("DEMO", fontvm, Brushvm, textBox, drawFormat)

            numY = Int((Rect.Bottom - numH1) / 2) + 1
            numX = Int((Rect.Right - numW1) / 2) + 1
            Dim Brush1nfo As New SolidBrush(Color.FromArgb(48, 255, 255, 255))
            textBox = New RectangleF(numX, numY, numW1, numH1)
            objGraphic.DrawString("DEMO", fontvm, Brush1nfo, textBox, drawFormat)

            Return objGraphic

        Catch exp As Exception
            viewMAXLog.WriteToLog(belvaRaModule, strDBConnection, "ERROR > " & exp.ToString)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Encodes the bitmap as JPEG at quality 95, using the encoder that
    ''' viewMAXDrawing.GetEncoderInfo finds for "image/jpeg". It inserts the bytes into NVImages
    ''' with Type vmPublicScreen and returns the new row ID, or -1 when any step throws.
    ''' </summary>
    Private Shared Function AddSingleImage(ByVal belvaRaModule As String, ByVal strDBConnection As String, ByVal TmpBitmap As Bitmap, ByVal strImageName As String) As Integer

        Dim BackImage As MemoryStream
        Dim i As Integer = 0
        Dim intImageID As Integer = -1
        Dim strSQL As String = ""

        BackImage = New MemoryStream

        Try

            Using cn As New SqlConnection(strDBConnection)

                cn.Open()

                Dim myEncoderParameters As New EncoderParameters(1)
                Dim myEncoderParameter As New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 95L)
                myEncoderParameters.Param(0) = myEncoderParameter
                Dim myImageCodecInfo As ImageCodecInfo = viewMAXDrawing.GetEncoderInfo("image/jpeg")

                TmpBitmap.Save(BackImage, myImageCodecInfo, myEncoderParameters)

                Dim rawData As Byte()
                rawData = BackImage.ToArray()

                BackImage.Close()

                strSQL = "insert "
                strSQL = strSQL & "into NVImages "
                strSQL = strSQL & "(NVTerminalID, Type, Image, Name) "
                strSQL = strSQL & "values "
                strSQL = strSQL & "(@NVTerminalID, @Type, @Image, @Name); "
                ' The same batch selects the row whose ID equals @@IDENTITY, the last identity
                ' value produced on this connection. That value is the row inserted just before.
                strSQL = strSQL & "select ID from NVImages where ID = @@IDENTITY "

                Using cmd As New SqlCommand(strSQL, cn)

                    With cmd
                        .Parameters.Add(New SqlParameter("@NVTerminalID", SqlDbType.BigInt)).Value = intTerminalID
                        .Parameters.Add(New SqlParameter("@Type", SqlDbType.Int)).Value = viewMAXDrawing.ImageType.vmPublicScreen
                        .Parameters.Add(New SqlParameter("@Image", SqlDbType.Image)).Value = rawData
                        .Parameters.Add(New SqlParameter("@Name", SqlDbType.NVarChar)).Value = strImageName
                    End With

                    ' ExecuteScalar returns an Object, which is converted to Integer on
                    ' assignment. If no row comes back, the Nothing result converts to 0.
                    intImageID = cmd.ExecuteScalar()

                End Using

            End Using

        Catch exp As Exception
            Console.WriteLine(exp.ToString)
            viewMAXLog.WriteToLog(belvaRaModule, strDBConnection, "ERROR > " & exp.ToString)
        End Try

        Return intImageID

    End Function

    ''' <summary>
    ''' Queues one upload job for a stored image with Status "N" and Counter 0. DateTime_From is set
    ''' to datReference and the Note to the image name. The caller passes the job type, so the
    ''' default screen and the listing share this method. The job carries the current
    ''' strParameterXML.
    ''' </summary>
    Private Shared Sub AddSingleScreenToFTPuploader(ByVal belvaRaModule As String, ByVal strDBConnection As String, ByVal intImageID As Integer, ByVal strImageName As String, ByVal datReference As DateTime, ByVal intType As Integer)

        Dim strSQL As String = ""

        Try

            Using cn As New SqlConnection(strDBConnection)

                cn.Open()
                strSQL = "insert "
                strSQL = strSQL & "NVFTPUpload ("
                strSQL = strSQL & "DateTime_From, NVTerminalID, Type, "
                strSQL = strSQL & "NVImageID, Status, ParameterXML, "
                strSQL = strSQL & "Note, Counter) "
                strSQL = strSQL & "values ("
                strSQL = strSQL & "@DateTime_From, @NVTerminalID, @Type, "
                strSQL = strSQL & "@NVImageID, @Status, @ParameterXML, "
                strSQL = strSQL & "@Note, @Counter) "

                Using cmd As New SqlCommand(strSQL, cn)

                    With cmd
                        .Parameters.Add(New SqlParameter("@DateTime_From", SqlDbType.DateTime, 8)).Value = datReference
                        .Parameters.Add(New SqlParameter("@NVTerminalID", SqlDbType.Int)).Value = intTerminalID
                        .Parameters.Add(New SqlParameter("@Type", SqlDbType.Int)).Value = intType
                        .Parameters.Add(New SqlParameter("@Status", SqlDbType.Char)).Value = "N" 'wait
                        ' The Note parameter is declared with a size of 100 characters, unlike the
                        ' sequence job's Note, which has no size set.
                        .Parameters.Add(New SqlParameter("@Note", SqlDbType.VarChar, 100)).Value = strImageName
                        .Parameters.Add(New SqlParameter("@Counter", SqlDbType.Int)).Value = 0
                        .Parameters.Add(New SqlParameter("@NVImageID", SqlDbType.Int)).Value = intImageID
                        .Parameters.Add(New SqlParameter("@ParameterXML", SqlDbType.VarChar)).Value = strParameterXML
                    End With

                    cmd.ExecuteNonQuery()

                End Using

            End Using

        Catch exp As Exception
            Console.WriteLine(exp.ToString)
            viewMAXLog.WriteToLog(belvaRaModule, strDBConnection, "ERROR > " & exp.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Creates an NVSequences row of type vmPublicMultiScreen and returns its ID, or -1 on failure.
    ''' The blending type and time come from the shared fields; the time goes into Interval.
    ''' ImageCount is written later by UpdateSequence, after the last page.
    ''' </summary>
    Private Shared Function AddSequence(ByVal belvaRaModule As String, ByVal strDBConnection As String, ByVal strSequenceName As String) As Integer

        Dim i As Integer = 0
        Dim intMultiImageID As Integer = -1
        Dim strDisplayID As String = ""
        Dim strSQL As String = ""

        Try

            Using cn As New SqlConnection(strDBConnection)

                cn.Open()

                strSQL = "insert "
                strSQL = strSQL & "into NVSequences "
                strSQL = strSQL & "(NVTerminalID, Type, Name, BlendingType, Interval) "
                strSQL = strSQL & "values "
                strSQL = strSQL & "(@NVTerminalID, @Type, @Name, @BlendingType, @Interval); "
                strSQL = strSQL & "select ID from NVSequences where ID = @@IDENTITY "

                Using cmd As New SqlCommand(strSQL, cn)

                    With cmd
                        .Parameters.Add(New SqlParameter("@NVTerminalID", SqlDbType.BigInt)).Value = intTerminalID
                        .Parameters.Add(New SqlParameter("@Type", SqlDbType.Int)).Value = viewMAXDrawing.ImageType.vmPublicMultiScreen
                        .Parameters.Add(New SqlParameter("@Name", SqlDbType.NVarChar)).Value = strSequenceName
                        .Parameters.Add(New SqlParameter("@BlendingType", SqlDbType.Int)).Value = intBlendingType
                        .Parameters.Add(New SqlParameter("@Interval", SqlDbType.Int)).Value = intBlendingTime
                    End With

                    intMultiImageID = cmd.ExecuteScalar()

                End Using

            End Using

        Catch exp As Exception
            Console.WriteLine(exp.ToString)
            viewMAXLog.WriteToLog(belvaRaModule, strDBConnection, "ERROR > " & exp.ToString)
        End Try

        Return intMultiImageID

    End Function

    ''' <summary>
    ''' Sets the sequence's ImageCount to intPageCount, the number of listing pages drawn in this
    ''' pass. GetTemplateDetails calls it once, after storing the last page.
    ''' </summary>
    Private Shared Sub UpdateSequence(ByVal belvaRaModule As String, ByVal strDBConnection As String, ByVal intSequenceID As Integer)

        Dim strSQL As String = ""

        Try

            Using cn As New SqlConnection(strDBConnection)

                cn.Open()

                strSQL = "update "
                strSQL = strSQL & "NVSequences set "
                strSQL = strSQL & "ImageCount = " & intPageCount & " "
                strSQL = strSQL & "where ID = " & intSequenceID & " "

                Using cmd As New SqlCommand(strSQL, cn)

                    cmd.ExecuteNonQuery()

                End Using

            End Using

        Catch exp As Exception
            Console.WriteLine(exp.ToString)
            viewMAXLog.WriteToLog(belvaRaModule, strDBConnection, "ERROR > " & exp.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Encodes the bitmap the same way as AddSingleImage, but links the row to the sequence. It
    ''' stores intOrder as SequenceOrder and uses Type vmPublicMultiScreen. It returns the new image
    ''' ID, or -1 on failure.
    ''' </summary>
    Private Shared Function AddMultiImage(ByVal belvaRaModule As String, ByVal strDBConnection As String, ByVal intSequenceID As Integer, ByVal TmpBitmap As Bitmap, ByVal strImageName As String, ByVal intOrder As Integer) As Integer

        Dim BackImage As MemoryStream
        Dim i As Integer = 0
        Dim intImageID As Integer = -1
        Dim strSQL As String = ""

        BackImage = New MemoryStream

        Try

            Using cn As New SqlConnection(strDBConnection)

                cn.Open()

                Dim myEncoderParameters As New EncoderParameters(1)
                Dim myEncoderParameter As New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 95L)
                myEncoderParameters.Param(0) = myEncoderParameter
                Dim myImageCodecInfo As ImageCodecInfo = viewMAXDrawing.GetEncoderInfo("image/jpeg")

                TmpBitmap.Save(BackImage, myImageCodecInfo, myEncoderParameters)

                Dim rawData As Byte()
                rawData = BackImage.ToArray()

                BackImage.Close()

                strSQL = "insert "
                strSQL = strSQL & "into NVImages "
                strSQL = strSQL & "(NVTerminalID, NVSequenceID, Type, Image, Name, SequenceOrder) "
                strSQL = strSQL & "values "
                strSQL = strSQL & "(@NVTerminalID, @NVSequenceID, @Type, @Image, @Name, @SequenceOrder); "
                strSQL = strSQL & "select ID from NVImages where ID = @@IDENTITY "

                Using cmd As New SqlCommand(strSQL, cn)

                    With cmd
                        .Parameters.Add(New SqlParameter("@NVTerminalID", SqlDbType.BigInt)).Value = intTerminalID
                        .Parameters.Add(New SqlParameter("@NVSequenceID", SqlDbType.BigInt)).Value = intSequenceID
                        .Parameters.Add(New SqlParameter("@Type", SqlDbType.Int)).Value = viewMAXDrawing.ImageType.vmPublicMultiScreen
                        .Parameters.Add(New SqlParameter("@Image", SqlDbType.Image)).Value = rawData
                        .Parameters.Add(New SqlParameter("@Name", SqlDbType.NVarChar)).Value = strImageName
                        .Parameters.Add(New SqlParameter("@SequenceOrder", SqlDbType.BigInt)).Value = intOrder
                    End With

                    intImageID = cmd.ExecuteScalar()

                End Using

            End Using

        Catch exp As Exception
            Console.WriteLine(exp.ToString)
            viewMAXLog.WriteToLog(belvaRaModule, strDBConnection, "ERROR > " & exp.ToString)
        End Try

        Return intImageID

    End Function

    ''' <summary>
    ''' Queues one upload job for a whole sequence. It sets NVSequenceID instead of NVImageID and
    ''' uses Type vmPublicMultiScreen, with the same status, counter and parameter XML as the
    ''' single-screen job.
    ''' </summary>
    Private Shared Sub AddMultiScreenToFTPuploader(ByVal belvaRaModule As String, ByVal strDBConnection As String, ByVal intSequenceID As Integer, ByVal strImageName As String, ByVal datReference As DateTime)

        Dim strSQL As String = ""

        Try

            Using cn As New SqlConnection(strDBConnection)

                cn.Open()
                strSQL = "insert "
                strSQL = strSQL & "NVFTPUpload ("
                strSQL = strSQL & "DateTime_From, NVTerminalID, Type, "
                strSQL = strSQL & "NVSequenceID, Status, ParameterXML, "
                strSQL = strSQL & "Note, Counter) "
                strSQL = strSQL & "values ("
                strSQL = strSQL & "@DateTime_From, @NVTerminalID, @Type, "
                strSQL = strSQL & "@NVSequenceID, @Status, @ParameterXML, "
                strSQL = strSQL & "@Note, @Counter) "

                Using cmd As New SqlCommand(strSQL, cn)

                    With cmd
                        .Parameters.Add(New SqlParameter("@DateTime_From", SqlDbType.DateTime, 8)).Value = datReference
                        .Parameters.Add(New SqlParameter("@NVTerminalID", SqlDbType.Int)).Value = intTerminalID
                        .Parameters.Add(New SqlParameter("@Type", SqlDbType.Int)).Value = viewMAXDrawing.ImageType.vmPublicMultiScreen
                        .Parameters.Add(New SqlParameter("@Status", SqlDbType.Char)).Value = "N" 'wait
                        .Parameters.Add(New SqlParameter("@Note", SqlDbType.VarChar)).Value = strImageName
                        .Parameters.Add(New SqlParameter("@Counter", SqlDbType.Int)).Value = 0
                        .Parameters.Add(New SqlParameter("@NVSequenceID", SqlDbType.Int)).Value = intSequenceID
                        .Parameters.Add(New SqlParameter("@ParameterXML", SqlDbType.VarChar)).Value = strParameterXML
                    End With

                    cmd.ExecuteNonQuery()

                End Using

            End Using

        Catch exp As Exception
            Console.WriteLine(exp.ToString)
            viewMAXLog.WriteToLog(belvaRaModule, strDBConnection, "ERROR > " & exp.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Removes, for one terminal, every image, sequence and upload job whose type is one of the
    ''' three screen types this class produces; rows of other types are left alone. The three
    ''' deletes run one after another on one connection without a transaction. If a later delete
    ''' fails, the earlier ones stay done.
    ''' </summary>
    Public Shared Sub DeleteOldFTPjobs(ByVal belvaRaModule As String, ByVal strDBConnection As String, ByVal intTerminalID As Integer)

        Dim i As Integer = 0
        Dim strSQL As String = ""

        Try

            Using cn As New SqlConnection(strDBConnection)

                cn.Open()

                strSQL = "delete "
                strSQL = strSQL & "from NVImages "
                strSQL = strSQL & "where (Type = " & viewMAXDrawing.ImageType.vmPublicScreen & " "
                strSQL = strSQL & "or Type = " & viewMAXDrawing.ImageType.vmPublicMultiScreen & " "
                strSQL = strSQL & "or Type = " & viewMAXDrawing.ImageType.vmPublicDefaultScreen & ") "
                strSQL = strSQL & "and NVTerminalID = " & intTerminalID & " "

                Using cmd As New SqlCommand(strSQL, cn)
                    i = cmd.ExecuteNonQuery()
                End Using

                ' This form of DELETE names the target table and then repeats it in a FROM clause.
                ' With a single table, it removes the same rows as a plain delete.
                strSQL = "delete NVSequences "
                strSQL = strSQL & "from NVSequences "
                strSQL = strSQL & "where (Type = " & viewMAXDrawing.ImageType.vmPublicScreen & " "
                strSQL = strSQL & "or Type = " & viewMAXDrawing.ImageType.vmPublicMultiScreen & " "
                strSQL = strSQL & "or Type = " & viewMAXDrawing.ImageType.vmPublicDefaultScreen & ") "
                strSQL = strSQL & "and NVTerminalID = " & intTerminalID & " "

                Using cmd As New SqlCommand(strSQL, cn)
                    i = cmd.ExecuteNonQuery()
                End Using

                strSQL = "delete "
                strSQL = strSQL & "from NVFTPUpload "
                strSQL = strSQL & "where (Type = " & viewMAXDrawing.ImageType.vmPublicScreen & " "
                strSQL = strSQL & "or Type = " & viewMAXDrawing.ImageType.vmPublicMultiScreen & " "
                strSQL = strSQL & "or Type = " & viewMAXDrawing.ImageType.vmPublicDefaultScreen & ") "
                strSQL = strSQL & "and NVTerminalID = " & intTerminalID & " "

                Using cmd As New SqlCommand(strSQL, cn)
                    i = cmd.ExecuteNonQuery()
                End Using

            End Using

        Catch exp As Exception
            Console.WriteLine(exp.ToString)
            viewMAXLog.WriteToLog(belvaRaModule, strDBConnection, "ERROR > " & exp.ToString)
        End Try

    End Sub

    Private Shared Sub GetInfoText(ByVal belvaRaModule As String, ByVal strDBConnection As String, ByVal datReference As DateTime, ByVal intTerminalID As Integer)

        'initialize InfoText array
        ReDim strInfoText(5)

        ' ReDim without Preserve sets all six entries back to Nothing. When no schedule matches,
        ' the info tokens are replaced with Nothing, and String.Replace then removes them from the
        ' text.
        Dim cmd As SqlCommand
        Dim strSQL As String = ""

        Try

            Using cn As New SqlConnection(strDBConnection)

                cn.Open()

                strSQL = "select "
                strSQL = strSQL & "InfoText1, InfoText2, InfoText3, InfoText4, InfoText5, Published "
                strSQL = strSQL & "from NVInfoText, NVInfoTextSchedule, NVTerminal "
                strSQL = strSQL & "where NVInfoTextSchedule.NVTerminalID = NVTerminal.ID "
                strSQL = strSQL & "and NVInfoTextSchedule.NVInfoTextID = NVInfoText.ID "
                strSQL = strSQL & "and NVInfoTextSchedule.NVTerminalID = " & intTerminalID & " "
                ' The time window uses the same fixed-width style 120 string comparison as the
                ' event query. A schedule counts when it started at or before datReference and
                ' ends after it. Published and AllowInfoText must both be 1.
                strSQL = strSQL & "and (CONVERT(varchar,Datetime_From,120) <= '" & Format(datReference, "yyyy-MM-dd HH:mm:ss") & "') "
                strSQL = strSQL & "and (CONVERT(varchar,Datetime_To,120) > '" & Format(datReference, "yyyy-MM-dd HH:mm:ss") & "') "
                strSQL = strSQL & "and Published = 1 "
                strSQL = strSQL & "and AllowInfoText = 1 "
                strSQL = strSQL & "order by DateTime_From "

                cmd = New SqlCommand(strSQL, cn)

                Using rcdset = cmd.ExecuteReader()

                    ' Only the first row is read, so when several active schedules overlap, the
                    ' one with the earliest DateTime_From supplies all five texts.
                    If rcdset.Read Then

                        strInfoText(1) = rcdset.Item("InfoText1").ToString
                        strInfoText(2) = rcdset.Item("InfoText2").ToString
                        strInfoText(3) = rcdset.Item("InfoText3").ToString
                        strInfoText(4) = rcdset.Item("InfoText4").ToString
                        strInfoText(5) = rcdset.Item("InfoText5").ToString

                    End If

                    rcdset.Close()

                End Using

            End Using

        Catch exp As Exception
            Console.WriteLine(exp.ToString)
            viewMAXLog.WriteToLog(belvaRaModule, strDBConnection, "ERROR > " & exp.ToString)
        End Try

    End Sub

End Class
