' Reads and writes the records behind a terminal's single-image display and fits the preview
' controls to the terminal's screen shape. An image is stored in NVImages, an optional
' NVTerminalSchedule row is added, and an NVFTPUpload row ties them to a time window. PopulateForm
' loads the terminal resolution and rotation into class-level fields, and the three Resize
' routines then use those fields to size and centre the previews. ResizePreviewMovie also reads
' the movie box fields that GetTemplateMovieParameter sets, so the box is placed correctly only
' after that lookup has run. Each database routine opens its own connection from strDBConnection
' and catches its own exceptions, then logs them or shows a message box.
Option Explicit On

Imports System.Data.SqlClient
Imports System.Globalization.CultureInfo
Imports talvaTix

Partial Public Class frmDirectDisplayAccess
    Inherits System.Windows.Forms.Form

    ' Display Parameter Variables
    ' ***************************

#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' Returns DateTime_From of the NVFTPUpload row with the given ID. The return value is never
    ''' assigned when no row matches or the query fails, so in both cases the function returns the
    ''' default Date (midnight, 1 January 0001). A failure also shows a message box, but the result
    ''' alone does not tell the two cases apart.
    ''' </summary>
    Public Function GetStartDateTime(ByVal intFTPUploadID As Integer) As Date

        ' This function returns the start date and time for a given FTP uploader
        ' ----------------------------------------------------------------------
        Try

            Dim cmdCommand As SqlCommand
            Dim sqlConnection As SqlConnection
            Dim strSQL As String

            sqlConnection = New SqlConnection(strDBConnection)
            Try
                sqlConnection.Open()

                strSQL = "select "
                strSQL &= "DateTime_From "
                strSQL &= "from NVFTPUpload "
                strSQL &= "where NVFTPUpload.ID = @ID "

                cmdCommand = New SqlCommand(strSQL, sqlConnection)
                Try
                    cmdCommand.Parameters.Add(New SqlParameter("@ID", SqlDbType.Int)).Value = intFTPUploadID

                    Using dtrReader As SqlDataReader = cmdCommand.ExecuteReader
                        If dtrReader.Read Then
                            ' Only the first row is read. CType throws if DateTime_From is NULL,
                            ' which jumps to the outer Catch and leaves the default Date as the
                            ' result.
                            GetStartDateTime = CType(dtrReader.Item("DateTime_From"), DateTime)
                        End If
                    End Using

                Finally
                    ' Disposing in Finally frees the command even if ExecuteReader throws; by then
                    ' the Using block has already closed the reader.
                    cmdCommand.Dispose()
                End Try

            Finally
                ' Close and Dispose run in Finally, so the connection is released even when the
                ' query or the read throws. The outer Catch then reports the error.
                sqlConnection.Close()
                sqlConnection.Dispose()
            End Try

        Catch ex As Exception
            ' Provide Trace Information
            Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        End Try

    End Function

    ''' <summary>
    ''' Looks for the movie placeholder in the terminal's default template. It loads that
    ''' placeholder's box into the intMovie fields and the movie labels. NVTerminal joins to
    ''' NVTemplate through NVDefaultScreenID and on to that template's NVTempText rows. Only a row
    ''' whose DefValue is exactly '#{$Movie}' is kept.
    ''' </summary>
    Private Sub GetTemplateMovieParameter(ByVal intTerminalID As Int32)

        ' This Procedure takes a given terminal and checks for a movie field in the existing template. 
        ' If none is in there, the movie is shown fullscreen.
        ' ----------------------------------------------------------------------------------------------
        Try

            Dim cmdCommand As SqlCommand
            Dim sqlConnection As SqlConnection
            Dim strSQL As String

            sqlConnection = New SqlConnection(strDBConnection)
            Try
                sqlConnection.Open()

                strSQL = "select "
                strSQL &= "DefValue, Xval, YVal, Width, Height "
                strSQL &= "from NVTerminal, NVTemplate, NVTempText "
                strSQL &= "where NVTerminal.NVDefaultScreenID = NVTemplate.ID "
                strSQL &= "and NVTempText.NVTemplateID = NVTemplate.ID "
                strSQL &= "and NVTerminal.ID = @TerminalID "
                ' The placeholder is matched as a literal string. If several rows match, only the
                ' first one returned is used.
                strSQL &= "and DefValue = '#{$Movie}' "

                cmdCommand = New SqlCommand(strSQL, sqlConnection)
                Try
                    cmdCommand.Parameters.Add(New SqlParameter("@TerminalID", SqlDbType.Int)).Value = intTerminalID

                    Using dtrReader As SqlDataReader = cmdCommand.ExecuteReader

                        ' There is no Movie field in the default template
                        ' -----------------------------------------------
                        If Not dtrReader.Read Then
                            ' Without a placeholder, the labels show the full terminal resolution
                            ' at position 0,0 and the template option is disabled, which forces
                            ' full screen. For a 1920x1080 terminal the labels read 1920, 1080, 0
                            ' and 0. This branch reads intResHorizontal and intResVertical, so
                            ' PopulateForm must have filled them first. It leaves the intMovie
                            ' fields at whatever values they already held.
                            labMovieWidth.Text = intResHorizontal.ToString
                            labMovieHeight.Text = intResVertical.ToString
                            labMoviePositionX.Text = "0"
                            labMoviePositionY.Text = "0"
                            radMovieTemplate.Enabled = False
                            radMovieFullScreen.Checked = True
                        Else
                            ' SqlDataReader falls back to a case-insensitive column match, so
                            ' "xval" and "yval" find the Xval and YVal columns. ResizePreviewMovie
                            ' later scales these four fields to place panMoviePosition.
                            intMovieHeight = CType(dtrReader.Item("Height"), Integer)
                            intMovieWidth = CType(dtrReader.Item("Width"), Integer)
                            intMovieX = CType(dtrReader.Item("xval"), Integer)
                            intMovieY = CType(dtrReader.Item("yval"), Integer)

                            labMovieHeight.Text = intMovieHeight.ToString
                            labMovieWidth.Text = intMovieWidth.ToString
                            labMoviePositionX.Text = intMovieX.ToString
                            labMoviePositionY.Text = intMovieY.ToString
                            radMovieTemplate.Enabled = True
                            radMovieTemplate.Checked = True
                        End If

                    End Using

                Finally
                    cmdCommand.Dispose()
                End Try

            Finally
                sqlConnection.Close()
                sqlConnection.Dispose()
            End Try

        Catch ex As Exception
            ' Provide Trace Information
            Console.WriteLine(ex.ToString)
            ' Unlike GetStartDateTime, failures here are logged through frmMain.LogMessage and no
            ' message box is shown.
            frmMain.LogMessage("ERROR > " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Loads Rotate, Protocol and resolution for intSelectedTerminalID into class-level fields,
    ''' shows the resolution, then refits all three preview controls. The resize calls sit outside
    ''' the If. They run even when no terminal row is found, and then use the resolution fields as
    ''' they already stood.
    ''' </summary>
    Private Sub PopulateForm()

        ' This Procedure checks the terminal resolution
        ' ---------------------------------------------
        Try

            Dim cmdCommand As SqlCommand
            Dim sqlConnection As SqlConnection
            Dim strSQL As String

            sqlConnection = New SqlConnection(strDBConnection)
            Try
                sqlConnection.Open()

                strSQL = "select "
                strSQL &= "Protocol, Res_Horizontal, Res_Vertical, Rotate "
                strSQL &= "from NVTerminal "
                strSQL &= "where ID = @ID "

                cmdCommand = New SqlCommand(strSQL, sqlConnection)
                Try
                    cmdCommand.Parameters.Add(New SqlParameter("@ID", SqlDbType.Int)).Value = intSelectedTerminalID

                    Using dtrReader As SqlDataReader = cmdCommand.ExecuteReader

                        If dtrReader.Read Then
                            ' CType throws if any of these columns is NULL. The exception jumps to
                            ' the outer Catch, which skips the remaining reads and all three
                            ' resize calls.
                            intRotate = CType(dtrReader.Item("Rotate"), Integer)
                            intProtocol = CType(dtrReader.Item("Protocol"), Integer)
                            intResHorizontal = CType(dtrReader.Item("Res_Horizontal"), Integer)
                            intResVertical = CType(dtrReader.Item("Res_Vertical"), Integer)

                            labResHorizontal.Text = intResHorizontal.ToString
                            labResVertical.Text = intResVertical.ToString
                        End If

                        ' Resize the size of the preview image control
                        ' --------------------------------------------
                        ResizePreviewImage()

                        ' Resize the size of the preview sequence image control
                        ' -----------------------------------------------------
                        ResizePreviewSequenceImage()

                        ' Resize the size of the preview movie control
                        ' --------------------------------------------
                        ResizePreviewMovie()

                    End Using

                Finally
                    cmdCommand.Dispose()
                End Try

            Finally
                sqlConnection.Close()
                sqlConnection.Dispose()
            End Try

        Catch ex As Exception
            ' Provide Trace Information
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)
        End Try

    End Sub

    Private Sub EnableFields(ByVal State As Boolean)
        ' Enable or Disable the Right Panel with the Display Parameter
        ' ------------------------------------------------------------
        panRight.Enabled = State
    End Sub

    ''' <summary>
    ''' Fits picImage inside panShowImage with a 10-pixel margin on each side, keeping the
    ''' terminal's aspect ratio. It then centres the control and rotates its bitmap to match the
    ''' terminal orientation stored in intRotate.
    ''' </summary>
    Private Sub ResizePreviewImage()

        ' This Subroutine resizes the preview image dependant on the aspect ratio
        ' -----------------------------------------------------------------------
        Dim intCanvasWidth As Int32
        Dim intCanvasHeight As Int32

        Try
            ' Subtracting 20 pixels creates the margin. The canvas values are Int32, but the
            ' divisions below use /, which yields Double, so the ratio comparison is not
            ' truncated.
            intCanvasWidth = panShowImage.Width - 20
            intCanvasHeight = panShowImage.Height - 20

            With picImage
                ' Dynamic resize and aspect ratio sizing
                ' --------------------------------------
                If intCanvasHeight / intResVertical < intCanvasWidth / intResHorizontal Then
                    .Height = intCanvasHeight
                    .Width = Int(intResHorizontal / (intResVertical / intCanvasHeight))
                Else
                    .Width = intCanvasWidth
                    .Height = Int(intResVertical / (intResHorizontal / intCanvasWidth))
                End If

                ' Center image
                ' ------------
                .Top = Int((panShowImage.Height / 2) - (.Height / 2)) - 2
                .Left = Int((panShowImage.Width / 2) - (.Width / 2)) - 2

                If Not .Image Is Nothing Then
                    ' A Rotate value of 1 turns the bitmap 270 degrees, 2 turns it 180 and 3 turns
                    ' it 90. Any other value, including 0, leaves it as it is. RotateFlip changes
                    ' the Image object itself, not the control's display.
                    Select Case intRotate
                        Case 1
                            .Image.RotateFlip(Drawing.RotateFlipType.Rotate270FlipNone)
                        Case 2
                            .Image.RotateFlip(Drawing.RotateFlipType.Rotate180FlipNone)
                        Case 3
                            .Image.RotateFlip(Drawing.RotateFlipType.Rotate90FlipNone)
                    End Select
                End If
            End With


        Catch ex As Exception
            ' Provide Trace Information
            Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        End Try

    End Sub

    ''' <summary>
    ''' Uses the same fitting and centring as ResizePreviewImage, applied to picSequenceImage inside
    ''' panSequenceImage, but without the rotation step. See ResizePreviewImage for a worked
    ''' example.
    ''' </summary>
    Private Sub ResizePreviewSequenceImage()

        ' This Subroutine resizes the preview sequence image dependant on the aspect ratio
        ' --------------------------------------------------------------------------------
        Dim intCanvasWidth As Int32
        Dim intCanvasHeight As Int32

        Try
            intCanvasWidth = panSequenceImage.Width - 20
            intCanvasHeight = panSequenceImage.Height - 20

            ' Dynamic resize and aspect ratio sizing
            ' --------------------------------------
            If intCanvasHeight / intResVertical < intCanvasWidth / intResHorizontal Then
                picSequenceImage.Height = intCanvasHeight
                picSequenceImage.Width = Int(intResHorizontal / (intResVertical / intCanvasHeight))
            Else
                picSequenceImage.Width = intCanvasWidth
                picSequenceImage.Height = Int(intResVertical / (intResHorizontal / intCanvasWidth))
            End If

            ' Center image
            ' ------------
            picSequenceImage.Top = Int((panSequenceImage.Height / 2) - (picSequenceImage.Height / 2)) - 2
            picSequenceImage.Left = Int((panSequenceImage.Width / 2) - (picSequenceImage.Width / 2)) - 2

        Catch ex As Exception
            ' Provide Trace Information
            Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        End Try

    End Sub

    ''' <summary>
    ''' Fits and rotates picMovie inside panShowMovie exactly as ResizePreviewImage does for
    ''' picImage. It then sizes and places panMoviePosition to show where the template's movie box
    ''' falls on the scaled screen.
    ''' </summary>
    Private Sub ResizePreviewMovie()

        ' This Subroutine resizes the preview movie dependant on the aspect ratio
        ' -----------------------------------------------------------------------
        Dim intCanvasWidth As Int32
        Dim intCanvasHeight As Int32

        Try
            intCanvasWidth = panShowMovie.Width - 20
            intCanvasHeight = panShowMovie.Height - 20

            With picMovie
                ' Dynamic resize and aspect ratio sizing
                ' --------------------------------------
                If intCanvasHeight / intResVertical < intCanvasWidth / intResHorizontal Then
                    .Height = intCanvasHeight
                    .Width = Int(intResHorizontal / (intResVertical / intCanvasHeight))
                Else
                    .Width = intCanvasWidth
                    .Height = Int(intResVertical / (intResHorizontal / intCanvasWidth))
                End If

                ' Center image
                ' ------------
                .Top = Int((panShowMovie.Height / 2) - (.Height / 2)) - 2
                .Left = Int((panShowMovie.Width / 2) - (.Width / 2)) - 2

                If Not .Image Is Nothing Then
                    Select Case intRotate
                        Case 1
                            .Image.RotateFlip(Drawing.RotateFlipType.Rotate270FlipNone)
                        Case 2
                            .Image.RotateFlip(Drawing.RotateFlipType.Rotate180FlipNone)
                        Case 3
                            .Image.RotateFlip(Drawing.RotateFlipType.Rotate90FlipNone)
                    End Select
                End If

                ' Position the Move Box in Movie Position
                ' ---------------------------------------
                decScale = .Width / intResHorizontal
                panMoviePosition.Width = intMovieWidth * decScale
                panMoviePosition.Height = intMovieHeight * decScale
                ' The scaled offset is added to picMovie's Left and Top, so the box follows the
                ' centred preview rather than the panel edge.
                panMoviePosition.Left = CInt(intMovieX * decScale) + .Left
                panMoviePosition.Top = CInt(intMovieY * decScale) + .Top


            End With


        Catch ex As Exception
            ' Provide Trace Information
            Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        End Try

    End Sub

    ''' <summary>
    ''' Opens the Preview dialog on the same Image object that picImage holds, so any rotation
    ''' already applied also shows there. The dialog is modal and is disposed as soon as it closes.
    ''' </summary>
    Private Sub picImage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picImage.Click
        ' Preview Image in a larger view
        ' ------------------------------
        Try
            Dim frmPreview As New Preview
            frmPreview.picPreview.Image = picImage.Image
            frmPreview.ShowDialog()
            frmPreview.Dispose()
        Catch ex As Exception
            ' Prompt Error Message
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub

    ''' <summary>
    ''' Creates a single-image upload in three steps on one connection. First it inserts the bitmap
    ''' into NVImages and reads back the new ID. Next it optionally creates an NVTerminalSchedule
    ''' row. Last it inserts the NVFTPUpload row that links the image, the schedule, the time
    ''' window, the parameter XML and the recurrence days. The window, the schedule choice and the
    ''' recurrence days come from form state, not from the arguments. No transaction spans the
    ''' steps, so a failure after the image insert leaves that image row in place.
    ''' </summary>
    Private Sub AddSingleImage(ByVal bytImage As Byte(), _
                               ByVal intTerminalID As Int32, _
                               ByVal intProtocol As Int32, _
                               ByVal strParameterXML As String)

        Dim intFTPID As Int32
        Dim intScheduleID As Int32
        Dim intImageID As Int32

        Try
            Dim strSQL As String
            Dim sqlConnection As SqlConnection
            Dim cmdCommand As SqlCommand

            sqlConnection = New SqlConnection(strDBConnection)
            Try
                sqlConnection.Open()

                ' Create the Image records
                ' -------------------------
                strSQL = "insert "
                strSQL &= "into NVImages "
                strSQL &= "(NVTerminalID, NVInfoBoardID, Type, Name, Image) "
                strSQL &= "values "
                strSQL &= "(@NVTerminalID, @NVInfoBoardID, @Type, @Name, @Image); "
                ' The batch follows the insert with a select on @@IDENTITY, the last identity
                ' value produced on this connection. That lets ExecuteScalar return the new image
                ' ID.
                strSQL &= "select ID from NVImages where ID = @@IDENTITY"
                cmdCommand = New SqlCommand(strSQL, sqlConnection)
                Try
                    With cmdCommand
                        .Parameters.Add(New SqlParameter("@NVTerminalID", SqlDbType.Int)).Value = intSelectedTerminalID
                        ' NVInfoBoardID is stored as 0. The image row's terminal comes from
                        ' intSelectedTerminalID, while the Name text and the upload row use the
                        ' intTerminalID argument.
                        .Parameters.Add(New SqlParameter("@NVInfoBoardID", SqlDbType.Int)).Value = 0
                        .Parameters.Add(New SqlParameter("@Type", SqlDbType.Int)).Value = viewMAXDrawing.ImageType.FTPUpImage
                        .Parameters.Add(New SqlParameter("@Name", SqlDbType.NVarChar)).Value = "ID:" & intTerminalID & " - Screen Manual Entry"
                        .Parameters.Add(New SqlParameter("@Image", SqlDbType.Image)).Value = bytImage
                    End With
                    ' ExecuteScalar returns Object, and the assignment converts it to Int32
                    ' implicitly.
                    intImageID = cmdCommand.ExecuteScalar
                Finally
                    cmdCommand.Dispose()
                End Try

                ' Build up the Recurrent Day Information
                ' --------------------------------------
                Call CheckRecurrentDay()

                ' Create the NVTerminalSchedule
                ' -----------------------------
                If chkDisableEventSignage.Checked = True Then
                    ' A schedule row is created only when the checkbox is ticked; otherwise
                    ' NVTerminalScheduleID is stored as -1. CheckRecurrentDay has already run at
                    ' this point, before the upload insert below reads strRecurrentDays.
                    intScheduleID = DisableEventSignage(-1, intTerminalID, datStartDate, datEndDate)
                Else
                    intScheduleID = -1
                End If

                ' Create the appropriate records
                ' ------------------------------
                strSQL = "insert "
                strSQL &= "into NVFTPUpload "
                strSQL &= "(DateTime_From, DateTime_To, NVTerminalID, NVImageID, NVTerminalScheduleID, "
                strSQL &= "Type, Status, Note, Counter, ParameterXML, RecurrentDay ) "
                strSQL &= "values "
                strSQL &= "(@DateTime_From, @DateTime_To, @NVTerminalID, @NVImageID, @NVTerminalScheduleID, "
                strSQL &= "@Type, @Status, @Note, @Counter, @ParameterXML, @RecurrentDay); "
                strSQL &= "select ID from NVFTPUpload where ID = @@IDENTITY "

                cmdCommand = New SqlCommand(strSQL, sqlConnection)
                Try
                    With cmdCommand

                        .Parameters.Add(New SqlParameter("@DateTime_From", SqlDbType.DateTime, 8)).Value = datStartDate
                        ' #12:00:00 AM# equals the default Date value, so an end date that was
                        ' never set is written to the database as NULL.
                        If Not datEndDate = #12:00:00 AM# Then
                            .Parameters.Add(New SqlParameter("@DateTime_To", SqlDbType.DateTime, 8)).Value = datEndDate
                        Else
                            .Parameters.Add(New SqlParameter("@DateTime_To", SqlDbType.DateTime, 8)).Value = System.DBNull.Value
                        End If
                        .Parameters.Add(New SqlParameter("@NVTerminalID", SqlDbType.Int)).Value = intTerminalID
                        .Parameters.Add(New SqlParameter("@NVImageID", SqlDbType.Int)).Value = intImageID
                        .Parameters.Add(New SqlParameter("@NVTerminalScheduleID", SqlDbType.Int)).Value = intScheduleID
                        .Parameters.Add(New SqlParameter("@Type", SqlDbType.Int)).Value = viewMAXDrawing.ImageType.FTPUpImage
                        ' Every new upload row starts with Status "N " (with a trailing space) and
                        ' Counter 0.
                        .Parameters.Add(New SqlParameter("@Status", SqlDbType.Char)).Value = "N "
                        .Parameters.Add(New SqlParameter("@Note", SqlDbType.NVarChar)).Value = "ID:" & intTerminalID & " - Screen Manual Entry"
                        .Parameters.Add(New SqlParameter("@Counter", SqlDbType.Int)).Value = 0
                        .Parameters.Add(New SqlParameter("@ParameterXML", SqlDbType.VarChar)).Value = strParameterXML
                        .Parameters.Add(New SqlParameter("@RecurrentDay", SqlDbType.VarChar)).Value = strRecurrentDays

                    End With
                    ' The new upload ID is read back through @@IDENTITY, the same way as the image
                    ' ID.
                    intFTPID = cmdCommand.ExecuteScalar

                Finally
                    cmdCommand.Dispose()
                End Try

            Finally
                sqlConnection.Close()
                sqlConnection.Dispose()
            End Try

        Catch ex As Exception
            ' Provide Trace Information
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites an existing upload's image and schedule. The NVImages row is found through the
    ''' upload's NVImageID, so the image ID itself is not needed. The schedule is then updated,
    ''' recreated or dropped, and UpdateUploader receives the resulting schedule ID. No transaction
    ''' spans these steps.
    ''' </summary>
    Private Sub UpdateSingleImage(ByVal bytImage As Byte(), _
                              ByVal intUploadID As Integer, _
                              ByVal intScheduleID As Integer, _
                              ByVal intTerminalID As Int32, _
                              ByVal intProtocol As Int32, _
                              ByVal strParameterXML As String)

        Dim intFTPID As Int32 = -1

        Try
            Dim strSQL As String
            Dim sqlConnection As SqlConnection
            Dim cmdCommand As SqlCommand

            sqlConnection = New SqlConnection(strDBConnection)
            Try
                sqlConnection.Open()

                ' Update the Images Table with the new Information
                ' ------------------------------------------------
                strSQL = "update t1 "
                strSQL &= "set "
                strSQL &= "t1.Type = @Type, "
                strSQL &= "t1.Name = @Name, "
                strSQL &= "t1.Image = @Image "
                strSQL &= "from NVImages as t1 "
                strSQL &= "inner join NVFTPUpload as t2 "
                ' The join limits the update to the image linked to @UploadID. If that upload does
                ' not exist, nothing changes and no error is raised.
                strSQL &= "on t1.ID = t2.NVimageID "
                strSQL &= "where t2.ID = @UploadID"

                cmdCommand = New SqlCommand(strSQL, sqlConnection)
                Try
                    With cmdCommand
                        .Parameters.Add(New SqlParameter("@Type", SqlDbType.Int)).Value = viewMAXDrawing.ImageType.FTPUpImage
                        .Parameters.Add(New SqlParameter("@Name", SqlDbType.NVarChar)).Value = "ID:" & intTerminalID & " - Screen Manual Entry"
                        .Parameters.Add(New SqlParameter("@Image", SqlDbType.Image)).Value = bytImage
                        .Parameters.Add(New SqlParameter("@UploadID", SqlDbType.Int)).Value = intUploadID
                    End With
                    ' An UPDATE returns no result set, so the ExecuteScalar result is discarded.
                    cmdCommand.ExecuteScalar()

                Finally
                    cmdCommand.Dispose()
                End Try

                ' Build up the Recurrent Day Information
                ' --------------------------------------
                Call CheckRecurrentDay()

                ' Update/Create the NVTerminalSchedule, depending on the "Turn Screen On" CheckBox status 
                ' ----------------------------------------------------------------------------------------
                If chkDisableEventSignage.Checked = True Then
                    ' When the box is ticked, a new schedule row is inserted if an end date is now
                    ' checked and bolOldDateTo is False. Otherwise the existing schedule ID is
                    ' updated in place. Passing -1 to DisableEventSignage inserts in either case.
                    ' VB's And evaluates both operands here.
                    If chkDateTo.Checked = True And bolOldDateTo = False Then
                        intScheduleID = DisableEventSignage(-1, intTerminalID, datStartDate, datEndDate)
                    Else
                        intScheduleID = DisableEventSignage(intScheduleID, intTerminalID, datStartDate, datEndDate)
                    End If
                Else
                    intScheduleID = -1
                End If

                ' The schedule ID, possibly new, is handed to UpdateUploader while this routine's
                ' connection is still open.
                Call UpdateUploader(intUploadID, intScheduleID, intTerminalID)

            Finally
                sqlConnection.Close()
                sqlConnection.Dispose()
            End Try

        Catch ex As Exception
            ' Provide Trace Information
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Updates or inserts an NVTerminalSchedule row with the given window and Status 0, and returns
    ''' the schedule ID to store on the upload. An ID of -1 means insert. Any other value is updated
    ''' in place and returned unchanged, even if no such row exists. On any failure the function
    ''' returns 0, not -1, and writes the error only to the console.
    ''' </summary>
    Private Function DisableEventSignage(ByVal intScheduleID As Integer, ByVal intTerminalID As Integer, _
                                         ByVal datStart As Date, ByVal datEnd As Date) As Integer
        Dim intNewScheduleID As Integer = 0
        Try
            Dim cmdCommand As SqlCommand
            Dim sqlConnection As SqlConnection
            Dim strSQL As String

            sqlConnection = New SqlConnection(strDBConnection)
            Try
                sqlConnection.Open()

                If Not intScheduleID = -1 Then
                    strSQL = "update "
                    strSQL &= "NVTerminalSchedule set "
                    strSQL &= "DateTime_From = @DateTime_From, "
                    strSQL &= "DateTime_To = @DateTime_To, "
                    strSQL &= "Status = @Status "
                    strSQL &= "where ID = @ID"

                    cmdCommand = New SqlCommand(strSQL, sqlConnection)
                    Try
                        With cmdCommand
                            .Parameters.Add(New SqlParameter("@DateTime_From", SqlDbType.DateTime, 8)).Value = datStart
                            ' As in the upload insert, the default Date stands for "no end date"
                            ' and is stored as NULL.
                            If Not datEnd = #12:00:00 AM# Then
                                .Parameters.Add(New SqlParameter("@DateTime_To", SqlDbType.DateTime, 8)).Value = datEnd
                            Else
                                .Parameters.Add(New SqlParameter("@DateTime_To", SqlDbType.DateTime, 8)).Value = System.DBNull.Value
                            End If
                            ' The integer 0 is assigned to a Char parameter, so it is sent as the
                            ' character "0".
                            .Parameters.Add(New SqlParameter("@Status", SqlDbType.Char)).Value = 0
                            .Parameters.Add(New SqlParameter("@ID", SqlDbType.Int)).Value = intScheduleID
                        End With
                        cmdCommand.ExecuteScalar()
                    Finally
                        cmdCommand.Dispose()
                    End Try
                    ' The update reads back no ID, so the caller's ID is returned as is.
                    intNewScheduleID = intScheduleID
                Else
                    strSQL = "insert "
                    strSQL &= "into NVTerminalSchedule "
                    strSQL &= "(NVTerminalID, DateTime_From, DateTime_To, Status) "
                    strSQL &= "values "
                    strSQL &= "(@NVTerminalID, @DateTime_From, @DateTime_To, @Status) "
                    ' The @@IDENTITY select follows the insert in the same batch, so ExecuteScalar
                    ' returns the new schedule ID.
                    strSQL &= "select ID from NVTerminalSchedule where ID = @@IDENTITY "

                    cmdCommand = New SqlCommand(strSQL, sqlConnection)
                    Try
                        With cmdCommand
                            .Parameters.Add(New SqlParameter("@NVTerminalID", SqlDbType.Int)).Value = intTerminalID
                            .Parameters.Add(New SqlParameter("@DateTime_From", SqlDbType.DateTime, 8)).Value = datStart
                            If Not datEnd = #12:00:00 AM# Then
                                .Parameters.Add(New SqlParameter("@DateTime_To", SqlDbType.DateTime, 8)).Value = datEnd
                            Else
                                .Parameters.Add(New SqlParameter("@DateTime_To", SqlDbType.DateTime, 8)).Value = System.DBNull.Value
                            End If
                            .Parameters.Add(New SqlParameter("@Status", SqlDbType.Char)).Value = 0
                        End With
                        intNewScheduleID = cmdCommand.ExecuteScalar
                    Finally
                        cmdCommand.Dispose()
                    End Try
                End If

            Finally
                sqlConnection.Close()
                sqlConnection.Dispose()
            End Try

        Catch ex As Exception
            ' Provide Trace Information
            Console.WriteLine(ex.ToString)
        End Try
        Return intNewScheduleID
    End Function

    ''' <summary>
    ''' Removes an upload together with its child uploads, meaning rows whose ParentID equals the
    ''' given ID. It also removes their schedules and, when bolDeleteImages is True, their images.
    ''' Order matters: images and schedules are found by joining through NVFTPUpload, so they must
    ''' be deleted while the upload rows still exist. Example: for upload 10 with children 11 and
    ''' 12, the first two statements delete what rows 10, 11 and 12 reference, and the last deletes
    ''' those three rows.
    ''' </summary>
    Private Sub DeleteFTPUpload(ByVal intUploadID As Integer, ByVal bolDeleteImages As Boolean)

        ' This Subroutine deletes the Image, TerminalSchedule and Uploader from a given FTPUploadID
        ' -----------------------------------------------------------------------------------------
        Try

            Dim intResult As Int32
            Dim strSQL As String = Nothing
            Dim sqlConnection As SqlConnection
            Dim cmdCommand As SqlCommand

            sqlConnection = New SqlConnection(strDBConnection)
            Try
                sqlConnection.Open()

                ' When bolDeleteImages is False, the image rows are kept after the uploads that
                ' referenced them are deleted.
                If bolDeleteImages Then
                    ' Delete from Images, based on the relationship via the uploader table
                    ' complies with referrential integrity
                    ' --------------------------------------------------------------------
                    strSQL = "delete NVImages "
                    strSQL &= "from NVImages inner join NVFTPUpload "
                    strSQL &= "on NVImages.ID = NVFTPUpload.NVImageID "
                    strSQL &= "where NVFTPUpload.ID = @UploadID "
                    strSQL &= "or NVFTPUpload.ParentID = @UploadID "

                    cmdCommand = New SqlCommand(strSQL, sqlConnection)
                    Try
                        cmdCommand.Parameters.Add(New SqlParameter("@UploadID", SqlDbType.Int)).Value = intUploadID
                        intResult = cmdCommand.ExecuteNonQuery

                    Finally
                        cmdCommand.Dispose()
                    End Try

                End If

                ' Delete from Terminal Schedule, based on the relationship via the uploader table
                ' complies with referrential integrity
                ' --------------------------------------------------------------------------------
                strSQL = "delete NVTerminalSchedule "
                strSQL &= "from NVTerminalSchedule inner join NVFTPUpload "
                strSQL &= "on NVTerminalSchedule.ID = NVFTPUpload.NVTerminalScheduleID "
                strSQL &= "where NVFTPUpload.ID = @UploadID "
                strSQL &= "or NVFTPUpload.ParentID = @UploadID "

                cmdCommand = New SqlCommand(strSQL, sqlConnection)
                Try
                    cmdCommand.Parameters.Add(New SqlParameter("@UploadID", SqlDbType.Int)).Value = intUploadID
                    intResult = cmdCommand.ExecuteNonQuery

                Finally
                    cmdCommand.Dispose()
                End Try

                ' And finally, delete the uploader record
                ' ---------------------------------------
                strSQL = "delete "
                ' This delete runs last because both deletes above find their rows by joining
                ' through these upload rows.
                strSQL &= "from NVFTPUpload "
                strSQL &= "where ID = @UploadID "
                strSQL &= "or ParentID = @UploadID "

                cmdCommand = New SqlCommand(strSQL, sqlConnection)
                Try
                    cmdCommand.Parameters.Add(New SqlParameter("@UploadID", SqlDbType.Int)).Value = intUploadID
                    intResult = cmdCommand.ExecuteNonQuery
                Finally
                    cmdCommand.Dispose()
                End Try

            Finally
                sqlConnection.Close()
                sqlConnection.Dispose()
            End Try

        Catch ex As Exception
            ' Provide Trace Information
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes a sequence upload's images, then its NVSequences row, using a separate connection
    ''' for each step. The images must go first because DeleteMultiImage finds them by joining
    ''' through NVSequences. DeleteMultiImage catches its own errors, so the sequence delete still
    ''' runs if the image delete failed. The NVFTPUpload row itself is not deleted.
    ''' </summary>
    Private Sub DeleteSequence(ByVal intUploadID As Int32)

        ' This Subroutine deletes the Image and Sequence for a the given FTPUploadID
        ' --------------------------------------------------------------------------
        Try
            ' Delete Image
            ' ------------
            DeleteMultiImage(intUploadID)

            ' Delete Sequence
            ' ---------------
            Dim intResult As Int32
            Dim strSQL As String
            Dim sqlConnection As SqlConnection
            Dim cmdCommand As SqlCommand

            sqlConnection = New SqlConnection(strDBConnection)
            Try
                sqlConnection.Open()

                strSQL = "delete NVSequences "
                strSQL &= "from NVSequences inner join NVFTPUpload "
                strSQL &= "on NVSequences.ID = NVFTPUpload.NVSequenceID "
                ' Only the sequence referenced by this one upload is deleted. Unlike
                ' DeleteFTPUpload, child uploads linked through ParentID are not included.
                strSQL &= "where NVFTPupload.ID = @UploadID "

                cmdCommand = New SqlCommand(strSQL, sqlConnection)
                Try
                    cmdCommand.Parameters.Add(New SqlParameter("@UploadID", SqlDbType.Int)).Value = intUploadID
                    intResult = cmdCommand.ExecuteNonQuery
                Finally
                    cmdCommand.Dispose()
                End Try

            Finally
                sqlConnection.Close()
                sqlConnection.Dispose()
            End Try

        Catch ex As Exception
            ' Provide Trace Information
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes every image whose NVSequenceID matches the sequence referenced by the given upload,
    ''' joining NVImages to NVSequences to NVFTPUpload. If the upload does not exist or has no
    ''' sequence, the join matches nothing and no rows are deleted. Errors are logged and not
    ''' rethrown.
    ''' </summary>
    Private Sub DeleteMultiImage(ByVal intUploadID As Int32)

        ' This Subroutine deletes the images belonging to a sequence for a given FTPUploadID
        ' ----------------------------------------------------------------------------------
        Try
            Dim intResult As Int32
            Dim strSQL As String
            Dim sqlConnection As SqlConnection
            Dim cmdCommand As SqlCommand

            sqlConnection = New SqlConnection(strDBConnection)
            Try
                sqlConnection.Open()

                strSQL = "delete NVImages "
                strSQL &= "from NVImages inner join NVSequences "
                strSQL &= "on NVImages.NVSequenceID = NVSequences.ID inner join NVFTPUpload "
                strSQL &= "on NVSequences.ID = NVFTPUpload.NVSequenceID "
                strSQL &= "where NVFTPupload.ID = @UploadID "

                cmdCommand = New SqlCommand(strSQL, sqlConnection)
                Try
                    cmdCommand.Parameters.Add(New SqlParameter("@UploadID", SqlDbType.Int)).Value = intUploadID
                    intResult = cmdCommand.ExecuteNonQuery
                Finally
                    cmdCommand.Dispose()
                End Try

            Finally
                sqlConnection.Close()
                sqlConnection.Dispose()
            End Try

        Catch ex As Exception
            ' Provide Trace Information
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)
        End Try
    End Sub

End Class
