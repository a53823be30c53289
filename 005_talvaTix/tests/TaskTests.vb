Imports talvaTix
Imports talvaTix.viewMAXEvent
Imports Xunit

''' <summary>EventDBTask as 004 calls it: deleting an event, and the steps after a manual entry (frmDirectDisplayAccess.Sequence.vb:327-330).</summary>
Public Class TaskTests
    Inherits Harness

    ''' <summary>
    ''' xunit builds a new instance of the class for each test and passes in the database object,
    ''' which the Harness base class keeps for the helper calls.
    ''' </summary>
    Public Sub New(ByVal db As ViewMAXDatabase)
        MyBase.New(db)
    End Sub

    ''' <summary>
    ''' Adds one NVFTPUpload job for the terminal and returns the ID that Insert hands back. When
    ''' objTo is Nothing, the end time is written as NULL. RecurrentDay is left empty, and the LED
    ''' fields and Counter start at 0.
    ''' </summary>
    Private Function Job(ByVal intTerminal As Integer, ByVal intType As Integer, ByVal datFrom As Date, Optional ByVal objTo As Object = Nothing,
                         Optional ByVal strStatus As String = "N", Optional ByVal intInfoBoard As Integer = 0, Optional ByVal intImage As Integer = 0) As Integer
        Return Insert("insert into NVFTPUpload (NVTerminalID, Type, Status, DateTime_From, DateTime_To, NVInfoBoardID, NVImageID, RecurrentDay, " &
                      "StatusLEDColor, StatusLEDLevel, Counter) values (@p0, @p1, @p2, @p3, @p4, @p5, @p6, '', 0, 0, 0)",
                      intTerminal, intType, strStatus, datFrom, If(objTo, DBNull.Value), intInfoBoard, intImage)
    End Function

    ''' <summary>
    ''' The value is trimmed so that a padded status still compares equal to "N", "PA" or "EX".
    ''' </summary>
    Private Function Status(ByVal intJob As Integer) As String
        Return Scalar("select Status from NVFTPUpload where ID = @p0", intJob).ToString().Trim()
    End Function

    Private Function Count(ByVal strTableWhere As String, ByVal objValue As Object) As Integer
        Return CInt(Scalar("select count(*) from " & strTableWhere & " = @p0", objValue))
    End Function

    <Fact>
    Public Sub DeleteEventRemovesBoardInterfaceImagesAndUploads()
        Dim intRoom As Integer
        Dim intTerminal As Integer = Terminal("D", 0, 0, 0, 0, intRoom)
        ' Changed is reset to 0 here, so the assertion of 1 afterwards shows that DeleteEvent set
        ' it and the setup did not.
        Exec("update NVRoom set Changed = 0")
        Dim intGala As Integer = Board(intRoom, 0, "Gala", datNow, datNow.AddHours(1))
        Dim intOther As Integer = Board(intRoom, 0, "Other", datNow, datNow.AddHours(1))
        ' Each board gets its own interface row (IFC-Gala or IFC-Other), an image tied to it, and
        ' an upload job that points at both. Deleting one board can then be checked against the
        ' other.
        For Each intBoard As Integer In {intGala, intOther}
            Exec("insert into NVInterface (InterfaceID, RoomID) values (@p0, @p1)", "IFC-" & If(intBoard = intGala, "Gala", "Other"), intRoom)
            Job(intTerminal, 1, datNow, Nothing, "N", intBoard, Insert("insert into NVImages (NVTerminalID, NVInfoBoardID, Type, Name) values (@p0, @p1, 1, 'x')", intTerminal, intBoard))
        Next

        EventDBTask.DeleteEvent(ModuleName, cs, intGala)

        Assert.Equal(1, CInt(Scalar("select Changed from NVRoom")))
        ' Every table must have dropped the Gala rows, while each table still holds exactly one
        ' Other row.
        Assert.Equal({0, 0, 0, 0}, {Count("NVInfoBoard where ID", intGala), Count("NVInterface where InterfaceID", "IFC-Gala"),
                                    Count("NVImages where NVInfoBoardID", intGala), Count("NVFTPUpload where NVInfoBoardID", intGala)})
        Assert.Equal({1, 1, 1, 1}, {Count("NVInfoBoard where ID", intOther), Count("NVInterface where InterfaceID", "IFC-Other"),
                                    Count("NVImages where NVInfoBoardID", intOther), Count("NVFTPUpload where NVInfoBoardID", intOther)})
    End Sub

    <Fact>
    Public Sub ManualEntryEndsWithAliasOrDefaultScreenAndTaskStatusFollows()
        Dim intDefault As Integer = Template("{RoomName}")
        Dim intT1 As Integer = Terminal("E", 0, 0, intDefault)
        Dim intT2 As Integer = Terminal("F", 0, 0, intDefault)
        ' On T1: an event already marked EX, a manual entry running from 1 minute ago to 60
        ' minutes ahead, and an end screen with its image. Then come jobs at +120 minutes, which
        ' falls inside the schedule window from +100 to +180 set with Status '0', and at +200,
        ' which falls outside it.
        Dim intEvent As Integer = Job(intT1, 1, datNow.AddMinutes(-10), Nothing, "EX")
        Dim intManual As Integer = Job(intT1, 3, datNow.AddMinutes(-1), datNow.AddMinutes(60))
        Dim intOldImage As Integer = Insert("insert into NVImages (NVTerminalID, Type, Name) values (@p0, 4, 'end')", intT1)
        Dim intOldEnd As Integer = Job(intT1, 4, datNow.AddMinutes(-5), Nothing, "N", 0, intOldImage)
        Dim intPaused As Integer = Job(intT1, 1, datNow.AddMinutes(120))
        Dim intLater As Integer = Job(intT1, 1, datNow.AddMinutes(200))
        Exec("insert into NVTerminalSchedule (NVTerminalID, DateTime_From, DateTime_To, Status) values (@p0, @p1, @p2, '0')", intT1, datNow.AddMinutes(100), datNow.AddMinutes(180))
        Dim intManual2 As Integer = Job(intT2, 3, datNow.AddMinutes(-1), datNow.AddMinutes(30))
        ' Started two days ago at a later time of day than intManual; a future task whose start text (style 113) sorts before now's.
        Dim intEarlier As Integer = Job(intT1, 1, datNow.Date.AddDays(-2).AddHours(23).AddMinutes(59).AddSeconds(59))
        ' This finds the first coming day whose "dd MMM yyyy" text sorts below today's. For
        ' example, "01 Apr 2024" sorts below "15 Mar 2024" because '0' < '1'. The job stays "N"
        ' only if TaskStatus compares real dates and not text.
        Dim datFuture As Date = Enumerable.Range(1, 400).Select(Function(i) datNow.Date.AddDays(i)).First(
            Function(d) String.CompareOrdinal(d.ToString("dd MMM yyyy", Globalization.CultureInfo.InvariantCulture), datNow.ToString("dd MMM yyyy", Globalization.CultureInfo.InvariantCulture)) < 0)
        Dim intFuture As Integer = Job(intT1, 1, datFuture)

        EventDBTask.PauseAllTasks(ModuleName, cs, intT1)
        ' PauseAllTasks sets the running manual entry and the end screen to PA. The EX event and
        ' the jobs that have not started keep their status.
        Assert.Equal({"EX", "PA", "PA", "N", "N", "N"}, {Status(intEvent), Status(intManual), Status(intOldEnd), Status(intPaused), Status(intLater), Status(intFuture)})
        EventDBTask.DeleteEndScreens(ModuleName, cs, intT1)
        Assert.Equal({0, 0}, {Count("NVFTPUpload where ID", intOldEnd), Count("NVImages where ID", intOldImage)})

        ' T1 goes back to its event screen when the manual entry ends: a paused copy (Type 99) starting then.
        EventDBTask.ManualTaskEnding(ModuleName, cs, True, intT1, 95, 3, 8, 18)
        ' Single fails unless T1 has exactly one Type 99 row. The times are compared in "s"
        ' format, which drops fractions of a second, so the stored datetime precision does not
        ' matter.
        Dim copy As Object() = Rows("select ID, Type, Status, ParentID, DateTime_From, NVImageID from NVFTPUpload where NVTerminalID = @p0 and Type = 99", intT1).Single()
        Assert.Equal({"PA", intManual.ToString(), datNow.AddMinutes(60).ToString("s")}, {copy(2).ToString().Trim(), copy(3).ToString(), CDate(copy(4)).ToString("s")})

        ' T2 had nothing before: its default screen (Type 4) follows the manual entry.
        EventDBTask.ManualTaskEnding(ModuleName, cs, True, intT2, 95, 3, 8, 18)
        Dim ending As Object() = Rows("select ParentID, DateTime_From, NVImageID from NVFTPUpload where NVTerminalID = @p0 and Type = 4", intT2).Single()
        Assert.Equal({intManual2.ToString(), datNow.AddMinutes(30).ToString("s")}, {ending(0).ToString(), CDate(ending(1)).ToString("s")})
        ' T2's screen row must carry an image that AssertScreen accepts.
        AssertScreen(ending(2))

        ' The last started task shows, earlier ones expire, a future one in a paused schedule window is paused.
        EventDBTask.TaskStatus(ModuleName, cs, intT1)
        ' The manual entry, as the last task to start, goes back to "N". The event and the
        ' two-day-old job stay or become EX. The job at +120 becomes PA through the schedule
        ' window.
        Assert.Equal({"EX", "N", "N", "PA", "N", "EX", "N"}, {Status(intEvent), Status(intManual), Status(CInt(copy(0))), Status(intPaused), Status(intLater),
                                                  Status(intEarlier), Status(intFuture)})
    End Sub
End Class
