Imports System.Drawing
Imports System.IO
Imports Xunit

''' <summary>SMIL players with the REST API (protocol 4) through the player stand-in at 127.0.0.3:8080.</summary>
Public Class RestTests
    Implements IClassFixture(Of DbFixture), IDisposable
    ''' <summary>
    ''' Connection string of this test's own database. xUnit builds a new RestTests instance for
    ''' every test, so each test gets a fresh viewMAX database from the shared fixture.
    ''' </summary>
    Private ReadOnly cs As String
    Private ReadOnly intTerminal As Integer
    ''' <summary>
    ''' A unique temporary folder per instance, passed to RestPlayer as its storage. Dispose deletes
    ''' it recursively, so files from one test never reach the next.
    ''' </summary>
    Private ReadOnly strFolder As String = Path.Combine(Path.GetTempPath(), "calvoLia-player-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly player As SmilPlayer.RestPlayer

    Public Sub New(ByVal fixture As DbFixture)
        cs = fixture.NewDatabase()
        intTerminal = AddTerminal(cs, 4, "127.0.0.3")
        player = New SmilPlayer.RestPlayer("127.0.0.3", 8080, strFolder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        player.Dispose()
        Directory.Delete(strFolder, True)
    End Sub

    ''' <summary>
    ''' Maps a file name to its place under user-data in the test folder, where the asserts read
    ''' what the upload left on the player.
    ''' </summary>
    Private Function OnPlayer(ByVal strFile As String) As String
        Return Path.Combine(strFolder, "user-data", strFile)
    End Function

    <Fact>
    Public Sub PictureThenSequenceReplaceThePlayersContent()
        Dim bytImage As Byte() = Jpeg(Color.Red)
        Sql(cs, "insert into NVImages (Name, Image) values ('p', @p0)", bytImage)
        ' Image 1 is the only NVImages row, inserted just above. "S,0" is Status S with Counter 0,
        ' in the form WaitJob returns.
        Assert.Equal("S,0", RunJob(cs, AddJob(cs, 0, intTerminal, intImage:=1)))
        Assert.Equal(bytImage, File.ReadAllBytes(OnPlayer("picture.jpg")))
        Assert.Contains("picture.jpg", File.ReadAllText(OnPlayer("index.smil")))
        ' The test expects app-exec.json to name index.smil on localhost port 8080, so that the
        ' player is pointed at the new index.
        Assert.Contains("""uri"":""http://localhost:8080/v2/user-data/index.smil""", File.ReadAllText(Path.Combine(strFolder, "app-exec.json")))

        ' In this fresh database the sequence takes ID 1 and its images take IDs 2 and 3.
        ' SequenceOrder 1 and 2 become picture01.jpg and picture02.jpg on the player.
        Sql(cs, "insert into NVSequences (ImageCount, Interval, NVTerminalID) values (2, 8, @p0)", intTerminal)
        Sql(cs, "insert into NVImages (Name, Image, NVSequenceID, SequenceOrder) values ('a', @p0, 1, 1)", Jpeg(Color.Blue))
        Sql(cs, "insert into NVImages (Name, Image, NVSequenceID, SequenceOrder) values ('b', @p0, 1, 2)", Jpeg(Color.Lime))
        Assert.Equal("S,0", RunJob(cs, AddJob(cs, 6, intTerminal, intSequence:=1)))
        ' The sequence upload replaces the player's content, so the single picture from the first
        ' job must be gone.
        Assert.False(File.Exists(OnPlayer("picture.jpg")))
        Assert.Equal(Jpeg(Color.Lime), File.ReadAllBytes(OnPlayer("picture02.jpg")))
        Dim strIndex As String = File.ReadAllText(OnPlayer("index.smil"))
        Assert.Contains("picture01.jpg", strIndex)
        Assert.Contains("picture02.jpg", strIndex)
    End Sub

    <Fact>
    Public Sub MovieThenStopMovie()
        Sql(cs, "insert into NVImages (Name, Image) values ('p', @p0)", Jpeg(Color.Red))
        Assert.Equal("S,0", RunJob(cs, AddJob(cs, 0, intTerminal, intImage:=1)))
        Dim strMovie As String = Path.Combine(strFolder, "clip.mp4")
        ' A local movie whose PhysicalPath lies inside the test folder, so Dispose removes it
        ' along with everything else.
        File.WriteAllBytes(strMovie, {5, 6, 7})
        Sql(cs, "insert into NVMovies (Name, Local, PhysicalPath, X, Y, Width, Height, FileHash) values ('clip.mp4', 1, @p0, 10, 20, 320, 240, 'h')", strMovie)
        Assert.Equal("S,0", RunJob(cs, AddJob(cs, 9, intTerminal, intMovie:=1)))
        Assert.Equal(New Byte() {5, 6, 7}, File.ReadAllBytes(OnPlayer("clip.mp4")))
        Assert.Contains("clip.mp4", File.ReadAllText(OnPlayer("index.smil")))

        ' Deleted first, so that the later check proves the stop-movie job wrote app-exec.json
        ' again.
        File.Delete(Path.Combine(strFolder, "app-exec.json"))
        ' Job type 11 ends with its row deleted, which WaitJob reports as "gone". The checks below
        ' expect the player's copy, the source file and the NVMovies row to be removed as well.
        Assert.Equal("gone", RunJob(cs, AddJob(cs, 11, intTerminal, intMovie:=1)))
        Assert.False(File.Exists(OnPlayer("clip.mp4")))
        Assert.False(File.Exists(strMovie))
        Assert.True(File.Exists(Path.Combine(strFolder, "app-exec.json")))
        Assert.Equal(0, Sql(cs, "select count(*) from NVMovies"))

        ' A movie from the network is named by its URL.
        Sql(cs, "insert into NVMovies (Name, Local, URL, X, Y, Width, Height, FileHash) values ('', 0, 'http://media.test/clip2.mp4', 10, 20, 320, 240, 'h2')")
        ' The first movie row was deleted above, so the network movie is row 2.
        Assert.Equal("S,0", RunJob(cs, AddJob(cs, 9, intTerminal, intMovie:=2)))
        Assert.Contains("http://media.test/clip2.mp4", File.ReadAllText(OnPlayer("index.smil")))
    End Sub

    <Fact>
    Public Sub MissingImageOrUnreachablePlayerFailsTheJob()
        ' A sequence with an image missing sends no index.
        Sql(cs, "insert into NVSequences (ImageCount, Interval, NVTerminalID) values (2, 8, @p0)", intTerminal)
        Sql(cs, "insert into NVImages (Name, Image, NVSequenceID, SequenceOrder) values ('a', @p0, 1, 1)", Jpeg(Color.Blue))
        ' Row 'b' gets no Image value, so the sequence has a missing image.
        Sql(cs, "insert into NVImages (Name, NVSequenceID, SequenceOrder) values ('b', 1, 2)")
        ' "N,1": the job stays pending, with its counter raised to 1 after the failed attempt.
        Assert.Equal("N,1", RunJob(cs, AddJob(cs, 6, intTerminal, intSequence:=1)))
        Assert.False(File.Exists(OnPlayer("index.smil")))

        ' Points the terminal at an address where no player was created, and sets Status back to 2
        ' so the terminal counts as connected before this job.
        Sql(cs, "update NVTerminal set IP_Add = '127.0.0.4', Status = 2")
        Sql(cs, "insert into NVImages (Name, Image) values ('p', @p0)", Jpeg(Color.Red))
        Assert.Equal("N,1", RunJob(cs, AddJob(cs, 0, intTerminal, intImage:=1)))
        ' The failed upload leaves the terminal at Status 3, the value CheckStatus gives an
        ' unreachable terminal.
        Assert.Equal(3, Sql(cs, "select Status from NVTerminal where ID = @p0", intTerminal))
        ' An index that does not reach the player is a failed upload.
        Assert.False(New calvoLia.vmSMIL.pushRest("c", 1, "127.0.0.4", New Net.NetworkCredential(), 5, "t", True, False, cs).UploadIndex("<smil/>"))
    End Sub
End Class
