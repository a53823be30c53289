Imports System.Drawing
Imports System.Windows.Forms
Imports Xunit

''' <summary>The picture upload and the manual import, as frmMain's menu opens them.</summary>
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
        Dim f As frmPictureSelect = Nothing
        Dim lstDialogs As New List(Of String)
        Dim t As New Timer With {.Interval = 200}
        ' The menu shows the upload as a dialog: the user fills it in and presses Save (a posted call, so that this
        ' tick ends first), which closes it and ends the menu's ShowDialog.
        AddHandler t.Tick, Sub()
                               If OpenForms().Any(Function(x) x.GetType.Name = "MessageBoxForm") Then
                                   lstDialogs.AddRange(CloseDialogs())
                               ElseIf f Is Nothing Then
                                   f = OpenForms().OfType(Of frmPictureSelect).Single
                                   f.cbTerminal.SelectedIndex = 0
                                   f.Dt_Date.Value = New Date(2027, 3, 4)
                                   f.Dt_time.Value = New Date(2027, 3, 4, 9, 30, 0)
                                   f.TxtBoxPictPath.Text = "lobby.jpg"
                                   f.PictBPrev.Image = New Bitmap(40, 30)
                                   f.BeginInvoke(New Action(AddressOf f.ButSave.PerformClick))
                               End If
                           End Sub
        t.Start()
        m.mnuPictureSelect.PerformClick()
        t.Stop()
        Assert.False(f.Visible)
        m.Close()
        Assert.Empty(lstDialogs)
        Assert.Equal(New Date(2027, 3, 4, 9, 30, 0), Sql(cs, "select DateTime_From from NVFTPUpload where NVTerminalID = 1 and Note = 'lobby.jpg' and Status = 'N'"))
        Dim bytPhoto As Byte() = Sql(cs, "select Photo from NVBigDPhoto where ID = (select NVBigDPhotoID from NVFTPUpload)")
        Assert.Equal(New Size(40, 30), Image.FromStream(New IO.MemoryStream(bytPhoto)).Size)
    End Sub

    ''' <summary>The user picks a .csv file in frmDataImport's file dialog, then presses Import.</summary>
    <Fact>
    Public Sub CsvImportWritesTheValidEventsOfTheFile()
        Dim cs As String = db.NewDatabase()
        Sql(cs, "insert NVRoom (Name, InterfaceID, Hide, DispOrder) values ('Hall', 'H1', 0, 1)")
        Sql(cs, "update NVConfig set IFCType = 5, IFCSeparationChar = 59, IFCDataSchema = '0:InterfaceID,1:RoomName,2:DateTimeFrom,3:DateTimeTo,4:Notes1'")
        ' Next-day publishing at 18:00, and a customer named as the event's Notes1 with a large and a small image.
        Sql(cs, "update NVConfig set EventNextDayPublishEnabled = 1, EventNextDayPublishTime = '18:00'")
        Sql(cs, "insert NVCustomers (Name, PublicDisplay, Image_large, Image_small) values ('Board meeting', 'Board', @p0, @p1)", New Byte() {1, 1, 1}, New Byte() {2})
        Dim strFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "import-" & Guid.NewGuid.ToString("N") & ".csv")
        Dim d As Date = Now.Date.AddDays(1)
        IO.File.WriteAllLines(strFile, {"7;H1;" & d.ToString("yyyy-MM-dd") & " 10:00;" & d.ToString("yyyy-MM-dd") & " 11:00;Board meeting",
                                        "8;X9;" & d.ToString("yyyy-MM-dd") & " 12:00;" & d.ToString("yyyy-MM-dd") & " 13:00;no such room"})
        Dim m As frmMain = ShowMain(cs)
        ' Behind the licence check: the interface licence enables Import.
        frmMain.bolLicenseInterface = True
        m.mnuEventOverview.PerformClick()
        Dim ov As frmEventOverview = OpenForms().OfType(Of frmEventOverview).Single
        Dim strResult As String = Nothing
        Dim lstDialogs As New List(Of String)
        Dim bolOpened, bolDone As Boolean
        Dim t As New Timer With {.Interval = 200}
        ' Each button is pressed by a posted call, so that this tick ends before a dialog runs its own loop. The file is
        ' opened once (the load pumps messages, so ticks run during it) and Import pressed once the load enabled it.
        AddHandler t.Tick, Sub()
                               Dim imp As frmDataImport = OpenForms().OfType(Of frmDataImport).SingleOrDefault
                               Dim dlg As Form = OpenForms().FirstOrDefault(Function(f) f.Modal AndAlso Not TypeOf f Is frmDataImport)
                               If dlg IsNot Nothing AndAlso dlg.GetType.Name = "MessageBoxForm" Then
                                   lstDialogs.AddRange(CloseDialogs())
                               ElseIf dlg IsNot Nothing Then
                                   Dim all = Descendants(dlg)
                                   all.OfType(Of ComboBox).First(Function(c) c.GetType Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = strFile
                                   all.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Open").PerformClick()
                               ElseIf imp IsNot Nothing AndAlso imp.Visible Then
                                   If Not bolOpened Then
                                       bolOpened = True
                                       imp.BeginInvoke(New Action(AddressOf imp.btnOpenFile.PerformClick))
                                   ElseIf strResult Is Nothing AndAlso imp.btnImport.Enabled Then
                                       strResult = imp.labValidEvents.Text & " of " & imp.labTotalRows.Text
                                       imp.BeginInvoke(New Action(Sub()
                                                                      imp.btnImport.PerformClick()
                                                                      bolDone = True
                                                                  End Sub))
                                   ElseIf bolDone Then
                                       imp.Close()
                                       t.Stop()
                                   End If
                               End If
                           End Sub
        t.Start()
        ov.btnImport.PerformClick()
        ov.Close()
        m.Close()
        IO.File.Delete(strFile)
        Assert.Equal("1 of 2", strResult)
        Assert.Contains("Event import successful", String.Join(" ", lstDialogs))
        Assert.Equal(1, Sql(cs, "select count(1) from NVInfoBoard"))
        Assert.Equal(d.AddHours(10), Sql(cs, "select EventDtTime_From from NVInfoBoard where NVRoomID = 1"))
        ' A tomorrow's event is public from today's publish time; the small icon column holds the small image.
        Assert.Equal(Now.Date.AddHours(18), Sql(cs, "select PublicDatetime_From from NVInfoBoard"))
        Assert.Equal(New Byte() {2}, Sql(cs, "select PDIcon from NVInfoBoard"))
    End Sub
End Class
