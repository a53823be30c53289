Imports System.Drawing
Imports talvaTix
Imports talvaTix.viewMAXDrawing
Imports Xunit

''' <summary>Public, group and cluster terminals through belvaRaScreen.Displays, as 006 viewMAXInterface runs it.</summary>
Public Class ListScreenTests
    Inherits Harness

    Public Sub New(ByVal db As ViewMAXDatabase)
        MyBase.New(db)
    End Sub

    ''' <summary>Two rooms, each with an event listed publicly from half an hour ago for an hour and a half.</summary>
    Private Function EventRooms() As Integer()
        Dim rooms(1) As Integer
        For i As Integer = 0 To 1
            ' Each room is inserted directly rather than through Terminal, so no terminal belongs
            ' to it and Changed stays 0; DispOrder takes the loop index, 0 and then 1.
            rooms(i) = Insert("insert into NVRoom (Name, DispOrder, NVTemplateID, Changed) values (@p0, @p1, 0, 0)", "Hall " & i, i)
            ' Board writes the same range into the board, event and public times, so each event
            ' runs from datNow minus 30 minutes to datNow plus 60 minutes; that end is the time
            ' the tests later expect for the follow-up job.
            Board(rooms(i), 0, "Event " & i, datNow.AddMinutes(-30), datNow.AddMinutes(60))
        Next
        Return rooms
    End Function

    <Fact>
    Public Sub PublicDisplayListsEventsOnOnePageOrOnSeveral()
        Dim rooms() As Integer = EventRooms()
        ' The default screen template, shared by both terminals and shown once the events have
        ' ended.
        Dim intDefault As Integer = Template("{$Today}")
        Dim intOnePage As Integer = Terminal("Lobby", 1, Template("{RoomName} {BigDisplayText1}"), intDefault)
        ' Only this template sets MaxRowsPerScreen to 1, so the same two events that share one
        ' page on Lobby need two pages here.
        Dim intPaged As Integer = Terminal("Foyer", 1, Template("{RoomName} {BigDisplayText1}", 1), intDefault)
        For Each intTerminal As Integer In {intOnePage, intPaged}
            For Each intRoom As Integer In rooms
                ' Both terminals list both rooms, so each has two events to show.
                Exec("insert into NVTermiRoom (NVTerminalID, NVRoomID, Direction) values (@p0, @p1, 'left')", intTerminal, intRoom)
            Next
        Next

        ' The object built here is not kept; the Shared update call that follows relies on it
        ' having been built first, as the harness keeps 005's settings in Shared fields.
        Displays()
        belvaRaScreen.Displays.UpdatePublicDisplays(0)

        ' Now both events on one page; when they end, the terminal's default screen.
        Dim jobs As List(Of Object()) = Uploads(intOnePage)
        ' Uploads orders by DateTime_From, so the list screen comes first and the end-of-event
        ' screen second, and that second job carries the type vmAdPanels.
        Assert.Equal({ImageType.vmPublicScreen, ImageType.vmAdPanels}, jobs.Select(Function(r) CType(r(1), ImageType)).ToArray())
        ' The window starts a minute before datNow because datNow was cut to whole seconds and the
        ' job is due at once.
        Assert.InRange(CDate(jobs(0)(3)), datNow.AddMinutes(-1), Now)
        ' Compared as "s" strings, to the second, because the datetime columns keep whole seconds.
        Assert.Equal(datNow.AddMinutes(60).ToString("s"), CDate(jobs(1)(3)).ToString("s"))
        AssertScreen(jobs(0)(4))
        AssertScreen(jobs(1)(4))

        ' One event per page: a sequence of two images.
        jobs = Uploads(intPaged)
        ' Column 6 is NVSequenceID: the paged terminal's job points to a sequence of images rather
        ' than to one image.
        Assert.Equal(ImageType.vmPublicMultiScreen, CType(jobs(0)(1), ImageType))
        Dim pages As List(Of Object()) = Rows("select ID, SequenceOrder from NVImages where NVSequenceID = @p0 order by SequenceOrder", jobs(0)(6))
        Assert.Equal({1, 2}, pages.Select(Function(r) CInt(r(1))).ToArray())
        ' ImageCount on the sequence must agree with the two NVImages rows numbered 1 and 2.
        Assert.Equal(2, CInt(Scalar("select ImageCount from NVSequences where ID = @p0", jobs(0)(6))))
        AssertScreen(pages(0)(0))
        AssertScreen(pages(1)(0))
    End Sub

    <Fact>
    Public Sub MovieTokenQueuesMovieWithFtpOrSmilParameters()
        Dim intTemplate As Integer = Template("{$Today}")
        ' A second field whose value is the movie placeholder, at 40,200 with a size of 640 x 360;
        ' the NVMovies row and the SMIL region are expected to repeat exactly these numbers.
        Exec("insert into NVTempText (NVTemplateID, Name, DefValue, XVal, YVal, Width, Height, bcolor, fcolor, fontsize, fontname, fontstyle, TextAlign) " &
             "values (@p0, 'Movie', '#{$Movie(http://media/clip.mp4)}', 40, 200, 640, 360, -1, -1, 10, 'DejaVu Sans', 'Regular', 1)", intTemplate)
        Dim intFtp As Integer = Terminal("Bar", 1, intTemplate, 0, 0)       ' protocol FTP
        Dim intSmil As Integer = Terminal("Spa", 1, intTemplate, 0, 1)      ' protocol SMIL (ad)
        ' No where clause, so both terminals get SendDef 0 and PlayerType 2; the expected
        ' PlayerType "2" in NVMovies comes from here.
        Exec("update NVTerminal set SendDef = 0, PlayerType = 2")

        Displays()
        belvaRaScreen.Displays.UpdatePublicDisplays(0)

        For Each intTerminal As Integer In {intFtp, intSmil}
            ' Single fails unless exactly one vmMovieSys job exists; column 8 is NVMovieID and
            ' column 7 is ParameterXML.
            Dim movie As Object() = Uploads(intTerminal).Single(Function(r) CInt(r(1)) = ImageType.vmMovieSys)
            Assert.InRange(CDate(movie(3)), datNow.AddMinutes(-1), Now)
            ' Each column is turned into a string, so numbers and text compare alike.
            Assert.Equal({"http://media/clip.mp4", "40", "200", "640", "360", "2"},
                         Rows("select URL, X, Y, Width, Height, PlayerType from NVMovies where ID = @p0", movie(8))(0).Select(Function(v) v.ToString()).ToArray())
            If intTerminal = intFtp Then
                Dim xml As New Xml.XmlDocument()
                ' For FTP, ParameterXML must parse as XML with a parameter root holding source and
                ' loop elements.
                xml.LoadXml(movie(7).ToString())
                Assert.Equal("http://media/clip.mp4", xml.SelectSingleNode("/parameter/source").InnerText)
                Assert.Equal("1", xml.SelectSingleNode("/parameter/loop").InnerText)
            Else
                ' For SMIL, the parameters are checked as substrings, so attribute order, quoting
                ' and spacing must match exactly.
                Assert.Contains("<region regionName=""overlay"" left=""40"" top=""200"" width=""640"" height=""360"" z-index=""2"" />", movie(7).ToString())
                Assert.Contains("<video src=""http://media/clip.mp4"" region=""overlay"" />", movie(7).ToString())
            End If
        Next
    End Sub
    <Fact>
    Public Sub GroupDisplayListsEachGroupWithItsEventsOrDefaultText()
        Dim rooms() As Integer = EventRooms()
        Dim intTerminal As Integer = Terminal("Hall", 4, Template("{RoomName} {GroupDisplayText1}"), Template("{$Today}"))
        Dim intPaged As Integer = Terminal("Gallery", 4, Template("{RoomName} {GroupDisplayText1}", 1), Template("{$Today}"))
        ' A template field holding only the info text placeholder, on a terminal with a published info text.
        Dim intInfo As Integer = Terminal("Foyer", 4, Template("{$InfoText1}"), Template("{$Today}"))
        Exec("update NVTerminal set AllowInfoText = 1 where ID = @p0", intInfo)
        ' The info text is published from an hour before datNow to two hours after it, so it
        ' covers the moment of rendering.
        Exec("insert into NVInfoTextSchedule (NVTerminalID, NVInfoTextID, DateTime_From, DateTime_To, Published) values (@p0, @p1, @p2, @p3, 1)",
             intInfo, Insert("insert into NVInfoText (InfoText1) values ('Welcome')"), datNow.AddHours(-1), datNow.AddHours(2))
        For i As Integer = 0 To 1
            ' GroupOrder follows the loop index, and every group gets the DefaultText 'Free'.
            Dim intGroup As Integer = Insert("insert into NVGroups (Name, DisplayName, DefaultText, GroupOrder) values (@p0, @p0, 'Free', @p1)", "Wing " & i, i)
            Exec("insert into NVTerminalGroups (NVTerminalID, NVGroupID) values (@p0, @p1)", intTerminal, intGroup)
            Exec("insert into NVTerminalGroups (NVTerminalID, NVGroupID) values (@p0, @p1)", intPaged, intGroup)
            Exec("insert into NVTerminalGroups (NVTerminalID, NVGroupID) values (@p0, @p1)", intInfo, intGroup)
            ' Only Wing 0 gets a room, rooms(0); Wing 1 has none and is expected to show its
            ' default text, and rooms(1) belongs to no group.
            If i = 0 Then Exec("insert into NVGroupsRooms (NVGroupID, NVRoomID) values (@p0, @p1)", intGroup, rooms(0))
        Next

        Displays()
        belvaRaScreen.Displays.UpdateGroupDisplays(0)

        ' The groups are listed now and, with their default text, once the event has ended.
        Dim jobs As List(Of Object()) = Uploads(intTerminal)
        ' Unlike the public display, both jobs here are list screens, because the groups stay
        ' listed with their default text after the event ends.
        Assert.Equal({ImageType.vmPublicScreen, ImageType.vmPublicScreen}, jobs.Select(Function(r) CType(r(1), ImageType)).ToArray())
        Assert.InRange(CDate(jobs(0)(3)), datNow.AddMinutes(-1), Now)
        Assert.Equal(datNow.AddMinutes(60).ToString("s"), CDate(jobs(1)(3)).ToString("s"))
        AssertScreen(jobs(0)(4))
        AssertScreen(jobs(1)(4))

        ' One row per page: each page shows its own group.
        Dim pages As List(Of Object()) = Rows("select Image from NVImages where NVSequenceID = @p0 order by SequenceOrder", Uploads(intPaged)(0)(6))
        Assert.Equal(2, pages.Count)
        ' With one row per page, the two groups give two pages, and differing bytes show each page
        ' holds its own content.
        Assert.NotEqual(CType(pages(0)(0), Byte()), CType(pages(1)(0), Byte()))
        ' That field holds only the info text placeholder, so ink in it comes from the published
        ' 'Welcome'.
        AssertScreen(Uploads(intInfo)(0)(4))
    End Sub

    <Fact>
    Public Sub ClusterDisplayPutsOnePageOnEachAllocatedTerminal()
        Dim rooms() As Integer = EventRooms()
        Dim intDefault As Integer = Template("{$Today}")
        ' Three cluster terminals of type 3 with template 0, each sending the shared default
        ' screen.
        Dim terminals() As Integer = Enumerable.Range(0, 3).Select(Function(i) Terminal("Stair " & i, 3, 0, intDefault)).ToArray()
        Dim intPages As Integer = Template("{RoomName} {BigDisplayText1}", 1)
        ' This area lies below the text field, from y 400 to 500; it must stay blank unless the
        ' overflow error is drawn.
        Dim rectError As New Rectangle(20, 400, 760, 100)
        Exec("insert into NVTempText (NVTemplateID, Name, DefValue, XVal, YVal, Width, Height, bcolor, fcolor, fontsize, fontname, fontstyle, TextAlign) " &
             "values (@p0, 'Error', '#{$Error}', @p1, @p2, @p3, @p4, @p5, @p6, 28, 'DejaVu Sans', 'Bold', 1)",
             intPages, rectError.X, rectError.Y, rectError.Width, rectError.Height, White, Black)
        ' The Allocation string is built as first:first,second; for terminal IDs 5, 6 and 7 it
        ' reads "5:5,6", and the test expects pages on 5 and 6 and the default screen on 7.
        Dim intCluster As Integer = Insert("insert into NVClusters (Name, Allocation, NVTemplateID) values ('Stairs', @p0, @p1)",
                                           terminals(0) & ":" & terminals(0) & "," & terminals(1), intPages)
        ' All three terminals join the cluster, although only the first two are named in
        ' Allocation.
        For Each intTerminal As Integer In terminals
            Exec("insert into NVClusterTerminals (NVClusterID, NVTerminalID) values (@p0, @p1)", intCluster, intTerminal)
        Next
        For Each intRoom As Integer In rooms
            Exec("insert into NVClusterRooms (NVClusterID, NVRoomID) values (@p0, @p1)", intCluster, intRoom)
        Next

        Displays()
        belvaRaScreen.Displays.UpdateClusterDisplays(0)

        ' Two pages for the two terminals of the second allocation, the default screen on the third, and default
        ' screens on all once the events have ended. Two pages fit two terminals, so no overflow error is shown.
        For i As Integer = 0 To 2
            Dim jobs As List(Of Object()) = Uploads(terminals(i))
            Assert.Equal({If(i < 2, ImageType.vmPublicScreen, ImageType.vmPublicDefaultScreen), ImageType.vmPublicDefaultScreen},
                         jobs.Select(Function(r) CType(r(1), ImageType)).ToArray())
            Assert.Equal(datNow.AddMinutes(60).ToString("s"), CDate(jobs(1)(3)).ToString("s"))
            AssertScreen(jobs(0)(4))
            ' No dark pixels in the error field means no overflow error was drawn.
            Assert.Equal(0, Ink(Picture(jobs(0)(4)), rectError))
        Next
    End Sub
End Class
