' Handles the slide-sequence part of the direct display access form: saving sequence settings,
' computing recurring dates, loading slides, and keeping related controls consistent.
' UpdateSequence writes the slide count, blending type and interval to the sequence linked to an
' upload and returns that sequence's ID. It reads txtInterval with CInt, so IsValidForm should run
' first to make that text a number from 1 to 99. The cboBlendingTypes handler supplies the
' blending ID it saves. CheckRecurrentDay turns the checked weekday boxes into a comma list and
' moves the start and end dates to the next matching day; the remaining handlers fill seqSequence
' and the list view, and switch streaming, network source and movie size settings.
Imports selmeTor.belvaRaCollections
Imports selmeTor.viewMAXSequence
Imports selmeTorTasks.selmeTorTasks
Imports System.Xml.Serialization
Imports System.IO
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid

Partial Public Class frmDirectDisplayAccess
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Maps the four rotate-without-flip settings to the integers -1 through 2.
    ''' </summary>
    Private Enum MovieRotate
        vmRotate0FlipNone = -1
        vmRotate180FlipNone = 0
        vmRotate90FlipNone = 1
        vmRotate270FlipNone = 2
    End Enum

    'Sequence Data list

    'Update the sequence of an upload, return the SequenceID
    Private Function UpdateSequence(ByVal intUploadID As Integer) As Integer
        ' Stays -1 when any step throws, including CInt on a non-numeric interval or on a null
        ' NVSequenceID.
        Dim intSequenceID As Integer = -1

        'Get a connection to the database
        Dim strSQL As String
        Try
            Using sqlConn As New SqlConnection(strDBConnection)
                sqlConn.Open()

                'SQL Statement to update the Item and return its SequenceID
                strSQL = "update t1 "
                strSQL += "set "
                strSQL += "t1.ImageCount = @ImageCount, "
                strSQL += "t1.BlendingType = @BlendingType, "
                strSQL += "t1.Interval = @Interval "
                strSQL += "from NVSequences as t1 "
                strSQL += "inner join NVFTPUpload as t2 "
                strSQL += "on t1.ID = t2.NVSequenceID "
                strSQL += "where t2.ID = @UploadID; "

                ' Two statements run in one batch. The update yields no result set, so
                ' ExecuteScalar takes the first column of the first row of this select.
                strSQL += "select NVSequenceID from NVFTPUpload where ID = @UploadID "

                Using cmdSQL As SqlCommand = New SqlCommand(strSQL, sqlConn)
                    With cmdSQL
                        ' ImageCount is the number of slides currently in the list view.
                        .Parameters.Add(New SqlParameter("@ImageCount", SqlDbType.Int)).Value = lsvSlideShow.Items.Count
                        .Parameters.Add(New SqlParameter("@BlendingType", SqlDbType.Int)).Value = intBlendingTypeID
                        .Parameters.Add(New SqlParameter("@Interval", SqlDbType.Int)).Value = CInt(txtInterval.Text)
                        .Parameters.Add(New SqlParameter("@UploadID", SqlDbType.Int)).Value = intUploadID
                    End With
                    ' ExecuteScalar returns Nothing when no upload has this ID, and CInt(Nothing)
                    ' gives 0, so a missing upload returns 0 rather than -1.
                    intSequenceID = CInt(cmdSQL.ExecuteScalar())
                End Using
            End Using

        Catch exp As Exception
            System.Console.WriteLine(exp.ToString())
            MsgBox(exp.Message, MsgBoxStyle.Critical, "General Error")
        End Try

        Return intSequenceID
    End Function

    'Checks if everything is ok to leave the form
    Private Function IsValidForm() As Boolean
        ' Only a non-numeric interval fails. Out-of-range values are clamped in the text box and
        ' still pass: "0" becomes "1" and "150" becomes "99".
        If Not IsNumeric(txtInterval.Text) Then
            MsgBox("Please enter a number > 0 for 'Interval'", MsgBoxStyle.Exclamation, Me.Text)
            Return False
        End If
        If CInt(txtInterval.Text) < 1 Then
            txtInterval.Text = "1"
        End If
        If CInt(txtInterval.Text) > 99 Then
            txtInterval.Text = "99"
        End If

        Return True
    End Function

    'Stores the recurrent days and calculates the start and end date
    Public Sub CheckRecurrentDay()
        Dim chk As CheckBox
        Dim i As Integer
        Dim intDay As Integer
        Dim intEarliest As Integer = 0
        Dim arrListRecurrentDays As New ArrayList

        Try
            'Create a List of all selected Dats of the week
            For i = 0 To Me.grpRecurrent.Controls.Count - 1 Step 1
                ' Only controls whose runtime type is exactly CheckBox count. A checked box
                ' contributes its Tag, which is later compared with Now.DayOfWeek, where Sunday is
                ' 0.
                If Me.grpRecurrent.Controls.Item(i).GetType.ToString = "System.Windows.Forms.CheckBox" Then
                    chk = CType(Me.grpRecurrent.Controls.Item(i), CheckBox)
                    If chk.Checked Then
                        arrListRecurrentDays.Add(chk.Tag)
                    End If
                    chk = Nothing
                End If
            Next

            'Sort the according days
            arrListRecurrentDays.Sort()
            If arrListRecurrentDays.Count > 0 Then
                ' With nothing checked, intEarliest stays 0 and the dates below are left
                ' unchanged.
                intEarliest = CInt(arrListRecurrentDays.Item(0))
            End If

            'Find the first day of the week to show
            strRecurrentDays = ""
            For Each intDay In arrListRecurrentDays
                ' Picks the first checked day on or after today, else keeps the smallest. On
                ' Wednesday (3) with days 1 and 5: 1 fails the test, 5 passes, so intEarliest
                ' becomes 5. Once replaced it is no longer below today, so later days cannot
                ' replace it.
                If (intEarliest < Now.DayOfWeek) And (intDay >= Now.DayOfWeek) Then
                    intEarliest = intDay
                End If
                ' Days 1 and 5 build "1,5,", and the trailing comma is trimmed below.
                strRecurrentDays += intDay.ToString & ","
            Next

            Me.strRecurrentDays = strRecurrentDays.TrimEnd(CChar(","))

            'Calculate the start and end date
            If strRecurrentDays <> "" Then
                ' Keeps each stored time of day but moves it onto today's date by rebuilding the
                ' value from text.
                datStartDate = CDate(Now.Date & " " & TimeValue(datStartDate.ToString))
                datEndDate = CDate(Now.Date & " " & TimeValue(datEndDate.ToString))

                ' On Wednesday, days 1 and 5 add 5-3 = 2 days. With only day 1 checked, the shift
                ' is 1-3+7 = 5 days, landing on next Monday.
                If intEarliest >= Now.DayOfWeek Then
                    datStartDate = datStartDate.AddDays(intEarliest - CInt(Now.DayOfWeek))
                    datEndDate = datEndDate.AddDays(intEarliest - CInt(Now.DayOfWeek))
                Else
                    datStartDate = datStartDate.AddDays(intEarliest - CInt(Now.DayOfWeek) + 7)
                    datEndDate = datEndDate.AddDays(intEarliest - CInt(Now.DayOfWeek) + 7)
                End If
            End If

            'Set the End Date to nothing if there is no end date 
            If Not chkDateTo.Checked Then
                ' Runs whether or not any day was checked, so an unticked end date always clears
                ' datEndDate.
                datEndDate = Nothing
            End If

            'Exceptinon handling
        Catch exp As Exception
            System.Console.WriteLine(exp.ToString())
            MsgBox(exp.Message, MsgBoxStyle.Critical, "General Error")
        End Try

    End Sub


    Private Sub cboBlendingTypes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboBlendingTypes.SelectedIndexChanged
        ' SelectedIndex is -1 when the selection is cleared, and the previous blending ID is then
        ' kept. Items are DisplayItem objects, and their ID is what UpdateSequence saves.
        If cboBlendingTypes.SelectedIndex = -1 Then Exit Sub
        intBlendingTypeID = CType(cboBlendingTypes.Items(cboBlendingTypes.SelectedIndex), DisplayItem).ID
    End Sub

    Private Sub cboSelectDisplay_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSelectDisplay.Click
        ' The first entry disables btnNew and any other entry enables it, using the index at click
        ' time.
        If cboSelectDisplay.SelectedIndex = 0 Then
            btnNew.Enabled = False
        Else
            btnNew.Enabled = True
        End If
    End Sub

    Private Sub picSequenceImage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picSequenceImage.Click
        Try
            Dim frmIn As New Preview
            ' The preview is given the same Image object, not a copy.
            frmIn.picPreview.Image = Me.picSequenceImage.Image
            frmIn.ShowDialog()
            frmIn.Dispose()
        Catch exp As Exception
            MsgBox(exp.Message, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub


    Private Sub btnLoadSlides_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadSlides.Click
        Try
            Me.btnRemoveSequence.Enabled = False
            With OpenFileDialog1
                .FileName = ""
                .RestoreDirectory = False
                .Filter = "Image Files (*.jpg;*.png;*.gif;*.bmp)|*.jpg;*.png;*.gif;*.bmp;"
                .FilterIndex = 1
            End With
            If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Me.Cursor = Cursors.WaitCursor
                Dim strFullPath As String
                Dim strSlideShowPath As String
                Dim strSlideShowPrefix As String
                Dim strSlideShowName As String
                strFullPath = OpenFileDialog1.FileName
                ' "C:\shows\promo12.jpg" gives path "C:\shows\", prefix "promo12" and name "promo".
                ' All trailing digits are dropped.
                strSlideShowPath = Microsoft.VisualBasic.Left(strFullPath, InStrRev(strFullPath, "\"))
                strSlideShowPrefix = Microsoft.VisualBasic.Right(strFullPath, Len(strFullPath) - InStrRev(strFullPath, "\"))
                ' A file name without a dot makes InStr return 0, so Left receives -1 and throws,
                ' ending in the general error box.
                strSlideShowPrefix = Microsoft.VisualBasic.Left(strSlideShowPrefix, InStr(strSlideShowPrefix, ".") - 1)
                strSlideShowName = strSlideShowPrefix.TrimEnd("0123456789".ToCharArray)
                Dim Counter As Integer

                ' Only a prefix ending in a digit is accepted, but the digits are not used. The
                ' loop probes name1.jpg through name99.jpg whatever file was picked, skips numbers
                ' with no file, and always uses the .jpg extension. Picking promo12.png loads
                ' whichever of promo1.jpg to promo99.jpg exist.
                If IsNumeric(Microsoft.VisualBasic.Right(strSlideShowPrefix, 1)) Then
                    For Counter = 1 To 99
                        strSlideShowPrefix = strSlideShowPath & strSlideShowName & Counter.ToString & ".jpg"
                        If System.IO.File.Exists(strSlideShowPrefix) Then
                            ' Image.FromFile keeps the file open until the bitmap is disposed. The
                            ' slide therefore stores the result of CalculateImage, and the loaded
                            ' original is released right after.
                            Dim bitTemp As Bitmap = CType(Image.FromFile(strSlideShowPrefix), Bitmap)
                            Dim Slide As New viewMAXSequence.SequenceItems
                            Slide.Name = strSlideShowName & Counter.ToString & ".jpg"
                            Slide.Bitmap = CalculateImage(bitTemp)
                            bitTemp.Dispose()
                            seqSequence.Add(Slide)
                            Dim lvItem As New ListViewItem
                            With lvItem
                                ' intRotate 0 or 2 picks image 0, and 1 or 3 picks image 1. Any
                                ' other value leaves ImageIndex unset.
                                If (intRotate = 0) Or (intRotate = 2) Then
                                    .ImageIndex = 0
                                End If
                                If (intRotate = 1) Or (intRotate = 3) Then
                                    .ImageIndex = 1
                                End If
                                .Text = "0"
                                .SubItems.Add("")
                                ' SubItems(0) is the item's own text, so the slide name replaces
                                ' the "0" set above. SubItems(1) gets "0", and the third column
                                ' stays empty.
                                .SubItems.Item(0).Text = strSlideShowName & Counter.ToString & ".jpg"
                                .SubItems.Add("")
                                .SubItems.Item(1).Text = "0"
                            End With
                            Me.lsvSlideShow.Items.Add(lvItem)
                            If lsvSlideShow.Items.Count > 0 Then
                                Me.btnSaveSequence.Enabled = True
                            Else
                                Me.btnSaveSequence.Enabled = True
                            End If
                        End If
                    Next
                Else
                    MsgBox("Wrong Filename, prefix has to end with a number", MsgBoxStyle.Information, "belvaRa - Wron slide format")
                End If
                OpenFileDialog1.Dispose()
            End If
        Catch exp As Exception
            System.Console.WriteLine(exp.ToString())
            MsgBox(exp.Message, MsgBoxStyle.Critical, "General Error")
        Finally
            ' Restores the cursor even when loading stops on an error.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnDateDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDateDown.Click
        ' Each click moves the picker by exactly one day.
        dtpSelectDate.Value = dtpSelectDate.Value.AddDays(-1)
    End Sub

    Private Sub btnDateUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDateUp.Click
        dtpSelectDate.Value = dtpSelectDate.Value.AddDays(1)
    End Sub

    Private Sub chkStreaming_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkStreaming.CheckedChanged
        If chkStreaming.Checked Then
            chkNetSource.Enabled = False
            txtMovieBuffer.Enabled = True
            txtHTTPMovieURL.Enabled = False
            ' Builds the default HTTP base, a slash, and the movie file name with backslashes
            ' turned into slashes and spaces into underscores, so "clips\my movie.mpg" becomes
            ' "clips/my_movie.mpg". It must be set before chkNetSource is checked, because that
            ' handler copies it into txtHTTPMovieURL.
            strOldHTTPMovieURL = Replace(Replace(frmMain.strHTTPDefaultURL & "/" & _
                txtMovieFileName.Text, "\", "/"), " ", "_")
            ' If chkNetSource was unchecked, this raises its handler, which enables and fills the
            ' URL box. The movie file name is kept because streaming is checked.
            chkNetSource.Checked = True
        Else
            chkNetSource.Enabled = True
            txtMovieBuffer.Enabled = False
            txtHTTPMovieURL.Enabled = True
            txtHTTPMovieURL.Text = ""
            ' The URL text is cleared first, so if this raises chkNetSource's handler, that
            ' handler saves an empty strOldHTTPMovieURL and disables the URL box.
            chkNetSource.Checked = False
        End If
    End Sub

    Private Sub chkNetSource_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkNetSource.CheckedChanged
        If chkNetSource.Checked Then
            txtHTTPMovieURL.Enabled = True
            txtHTTPMovieURL.Text = strOldHTTPMovieURL
            ' A network source without streaming replaces the local file, so the file name is
            ' cleared.
            If Not chkStreaming.Checked Then
                txtMovieFileName.Text = ""
            End If
        Else
            txtHTTPMovieURL.Enabled = False
            ' Saves the typed URL so that checking the box again restores it.
            strOldHTTPMovieURL = txtHTTPMovieURL.Text
            txtHTTPMovieURL.Text = ""
        End If
    End Sub


    Private Sub radMovieFullScreen_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radMovieFullScreen.CheckedChanged
        ' This handler does not test Checked, so it also runs when the button is cleared. Full
        ' screen uses the display resolution as the size, at position 0,0.
        Me.bolRecalculateMovieRatio = False
        Me.panMovieAllignment.Visible = False
        ' bolAllMovieParameterChanged is False only while the four labels are rewritten.
        Me.bolAllMovieParameterChanged = False
        Me.labMovieHeight.Text = Me.intResVertical.ToString
        Me.labMovieWidth.Text = Me.intResHorizontal.ToString
        Me.labMoviePositionX.Text = "0"
        Me.labMoviePositionY.Text = "0"
        Me.bolAllMovieParameterChanged = True
    End Sub

    Private Sub radMovieTemplate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radMovieTemplate.CheckedChanged
        ' Shows the stored template size and position. Unlike the full-screen handler, it leaves
        ' bolAllMovieParameterChanged unchanged.
        Me.panMovieAllignment.Visible = True
        Me.bolRecalculateMovieRatio = False
        Me.labMovieHeight.Text = Me.intMovieHeight.ToString
        Me.labMovieWidth.Text = Me.intMovieWidth.ToString
        Me.labMoviePositionX.Text = Me.intMovieX.ToString
        Me.labMoviePositionY.Text = Me.intMovieY.ToString

    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Closes the form without calling IsValidForm or UpdateSequence.
        Me.Close()
    End Sub


End Class
