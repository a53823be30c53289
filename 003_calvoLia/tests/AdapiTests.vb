Imports System.Drawing
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Xunit

''' <summary>SMIL players with ADAPI SOAP (protocol 1) through the player stand-in on 127.0.0.3 and a free port.</summary>
Public Class AdapiTests
    Implements IClassFixture(Of DbFixture), IDisposable
    Private ReadOnly cs As String
    Private ReadOnly intTerminal As Integer
    Private ReadOnly strFolder As String = Path.Combine(Path.GetTempPath(), "calvoLia-adapi-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly player As SmilPlayer.AdapiPlayer
    Private ReadOnly intPort As Integer

    Public Sub New(ByVal fixture As DbFixture)
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start() : intPort = CType(l.LocalEndpoint, IPEndPoint).Port : l.Stop()
        cs = fixture.NewDatabase()
        intTerminal = AddTerminal(cs, 1, "127.0.0.3:" & intPort)
        player = New SmilPlayer.AdapiPlayer("127.0.0.3", intPort, strFolder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        player.Dispose()
        Directory.Delete(strFolder, True)
    End Sub

    Private Function OnPlayer(ByVal strFile As String) As String
        Return Path.Combine(strFolder, "user-data", strFile)
    End Function

    <Fact>
    Public Sub PictureThenSequenceArePushedAndPlayed()
        ' A leftover file, which the picture job is expected to clear from the player.
        File.WriteAllText(OnPlayer("stale.jpg"), "x")
        Sql(cs, "insert into NVImages (Name, Image) values ('p', @p0)", Jpeg(Color.Red))
        ' Job type 0 sends NVImages row 1, the only row at this point.
        Assert.Equal("S,0", RunJob(cs, AddJob(cs, 0, intTerminal, intImage:=1)))
        Assert.False(File.Exists(OnPlayer("stale.jpg")))
        ' R above 200 rather than exactly 255, because JPEG is lossy; the pixel only has to stay
        ' clearly red.
        Assert.True(New Bitmap(OnPlayer("picture.jpg")).GetPixel(4, 4).R > 200)
        Assert.Contains("picture.jpg", File.ReadAllText(OnPlayer("index.smil")))
        Assert.Equal("display:0 file:///user-data/index.smil", File.ReadAllText(Path.Combine(strFolder, "play.txt")))

        ' PushSmil answers the object id once the player has taken the file ("200").
        Dim adapi As New AdapiWrapper("http://127.0.0.3:" & intPort, New NetworkCredential())
        ' The session logs in before any push.
        adapi.Session.Login()
        Assert.NotEqual("", adapi.PushSmil("file:///user-data/extra.smil", "<smil/>"))
        Assert.Equal("<smil/>", File.ReadAllText(OnPlayer("extra.smil")))

        ' Sequence 1 holds two images shown 8 apart; the images below belong to it by NVSequenceID
        ' 1 and are ordered by SequenceOrder.
        Sql(cs, "insert into NVSequences (ImageCount, Interval, NVTerminalID) values (2, 8, @p0)", intTerminal)
        Sql(cs, "insert into NVImages (Name, Image, NVSequenceID, SequenceOrder) values ('a', @p0, 1, 1)", Jpeg(Color.Blue))
        Sql(cs, "insert into NVImages (Name, Image, NVSequenceID, SequenceOrder) values ('b', @p0, 1, 2)", Jpeg(Color.Lime))
        ' Job type 5 sends the sequence; it removes the single picture.jpg and writes the pictures
        ' numbered by their order.
        Assert.Equal("S,0", RunJob(cs, AddJob(cs, 5, intTerminal, intSequence:=1)))
        Assert.False(File.Exists(OnPlayer("picture.jpg")))
        Dim strIndex As String = File.ReadAllText(OnPlayer("index.smil"))
        Assert.Contains("picture01.jpg", strIndex)
        Assert.Contains("picture02.jpg", strIndex)
        Assert.True(File.Exists(OnPlayer("picture02.jpg")))
    End Sub

    <Fact>
    Public Sub MovieThenStopMovie()
        Sql(cs, "insert into NVImages (Name, Image) values ('p', @p0)", Jpeg(Color.Red))
        Assert.Equal("S,0", RunJob(cs, AddJob(cs, 0, intTerminal, intImage:=1)))
        Dim strMovie As String = Path.Combine(strFolder, "clip.mp4")
        File.WriteAllBytes(strMovie, {5, 6, 7})
        ' Local = 1 means the movie is read from PhysicalPath, the three-byte file written just
        ' above.
        Sql(cs, "insert into NVMovies (Name, Local, PhysicalPath, X, Y, Width, Height, FileHash) values ('clip.mp4', 1, @p0, 10, 20, 320, 240, 'h')", strMovie)
        Assert.Equal("S,0", RunJob(cs, AddJob(cs, 9, intTerminal, intMovie:=1)))
        Assert.Equal(New Byte() {5, 6, 7}, File.ReadAllBytes(OnPlayer("clip.mp4")))
        Assert.True(File.Exists(OnPlayer("picture.jpg")))
        Assert.Contains("clip.mp4", File.ReadAllText(OnPlayer("index.smil")))

        ' Type 11 stops the movie; RunJob reports "gone" rather than a status, and the checks
        ' below show the user-data folder emptied, the local file deleted and the NVMovies row
        ' removed.
        Assert.Equal("gone", RunJob(cs, AddJob(cs, 11, intTerminal, intMovie:=1)))
        Assert.Empty(Directory.GetFiles(Path.Combine(strFolder, "user-data")))
        Assert.False(File.Exists(strMovie))
        Assert.Equal(0, Sql(cs, "select count(*) from NVMovies"))

        ' A movie from the network is named by its URL.
        Sql(cs, "insert into NVMovies (Name, Local, URL, X, Y, Width, Height, FileHash) values ('', 0, 'http://media.test/clip2.mp4', 10, 20, 320, 240, 'h2')")
        Assert.Equal("S,0", RunJob(cs, AddJob(cs, 9, intTerminal, intMovie:=2)))
        Assert.Contains("http://media.test/clip2.mp4", File.ReadAllText(OnPlayer("index.smil")))
    End Sub

    <Fact>
    Public Sub MissingLocalMovieFailsTheJob()
        Sql(cs, "insert into NVMovies (Name, Local, PhysicalPath, X, Y, Width, Height, FileHash) values ('gone.mp4', 1, @p0, 10, 20, 320, 240, 'h')", Path.Combine(strFolder, "gone.mp4"))
        ' PhysicalPath names a file that was never written, so the job fails ("N,1") and the SMIL
        ' it carries must not reach the player.
        Assert.Equal("N,1", RunJob(cs, AddJob(cs, 9, intTerminal, intMovie:=1, strXML:="<smil>stale</smil>")))
        ' index.smil may not exist at all, so a missing file counts as empty.
        Assert.DoesNotContain("stale", If(File.Exists(OnPlayer("index.smil")), File.ReadAllText(OnPlayer("index.smil")), ""))
    End Sub

    <Fact>
    Public Sub UnreachablePlayerFailsTheJob()
        Sql(cs, "update NVTerminal set IP_Add = '127.0.0.4:1'")
        Sql(cs, "insert into NVImages (Name, Image) values ('p', @p0)", Jpeg(Color.Red))
        Assert.Equal("N,1", RunJob(cs, AddJob(cs, 0, intTerminal, intImage:=1)))
        ' Status 3 follows a failed send; a successful send leaves 2 in the other tests.
        Assert.Equal(3, Sql(cs, "select Status from NVTerminal where ID = @p0", intTerminal))
        ' A terminal row that cannot be read fails the job too.
        Sql(cs, "update NVTerminal set Rotate = NULL, Status = 2")
        Assert.Equal("N,1", RunJob(cs, AddJob(cs, 0, intTerminal, intImage:=1)))
    End Sub
End Class
