Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports Xunit

''' <summary>EPOP labels (protocol 3) through 001's Bounce API on the Bounce database stand-in
''' (stubs/BounceDatabase/bounce.sql); the test plays the Bounce server's part (an EPOP reporting itself configured).</summary>
Public Class EpopTests
    Implements IClassFixture(Of DbFixture)
    Private ReadOnly db As DbFixture
    Private ReadOnly cs As String
    Private ReadOnly csBounce As String
    Private Const Serial As String = "AB00000042B"

    Public Sub New(ByVal fixture As DbFixture)
        db = fixture
        cs = fixture.NewDatabase()
        fixture.Srv.RunScript(Path.Combine(Root, "stubs", "BounceDatabase", "bounce.sql"), "Bounce" & cs.GetHashCode)
        csBounce = fixture.Srv.ConnectionString("Bounce" & cs.GetHashCode)
        Settings()("BounceConnectionString") = csBounce
    End Sub

    ''' <summary>Runs the upload tick, answers the EPOP's configuration once it is registered, and waits until NVTerminal.MoDiConfiguration
    ''' is intEnd and the Bounce database holds no display strGone.</summary>
    Private Sub Configure(ByVal intEnd As Integer, Optional ByVal strGone As String = "")
        Using f = StartForm(cs)
            Tick(f)
            Dim datEnd As Date = Now.AddSeconds(60)
            While (Sql(cs, "select MoDiConfiguration from NVTerminal where ID = 1") <> intEnd OrElse Sql(csBounce, "select count(*) from display_tbl where serialNumber = @p0", strGone) > 0) AndAlso Now < datEnd
                Sql(csBounce, "update display_tbl set configured = 2")
                Application.DoEvents()
                Threading.Thread.Sleep(100)
            End While
        End Using
    End Sub

    <Fact>
    Public Sub RegisterSendReplaceAndUnregisterALabel()
        Dim intTerminal As Integer = AddTerminal(cs, 3, Serial)
        Sql(cs, "update NVTerminal set MoDiConfiguration = 2, OldAddress = @p0", Serial)
        Configure(1)
        Assert.Equal(1, Sql(cs, "select MoDiConfiguration from NVTerminal where ID = 1"))
        Assert.Equal(1, Sql(csBounce, "select count(*) from assigned_display_tbl A inner join product_tbl P on P.product_id = A.product_id where P.externalIdentifier = @p0", Serial))

        Sql(cs, "insert into NVImages (Name, Image) values ('not a label size', @p0)", Jpeg(Color.White))
        Sql(cs, "insert into NVImages (Name, Image) values ('p', @p0)", Jpeg(Color.White, 320, 240))
        Using f = StartForm(cs)
            Tick(f)
            Assert.Equal("N,1", WaitJob(cs, AddJob(cs, 0, intTerminal, intImage:=1)))
        End Using
        Sql(cs, "delete from NVFTPUpload update NVTerminal set Status = 2")
        Using f = StartForm(cs)
            Tick(f)
            Assert.Equal("S,0", WaitJob(cs, AddJob(cs, 0, intTerminal, intImage:=2)))
        End Using
        Assert.Equal(1, Sql(csBounce, "select count(*) from api_queue_tbl"))

        ' Replace: the new label takes over, the old one is removed and the label's latest job is sent again.
        Sql(cs, "update NVTerminal set MoDiConfiguration = 4, IP_Add = 'AB00000043B'")
        Configure(1, Serial)
        Assert.Equal("AB00000043B", Sql(csBounce, "select P.externalIdentifier from assigned_display_tbl A inner join product_tbl P on P.product_id = A.product_id"))
        Assert.Equal(0, Sql(csBounce, "select count(*) from display_tbl where serialNumber = @p0", Serial))
        Assert.Equal("N", Sql(cs, "select Status from NVFTPUpload"))

        Sql(cs, "update NVTerminal set MoDiConfiguration = 3, OldAddress = 'AB00000043B'")
        Configure(0)
        Assert.Equal(0, Sql(csBounce, "select count(*) from product_tbl"))
    End Sub
End Class
