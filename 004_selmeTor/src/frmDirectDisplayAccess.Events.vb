' Event handlers and helpers for a form that schedules content for one display terminal: single
' images, image sequences and movies. The display combo sets the current terminal and fills the
' task list. Selecting a task loads it into the right-hand panel, arranged by its image type.
' Save, delete, stop and resend handlers change the stored tasks, then reload the list and call
' ClearForm. The handlers share form-level state: Mode ("Add" or "update"), the selected upload,
' terminal and schedule IDs, intImageType and the display resolution. ClearForm must run before
' new data is loaded, because it resets all of this state and disables panRight.
Imports talvaTix
Imports System.IO
Imports System.Net.Sockets
Imports System.Drawing.Imaging
Imports C1.Win.C1FlexGrid
Imports System.Drawing.Drawing2D
Imports System.Data.SqlClient
Imports System.Threading

Partial Public Class frmDirectDisplayAccess
    Inherits System.Windows.Forms.Form

#Region " Private Events "

    ''' <summary>
    ''' Starts a new task in Add mode. The terminal template values are loaded after ClearForm, so
    ''' they replace the reset defaults. The explicit enables that follow then undo the panels
    ''' ClearForm turned off.
    ''' </summary>
    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        Mode = "Add"
        ' Keeps the selected day but sets the time to the current clock time, by joining the two
        ' strings and converting back. This must happen before ClearForm, which copies
        ' dtpSelectDate into the from/to date and time fields.
        dtpSelectDate.Value = dtpSelectDate.Value.ToShortDateString & " " & Now.ToShortTimeString
        ClearForm()
        ' load default values from template for new timing, adding and in ssending templates
        GetTemplateMovieParameter(intSelectedTerminalID)
        ResizePreviewMovie()

        ' Passes -1 as the upload ID and the terminal ID instead. lsvTasks_SelectedIndexChanged
        ' uses the reverse pattern, an upload ID with terminal -1.
        LoadLastImage(-1, intSelectedTerminalID, dtpSelectDate.Value)
        EnableFields(True)
        btnNew.Enabled = False
        btnDelete.Enabled = False
        mnuDelete.Enabled = False
        ' Locks the task list while editing; btnCancel_Click and a successful save enable it
        ' again.
        panLeft.Enabled = False
        panRight.Enabled = True
        grpRecurrent.Enabled = True
        panImagePreviewFunction.Enabled = True

        btnSaveImage.Visible = True
        ' The save button is shown but stays disabled until btnSelectImage_Click produces a
        ' preview image.
        btnSaveImage.Enabled = False
        btnSaveSequence.Enabled = False
        btnSaveMovie.Enabled = False

        panTiming.Enabled = True
        panImage.Enabled = True
        panSequence.Enabled = True
        panMovie.Enabled = True

        btnCancel.Enabled = True
        btnRefresh.Enabled = False
        mnuRefresh.Enabled = False

    End Sub

    ''' <summary>
    ''' Deletes the selected task in a way that depends on its image type, read from column 6.
    ''' intSelectedUploadID must already be set by lsvTasks_SelectedIndexChanged. Both delete
    ''' controls are disabled first, and only a later selection enables them again.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click, mnuDelete.Click
        Try
            btnDelete.Enabled = False
            mnuDelete.Enabled = False
            If lsvTasks.SelectedItems.Count > 0 Then
                ' Column 6 holds the numeric image type. A non-numeric value makes CInt throw,
                ' which the Catch below reports.
                Select Case CInt(lsvTasks.SelectedItems.Item(0).SubItems(6).Text)
                    ' Sequence entries are removed before the upload record itself. Unlike
                    ' mnuForceDelete_Click, vmManualMultiScreen is not listed here, so it reaches
                    ' Case Else.
                    Case viewMAXDrawing.ImageType.vmMultiScreen, viewMAXDrawing.ImageType.vmPublicMultiScreen
                        DeleteSequence(intSelectedUploadID)
                        DeleteFTPUpload(intSelectedUploadID, True)
                    Case viewMAXDrawing.ImageType.vmMovie
                        DeleteMovie(intSelectedUploadID)
                    Case viewMAXDrawing.ImageType.vmAlias
                        ' deletes only operation
                        DeleteFTPUpload(intSelectedUploadID, False)
                    Case Else
                        ' Every other type removes the upload record with True as the second
                        ' argument, as the sequence case does.
                        DeleteFTPUpload(intSelectedUploadID, True)
                End Select
                ' After a delete, the list is reloaded and the form is reset. panRight stays
                ' disabled until another task is selected.
                FillFTPuploadListView()
                ClearForm()
                panRight.Enabled = False
            Else
                MsgBox("Please Select the Entry to Delete", MsgBoxStyle.Information, "Note")
            End If
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub

    ''' <summary>
    ''' Same dispatch as btnDelete_Click, but it asks for confirmation first and also covers
    ''' vmManualMultiScreen. It does not change any button state, and when nothing is selected it
    ''' returns without a message.
    ''' </summary>
    Private Sub mnuForceDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuForceDelete.Click
        Dim msgResult As MsgBoxResult
        Try
            If lsvTasks.SelectedItems.Count > 0 Then
                msgResult = MsgBox("Do really want to delete this task?", MsgBoxStyle.OkCancel, "Direct Display Access")
                If msgResult = MsgBoxResult.Ok Then
                    ' Cancelling the confirmation leaves the task and the form untouched.
                    Select Case CInt(lsvTasks.SelectedItems.Item(0).SubItems(6).Text)
                        Case viewMAXDrawing.ImageType.vmMultiScreen, viewMAXDrawing.ImageType.vmManualMultiScreen, viewMAXDrawing.ImageType.vmPublicMultiScreen
                            DeleteSequence(intSelectedUploadID)
                            DeleteFTPUpload(intSelectedUploadID, True)
                        Case viewMAXDrawing.ImageType.vmMovie
                            DeleteMovie(intSelectedUploadID)
                        Case viewMAXDrawing.ImageType.vmAlias
                            ' deletes only operation
                            DeleteFTPUpload(intSelectedUploadID, False)
                        Case Else
                            DeleteFTPUpload(intSelectedUploadID, True)
                    End Select
                    FillFTPuploadListView()
                    ClearForm()
                End If
            End If
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub

    ''' <summary>
    ''' Acts on intSelectedUploadID as it stands. It does not check the list selection before
    ''' stopping the movie and reloading.
    ''' </summary>
    Private Sub btnStopMovie_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStopMovie.Click, mnuStopMovie.Click
        StopMovie(intSelectedUploadID)
        FillFTPuploadListView()
        ClearForm()
    End Sub

    ''' <summary>
    ''' Leaves edit or add mode. The task list is unlocked, the right panel is closed, and the list
    ''' is reloaded.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            If Mode.ToUpper = "ADD" Then
                btnNew.Enabled = True
            End If

            panLeft.Enabled = True

            btnDelete.Enabled = False
            mnuDelete.Enabled = False
            btnCancel.Enabled = False
            btnNew.Enabled = False
            panRight.Enabled = False
            ClearForm()
            FillFTPuploadListView()
            ' btnNew ends up enabled only when a display after index 0 is selected, the same rule
            ' cboSelectDisplay_SelectedIndexChanged applies.
            If cboSelectDisplay.SelectedIndex > 0 Then
                btnNew.Enabled = True
            End If
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub

    ''' <summary>
    ''' Resets the form and reloads the task list. ClearForm already turns refresh back on, and the
    ''' last two lines repeat this so both controls end enabled.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click, mnuRefresh.Click
        btnRefresh.Enabled = False
        mnuRefresh.Enabled = False
        panRight.Enabled = False
        ClearForm()
        FillFTPuploadListView()
        mnuRefresh.Enabled = True
        btnRefresh.Enabled = True
    End Sub

    ''' <summary>
    ''' Works on every selected row, which is why lsvTasks_SelectedIndexChanged enables resend for
    ''' multiple selections. The upload ID comes from column 0. The button stays disabled until the
    ''' next selection change.
    ''' </summary>
    Private Sub btnResend_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnResend.Click, mnuResend.Click
        btnResend.Enabled = False
        For Each lsvItem As ListViewItem In lsvTasks.SelectedItems
            ResetInfoBoardCounter(CInt(lsvItem.SubItems(0).Text))
        Next
    End Sub

    ''' <summary>
    ''' Loads an image file and renders it into a frame the size of the display via CalculateImage.
    ''' The source bitmap is disposed afterwards because CalculateImage draws it onto a separate
    ''' bitmap.
    ''' </summary>
    Private Sub btnSelectImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectImage.Click
        Try
            With Me.OpenFileDialog1
                .RestoreDirectory = False
                .FileName = ""
                .Filter = "Image Files (*.jpg;*.png;*.gif;*.bmp)|*.jpg;*.png;*.gif;*.bmp;"
                .FilterIndex = 1
            End With
            ' Show the dialog and get result.
            Dim bitPicture As Bitmap
            If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                bitPicture = CType(Image.FromFile(OpenFileDialog1.FileName), Bitmap)
                picImage.Image = CalculateImage(bitPicture)
                bitPicture.Dispose()
                ' CalculateImage returns Nothing after an error, so save and remove are enabled
                ' only for a real result.
                If picImage.Image IsNot Nothing Then
                    btnSaveImage.Enabled = True
                    btnRemoveImage.Enabled = True
                End If
            End If
            OpenFileDialog1.Dispose()
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub

    ''' <summary>
    ''' Builds a bitmap the exact size of the display (intResHorizontal by intResVertical), fills it
    ''' with nearly opaque black (alpha 224), and draws the picture centred on it. A picture that
    ''' fits is drawn at its own size; a larger one is scaled down keeping its aspect ratio. Any
    ''' exception is reported and Nothing is returned.
    ''' </summary>
    Private Function CalculateImage(ByVal bmpPicture As Bitmap) As Bitmap
        Dim sbrushBlack As New System.Drawing.SolidBrush(Color.FromArgb(224, 0, 0, 0))
        Dim intHeight As Integer
        Dim intWidth As Integer
        Dim intTopPosition As Integer
        Dim intLeftPosition As Integer

        Dim bmpImage As Bitmap
        Try
            ' Both resolution values are non-zero after ClearForm, which falls back to 800 by 600.
            ' A zero size would make the Bitmap constructor throw.
            bmpImage = New Bitmap(intResHorizontal, intResVertical)
            Dim graScreen As Graphics = Graphics.FromImage(bmpImage)
            Dim rectDesktop As Rectangle = New Rectangle(0, 0, intResHorizontal, intResVertical)
            graScreen.FillRectangle(sbrushBlack, rectDesktop)
            graScreen.InterpolationMode = InterpolationMode.HighQualityBicubic
            graScreen.SmoothingMode = SmoothingMode.HighQuality
            graScreen.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit
            graScreen.PixelOffsetMode = Drawing2D.PixelOffsetMode.Default
            ' center image as default when image is smaller than dislay resoultion

            If bmpPicture.Size.Height <= intResVertical And bmpPicture.Size.Width <= intResHorizontal Then
                ' Int floors before CInt, so an odd gap loses half a pixel. Example: a 401x300
                ' picture on 800x600 gets left = Int(399/2) = 199 and top = 150.
                intLeftPosition = CInt(Int((intResHorizontal - bmpPicture.Size.Width) / 2))
                intTopPosition = CInt(Int((intResVertical - bmpPicture.Size.Height) / 2))
                graScreen.DrawImage(bmpPicture, intLeftPosition, intTopPosition, bmpPicture.Size.Width, bmpPicture.Size.Height)
            Else
                ' image is larger than display resolution - the image need to be resized
                With bmpPicture
                    ' The smaller of the two scale factors sets the limiting side. Example:
                    ' 1000x1200 on 800x600 gives 600/1200 = 0.5 against 800/1000 = 0.8, so height
                    ' is 600, width is 500 and left is 150. A 1600x900 picture gives 0.667 against
                    ' 0.5, so width is 800, height is 450 and top is 75.
                    If CDbl(intResVertical / .Height) < (intResHorizontal / .Width) Then
                        intHeight = intResVertical
                        intWidth = CInt((intResVertical / .Height) * .Width)
                    Else
                        intWidth = intResHorizontal
                        intHeight = CInt((intResHorizontal / .Width) * .Height)
                    End If
                End With

                intLeftPosition = CInt(Int((intResHorizontal - intWidth) / 2))
                intTopPosition = CInt(Int((intResVertical - intHeight) / 2))
                graScreen.DrawImage(bmpPicture, intLeftPosition, intTopPosition, intWidth, intHeight)
            End If
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
            bmpImage = Nothing
        End Try
        Return bmpImage
    End Function

    ''' <summary>
    ''' Stores the previewed image as a single-image task. It reads the clock XML from the terminal
    ''' template, works out the start and end times, and renders, rotates and encodes a copy of the
    ''' preview. Then it adds or updates the record according to Mode, runs the event task steps for
    ''' the terminal, and resets the form.
    ''' </summary>
    Private Sub btnSaveImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveImage.Click
        picImage.Visible = False
        btnSaveImage.Visible = False
        btnSaveImage.Enabled = False
        Dim Stream As New IO.MemoryStream
        Dim bytContent As Byte() = Nothing
        Dim bmpPicture As Bitmap = Nothing
        Try
            Dim tmpxml As New xmlParameter
            ClockParameter.GetFromTemplate(intSelectedTerminalID, tmpxml, strDBConnection)
            Dim strXML As String = tmpxml.Create

            ' Set Date Values
            datStartDate = CDate(dtpDateFrom.Text & " " & cdtTimeFrom.Text)
            datEndDate = CDate(dtpDateTo.Text & " " & cdtTimeTo.Text)

            ' An end time that is not after the start drops the end date and event signage.
            ' Example: from 10:00 to 10:00 on the same day saves a task with no end.
            If datEndDate <= datStartDate Then
                chkDateTo.Checked = False
                chkDisableEventSignage.Checked = False
            End If

            If Not chkDateTo.Checked Then
                datEndDate = Nothing
            End If

            ' Skip deletion of task, but save info board content
            picImage.Invalidate()
            ' Works on a copy so that the demo text and rotation do not change the on-screen
            ' preview. A preview of Nothing makes this constructor throw into the Catch.
            bmpPicture = New Bitmap(picImage.Image)
            Dim graBitmap As Graphics = Graphics.FromImage(bmpPicture)
            graBitmap.InterpolationMode = InterpolationMode.HighQualityBicubic
            graBitmap.SmoothingMode = SmoothingMode.HighQuality
            graBitmap.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit

            If Not frmMain.bolLicenseValid Then
                ' Demo text is drawn before rotation, so it turns along with the image. The
                ' rectangle covers the whole image because the copy has the preview's size.
                graBitmap = viewMAXDrawing.WriteDemoText(strModule, strDBConnection, graBitmap, New Rectangle(0, 0, picImage.Image.Width, picImage.Image.Height))
            End If

            ' Manipulate image according do rotation
            Select Case intRotate
                Case 0
                    ' no rotation
                Case 1
                    bmpPicture.RotateFlip(RotateFlipType.Rotate90FlipNone)
                Case 2
                    bmpPicture.RotateFlip(RotateFlipType.Rotate180FlipNone)
                Case 3
                    bmpPicture.RotateFlip(RotateFlipType.Rotate270FlipNone)
            End Select

            ' change bitmap to Image format and save to stream
            ' Modified in 2.3.6275 
            ' Improved quality for pending images (b/w pending images)
            ' Skips unnecessary drawing on the image. The content on the screen is converted to 1bit image and so the original image has already been 1bit image before saving to DB.
            If Not bmpPicture.PixelFormat = Imaging.PixelFormat.Format1bppIndexed Then
                ' Convert 32b images to 8 grey-scale images
                If intProtocol = 3 Or intProtocol = 5 Then
                    bmpPicture = viewMAXDrawing.ConvertToBitmap(bmpPicture, frmMain.intBrightness)
                End If
                bmpPicture.Save(Stream, Imaging.ImageFormat.Png)
                bytContent = Stream.ToArray
            End If
            Stream.Close()
            Stream = Nothing

            ' ToUpper makes the test case-insensitive. "update", set when a task is selected, goes
            ' to the update branch with the selected upload and schedule IDs.
            If Mode.ToUpper = "ADD" Then
                AddSingleImage(bytContent, intSelectedTerminalID, intProtocol, strXML)
            Else
                UpdateSingleImage(bytContent, intSelectedUploadID, intSelectedTerminalScheduleID, intSelectedTerminalID, intProtocol, strXML)
            End If

            EnableFields(False)
            ' After storing, the terminal's event tasks are processed in this order: pause all
            ' tasks, delete end screens, run manual task ending with the licence, quality,
            ' brightness and default times, then refresh the task status. The list is reloaded
            ' only after that.
            viewMAXEvent.EventDBTask.PauseAllTasks(strModule, strDBConnection, intSelectedTerminalID)
            viewMAXEvent.EventDBTask.DeleteEndScreens(strModule, strDBConnection, intSelectedTerminalID)
            viewMAXEvent.EventDBTask.ManualTaskEnding(strModule, strDBConnection, frmMain.bolLicenseValid, intSelectedTerminalID, frmMain.intQuality, frmMain.intBrightness, frmMain.dblDefaultStartTime, frmMain.dblDefaultEndTime)
            viewMAXEvent.EventDBTask.TaskStatus(strModule, strDBConnection, intSelectedTerminalID) ' update Tasks
            FillFTPuploadListView()
            ClearForm()
            panLeft.Enabled = True
            panRight.Enabled = False
            If cboSelectDisplay.SelectedIndex > 0 Then
                btnNew.Enabled = True
            End If
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        Finally
            ' The preview is shown again whether or not the save succeeded.
            picImage.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' Clears the preview; btnSelectImage_Click is the only place that enables save and remove
    ''' again.
    ''' </summary>
    Private Sub btnRemoveImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveImage.Click
        btnRemoveImage.Enabled = False
        btnSaveImage.Enabled = False
        picImage.Image = Nothing
    End Sub

    Private Sub cboSelectDisplay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSelectDisplay.SelectedIndexChanged
        btnDelete.Enabled = False
        mnuDelete.Enabled = False
        ' SelectedIndex -1 means nothing is selected, and the handler does nothing. The selected
        ' entry must be a DisplayItem; its ID becomes both the preselected and the current terminal.
        If cboSelectDisplay.SelectedIndex <> -1 Then
            ' Index 0 keeps New disabled, but its ID still becomes the current terminal and its
            ' list is loaded.
            If cboSelectDisplay.SelectedIndex = 0 Then
                btnNew.Enabled = False
            Else
                btnNew.Enabled = True
            End If
            intPreSelectedTerminalID = CType(cboSelectDisplay.Items(cboSelectDisplay.SelectedIndex), DisplayItem).ID
            intSelectedTerminalID = intPreSelectedTerminalID
            ' ClearForm runs before PopulateForm so that the loaded values are not wiped.
            ' EnableFields(False) keeps the fields read-only until New is pressed or a task is
            ' selected.
            ClearForm()
            PopulateForm()
            EnableFields(False)
            FillFTPuploadListView()
        End If
    End Sub

    ''' <summary>
    ''' Loads the selected task into the right panel. When several rows are selected, only resend is
    ''' offered and the upload ID is set to 0. A single row is read by column: 0 upload ID, 2
    ''' terminal ID, 3 start time, 4 end date and time, 6 image type, 8 status, 10 terminal schedule
    ''' ID, 11 LED colour.
    ''' </summary>
    Private Sub lsvTasks_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lsvTasks.SelectedIndexChanged
        Try
            If Me.lsvTasks.SelectedItems.Count > 0 Then
                If Me.lsvTasks.SelectedItems.Count > 1 Then
                    ClearForm()
                    panRight.Enabled = False
                    btnResend.Enabled = True
                    mnuResend.Enabled = True
                    intSelectedUploadID = 0
                Else
                    ' "update" makes btnSaveImage_Click call UpdateSingleImage. ClearForm runs
                    ' next, which also resets bolOldDateTo before the end date is read.
                    Mode = "update"
                    ClearForm()
                    intSelectedUploadID = CInt(Me.lsvTasks.SelectedItems(0).Text)
                    intSelectedTerminalID = CInt(Me.lsvTasks.SelectedItems(0).SubItems(2).Text)
                    intSelectedTerminalScheduleID = CInt(Me.lsvTasks.SelectedItems(0).SubItems(10).Text)
                    ' Only the time is taken from the row; dtpDateFrom keeps the selected date
                    ' that ClearForm copied in.
                    cdtTimeFrom.Value = Me.lsvTasks.SelectedItems(0).SubItems(3).Text
                    ' An empty column 4 means an open-ended task, so the end date checkbox stays
                    ' cleared.
                    If Me.lsvTasks.SelectedItems(0).SubItems(4).Text <> "" Then
                        bolOldDateTo = True
                        chkDateTo.Checked = True
                        dtpDateTo.Value = CDate(Me.lsvTasks.SelectedItems(0).SubItems(4).Text)
                        cdtTimeTo.Value = CDate(Me.lsvTasks.SelectedItems(0).SubItems(4).Text).ToShortTimeString
                    End If
                    btnDelete.Enabled = True
                    mnuDelete.Enabled = True
                    btnCancel.Enabled = True
                    ' Resend is offered only for the statuses sent, expired and fail.
                    If Me.lsvTasks.SelectedItems(0).SubItems(8).Text = "sent" Or Me.lsvTasks.SelectedItems(0).SubItems(8).Text = "expired" Or Me.lsvTasks.SelectedItems(0).SubItems(8).Text = "fail" Then
                        btnResend.Enabled = True
                        mnuResend.Enabled = True
                    Else
                        btnResend.Enabled = False
                        mnuResend.Enabled = False
                    End If

                    ' A schedule ID of "-1" leaves event signage cleared.
                    If Me.lsvTasks.SelectedItems(0).SubItems(10).Text <> "-1" Then
                        chkDisableEventSignage.Checked = True
                    End If

                    If Me.lsvTasks.SelectedItems(0).SubItems(11).Text <> "0" Then
                        ' The column holds a packed ARGB integer; for example -65536 (0xFFFF0000)
                        ' gives opaque red. "0" keeps the colour ClearForm set.
                        panStatusLEDColor.BackColor = Color.FromArgb(CInt(Me.lsvTasks.SelectedItems(0).SubItems(11).Text))
                    End If

                    ' Manual types open their tab for editing. Default, public, system and alias
                    ' types show a read-only preview with delete disabled. Multi-screen types open
                    ' the sequence tab, and movie types open the movie tab.
                    Select Case CInt(Me.lsvTasks.SelectedItems(0).SubItems(6).Text)
                        Case viewMAXDrawing.ImageType.vmManualScreen
                            intImageType = CInt(Me.lsvTasks.SelectedItems(0).SubItems(6).Text)
                            tabMedia.SelectedIndex = 0
                            panTiming.Enabled = True
                            panImage.Enabled = True
                            panSequence.Enabled = False
                            panMovie.Enabled = False
                            panImagePreviewFunction.Enabled = True
                            mnuDelete.Enabled = True
                            btnDelete.Enabled = True
                            btnSaveImage.Enabled = True
                            btnSaveImage.Visible = True
                            panImage.Enabled = True
                            LoadImage(intSelectedUploadID)
                            PopulateForm()

                        ' panImage is set again at the end of this case, so the preview stays
                        ' usable while timing stays locked.
                        Case viewMAXDrawing.ImageType.vmDefaultScreen, viewMAXDrawing.ImageType.vmScreen, viewMAXDrawing.ImageType.vmPublicScreen, viewMAXDrawing.ImageType.vmManualDefaultScreen, viewMAXDrawing.ImageType.vmPublicDefaultScreen, viewMAXDrawing.ImageType.vmAlias
                            intImageType = CInt(Me.lsvTasks.SelectedItems(0).SubItems(6).Text)
                            tabMedia.SelectedIndex = 0
                            panTiming.Enabled = False
                            panImage.Enabled = False
                            panSequence.Enabled = False
                            panMovie.Enabled = False
                            panImagePreviewFunction.Enabled = True
                            mnuDelete.Enabled = False
                            btnDelete.Enabled = False
                            btnSaveImage.Enabled = False
                            btnSaveImage.Visible = True
                            panImage.Enabled = True
                            LoadImage(intSelectedUploadID)
                            PopulateForm()

                        Case viewMAXDrawing.ImageType.vmManualMultiScreen
                            intImageType = CInt(Me.lsvTasks.SelectedItems(0).SubItems(6).Text)
                            tabMedia.SelectedIndex = 1
                            panTiming.Enabled = True
                            panImage.Enabled = False
                            panSequence.Enabled = True
                            panMovie.Enabled = False
                            mnuDelete.Enabled = True
                            btnDelete.Enabled = True
                            btnSaveSequence.Enabled = True
                            btnSaveSequence.Visible = True
                            panSequence.Enabled = True
                            FillSequenceList(CInt(Me.lsvTasks.SelectedItems(0).Text))
                            PopulateForm()

                        ' Delete stays disabled for these types; mnuForceDelete_Click is not
                        ' disabled here and can still remove them.
                        Case viewMAXDrawing.ImageType.vmPublicMultiScreen, viewMAXDrawing.ImageType.vmMultiScreen
                            intImageType = CInt(Me.lsvTasks.SelectedItems(0).SubItems(6).Text)
                            tabMedia.SelectedIndex = 1
                            panTiming.Enabled = False
                            panImage.Enabled = False
                            panSequence.Enabled = False
                            panMovie.Enabled = False
                            mnuDelete.Enabled = False
                            btnDelete.Enabled = False
                            btnSaveSequence.Enabled = True
                            btnSaveSequence.Visible = True
                            panSequence.Enabled = True
                            FillSequenceList(CInt(Me.lsvTasks.SelectedItems(0).Text))
                            PopulateForm()

                        Case viewMAXDrawing.ImageType.vmMovie
                            intImageType = viewMAXDrawing.ImageType.vmMovie
                            tabMedia.SelectedIndex = 2
                            panImage.Enabled = False
                            panSequence.Enabled = False
                            panMovie.Enabled = True
                            mnuDelete.Enabled = True
                            btnDelete.Enabled = True
                            btnStopMovie.Enabled = True
                            btnStopMovie.Visible = True
                            mnuStopMovie.Enabled = True
                            mnuStopMovie.Visible = True
                            btnSaveMovie.Enabled = True
                            btnSaveMovie.Visible = True
                            panMovie.Enabled = True
                            ' The preview frame is loaded for the task's own start time, using the
                            ' upload ID with terminal -1.
                            LoadLastImage(intSelectedUploadID, -1, GetStartDateTime(intSelectedUploadID))
                            LoadMovie(intSelectedUploadID)
                            PopulateForm()

                        ' The same as vmMovie, but no preview frame is loaded.
                        Case viewMAXDrawing.ImageType.vmMovieSys
                            intImageType = viewMAXDrawing.ImageType.vmMovieSys
                            tabMedia.SelectedIndex = 2
                            panImage.Enabled = False
                            panSequence.Enabled = False
                            panMovie.Enabled = True
                            mnuDelete.Enabled = True
                            btnDelete.Enabled = True
                            btnStopMovie.Enabled = True
                            btnStopMovie.Visible = True
                            mnuStopMovie.Enabled = True
                            mnuStopMovie.Visible = True
                            btnSaveMovie.Enabled = True
                            btnSaveMovie.Visible = True
                            panMovie.Enabled = True
                            LoadMovie(intSelectedUploadID)
                            PopulateForm()

                        ' An unrecognised type is treated as a plain image on the first tab, with
                        ' intImageType set to 0.
                        Case Else
                            intImageType = 0
                            panImage.Enabled = True
                            panSequence.Enabled = False
                            panMovie.Enabled = False
                            mnuDelete.Enabled = True
                            btnDelete.Enabled = True
                            tabMedia.SelectedIndex = 0
                            LoadImage(intSelectedUploadID)
                            PopulateForm()
                    End Select

                    ' Recurrent days are loaded after the type-specific setup, and the fields are
                    ' enabled last.
                    ShowRecurrentDays(intSelectedUploadID)

                    EnableFields(True)
                End If
            Else
                ' With no selection, delete and resend are turned off.
                btnDelete.Enabled = False
                mnuDelete.Enabled = False
                btnResend.Enabled = False
                mnuResend.Enabled = False
            End If
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub

    ''' <summary>
    ''' A new date clears the form and reloads the task list for that date.
    ''' </summary>
    Private Sub dtpSelectDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpSelectDate.ValueChanged
        btnDelete.Enabled = False
        mnuDelete.Enabled = False
        ClearForm()
        EnableFields(False)
        FillFTPuploadListView()
    End Sub

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Puts every right-panel control and the related form state back to its defaults. Almost every
    ''' handler calls it before loading data. It disables panRight, so callers that edit must enable
    ''' it again afterwards.
    ''' </summary>
    Private Sub ClearForm()
        Try
            panRight.Enabled = False
            panImage.Enabled = True
            panSequence.Enabled = True
            panMovie.Enabled = True

            dtpDateFrom.Value = dtpSelectDate.Value
            ' The end defaults to one hour after the selected date and time. Both the date and the
            ' time fields use AddHours, so 23:30 rolls to 00:30 on the next day in both.
            dtpDateTo.Value = dtpSelectDate.Value.AddHours(1)

            cdtTimeFrom.Value = dtpSelectDate.Value
            cdtTimeTo.Value = dtpSelectDate.Value.AddHours(1)

            bolOldDateTo = False
            chkDateTo.Checked = False
            dtpDateTo.Enabled = False
            cdtTimeTo.Enabled = False

            chkDisableEventSignage.Checked = False
            panStatusLEDColor.BackColor = Color.FromArgb(5)

            tabMedia.SelectedTab = tabMedia.TabPages(0)

            ' -1 marks that no task type is loaded; lsvTasks_SelectedIndexChanged sets the real
            ' type.
            intImageType = -1
            btnSaveImage.Visible = False
            btnSaveSequence.Visible = False
            btnSaveMovie.Visible = False

            btnSaveImage.Enabled = False
            btnSaveSequence.Enabled = False
            btnSaveMovie.Enabled = False

            panImagePreviewFunction.Enabled = False
            btnRemoveImage.Enabled = False
            btnSelectImage.Enabled = True

            btnRemoveSequence.Enabled = False
            btnClearSequence.Enabled = False

            btnStopMovie.Enabled = False
            btnStopMovie.Visible = False

            btnCancel.Enabled = False
            btnDelete.Enabled = False
            mnuDelete.Enabled = False
            btnResend.Enabled = False
            mnuResend.Enabled = False
            btnRefresh.Enabled = True
            mnuRefresh.Enabled = True

            ' A zero resolution falls back to 800x600, which CalculateImage and the movie size
            ' labels depend on.
            If intResHorizontal = 0 Then
                intResHorizontal = 800
            End If

            If intResVertical = 0 Then
                intResVertical = 600
            End If

            ' Resets the sequence selection index together with the sequence data and the slide
            ' list.
            intOldSelectedSequenceIndex = 0
            seqSequence.Clear()
            lsvSlideShow.Clear()
            picImage.Image = Nothing
            picSequenceImage.Image = Nothing
            picMovie.Image = Nothing

            txtInterval.Text = "10"
            ' The blending type is reset only if the list has already been filled.
            If cboBlendingTypes.Items.Count > 0 Then
                cboBlendingTypes.SelectedIndex = 0
            End If

            grpRecurrent.Enabled = False
            chkMonday.Checked = False
            chkTuesday.Checked = False
            chkWednesday.Checked = False
            chkThursday.Checked = False
            chkFriday.Checked = False
            chkSaturday.Checked = False
            chkSunday.Checked = False

            panMovie.Enabled = False
            radMovieFullScreen.Checked = True

            txtHTTPMovieURL.Enabled = False
            txtMovieBuffer.Enabled = False

            txtMovieFileName.Text = ""
            txtHTTPMovieURL.Text = ""
            labMoviePositionY.Text = "0"
            labMoviePositionX.Text = "0"
            ' The movie area defaults to full screen: origin 0,0 and the display's full width and
            ' height.
            labMovieWidth.Text = intResHorizontal.ToString
            labMovieHeight.Text = intResVertical.ToString
            txtMovieBuffer.Text = "2048"

            chkStreaming.Checked = False
            chkStreaming.Enabled = False
            chkNetSource.Checked = False
            chkMovieLoop.Checked = True
            chkMovieSound.Checked = False
            ' Clears the stored movie file name, extension, path and hash, so no earlier movie
            ' carries over to the next task.
            strMovieFileName = ""
            strMovieExtension = ""
            strMoviePhysicalPath = ""
            strMD5MovieFileHash = ""
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub

#End Region

End Class
