Imports System.Data.SqlClient
Imports System.Diagnostics
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports lorveTix

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs lorveTix as the program joins its parts: My.Settings hands frmMain its connection string,
''' frmMain_Load starts the retry timer that loads NVConfig, and File > Get data now (F5) runs a poll
''' cycle. The database is the SQL Server stand-in holding 004's update.sql schema. The import classes
''' keep the first connection string they see, so one database serves every test and each test
''' empties the tables it reads.
''' </summary>
Friend Module Harness
    Friend ReadOnly Work As String = Path.Combine(Path.GetTempPath(), "lorveTix.Tests")
    Friend ConnectionString As String
    Friend Room1, Room2, Terminal As Integer

    ''' <summary>Empty booking tables, two rooms with these interface keys, NVConfig as 004 saves it.</summary>
    Friend Sub NewDatabase(ByVal key1 As String, ByVal key2 As String, ByVal ifcType As Integer, ByVal address As String, Optional ByVal schema As String = "0", Optional ByVal separator As Integer = 9)
        If ConnectionString Is Nothing Then StartDatabase()
        If Directory.Exists(Work) Then Directory.Delete(Work, True)
        Directory.CreateDirectory(Work)
        ' The import code builds and parses day-first dates (dd.MM.yyyy), as on the German systems it
        ' was written for.
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        frmMain.strMessage = ""
        For Each strTable As String In {"NVInterface", "NVInfoBoard", "NVLog", "NVImages", "NVFTPUpload", "NVTerminal", "NVRoom", "NVTemplate", "NVTempText"}
            Exec("delete from " & strTable)
        Next
        Room1 = Scalar("insert into NVRoom (Name, InterfaceID, Changed) values ('Room 1', @p0, 0); select SCOPE_IDENTITY()", key1)
        Room2 = Scalar("insert into NVRoom (Name, InterfaceID, Changed) values ('Room 2', @p0, 0); select SCOPE_IDENTITY()", key2)
        ' Room 1 has a door display whose template shows one text, so 005 renders its screens.
        Dim intTemplate As Integer = Scalar("insert into NVTemplate (Name, PicSize, BackGroundType, GradientType, color1, color2, StatusLEDColor, StatusLEDLevel, " &
                                            "HideText_1, NVNextEventTemplateID, RowsHeight, MaxRowsPerScreen, SortOrder, BlendingType, BlendingTime) " &
                                            "values ('Door', 0, 0, 0, -1, -1, 0, 0, 0, -1, 50, 0, 1, 1, 5); select SCOPE_IDENTITY()")
        Exec("insert into NVTempText (NVTemplateID, Name, DefValue, XVal, YVal, Width, Height, bcolor, fcolor, fontsize, fontname, fontstyle, TextAlign) " &
             "values (@p0, 'Text', '#Text', 20, 20, 760, 100, -1, -16777216, 28, 'DejaVu Sans', 'Bold', 1)", intTemplate)
        Exec("update NVRoom set NVTemplateID = @p0 where ID = @p1", intTemplate, Room1)
        Terminal = Scalar("insert into NVTerminal (Name, TerminalType, Protocol, Rotate, Res_Horizontal, Res_Vertical, SendDef, NVRoomID, NVDefaultScreenID, " &
                          "AllowInfoText, ShowAllRooms, PlayerType) values ('Door 1', 0, 0, 0, 800, 600, 1, @p0, @p1, 0, 0, 0); select SCOPE_IDENTITY()", Room1, intTemplate)
        Exec("update NVTerminal set NVParentTerminalID = ID")
        Exec("update NVConfig set IFCType = @p0, IFCAddress = @p1, IFCPollingInterval = 120, IFCLogging = 1, IFCDataSchema = @p2, " &
             "IFCSeparationChar = @p3, IFCEncoding = 65001, IFCUser = 'anonymous', IFCPassword = 'lorveTix', IFCExchangeAccount = 'svc@hotel.test', " &
             "IFCExchangePassword = 'secret', IFCExchangeDomain = 'HOTEL', DefaultPrivateMessage = 'Private meeting'", ifcType, address, schema, separator)
    End Sub

    Friend Server As SqlStub.SqlStubServer

    ''' <summary>One stand-in for the whole run, with 004's update.sql schema; it stops with the process.</summary>
    Private Sub StartDatabase()
        Server = SqlStub.SqlStubServer.Start()
        AtEnd(Sub() Server.Dispose())
        Server.RunScript(Path.Combine(AppContext.BaseDirectory, "update.sql"))
        ConnectionString = Server.ConnectionString()
    End Sub

    ''' <summary>At the end of the run: xunit unloads the tests' AppDomain, or the process ends.</summary>
    Private Sub AtEnd(ByVal stopIt As Action)
        AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() stopIt()
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() stopIt()
    End Sub

    Friend Sub Exec(ByVal strSQL As String, ByVal ParamArray args() As Object)
        SqlStub.SqlStubServer.Exec(ConnectionString, strSQL, args)
    End Sub

    Friend Function Scalar(ByVal strSQL As String, ByVal ParamArray args() As Object) As Object
        Return SqlStub.SqlStubServer.Scalar(ConnectionString, strSQL, args)
    End Function

    Friend Function Rows(ByVal strSQL As String, ByVal ParamArray args() As Object) As List(Of Object())
        Return SqlStub.SqlStubServer.Rows(ConnectionString, strSQL, args)
    End Function

    ''' <summary>Starts frmMain with the connection string in My.Settings and waits until it polls.</summary>
    Friend Function Start() As frmMain
        SetConnection()
        Dim f As New frmMain
        f.Show()
        Pump(Function() Ctl(Of Timer)(f, "timPolling").Enabled)
        Return f
    End Function

    ''' <summary>My.Settings.ConnectionString, where frmMain_Load reads it (the settings class is Friend).</summary>
    Friend Sub SetConnection()
        Dim settings = GetType(frmMain).Assembly.GetType("lorveTix.My.MySettings")
        CType(settings.GetProperty("Default").GetValue(Nothing), Configuration.ApplicationSettingsBase)("ConnectionString") = ConnectionString
    End Sub

    ''' <summary>File > Get data now (F5): one poll cycle.</summary>
    Friend Sub Poll(ByVal f As frmMain)
        Ctl(Of ToolStripMenuItem)(f, "tmiGetDataNow").PerformClick()
    End Sub

    Friend Function Ctl(Of T)(ByVal f As Object, ByVal name As String) As T
        Return CType(f.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), T)
    End Function

    Friend Sub Pump(ByVal done As Func(Of Boolean), Optional ByVal seconds As Integer = 60)
        Dim datUntil As Date = Date.Now.AddSeconds(seconds)
        Do Until done() OrElse Date.Now > datUntil
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    Private FtpServer As Process
    Private FtpPort As Integer
    Private ReadOnly FtpRoot As String = Path.Combine(Path.GetTempPath(), "lorveTix.Tests.ftp")

    ''' <summary>
    ''' Where an import file goes: a local path, or a file on an anonymous FTP server (Debian's
    ''' vsftpd, started once for the run) with its ftp:// address for NVConfig.IFCAddress.
    ''' </summary>
    Friend Function InputFile(ByVal strName As String, ByVal bolFtp As Boolean, ByRef strAddress As String) As String
        If Not bolFtp Then
            strAddress = Path.Combine(Work, strName)
            Return strAddress
        End If
        If FtpServer Is Nothing Then
            Directory.CreateDirectory(FtpRoot)
            Directory.CreateDirectory("/var/run/vsftpd/empty")
            Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
            listener.Start() : FtpPort = CType(listener.LocalEndpoint, Net.IPEndPoint).Port : listener.Stop()
            Dim strConf As String = Path.Combine(Path.GetTempPath(), "lorveTix.Tests.vsftpd.conf")
            File.WriteAllText(strConf, String.Join(vbLf, "listen=YES", "listen_address=127.0.0.1", "listen_port=" & FtpPort, "background=NO",
                                                   "anonymous_enable=YES", "no_anon_password=YES", "local_enable=NO", "anon_root=" & FtpRoot,
                                                   "seccomp_sandbox=NO", "secure_chroot_dir=/var/run/vsftpd/empty") & vbLf)
            FtpServer = Process.Start(New ProcessStartInfo("vsftpd", strConf) With {.UseShellExecute = False})
            AtEnd(Sub() If Not FtpServer.HasExited Then FtpServer.Kill())
            Pump(Function()
                     Try
                         Using client As New Net.Sockets.TcpClient("127.0.0.1", FtpPort)
                             Return True
                         End Using
                     Catch ex As Net.Sockets.SocketException
                         Return False
                     End Try
                 End Function, 10)
        End If
        strAddress = "ftp://127.0.0.1:" & FtpPort & "/" & strName
        Return Path.Combine(FtpRoot, strName)
    End Function
End Module
