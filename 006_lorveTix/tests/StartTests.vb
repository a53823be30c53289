Imports System.Windows.Forms
Imports lorveTix
Imports Xunit

''' <summary>The start of frmMain and its File menu: Get data now (F5), the day change, Show log.</summary>
Public Class StartTests

    <Fact>
    Public Sub StartLoadsConfigurationShowsLicenceStateAndPolls()
        NewDatabase("R1", "R2", 7, "")
        Using f As frmMain = Start()
            Assert.Equal("Web", Ctl(Of ToolStripLabel)(f, "labHeader").Text)
            ' No key is stored, so no licence: the label is emptied and the screens get the demo text.
            Assert.True(String.IsNullOrEmpty(Ctl(Of ToolStripStatusLabel)(f, "labLicense").Text))
            Assert.False(frmMain.bolLicenseValid)
            Assert.Equal(120000, Ctl(Of Timer)(f, "timPolling").Interval)
            Assert.True(Ctl(Of Timer)(f, "timProgress").Enabled)
            ' A progress tick with the bar at 0 leaves it there.
            Ctl(Of ToolStripProgressBar)(f, "pgrPolling").Value = 0
            f.GetType.GetMethod("timProgress_Tick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(f, {Nothing, EventArgs.Empty})
            Assert.Equal(0, Ctl(Of ToolStripProgressBar)(f, "pgrPolling").Value)
            Assert.Equal(Today.ToShortDateString, Ctl(Of ToolStripLabel)(f, "labDate").Text)
            Assert.Equal(1, Scalar("select count(*) from NVLog where LogModule = 'viewMAX Interface' and LogDetails like '%Starting Interface%'"))
        End Using
    End Sub

    <Fact>
    Public Sub StartWithoutDatabaseKeepsRetrying()
        Dim strGood As String = ConnectionString
        NewDatabase("R1", "R2", 7, "")
        ConnectionString = "Server=127.0.0.1,1;Database=viewMAX;User ID=netMAX;Password=x;Connect Timeout=1"
        Try
            Dim f As New frmMain
            SetConnection()
            f.Show()
            Pump(Function() False, 3)
            Assert.False(Ctl(Of Timer)(f, "timPolling").Enabled)
            Assert.True(Ctl(Of Timer)(f, "timRetryDBConnect").Enabled)
            Assert.Equal("License Name", Ctl(Of ToolStripStatusLabel)(f, "labLicense").Text)
            f.Dispose()
        Finally
            ConnectionString = strGood
        End Try
    End Sub

    <Fact>
    Public Sub DayChangeFlagsAllRoomsAndRebuildsScreens()
        NewDatabase("R1", "R2", 0, "")
        ' A room whose flag is NULL is left alone by the rebuild's reset (Changed = 1 only), so a
        ' 0 afterwards shows that the day change flagged it.
        Exec("update NVRoom set Changed = NULL")
        Using f As frmMain = Start()
            Poll(f)
            Assert.DoesNotContain("New Screens created", Ctl(Of TextBox)(f, "txtStatus").Text)
            Assert.Equal(2, Scalar("select count(*) from NVRoom where Changed is null"))
            Ctl(Of ToolStripLabel)(f, "labDate").Text = Today.AddDays(-1).ToShortDateString
            Poll(f)
            Assert.Contains("New Screens created", Ctl(Of TextBox)(f, "txtStatus").Text)
            Assert.Equal(Today.ToShortDateString, Ctl(Of ToolStripLabel)(f, "labDate").Text)
            Assert.Equal(2, Scalar("select count(*) from NVRoom where Changed = 0"))
        End Using
    End Sub

    <Fact>
    Public Sub ShowLogListsTheInterfaceLog()
        NewDatabase("R1", "R2", 7, "")
        Using f As frmMain = Start()
            Dim strShown As String = Nothing
            Dim closer As New Timer With {.Interval = 100}
            AddHandler closer.Tick, Sub()
                                        Dim log As Form = Application.OpenForms.OfType(Of frmLog)().FirstOrDefault()
                                        If log Is Nothing Then Exit Sub
                                        closer.Stop()
                                        strShown = Ctl(Of TextBox)(log, "txtLog").Text
                                        log.Close()
                                    End Sub
            closer.Start()
            Ctl(Of ToolStripMenuItem)(f, "tmiShowLog").PerformClick()
            Assert.Contains("Starting Interface", strShown)
        End Using
    End Sub

    ''' <summary>lorveTix.exe as the README starts it, ended by File > Exit > Yes and started again: both
    ''' starts read the same connection string, the built-in one (localhost\NETMAX, database viewMAX: here the stand-in in the
    ''' run's own network, on this run's database files), and the second start opens the window at the size the first one
    ''' was given.</summary>
    <Fact>
    Public Sub SecondStartAfterANormalExitReadsTheSameSettings()
        NewDatabase("R1", "R2", 7, "")
        Using run As New DesktopRun(AppContext.BaseDirectory)
            run.Run("dotnet", SqlStub.SqlStubServer.Dll() & " --port 1433 --data " & Server.DataDir)
            For intStart As Integer = 1 To 2
                Dim intStarts As Integer = intStart
                Dim p As Diagnostics.Process = run.Run("mono", "lorveTix.exe")
                Pump(Function() Scalar("select count(*) from NVLog where LogDetails like '%Starting Interface%'") >= intStarts)
                Dim strWindow As String = run.Window("^viewMAX Interface$")
                If intStart = 1 Then
                    run.Xdo("windowsize " & strWindow & " 650 300")
                    Threading.Thread.Sleep(1000)
                Else
                    Assert.Contains("Geometry: 650x300", run.Xdo("getwindowgeometry " & strWindow))
                End If
                Assert.True(run.ExitByMenu(p, "^viewMAX Interface$", New Drawing.Point(27, 11), New Drawing.Point(63, 86)), run.Output.ToString)
                Assert.Equal(intStart, Scalar("select count(*) from NVLog where LogDetails like '%Starting Interface%'"))
                Assert.Equal(intStart, Scalar("select count(*) from NVLog where LogDetails like '%Shutting down Interface%'"))
            Next
        End Using
    End Sub
End Class
