Imports System.Configuration
Imports System.IO
Imports System.Reflection
Imports System.Drawing
Imports System.Windows.Forms
Imports SqlStub

' Mono's WinForms takes one window thread at a time: the test classes run one after another.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>One SQL Server stand-in per test class; each test gets its own viewMAX database from 004's update.sql.</summary>
Public Class DbFixture
    Implements IDisposable
    Public ReadOnly Srv As SqlStubServer = SqlStubServer.Start()
    Private intNext As Integer

    Public Function NewDatabase() As String
        intNext += 1
        Dim strName As String = "viewMAX" & intNext
        Srv.RunScript(Path.Combine(Helpers.Root, "004_selmeTor", "src", "update.sql"), strName)
        Return Srv.ConnectionString(strName)
    End Function

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        Srv.Dispose()
    End Sub
End Class

Public Module Helpers
    Private Const Any As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

    Public Function Root() As String
        Dim strDir As String = AppDomain.CurrentDomain.BaseDirectory
        While Not File.Exists(Path.Combine(strDir, "Signage.slnx"))
            strDir = Path.GetDirectoryName(strDir.TrimEnd(Path.DirectorySeparatorChar))
        End While
        Return strDir
    End Function

    ''' <summary>calvoLia's My.Settings (a Friend class).</summary>
    Public Function Settings() As ApplicationSettingsBase
        Return GetType(calvoLia.frmMain).Assembly.GetType("calvoLia.My.MySettings").GetProperty("Default").GetValue(Nothing)
    End Function

    ''' <summary>Shows the connector window as the program does at start-up (Load), with its settings pointed at cs.</summary>
    Public Function StartForm(ByVal cs As String) As calvoLia.frmMain
        Settings()("ConnectionString") = cs
        Settings()("HeartBeatAddress") = "127.0.0.1"
        ' A fresh process: the database counts as offline until the first tick (a Shared field).
        GetType(calvoLia.frmMain).GetField("bolDBStatus", Any).SetValue(Nothing, False)
        Dim f As New calvoLia.frmMain
        ' Closing the test's window ends its timers, as the end of the program would.
        AddHandler f.Disposed, Sub()
                                   CType(GetF(f, "timCheckDevices"), Timers.Timer).Dispose()
                                   CType(GetF(f, "timUpload"), Timers.Timer).Dispose()
                               End Sub
        f.Show()
        ' No command-line argument: the default connector row.
        f.strComLine = New String() {"calvoLia.exe"}
        Return f
    End Function

    Public Function GetF(ByVal o As Object, ByVal strName As String) As Object
        Dim t As Type = If(TypeOf o Is Type, o, o.GetType)
        Dim fi As FieldInfo = t.GetField(strName, Any)
        If fi IsNot Nothing Then Return fi.GetValue(If(TypeOf o Is Type, Nothing, o))
        Return t.GetProperty(strName, Any).GetValue(If(TypeOf o Is Type, Nothing, o))
    End Function

    Public Function CallM(ByVal o As Object, ByVal strName As String, ByVal ParamArray args() As Object) As Object
        Return o.GetType.GetMethod(strName, Any).Invoke(o, args)
    End Function

    ''' <summary>One upload timer tick (OnUploadTimer) on this thread.</summary>
    Public Sub Tick(ByVal f As calvoLia.frmMain)
        CallM(f, "OnUploadTimer", Nothing, Nothing)
    End Sub

    ''' <summary>Runs one statement; values go in as @p0, @p1, ...</summary>
    Public Function Sql(ByVal cs As String, ByVal strSQL As String, ByVal ParamArray values() As Object) As Object
        Return SqlStubServer.Scalar(cs, strSQL, values)
    End Function

    ''' <summary>Pumps the window's messages (job threads log through Invoke) until the job has logged its end
    ''' (complete or failed); returns the job's "Status,Counter", or "gone" when its row was deleted.</summary>
    Public Function WaitJob(ByVal cs As String, ByVal intJob As Integer) As String
        Dim datEnd As Date = Now.AddSeconds(30)
        While Sql(cs, "select count(*) from NVLog where LogDetails like @p0 or LogDetails like @p1", "Task #C" & intJob & " %: complete", "Task #C" & intJob & " %: failed (%") = 0 AndAlso Now < datEnd
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        End While
        Return If(Sql(cs, "select Status + ',' + convert(varchar, Counter) from NVFTPUpload where ID = @p0", intJob), "gone")
    End Function

    ''' <summary>One upload tick of a connector started on cs, then the job's result as WaitJob gives it.</summary>
    Public Function RunJob(ByVal cs As String, ByVal intJob As Integer) As String
        Using f = StartForm(cs)
            Tick(f)
            Return WaitJob(cs, intJob)
        End Using
    End Function

    ''' <summary>An HTTP GET on another thread while this one pumps the window's messages (the web server logs through Invoke).</summary>
    Public Function Fetch(ByVal strUrl As String) As String
        Dim t = Threading.Tasks.Task.Run(Function() New Net.WebClient().DownloadString(strUrl))
        While Not t.IsCompleted
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return t.Result
    End Function

    Public Function Jpeg(ByVal col As Color, Optional ByVal intWidth As Integer = 8, Optional ByVal intHeight As Integer = 8) As Byte()
        Using bmp As New Bitmap(intWidth, intHeight), ms As New MemoryStream
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(col)
            End Using
            bmp.Save(ms, Imaging.ImageFormat.Jpeg)
            Return ms.ToArray
        End Using
    End Function

    ''' <summary>A connected terminal (Status 2) of the given protocol and address, and a default connector.</summary>
    Public Function AddTerminal(ByVal cs As String, ByVal intProtocol As Integer, ByVal strAddress As String) As Integer
        Sql(cs, "update NVConfig set CurrentDate = getdate()")
        Sql(cs, "insert into NVConnectors (Name, Description, IsDefault, TimeOut, Interval, Retries, IgnoreStatus, CheckInterval, MaxThreads, NotUseProxy, NoFTPJobs, NoFTPPassiveMode, MonitorConnector, WebServerEnabled, WebServerPort, WebServerBasePath, WebServerBaseDirectory) values ('Lobby', 'd', 1, 10, 5, 3, 0, 5, 10, 1, 0, 0, 0, 0, 8030, 'viewMAX', '/tmp')")
        Sql(cs, "insert into NVTerminal (Name, IP_Add, Login, Password, Protocol, Status, Rotate, Res_Horizontal, Res_Vertical, HTMLReload, EnableStatusLED, NVConnectorID, VirtualID, UseDefaultExportPath) values ('Hall', @p0, 'ftp', 'x', @p1, 2, 0, 1920, 1080, 30, 0, 0, '7', 1)", strAddress, intProtocol)
        Return Sql(cs, "select max(ID) from NVTerminal")
    End Function

    ''' <summary>A due job (NVFTPUpload row) of the given type for the terminal; returns its ID.</summary>
    Public Function AddJob(ByVal cs As String, ByVal intType As Integer, ByVal intTerminal As Integer, Optional ByVal intImage As Integer = 0, Optional ByVal intSequence As Integer = 0, Optional ByVal intMovie As Integer = 0, Optional ByVal strXML As String = Nothing) As Integer
        Sql(cs, "insert into NVFTPUpload (Type, NVTerminalID, NVImageID, NVSequenceID, NVMovieID, NVInfoBoardID, Status, Counter, DateTime_From, ParameterXML) values (@p0, @p1, @p2, @p3, @p4, 0, 'N', 0, dateadd(minute, -1, getdate()), @p5)", intType, intTerminal, intImage, intSequence, intMovie, If(strXML, DBNull.Value))
        Return Sql(cs, "select max(ID) from NVFTPUpload")
    End Function

    Public Function Text(ByVal f As Object, ByVal strControl As String) As String
        Return CType(GetF(f, strControl), Control).Text
    End Function
End Module
