Imports System.Drawing
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Xunit

''' <summary>LC/tag labels through the label server stand-in, and the device-check timer.</summary>
Public Class DeviceTests
    Implements IClassFixture(Of DbFixture)
    Private ReadOnly cs As String

    Public Sub New(ByVal fixture As DbFixture)
        cs = fixture.NewDatabase()
    End Sub

    <Fact>
    Public Sub LabelPictureGoesToTheLabelServer()
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), "calvoLia-labels-" & Guid.NewGuid.ToString("N"))
        ' Protocol 5 with the address LBL42, which later becomes the prefix of the file the label
        ' server writes.
        Dim intTerminal As Integer = AddTerminal(cs, 5, "LBL42")
        Sql(cs, "insert into NVImages (Name, Image) values ('p', @p0)", Jpeg(Color.Black))
        ' With no label server running, the first attempt fails and marks the terminal 3.
        Assert.Equal("N,1", RunJob(cs, AddJob(cs, 0, intTerminal, intImage:=1)))
        Assert.Equal(3, Sql(cs, "select Status from NVTerminal where ID = @p0", intTerminal))
        ' One batch clears the upload queue and sets the terminal back to 2, so the retry starts
        ' from a clean state.
        Sql(cs, "delete from NVFTPUpload update NVTerminal set Status = 2")
        Using New LabelServer.Server(8001, strFolder)
            Assert.Equal("S,0", RunJob(cs, AddJob(cs, 0, intTerminal, intImage:=1)))
        End Using
        Using bmp As New Bitmap(Path.Combine(strFolder, "LBL42_0.png"))
            Assert.Equal(8, bmp.Width)
            Assert.True(bmp.GetPixel(4, 4).R < 50)
        End Using
        Directory.Delete(strFolder, True)
    End Sub

    <Fact>
    Public Sub LabelReplyStartingWithTheTransactionIsASuccess()
        Dim intTerminal As Integer = AddTerminal(cs, 5, "LBL7")
        Sql(cs, "insert into NVImages (Name, Image) values ('p', @p0)", Jpeg(Color.Black))
        ' An HttpListener on localhost:8001/service/ plays the label server and answers exactly
        ' one request with a reply that begins with a Transaction element, which the job must
        ' count as success.
        Using l As New HttpListener
            l.Prefixes.Add("http://localhost:8001/service/")
            l.Start()
            l.BeginGetContext(Sub(ar)
                                  Dim ctx As HttpListenerContext = l.EndGetContext(ar)
                                  Dim b() As Byte = System.Text.Encoding.UTF8.GetBytes("<Transaction id=""1""/>")
                                  ctx.Response.OutputStream.Write(b, 0, b.Length)
                                  ctx.Response.Close()
                              End Sub, Nothing)
            Assert.Equal("S,0", RunJob(cs, AddJob(cs, 0, intTerminal, intImage:=1)))
        End Using
    End Sub

    <Fact>
    Public Sub DeviceCheckPingsAndProbesTerminals()
        Sql(cs, "insert into NVTerminal (Name, IP_Add, Protocol, Status, NVParentTerminalID) values ('ftp', '127.0.0.1', 0, 0, 1)")
        Sql(cs, "insert into NVTerminal (Name, IP_Add, Protocol, Status, NVParentTerminalID) values ('rest up', '127.0.0.1', 4, 0, 2)")
        Sql(cs, "insert into NVTerminal (Name, IP_Add, Protocol, Status, NVParentTerminalID) values ('rest down', '127.0.0.2', 4, 0, 3)")
        Dim player As New TcpListener(IPAddress.Loopback, 8080)
        player.Start()
        Try
            ' The form runs one upload tick, and then the device-check handler is called directly
            ' with no sender or arguments instead of waiting for its timer.
            Using f = StartForm(cs)
                Tick(f)
                CallM(f, "OnCheckDeviceTimer", Nothing, Nothing)
            End Using
        Finally
            player.Stop()
        End Try
        ' The reachable terminals end at 2, the unreachable REST terminal at 3, and the reachable
        ' REST terminal gets a LastConnected date rather than NULL.
        Assert.Equal(2, Sql(cs, "select Status from NVTerminal where ID = 1"))
        Assert.Equal(2, Sql(cs, "select Status from NVTerminal where ID = 2"))
        Assert.Equal(3, Sql(cs, "select Status from NVTerminal where ID = 3"))
        Assert.IsType(Of Date)(Sql(cs, "select LastConnected from NVTerminal where ID = 2"))
    End Sub
End Class
