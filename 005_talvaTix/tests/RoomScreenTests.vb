Imports System.Drawing
Imports talvaTix
Imports Xunit

''' <summary>Room terminals through belvaRaScreen.Displays, as 006 viewMAXInterface and 004 frmEventOverview run it.</summary>
Public Class RoomScreenTests
    Inherits Harness

    Public Sub New(ByVal db As ViewMAXDatabase)
        MyBase.New(db)
    End Sub

    <Fact>
    Public Sub RoomBoardRendersCurrentAndNextEvent()
        ' This template is linked below as the main template's NVNextEventTemplateID, and its
        ' placeholder names the following event's text.
        Dim intNext As Integer = Template("Next: {>$RoomDisplayText1}")
        Dim intTemplate As Integer = Template("{$RoomDisplayText1}", 0, intNext)
        Dim intRoom As Integer
        ' intRoom is passed ByRef and receives the new room's ID, which the boards below use.
        Dim intTerminal As Integer = Terminal("A", 0, intTemplate, Template("{RoomName}"), 0, intRoom)
        ' A terminal without a parent ID in another changed room does not stop the boards of the others.
        Exec("update NVTerminal set NVParentTerminalID = NULL where ID = @p0", Terminal("A2", 0, intTemplate))
        Dim intCurrent As Integer = Board(intRoom, intTemplate, "Board meeting", datNow.AddMinutes(-30), datNow.AddMinutes(60))
        ' Lunch starts 30 minutes after datNow, while the current event still runs until datNow
        ' plus 60 minutes, so the two overlap.
        Dim intLater As Integer = Board(intRoom, intTemplate, "Lunch", datNow.AddMinutes(30), datNow.AddMinutes(90))

        Displays()
        belvaRaScreen.Displays.UpdateRoomBoards()

        ' The current event from its start (board and event start), the next event announced at its board start,
        ' the next event's own screen, and the default screen when it ends.
        Dim jobs As List(Of Object()) = Uploads(intTerminal)
        ' Five jobs ordered by time and ID: four of type 1, then one of type 0 for the default
        ' screen.
        Assert.Equal({1, 1, 1, 1, 0}, jobs.Select(Function(r) CInt(r(1))).ToArray())
        ' Column 5 is NVInfoBoardID; the announcement at plus 30 minutes still belongs to the
        ' current event.
        Assert.Equal({intCurrent, intCurrent, intCurrent, intLater, intLater}, jobs.Select(Function(r) CInt(r(5))).ToArray())
        Assert.All(jobs, Sub(r) Assert.Equal("N", r(2).ToString().Trim()))
        Assert.Equal(datNow.AddMinutes(30).ToString("s"), CDate(jobs(2)(3)).ToString("s"))
        Assert.Equal(datNow.AddMinutes(90).ToString("s"), CDate(jobs(4)(3)).ToString("s"))
        AssertScreen(jobs(0)(4))
        AssertScreen(jobs(2)(4))
        AssertScreen(jobs(4)(4))
    End Sub

    <Fact>
    Public Sub RoomBoardDrawsOnlyItsOwnRoomsStaticImage()
        Dim intTemplate As Integer = Template("{StaticImage}")
        Dim rooms(1) As Integer
        Dim terminals() As Integer = {Terminal("D", 0, intTemplate, 0, 0, rooms(0)), Terminal("E", 0, intTemplate, 0, 0, rooms(1))}
        ' A 76 x 10 black PNG stored only on room D.
        Using bmp As New Bitmap(76, 10), g As Graphics = Graphics.FromImage(bmp), ms As New IO.MemoryStream()
            g.Clear(Color.Black)
            bmp.Save(ms, Imaging.ImageFormat.Png)
            Exec("update NVRoom set StaticImage = @p0 where ID = @p1", ms.ToArray(), rooms(0))
        End Using
        For Each intRoom As Integer In rooms
            Board(intRoom, intTemplate, "Meeting", datNow.AddMinutes(-30), datNow.AddMinutes(60))
        Next

        Displays()
        belvaRaScreen.Displays.UpdateRoomBoards()

        ' Room D's image fills its field; room E has none, so its field stays blank.
        Assert.True(Ink(Picture(Uploads(terminals(0))(0)(4)), New Rectangle(20, 20, 760, 100)) > 1000, "no static image drawn")
        Assert.Equal(0, Ink(Picture(Uploads(terminals(1))(0)(4)), New Rectangle(20, 20, 760, 100)))
    End Sub

    <Fact>
    Public Sub RoomWithoutEventGetsDefaultScreenWithDemoTextWhenUnlicensed()
        Dim intTerminal As Integer = Terminal("B", 0, Template("{$RoomDisplayText1}"), Template("{RoomName}"))
        ' The rectangle spans 150 to 650 by 250 to 450, below the text field, which ends at y 120,
        ' so a licensed screen leaves it white.
        Dim rectMiddle As New Rectangle(150, 250, 500, 200)

        Displays(True)
        belvaRaScreen.Displays.UpdateRoomBoards()
        Dim jobs As List(Of Object()) = Uploads(intTerminal)
        Assert.Equal(1, jobs.Count)
        Assert.Equal(viewMAXDrawing.ImageType.vmDefaultScreen, CType(jobs(0)(1), viewMAXDrawing.ImageType))
        Assert.Equal("N", jobs(0)(2).ToString().Trim())
        Assert.InRange(CDate(jobs(0)(3)), datNow.AddMinutes(-1), Now)
        AssertScreen(jobs(0)(4))
        ' A brightness threshold of 0.9 counts even light grey pixels, so any mark in the middle
        ' fails here.
        Assert.Equal(0, Ink(Picture(jobs(0)(4)), rectMiddle, 0.9))

        ' The next run replaces the screen; without a licence it carries the DEMO mark.
        Displays(False)
        belvaRaScreen.Displays.UpdateRoomBoards()
        jobs = Uploads(intTerminal)
        ' Still one job, so the second run replaces the queued screen instead of adding a second
        ' one.
        Assert.Equal(1, jobs.Count)
        Assert.True(Ink(Picture(jobs(0)(4)), rectMiddle, 0.9) > 100, "no demo text")
    End Sub

    <Fact>
    Public Sub UpdateConfigAndResetRoomsClearTheFlags()
        Terminal("C", 0, 0)
        Exec("update NVConfig set InfoTextUpdated = 1")
        Displays()
        belvaRaScreen.Displays.UpdateConfig(1)
        belvaRaScreen.Displays.ResetRooms()
        ' The expected result is BigDisplayUpdated set to 1 and InfoTextUpdated cleared from 1 to
        ' 0.
        Assert.Equal({1, 0}, Rows("select BigDisplayUpdated, InfoTextUpdated from NVConfig")(0).Select(Function(v) CInt(v)).ToArray())
        Assert.Equal(0, CInt(Scalar("select count(*) from NVRoom where Changed = 1")))
    End Sub

    <Fact>
    Public Sub WriteToLogStoresModuleAndShortenedText()
        ' The text is 5 + 2100 = 2105 characters long and contains an apostrophe.
        viewMAXLog.WriteToLog(ModuleName, cs, "it's " & New String("x"c, 2100))
        Dim row As Object() = Rows("select LogModule, LogDetails, LogDateTime from NVLog")(0)
        Assert.Equal(ModuleName, row(0))
        Assert.Equal(2000, row(1).ToString().Length)
        ' The stored text is cut to 2000 characters, and the apostrophe is expected back as an
        ' acute accent.
        Assert.StartsWith("it´s x", row(1).ToString())
        Assert.InRange(CDate(row(2)), datNow.AddMinutes(-1), Now.AddMinutes(1))
    End Sub
End Class
