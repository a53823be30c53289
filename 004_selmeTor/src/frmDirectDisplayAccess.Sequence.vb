' Lets the user build a slideshow of images for a display terminal and save it to the database.
' seqSequence and lsvSlideShow hold the same images in the same order, because add, insert, remove
' and clear always change both together. The list view's selection decides which image is
' previewed and which buttons are enabled. Saving goes through btnSaveSequence_Click, which builds
' the parameter XML and then calls AddMultiImage or UpdateMultiImage depending on Mode. Those
' methods write the NVFTPUpload row, an optional schedule, the NVSequences row and one NVImages
' row per image as rotated JPEG bytes. An empty list on save calls DeleteSequence and
' DeleteFTPUpload instead of writing anything.
Imports System
Imports System.IO
Imports System.Data
Imports System.Drawing.Image
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports System.Drawing.Imaging
Imports System.Enum
Imports System.Drawing.Drawing2D
Imports System.Drawing

Imports talvaTix

Partial Public Class frmDirectDisplayAccess
    Inherits System.Windows.Forms.Form


#Region "Sequence Slideshow"


    ''' <summary>
    ''' Keeps the buttons in step with the list: Clear needs at least one item, and Remove and
    ''' Insert need a selection. Only the first selected index is used. It is stored in
    ''' intOldSelectedSequenceIndex so btnRemoveSequence_Click can reselect the same position after
    ''' a removal.
    ''' </summary>
    Private Sub lsvSlideShow_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lsvSlideShow.SelectedIndexChanged
        Try

            If lsvSlideShow.Items.Count > 0 Then
                btnClearSequence.Enabled = True
            Else
                btnClearSequence.Enabled = False
            End If
            ' When the selection becomes empty, the stored index keeps its last value.
            If lsvSlideShow.SelectedItems.Count > 0 Then
                Call ShowSequenceImage(lsvSlideShow.SelectedIndices(0))
                intOldSelectedSequenceIndex = lsvSlideShow.SelectedIndices(0)
                btnRemoveSequence.Enabled = True
                btnInsertSequence.Enabled = True
            Else
                btnRemoveSequence.Enabled = False
                btnInsertSequence.Enabled = False
            End If

        Catch oExcept As Exception
            Console.WriteLine(oExcept.ToString)
            MsgBox(oExcept.ToString, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub

    ''' <summary>
    ''' Sets the NVFTPUpload row with the given ID back to status 'N' with a zero counter, then
    ''' reloads the upload list.
    ''' </summary>
    Private Sub ResetInfoBoardCounter(ByVal intInfoBoardID As Integer)
        Dim cmdToExecute As SqlCommand = Nothing
        Try
            Using cn As New SqlConnection(strDBConnection)
            cn.Open()
            Dim intRecords As Integer
            Dim strSQL As String
            strSQL = "update "
            strSQL += "NVFTPUpload set "
            strSQL += "status = 'N', "
            strSQL += "Counter = 0 "
            strSQL += "where ID = " & intInfoBoardID
            cmdToExecute = New SqlCommand(strSQL, cn)
            intRecords = cmdToExecute.ExecuteNonQuery()
            cn.Close()
            cmdToExecute.Dispose()
            cn.Dispose()
            End Using
        Catch oExcept As Exception
            Console.WriteLine(oExcept.ToString)
            MsgBox(oExcept.ToString, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "General Error")
        End Try
        ' This call sits outside the Try, so the upload list is refreshed even when the update
        ' failed.
        Call FillFTPuploadListView()
    End Sub

#End Region


#Region "Sequence Editing"


    ''' <summary>
    ''' Appends one image chosen from disk to the end of both seqSequence and lsvSlideShow, so their
    ''' indexes stay aligned.
    ''' </summary>
    Private Sub btnAddSequence_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddSequence.Click
        Try
            Dim itmImage As System.Drawing.Bitmap
            Dim itmSequenceItem As New viewMAXSequence.SequenceItems

            Dim strFileName As String
            Dim strImageName As String
            Dim itmListItem As System.Windows.Forms.ListViewItem

            ' Remove stays disabled until the user selects an item again, which re-enables it
            ' through lsvSlideShow_SelectedIndexChanged.
            btnRemoveSequence.Enabled = False

            With Me.OpenFileDialog1

                .FileName = ""
                .RestoreDirectory = False
                .Filter = "Image Files (*.jpg;*.png;*.gif;*.bmp)|*.jpg;*.png;*.gif;*.bmp;"
                .FilterIndex = 1

            End With

            If Me.OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                strFileName = OpenFileDialog1.FileName
                ' Keeps the text after the last backslash. For "C:\pics\a.jpg" the length is 13
                ' and the last backslash is at 8, so the 5 rightmost characters give "a.jpg". With
                ' no backslash, InStrRev returns 0 and the whole name is kept.
                strImageName = Microsoft.VisualBasic.Right(strFileName, Len(strFileName) - InStrRev(strFileName, "\"))
                itmImage = CType(System.Drawing.Image.FromFile(strFileName), System.Drawing.Bitmap)
                itmSequenceItem.Name = strImageName
                ' The sequence keeps the bitmap returned by CalculateImage, so the image loaded
                ' from the file can be disposed right after; only the name and that bitmap are
                ' used when saving.
                itmSequenceItem.Bitmap = CalculateImage(itmImage)
                itmImage.Dispose()
                Me.seqSequence.Add(itmSequenceItem)

                itmListItem = New ListViewItem
                With itmListItem
                    ' Rotation values 0 and 2 use icon 0, and 1 and 3 use icon 1. Any other value
                    ' leaves ImageIndex at its default.
                    If intRotate = 0 Or intRotate = 2 Then
                        .ImageIndex = 0
                    End If
                    If intRotate = 1 Or intRotate = 3 Then
                        .ImageIndex = 1
                    End If
                    ' SubItems(0) is the item's own text, so the "0" set here is replaced by the
                    ' file name below. The added subitem fills the second column with an empty
                    ' string.
                    .Text = "0"
                    .SubItems.Add("")
                    .SubItems(0).Text = strImageName
                End With
                Me.lsvSlideShow.Items.Add(itmListItem)
                ' The list always holds at least the item just added at this point, so Save ends
                ' up enabled.
                If lsvSlideShow.Items.Count > 0 Then
                    btnSaveSequence.Enabled = True
                Else
                    btnSaveSequence.Enabled = False
                End If
            End If

            Me.OpenFileDialog1.Dispose()

        Catch oExcept As Exception
            Console.WriteLine(oExcept.ToString)
            MsgBox(oExcept.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub

    ''' <summary>
    ''' Works like adding, but places the new image before the selected one. The button is enabled
    ''' only while there is a selection, so SelectedIndices(0) has a value here.
    ''' </summary>
    Private Sub btnInsertSequence_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInsertSequence.Click
        Try
            Dim itmImage As System.Drawing.Bitmap
            Dim itmSequenceItem As New viewMAXSequence.SequenceItems

            Dim strFileName As String
            Dim strImageName As String
            Dim itmListItem As System.Windows.Forms.ListViewItem

            btnRemoveSequence.Enabled = False

            With Me.OpenFileDialog1

                .RestoreDirectory = False
                .FileName = ""
                .Filter = "Image Files (*.jpg;*.png;*.gif;*.bmp)|*.jpg;*.png;*.gif;*.bmp;"
                .FilterIndex = 1

            End With

            If Me.OpenFileDialog1.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                strFileName = OpenFileDialog1.FileName
                strImageName = Microsoft.VisualBasic.Right(strFileName, Len(strFileName) - InStrRev(strFileName, "\"))
                itmImage = CType(System.Drawing.Image.FromFile(strFileName), System.Drawing.Bitmap)
                itmSequenceItem.Name = strImageName
                itmSequenceItem.Bitmap = CalculateImage(itmImage)
                itmImage.Dispose()
                ' Inserting into seqSequence and the list view at the same index keeps both in the
                ' same order. With a selected index of 2, the new image becomes item 2 and the old
                ' item 2 moves to 3.
                Me.seqSequence.Insert(lsvSlideShow.SelectedIndices(0), itmSequenceItem)

                itmListItem = New ListViewItem
                With itmListItem
                    If intRotate = 0 Or intRotate = 2 Then
                        .ImageIndex = 0
                    End If
                    If intRotate = 1 Or intRotate = 3 Then
                        .ImageIndex = 1
                    End If
                    .Text = "0"
                    .SubItems.Add("")
                    .SubItems(0).Text = strImageName
                End With
                ' The index is read before the list view changes, so it still equals the index
                ' used for seqSequence above.
                Me.lsvSlideShow.Items.Insert(lsvSlideShow.SelectedIndices(0), itmListItem)
                ' Switching Alignment away and back makes the list view lay out its icons again,
                ' so the inserted item shows in its new position.
                Me.lsvSlideShow.Alignment = System.Windows.Forms.ListViewAlignment.Default
                Me.lsvSlideShow.Alignment = System.Windows.Forms.ListViewAlignment.Top
                If lsvSlideShow.Items.Count > 0 Then
                    btnSaveSequence.Enabled = True
                Else
                    btnSaveSequence.Enabled = False
                End If
            End If
            Me.OpenFileDialog1.Dispose()

        Catch oExcept As Exception
            Console.WriteLine(oExcept.ToString)
            MsgBox(oExcept.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub

    ''' <summary>
    ''' Removes the selected image from both collections. It then selects the item now at the same
    ''' position, or the last item when the removed one was at the end.
    ''' </summary>
    Private Sub btnRemoveSequence_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveSequence.Click
        Try
            btnRemoveSequence.Enabled = False

            Me.seqSequence.Remove(lsvSlideShow.SelectedIndices(0))
            ' The selected item is removed, so the list loses the same entry
            ' that was removed from seqSequence by SelectedIndices(0).
            Me.lsvSlideShow.SelectedItems(0).Remove()

            If Me.lsvSlideShow.Items.Count > 0 Then

                ' intOldSelectedSequenceIndex is the removed item's index, and the following item
                ' has shifted into it. With three items and index 2 removed, Count becomes 2, so 2
                ' < 2 fails and item 1 is selected.
                If intOldSelectedSequenceIndex < lsvSlideShow.Items.Count Then
                    Me.lsvSlideShow.Items(intOldSelectedSequenceIndex).Selected = True
                    Me.lsvSlideShow.Items(intOldSelectedSequenceIndex).Focused = True
                Else
                    Me.lsvSlideShow.Items(Me.lsvSlideShow.Items.Count - 1).Selected = True
                    Me.lsvSlideShow.Items(Me.lsvSlideShow.Items.Count - 1).Focused = True
                End If
                ' Gives the list focus so the restored selection is visible and keyboard input
                ' goes to it.
                Me.lsvSlideShow.Select()

            Else

                ' With the list empty, there is no image to preview and nothing left to remove or
                ' clear.
                btnClearSequence.Enabled = False
                btnRemoveSequence.Enabled = False
                Me.picSequenceImage.Image = Nothing

            End If


        Catch oExcept As Exception
            Console.WriteLine(oExcept.ToString)
            MsgBox(oExcept.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "General Error")
        End Try

    End Sub

    ''' <summary>
    ''' Empties both collections together and blanks the preview. Save keeps its state, so saving an
    ''' empty list takes the delete path in btnSaveSequence_Click.
    ''' </summary>
    Private Sub btnClearSequence_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearSequence.Click
        btnClearSequence.Enabled = False
        btnRemoveSequence.Enabled = False
        btnInsertSequence.Enabled = False
        Me.picSequenceImage.Image = Nothing
        Me.lsvSlideShow.Clear()
        Me.seqSequence.Clear()
    End Sub

    ''' <summary>
    ''' Saves the sequence for intSelectedTerminalID, or removes the upload when the list is empty.
    ''' The wait cursor is reset on every exit: the early exits restore it directly, and the Finally
    ''' covers the rest.
    ''' </summary>
    Private Sub btnSaveSequence_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveSequence.Click

        Me.Cursor = Cursors.WaitCursor

        ' An empty list passes intSelectedUploadID to DeleteSequence and DeleteFTPUpload. The form
        ' is then reset and the right panel disabled instead of saving.
        If lsvSlideShow.Items.Count = 0 Then
            Call DeleteSequence(Me.intSelectedUploadID)
            Call DeleteFTPUpload(Me.intSelectedUploadID, True)

            Call FillFTPuploadListView()
            Call ClearForm()
            Me.panRight.Enabled = False

            Me.Cursor = Cursors.Default
            Exit Sub
        Else
            ' IsValidForm is checked only when there is something to save. If it fails, nothing is
            ' written and the button stays usable.
            If Not IsValidForm() Then
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
        End If

        ' Hiding the button stops a second save while this one runs. It is shown again only if the
        ' save throws.
        btnSaveSequence.Enabled = False
        btnSaveSequence.Visible = False

        Try
            Dim strParameterXML As String
            Dim oParameterXML As New xmlParameter

            ' Starts from the terminal's template parameters, then overrides the blending type and
            ' blending time. CType throws on a non-numeric interval, which lands in the Catch and
            ' brings the button back.
            Call talvaTix.ClockParameter.GetFromTemplate(Me.intSelectedTerminalID, oParameterXML, strDBConnection)

            oParameterXML.Blending_Type = Me.intBlendingTypeID
            oParameterXML.Blending_Time = CType(Me.txtInterval.Text, Integer)

            strParameterXML = oParameterXML.Create

            ' Start and end are built from each date control's text plus its time control's text,
            ' so the two must combine into something CDate can parse.
            datStartDate = CDate(dtpDateFrom.Text & " " & cdtTimeFrom.Text)
            datEndDate = CDate(dtpDateTo.Text & " " & cdtTimeTo.Text)

            ' An end that is not after the start is dropped. Unchecking chkDateTo makes the save
            ' open-ended, and unchecking chkDisableEventSignage means no schedule is requested.
            If datEndDate <= datStartDate Then
                chkDateTo.Checked = False
                chkDisableEventSignage.Checked = False
            End If

            If Not chkDateTo.Checked Then
                ' Nothing here is DateTime.MinValue. AddMultiImage and UpdateMultiImage test for
                ' it and write DBNull to DateTime_To.
                datEndDate = Nothing
            End If

            ' Mode is compared case-insensitively. Any value other than "ADD" updates the existing
            ' upload, passing its upload and schedule IDs.
            If Me.Mode.ToUpper = "ADD" Then
                Call AddMultiImage(intSelectedTerminalID, strParameterXML)
            Else
                Call UpdateMultiImage(intSelectedTerminalID, intSelectedUploadID, intSelectedTerminalScheduleID, strParameterXML)
            End If

            ' These library calls run only after AddMultiImage or UpdateMultiImage has returned.
            ' They run in this order, each for the selected terminal.
            Call EnableFields(False)
            Call talvaTix.viewMAXEvent.EventDBTask.PauseAllTasks(Me.strModule, Me.strDBConnection, Me.intSelectedTerminalID)
            Call talvaTix.viewMAXEvent.EventDBTask.DeleteEndScreens(Me.strModule, Me.strDBConnection, Me.intSelectedTerminalID)
            Call talvaTix.viewMAXEvent.EventDBTask.ManualTaskEnding(Me.strModule, Me.strDBConnection, frmMain.bolLicenseValid, Me.intSelectedTerminalID, frmMain.intQuality, frmMain.intBrightness, frmMain.dblDefaultStartTime, frmMain.dblDefaultEndTime)
            Call talvaTix.viewMAXEvent.EventDBTask.TaskStatus(Me.strModule, Me.strDBConnection, Me.intSelectedTerminalID)

            Call ClearForm()
            Call FillFTPuploadListView()

            panLeft.Enabled = True
            panRight.Enabled = False
            ' New is enabled only when a display other than the first combo entry is selected.
            If Me.cboSelectDisplay.SelectedIndex > 0 Then btnNew.Enabled = True
        Catch oExcept As Exception
            Console.WriteLine(oExcept.ToString)
            MsgBox(oExcept.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "General Error")
            btnSaveSequence.Visible = True
            btnSaveSequence.Enabled = True
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Writes a new NVSequences row, an optional schedule, the NVFTPUpload row pointing at both,
    ''' and one NVImages row per image. Errors are rethrown, so btnSaveSequence reports them
    ''' and skips the task calls after a failed insert.
    ''' </summary>
    Private Sub AddMultiImage(ByVal intTerminalID As Integer, ByVal strParameterXML As String)

        Try
            Dim intScheduleID As Integer
            Dim intNewImageID As Integer
            Dim intNewUploadID As Integer
            Dim intSlideshowSequenceID As Integer
            Dim i As Integer

            ' Runs before strRecurrentDays is written into the upload row below.
            Call CheckRecurrentDay()

            ' The name embeds the terminal ID, e.g. "ID:7 - Sequence Manual Entry" for terminal 7.
            ' CreateSequence shows its own message and returns -1 on failure, so the user sees
            ' that message and then this exception's.
            intSlideshowSequenceID = CreateSequence("ID:" & intTerminalID & " - Sequence Manual Entry", intTerminalID)
            If intSlideshowSequenceID = -1 Then
                Throw New Exception("The sequence could not be created.")
            End If

            ' With the box checked, DisableEventSignage is called with -1 as its first argument,
            ' and its result is stored as the upload's schedule ID. Otherwise -1 is stored.
            If Me.chkDisableEventSignage.Checked Then
                intScheduleID = DisableEventSignage(-1, intTerminalID, Me.datStartDate, Me.datEndDate)
            Else
                intScheduleID = -1
            End If

            Dim strSQL As String
            Dim cn As New SqlConnection(Me.strDBConnection)
            Try
                cn.Open()
                strSQL = "insert "
                strSQL += "NVFTPUpload ("
                strSQL += "DateTime_From, DateTime_To, NVTerminalID, NVTerminalScheduleID, Type, "
                strSQL += "NVSequenceID, Status, ParameterXML, "
                strSQL += "Note, Counter, RecurrentDay) "
                strSQL += "values ("
                strSQL += "@DateTime_From, @DateTime_To, @NVTerminalID, @NVTerminalScheduleID, @Type, "
                strSQL += "@NVSequenceID, @Status, @ParameterXML, "
                strSQL += "@Note, @Counter, @RecurrentDay); "
                ' The second statement returns the identity of the row just inserted, which
                ' ExecuteScalar hands back as the new upload ID.
                strSQL += "select ID from NVFTPUpload where ID = @@IDENTITY "
                Using cmdToExecute As New SqlCommand(strSQL, cn)
                    With cmdToExecute
                        .Parameters.Add(New SqlParameter("@DateTime_From", SqlDbType.DateTime, 8)).Value = Me.datStartDate
                        ' datEndDate is Nothing when the save is open-ended, which maps to a NULL
                        ' DateTime_To.
                        If Me.datEndDate <> Nothing Then
                            .Parameters.Add(New SqlParameter("@DateTime_To", SqlDbType.DateTime, 8)).Value = Me.datEndDate
                        Else
                            .Parameters.Add(New SqlParameter("@DateTime_To", SqlDbType.DateTime, 8)).Value = System.DBNull.Value
                        End If
                        .Parameters.Add(New SqlParameter("@NVTerminalID", SqlDbType.Int)).Value = intTerminalID
                        .Parameters.Add(New SqlParameter("@NVTerminalScheduleID", SqlDbType.Int)).Value = intScheduleID
                        .Parameters.Add(New SqlParameter("@Type", SqlDbType.Int)).Value = viewMAXDrawing.ImageType.Slideshow
                        .Parameters.Add(New SqlParameter("@Status", SqlDbType.Char)).Value = "N"
                        ' For terminal 7 with 3 images, the note reads "ID:7 - Sequence (3) Manual
                        ' Entry".
                        .Parameters.Add(New SqlParameter("@Note", SqlDbType.NVarChar)).Value = "ID:" & intTerminalID & " - Sequence (" & Me.lsvSlideShow.Items.Count & ") Manual Entry"
                        .Parameters.Add(New SqlParameter("@Counter", SqlDbType.Int)).Value = 0
                        .Parameters.Add(New SqlParameter("@NVSequenceID", SqlDbType.Int)).Value = intSlideshowSequenceID
                        .Parameters.Add(New SqlParameter("@ParameterXML", SqlDbType.VarChar)).Value = strParameterXML
                        .Parameters.Add(New SqlParameter("@RecurrentDay", SqlDbType.VarChar)).Value = Me.strRecurrentDays

                        'Insert New Record with default Values in the Database
                        intNewUploadID = CType(cmdToExecute.ExecuteScalar(), Integer)
                    End With
                End Using


                'add each sequence image
                For i = 0 To Me.seqSequence.Count - 1

                    ' Each image gets a fresh stream, and its bytes are copied out with ToArray
                    ' before the stream is closed.
                    Dim objMemoryStream As New System.IO.MemoryStream
                    Dim arrImage As Byte()

                    With picSequenceTemp
                        .Image = Me.seqSequence.Item(i).Bitmap
                        ' Rotates clockwise by quarter turns: 1 is 90°, 2 is 180° and 3 is 270°. A
                        ' value of 0, or any other value, saves the bitmap unrotated.
                        Select Case intRotate
                            Case 0
                                'do nothing
                            Case 1
                                .Image.RotateFlip(RotateFlipType.Rotate90FlipNone)
                            Case 2
                                .Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
                            Case 3
                                .Image.RotateFlip(RotateFlipType.Rotate270FlipNone)
                        End Select

                        ' Every image is stored as JPEG, whatever the format of the original file.
                        .Image.Save(objMemoryStream, System.Drawing.Imaging.ImageFormat.Jpeg)

                    End With

                    arrImage = objMemoryStream.ToArray
                    objMemoryStream.Close()

                    strSQL = "insert "
                    strSQL += "into NVImages "
                    strSQL += "(NVTerminalID, NVSequenceID, Type, Image, Name, SequenceOrder) "
                    strSQL += "values "
                    strSQL += "(@NVTerminalID, @NVSequenceID, @Type, @Image, @Name, @SequenceOrder); "
                    strSQL += "select ID from NVImages where ID = @@IDENTITY "
                    Using cmdToExecute As New SqlCommand(strSQL, cn)
                        With cmdToExecute
                            .Parameters.Add(New SqlParameter("@NVTerminalID", SqlDbType.BigInt)).Value = intTerminalID
                            .Parameters.Add(New SqlParameter("@NVSequenceID", SqlDbType.BigInt)).Value = intSlideshowSequenceID
                            .Parameters.Add(New SqlParameter("@Type", SqlDbType.Int)).Value = viewMAXDrawing.ImageType.Slideshow
                            .Parameters.Add(New SqlParameter("@Image", SqlDbType.Image)).Value = arrImage
                            .Parameters.Add(New SqlParameter("@Name", SqlDbType.NVarChar)).Value = Me.seqSequence.Item(i).Name
                            ' SequenceOrder is the position in seqSequence, starting at 0, so the
                            ' stored order matches the order the user arranged in the list.
                            .Parameters.Add(New SqlParameter("@SequenceOrder", SqlDbType.BigInt)).Value = i
                            'Insert Image in the Database
                            intNewImageID = CType(cmdToExecute.ExecuteScalar(), Integer)
                        End With
                    End Using

                    objMemoryStream = Nothing
                    arrImage = Nothing

                Next 'loop all slideshow images
            Finally
                ' The connection is disposed even when an insert throws, before the outer Catch
                ' logs the error and rethrows it.
                cn.Dispose()
            End Try

        Catch oExcept As Exception
            Console.WriteLine(oExcept.ToString)
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Inserts one NVSequences row for the terminal with the current image count, blending type and
    ''' interval, and returns its new ID. Any error, including a non-numeric interval, is shown
    ''' here, and the function then returns -1.
    ''' </summary>
    Private Function CreateSequence(ByVal strSequenceName As String, ByVal intTerminalID As Integer) As Integer
        Dim intNewSequenceID As Integer = -1
        Try

            Dim strSQL As String
            Using cn As New SqlConnection(Me.strDBConnection)
                cn.Open()

                strSQL = "insert "
                strSQL += "into NVSequences "
                strSQL += "(NVTerminalID, Type, Name, ImageCount, BlendingType, Interval) "
                strSQL += "values "
                strSQL += "(@NVTerminalID, @Type, @Name, @ImageCount, @BlendingType, @Interval); "
                strSQL += "select ID from NVSequences where ID = @@IDENTITY "
                Using cmdToExecute As New SqlCommand(strSQL, cn)
                    With cmdToExecute
                        .Parameters.Add(New SqlParameter("@NVTerminalID", SqlDbType.BigInt)).Value = intTerminalID
                        .Parameters.Add(New SqlParameter("@Type", SqlDbType.Int)).Value = viewMAXDrawing.ImageType.Slideshow
                        .Parameters.Add(New SqlParameter("@Name", SqlDbType.NVarChar)).Value = strSequenceName
                        ' ImageCount is the list view's count, which matches seqSequence because
                        ' both always change together.
                        .Parameters.Add(New SqlParameter("@ImageCount", SqlDbType.Int)).Value = Me.lsvSlideShow.Items.Count
                        .Parameters.Add(New SqlParameter("@BlendingType", SqlDbType.Int)).Value = Me.intBlendingTypeID
                        .Parameters.Add(New SqlParameter("@Interval", SqlDbType.Int)).Value = CType(Me.txtInterval.Text, Integer)
                        'Insert New Record with default Values in the Database
                        intNewSequenceID = CType(cmdToExecute.ExecuteScalar(), Integer)
                    End With
                End Using
            End Using

        Catch oExcept As Exception
            Console.WriteLine(oExcept.ToString)
            MsgBox(oExcept.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "General Error")
        End Try

        Return intNewSequenceID

    End Function

    ''' <summary>
    ''' Rewrites an existing upload: updates the NVFTPUpload row, gets its sequence, deletes its
    ''' images and inserts the current ones in list order. Errors are caught and shown here rather
    ''' than rethrown, so btnSaveSequence_Click carries on with its task calls after a failed
    ''' update.
    ''' </summary>
    Private Sub UpdateMultiImage(ByVal intTerminalID As Integer, ByVal intUploadID As Integer, ByVal intScheduleID As Integer, ByVal strParameterXML As String)

        Dim intSequenceID As Integer = -1
        Try

            Dim i As Integer
            Dim intNewImageID As Integer
            Dim intNewSlideShowSequenceID As Integer

            Call CheckRecurrentDay()

            If Me.chkDisableEventSignage.Checked Then
                ' A new schedule (-1) is requested when an end date is now checked that was off
                ' before (bolOldDateTo False). Otherwise the existing schedule ID is passed along.
                ' With signage unchecked, -1 is stored.
                If Me.chkDateTo.Checked And Not Me.bolOldDateTo Then
                    intScheduleID = DisableEventSignage(-1, intTerminalID, Me.datStartDate, Me.datEndDate)
                Else
                    intScheduleID = DisableEventSignage(intScheduleID, intTerminalID, Me.datStartDate, Me.datEndDate)
                End If
            Else
                intScheduleID = -1
            End If

            Dim strSQL As String
            Using cn As New SqlConnection(Me.strDBConnection)
                cn.Open()
                strSQL = "update "
                strSQL += "NVFTPUpload set "
                strSQL += "DateTime_From = @DateTime_From, "
                strSQL += "DateTime_To = @DateTime_To, "
                strSQL += "Note = @Note, "
                strSQL += "Status = @Status, "
                strSQL += "Counter = @Counter, "
                strSQL += "ParameterXML = @ParameterXML, "
                strSQL += "RecurrentDay = @RecurrentDay, "
                strSQL += "NVTerminalScheduleID = @NVTerminalScheduleID "
                ' Only the row with intUploadID is updated; its sequence ID and type are left as
                ' they are.
                strSQL += "where ID = " & intUploadID
                Using cmdToExecute As New SqlCommand(strSQL, cn)
                    With cmdToExecute
                        .Parameters.Add(New SqlParameter("@DateTime_From", SqlDbType.DateTime, 8)).Value = Me.datStartDate
                        If Me.datEndDate <> Nothing Then
                            .Parameters.Add(New SqlParameter("@DateTime_To", SqlDbType.DateTime, 8)).Value = Me.datEndDate
                        Else
                            .Parameters.Add(New SqlParameter("@DateTime_To", SqlDbType.DateTime, 8)).Value = System.DBNull.Value
                        End If
                        .Parameters.Add(New SqlParameter("@Note", SqlDbType.NVarChar)).Value = "ID:" & intTerminalID & " - Sequence (" & Me.lsvSlideShow.Items.Count & ") Manual Entry"
                        .Parameters.Add(New SqlParameter("@Status", SqlDbType.Char)).Value = "N "
                        .Parameters.Add(New SqlParameter("@Counter", SqlDbType.Int)).Value = 0
                        .Parameters.Add(New SqlParameter("@ParameterXML", SqlDbType.VarChar)).Value = strParameterXML
                        .Parameters.Add(New SqlParameter("@RecurrentDay", SqlDbType.VarChar)).Value = Me.strRecurrentDays
                        .Parameters.Add(New SqlParameter("@NVTerminalScheduleID", SqlDbType.Int)).Value = intScheduleID
                        'Update the Record
                        .ExecuteScalar()
                    End With
                End Using

                'get parent sequence from upload
                intSequenceID = UpdateSequence(intUploadID)

                'delete existing images in image parent Sequence
                DeleteMultiImage(intUploadID)

                'add each sequence image
                For i = 0 To Me.seqSequence.Count - 1

                    ' Images are reinserted from seqSequence in its current order, replacing those
                    ' removed by DeleteMultiImage. They are linked to the sequence ID returned by
                    ' UpdateSequence, which must run first.
                    Dim objMemoryStream As New System.IO.MemoryStream
                    Dim arrImage As Byte()

                    With picSequenceTemp
                        .Image = Me.seqSequence(i).Bitmap
                        ' Uses the same quarter-turn rotation as AddMultiImage, so added and
                        ' updated sequences are stored the same way.
                        Select Case intRotate
                            Case 0
                                'do nothing
                            Case 1
                                .Image.RotateFlip(RotateFlipType.Rotate90FlipNone)
                            Case 2
                                .Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
                            Case 3
                                .Image.RotateFlip(RotateFlipType.Rotate270FlipNone)
                        End Select
                        .Image.Save(objMemoryStream, System.Drawing.Imaging.ImageFormat.Jpeg)

                    End With

                    arrImage = objMemoryStream.ToArray
                    objMemoryStream.Close()

                    strSQL = "insert "
                    strSQL += "into NVImages "
                    strSQL += "(NVTerminalID, NVSequenceID, Type, Image, Name, SequenceOrder) "
                    strSQL += "values "
                    strSQL += "(@NVTerminalID, @NVSequenceID, @Type, @Image, @Name, @SequenceOrder); "
                    strSQL += "select ID from NVImages where ID = @@IDENTITY "
                    Using cmdToExecute As New SqlCommand(strSQL, cn)
                        With cmdToExecute
                            .Parameters.Add(New SqlParameter("@NVTerminalID", SqlDbType.BigInt)).Value = intTerminalID
                            .Parameters.Add(New SqlParameter("@NVSequenceID", SqlDbType.BigInt)).Value = intSequenceID
                            ' Type comes from intImageType here, whereas AddMultiImage writes
                            ' ImageType.Slideshow.
                            .Parameters.Add(New SqlParameter("@Type", SqlDbType.Int)).Value = intImageType
                            .Parameters.Add(New SqlParameter("@Image", SqlDbType.Image)).Value = arrImage
                            .Parameters.Add(New SqlParameter("@Name", SqlDbType.NVarChar)).Value = Me.seqSequence.Item(i).Name
                            ' The position in seqSequence becomes the stored order, starting at 0,
                            ' as in AddMultiImage.
                            .Parameters.Add(New SqlParameter("@SequenceOrder", SqlDbType.BigInt)).Value = i
                            'Insert Image in the Database
                            intNewImageID = CType(cmdToExecute.ExecuteScalar(), Integer)
                        End With
                    End Using

                    objMemoryStream = Nothing
                    arrImage = Nothing

                Next 'loop
            End Using

        Catch oExcept As Exception
            Console.WriteLine(oExcept.ToString)
            MsgBox(oExcept.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "General Error")
        End Try

    End Sub

#End Region

End Class
