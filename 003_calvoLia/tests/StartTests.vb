Imports System.Net
Imports System.Net.Sockets
Imports System.Windows.Forms
Imports Xunit

''' <summary>The connector window's own jobs, each through frmMain against a viewMAX database on the SQL Server stand-in.</summary>
Public Class StartTests
    Implements IClassFixture(Of DbFixture)
    ''' <summary>
    ''' The class-wide fixture. Tests call NewDatabase for a fresh database, or use its server
    ''' directly when they need fixed database names.
    ''' </summary>
    Private ReadOnly db As DbFixture

    Public Sub New(ByVal fixture As DbFixture)
        db = fixture
    End Sub

    ''' <summary>
    ''' Sets NVConfig.CurrentDate to today. The end-of-day test shows that a tick run against an
    ''' older CurrentDate does the end-of-day work.
    ''' </summary>
    Private Function NewDb() As String
        Dim cs As String = db.NewDatabase()
        Sql(cs, "update NVConfig set CurrentDate = getdate()")
        Return cs
    End Function

    ''' <summary>
    ''' A default connector with TimeOut 44 and Retries 3. These values differ from the settings, so
    ''' a test can tell which source the form read.
    ''' </summary>
    Private Shared Sub AddConnector(ByVal cs As String)
        Sql(cs, "insert into NVConnectors (Name, Description, IsDefault, TimeOut, Interval, Retries, IgnoreStatus, CheckInterval, MaxThreads, NotUseProxy, NoFTPJobs, NoFTPPassiveMode, MonitorConnector, WebServerEnabled, WebServerPort, WebServerBasePath, WebServerBaseDirectory) values ('Lobby', 'd', 1, 44, 7, 3, 0, 9, 4, 0, 0, 0, 0, 0, 8030, 'viewMAX', '/tmp')")
    End Sub

    <Fact>
    Public Sub StartFallsBackToSettingsThenReadsConnectorRow()
        Dim cs As String = NewDb()
        ' TimeOut 21 in the settings is the fallback that must appear while the database has no
        ' connector row.
        Settings()("TimeOut") = 21
        Using f = StartForm(cs)
            ' StartForm sets the Shared bolDBStatus to False, so the log reports the database
            ' offline until the first tick connects.
            Assert.Contains("Database offline", Text(f, "txtLog"))
            Tick(f)
            Assert.True(GetF(f, "bolDBStatus"))
            ' Single requires exactly one "Database connected" line after this tick, not a
            ' repeated message.
            Assert.Single(Text(f, "txtLog").Split(vbLf).Where(Function(l) l.Contains("Database connected")))
            ' With no connector row, the ID stays 0, the timeout comes from the settings, and the
            ' configuration menu is enabled.
            Assert.Equal(0, GetF(f, "intConnectorID"))
            Assert.Equal(21, GetF(f, "intUploadTimeOut"))
            Assert.True(CType(GetF(f, "mnuConfiguration"), ToolStripMenuItem).Enabled)
            ' Adding the row between ticks shows that each tick reads the configuration again: the
            ' name becomes "Lobby [1]" with its ID, the timeout becomes 44 and the retries 3, and
            ' the menu is disabled.
            AddConnector(cs)
            Tick(f)
            Assert.Equal("Lobby [1]", Text(f, "labName"))
            Assert.Equal(44, GetF(f, "intUploadTimeOut"))
            Assert.Equal(3, GetF(f, "intUploadRetries"))
            Assert.False(CType(GetF(f, "mnuConfiguration"), ToolStripMenuItem).Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ConfigurationDialogSavesTheFallbackSettings()
        Dim cs As String = NewDb()
        Dim strShown As String = Nothing
        Using f = StartForm(cs)
            Tick(f)
            ' PerformClick below returns only after the dialog has closed, so the dialog is driven
            ' from a WinForms timer ticking on this thread. The handler does nothing until the
            ' dialog is open, then stops the timer and fills in the form.
            Dim t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   Dim dlg = Application.OpenForms.OfType(Of calvoLia.frmConfiguration).FirstOrDefault
                                   If dlg Is Nothing Then Exit Sub
                                   t.Stop()
                                   strShown = Text(dlg, "txtDBConnection")
                                   CType(GetF(dlg, "txtTimeOut"), TextBox).Text = "77"
                                   CType(GetF(dlg, "btnSave"), Button).PerformClick()
                               End Sub
            t.Start()
            CType(GetF(f, "mnuConfiguration"), ToolStripMenuItem).PerformClick()
            ' The dialog showed the connection string that StartForm put into the settings, and
            ' Save wrote TimeOut 77 back to them.
            Assert.Equal(cs, strShown)
            Assert.Equal(77, Settings()("TimeOut"))
            ' The next tick picks up 77, because no connector row overrides the settings.
            Tick(f)
            Assert.Equal(77, GetF(f, "intUploadTimeOut"))
        End Using
    End Sub

    <Fact>
    Public Sub CheckStatusWritesEachTerminalsStatus()
        Dim cs As String = NewDb()
        ' Three terminals: a loopback address, a host under .invalid that never resolves, and a
        ' protocol 3 row with an empty address. They are expected to end with Status 2, 3 and 2.
        Sql(cs, "insert into NVTerminal (Name, IP_Add, Protocol, Status, NVParentTerminalID) values ('up', '127.0.0.1', 0, 0, 1)")
        Sql(cs, "insert into NVTerminal (Name, IP_Add, Protocol, Status, NVParentTerminalID) values ('down', 'nowhere.invalid', 0, 0, 2)")
        Sql(cs, "insert into NVTerminal (Name, IP_Add, Protocol, Status, NVParentTerminalID) values ('label', '', 3, 0, 3)")
        Using f = StartForm(cs)
            ' A tick before the click, as in the other tests, so the form has connected to the
            ' database first.
            Tick(f)
            CType(GetF(f, "btnCheckStatus"), ToolStripButton).PerformClick()
            Assert.Equal(2, Sql(cs, "select Status from NVTerminal where ID = 1"))
            Assert.Equal(3, Sql(cs, "select Status from NVTerminal where ID = 2"))
            Assert.Equal(2, Sql(cs, "select Status from NVTerminal where ID = 3"))
            Assert.NotNull(Sql(cs, "select LastConnected from NVTerminal where ID = 1"))
            ' Only the unresolvable host counts as disconnected, giving "1 of 3".
            Assert.Contains("1 of 3 terminals are disconnected", Text(f, "txtLog"))
        End Using
    End Sub

    <Fact>
    Public Sub LogViewSearchAndClear()
        Dim cs As String = NewDb()
        ' Two rows of the connector's module, one 40 days old and one fresh, plus one row of
        ' another module. Only the connector's rows should appear in the view.
        Sql(cs, "insert into NVLog (LogDateTime, LogModule, LogDetails) values (dateadd(day, -40, getdate()), 'viewMAX Connector', 'old needle')")
        Sql(cs, "insert into NVLog (LogDateTime, LogModule, LogDetails) values (getdate(), 'viewMAX Connector', 'fresh line')")
        Sql(cs, "insert into NVLog (LogDateTime, LogModule, LogDetails) values (getdate(), 'other', 'other needle')")
        Using f = StartForm(cs)
            Tick(f)
            CType(GetF(f, "tabMain"), TabControl).SelectedTab = GetF(f, "tabLog")
            ' Emptied first, so that only the reload can fill it.
            CType(GetF(f, "txtDBLog"), TextBox).Text = ""
            CType(GetF(f, "btnReload"), Button).PerformClick()
            Assert.Contains("old needle", Text(f, "txtDBLog"))
            Assert.Contains("fresh line", Text(f, "txtDBLog"))
            Assert.DoesNotContain("other needle", Text(f, "txtDBLog"))
            CType(GetF(f, "txtSearch"), TextBox).Text = "needle"
            ' Search keeps only the lines that contain the text: "old needle" stays and "fresh
            ' line" drops out.
            CType(GetF(f, "btnSearch"), Button).PerformClick()
            Assert.Contains("old needle", Text(f, "txtDBLog"))
            Assert.DoesNotContain("fresh line", Text(f, "txtDBLog"))
            ' After Clear, the 40-day-old connector line is gone from the view and the fresh one
            ' remains. The other module's row is still in NVLog.
            CType(GetF(f, "btnClear"), Button).PerformClick()
            Assert.DoesNotContain("old needle", Text(f, "txtDBLog"))
            Assert.Contains("fresh line", Text(f, "txtDBLog"))
            Assert.Equal(1, Sql(cs, "select count(*) from NVLog where LogModule = 'other'"))
        End Using
    End Sub

    <Fact>
    Public Sub HeartbeatIsSentAndStamped()
        Dim cs As String = NewDb()
        AddConnector(cs)
        ' Binds loopback port 40723 before the form starts; StartForm sets the heartbeat address
        ' to 127.0.0.1. The 5 second receive timeout makes a missing heartbeat fail the test
        ' instead of hanging it.
        Using udp As New UdpClient(New IPEndPoint(IPAddress.Loopback, 40723))
            udp.Client.ReceiveTimeout = 5000
            Using f = StartForm(cs)
                Tick(f)
                ' Two ticks give two datagrams, read in order below; only the second carries
                ' connector ID 1.
                Tick(f)
                Dim remote As IPEndPoint = Nothing
                ' The first tick sends before ReadConfig has found the connector's ID.
                Assert.Equal("-1,0", System.Text.Encoding.ASCII.GetString(udp.Receive(remote)))
                Assert.Equal("1,0", System.Text.Encoding.ASCII.GetString(udp.Receive(remote)))
                ' The heartbeat also stamps LastHeartBeat on connector row 1 with a date.
                Assert.IsType(Of Date)(Sql(cs, "select LastHeartBeat from NVConnectors where ID = 1"))
            End Using
        End Using
    End Sub

    ''' <summary>calvoLia.exe as the README starts it, ended by File > Exit > Yes and started again. The first
    ''' start reads the built-in settings: the viewMAX database at localhost\NETMAX (here the stand-in in the run's own network,
    ''' on this class's database files) and the heartbeat address, which takes an IP address. With no connector row, File >
    ''' Configuration points it at the viewMAXSaved database, and the second start connects there.</summary>
    <Fact>
    Public Sub SecondStartAfterANormalExitReadsTheSavedSettings()
        ' Fixed database names rather than NewDatabase, because the built-in settings name viewMAX
        ' and the connect string typed later names viewMAXSaved.
        Dim cs As String = db.Srv.ConnectionString("viewMAX")
        Dim cs2 As String = db.Srv.ConnectionString("viewMAXSaved")
        ' Both databases get the schema and today's CurrentDate before either start.
        For Each strDb As String In {"viewMAX", "viewMAXSaved"}
            db.Srv.RunScript(IO.Path.Combine(Helpers.Root, "004_selmeTor", "src", "update.sql"), strDb)
            Sql(db.Srv.ConnectionString(strDb), "update NVConfig set CurrentDate = getdate()")
        Next
        ' The counts are summed over both databases: each start must add one connect line and each
        ' exit one shutdown line.
        Dim strConnected As String = "select count(*) from NVLog where LogDetails like '%Database connected'"
        Dim strShutDown As String = "select count(*) from NVLog where LogDetails like '%shutting down'"
        Using run As New DesktopRun(AppContext.BaseDirectory)
            ' A second server process on port 1433, over the fixture's data directory, so the
            ' program's localhost connection reaches these database files.
            run.Run("dotnet", SqlStub.SqlStubServer.Dll() & " --port 1433 --data " & db.Srv.DataDir)
            For intStart As Integer = 1 To 2
                Dim p As Diagnostics.Process = run.Run("mono", "calvoLia.exe", "MONO_IOMAP=all")
                ' Each start waits up to 60 seconds for its connect line; the summed count reaches
                ' 1 after the first start and 2 after the second.
                Dim datEnd As Date = Now.AddSeconds(60)
                While Sql(cs, strConnected) + Sql(cs2, strConnected) < intStart AndAlso Now < datEnd
                    Threading.Thread.Sleep(200)
                End While
                If intStart = 1 Then
                    ' File > Configuration, a new connect string in its box, Save.
                    run.Click(run.Window("^viewMAX Connector v"), New Drawing.Point(29, 12), New Drawing.Point(60, 35))
                    run.Click(run.Window("Connector Configuration$"), New Drawing.Point(200, 16))
                    run.Xdo("key ctrl+a")
                    run.Xdo("type ""Server=localhost\NETMAX;DataBase=viewMAXSaved;User ID=netMAX;Password=YOUR_PASSWORD;""")
                    run.Xdo("key alt+s")
                End If
                ' Passing the captured output as the assert message shows what the program printed
                ' when the menu exit fails.
                Assert.True(run.ExitByMenu(p, "^viewMAX Connector v", New Drawing.Point(29, 12), New Drawing.Point(60, 65)), run.Output.ToString)
                Assert.Equal(intStart, Sql(cs, strShutDown) + Sql(cs2, strShutDown))
            Next
            ' One connect line in each database proves the second start used the saved connect
            ' string instead of the built-in one.
            Assert.Equal(1, Sql(cs, strConnected))
            Assert.Equal(1, Sql(cs2, strConnected))
            ' Neither start may print a FormatException.
            Assert.DoesNotContain("FormatException", run.Output.ToString)
        End Using
    End Sub

    <Fact>
    Public Sub EndOfDayExpiresActivatesReschedulesReorganisesAndClears()
        Dim cs As String = db.NewDatabase()
        ' CurrentDate is set to yesterday so the first tick runs end of day. DBReorgHistory is 30,
        ' and the 40-day-old rows below are expected to be removed.
        Sql(cs, "update NVConfig set CurrentDate = dateadd(day, -1, getdate()), DBReorgHistory = 30")
        Dim strToday As String = Now.ToString("yyyy-MM-dd")
        Dim strWeekAgo As String = Now.AddDays(-7).ToString("yyyy-MM-dd")
        ' Job 1 is pending with a start two days ago, and is expected to become EX.
        Sql(cs, "insert into NVFTPUpload (Type, NVTerminalID, NVImageID, NVInfoBoardID, Status, Counter, DateTime_From) values (0, 0, 0, 0, 'N', 2, dateadd(day, -2, getdate()))")
        ' Job 2 was sent and is due today at 23:59. It is expected back at N with its counter at
        ' 0.
        Sql(cs, "insert into NVFTPUpload (Type, NVTerminalID, NVImageID, NVInfoBoardID, Status, Counter, DateTime_From) values (0, 0, 0, 0, 'S', 2, '" & strToday & " 23:59:00')")
        ' Job 3 was sent a week ago at 10:30, and its RecurrentDay is today's weekday number. It
        ' is expected to be rescheduled to 10:30 today with Status N.
        Sql(cs, "insert into NVFTPUpload (Type, NVTerminalID, NVImageID, NVInfoBoardID, Status, Counter, DateTime_From, RecurrentDay) values (0, 0, 0, 0, 'S', 0, '" & strWeekAgo & " 10:30:00', '" & CInt(Now.DayOfWeek) & "')")
        Sql(cs, "insert into NVImages (Name) values ('old')")
        ' Job 4 refers to image 1 and is 40 days old. The job and the image are both expected to
        ' be deleted.
        Sql(cs, "insert into NVFTPUpload (Type, NVTerminalID, NVImageID, NVInfoBoardID, Status, Counter, DateTime_From) values (0, 0, 1, 0, 'S', 0, dateadd(day, -40, getdate()))")
        Sql(cs, "insert into NVLog (LogDateTime, LogModule, LogDetails) values (dateadd(day, -40, getdate()), 'viewMAX Connector', 'old')")
        Using f = StartForm(cs)
            Tick(f)
            Assert.Equal("EX", Sql(cs, "select Status from NVFTPUpload where ID = 1"))
            Assert.Equal("N", Sql(cs, "select Status from NVFTPUpload where ID = 2"))
            Assert.Equal(0, Sql(cs, "select Counter from NVFTPUpload where ID = 2"))
            Assert.Equal("N", Sql(cs, "select Status from NVFTPUpload where ID = 3"))
            Assert.Equal(Now.Date.AddHours(10.5), Sql(cs, "select DateTime_From from NVFTPUpload where ID = 3"))
            Assert.Equal(0, Sql(cs, "select count(*) from NVFTPUpload where ID = 4"))
            Assert.Equal(0, Sql(cs, "select count(*) from NVImages"))
            Assert.Equal(0, Sql(cs, "select count(*) from NVLog where LogDetails = 'old'"))
            ' CurrentDate moves from yesterday to today's date.
            Assert.Equal(Now.Date, Sql(cs, "select CurrentDate from NVConfig"))
            Assert.Contains("End of Day - successful", Text(f, "txtLog"))
        End Using
    End Sub
End Class
