Imports System.Drawing
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Windows.Forms
Imports Xunit

''' <summary>Folder terminals: UNC/local folder (protocol 2) and HTML5 folder (protocol 6) with the built-in web server.</summary>
Public Class FolderTests
    Implements IClassFixture(Of DbFixture), IDisposable
    Private ReadOnly cs As String
    Private ReadOnly strExport As String = Path.Combine(Path.GetTempPath(), "calvoLia-export-" & Guid.NewGuid.ToString("N"))

    Public Sub New(ByVal fixture As DbFixture)
        cs = fixture.NewDatabase()
        Directory.CreateDirectory(strExport)
        ' Folder terminals write under DefaultExportPath, so pointing it at the temporary folder
        ' keeps all output inside the test.
        Sql(cs, "update NVConfig set DefaultExportPath = @p0", strExport)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(strExport, True)
    End Sub

    ''' <summary>
    ''' Path of a file in subfolder 7 of the export folder, where this database's terminal writes.
    ''' </summary>
    Private Function Folder(ByVal strFile As String) As String
        Return Path.Combine(strExport, "7", strFile)
    End Function

    <Fact>
    Public Sub FolderPictureAndSequence()
        Dim intTerminal As Integer = AddTerminal(cs, 2, "")
        ' The folder is made in advance only so that a stale file can be placed there before the
        ' first job.
        Directory.CreateDirectory(Path.Combine(strExport, "7"))
        File.WriteAllText(Folder("old.jpg"), "x")
        Sql(cs, "insert into NVImages (Name, Image) values ('p', @p0)", Jpeg(Color.Red))
        Assert.Equal("S,0", RunJob(cs, AddJob(cs, 0, intTerminal, intImage:=1)))
        ' The picture job clears old.jpg from the terminal's folder.
        Assert.False(File.Exists(Folder("old.jpg")))
        Assert.True(New Bitmap(Folder("picture.jpg")).GetPixel(4, 4).R > 200)

        Sql(cs, "insert into NVSequences (ImageCount, Interval, NVTerminalID) values (2, 8, @p0)", intTerminal)
        Sql(cs, "insert into NVImages (Name, Image, NVSequenceID, SequenceOrder) values ('a', @p0, 1, 1)", Jpeg(Color.Blue))
        Sql(cs, "insert into NVImages (Name, Image, NVSequenceID, SequenceOrder) values ('b', @p0, 1, 2)", Jpeg(Color.Lime))
        Assert.Equal("S,0", RunJob(cs, AddJob(cs, 5, intTerminal, intSequence:=1)))
        ' B above 200 shows that picture01 is the blue image, SequenceOrder 1; the tolerance
        ' allows for JPEG loss.
        Assert.True(New Bitmap(Folder("picture01.jpg")).GetPixel(4, 4).B > 200)
        Assert.True(File.Exists(Folder("picture02.jpg")))
        ' Sending the sequence removes the single picture.jpg.
        Assert.False(File.Exists(Folder("picture.jpg")))
    End Sub

    <Fact>
    Public Sub FolderPictureThatCannotBeDecodedFails()
        Dim intTerminal As Integer = AddTerminal(cs, 2, "")
        ' Three bytes that are not an image, so decoding fails; the job fails and the terminal is
        ' marked 3.
        Sql(cs, "insert into NVImages (Name, Image) values ('p', @p0)", New Byte() {1, 2, 3})
        Assert.Equal("N,1", RunJob(cs, AddJob(cs, 0, intTerminal, intImage:=1)))
        Assert.Equal(3, Sql(cs, "select Status from NVTerminal where ID = @p0", intTerminal))
    End Sub

    <Fact>
    Public Sub Html5PictureAndMovieAreServed()
        ' A free port for the built-in web server, found by binding port 0 and releasing it.
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start() : Dim intPort As Integer = CType(l.LocalEndpoint, IPEndPoint).Port : l.Stop()
        Dim intTerminal As Integer = AddTerminal(cs, 6, "")
        ' VirtualID and ID are both set to 7, so the URL path /viewMAX/7/ and the export subfolder
        ' 7 refer to the same terminal.
        Sql(cs, "update NVTerminal set VirtualID = '7', ID = 7")
        ' The connector turns on the built-in web server on that port, serving from the export
        ' folder.
        Sql(cs, "update NVConnectors set WebServerEnabled = 1, WebServerPort = @p0, WebServerBaseDirectory = @p1", intPort, strExport)
        Sql(cs, "insert into NVImages (Name, Image) values ('p', @p0)", Jpeg(Color.Red))
        Dim intJob As Integer = AddJob(cs, 0, 7, intImage:=1)
        ' This job runs through the form's tick, because the web server lives with the form; the
        ' fetches must happen before the form is disposed.
        Using f = StartForm(cs)
            Tick(f)
            Assert.Equal("S,0", WaitJob(cs, intJob))
            Assert.Contains("<img id=""picture01"" src=""picture01.jpg"" />", File.ReadAllText(Folder("h5media.html")))
            Assert.Contains("setInterval", File.ReadAllText(Folder("index.html")))
            ' The polling page index.html uses setInterval, and 30000 appears in it.
            Assert.Contains("30000", File.ReadAllText(Folder("index.html")))
            Dim strPage As String = Fetch("http://127.0.0.1:" & intPort & "/viewMAX/7/index.html")
            Assert.Contains("h5media.html", strPage)
            ' After index.html has been fetched, the terminal has a LastConnected date, so serving
            ' the page counts as contact.
            Assert.IsType(Of Date)(Sql(cs, "select LastConnected from NVTerminal where ID = 7"))
            ' The served picture has as many bytes as the file on disk.
            Assert.Equal(File.ReadAllBytes(Folder("picture01.jpg")).Length, Fetch("http://127.0.0.1:" & intPort & "/viewMAX/7/picture01.jpg").Length)
        End Using

        Dim strMovie As String = Path.Combine(strExport, "clip.mp4")
        File.WriteAllBytes(strMovie, {1, 2, 3})
        Sql(cs, "insert into NVMovies (Name, Local, PhysicalPath, X, Y, Width, Height) values ('clip.mp4', 1, @p0, 10, 20, 320, 240)", strMovie)
        ' Type 9 adds the movie; h5media.html then has a video sized 320 by 240 and placed 10 and
        ' 20 pixels from the left and top, and it keeps picture01.
        Assert.Equal("S,0", RunJob(cs, AddJob(cs, 9, 7, intMovie:=1)))
        Dim strMedia As String = File.ReadAllText(Folder("h5media.html"))
        Assert.Contains("<video id=""media"" width=""320"" height=""240""", strMedia)
        Assert.Contains("<source src=""clip.mp4""", strMedia)
        Assert.Contains("left: 10px; top: 20px", strMedia)
        Assert.Contains("picture01.jpg", strMedia)
        Assert.Equal(New Byte() {1, 2, 3}, File.ReadAllBytes(Folder("clip.mp4")))
    End Sub

    <Fact>
    Public Sub Html5FolderThatCannotBeMadeFails()
        Dim intTerminal As Integer = AddTerminal(cs, 6, "")
        ' A plain file named 7 occupies the place of the terminal's folder, so the folder cannot
        ' be created and the job must fail.
        File.WriteAllText(Path.Combine(strExport, "7"), "a file where the folder should be")
        Sql(cs, "insert into NVImages (Name, Image) values ('p', @p0)", Jpeg(Color.Red))
        Assert.Equal("N,1", RunJob(cs, AddJob(cs, 0, intTerminal, intImage:=1)))
    End Sub
End Class
