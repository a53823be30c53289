Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The setup forms' jobs as frmMain's menu opens them (New frmX().Show()), on a fresh
''' viewMAX database per test; tests begin behind the licence check by setting frmMain's flags.
''' Message boxes are answered by Answer, which returns their texts.
''' </summary>
Public Class SetupFormsTests
    Implements IClassFixture(Of DbFixture), IDisposable
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets a database of its own built by
    ''' update.sql.
    ''' </summary>
    Private ReadOnly cs As String
    ''' <summary>
    ''' Every form opened through Open is kept here, so Dispose can close the ones a test left open.
    ''' </summary>
    Private ReadOnly lstOpen As New List(Of Form)

    Public Sub New(ByVal fixture As DbFixture)
        cs = fixture.NewDatabase()
        ' frmMain's Shared connection string points the setup forms at this test's database.
        frmMain.strDBConnection = cs
        ' These two keep the connection string of their first use in a Shared field (one per run in the program).
        For Each t As Type In {GetType(frmGroupSetup), GetType(frmClusterSetup)}
            ' A value cached by an earlier test would send these two forms to that test's
            ' database, so it is overwritten for each test.
            t.GetField("strDBConnection", BindingFlags.Static Or BindingFlags.NonPublic).SetValue(Nothing, cs)
        Next
        ' An Enterprise licence for 10 displays, with no interface licence and no security, makes
        ' the headers read "n of 10 displays configured" and shows the Enterprise-only panels.
        frmMain.bolLicenseValid = True
        frmMain.bolLicenseEnterprise = True
        frmMain.intMaxDisplays = 10
        frmMain.bolLicenseInterface = False
        frmMain.bolSecurityEnabled = False
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In lstOpen
            ' Unsaved-changes prompts on close are answered No, so closing stores nothing and no
            ' box is left blocking the test run.
            If Not f.IsDisposed Then Answer(Sub() f.Close(), DialogResult.No)
        Next
        ' frmMain's flags are Shared and outlive the test, so they go back to the unlicensed
        ' values; intMaxDisplays returns to the demo count.
        frmMain.bolLicenseValid = False
        frmMain.bolLicenseEnterprise = False
        frmMain.intMaxDisplays = frmMain.intDemoDisplays
    End Sub

    Private Function Open(Of T As {Form, New})() As T
        Dim f As New T
        lstOpen.Add(f)
        ' Opening must not raise any message box. DoEvents lets the Load and Shown handlers finish
        ' before the form is used. Comparing the joined texts with "" makes a failure show the box
        ' texts.
        Assert.Equal("", String.Join(" / ", Answer(Sub()
                                                       f.Show()
                                                       Application.DoEvents()
                                                   End Sub)))
        Return f
    End Function

    ''' <summary>Runs act and answers each message box it shows with reply; returns the box texts.</summary>
    Private Shared Function Answer(ByVal act As Action, Optional ByVal reply As DialogResult = DialogResult.OK) As List(Of String)
        Dim lst As New List(Of String)
        ' A Windows Forms timer ticks on the UI thread only while messages are pumped. A message
        ' box started by act runs its own modal loop, which pumps them, so the tick handler can
        ' answer the box.
        Dim tim As New Timer With {.Interval = 20}
        AddHandler tim.Tick, Sub()
                                 ' ToList takes a snapshot, because answering a box closes it and
                                 ' changes Application.OpenForms during the loop.
                                 For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                                     ' A box already given a result but not yet closed still has a
                                     ' non-None DialogResult, so it is neither counted nor
                                     ' answered twice.
                                     If f.GetType.Name = "MessageBoxForm" AndAlso f.DialogResult = DialogResult.None Then
                                         ' The box text is read from the box form's private
                                         ' msgbox_text field.
                                         lst.Add(CStr(f.GetType.GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f)))
                                         ' Setting DialogResult on a modal form ends its modal
                                         ' loop, so act continues as if the user had pressed
                                         ' reply.
                                         f.DialogResult = reply
                                     End If
                                 Next
                             End Sub
        tim.Start()
        Try
            act()
        Finally
            ' The timer is disposed even when act throws, so it can't answer boxes that later
            ' steps show.
            tim.Dispose()
        End Try
        Return lst
    End Function

    ''' <summary>Clicks a button and asserts that no message box came up.</summary>
    Private Shared Sub Click(ByVal b As Button)
        Assert.Equal("", String.Join(" / ", Answer(Sub() b.PerformClick())))
    End Sub

    ''' <summary>The first row of a query, its values joined by "|" (NULL as "").</summary>
    Private Function Row(ByVal strSQL As String, ByVal ParamArray values() As Object) As String
        ' For example, a row ("ABC", DBNull) gives "ABC|", because Convert.ToString turns DBNull
        ' into "".
        Dim r As Object() = SqlStub.SqlStubServer.Rows(cs, strSQL, values).FirstOrDefault()
        ' Nothing, not "", so a missing row can be told apart from a row whose single value is
        ' NULL.
        If r Is Nothing Then Return Nothing
        Return String.Join("|", r.Select(Function(v) Convert.ToString(v)))
    End Function

    Private Function Id(ByVal strSQL As String, ByVal ParamArray values() As Object) As Integer
        ' SCOPE_IDENTITY runs in the same batch, so it returns the identity of this insert, e.g. 1
        ' for the first room. The numeric result is narrowed with CInt.
        Return CInt(Sql(cs, strSQL & "; select SCOPE_IDENTITY()", values))
    End Function

    Private Shared Sub SelectItem(ByVal lsv As ListView, ByVal strID As String)
        Assert.Equal("", String.Join(" / ", Answer(Sub()
                                ' The selection is cleared first, so selecting an item that is
                                ' already selected still raises the change events that load it
                                ' into the form.
                                lsv.SelectedItems.Clear()
                                ' The list items carry the record ID as their text; First throws
                                ' when no item has that ID.
                                lsv.Items.Cast(Of ListViewItem).First(Function(i) i.Text = strID).Selected = True
                                Application.DoEvents()
                            End Sub)))
    End Sub

    Private Shared Function Picture() As Bitmap
        ' A small bitmap with one red pixel at (1,1), so a round trip through the database can be
        ' checked by that pixel.
        Dim bmp As New Bitmap(8, 6)
        bmp.SetPixel(1, 1, Color.Red)
        Return bmp
    End Function

    Private Function Room(ByVal strName As String, Optional ByVal intOrder As Integer = 0) As Integer
        ' The room is stored as not hidden; intOrder feeds DispOrder, which sets the order of
        ' rooms in the forms' room lists.
        Return Id("insert NVRoom (Name, DispOrder, Hide) values (@p0, @p1, 0)", strName, intOrder)
    End Function

    ' ---------------------------------------------------------------- customers, employees, users

    <Fact>
    Public Sub CustomerWithLogosIsAddedUpdatedAndDeleted()
        Dim f = Open(Of frmCustomerManagement)()
        Click(f.btnNew)
        f.txtName.Text = "ACME"
        f.txtPublicDisplay.Text = "ACME"
        f.txtCity.Text = "Bern"
        f.txtEmail.Text = "info@acme.test"
        f.picImageLG.Image = Picture()
        Click(f.btnSave)
        ' Only the large logo was set, so the case expression gives 'True' for Image_large and the
        ' NULL Image_small leaves the trailing field empty.
        Assert.Equal("ACME|ACME|Bern|info@acme.test|True|", Row("select Name, PublicDisplay, City, Email, case when Image_large is null then 'False' else 'True' end, Image_small from NVCustomers"))
        Dim strID As String = Row("select ID from NVCustomers")
        SelectItem(f.lsvCustomers, strID)
        Assert.Equal("Bern", f.txtCity.Text)
        ' The logo read back from the database still has the red pixel, so the image went through
        ' save and load.
        Assert.Equal(Color.Red.ToArgb, CType(f.picImageLG.Image, Bitmap).GetPixel(1, 1).ToArgb)
        f.txtPublicDisplay.Text = "ACME Ltd."
        f.picImageSM.Image = Picture()
        Click(f.btnSave)
        Assert.Equal("ACME Ltd.|Bern|True", Row("select PublicDisplay, City, case when Image_small is null then 'False' else 'True' end from NVCustomers"))
        SelectItem(f.lsvCustomers, strID)
        Click(f.btnDelete)
        Assert.Equal(0, Sql(cs, "select count(*) from NVCustomers"))
    End Sub

    <Fact>
    Public Sub EmployeeIsAddedUpdatedAndDeleted()
        Dim f = Open(Of frmEmployees)()
        Click(f.btnNew)
        f.txtLastName.Text = "Meier"
        f.txtPublicDisplay.Text = "Meier"
        f.picImage.Image = Picture()
        Click(f.btnSave)
        ' This form stores employees in NVCustomers, with the last name in the Name column.
        Assert.Equal("Meier|Meier|True", Row("select Name, PublicDisplay, case when Image_large is null then 'False' else 'True' end from NVCustomers"))
        Dim strID As String = Row("select ID from NVCustomers")
        SelectItem(f.lsvCustomers, strID)
        Assert.Equal("Meier", f.txtLastName.Text)
        f.txtLastName.Text = "Meier-Abt"
        f.picImage.Image = Nothing
        Click(f.btnSave)
        ' Clearing the picture stores NULL, which Row shows as the empty last field; PublicDisplay
        ' keeps the first value.
        Assert.Equal("Meier-Abt|Meier|", Row("select Name, PublicDisplay, Image_large from NVCustomers"))
        SelectItem(f.lsvCustomers, strID)
        Click(f.btnDelete)
        Assert.Equal(0, Sql(cs, "select count(*) from NVCustomers"))
    End Sub

    <Fact>
    Public Sub UserWithRightsIsAddedUpdatedAndDeleted()
        Dim f = Open(Of frmUserSetup)()
        Click(f.btnNew)
        Click(f.btnGetUser)
        ' btnGetUser fills in the name of the Windows account running the tests.
        Assert.Equal(Environment.UserName, f.txtUserName.Text)
        f.radEditor.Checked = True
        f.chkLocked.Checked = True
        Click(f.btnSave)
        ' The Editor option is stored as Rights 3; Admin below is stored as 7, and the list's
        ' third column shows "Admin".
        Assert.Equal(Environment.UserName & "|3|True", Row("select Name, Rights, Locked from NVUsers"))
        Dim strID As String = Row("select ID from NVUsers")
        SelectItem(f.lsvUsers, strID)
        Assert.True(f.radEditor.Checked)
        f.radAdmin.Checked = True
        f.chkLocked.Checked = False
        Click(f.btnSave)
        Assert.Equal("7|False", Row("select Rights, Locked from NVUsers"))
        Assert.Equal("Admin", f.lsvUsers.Items(0).SubItems(2).Text)
        SelectItem(f.lsvUsers, strID)
        Click(f.btnDelete)
        Assert.Equal(0, Sql(cs, "select count(*) from NVUsers"))
        ' A typed name counts as a change: Refresh asks to save it, and Yes saves it.
        Click(f.btnNew)
        f.txtUserName.Text = "guest"
        ' A new user whose role was never set is saved with Rights 1.
        Assert.Equal("Do you want to save the changes?", String.Join(" / ", Answer(Sub() f.btnRefresh.PerformClick(), DialogResult.Yes)))
        Assert.Equal("guest|1", Row("select Name, Rights from NVUsers"))
    End Sub

    ' ---------------------------------------------------------------- rooms, groups, clusters, combinations

    <Fact>
    Public Sub RoomWithStaticImageIsAddedAndUpdatedWithoutPrompts()
        Dim intTemplate As Integer = Id("insert NVTemplate (Name) values ('Door')")
        Dim f = Open(Of frmRoomSetup)()
        Click(f.btnNew)
        f.txtBName.Text = "Salon"
        f.txtSymbol.Text = "S1"
        f.txtBDispOrder.Value = 3
        f.chkMultiOccupancy.Checked = True
        f.txtInterfaceID.Text = "R-17"
        f.txtStaticField1.Text = "Ground floor"
        f.picStaticImage.Image = Picture()
        f.txtSize.Text = "40"
        ' Index 1 is the one template inserted above. Setting it back to index 0 later stores NULL
        ' in NVTemplateID.
        f.cboSelectTemplate.SelectedIndex = 1
        Click(f.btnSave)
        Assert.Equal("Salon|S1|3|0|True|R-17|Ground floor|40|" & intTemplate & "|True",
                     Row("select Name, Symbol, DispOrder, Hide, MultiOccupancy, InterfaceID, StaticField1, Size, NVTemplateID, case when StaticImage is null then 'False' else 'True' end from NVRoom"))
        Dim strID As String = Row("select ID from NVRoom")
        SelectItem(f.lsvRooms, strID)
        Assert.Equal(Color.Red.ToArgb, CType(f.picStaticImage.Image, Bitmap).GetPixel(1, 1).ToArgb)
        f.txtBName.Text = "Salon Rouge"
        f.chkHide.Checked = True
        f.cboSelectTemplate.SelectedIndex = 0
        Click(f.btnSave)
        ' Hide is stored as 1 and the template link as NULL; MultiOccupancy reads back False.
        Assert.Equal("Salon Rouge|1|False|", Row("select Name, Hide, MultiOccupancy, NVTemplateID from NVRoom"))
        ' After a save there are no unsaved changes left, so Refresh passes without a box.
        Click(f.btnRefresh)
    End Sub

    <Fact>
    Public Sub RoomDeleteDetachesDisplaysAndDeletesItsEvents()
        ' Two rooms share one terminal through NVTermiRoom; only the rows of the first room should
        ' go.
        Dim intRoom As Integer = Room("Salon")
        Dim intOther As Integer = Room("Foyer")
        Dim intTerminal As Integer = Id("insert NVTerminal (Name, NVRoomID) values ('Door', @p0)", intRoom)
        Dim intEvent As Integer = Id("insert NVInfoBoard (NVRoomID) values (@p0)", intRoom)
        Id("insert NVImages (NVInfoBoardID, Type) values (@p0, 0)", intEvent)
        Id("insert NVInfoBoard (NVRoomID) values (@p0)", intOther)
        Id("insert NVTermiRoom (NVTerminalID, NVRoomID) values (@p0, @p1)", intTerminal, intRoom)
        Id("insert NVTermiRoom (NVTerminalID, NVRoomID) values (@p0, @p1)", intTerminal, intOther)
        Dim f = Open(Of frmRoomSetup)()
        SelectItem(f.lsvRooms, intRoom.ToString)
        Click(f.btnDelete)
        ' Expected: one room left, the terminal's NVRoomID set to 0, the deleted room's event and
        ' its image gone, the other room's event kept, and one NVTermiRoom row left, which belongs
        ' to the other room.
        Assert.Equal("1|0|0|1|1|1", Row("select (select count(*) from NVRoom), (select NVRoomID from NVTerminal), (select count(*) from NVImages), " &
                                       "(select count(*) from NVInfoBoard), (select count(*) from NVTermiRoom), (select count(*) from NVTermiRoom where NVRoomID = @p0)", intOther))
        Assert.Equal(1, f.lsvRooms.Items.Count)
    End Sub

    <Fact>
    Public Sub GroupWithOrderedRoomsIsAddedUpdatedAndDeleted()
        Dim intR1 As Integer = Room("Salon", 1)
        Dim intR2 As Integer = Room("Foyer", 2)
        Dim f = Open(Of frmGroupSetup)()
        Click(f.btnNew)
        f.txtName.Text = "West"
        f.txtDisplayName.Text = "West Wing"
        f.txtDefaultText.Text = "free"
        f.nudOrder.Value = 2
        f.chkSortAlphabetical.Checked = True
        ' Index 2 is Foyer and index 1 is Salon, after the entry at index 0, because the list
        ' follows DispOrder. Foyer is added first.
        f.cboSelectRoom.SelectedIndex = 2
        Click(f.btnAdd)
        f.cboSelectRoom.SelectedIndex = 1
        Click(f.btnAdd)
        Click(f.btnSave)
        Dim strID As String = Row("select ID from NVGroups")
        Assert.Equal("West|West Wing|free|2|True|False|", Row("select Name, DisplayName, DefaultText, GroupOrder, SortAlphabetical, Hide, Description from NVGroups"))
        ' RoomOrder follows the order of adding, not the alphabetical flag: Foyer gets 0, Salon
        ' gets 1. The constant columns only frame the expected pairs.
        Assert.Equal(intR2 & "|0|" & intR1 & "|1", Row("select (select NVRoomID from NVGroupsRooms where RoomOrder = 0), 0, (select NVRoomID from NVGroupsRooms where RoomOrder = 1), 1"))
        SelectItem(f.lsvGroups, strID)
        ' On reload, lstRooms lists the rooms in their stored RoomOrder.
        Assert.Equal("Foyer,Salon", String.Join(",", f.lstRooms.Items.Cast(Of Object)))
        f.lstRooms.SelectedIndex = 0
        Click(f.btnRemove)
        f.txtText.Text = "second floor"
        Click(f.btnSave)
        ' After Foyer is removed, Salon moves up to RoomOrder 0, and the text from txtText is
        ' saved as the group's Description.
        Assert.Equal(intR1 & "|0|1|second floor", Row("select NVRoomID, RoomOrder, (select count(*) from NVGroupsRooms), (select Description from NVGroups) from NVGroupsRooms"))
        SelectItem(f.lsvGroups, strID)
        Click(f.btnDelete)
        Assert.Equal("0|0", Row("select (select count(*) from NVGroups), (select count(*) from NVGroupsRooms)"))
    End Sub

    <Fact>
    Public Sub ClusterWithAllocationGridIsAddedReloadedAndDeleted()
        Dim intTemplate As Integer = Id("insert NVTemplate (Name) values ('List')")
        Dim intRoom As Integer = Room("Salon")
        Dim intA As Integer = Id("insert NVTerminal (Name, TerminalType, SubDisplay) values ('Wall A', 2, 0)")
        Dim intB As Integer = Id("insert NVTerminal (Name, TerminalType, SubDisplay) values ('Wall B', 2, 0)")
        Dim f = Open(Of frmClusterSetup)()
        Click(f.btnNew)
        f.txtClusterName.Text = "Lobby"
        For i As Integer = 0 To 1
            f.cboTerminals.SelectedIndex = i
            Click(f.btnAddDisplay)
        Next
        ' One page shows on B; two pages on A and B.
        f.flxCluster(0, 1) = "B"
        f.flxCluster(1, 1) = "A"
        f.flxCluster(1, 2) = "B"
        f.flxRooms.Cols("Check")(0) = True
        f.flxRooms.Cols("Marker")(0) = "C"
        f.flxRooms.Cols("Direction1")(0) = "left"
        Click(f.btnSave)
        Dim strID As String = Row("select ID from NVClusters")
        ' NVTemplateID holds the one template inserted above, although no template was chosen on
        ' the form.
        Assert.Equal("Lobby|" & intTemplate & "|" & intB & ":" & intA & "," & intB, Row("select Name, NVTemplateID, Allocation from NVClusters"))
        ' Position follows the order in which the displays were added: Wall A 0, Wall B 1.
        Assert.Equal(intA & "|" & intB, Row("select (select NVTerminalID from NVClusterTerminals where Position = 0), (select NVTerminalID from NVClusterTerminals where Position = 1)"))
        ' The marker letter is stored as its character code, "C" as 67. The second direction
        ' column, never set, stays NULL.
        Assert.Equal(intRoom & "|67|left|", Row("select NVRoomID, MarkerCode, Direction, Direction_2 from NVClusterRooms"))
        SelectItem(f.lsvClusters, strID)
        Assert.Equal("B||A|B", String.Join("|", f.flxCluster(0, 1), f.flxCluster(0, 2), f.flxCluster(1, 1), f.flxCluster(1, 2)))
        Assert.Equal("True|C", f.flxRooms.Cols("Check")(0).ToString & "|" & f.flxRooms.Cols("Marker")(0).ToString)
        ' A stored display that is no longer in the list shows "-" and is saved as 0.
        Sql(cs, "update NVClusters set Allocation = @p0", intB & ":" & intA & ",9999")
        SelectItem(f.lsvClusters, strID)
        Assert.Equal("-", f.flxCluster(1, 2))
        Click(f.btnSave)
        ' Saving writes "-" back as 0, so the allocation keeps its shape: "B:A,0".
        Assert.Equal(intB & ":" & intA & ",0", Row("select Allocation from NVClusters"))
        SelectItem(f.lsvClusters, strID)
        Click(f.btnDelete)
        ' Deleting the cluster also removes its terminal and room rows.
        Assert.Equal("0|0|0", Row("select (select count(*) from NVClusters), (select count(*) from NVClusterTerminals), (select count(*) from NVClusterRooms)"))
    End Sub

    <Fact>
    Public Sub CombinationRoomIsAddedUpdatedAndDeleted()
        Dim intR1 As Integer = Room("Salon A")
        Dim intR2 As Integer = Room("Salon B")
        Dim f = Open(Of frmCombiSetup)()
        Click(f.btnNew)
        f.txtCombiName.Text = "Salon AB"
        f.txtCombiOrder.Value = 2
        For i As Integer = 0 To 1
            f.cboRooms.SelectedIndex = i
            Click(f.btnAddRoom)
        Next
        Click(f.btnSave)
        Dim strID As String = Row("select ID from NVCombis")
        ' The description was never filled, so Remark is NULL and shows as an empty field; both
        ' rooms are linked.
        Assert.Equal("Salon AB|2||2", Row("select Name, cOrder, Remark, (select count(*) from NVCombiRooms) from NVCombis"))
        SelectItem(f.lsvCombis, strID)
        f.lsvRooms.Items(0).Selected = True
        Click(f.btnRemoveRoom)
        f.txtCombiDescription.Text = "joined"
        Click(f.btnSave)
        ' One combi and one remaining room, so the cross join gives one row: Salon B, after the
        ' first list item was removed.
        Assert.Equal("joined|" & intR2, Row("select Remark, NVRoomID from NVCombis, NVCombiRooms"))
        SelectItem(f.lsvCombis, strID)
        Click(f.btnDelete)
        Assert.Equal("0|0", Row("select (select count(*) from NVCombis), (select count(*) from NVCombiRooms)"))
    End Sub

    ' ---------------------------------------------------------------- connectors, configuration

    <Fact>
    Public Sub ConnectorsAreAddedAssignedAndTheDefaultIsNotDeleted()
        Dim intD1 As Integer = Id("insert NVTerminal (Name, SubDisplay) values ('Door 1', 0)")
        Dim intD2 As Integer = Id("insert NVTerminal (Name, SubDisplay) values ('Door 2', 0)")
        Dim f = Open(Of frmConnectorSetup)()
        Click(f.btnNew)
        f.txtName.Text = "Main"
        f.nudTimeOut.Value = 45
        f.chkWebServerEnabled.Checked = True
        f.txtWebServerPort.Text = "8040"
        f.chkMonitorPort.Checked = True
        f.chkMonitorMe.Checked = True
        ' Index 0 is Door 1; it is assigned to the connector being made.
        f.cboDisplays.SelectedIndex = 0
        Click(f.btnAddDisplay)
        Click(f.btnSave)
        ' The only connector becomes the default.
        Dim strMain As String = Row("select ID from NVConnectors")
        ' chkDefault was never checked, yet the only connector is saved with IsDefault True.
        Assert.Equal("Main|True|45|True|8040", Row("select Name, IsDefault, TimeOut, WebServerEnabled, WebServerPort from NVConnectors"))
        Assert.Equal(strMain, Row("select NVConnectorID from NVTerminal where ID = @p0", intD1))
        SelectItem(f.lsvConnectors, strMain)
        ' A default connector can't be deleted: the button is off when it is loaded.
        Assert.False(f.btnDelete.Enabled)
        f.chkDefault.Checked = False
        ' Clearing the box without saving enables the button, but the stored flag still blocks the
        ' delete. The message text is checked exactly as the program shows it.
        Assert.Equal("The default connector can't deleted!", String.Join(" / ", Answer(Sub() f.btnDelete.PerformClick())))
        Assert.Equal(1, Sql(cs, "select count(*) from NVConnectors"))
        ' A new default takes over; then the old one can go and its displays fall back to 0.
        Click(f.btnNew)
        ' New resets the monitor options that the first connector had set.
        Assert.False(f.chkMonitorPort.Checked Or f.chkMonitorMe.Checked)
        f.txtName.Text = "Backup"
        f.chkDefault.Checked = True
        f.cboDisplays.SelectedIndex = 1
        Click(f.btnAddDisplay)
        Click(f.btnSave)
        Assert.Equal("Backup|True|Main|False", Row("select b.Name, b.IsDefault, m.Name, m.IsDefault from NVConnectors b, NVConnectors m where b.ID <> m.ID and b.Name = 'Backup'"))
        SelectItem(f.lsvConnectors, strMain)
        Click(f.btnDelete)
        ' After the old default is deleted, its display Door 1 is set back to connector 0, while
        ' Door 2 keeps its link to Backup.
        Assert.Equal("1|0", Row("select (select count(*) from NVConnectors), (select NVConnectorID from NVTerminal where ID = @p0)", intD1))
        Assert.NotEqual("0", Row("select NVConnectorID from NVTerminal where ID = @p0", intD2))
    End Sub

    <Fact>
    Public Sub ConfigurationIsLoadedAndSavedToNVConfig()
        Dim f = Open(Of frmConfiguration)()
        ' Values a fresh database loads into the form: polling 120, 5 days in advance, 30 days of
        ' history, UTF-8, start time 07:00.
        Assert.Equal("120|5|30|UTF-8|07:00", f.txtIFCPolling.Text & "|" & f.txtDaysInAdvance.Text & "|" & f.txtDBReorgHistory.Text & "|" & f.cboIFCEncoding.Text & "|" & Format(f.cdeDefaultEventStartTime.Value, "HH:mm"))
        f.txtHotelName.Text = "Grand Hotel"
        f.txtLicenseKey.Text = "ABCD-1234"
        f.txtPIN1.Text = "4711"
        f.txtPIN2.Text = "4711"
        f.chkShowNextEvent.Checked = True
        f.txtDefaultText1.Text = "free"
        ' The interface type is picked by its DisplayItem ID, not by its position, so the order of
        ' the list does not matter.
        f.cboIFCTypes.SelectedIndex = f.cboIFCTypes.Items.Cast(Of DisplayItem).ToList.FindIndex(Function(i) i.ID = 3)
        f.txtIFCAddress.Text = "/data/in.csv"
        f.txtIFCPolling.Text = "5"
        f.txtPreStart.Text = "15"
        f.txtFTPTimeout.Text = "25"
        f.txtDBReorgHistory.Text = "60"
        f.txtHTTPPhysicalPath.Text = "/srv/www"
        f.ChkBoxInclAllRoom.Checked = False
        f.cdeDefaultEventStartTime.Value = "08:30:00"
        Click(f.btnSave)
        ' The polling interval typed as 5 is stored as 10. The PIN is stored once both fields
        ' match, ShowNextEvent as 1, and with ChkBoxInclAllRoom cleared BigDispAllRoom is stored
        ' as 1.
        Assert.Equal("Grand Hotel|ABCD-1234|4711|1|free|3|/data/in.csv|10|15|25|60|/srv/www|1|08:30:00",
                     Row("select HotelName, LicenseKey, PIN, ShowNextEvent, DefaultText1, IFCType, IFCAddress, IFCPollingInterval, PreStartTime, FTPTimeOut, DBReorgHistory, HTTPPhysicalPath, BigDispAllRoom, EventDefaultStartTime from NVConfig"))
        ' Save also updates frmMain's Shared copies of the PIN, HTTP path, first default text and
        ' next-event flag.
        Assert.Equal("4711|/srv/www|free|True", frmMain.strPIN & "|" & frmMain.strHTTPPhysicalPath & "|" & frmMain.strDefaultText(0) & "|" & frmMain.bolShowNextEvent)
        ' Without a row Save inserts one.
        Sql(cs, "delete from NVConfig")
        Dim g = Open(Of frmConfiguration)()
        g.txtHotelName.Text = "Inn"
        ' With no NVConfig row these fields open empty; each empty one gets "9", so the numeric
        ' checks pass and Save gets to the insert.
        For Each t As TextBox In {g.txtIFCPolling, g.txtPreStart, g.txtPostEnd, g.txtPublicPreStart, g.txtPublicPostEnd, g.txtDBReorgHistory, g.txtFTPTimeout, g.txtFTPCheckInterval, g.txtDaysInAdvance, g.txtIFCSeparationChar}
            If t.Text = "" Then t.Text = "9"
        Next
        Click(g.btnSave)
        ' Empty PIN fields mean the default PIN, in the database and in frmMain.
        Assert.Equal("1|Inn|0000|0000", Row("select count(*), max(HotelName), max(PIN), @p0 from NVConfig", frmMain.strPIN))
    End Sub

    <Fact>
    Public Sub ConfigurationShowsTheInterfaceGroupsOfEachType()
        Dim f = Open(Of frmConfiguration)()
        ' Visible reads False for controls on a tab page that is not shown, so the interface page
        ' is selected first to get each group's own state.
        f.tabConfiguration.SelectedTab = f.tpgInterface
        Dim lst As New List(Of String)
        For Each intType As Integer In {0, 2, 3, 5, 9}
            f.cboIFCTypes.SelectedIndex = f.cboIFCTypes.Items.Cast(Of DisplayItem).ToList.FindIndex(Function(i) i.ID = intType)
            lst.Add(intType & ":" & String.Concat(From g In {f.grpIFCCredentials, f.grpIFCSchema, f.grpIFCExcel, f.grpIFCExchange} Select If(g.Visible, "+", "-")))
        Next
        ' Each code lists credentials, schema, Excel and Exchange in turn: type 0 shows none, 2
        ' credentials only, 3 credentials, schema and Excel, 5 credentials and schema, 9 Exchange
        ' only.
        Assert.Equal("0:---- 2:+--- 3:+++- 5:++-- 9:---+", String.Join(" ", lst))
    End Sub
    ' ---------------------------------------------------------------- displays

    Private Shared Sub Pick(ByVal cbo As ComboBox, ByVal strText As String)
        ' Selects by display text. A text not in the list gives index -1, which clears the
        ' selection.
        cbo.SelectedIndex = cbo.Items.Cast(Of Object).ToList.FindIndex(Function(i) i.ToString = strText)
    End Sub

    ''' <summary>New display with a name and an address, saved; returns its ID.</summary>
    Private Function NewDisplay(ByVal f As frmDisplaySetup, ByVal strName As String, ByVal intProtocol As Integer, ByVal strIP As String) As Integer
        Click(f.btnNew)
        f.txtBName.Text = strName
        f.cboProtocol.SelectedIndex = intProtocol
        f.txtBIPAdd.Text = strIP
        Click(f.btnSave)
        ' Identity values grow, so the highest ID is the display just saved.
        Return CInt(Sql(cs, "select max(ID) from NVTerminal"))
    End Function

    <Fact>
    Public Sub DisplayIsAddedCopiedAndUpdatedWithRoomsAndGroups()
        Dim intR1 As Integer = Room("Salon", 1)
        Dim intR2 As Integer = Room("Foyer", 2)
        Dim intGroup As Integer = Id("insert NVGroups (Name, Hide, GroupOrder) values ('West', 0, 0)")
        Dim intTemplate As Integer = Id("insert NVTemplate (Name) values ('Board')")
        Dim intConnector As Integer = Id("insert NVConnectors (Name) values ('Main')")
        Dim f = Open(Of frmDisplaySetup)()
        Click(f.btnNew)
        f.txtBName.Text = "Lobby"
        f.cboProtocol.SelectedIndex = 1
        f.txtBIPAdd.Text = "10.0.0.5"
        f.cboTerminalType.SelectedIndex = 1
        Assert.True(f.panDisplayRooms.Visible)
        f.cboRotate.SelectedIndex = 1
        f.txtResHorizontal.Text = "1920"
        f.txtResVertical.Text = "1080"
        Pick(f.cboSelectRoom, "Salon")
        Pick(f.cboDefaultScreen, "Board")
        f.chkDefaultScreen.Checked = True
        Pick(f.cboConnectors, "Main")
        ' Row 1 of the room grid is Foyer, since Salon comes first by DispOrder; marker "B" is
        ' stored as 66.
        f.flxRooms.Cols("Check")(1) = True
        f.flxRooms.Cols("Marker")(1) = "B"
        f.flxRooms.Cols("Direction1")(1) = "up"
        Click(f.btnSave)
        Dim intID As Integer = CInt(Sql(cs, "select ID from NVTerminal"))
        Const strCols As String = "select Name, Protocol, IP_add, TerminalType, Rotate, Res_Horizontal, Res_Vertical, NVRoomID, NVDefaultScreenID, SendDef, NVConnectorID, SubDisplay, NVParentTerminalID - ID from NVTerminal where ID = @p0"
        ' Protocol 1, TerminalType 1, Rotate index 1 stored as 3, SendDef 1 from chkDefaultScreen,
        ' not a sub display, and NVParentTerminalID equal to its own ID, so the difference is 0.
        Dim strRow As String = "1|10.0.0.5|1|3|1920|1080|" & intR1 & "|" & intTemplate & "|1|" & intConnector & "|False|0"
        Assert.Equal("Lobby|" & strRow, Row(strCols, intID))
        ' The room assignment is saved with its marker code and direction.
        Assert.Equal(intR2 & "|66|up", Row("select NVRoomID, MarkerCode, Direction from NVTermiRoom where NVTerminalID = @p0", intID))
        ' Copy keeps everything but the name.
        SelectItem(f.lsvDisplays, intID.ToString)
        Click(f.btnCopy)
        f.txtBName.Text = "Lobby 2"
        Click(f.btnSave)
        Dim intCopy As Integer = CInt(Sql(cs, "select max(ID) from NVTerminal"))
        Assert.Equal("Lobby 2|" & strRow, Row(strCols, intCopy))
        Assert.Equal(intR2 & "|66|up", Row("select NVRoomID, MarkerCode, Direction from NVTermiRoom where NVTerminalID = @p0", intCopy))
        ' The copy becomes a group display.
        SelectItem(f.lsvDisplays, intCopy.ToString)
        ' Type index 4 is the group type, which shows the group grid instead of the room grid.
        f.cboTerminalType.SelectedIndex = 4
        Assert.True(f.panDisplayGroups.Visible)
        f.flxRooms.Cols("Check")(1) = False
        f.flxGroups.Cols("Check")(0) = True
        f.flxGroups.Cols("Marker")(0) = "D"
        Click(f.btnSave)
        ' Unchecking Foyer removes the copy's NVTermiRoom rows, and the checked group is stored
        ' with marker "D" as 68.
        Assert.Equal("4|0|" & intGroup & "|68", Row("select TerminalType, (select count(*) from NVTermiRoom where NVTerminalID = @p0), NVGroupID, MarkerCode from NVTerminal, NVTerminalGroups where NVTerminal.ID = @p0 and NVTerminalID = @p0", intCopy))
        ' The header counts both displays against the licence of 10.
        Assert.Equal(" 2 of 10 displays configured", f.labHeader.Text)
    End Sub

    <Fact>
    Public Sub DisplayDeleteRemovesItsRoomsGroupsAndInfoTexts()
        Dim f = Open(Of frmDisplaySetup)()
        Dim intID As Integer = NewDisplay(f, "Door", 0, "10.0.0.7")
        Dim intOther As Integer = NewDisplay(f, "Lift", 0, "10.0.0.8")
        For Each intT As Integer In {intID, intOther}
            Sql(cs, "insert NVTermiRoom (NVTerminalID, NVRoomID) values (@p0, 1)", intT)
            Sql(cs, "insert NVTerminalGroups (NVTerminalID, NVGroupID) values (@p0, 1)", intT)
            Sql(cs, "insert NVInfoTextSchedule (NVTerminalID, NVInfoTextID) values (@p0, 1)", intT)
        Next
        SelectItem(f.lsvDisplays, intID.ToString)
        Click(f.btnDelete)
        ' Only the deleted display's room, group and info-text rows are gone; each table keeps the
        ' other display's row.
        Assert.Equal(intOther & "|1|1|1", Row("select max(ID), (select count(*) from NVTermiRoom), (select count(*) from NVTerminalGroups), (select count(*) from NVInfoTextSchedule where NVTerminalID = @p0) from NVTerminal", intOther))
        Assert.Equal(1, f.lsvDisplays.Items.Count)
    End Sub

    <Fact>
    Public Sub SubDisplayTakesItsParentsAccessAndFollowsItsChanges()
        Dim f = Open(Of frmDisplaySetup)()
        Dim intParent As Integer = NewDisplay(f, "Wall", 0, "10.0.0.9")
        Click(f.btnNew)
        f.txtBName.Text = "Wall right"
        f.chkSubDisplay.Checked = True
        Pick(f.cboSelectTerminal, "Wall")
        ' Choosing the parent copies its address and its resolution; the parent was saved without
        ' one and holds 800 by 600.
        Assert.Equal("10.0.0.9|800|600", f.txtBIPAdd.Text & "|" & f.txtResHorizontal.Text & "|" & f.txtResVertical.Text)
        Click(f.btnSave)
        Dim intSub As Integer = CInt(Sql(cs, "select max(ID) from NVTerminal"))
        Assert.Equal("True|" & intParent & "|10.0.0.9", Row("select SubDisplay, NVParentTerminalID, IP_add from NVTerminal where ID = @p0", intSub))
        ' The sub display does not count toward the licence: the header still counts one display.
        Assert.Equal(" 1 of 10 displays configured", f.labHeader.Text)
        SelectItem(f.lsvDisplays, intParent.ToString)
        f.txtBIPAdd.Text = "10.0.0.10"
        f.txtBLogin.Text = "admin"
        Click(f.btnSave)
        ' Saving the parent also writes its new address and login into its sub display.
        Assert.Equal("10.0.0.10|admin", Row("select IP_add, login from NVTerminal where ID = @p0", intSub))
    End Sub

    <Fact>
    Public Sub MoDiIsAddedConfiguredReplacedAndRemoved()
        Dim f = Open(Of frmDisplaySetup)()
        Dim intID As Integer = NewDisplay(f, "Tag 1", 3, "AB12")
        Const strCols As String = "select MoDiConfiguration, IP_add, OldAddress, MoDiBatteryLow from NVTerminal where ID = @p0"
        ' MoDi state codes as stored: a new tag has 2, configured 1, being replaced 4, removed 3.
        ' OldAddress keeps the address before a change, and "N/A" marks an empty address.
        Assert.Equal("2|AB12||", Row(strCols, intID))
        Sql(cs, "update NVTerminal set MoDiBatteryLow = 1 where ID = @p0", intID)
        SelectItem(f.lsvDisplays, intID.ToString)
        Assert.True(f.btnAddMoDi.Enabled)
        Assert.False(f.btnReplaceMoDi.Enabled)
        ' The installer marks it configured (double-click) and clears the battery warning.
        GetType(Control).GetMethod("OnDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f.panMoDiConfiguration, {EventArgs.Empty})
        Assert.True(f.btnBatteryLow.Visible)
        Click(f.btnBatteryLow)
        Click(f.btnSave)
        ' The double-click sets state 1, and btnBatteryLow clears the flag set above to 0.
        Assert.Equal("1|AB12||0", Row(strCols, intID))
        SelectItem(f.lsvDisplays, intID.ToString)
        Click(f.btnReplaceMoDi)
        f.txtBIPAdd.Text = "CD34"
        Click(f.btnSave)
        ' Replace stores state 4 and moves the previous address AB12 into OldAddress.
        Assert.Equal("4|CD34|AB12|0", Row(strCols, intID))
        Sql(cs, "update NVTerminal set MoDiConfiguration = 1 where ID = @p0", intID)
        SelectItem(f.lsvDisplays, intID.ToString)
        Click(f.btnRemoveMoDi)
        Click(f.btnSave)
        ' Remove stores state 3, sets the address to N/A and keeps CD34 as OldAddress.
        Assert.Equal("3|N/A|CD34|0", Row(strCols, intID))
        SelectItem(f.lsvDisplays, intID.ToString)
        Click(f.btnAddMoDi)
        f.txtBIPAdd.Text = "EF56"
        Click(f.btnSave)
        ' Adding a tag to a removed slot gives state 2 with the new address; OldAddress keeps
        ' "N/A".
        Assert.Equal("2|EF56|N/A|0", Row(strCols, intID))
        ' A copied tag waits for its own address.
        SelectItem(f.lsvDisplays, intID.ToString)
        Click(f.btnCopy)
        f.txtBName.Text = "Tag 2"
        Click(f.btnSave)
        ' A copied tag gets state 2 and address N/A, and OldAddress stays NULL until a tag of its
        ' own is added.
        Assert.Equal("2|N/A||", Row(strCols, CInt(Sql(cs, "select max(ID) from NVTerminal"))))
    End Sub

    <Fact>
    Public Sub ProtocolsAndTypesShowTheirPanels()
        Dim f = Open(Of frmDisplaySetup)()
        Click(f.btnNew)
        Dim lst As New List(Of String)
        For i As Integer = 0 To 6
            f.cboProtocol.SelectedIndex = i
            ' Besides the panel states, each entry ends with the text of txtBIPAdd. For File and
            ' HTML5 the form writes "N/A" there, while the address field is hidden.
            lst.Add(String.Concat(From c As Control In {f.panDisplayAccess, f.panCredentials, f.panWriteFile, f.panMoDiConfiguration, f.txtBID} Select If(c.Visible, "+", "-")) & f.txtBIPAdd.Text)
        Next
        ' FTP, SMIL, File, MoDi, REST, LC Tag, HTML5: access, credentials, file path, MoDi state, ID
        Assert.Equal("++---|++---|-++-+N/A|+--+-|++---|+----|-++-+N/A", String.Join("|", lst))
        lst.Clear()
        For i As Integer = 0 To 4
            f.cboTerminalType.SelectedIndex = i
            lst.Add(String.Concat(From c As Control In {f.panDisplayRooms, f.panDisplayGroups, f.panDefaults, f.panTemplate} Select If(c.Visible, "+", "-")))
        Next
        ' Room, Public, Cluster, External, Group: rooms, groups, defaults, template
        Assert.Equal("--+-|+-+-|--+-|---+|-++-", String.Join("|", lst))
    End Sub

    ' ---------------------------------------------------------------- licence limits, validation

    <Fact>
    Public Sub LicenceLimitsDisplaysAndConnectorPanels()
        Sql(cs, "insert NVTerminal (Name, SubDisplay, Protocol, Status, Rotate) values ('Door', 0, 0, 0, 0)")
        frmMain.intMaxDisplays = 1
        Dim f = Open(Of frmDisplaySetup)()
        ' One display with a limit of 1: the header is full, and New and Copy are disabled.
        Assert.Equal(" 1 of 1 displays configured|False|False|True", f.labHeader.Text & "|" & f.btnNew.Enabled & "|" & f.btnCopy.Enabled & "|" & f.panConnector.Visible)
        frmMain.intMaxDisplays = 2
        Dim g = Open(Of frmDisplaySetup)()
        Assert.True(g.btnNew.Enabled AndAlso g.btnCopy.Enabled)
        ' More displays than the licence allows: closing the setup takes the licence back.
        frmMain.intMaxDisplays = 0
        Dim h = Open(Of frmDisplaySetup)()
        ' Nothing is shown on close in either case; the only effect is on frmMain.bolLicenseValid.
        Assert.Empty(Answer(Sub() g.Close()))
        Assert.True(frmMain.bolLicenseValid)
        Assert.Empty(Answer(Sub() h.Close()))
        Assert.False(frmMain.bolLicenseValid)
        ' Without Enterprise there is no connector choice and no display assignment.
        frmMain.bolLicenseEnterprise = False
        Assert.False(Open(Of frmDisplaySetup)().panConnector.Visible)
        Dim c = Open(Of frmConnectorSetup)()
        Click(c.btnNew)
        ' panDisplay is set when New runs, so after the flag changes it takes another New to show
        ' the panel again.
        Assert.False(c.panDisplay.Visible)
        frmMain.bolLicenseEnterprise = True
        Click(c.btnNew)
        Assert.True(c.panDisplay.Visible)
    End Sub

    <Fact>
    Public Sub InvalidFieldsAreReportedAndNothingIsSaved()
        Const strMsg As String = "Please enter a valid value for each field."
        Dim d = Open(Of frmDisplaySetup)()
        Click(d.btnNew)
        d.txtBName.Text = "Door"
        d.txtResHorizontal.Text = "wide"
        Assert.Equal(strMsg, String.Join(" / ", Answer(Sub() d.btnSave.PerformClick())))
        Dim g = Open(Of frmGroupSetup)()
        Click(g.btnNew)
        g.txtName.Text = "West"
        Assert.Equal(strMsg, String.Join(" / ", Answer(Sub() g.btnSave.PerformClick())))
        ' The group fails because the display name is empty, and the field is marked LightCoral.
        Assert.Equal(Color.LightCoral, g.txtDisplayName.BackColor)
        Dim r = Open(Of frmRoomSetup)()
        Click(r.btnNew)
        r.txtBName.Text = "Salon"
        r.txtSize.Text = "big"
        ' The room form checks Size with a message of its own.
        Assert.Equal("Size must be numeric", String.Join(" / ", Answer(Sub() r.btnSave.PerformClick())))
        Dim c = Open(Of frmConfiguration)()
        c.txtHotelName.Text = "Grand Hotel"
        c.txtPIN1.Text = "1"
        c.txtPIN2.Text = "2"
        ' PIN fields that do not match are rejected with the shared message.
        Assert.Equal(strMsg, String.Join(" / ", Answer(Sub() c.btnSave.PerformClick())))
        c.txtPIN2.Text = "1"
        ' With matching PINs, an FTP check interval of 0 is still rejected and marked.
        c.txtFTPCheckInterval.Text = "0"
        Assert.Equal(strMsg, String.Join(" / ", Answer(Sub() c.btnSave.PerformClick())))
        Assert.Equal(Color.LightCoral, c.txtFTPCheckInterval.BackColor)
        For Each strTable As String In {"NVTerminal", "NVGroups", "NVRoom"}
            Assert.Equal(0, Sql(cs, "select count(*) from " & strTable))
        Next
        ' The row from update.sql still exists, with an empty HotelName, so none of the rejected
        ' saves reached the database.
        Assert.Equal("", Row("select HotelName from NVConfig"))
    End Sub

    ' ---------------------------------------------------------------- log viewer, database reorganisation, about

    Private Shared Function LogTexts(ByVal f As frmLogViewer) As String
        ' Keeps only lines that contain " : " and takes the text after it, so "… : new upload"
        ' gives "new upload".
        Return String.Join("|", From l In f.rtbDBLog.Lines Where l.Contains(" : ") Select l.Substring(l.IndexOf(" : ") + 3))
    End Function

    <Fact>
    Public Sub LogViewerShowsSearchesAndClearsOldConnectorEntries()
        Const strLog As String = "insert NVLog (LogDateTime, LogModule, LogDetails) values (@p0, @p1, @p2)"
        Sql(cs, strLog, Now.AddDays(-40), "viewMAX Connector", "old upload")
        Sql(cs, strLog, Now.AddDays(-41), "viewMAX Director", "old start")
        Sql(cs, strLog, Now, "viewMAX Connector", "new upload")
        Dim f = Open(Of frmLogViewer)()
        Click(f.btnReload)
        ' Reload lists the newest entries first.
        Assert.Equal("new upload|old upload|old start", LogTexts(f))
        f.txtSearch.Text = "upload"
        Click(f.btnSearch)
        Assert.Equal("new upload|old upload", LogTexts(f))
        ' Clear removes the 40-day-old Connector entry but keeps the even older Director entry, so
        ' it acts only on Connector entries.
        Click(f.btnClear)
        Assert.Equal("new upload|old start", LogTexts(f))
    End Sub

    <Fact>
    Public Sub DatabaseReorganisationDeletesRowsAndMoviesOlderThanTheDays()
        Dim datOld As Date = Today.AddDays(-40)
        Dim strMovie As String = IO.Path.GetTempFileName()
        Dim intMovie As Integer = Id("insert NVMovies (Name, PhysicalPath) values ('m', @p0)", strMovie)
        Dim intOldImage As Integer = Id("insert NVImages (Type, NVInfoBoardID, NVSequenceID) values (0, 0, 0)")
        Dim intNewImage As Integer = Id("insert NVImages (Type, NVInfoBoardID, NVSequenceID) values (0, 0, 0)")
        Const strJob As String = "insert NVFTPUpload (DateTime_From, DateTime_To, NVMovieID, NVImageID, NVSequenceID, NVInfoBoardID) values (@p0, @p0, @p1, @p2, 0, 0)"
        Sql(cs, strJob, datOld, intMovie, 0)
        Sql(cs, strJob, datOld, 0, intOldImage)
        Sql(cs, strJob, Now, 0, intNewImage)
        For Each dat As Date In {datOld, Now}
            Sql(cs, "insert NVInterface (DateTimeFrom, DateTimeTo) values (@p0, @p0)", dat)
            Sql(cs, "insert NVInfoBoard (DateTime_From, DateTime_To) values (@p0, @p0)", dat)
            Sql(cs, "insert NVTerminalSchedule (DateTime_From, DateTime_To) values (@p0, @p0)", dat)
        Next
        Dim f = Open(Of frmDBReorg)()
        f.txtDays.Text = "30"
        ' With 30 days the seven old rows are the movie, the old image, two old upload jobs, and
        ' one row each of NVInterface, NVInfoBoard and NVTerminalSchedule.
        Assert.Equal("7 rows deleted. ", String.Join(" / ", Answer(Sub() f.btnStart.PerformClick())))
        ' GetTempFileName created a real file; the reorganisation deletes the movie's file from
        ' disk along with its row.
        Assert.False(IO.File.Exists(strMovie))
        Assert.Equal("0|" & intNewImage & "|1|1|1|1", Row("select (select count(*) from NVMovies), (select max(ID) from NVImages), (select count(*) from NVFTPUpload), " &
                                                         "(select count(*) from NVInterface), (select count(*) from NVInfoBoard), (select count(*) from NVTerminalSchedule)"))
        Assert.True(f.btnExit.Visible)
        ' A second run finds nothing.
        Dim g = Open(Of frmDBReorg)()
        ' Nothing is older than the limit any more, so a second run reports nothing to delete.
        Assert.StartsWith("Nothing to delete before ", String.Join(" / ", Answer(Sub() g.btnStart.PerformClick())))
    End Sub

    <Fact>
    Public Sub AboutShowsVersionsLicenceAndUser()
        frmMain.intMaxDisplays = 5
        frmMain.strName = "Grand Hotel"
        Dim f = Open(Of frmAbout)()
        ' The fresh database reports version 2.05, and the licence flags from the constructor give
        ' the Enterprise text with frmMain.strName.
        Assert.Equal("Database Version: 2.05|ENTERPRISE version for Grand Hotel|Current User: " & Environment.UserName, f.labDBVersion.Text & "|" & f.lblLicenseDetails.Text & "|" & f.lblUser.Text)
        Assert.EndsWith(" - license for 5 displays", f.lblDescription.Text)
        frmMain.bolLicenseEnterprise = False
        Assert.Equal("No Interface license", Open(Of frmAbout)().lblLicenseDetails.Text)
    End Sub
End Class
