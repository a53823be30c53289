Imports System.Data.SqlClient
Imports System.IO
Imports System.Windows.Forms
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The start through frmStart, frmMain's licence check and every form opening from frmMain.</summary>
Public Class StartTests
    Implements IClassFixture(Of DbFixture)
    Private ReadOnly db As DbFixture

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so the working directory is set
    ''' again before every test, and the assembly-wide switch above keeps tests from running side by
    ''' side while it changes.
    ''' </summary>
    Public Sub New(ByVal fixture As DbFixture)
        db = fixture
        ' frmStart reads update.sql from the current directory, as the program does in its own folder.
        Environment.CurrentDirectory = Path.Combine(Helpers.Root, "004_selmeTor", "src")
    End Sub

    ''' <summary>
    ''' Show rather than ShowDialog keeps the test thread free to poll the form. The tests know
    ''' frmStart has finished when WaitFor sees it disposed.
    ''' </summary>
    Private Shared Function RunStart() As frmStart
        Dim f As New frmStart
        f.Show()
        Return f
    End Function

    <Fact>
    Public Sub StartUpdatesAnEmptyDatabaseAndOpensMainAsDemo()
        ' An empty database makes the start run the whole of update.sql. Nothing is read as the
        ' old version, so the version line ends right after the colon, as the next assertion
        ' checks.
        Dim cs As String = db.EmptyDatabase()
        SetConnectString(cs)
        Dim f As frmStart = RunStart()
        Assert.True(WaitFor(Function() f.IsDisposed))
        Assert.Contains("> current database version: " & vbCrLf, f.txtUpdate.Text)
        Assert.Contains("> database version is now: 2.05", f.txtUpdate.Text)
        Assert.Equal("2.05", Sql(cs, "select Version from NVConfig"))
        ' The start stores the connection string it used, so the stored value is compared with the
        ' one the test gave.
        Assert.Equal(cs, GetConnectString())
        ' The test takes frmMain's default instance from My.Forms. frmMain being visible shows
        ' that the start opened this instance, not a new one.
        Dim m As frmMain = Global.selmeTor.My.MyProject.Forms.frmMain
        Assert.True(m.Visible)
        ' strDBConnection and the licence fields are read through the class name, so they are
        ' Shared and carry over from one test to the next.
        Assert.Equal(cs, frmMain.strDBConnection)
        Assert.Equal("Demo Version", m.labLicense.Text)
        Assert.False(frmMain.bolLicenseValid)
        Assert.Equal(7, frmMain.intUserRights)
        ' frmMain is closed so that the second start can show it again. The second start's log
        ' tells whether update.sql ran a second time.
        m.Close()
        ' A second start finds the version current and leaves the schema alone.
        f = RunStart()
        Assert.True(WaitFor(Function() f.IsDisposed))
        Assert.Contains("> database version OK", f.txtUpdate.Text)
        ' Closing frmMain again leaves no open form behind for the next test.
        Global.selmeTor.My.MyProject.Forms.frmMain.Close()
    End Sub

    <Fact>
    Public Sub WrongServerShowsThePanelAndCheckRetries()
        Dim cs As String = db.EmptyDatabase()
        ' The loopback address on port 1 has no SQL server, so the connection fails. frmStart then
        ' shows its input panel, with the server field filled from the stored string.
        SetConnectString("Server=127.0.0.1,1;Database=viewMAX;User ID=sa;Password=x;")
        Dim f As frmStart = RunStart()
        Assert.True(WaitFor(Function() f.panInput.Visible))
        Assert.Contains("> no viewMAX database", f.txtUpdate.Text)
        Assert.Equal("127.0.0.1,1", f.txtServer.Text)
        f.txtServer.Text = "127.0.0.1," & db.Srv.Port
        ' This takes the second part of the fixture's connection string and drops the 9 characters
        ' of "Database=". For example, ";Database=vmx7;" gives "vmx7". It relies on the database
        ' being named second in that string.
        f.txtDatabase.Text = cs.Split(";"c)(1).Substring(9)
        ' A password may hold ";" and "=": the login works and the stored value reads back.
        f.txtPassword.Text = "pa;ss=1"
        f.btnCheckDB.PerformClick()
        Assert.True(WaitFor(Function() f.IsDisposed))
        ' Both sides are parsed by SqlConnectionStringBuilder, so key order and quoting do not
        ' affect the comparison. The stored password must still read back as exactly "pa;ss=1".
        Assert.Equal(New SqlConnectionStringBuilder(cs) With {.Password = "pa;ss=1"}.ConnectionString, New SqlConnectionStringBuilder(GetConnectString()).ConnectionString)
        Assert.Equal("2.05", Sql(cs, "select Version from NVConfig"))
        Global.selmeTor.My.MyProject.Forms.frmMain.Close()
    End Sub

    <Fact>
    Public Sub LicenceCheckRunsAsDemoWithoutKeyAndWithMalformedKey()
        ' LicenseCheck is called directly on a fresh database, without going through the start. It
        ' returns the text that frmMain puts on labLicense.
        frmMain.strDBConnection = db.NewDatabase()
        Assert.Equal("Demo Version", frmMain.LicenseCheck())
        Assert.False(frmMain.bolLicenseValid)
        ' In demo mode the display limit is the demo limit.
        Assert.Equal(frmMain.intDemoDisplays, frmMain.intMaxDisplays)
        ' The configuration gets a hotel name and a key built from groups of hex digits, and the
        ' check must not accept that key.
        Sql(frmMain.strDBConnection, "update NVConfig set HotelName = 'Hotel', LicenseKey = @p0", "0123-4567-89AB-CDEF-0123-4567-89AB-CDEF-0123-4567")
        ' The interface flag is set beforehand. The later assertion then shows that LicenseCheck
        ' clears it rather than leaving an earlier value in place.
        frmMain.bolLicenseInterface = True
        Assert.Equal("Demo Version", frmMain.LicenseCheck())
        ' Or over the four flags is False only when every one of them is False.
        Assert.False(frmMain.bolLicenseValid Or frmMain.bolLicenseInterface Or frmMain.bolLicenseEnterprise Or frmMain.bolLicenseCustomer)
    End Sub

    <Fact>
    Public Sub EveryFormOpensFromTheMenu()
        Dim m As frmMain = ShowMain(db.NewDatabase())
        ' The forms that keep a Shared copy of the connection string may have taken another test class's.
        For Each t As Type In {GetType(frmGroupSetup), GetType(frmClusterSetup), GetType(frmDesigner), GetType(frmPictureSelect)}
            ' The fields are non-public and Shared, so reflection is needed. Passing Nothing to
            ' SetValue targets the static field. If a form has no such field, GetField returns
            ' Nothing and this line throws.
            t.GetField("strDBConnection", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).SetValue(Nothing, frmMain.strDBConnection)
        Next
        ' strMessage is cleared so that the check at the end sees only errors from this test.
        frmMain.strMessage = ""
        ' Forms in keep are not counted as opened by a menu item.
        Dim keep As New List(Of Form) From {m}
        Dim lstErrors As New List(Of String)
        ' The two menu levels are flattened: each top-level entry is expanded into its drop-down
        ' items. ToList fixes the list before any item is clicked.
        For Each mnu As ToolStripMenuItem In m.mnuMain.Items.Cast(Of ToolStripMenuItem).SelectMany(Function(t) t.DropDownItems.Cast(Of ToolStripMenuItem)).ToList
            ' Exit is skipped because it would close the main form.
            If mnu Is m.mnuExit Then Continue For
            ' This lists the dialogs that the timer has already closed for this item, so no dialog
            ' is pressed twice.
            Dim lstPressed As New List(Of Form)
            ' A Windows Forms timer ticks on the UI thread, and ShowDialog keeps pumping messages.
            ' So the tick runs while PerformClick is still blocked inside a modal dialog.
            Dim t As New Timer With {.Interval = 300}
            ' A dialog closes with its own Close/Cancel button; one still open a tick later counts as an error.
            AddHandler t.Tick, Sub()
                                   ' Message boxes are excluded here and left to CloseDialogs.
                                   Dim dlg As Form = OpenForms().FirstOrDefault(Function(f) f.Modal AndAlso f.GetType.Name <> "MessageBoxForm" AndAlso Not lstPressed.Contains(f))
                                   If dlg IsNot Nothing Then
                                       lstPressed.Add(dlg)
                                       CloseButton(dlg).PerformClick()
                                   Else
                                       ' When no modal form is left to press, whatever
                                       ' CloseDialogs returns is recorded as an error, prefixed
                                       ' with the menu item's text.
                                       lstErrors.AddRange(CloseDialogs().Select(Function(x) mnu.Text & " > " & x))
                                   End If
                               End Sub
            t.Start()
            Try
                mnu.PerformClick()
                Application.DoEvents()
            Catch ex As Exception
                lstErrors.Add(mnu.Text & ": " & ex.ToString)
            End Try
            ' These are the forms still open after the click that were not there before: the
            ' modeless forms the item showed.
            Dim opened = OpenForms().Where(Function(f) Not keep.Contains(f)).ToList
            t.Stop()
            ' Each item must open exactly one form. That form is either modeless and still open,
            ' or modal and already closed by the timer. A modeless list form gives 1 + 0, and a
            ' dialog gives 0 + 1.
            If opened.Count + lstPressed.Count <> 1 Then lstErrors.Add(mnu.Text & " opened " & String.Join(",", opened.Concat(lstPressed).Select(Function(f) f.Name)))
            For Each f As Form In opened.Where(Function(x) CloseButton(x) IsNot Nothing)
                CloseButton(f).PerformClick()
                Application.DoEvents()
                If f.Visible Then lstErrors.Add(mnu.Text & ": its Close button leaves " & f.Name & " open")
            Next
            For Each f As Form In opened
                f.Close()
            Next
        Next
        m.Close()
        ' frmMain collects its own messages in strMessage, and any message containing "ERROR"
        ' counts as a failure.
        If frmMain.strMessage.Contains("ERROR") Then lstErrors.Add(frmMain.strMessage)
        ' Errors are gathered rather than asserted one by one, so a single run reports every menu
        ' item that failed.
        Assert.True(lstErrors.Count = 0, String.Join(vbLf, lstErrors))
    End Sub

    ''' <summary>The form's Close/Cancel button: its CancelButton, else the button whose DialogResult is Cancel.</summary>
    Private Shared Function CloseButton(ByVal f As Form) As Button
        ' If with two arguments returns the form's CancelButton when one is set. Otherwise it
        ' returns the first descendant button whose DialogResult is Cancel, or Nothing when there
        ' is neither.
        Return If(CType(f.CancelButton, Button), Descendants(f).OfType(Of Button).FirstOrDefault(Function(b) b.DialogResult = DialogResult.Cancel))
    End Function

    <Fact>
    Public Sub FormsOpenedByOtherFormsOpen()
        Dim cs As String = db.NewDatabase()
        Dim m As frmMain = ShowMain(cs)
        ' Two forms below are given intRoomID 1. They find this room only because it is the first
        ' row of the new database's room table.
        Sql(cs, "insert NVRoom (Name, DispOrder, Hide) values ('Hall', 1, 0)")
        frmMain.strMessage = ""
        Dim lstErrors As New List(Of String)
        ' Each form gets the state it needs before it is shown: a mode, and the IDs of a template
        ' or a room.
        Dim forms As New List(Of Form) From {
            New frmDesigner With {.Mode = "Add", .intTemplateID = 0},
            New frmEventDetails With {.Mode = "add", .intRoomID = 1},
            New frmRoomLabeler With {.intRoomID = 1},
            New frmDataImport, New frmDisplayScheduler, New Preview, New frmTemplateFormula}
        For Each f As Form In forms
            ' Each form gets its own timer, whose tick records the texts of any dialogs that
            ' opening the form brings up.
            Dim t As New Timer With {.Interval = 300}
            ' Closing the new template asks whether to discard it.
            AddHandler t.Tick, Sub() lstErrors.AddRange(CloseDialogs().Where(Function(x) Not x.Contains("Discard changes?")).Select(Function(x) f.Name & " > " & x))
            t.Start()
            Try
                f.Show()
                ' DoEvents lets the form's Load and Shown handlers run. Any exception they throw
                ' is recorded instead of ending the loop.
                Application.DoEvents()
            Catch ex As Exception
                lstErrors.Add(f.Name & ": " & ex.ToString)
            End Try
            ' The timer is stopped only after Close, because closing a new template brings up the
            ' discard question.
            f.Close()
            t.Stop()
        Next
        Dim w As New frmPleaseWait
        ' This Show overload takes the message, which the label must then show.
        w.Show("Deleting")
        Assert.Equal("Deleting", w.LabMessage.Text)
        w.Close()
        m.Close()
        If frmMain.strMessage.Contains("ERROR") Then lstErrors.Add(frmMain.strMessage)
        Assert.True(lstErrors.Count = 0, String.Join(vbLf, lstErrors))
    End Sub
End Class
