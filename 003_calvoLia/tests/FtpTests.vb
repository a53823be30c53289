Imports System.Diagnostics
Imports System.Drawing
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Xunit

''' <summary>The database stand-in plus vsftpd (Debian's package) on a free local port: the user ftp (any password; PAM service
''' runuser, which lets a root-run vsftpd in) is locked into a temporary folder, as on a display's own FTP server.</summary>
Public Class FtpFixture
    Inherits DbFixture
    ''' <summary>
    ''' Per-fixture folder: "root" is the FTP user's chroot, and "empty" is the folder vsftpd's
    ''' secure_chroot_dir points to.
    ''' </summary>
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "calvoLia-ftp-" & Guid.NewGuid.ToString("N"))
    Public ReadOnly Port As Integer
    Private ReadOnly proc As Process

    Public Sub New()
        Me.New(True)
    End Sub

    ''' <param name="bolPassive">False: the server refuses passive mode, as where it is blocked.</param>
    Protected Sub New(ByVal bolPassive As Boolean)
        ' A free port is found by binding port 0 on loopback and releasing it before vsftpd takes
        ' it.
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start() : Port = CType(l.LocalEndpoint, IPEndPoint).Port : l.Stop()
        Directory.CreateDirectory(Path.Combine(Folder, "root"))
        ' The folder is created by the test process, so mode 777 lets the ftp user write into it.
        Process.Start("chmod", "777 " & Path.Combine(Folder, "root")).WaitForExit()
        Directory.CreateDirectory(Path.Combine(Folder, "empty"))
        File.WriteAllText(Path.Combine(Folder, "vsftpd.conf"), String.Join(vbLf, {
            "listen=YES", "listen_address=127.0.0.1", "listen_port=" & Port, "background=NO", "anonymous_enable=NO",
            "local_enable=YES", "pam_service_name=runuser", "chroot_local_user=YES", "allow_writeable_chroot=YES",
            "local_root=" & Path.Combine(Folder, "root"), "write_enable=YES", "local_umask=022",
            "pasv_enable=" & If(bolPassive, "YES", "NO"), "pasv_address=127.0.0.1", "seccomp_sandbox=NO", "secure_chroot_dir=" & Path.Combine(Folder, "empty")}) & vbLf)
        proc = Process.Start(New ProcessStartInfo("/usr/sbin/vsftpd", Path.Combine(Folder, "vsftpd.conf")) With {.UseShellExecute = False})
        ' Polls up to 50 times, 100 ms apart (about 5 seconds), until the port accepts a
        ' connection; if it never does, the constructor still returns and the tests fail when they
        ' connect.
        For i As Integer = 1 To 50
            Try
                Using c As New TcpClient("127.0.0.1", Port)
                    Exit For
                End Using
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

    Public ReadOnly Property Root As String
        Get
            Return Path.Combine(Folder, "root")
        End Get
    End Property

    Public Overrides Sub Dispose()
        ' The server is stopped before its folder is deleted, and the base database fixture is
        ' disposed last.
        If Not proc.HasExited Then proc.Kill()
        Directory.Delete(Folder, True)
        MyBase.Dispose()
    End Sub
End Class

''' <summary>FTP terminals (protocol 0): each task group through frmMain's upload tick and ComChannel.</summary>
Public Class FtpTests
    Implements IClassFixture(Of FtpFixture)
    Private ReadOnly ftp As FtpFixture
    Private ReadOnly cs As String
    Private ReadOnly intTerminal As Integer

    Public Sub New(ByVal fixture As FtpFixture)
        ftp = fixture
        ' The fixture, and so the FTP root, is shared by every test of the class, so each test
        ' empties the root first.
        For Each strEntry As String In Directory.GetFileSystemEntries(ftp.Root)
            If Directory.Exists(strEntry) Then Directory.Delete(strEntry, True) Else File.Delete(strEntry)
        Next
        cs = ftp.NewDatabase()
        intTerminal = AddTerminal(cs, 0, "127.0.0.1:" & ftp.Port)
    End Sub

    <Fact>
    Public Sub PictureReplacesTheImagesOnTheTerminal()
        ' old.png must go and notes.txt must stay: the picture job removes other images but leaves
        ' other files alone.
        File.WriteAllText(Path.Combine(ftp.Root, "old.png"), "x")
        File.WriteAllText(Path.Combine(ftp.Root, "notes.txt"), "x")
        Dim bytImage As Byte() = Jpeg(Color.Red)
        Sql(cs, "insert into NVImages (Name, Image) values ('p', @p0)", bytImage)
        Dim intJob As Integer = AddJob(cs, 0, intTerminal, intImage:=1)
        Assert.Equal("S,0", RunJob(cs, intJob))
        ' The upload is byte for byte the JPEG stored in NVImages.
        Assert.Equal(bytImage, File.ReadAllBytes(Path.Combine(ftp.Root, "picture.jpg")))
        Assert.False(File.Exists(Path.Combine(ftp.Root, "old.png")))
        Assert.True(File.Exists(Path.Combine(ftp.Root, "notes.txt")))
        Assert.Equal(2, Sql(cs, "select Status from NVTerminal where ID = @p0", intTerminal))
    End Sub

    <Fact>
    Public Sub ConnectorRowsIgnoreStatusSendsToADisconnectedTerminal()
        ' With IgnoreStatus = 1 on the connector, the job is sent even though the terminal is
        ' marked 3.
        Sql(cs, "update NVConnectors set IgnoreStatus = 1 update NVTerminal set Status = 3")
        Dim bytImage As Byte() = Jpeg(Color.Red)
        Sql(cs, "insert into NVImages (Name, Image) values ('p', @p0)", bytImage)
        Dim intJob As Integer = AddJob(cs, 0, intTerminal, intImage:=1)
        Assert.Equal("S,0", RunJob(cs, intJob))
        Assert.Equal(bytImage, File.ReadAllBytes(Path.Combine(ftp.Root, "picture.jpg")))
    End Sub

    <Fact>
    Public Sub SequenceSendsParameterFileAndNumberedPictures()
        Sql(cs, "insert into NVSequences (ImageCount, Interval, NVTerminalID) values (2, 8, @p0)", intTerminal)
        ' The rows are inserted out of order: the numbering comes from SequenceOrder, so "a"
        ' (green, order 1) becomes picture01; the comparison relies on Jpeg returning the same
        ' bytes for the same colour.
        Sql(cs, "insert into NVImages (Name, Image, NVSequenceID, SequenceOrder) values ('b', @p0, 1, 2)", Jpeg(Color.Blue))
        Sql(cs, "insert into NVImages (Name, Image, NVSequenceID, SequenceOrder) values ('a', @p0, 1, 1)", Jpeg(Color.Green))
        ' Job type 6 carries the parameter XML, which is uploaded unchanged as parameter.xml.
        Dim intJob As Integer = AddJob(cs, 6, intTerminal, intSequence:=1, strXML:="<parameter interval=""8"" />")
        Assert.Equal("S,0", RunJob(cs, intJob))
        Assert.Equal("<parameter interval=""8"" />", File.ReadAllText(Path.Combine(ftp.Root, "parameter.xml")))
        Assert.Equal(Jpeg(Color.Green), File.ReadAllBytes(Path.Combine(ftp.Root, "picture01.jpg")))
        Assert.Equal(Jpeg(Color.Blue), File.ReadAllBytes(Path.Combine(ftp.Root, "picture02.jpg")))
    End Sub

    <Fact>
    Public Sub MovieAndStopMovie()
        Dim strMovie As String = Path.Combine(ftp.Folder, "clip.mp4")
        File.WriteAllBytes(strMovie, {1, 2, 3, 4})
        ' The movie's local file lies outside the FTP root, so only an upload can put it there.
        Sql(cs, "insert into NVMovies (Name, Local, PhysicalPath, FileHash) values ('clip.mp4', 1, @p0, 'h1')", strMovie)
        Dim intJob As Integer = AddJob(cs, 9, intTerminal, intMovie:=1, strXML:="<mplayer play=""1"" />")
        Assert.Equal("S,0", RunJob(cs, intJob))
        ' The movie lands as movie/movie1.mp4, and the job's XML is written as mplayer.xml.
        Assert.Equal(New Byte() {1, 2, 3, 4}, File.ReadAllBytes(Path.Combine(ftp.Root, "movie", "movie1.mp4")))
        Assert.Equal("<mplayer play=""1"" />", File.ReadAllText(Path.Combine(ftp.Root, "mplayer.xml")))

        Dim intStop As Integer = AddJob(cs, 11, intTerminal, intMovie:=1, strXML:="<mplayer play=""0"" />")
        ' The stop job writes its own mplayer.xml, empties the movie folder and deletes both the
        ' local file and the NVMovies row; RunJob reports "gone".
        Assert.Equal("gone", RunJob(cs, intStop))
        Assert.Equal("<mplayer play=""0"" />", File.ReadAllText(Path.Combine(ftp.Root, "mplayer.xml")))
        Assert.Empty(Directory.GetFiles(Path.Combine(ftp.Root, "movie")))
        Assert.False(File.Exists(strMovie))
        Assert.Equal(0, Sql(cs, "select count(*) from NVMovies"))
    End Sub

    <Fact>
    Public Sub UnreachableServerFailsTheJobAndTheTerminal()
        ' Nothing listens on port 1, so the connection fails.
        Sql(cs, "update NVTerminal set IP_Add = '127.0.0.1:1'")
        Sql(cs, "insert into NVImages (Name, Image) values ('p', @p0)", Jpeg(Color.Red))
        Dim intJob As Integer = AddJob(cs, 0, intTerminal, intImage:=1)
        Assert.Equal("N,1", RunJob(cs, intJob))
        Assert.Equal(3, Sql(cs, "select Status from NVTerminal where ID = @p0", intTerminal))

        ' With the connector's Retries at 2 the second failure is final (SF), and the job thread's log line reaches the window.
        Sql(cs, "update NVConnectors set Retries = 2 update NVTerminal set Status = 2 delete from NVLog")
        ' The same job is retried through the form's tick; the status moves from "N,1" to "SF,2"
        ' on the second failure.
        Using f = StartForm(cs)
            Tick(f)
            Assert.Equal("SF,2", WaitJob(cs, intJob))
            Assert.Contains("Task #C" & intJob & " [Lobby] : failed (2)", Text(f, "txtLog"))
        End Using
    End Sub
End Class

''' <summary>
''' Same server, but passive mode is refused.
''' </summary>
Public Class ActiveFtpFixture
    Inherits FtpFixture
    Public Sub New()
        MyBase.New(False)
    End Sub
End Class

''' <summary>An FTP terminal whose connector is set to active mode, on a server that refuses passive mode.</summary>
Public Class ActiveFtpTests
    Implements IClassFixture(Of ActiveFtpFixture)
    Private ReadOnly ftp As ActiveFtpFixture

    Public Sub New(ByVal fixture As ActiveFtpFixture)
        ftp = fixture
    End Sub

    <Fact>
    Public Sub SequenceSendsItsParameterFileInActiveMode()
        ' The database is created inside the test; the root is not cleared, because this class has
        ' a single test.
        Dim cs As String = ftp.NewDatabase()
        Dim intTerminal As Integer = AddTerminal(cs, 0, "127.0.0.1:" & ftp.Port)
        ' NoFTPPassiveMode makes the client use active mode; since the server refuses passive
        ' mode, the upload can only succeed in active mode.
        Sql(cs, "update NVConnectors set NoFTPPassiveMode = 1")
        Sql(cs, "insert into NVSequences (ImageCount, Interval, NVTerminalID) values (1, 8, @p0)", intTerminal)
        Sql(cs, "insert into NVImages (Name, Image, NVSequenceID, SequenceOrder) values ('a', @p0, 1, 1)", Jpeg(Color.Green))
        Dim intJob As Integer = AddJob(cs, 6, intTerminal, intSequence:=1, strXML:="<parameter interval=""8"" />")
        Assert.Equal("S,0", RunJob(cs, intJob))
        Assert.Equal("<parameter interval=""8"" />", File.ReadAllText(Path.Combine(ftp.Root, "parameter.xml")))
    End Sub
End Class
