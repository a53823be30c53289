Imports System.Drawing
Imports System.Windows.Forms
Imports Xunit

''' <summary>Issue 10: the picture upload (frmPictureSelect) as frmMain's menu opens it.</summary>
Public Class UploadTests
    Implements IClassFixture(Of DbFixture)
    Private ReadOnly db As DbFixture

    Public Sub New(ByVal fixture As DbFixture)
        db = fixture
    End Sub

    <Fact>
    Public Sub PictureUploadQueuesThePhotoForTheDisplay()
        Dim cs As String = db.NewDatabase()
        Sql(cs, "insert NVTerminal (Name, SubDisplay) values ('Hall', 0)")
        Dim m As frmMain = ShowMain(cs)
        m.mnuPictureSelect.PerformClick()
        Dim f As frmPictureSelect = OpenForms().OfType(Of frmPictureSelect).Single
        Dim lstDialogs As New List(Of String)
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub() lstDialogs.AddRange(CloseDialogs())
        t.Start()
        f.cbTerminal.SelectedIndex = 0
        f.Dt_Date.Value = New Date(2027, 3, 4)
        f.Dt_time.Value = New Date(2027, 3, 4, 9, 30, 0)
        f.TxtBoxPictPath.Text = "lobby.jpg"
        f.PictBPrev.Image = New Bitmap(40, 30)
        f.ButSave.PerformClick()
        t.Stop()
        f.Close()
        m.Close()
        Assert.Empty(lstDialogs)
        Assert.Equal(New Date(2027, 3, 4, 9, 30, 0), Sql(cs, "select DateTime_From from NVFTPUpload where NVTerminalID = 1 and Note = 'lobby.jpg' and Status = 'N'"))
        Dim bytPhoto As Byte() = Sql(cs, "select Photo from NVBigDPhoto where ID = (select NVBigDPhotoID from NVFTPUpload)")
        Assert.Equal(New Size(40, 30), Image.FromStream(New IO.MemoryStream(bytPhoto)).Size)
    End Sub
End Class
