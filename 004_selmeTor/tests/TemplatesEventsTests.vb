Imports System.Data.SqlClient
Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Templates and the designer, events, room labels, info texts, direct display access, picture upload and
''' imports, each through the forms as frmMain opens them, on a viewMAX database of update.sql. Tests begin behind the
''' licence check: frmMain's flags are set as a valid licence would set them.
''' </summary>
Public Class TemplatesEventsTests
    Implements IClassFixture(Of DbFixture), IDisposable

    ''' <summary>
    ''' This field is Shared, so one database serves every test of the class. It is replaced only
    ''' when the fixture's server has a different port.
    ''' </summary>
    Private Shared strDatabase As String
    Private ReadOnly cs As String
    ''' <summary>
    ''' These are forms the test opened, or modal forms handed to a queued action. AnswerDialogs
    ''' skips them, and Dispose disposes them.
    ''' </summary>
    Private ReadOnly lstForms As New List(Of Form)
    Private ReadOnly lstDialogs As New List(Of String)
    ''' <summary>
    ''' These are file names for file dialogs, used from the front, one for each dialog.
    ''' </summary>
    Private ReadOnly lstFiles As New List(Of String)
    ''' <summary>
    ''' These are the answers for message boxes, in the order the boxes appear. When the queue is
    ''' empty, a box gets OK.
    ''' </summary>
    Private ReadOnly queAnswers As New Queue(Of DialogResult)
    ''' <summary>
    ''' These are actions for modal forms other than message boxes and file dialogs, run in the
    ''' order those forms open.
    ''' </summary>
    Private ReadOnly queForms As New Queue(Of Action(Of Form))
    ''' <summary>
    ''' This holds an exception thrown inside a queued action. Press and DoubleClickCell throw it
    ''' again on the test's side.
    ''' </summary>
    Private exDialog As Exception
    ''' <summary>
    ''' The timer polls every 50 ms for modal dialogs. Because it is a Windows Forms timer, it also
    ''' ticks while a modal loop runs.
    ''' </summary>
    Private ReadOnly timDialogs As New Timer With {.Interval = 50}

    Public Sub New(ByVal db As DbFixture)
        If strDatabase Is Nothing OrElse Not strDatabase.Contains("," & db.Srv.Port & ";") Then strDatabase = db.NewDatabase()
        cs = strDatabase
        ' As frmMain holds it after the start; frmDesigner (opened only here) keeps a Shared copy.
        frmMain.strDBConnection = cs
        GetType(frmDesigner).GetField("strDBConnection", BindingFlags.Static Or BindingFlags.NonPublic).SetValue(Nothing, cs)
        ' Every test starts from these tables emptied. NVConfig is not in the list, so its single
        ' row and flags carry over from earlier tests.
        For Each strTable As String In {"NVLog", "NVImages", "NVFTPUpload", "NVSequences", "NVMovies", "NVInfoBoard", "NVRoom", "NVTerminal",
                                        "NVTemplate", "NVTempText", "NVTempPic", "NVTermiRoom", "NVInfoText", "NVInfoTextSchedule",
                                        "NVTerminalSchedule", "NVInterface", "NVCustomers"}
            Exec("delete from " & strTable)
        Next
        ' These flags are set as a valid licence would leave them, with full rights, so no form
        ' falls back to demo behaviour.
        frmMain.bolLicenseValid = True
        frmMain.bolLicenseInterface = True
        frmMain.bolLicenseCustomer = True
        frmMain.intUserRights = 7
        AddHandler timDialogs.Tick, AddressOf AnswerDialogs
        timDialogs.Start()
    End Sub

    ''' <summary>
    ''' The timer is disposed first so that it stops answering dialogs while the forms are being
    ''' disposed.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        timDialogs.Dispose()
        For Each frm As Form In lstForms
            frm.Dispose()
        Next
    End Sub

#Region " Helpers "

    ''' <summary>Shows the form as frmMain's menu does (New ... .Show()).</summary>
    Private Function Open(Of T As {Form, New})() As T
        ' The New constraint lets the generic method build the form. It is listed in lstForms
        ' before Show, so AnswerDialogs never treats it as a dialog.
        Dim frm As New T
        lstForms.Add(frm)
        frm.Show()
        ' DoEvents lets Load and the first paint run before the test touches the form's controls.
        Application.DoEvents()
        Return frm
    End Function

    ''' <summary>A private field of an object (or of its base classes), by its name.</summary>
    Private Shared Function FieldValue(ByVal obj As Object, ByVal strName As String) As Object
        Dim t As Type = obj.GetType()
        ' The loop walks up the base types until one declares the field. If no type has it, t
        ' becomes Nothing and the next GetField throws.
        While t.GetField(strName, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic) Is Nothing
            t = t.BaseType
        End While
        Return t.GetField(strName, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).GetValue(obj)
    End Function

    ''' <summary>Calls a private method of a form (a handler or a step) by its name.</summary>
    Private Shared Function Run(ByVal obj As Object, ByVal strName As String, ByVal ParamArray args() As Object) As Object
        ' GetMethod with NonPublic finds private methods of the object's own type, and protected
        ' ones such as OnClick inherited from Control. Exceptions from the called method arrive
        ' wrapped in TargetInvocationException.
        Return obj.GetType().GetMethod(strName, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).Invoke(obj, args)
    End Function

    ''' <summary>
    ''' Answers the modal dialogs the forms open, as a user would: a file dialog with the next of lstFiles typed in and
    ''' Open (Cancel when none is left), a message box with the next of queAnswers (else OK), any other modal form with
    ''' the next action of queForms. Each dialog's title (and message) is noted in lstDialogs.
    ''' </summary>
    Private Sub AnswerDialogs(ByVal sender As Object, ByVal e As EventArgs)
        ' A copy of OpenForms is taken, because answering a dialog closes it and changes the
        ' collection while the loop runs.
        For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList()
            ' Forms that are not modal, that are hidden, or that are already handled or owned by
            ' the test are skipped on each tick.
            If Not frm.Modal OrElse Not frm.Visible OrElse lstForms.Contains(frm) Then Continue For
            Dim strText As String = frm.Text
            ' Mono's message box keeps its text in a private field. Adding that text lets the
            ' tests match whole entries such as "Discard changes?: Do you really want...".
            If frm.GetType().Name = "MessageBoxForm" Then strText &= ": " & CStr(FieldValue(frm, "msgbox_text"))
            lstDialogs.Add(strText)
            ' A form counts as a file dialog's window when one of its private fields holds a
            ' FileDialog.
            Dim dlg As FileDialog = frm.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).
                                    Select(Function(fi) TryCast(fi.GetValue(frm), FileDialog)).FirstOrDefault(Function(d) d IsNot Nothing)
            If frm.GetType().Name = "DialogForm" AndAlso dlg IsNot Nothing Then
                If lstFiles.Count = 0 Then
                    ' Setting DialogResult on a modal form closes it, and its ShowDialog returns
                    ' that result to the form that opened it.
                    frm.DialogResult = DialogResult.Cancel
                Else
                    ' Mono's file dialog: the name typed into its box, then Open.
                    CType(FieldValue(dlg, "fileNameComboBox"), ComboBox).Text = lstFiles(0)
                    lstFiles.RemoveAt(0)
                    CType(FieldValue(dlg, "openSaveButton"), Button).PerformClick()
                End If
            ElseIf frm.GetType().Name = "MessageBoxForm" OrElse queForms.Count = 0 Then
                ' A modal form with no action waiting is answered like a message box: with the
                ' next queued answer, or OK.
                frm.DialogResult = If(queAnswers.Count > 0, queAnswers.Dequeue(), DialogResult.OK)
            Else
                ' Posted, not run in the tick: Mono's timer does not tick again until its handler returns.
                lstForms.Add(frm)
                Dim act As Action(Of Form) = queForms.Dequeue()
                ' BeginInvoke posts the action to the message loop, so it runs after this tick
                ' returns. Modal loops inside the action can then be answered by later ticks.
                frm.BeginInvoke(Sub()
                                    Try
                                        act(frm)
                                    Catch ex As Exception
                                        exDialog = ex
                                        ' Disposing the form ends its modal loop, so the test does
                                        ' not hang. Press then throws the stored exception.
                                        frm.Dispose()
                                    End Try
                                End Sub)
            End If
        Next
    End Sub

    ''' <summary>Brings the button's tab pages to the front, as a user would, and clicks it.</summary>
    Private Sub Press(ByVal btn As Button)
        Dim ctl As Control = btn
        ' The walk goes from the button outwards, selecting each enclosing tab page, so nested
        ' tabs all come to the front.
        While ctl IsNot Nothing
            If TypeOf ctl Is TabPage Then CType(ctl.Parent, TabControl).SelectedTab = CType(ctl, TabPage)
            ctl = ctl.Parent
        End While
        ' PerformClick does nothing on a disabled button, so the assertion turns a silent no-op
        ' into a failure.
        Assert.True(btn.Enabled, btn.Name & " is disabled")
        btn.PerformClick()
        ' DoEvents lets the click's effects and any posted dialog actions run before the check for
        ' a stored exception.
        Application.DoEvents()
        If exDialog IsNot Nothing Then Throw New Exception("in a dialog", exDialog)
    End Sub

    Private Sub Exec(ByVal strSQL As String, ByVal ParamArray args() As Object)
        SqlStub.SqlStubServer.Exec(cs, strSQL, args)
    End Sub

    Private Function Rows(ByVal strSQL As String, ByVal ParamArray args() As Object) As List(Of Object())
        Return SqlStub.SqlStubServer.Rows(cs, strSQL, args)
    End Function

    Private Function Scalar(ByVal strSQL As String, ByVal ParamArray args() As Object) As Object
        Return SqlStub.SqlStubServer.Scalar(cs, strSQL, args)
    End Function

    Private Function Insert(ByVal strSQL As String, ByVal ParamArray args() As Object) As Integer
        ' SCOPE_IDENTITY is appended to the insert, so the scalar is the new row's ID. CInt
        ' converts whatever numeric type it comes back as.
        Return CInt(Scalar(strSQL & "; select SCOPE_IDENTITY()", args))
    End Function

    ''' <summary>A room and its display (its own parent) with the given protocol and resolution.</summary>
    Private Function Display(ByVal strName As String, Optional ByVal intProtocol As Integer = 0, Optional ByVal intWidth As Integer = 400,
                             Optional ByVal intHeight As Integer = 300, Optional ByRef intRoom As Integer = 0) As Integer
        ' The room ID goes back through the ByRef parameter, so callers get both the room and the
        ' display.
        intRoom = Insert("insert into NVRoom (Name, Description, Symbol, DispOrder, NVTemplateID, Changed, Hide) values (@p0, 'Floor 1', 'A', 1, 0, 0, 0)", strName)
        Dim intID As Integer = Insert("insert into NVTerminal (Name, TerminalType, Protocol, Rotate, Res_Horizontal, Res_Vertical, SendDef, NVRoomID, " &
                                      "NVDefaultScreenID, AllowInfoText, ShowAllRooms, PlayerType, SubDisplay) values (@p0, 0, @p1, 0, @p2, @p3, 0, @p4, 0, 1, 0, 0, 0)",
                                      "Door " & strName, intProtocol, intWidth, intHeight, intRoom)
        ' A display that is its own parent stands alone and is not a sub-display.
        Exec("update NVTerminal set NVParentTerminalID = ID where ID = @p0", intID)
        Return intID
    End Function

    Private Function Picture(ByVal objImageID As Object) As Bitmap
        Return New Bitmap(New MemoryStream(CType(Scalar("select Image from NVImages where ID = @p0", objImageID), Byte())))
    End Function

    ''' <summary>A picture file of the given size and colour, with a dim grey square in its middle.</summary>
    Private Shared Function Photo(ByVal intWidth As Integer, ByVal intHeight As Integer, ByVal colBack As Color, Optional ByVal bolSquare As Boolean = True) As String
        ' The file name is built from the arguments, so the same call writes to the same path
        ' again. For example, Photo(800, 400, Color.White) gives "vmx800x400WhiteTrue.png" in the
        ' temp folder.
        Dim strFile As String = Path.Combine(Path.GetTempPath(), String.Format("vmx{0}x{1}{2}{3}.png", intWidth, intHeight, colBack.Name, bolSquare))
        Using bmp As New Bitmap(intWidth, intHeight), g As Graphics = Graphics.FromImage(bmp)
            g.Clear(colBack)
            ' The square covers the middle half in each direction. At 800 x 400 it starts at 200,
            ' 100 and is 400 x 200 in size.
            If bolSquare Then g.FillRectangle(Brushes.DimGray, intWidth \ 4, intHeight \ 4, intWidth \ 2, intHeight \ 2)
            bmp.Save(strFile)
        End Using
        Return strFile
    End Function

    ''' <summary>Pixels that are not white (every second pixel).</summary>
    Private Shared Function Ink(ByVal bmp As Bitmap) As Integer
        Dim n As Integer = 0
        ' Only every second column and row is sampled, a quarter of the pixels. A 400 x 300 bitmap
        ' gives 200 × 150 = 30000 samples, each counted when its brightness is below 0.9.
        For x As Integer = 0 To bmp.Width - 1 Step 2
            For y As Integer = 0 To bmp.Height - 1 Step 2
                If bmp.GetPixel(x, y).GetBrightness() < 0.9 Then n += 1
            Next
        Next
        Return n
    End Function

#End Region

#Region " Templates "

    <Fact>
    Public Sub TemplateNewEditCopyAndDeleteFromTheTemplateList()
        Dim frm As frmTemplateSelect = Open(Of frmTemplateSelect)()
        ' The action is queued before the click, because the designer opens modally and the timer
        ' must find the action waiting for it.
        queForms.Enqueue(Sub(d)
                             Dim des As frmDesigner = CType(d, frmDesigner)
                             des.txtName.Text = "Lobby"
                             des.cboScreenSize.SelectedIndex = 1
                             Press(des.btnAddObject)
                             des.lstObjects.SelectedIndex = 0
                             des.txtTexEdit.Text = "#RoomName"
                             Press(des.btnSave)
                             Press(des.btnExit)
                         End Sub)
        Press(frm.btnAdd)
        ' Single also checks that exactly one template was written.
        Dim row As Object() = Rows("select ID, Name, PicSize, TextDetails, XMLCode from NVTemplate").Single()
        Assert.Equal({"Lobby", "1"}, {row(1).ToString(), row(2).ToString()})
        Assert.False(IsDBNull(row(3)) OrElse IsDBNull(row(4)))
        ' The stored XML reads in the encoding that it declares.
        Dim xml As New Xml.XmlDocument()
        xml.Load(New MemoryStream(CType(row(4), Byte())))
        Assert.Equal("#RoomName", Scalar("select DefValue from NVTempText where NVTemplateID = @p0", row(0)))
        ' The list shows the template's name in the second column.
        Assert.Equal({"Lobby"}, frm.lsvTemplates.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text))

        ' Edit: closing with a changed name asks first; No keeps the designer open, then Save and close.
        Dim bolStaysOpen As Boolean
        frm.lsvTemplates.Items(0).Selected = True
        queForms.Enqueue(Sub(d)
                             Dim des As frmDesigner = CType(d, frmDesigner)
                             des.txtName.Text = "Lobby 2"
                             ' The No answer is queued inside the action, just before Exit, so it
                             ' goes to the discard question and not to any earlier box.
                             queAnswers.Enqueue(DialogResult.No)
                             Press(des.btnExit)
                             ' The form's visibility is recorded here, because the assertion can
                             ' only run once the designer has closed.
                             bolStaysOpen = des.Visible
                             Press(des.btnSave)
                             Press(des.btnExit)
                         End Sub)
        Press(frm.btnUpdate)
        Assert.True(bolStaysOpen)
        Assert.Contains("Discard changes?: Do you really want to discard your changes?", lstDialogs)
        Assert.Equal("Lobby 2", Scalar("select Name from NVTemplate where ID = @p0", row(0)))

        ' Copy, then delete the copy.
        frm.lsvTemplates.Items(0).Selected = True
        queForms.Enqueue(Sub(d)
                             Press(CType(d, frmDesigner).btnSave)
                             Press(CType(d, frmDesigner).btnExit)
                         End Sub)
        Press(frm.btnCopy)
        ' The copy is found by the name it is given: "Copy of " followed by the source's name.
        Dim intCopy As Integer = CInt(Scalar("select ID from NVTemplate where Name = 'Copy of Lobby 2'"))
        Assert.Equal("#RoomName", Scalar("select DefValue from NVTempText where NVTemplateID = @p0", intCopy))
        ' The list's first column holds the template ID, which is how the copy is picked.
        frm.lsvTemplates.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = CStr(intCopy)).Selected = True
        Press(frm.btnDelete)
        ' Only the original is left, and the copy's text fields (next line) are gone with it.
        Assert.Equal({CInt(row(0))}, Rows("select ID from NVTemplate").Select(Function(r) CInt(r(0))))
        Assert.Equal(0, CInt(Scalar("select count(*) from NVTempText where NVTemplateID = @p0", intCopy)))
    End Sub

    <Fact>
    Public Sub DesignerTextObjectFormulaCopyDeleteAlignmentAndGradient()
        Dim frm As frmTemplateSelect = Open(Of frmTemplateSelect)()
        queForms.Enqueue(Sub(d)
                             Dim des As frmDesigner = CType(d, frmDesigner)
                             des.txtName.Text = "Formula"
                             Press(des.btnAddObject)
                             des.lstObjects.SelectedIndex = 0
                             des.txtTexEdit.Text = "#"
                             ' The formula button opens frmTemplateFormula modally, and the second
                             ' queued action answers it.
                             Press(des.btnTextFormula)
                             Press(des.btnCopyObject)
                             Assert.Equal(2, des.lstObjects.Items.Count)
                             des.lstObjects.SelectedIndex = 1
                             ' The delete asks for confirmation. With no answers queued, the box
                             ' gets OK.
                             Press(des.btnDeleteObject)
                             des.lstObjects.SelectedIndex = 0
                             ' As the assertion below shows, index 2 is stored as
                             ' ContentAlignment.MiddleRight.
                             des.cboTextAlign.SelectedIndex = 2
                             des.radScreenGradient.Checked = True
                             des.cboGradient.SelectedIndex = 1
                             Press(des.btnSave)
                             Press(des.btnExit)
                         End Sub)
        ' The formula editor: a click at the end of the formula, then a variable picked, OK.
        queForms.Enqueue(Sub(d)
                             Dim fml As frmTemplateFormula = CType(d, frmTemplateFormula)
                             ' The caret is put at the end of "#", so the chosen variable is added
                             ' after it and gives "#RoomName".
                             fml.txtFormula.Select(fml.txtFormula.TextLength, 0)
                             fml.cboVariables.SelectedItem = "RoomName"
                             Press(fml.btnOK)
                         End Sub)
        Press(frm.btnAdd)
        Assert.Contains("Object delete: Do you want to delete the selected object?", lstDialogs)
        Dim text As Object() = Rows("select DefValue, TextAlign from NVTempText").Single()
        Assert.Equal({"#RoomName", CInt(ContentAlignment.MiddleRight).ToString()}, text.Select(Function(o) o.ToString()))
        Assert.Equal({"0", "1"}, Rows("select BackGroundType, GradientType from NVTemplate").Single().Select(Function(o) o.ToString()))
    End Sub

    <Fact>
    Public Sub DesignerPictureResizedByItsLeftHandleAndDeletedFromTheList()
        Dim frm As frmTemplateSelect = Open(Of frmTemplateSelect)()
        Dim recPicture As Rectangle
        Dim lstNames As List(Of String) = Nothing
        queForms.Enqueue(Sub(d)
                             Dim des As frmDesigner = CType(d, frmDesigner)
                             ' The three pictures are named "Picture (1)" to "Picture (3)", in the
                             ' order they are added.
                             For i As Integer = 1 To 3
                                 Press(des.btnPictureAdd)
                             Next
                             ' The first picture (at 50, 200 wide) clicked, which selects it in the list and shows its handles; its
                             ' left handle dragged 30 px to the left.
                             Dim pic As PictureBox = des.picEditor.Controls.OfType(Of PictureBox).Single(Function(c) c.Name = "Picture (1)")
                             ' OnClick is protected, so it is called through Run. This selects the
                             ' picture as a user's click would.
                             Run(pic, "OnClick", EventArgs.Empty)
                             ' The left handle is the visible label with the horizontal resize
                             ' cursor that lies left of the picture.
                             Dim lblHandle As Label = des.picEditor.Controls.OfType(Of Label).Single(Function(l) l.Visible AndAlso l.Cursor Is Cursors.SizeWE AndAlso l.Left < pic.Left)
                             ' MouseEventArgs takes button, clicks, x, y and delta. The drag runs
                             ' from x 0 to x -30 relative to the handle.
                             Run(lblHandle, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 0, 4, 0))
                             Run(lblHandle, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, -30, 4, 0))
                             Run(lblHandle, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, -30, 4, 0))
                             recPicture = pic.Bounds
                             ' Then the first picture deleted: the list loses its entry, not the last one.
                             Press(des.btnPictureDelete)
                             lstNames = des.lstPictures.Items.Cast(Of Object).Select(Function(o) o.ToString()).ToList()
                             ' A picture background with no picture loaded: the failed save is shown, and nothing is saved.
                             des.txtName.Text = "Bare"
                             des.radScreenImage.Checked = True
                             ' An image background with no picture cannot be saved. The resulting
                             ' error box is answered with OK.
                             Press(des.btnSave)
                             ' Saved with a gradient, then renamed and saved again without the picture: the failed update keeps
                             ' the rename unsaved, so closing asks first.
                             des.radScreenGradient.Checked = True
                             ' The gradient save succeeds, so the template has a row before the
                             ' failing update.
                             Press(des.btnSave)
                             des.txtName.Text = "Bare 2"
                             des.radScreenImage.Checked = True
                             Press(des.btnSave)
                             Press(des.btnExit)
                         End Sub)
        Press(frm.btnAdd)
        ' The left edge moved from 50 to 20 by the 30 px drag. The right edge stayed at 50 + 200 =
        ' 250, so the width grew to 230.
        Assert.Equal({20, 250}, {recPicture.Left, recPicture.Right})
        Assert.Equal({"Picture (2)", "Picture (3)"}, lstNames)
        Assert.Contains(lstDialogs, Function(s) s.StartsWith("General Error"))
        ' No picture rows were written under template ID 0 by the failed save.
        Assert.Equal(0, CInt(Scalar("select count(*) from NVTempPic where NVTemplateID = 0")))
        ' The last box is the discard question. It gets OK, so the designer closes.
        Assert.Equal("Discard changes?: Do you really want to discard your changes?", lstDialogs.Last())
    End Sub

#End Region

#Region " Events "

    ''' <summary>A white 400 x 300 template (NVScreenSizes 0 is 800 x 600) with one black text field holding strText.</summary>
    Private Function Template(ByVal strText As String) As Integer
        ' PicSize 0 is the 800 x 600 size. The text field at 20, 20 is 760 x 100. Colours are ARGB
        ' integers: -1 is opaque white, and -16777216 is opaque black.
        Dim intID As Integer = Insert("insert into NVTemplate (Name, Version, PicSize, BackGroundType, GradientType, color1, color2, StatusLEDColor, StatusLEDLevel, " &
                                      "HideText_1, NVNextEventTemplateID, RowsHeight, MaxRowsPerScreen, SortOrder, BlendingType, BlendingTime) " &
                                      "values (@p0, 3, 0, 0, 0, -1, -1, 0, 0, 0, 0, 50, 10, 1, 1, 5)", "T " & strText)
        Exec("insert into NVTempText (NVTemplateID, Name, DefValue, XVal, YVal, Width, Height, bcolor, fcolor, fontsize, fontname, fontstyle, TextAlign) " &
             "values (@p0, 'Text', @p1, 20, 20, 760, 100, -1, -16777216, 28, 'DejaVu Sans', 1, 1)", intID, strText)
        Return intID
    End Function

    ''' <summary>The event overview's cell of the room at hh:mm, double-clicked, with act run on the form it opens.</summary>
    Private Sub DoubleClickCell(ByVal frm As frmEventOverview, ByVal strRoom As String, ByVal dblHour As Double, ByVal act As Action(Of Form))
        Dim g As C1.Win.C1FlexGrid.C1FlexGrid = frm.GridActivity
        ' The grid row is found by its caption, the room's name.
        g.Row = Enumerable.Range(0, g.Rows.Count).First(Function(r) g.Rows(r).Caption = strRoom)
        ' Columns are half hours after column 0. Hour h maps to column h × 2 + 1, so 10 gives 21
        ' and 23.5 gives 48. A negative hour picks column 1, the same column as midnight.
        g.Col = If(dblHour < 0, 1, CInt(dblHour * 2) + 1)
        queForms.Enqueue(act)
        ' OnDoubleClick is protected, so it is called through reflection. This opens the dialog
        ' the grid opens for that cell.
        g.GetType().GetMethod("OnDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(g, {EventArgs.Empty})
        Application.DoEvents()
        If exDialog IsNot Nothing Then Throw New Exception("in a dialog", exDialog)
    End Sub

    <Fact>
    Public Sub EventAddedInTheDayGridIsCommittedToTheDoorDisplayAndDeleted()
        Dim intRoom As Integer
        ' The display's resolution matches the 800 x 600 template, so the committed picture has
        ' that size.
        Dim intTerminal As Integer = Display("Salon", 0, 800, 600, intRoom)
        ' The template shows the event's first display text, so a committed picture with ink
        ' proves the text was drawn.
        Exec("update NVRoom set NVTemplateID = @p0", Template("#RoomDisplayText1"))
        Dim frm As frmEventOverview = Open(Of frmEventOverview)()
        ' The last half hour of the day (it ends at 23:59), not yet ended when the test runs: the door display shows no ended event.
        DoubleClickCell(frm, "Salon", 23.5, Sub(d)
                                                 Dim det As frmEventDetails = CType(d, frmEventDetails)
                                                 det.txtRDText1.Text = "Board meeting"
                                                 Press(det.btnSaveClose)
                                             End Sub)
        Dim ev As Object() = Rows("select ID, NVRoomID, EventDtTime_From, EventDtTime_To, RoomDisplayText from NVInfoBoard").Single()
        ' The new event starts at the clicked 23:30 and runs to 23:59, the end of the day.
        Assert.Equal({intRoom.ToString(), Today.AddHours(23.5).ToString(), Today.AddMinutes(23 * 60 + 59).ToString(), "Board meeting"}, ev.Skip(1).Select(Function(o) o.ToString()))
        Assert.Equal(1, CInt(Scalar("select Changed from NVRoom")))

        Press(frm.btnCommit)
        ' First is used because the commit may queue more than one upload for the display and
        ' event.
        Dim upload As Object() = Rows("select NVImageID, Status from NVFTPUpload where NVTerminalID = @p0 and NVInfoBoardID = @p1", intTerminal, ev(0)).First()
        Using bmp As Bitmap = Picture(upload(0))
            Assert.Equal(New Size(800, 600), bmp.Size)
            Assert.True(Ink(bmp) > 50, "no text drawn")
        End Using
        Assert.Equal(0, CInt(Scalar("select Changed from NVRoom")))

        ' Selected in the grid and deleted.
        frm.GridActivity.Col = 47
        ' The column goes to 47 first, so that setting 48 (the 23:30 cell) is a real change that
        ' selects the event.
        frm.GridActivity.Col = 48
        Press(frm.btnDelete)
        Assert.Empty(Rows("select ID from NVInfoBoard"))
    End Sub

    <Fact>
    Public Sub OverlappingEventIsRefusedUnlessTheRoomTakesSeveral()
        Dim intRoom As Integer
        Display("Studio", 0, 800, 600, intRoom)
        ' The existing event runs from 9:00 to 11:00.
        Exec("insert into NVInfoBoard (NVRoomID, NVTemplateID, Datetime_From, Datetime_To, EventDtTime_From, EventDtTime_To, PublicDatetime_From, " &
             "PublicDatetime_To, RoomDisplayText) values (@p0, 0, @p1, @p2, @p1, @p2, @p1, @p2, 'First')", intRoom, Today.AddHours(9), Today.AddHours(11))
        Dim frm As frmEventOverview = Open(Of frmEventOverview)()
        ' The same action serves both tries. Moving the start to 10:30 makes the event overlap the
        ' first one.
        Dim act As Action(Of Form) = Sub(d)
                                         CType(d, frmEventDetails).txtRDText1.Text = "Second"
                                         CType(d, frmEventDetails).cdeEventTimeFrom.Value = Today.AddHours(10.5)
                                         Press(CType(d, frmEventDetails).btnSave)
                                         CType(d, frmEventDetails).Close()
                                     End Sub
        ' The 12:00 cell (column 25) is free, so the details form opens for a new event before the
        ' start is moved.
        DoubleClickCell(frm, "Studio", 12, act)
        Assert.Contains("Overlapping events", lstDialogs.Last())
        Assert.Equal(1, Rows("select ID from NVInfoBoard").Count)
        ' Once the room allows several events at once, the same overlap is saved.
        Exec("update NVRoom set MultiOccupancy = 1")
        DoubleClickCell(frm, "Studio", 12, act)
        Assert.Equal(2, Rows("select ID from NVInfoBoard").Count)
    End Sub

    <Fact>
    Public Sub EventEditedAndCopiedInTheDayGrid()
        Dim intRoom As Integer
        Display("Forum", 0, 800, 600, intRoom)
        Dim intTemplate As Integer = Template("#RoomDisplayText1")
        Exec("update NVRoom set NVTemplateID = @p0", intTemplate)
        Dim intID As Integer = Insert("insert into NVInfoBoard (NVRoomID, NVTemplateID, Datetime_From, Datetime_To, EventDtTime_From, EventDtTime_To, " &
                                      "PublicDatetime_From, PublicDatetime_To, RoomDisplayText) values (@p0, @p3, @p1, @p2, @p1, @p2, @p1, @p2, 'Draft')",
                                      intRoom, Today.AddHours(10), Today.AddHours(11), intTemplate)
        ' This second event has no template and a remark, for the last part of the test.
        Dim intBare As Integer = Insert("insert into NVInfoBoard (NVRoomID, Datetime_From, Datetime_To, EventDtTime_From, EventDtTime_To, " &
                                        "PublicDatetime_From, PublicDatetime_To, RoomDisplayText, Description) values (@p0, @p1, @p2, @p1, @p2, @p1, @p2, 'Bare', 'Side door')",
                                        intRoom, Today.AddHours(17), Today.AddHours(18))
        Dim frm As frmEventOverview = Open(Of frmEventOverview)()
        ' Double-clicked booking: its text and start edited, saved.
        DoubleClickCell(frm, "Forum", 10, Sub(d)
                                                Dim det As frmEventDetails = CType(d, frmEventDetails)
                                                Assert.Equal("Draft", det.txtRDText1.Text)
                                                det.txtRDText1.Text = "Budget review"
                                                ' Both lead-in combos cleared and typed anew, and a public clock time typed digit by digit.
                                                For Each cbo As ComboBox In {det.cboPreStart, det.cboPublicPreStart}
                                                    cbo.Focus()
                                                    cbo.Text = ""
                                                    cbo.Text = "20"
                                                Next
                                                det.cdePublicPreStart.Focus()
                                                det.cdePublicPreStart.Text = "0"
                                                det.cdePublicPreStart.Text = "09:30"
                                                det.cdeEventTimeFrom.Value = Today.AddHours(9)
                                                Press(det.btnSave)
                                                det.Close()
                                            End Sub)
        Dim sel As Func(Of Object(), String()) = Function(r) r.Select(Function(o) o.ToString()).ToArray()
        ' Datetime_From is 520 minutes, that is 08:40: the 09:00 start less the 20-minute lead-in.
        Assert.Equal({intRoom.ToString(), Today.AddHours(9).ToString(), Today.AddHours(11).ToString(), "Budget review", Today.AddMinutes(520).ToString(), Today.AddHours(8.5).ToString()},
                     sel(Rows("select NVRoomID, EventDtTime_From, EventDtTime_To, RoomDisplayText, Datetime_From, PublicDatetime_From from NVInfoBoard where ID = @p0", intID).Single()))

        ' The booking selected, then Copy: moved to 14:00 - 15:00 and saved as a new row.
        Dim g As C1.Win.C1FlexGrid.C1FlexGrid = frm.GridActivity
        g.Row = Enumerable.Range(0, g.Rows.Count).First(Function(r) g.Rows(r).Caption = "Forum")
        ' Column 20 first, then 19 (9:00, which is 9 × 2 + 1), so the selection moves onto the
        ' booking's new start.
        g.Col = 20
        g.Col = 19
        queForms.Enqueue(Sub(d)
                             Dim det As frmEventDetails = CType(d, frmEventDetails)
                             det.cdeEventTimeFrom.Value = Today.AddHours(14)
                             det.cdeEventTimeTo.Value = Today.AddHours(15)
                             Press(det.btnSave)
                             det.Close()
                         End Sub)
        Press(frm.btnCopy)
        Assert.Equal({intRoom.ToString(), Today.AddHours(14).ToString(), Today.AddHours(15).ToString(), "Budget review"},
                     sel(Rows("select NVRoomID, EventDtTime_From, EventDtTime_To, RoomDisplayText from NVInfoBoard where ID <> @p0 and ID <> @p1", intID, intBare).Single()))
        ' The copy leaves the original booking at its edited 9:00 start.
        Assert.Equal(Today.AddHours(9), CDate(Scalar("select EventDtTime_From from NVInfoBoard where ID = @p0", intID)))

        ' A booking without a template opens with "--- none ---" selected and saves.
        DoubleClickCell(frm, "Forum", 17, Sub(d)
                                                Dim det As frmEventDetails = CType(d, frmEventDetails)
                                                Assert.Equal(0, det.cboTemplateSelect.SelectedIndex)
                                                det.txtRDText1.Text = "Bare 2"
                                                Press(det.btnSave)
                                                ' Then the copy, picked from the day's events: this booking's remark does not carry over to it.
                                                det.cboDailyEvents.SelectedIndex = 1
                                                Press(det.btnSave)
                                                det.Close()
                                            End Sub)
        Assert.Equal("Bare 2", Scalar("select RoomDisplayText from NVInfoBoard where ID = @p0", intBare))
        ' The copy's remark is an empty string, not the original's remark.
        Assert.Equal("", Scalar("select Description from NVInfoBoard where ID <> @p0 and ID <> @p1", intID, intBare).ToString())
        ' Only the three details forms appeared. No message box came up during any of the saves.
        Assert.Equal({"Event Details", "Event Details", "Event Details"}, lstDialogs)
    End Sub

    ''' <summary>The import itself is tested in UploadTests; here its licence rule.</summary>
    <Fact>
    Public Sub ImportIsEnabledOnlyByTheInterfaceLicence()
        frmMain.bolLicenseInterface = False
        ' Each call opens a fresh overview, so the button's state reflects the flag at load time.
        Assert.False(Open(Of frmEventOverview)().btnImport.Enabled)
        frmMain.bolLicenseInterface = True
        Assert.True(Open(Of frmEventOverview)().btnImport.Enabled)
    End Sub

    <Fact>
    Public Sub RoomLabelerSavesStaticFieldsAndBuildsTheDefaultScreen()
        Dim intRoom As Integer
        Dim intTerminal As Integer = Display("Library", 0, 800, 600, intRoom)
        ' SendDef and the default screen make the labeler build a picture from this template. The
        ' template shows the first static room text.
        Exec("update NVTerminal set SendDef = 1, NVDefaultScreenID = @p0", Template("#{StaticRoomText1}"))
        Dim frm As frmEventOverview = Open(Of frmEventOverview)()
        ' Hour -1 picks column 1, whose double-click opens the room labeler.
        DoubleClickCell(frm, "Library", -1, Sub(d)
                                                  Dim lab As frmRoomLabeler = CType(d, frmRoomLabeler)
                                                  lab.txtStaticField1.Text = "Reading room"
                                                  Press(lab.btnSave)
                                                  Press(lab.btnBuild)
                                                  lab.Close()
                                              End Sub)
        Assert.Equal("Reading room", Scalar("select StaticField1 from NVRoom where ID = @p0", intRoom))
        Dim upload As Object() = Rows("select NVImageID, Type from NVFTPUpload where NVTerminalID = @p0", intTerminal).Single()
        ' The built default screen is queued as upload type 4.
        Assert.Equal(4, CInt(upload(1)))
        Using bmp As Bitmap = Picture(upload(0))
            Assert.Equal(New Size(800, 600), bmp.Size)
            Assert.True(Ink(bmp) > 50, "no static text drawn")
        End Using
    End Sub

#End Region

#Region " Info text "

    <Fact>
    Public Sub InfoTextIsScheduledOnTheDisplayAndCommitted()
        Dim intTerminal As Integer = Display("Foyer", 0, 800, 600)
        Dim frm As frmInfoText = Open(Of frmInfoText)()
        Press(frm.btnNew)
        frm.txtInfoText1.Text = "Lunch in the garden"
        frm.radToday.Checked = True
        frm.clbDisplays.SetItemChecked(0, True)
        Press(frm.btnSave)
        ' The join pairs the text with its schedule row, so Single also checks that there is
        ' exactly one schedule.
        Dim text As Object() = Rows("select NVInfoText.ID, InfoText1, NVTerminalID, Published from NVInfoText, NVInfoTextSchedule where NVInfoTextID = NVInfoText.ID").Single()
        Assert.Equal({"Lunch in the garden", intTerminal.ToString(), "True"}, text.Skip(1).Select(Function(o) o.ToString()))
        Assert.Single(frm.lsvInfoTextTasks.Items)
        ' Saving raises InfoTextUpdated. The commit then clears it and raises BigDisplayUpdated.
        Assert.Equal({"1", "0"}, Rows("select InfoTextUpdated, BigDisplayUpdated from NVConfig").Single().Select(Function(o) o.ToString()))

        Press(frm.btnCommit)
        Assert.Equal({"0", "1"}, Rows("select InfoTextUpdated, BigDisplayUpdated from NVConfig").Single().Select(Function(o) o.ToString()))

        ' An edit stores the new text, then drops the old one with its schedule.
        frm.lsvInfoTextTasks.Items(0).Selected = True
        frm.txtInfoText1.Text = "Lunch inside"
        Press(frm.btnSave)
        ' The count shows that the old schedule went with the old text, leaving one of each.
        Assert.Equal({"Lunch inside", "1"}, Rows("select InfoText1, (select count(*) from NVInfoTextSchedule) from NVInfoText").Single().Select(Function(o) o.ToString()))
    End Sub

#End Region

#Region " Display overview "

    <Fact>
    Public Sub DisplayOverviewDisablesAndDeletesAPeriodThroughTheScheduler()
        ' The display keeps the helper's default 400 x 300 size. Its grid row has the caption
        ' "Door Hall".
        Dim intTerminal As Integer = Display("Hall")
        Dim frm As frmDisplayOverview = Open(Of frmDisplayOverview)()
        Dim g As C1.Win.C1FlexGrid.C1FlexGrid = frm.GridActivity
        Dim intRow As Integer = Enumerable.Range(0, g.Rows.Count).First(Function(r) g.Rows(r).Caption = "Door Hall")
        ' The 10:00 cell of the display, then Disable: the scheduler saves 10:00 to 10:30.
        g.Row = intRow
        ' Column 21 is 10:00 (10 × 2 + 1). Disable opens the scheduler for that half hour.
        g.Col = 21
        queForms.Enqueue(Sub(d) Press(CType(d, frmDisplayScheduler).btnSave))
        Press(frm.btnDisable)
        Dim row As Object() = Rows("select NVTerminalID, DateTime_From, DateTime_To, ID from NVTerminalSchedule").Single()
        Assert.Equal({intTerminal.ToString(), Today.AddHours(10).ToString(), Today.AddHours(10.5).ToString()}, {row(0).ToString(), row(1).ToString(), row(2).ToString()})
        ' The cell keeps the schedule row's ID as text, and the second Disable uses it to reopen
        ' the period.
        Assert.Equal(row(3).ToString(), g.GetCellRange(intRow, 21).UserData)

        ' The marked cell opens the period again: Delete removes it.
        g.Row = intRow
        g.Col = 21
        queForms.Enqueue(Sub(d)
                             Dim s As frmDisplayScheduler = CType(d, frmDisplayScheduler)
                             ' The end is rebuilt from the date picker's day and the time field's
                             ' time of day.
                             Assert.Equal(Today.AddHours(10.5), s.dtpEventDateTo.Value.Date.Add(CDate(s.cdeEventTimeTo.Value).TimeOfDay))
                             Press(s.btnDelete)
                         End Sub)
        Press(frm.btnDisable)
        Assert.Empty(Rows("select ID from NVTerminalSchedule"))
        Assert.Null(g.GetCellRange(intRow, 21).UserData)

        ' The hour captions above the time grid stay after the panel repaints.
        frm.panTimeGrid.Refresh()
        Using bmp As New Bitmap(frm.panTimeGrid.Width, frm.panTimeGrid.Height)
            frm.panTimeGrid.DrawToBitmap(bmp, New Rectangle(Point.Empty, bmp.Size))
            ' Enumerable.Range takes a start and a count. The x values run from 151 to Width - 10,
            ' and y from 2 to 15. At least one pixel there must be darker than 0.3.
            Assert.Contains(Enumerable.Range(151, bmp.Width - 160), Function(x) Enumerable.Range(2, 14).Any(Function(y) bmp.GetPixel(x, y).GetBrightness() < 0.3))
        End Using
    End Sub

#End Region

#Region " Direct display access "

    ''' <summary>Direct display access on the display, then New.</summary>
    Private Function NewTask(ByVal intTerminal As Integer) As frmDirectDisplayAccess
        Dim frm As frmDirectDisplayAccess = Open(Of frmDirectDisplayAccess)()
        ' FindIndex returns -1 when no display matches, and an index of -1 leaves no display
        ' selected.
        frm.cboSelectDisplay.SelectedIndex = frm.cboSelectDisplay.Items.Cast(Of DisplayItem).ToList().FindIndex(Function(d) CInt(d.ID) = intTerminal)
        Press(frm.btnNew)
        Return frm
    End Function

    ''' <summary>An image task with the picture file: select image, save. Gives the image ID.</summary>
    Private Function ImageTask(ByVal intTerminal As Integer, ByVal strFile As String) As Integer
        Dim frm As frmDirectDisplayAccess = NewTask(intTerminal)
        ' The file is queued before the click, so the file dialog finds it.
        lstFiles.Add(strFile)
        Press(frm.btnSelectImage)
        Press(frm.btnSaveImage)
        ' Type 3 marks the image task. The image ID lets callers load the stored picture.
        Return CInt(Scalar("select NVImageID from NVFTPUpload where NVTerminalID = @p0 and Type = 3", intTerminal))
    End Function

    <Fact>
    Public Sub ImageTaskIsScaledToTheDisplayAndQueued()
        Dim intTerminal As Integer = Display("Image", 0, 400, 300)
        ' An 800 x 400 photo goes on a 400 x 300 display.
        Dim intImage As Integer = ImageTask(intTerminal, Photo(800, 400, Color.White))

        Dim row As Object() = Rows("select Status, Counter, NVTerminalScheduleID from NVFTPUpload where NVTerminalID = @p0", intTerminal).Single()
        ' The status is trimmed because it may come back padded. A new task has Counter 0 and
        ' schedule ID -1.
        Assert.Equal({"N", "0", "-1"}, {row(0).ToString().Trim(), row(1).ToString(), row(2).ToString()})
        Using bmp As Bitmap = Picture(intImage)
            ' 800 x 400 scaled to 400 x 200 and centred: dark bands above and below, the grey square in the middle.
            Assert.Equal(New Size(400, 300), bmp.Size)
            ' The scaled photo fills 400 x 200, centred at y 50 to 250. Pixel 10, 60 falls in the
            ' white photo, and 10, 20 falls in the band above it.
            Assert.True(bmp.GetPixel(10, 60).GetBrightness() > 0.9)
            Assert.True(bmp.GetPixel(10, 20).GetBrightness() < 0.2)
            ' The square (200..600 × 100..300 in the photo) becomes 100..300 × 100..200 after
            ' halving and the 50 px offset, so 200, 150 lies inside it.
            Assert.True(bmp.GetPixel(200, 150).GetBrightness() < 0.5)
        End Using
    End Sub

    <Fact>
    Public Sub ImageTaskHasTheDemoTextWhenUnlicensedAndOneBitForLabelDisplays()
        frmMain.bolLicenseValid = False
        ' The photo has no square, so all ink comes from what is drawn over it. Here that is the
        ' demo text.
        Using bmp As Bitmap = Picture(ImageTask(Display("Demo", 0, 400, 300), Photo(400, 300, Color.White, False)))
            Assert.True(Ink(bmp) > 20, "no demo text")
        End Using
        frmMain.bolLicenseValid = True
        Using bmp As Bitmap = Picture(ImageTask(Display("Plain", 0, 400, 300), Photo(400, 300, Color.White, False)))
            Assert.Equal(0, Ink(bmp))
        End Using
        ' LC/tag (5) like MoDi (3): e-paper gets black and white only.
        Using bmp As Bitmap = Picture(ImageTask(Display("Tag", 5, 200, 100), Photo(200, 100, Color.LightGray)))
            Dim colors As New HashSet(Of Integer)
            ' Sampling every third pixel must find exactly black and white, with no grey left from
            ' the light grey photo or the square.
            For x As Integer = 0 To 199 Step 3
                For y As Integer = 0 To 99 Step 3
                    colors.Add(bmp.GetPixel(x, y).ToArgb())
                Next
            Next
            Assert.Equal({Color.Black.ToArgb(), Color.White.ToArgb()}.OrderBy(Function(c) c), colors.OrderBy(Function(c) c))
        End Using
    End Sub

    <Fact>
    Public Sub SlideshowTaskSavesItsSequence()
        Dim intTerminal As Integer = Display("Slides", 0, 400, 300)
        Dim frm As frmDirectDisplayAccess = NewTask(intTerminal)
        ' The second tab is the one that builds a slideshow.
        frm.tabMedia.SelectedIndex = 1
        For Each col As Color In {Color.Red, Color.Blue}
            ' Each file is queued just before its click, so the red file becomes the first slide
            ' and the blue file the second.
            lstFiles.Add(Photo(200, 100, col))
            Press(frm.btnAddSequence)
        Next
        Press(frm.btnSaveSequence)

        Dim upload As Object() = Rows("select Type, Status, NVSequenceID from NVFTPUpload where NVTerminalID = @p0", intTerminal).Single()
        ' Type 12 marks the slideshow task.
        Assert.Equal(12, CInt(upload(0)))
        Assert.Equal(2, CInt(Scalar("select ImageCount from NVSequences where ID = @p0", upload(2))))
        Dim images As List(Of Object()) = Rows("select ID, SequenceOrder from NVImages where NVSequenceID = @p0 order by SequenceOrder", upload(2))
        ' The sequence orders start at 0 and come back as Long.
        Assert.Equal({0L, 1L}, images.Select(Function(r) CLng(r(1))))
        Using bmp As Bitmap = Picture(images(1)(0))
            Assert.Equal(New Size(400, 300), bmp.Size)
            Assert.True(bmp.GetPixel(200, 110).B > 200 AndAlso bmp.GetPixel(200, 110).R < 50, "the second slide is the blue one")
        End Using

        ' The task selected and saved again: its images are written anew, with the slideshow type (12) as on adding.
        frm.lsvTasks.Items(0).Selected = True
        ' DoEvents lets the selection handler load the task into the form before it is saved
        ' again.
        Application.DoEvents()
        Press(frm.btnSaveSequence)
        Assert.Equal({"12", "12"}, Rows("select Type from NVImages where NVSequenceID = (select NVSequenceID from NVFTPUpload where NVTerminalID = @p0)", intTerminal).Select(Function(r) r(0).ToString()))

        ' A series picked by its twelfth slide loads the whole series, promo1 and promo12.
        Dim strShow As String = Path.Combine(Path.GetTempPath(), "vmxshow" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strShow)
        For Each strName As String In {"promo1.jpg", "promo12.jpg"}
            File.Copy(Photo(200, 100, Color.Green), Path.Combine(strShow, strName))
        Next
        Press(frm.btnNew)
        ' The count is taken after New, so the assertion measures only what the load adds.
        Dim intSlides As Integer = frm.lsvSlideShow.Items.Count
        lstFiles.Add(Path.Combine(strShow, "promo12.jpg"))
        Press(frm.btnLoadSlides)
        ' Picking promo12 adds two slides, promo1 and promo12, both from the same folder.
        Assert.Equal(intSlides + 2, frm.lsvSlideShow.Items.Count)
    End Sub

    <Fact>
    Public Sub MovieTaskCopiesTheFileAndStopMovieQueuesTheStop()
        ' A fresh folder is used, so the copied file is the only clip.mp4 there.
        frmMain.strHTTPPhysicalPath = Path.Combine(Path.GetTempPath(), "vmxhttp" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(frmMain.strHTTPPhysicalPath)
        Dim strMovie As String = Path.Combine(Path.GetTempPath(), "clip.mp4")
        File.WriteAllBytes(strMovie, {1, 2, 3, 4, 5})
        Dim intTerminal As Integer = Display("Movie", 0, 400, 300)
        Dim frm As frmDirectDisplayAccess = NewTask(intTerminal)
        frm.tabMedia.SelectedIndex = 2
        lstFiles.Add(strMovie)
        Press(frm.btnSelectMovie)
        Press(frm.btnSaveMovie)

        Dim movie As Object() = Rows("select ID, Name, PhysicalPath from NVMovies").Single()
        Assert.Equal("clip.mp4", movie(1))
        ' The copy must hold the same five bytes.
        Assert.Equal({1, 2, 3, 4, 5}, File.ReadAllBytes(Path.Combine(frmMain.strHTTPPhysicalPath, "clip.mp4")).Select(Function(b) CInt(b)))
        Dim upload As Object() = Rows("select ID, Type, Status, ParameterXML from NVFTPUpload where NVMovieID = @p0", movie(0)).Single()
        Assert.Equal(9, CInt(upload(1)))
        ' The parameters refer to the movie by its ID.
        Assert.Contains("../movie/movie" & CStr(movie(0)) & ".mp4", upload(3).ToString())

        ' The task selected in the list, then Stop movie.
        frm.lsvTasks.Items(0).Selected = True
        ' DoEvents lets the selection handler load the task before Stop movie is pressed.
        Application.DoEvents()
        Press(frm.btnStopMovie)
        Dim stopped As Object() = Rows("select Type, Status, ParameterXML from NVFTPUpload where ID = @p0", upload(0)).Single()
        ' A new job ('N'), the status that the connector (calvoLia's ReadContentJobsFromDB) takes.
        Assert.Equal({"11", "N"}, {stopped(0).ToString(), stopped(1).ToString().Trim()})
        ' The stop keeps the same upload row but changes its type to 11 and its parameters to the
        ' stop path.
        Assert.Contains("../movie/stop", stopped(2).ToString())
    End Sub

    ''' <summary>A task row of the display for now, with an image, or a sequence of two images for types 5, 6 and 12.</summary>
    Private Function Task(ByVal intTerminal As Integer, ByVal intType As Integer, Optional ByVal strStatus As String = "N") As Integer
        Dim intSequence As Integer = 0
        ' Type 5 gets a sequence of two images. With the task's own image, that task owns 3 image
        ' rows, and types 3 and 9 own one each: 5 in all.
        If intType = 5 Then
            intSequence = Insert("insert into NVSequences (NVTerminalID, Type, Name, ImageCount, BlendingType, Interval) values (@p0, 5, 'S', 2, 1, 5)", intTerminal)
            Exec("insert into NVImages (NVTerminalID, NVSequenceID, Type, Name, SequenceOrder) values (@p0, @p1, 5, 'a', 0), (@p0, @p1, 5, 'b', 1)", intTerminal, intSequence)
        End If
        Dim intImage As Integer = Insert("insert into NVImages (NVTerminalID, Type, Name) values (@p0, @p1, 'x')", intTerminal, intType)
        ' Every task starts with Counter 2, so a resend shows up as the counter reset to 0.
        Return Insert("insert into NVFTPUpload (NVTerminalID, NVImageID, NVSequenceID, Type, Status, Counter, DateTime_From, Note, RecurrentDay) " &
                      "values (@p0, @p1, @p2, @p3, @p4, 2, @p5, 'task', '')", intTerminal, intImage, intSequence, intType, strStatus, Now)
    End Function

    <Fact>
    Public Sub TaskListResendDeleteForceDeleteAndMovieDelete()
        Dim intTerminal As Integer = Display("Tasks")
        ' Status "S" makes these tasks count as already sent. The movie task stays new.
        Dim intImageTask As Integer = Task(intTerminal, 3, "S")
        Dim intSequenceTask As Integer = Task(intTerminal, 5, "S")
        Dim intMovieTask As Integer = Task(intTerminal, 9)
        Dim frm As frmDirectDisplayAccess = Open(Of frmDirectDisplayAccess)()
        Dim selectTask As Action(Of Integer) = Sub(intID)
                                                   ' The selection is cleared first, so only the task
                                                   ' named is selected.
                                                   frm.lsvTasks.SelectedItems.Clear()
                                                   frm.lsvTasks.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = CStr(intID)).Selected = True
                                                   Application.DoEvents()
                                               End Sub
        selectTask(intImageTask)
        Press(frm.btnResend)
        ' Resend makes the task new again: status "N" and counter 0.
        Assert.Equal({"N", "0"}, Rows("select Status, Counter from NVFTPUpload where ID = @p0", intImageTask).Single().Select(Function(o) o.ToString().Trim()))
        selectTask(intImageTask)
        Press(frm.btnDelete)
        Assert.Empty(Rows("select ID from NVFTPUpload where ID = @p0", intImageTask))
        ' Deleting the image task removes its one image row, leaving 4 of the 5.
        Assert.Equal(4, Rows("select ID from NVImages").Count)

        ' A sent slideshow is read-only: only Force delete (confirmed) removes it with its sequence.
        selectTask(intSequenceTask)
        Assert.False(frm.btnDelete.Enabled)
        ' The menu item is clicked directly rather than through Press, because it is not a Button.
        ' Its confirmation gets OK.
        frm.mnuForceDelete.PerformClick()
        Assert.Contains("Direct Display Access: Do really want to delete this task?", lstDialogs)
        Assert.Empty(Rows("select ID from NVFTPUpload where ID = @p0", intSequenceTask))
        Assert.Empty(Rows("select ID from NVSequences"))
        ' The sequence's three image rows are gone, leaving only the movie task's image.
        Assert.Equal(1, Rows("select ID from NVImages").Count)

        ' Deleting a movie queues the stop instead.
        selectTask(intMovieTask)
        Press(frm.btnDelete)
        ' The movie task is not deleted. It becomes a new stop job of type 11.
        Assert.Equal({"11", "N"}, Rows("select Type, Status from NVFTPUpload where ID = @p0", intMovieTask).Single().Select(Function(o) o.ToString().Trim()))
    End Sub

#End Region

End Class
