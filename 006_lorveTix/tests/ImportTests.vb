Imports System.IO
Imports System.Windows.Forms
Imports lorveTix
Imports Xunit

''' <summary>
''' One test per interface type: NVConfig set as 004's configuration form saves it, input the test
''' writes (file imports from a local path and from ftp://), poll cycles through frmMain's menu.
''' Round 1 has booking Alpha (room 1) and Beta (room 2) for today and one booking that Validate
''' rejects; round 2 changes Alpha and drops Beta.
''' </summary>
Public Class ImportTests
    ''' <summary>
    ''' Shared ReadOnly, so it is computed once when the class is first used and every test and both
    ''' rounds share that date.
    ''' </summary>
    Private Shared ReadOnly Day As String = Format(Today, "yyyy-MM-dd")
    Private Shared ReadOnly Yesterday As String = Format(Today.AddDays(-1), "yyyy-MM-dd")

    ''' <summary>Both rounds; texts are what each import shows on the room board.</summary>
    Private Sub TwoRounds(ByVal write As Action(Of Integer), Optional ByVal round1 As String = "Alpha|Beta", Optional ByVal check1 As Action = Nothing)
        ' Round 1 input is written before the form starts, so the first Poll already finds it.
        write(1)
        Using f As frmMain = Start()
            Poll(f)
            Assert.Equal(round1, Boards())
            ' The expected row count comes from the board texts: "Alpha|Beta" splits into 2, so
            ' exactly two Status '0' rows may exist, and the rejected and past bookings add none.
            Assert.Equal(round1.Split("|"c).Length, Scalar("select count(*) from NVInterface where Status = '0'"))
            ' After a poll, no room may still carry Changed = 1.
            Assert.Equal(0, Scalar("select count(*) from NVRoom where Changed = 1"))
            Assert.Contains("New Screens created", Ctl(Of TextBox)(f, "txtStatus").Text)
            Assert.True(Screens() > 0)
            If check1 IsNot Nothing Then check1()

            ' Round 2 is written while the same form stays open, so the second Poll must apply the
            ' change to Alpha and the removal of Beta to existing data.
            write(2)
            Poll(f)
            Assert.Equal("Alpha 2", Boards())
            ' Only Alpha's row may remain in NVInterface.
            Assert.Equal(1, Scalar("select count(*) from NVInterface"))
            Assert.Equal(0, Scalar("select count(*) from NVRoom where Changed = 1"))
            Assert.True(Screens() > 0)
        End Using
    End Sub

    ''' <summary>Screens 005 rendered for the door display of room 1 from its current board entry.</summary>
    Private Shared Function Screens() As Integer
        ' Counts NVFTPUpload rows for Terminal whose board entry belongs to Room1.
        Return Scalar("select count(*) from NVFTPUpload, NVInfoBoard where NVFTPUpload.NVInfoBoardID = NVInfoBoard.ID and NVFTPUpload.NVTerminalID = @p0 and NVInfoBoard.NVRoomID = @p1", Terminal, Room1)
    End Function

    Private Shared Function Boards() As String
        ' Ordered by text, so two entries always join as "Alpha|Beta", and an empty table gives
        ' "".
        Return String.Join("|", Rows("select RoomDisplayText from NVInfoBoard order by RoomDisplayText").Select(Function(r) r(0).ToString))
    End Function

    Private Shared Function Text(ByVal round As Integer) As String
        ' Round 1 gives "Alpha", any other round "Alpha 2", which is the board text TwoRounds
        ' expects after round 2.
        Return If(round = 1, "Alpha", "Alpha 2")
    End Function

    ''' <summary>With or without the trailing pax column, after which the last field is timestamp.</summary>
    <Theory, InlineData(True), InlineData(False)>
    Public Sub Suite8PostsRequestXmlToTheHotelSystem(ByVal bolPax As Boolean)
        Dim data As String = Path.Combine(Work, "suite8.txt")
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        ' Port 0 lets the system pick a free port; the listener is stopped straight away so the
        ' stub server can bind that port at the URL built here.
        listener.Start() : Dim strUrl As String = "http://localhost:" & CType(listener.LocalEndpoint, Net.IPEndPoint).Port & "/ccm/" : listener.Stop()
        NewDatabase("Room A", "Room B", 1, strUrl)
        Dim server As New Suite8Stub.Suite8Server(strUrl, data)
        server.Start()
        Try
            TwoRounds(Sub(round)
                          ' Header row; pax is the last column so it can be cut off below.
                          Dim lines As New List(Of String) From {"eventid;eventname;eventstartdate;eventstarttime;eventenddate;eventendtime;eventinfoboard;eventprofilename;eventroomname;timestamp;pax"}
                          lines.Add($"101;Meeting;{Day};08:00;{Day};23:59;Foyer;{Text(round)};Room A;{Day} 07:00;12")
                          If round = 1 Then lines.Add($"102;Lunch;{Day};08:00;{Day};23:59;Foyer;Beta;Room B;{Day} 07:00;12")
                          ' Event ID 0 is the booking the class summary says Validate rejects; it
                          ' must never reach the board.
                          lines.Add($"0;Rejected;{Day};08:00;{Day};23:59;Foyer;Gamma;Room B;{Day} 07:00;12")
                          ' Starts and ends yesterday, so it must not appear on today's board
                          ' either.
                          lines.Add($"104;Yesterday;{Yesterday};08:00;{Yesterday};23:59;Foyer;Delta;Room B;{Day} 07:00;12")
                          ' Without pax, every line, header included, is cut at its last
                          ' semicolon: "...;{Day} 07:00;12" becomes "...;{Day} 07:00", leaving
                          ' timestamp last.
                          File.WriteAllLines(data, lines.Select(Function(l) If(bolPax, l, l.Substring(0, l.LastIndexOf(";"c)))))
                      End Sub)
        Finally
            ' Runs even when an assertion in TwoRounds fails, so the stub server never outlives
            ' the test.
            server.Stop()
        End Try
        ' The CCM event ID stays with the board entry.
        Assert.Equal("Interface Entry: 101", Scalar("select Description from NVInfoBoard"))
    End Sub

    <Theory, InlineData(False), InlineData(True)>
    Public Sub OperaTabSeparatedText(ByVal bolFtp As Boolean)
        Dim strAddress As String = Nothing, strFile As String = InputFile("opera.txt", bolFtp, strAddress)
        NewDatabase("R1", "R2", 2, strAddress)
        ' This format uses compact dates, e.g. yyyyMMdd, unlike Day.
        Dim d As String = Format(Today, "yyyyMMdd"), y As String = Format(Today.AddDays(-1), "yyyyMMdd")
        TwoRounds(Sub(round)
                      ' Tab-separated fields: a leading x, room, event, start and end time, board
                      ' text, start and end date, then the booking ID.
                      Dim lines As New List(Of String) From {$"x{vbTab}R1{vbTab}Conference{vbTab}08:00{vbTab}23:59{vbTab}{Text(round)}{vbTab}{d}{vbTab}{d}{vbTab}101"}
                      If round = 1 Then lines.Add($"x{vbTab}R2{vbTab}Lunch{vbTab}08:00{vbTab}23:59{vbTab}Beta{vbTab}{d}{vbTab}{d}{vbTab}102")
                      ' Yesterday's booking in R2, which must stay off the board.
                      lines.Add($"x{vbTab}R2{vbTab}Past{vbTab}08:00{vbTab}09:00{vbTab}Gamma{vbTab}{y}{vbTab}{y}{vbTab}103")
                      File.WriteAllLines(strFile, lines)
                  End Sub)
    End Sub

    <Theory, InlineData(False), InlineData(True)>
    Public Sub CsvTextWithSchema(ByVal bolFtp As Boolean)
        Dim strAddress As String = Nothing, strFile As String = InputFile("bookings.csv", bolFtp, strAddress)
        ' The schema maps column indexes to fields; the separator is passed as a character code,
        ' AscW(";"c) = 59.
        NewDatabase("R1", "R2", 5, strAddress, "0:InterfaceID,1:RoomName,2:Notes1,3:DateFrom,4:TimeFrom,5:DateTo,6:TimeTo,7:TimeStamp", AscW(";"c))
        TwoRounds(Sub(round)
                      ' The last column is the round number, so round 2's Alpha row carries a new
                      ' TimeStamp as well as a new text.
                      Dim lines As New List(Of String) From {$"A-1;R1;{Text(round)};{Day};08:00;{Day};23:59;{round}"}
                      If round = 1 Then lines.Add($"B-2;R2;Beta;{Day};08:00;{Day};23:59;1")
                      lines.Add($"C-3;R2;Gamma;{Yesterday};08:00;{Yesterday};09:00;1")
                      File.WriteAllLines(strFile, lines)
                  End Sub)
    End Sub

    <Fact>
    Public Sub CsvEmptyDoNotShowMarkerHidesNothing()
        Dim strAddress As String = Nothing, strFile As String = InputFile("bookings.csv", False, strAddress)
        ' Same schema without the TimeStamp column.
        NewDatabase("R1", "R2", 5, strAddress, "0:InterfaceID,1:RoomName,2:Notes1,3:DateFrom,4:TimeFrom,5:DateTo,6:TimeTo", AscW(";"c))
        ' With the marker emptied, both bookings must still reach the board.
        Exec("update NVConfig set IFCDoNotShow = ''")
        File.WriteAllLines(strFile, {$"A-1;R1;Alpha;{Day};08:00;{Day};23:59", $"B-2;R2;Beta;{Day};08:00;{Day};23:59"})
        Using f As frmMain = Start()
            Poll(f)
            Assert.Equal("Alpha|Beta", Boards())
        End Using
    End Sub

    ''' <summary>
    ''' time rewrites each HH:mm value in the system's own form, e.g. "08:00" becomes "08:00+01:00"
    ''' for Protel and "08:00:00" for BankettProfi.
    ''' </summary>
    Private Shared Sub WriteXml(ByVal strFile As String, ByVal round As Integer, ByVal time As Func(Of String, String))
        Dim d As String = Format(Today, "yyyyMMdd"), y As String = Format(Today.AddDays(-1), "yyyyMMdd")
        Dim rows As New List(Of String) From {$"<row Eventid=""101"" EventName=""{Text(round)}"" Company=""{Text(round)}"" BookName=""Smith"" DoorCard=""7"" StartDate=""{d}"" StartTime=""{time("08:00")}"" EndDate=""{d}"" EndTime=""{time("23:59")}"" Roomname=""R1"" />"}
        If round = 1 Then rows.Add($"<row Eventid=""102"" EventName=""Beta"" Company=""Beta"" BookName=""Jones"" DoorCard=""8"" StartDate=""{d}"" StartTime=""{time("08:00")}"" EndDate=""{d}"" EndTime=""{time("23:59")}"" Roomname=""R2"" />")
        rows.Add($"<row Eventid=""103"" EventName=""Gamma"" Company=""Gamma"" BookName=""Doe"" DoorCard=""9"" StartDate=""{y}"" StartTime=""{time("08:00")}"" EndDate=""{y}"" EndTime=""{time("09:00")}"" Roomname=""R2"" />")
        ' Rows are joined with newlines inside one export element after the XML declaration.
        File.WriteAllText(strFile, "<?xml version=""1.0"" encoding=""utf-8""?>" & vbNewLine & "<export>" & String.Join(vbNewLine, rows) & "</export>")
    End Sub

    <Theory, InlineData(False), InlineData(True)>
    Public Sub ProtelXml(ByVal bolFtp As Boolean)
        Dim strAddress As String = Nothing, strFile As String = InputFile("protel.xml", bolFtp, strAddress)
        NewDatabase("R1", "R2", 6, strAddress)
        TwoRounds(Sub(round) WriteXml(strFile, round, Function(t) t & "+01:00"))
    End Sub

    <Theory, InlineData(False), InlineData(True)>
    Public Sub BankettProfiXml(ByVal bolFtp As Boolean)
        Dim strAddress As String = Nothing, strFile As String = InputFile("bankett.xml", bolFtp, strAddress)
        NewDatabase("R1", "R2", 8, strAddress)
        TwoRounds(Sub(round) WriteXml(strFile, round, Function(t) t & ":00"))
    End Sub

    <Fact>
    Public Sub BankettProfiKeepsARowStillWaitingToBePublished()
        ' No address is given, so no feed is read; the test calls DeleteOld directly.
        NewDatabase("R1", "R2", 8, "")
        Using f As frmMain = Start()
            ' Its Transfer failed, so the row is still at '1' while the feed lists its ID.
            Exec("insert into NVInterface (InterfaceID, RoomID, Status) values ('101', @p0, '1')", Room1)
            Dim items As New viewMAXInterface.viewMAXInterfaceCollection
            items.Add(New viewMAXInterface.viewMAXInterfaceItems With {.InterfaceID = "101"})
            ' The feed passed in lists ID 101, the same ID as the inserted row still at status
            ' '1'.
            BankettProfi.BankettProfi2viewMAX.DeleteOld(items)
            Assert.Equal("1", Scalar("select Status from NVInterface where InterfaceID = '101'"))
        End Using
    End Sub

    <Fact>
    Public Sub WebWatchesChangedRooms()
        NewDatabase("R1", "R2", 7, "")
        Using f As frmMain = Start()
            ' With no room flagged, the first poll must not report new screens.
            Poll(f)
            Assert.DoesNotContain("New Screens created", Ctl(Of TextBox)(f, "txtStatus").Text)
            ' Flags Room2 by hand; the next poll must rebuild screens and clear the flag.
            Exec("update NVRoom set Changed = 1 where ID = @p0", Room2)
            Poll(f)
            Assert.Contains("New Screens created", Ctl(Of TextBox)(f, "txtStatus").Text)
            Assert.Equal(0, Scalar("select count(*) from NVRoom where Changed = 1"))
        End Using
    End Sub

    ''' <summary>iCalendar store of the EWS stand-in: one file per room mailbox.</summary>
    Private Shared Sub WriteCalendar(ByVal mailbox As String, ByVal ParamArray events() As String)
        ' Lines end in CRLF, as iCalendar requires.
        Dim ics As String = "BEGIN:VCALENDAR" & vbCrLf & "VERSION:2.0" & vbCrLf
        For Each ev As String In events
            ' Each event is given as one string whose "|" separators become line breaks.
            ics &= "BEGIN:VEVENT" & vbCrLf & ev.Replace("|", vbCrLf) & vbCrLf & "END:VEVENT" & vbCrLf
        Next
        ' One file per mailbox, named after the mailbox, in the Work folder.
        File.WriteAllText(Path.Combine(Work, mailbox & ".ics"), ics & "END:VCALENDAR" & vbCrLf)
    End Sub

    <Fact>
    Public Sub ExchangeRoomMailboxes()
        ' The mailboxes double as room names; the address is the Work folder as a file URI ending
        ' in a slash.
        NewDatabase("room1@hotel.test", "room2@hotel.test", 9, New Uri(Work & "/").AbsoluteUri)
        ' An all-day booking runs for the default hours, from half past midnight to 23:00: after 23:00 it is over.
        Exec("update NVConfig set EventDefaultStartTime = '00:30:00', EventDefaultEndTime = '23:00:00'")
        ' Read once, so both rounds and the final check use the same expectation.
        Dim bolLate As Boolean = Now.Hour >= 23
        Dim d As String = Format(Today, "yyyyMMdd")
        TwoRounds(Sub(round)
                      ' DTSTAMP ends in the round digit, so round 2's Alpha carries a newer stamp;
                      ' Gamma ends one second after midnight and is already over.
                      WriteCalendar("room1@hotel.test",
                                    $"UID:alpha|DTSTAMP:{d}T00000{round}|DTSTART:{d}T080000|DTEND:{d}T235900|SUMMARY:{Text(round)}|ORGANIZER;CN=Eve:mailto:eve@hotel.test",
                                    $"UID:gone|DTSTAMP:{d}T000001|DTSTART:{d}T000000|DTEND:{d}T000001|SUMMARY:Gamma")
                      ' A cancelled event in room 2, which must never reach the board.
                      Dim room2 As New List(Of String) From {$"UID:cancel|DTSTAMP:{d}T000001|DTSTART:{d}T080000|DTEND:{d}T235900|SUMMARY:Delta|STATUS:CANCELLED"}
                      ' An all-day private event, round 1 only: the board must show "Private
                      ' meeting" rather than its summary, from 00:30 to 23:00 by the default
                      ' hours.
                      If round = 1 Then room2.Add($"UID:beta|DTSTAMP:{d}T000001|DTSTART;VALUE=DATE:{d}|DTEND;VALUE=DATE:{Format(Today.AddDays(1), "yyyyMMdd")}|SUMMARY:Board|CLASS:PRIVATE")
                      WriteCalendar("room2@hotel.test", room2.ToArray)
                  End Sub, If(bolLate, "Alpha", "Alpha|Private meeting"),
                  Sub() Assert.Equal(If(bolLate, Nothing, New Object() {Today.AddMinutes(30), Today.AddHours(23)}), Rows("select DateTimeFrom, DateTimeTo from NVInterface where Notes1 = 'Private meeting'").SingleOrDefault()))
    End Sub

    <Fact>
    Public Sub ExcelRowKeepsItsNotesAsTextAndBlankNotesAsNull()
        NewDatabase("R1", "R2", 3, "")
        ' No form is started here, so the connection string is set on frmMain directly before
        ' Insert and Update run.
        frmMain.strDBConnection = ConnectionString
        ' Notes1 has surrounding spaces, Notes2 is empty and Notes3 is Nothing, covering each case
        ' the assertions check.
        Dim item As New viewMAXInterface.viewMAXInterfaceItems With {.InterfaceID = "X1", .DateCreated = Now, .DateTimeFrom = Now, .DateTimeTo = Now.AddHours(1), .RoomID = Room1,
            .RoomName = "Room 1", .CustomerName = "", .DisplayText = "Gala", .Notes1 = " VIP ", .Notes2 = "", .Notes3 = Nothing, .MD5Hash = "h", .TimeStamp = "1"}
        MicrosoftExcel.Excel2viewMAX.Insert(item)
        ' Expects Notes1 trimmed to "VIP" and both the empty and the Nothing notes stored as NULL.
        Assert.Equal("VIP", Scalar("select Notes1 from NVInterface where Notes2 is null and Notes3 is null"))
        item.Notes1 = ""
        item.Notes2 = "Late"
        ' Update must also turn the now-empty Notes1 into NULL while storing Notes2 as text.
        MicrosoftExcel.Excel2viewMAX.Update(item)
        Assert.Equal("Late", Scalar("select Notes2 from NVInterface where Notes1 is null"))
    End Sub
End Class
