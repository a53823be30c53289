' A partial Windows Forms class that reads and writes rows of the NVFTPUpload job table in SQL
' Server and fills the form's preview controls from them. The loaders take an upload row ID, run a
' query built by string concatenation, and push the results into picture boxes, the slide-show
' list and form-level fields such as intRotate, intSequenceID, intBlendingTypeID and the movie
' settings. Other code in the form reads those fields afterwards. The writers rewrite an existing
' row and reset its Status to N and its Counter to 0. The tab handler decides which save button is
' usable from Mode and intImageType. Errors are caught inside each method and shown or logged,
' never rethrown.
Option Strict Off
Option Explicit On 
Imports System.IO
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Input
Imports System.Text
Imports System.Net.Sockets
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Partial Public Class frmDirectDisplayAccess
    Inherits System.Windows.Forms.Form

    ' Local variables
    '----------------

    ' Connect to db

    Private Sub UpdateUploader(ByVal intUploadID As Integer, ByVal intScheduleID As Integer, ByVal intTerminalID As Integer)

        ' Rewrites an existing upload row from the form-level fields datStartDate, datEndDate,
        ' intImageType and strRecurrentDays, plus the schedule ID passed in. The row then counts
        ' as new again, with Status N and Counter 0.
        Dim  strSQL As String

        Try

            ' The Using blocks dispose the command and connection even when a statement throws.
            Using cn As New SqlConnection(strDBConnection)
                cn.Open()
                strSQL = "update "
                strSQL &= "NVFTPUpload set "
                strSQL &= "DateTime_From = @DateTime_From, "
                strSQL &= "DateTime_To = @DateTime_To, "
                strSQL &= "Type = @Type, "
                strSQL &= "Status = @Status, "
                strSQL &= "Counter = @Counter, "
                strSQL &= "RecurrentDay = @RecurrentDay, "
                strSQL &= "NVTerminalScheduleID = @NVTerminalScheduleID "
                ' Only the row ID is concatenated into the text, and it is an Integer. Every other
                ' value goes in as a typed parameter.
                strSQL &= "where ID = " & intUploadID
                Using cm As New SqlCommand(strSQL, cn)
                    With cm
                        .Parameters.Add(New SqlParameter("@DateTime_From", SqlDbType.DateTime, 8)).Value = datStartDate
                        ' CDate(Nothing) is DateTime.MinValue. An end date left at that default is
                        ' stored as NULL in DateTime_To rather than as year 1.
                        If datEndDate <> CDate(Nothing) Then
                            .Parameters.Add(New SqlParameter("@DateTime_To", SqlDbType.DateTime, 8)).Value = datEndDate
                        Else
                            .Parameters.Add(New SqlParameter("@DateTime_To", SqlDbType.DateTime, 8)).Value = System.DBNull.Value
                        End If
                        .Parameters.Add(New SqlParameter("@Type", SqlDbType.Int)).Value = intImageType
                        ' The value carries a trailing space. SQL Server ignores trailing blanks
                        ' in equality comparisons, so it matches the plain 'N' written by
                        ' StopMovie and DeleteMovie.
                        .Parameters.Add(New SqlParameter("@Status", SqlDbType.Char)).Value = "N "
                        .Parameters.Add(New SqlParameter("@Counter", SqlDbType.Int)).Value = 0
                        .Parameters.Add(New SqlParameter("@RecurrentDay", SqlDbType.VarChar)).Value = strRecurrentDays
                        .Parameters.Add(New SqlParameter("@NVTerminalScheduleID", SqlDbType.Int)).Value = intScheduleID
                    End With
                    ' ExecuteScalar is called only for the update's side effect. An UPDATE returns
                    ' no result set, so the returned value is Nothing and is discarded.
                    cm.ExecuteScalar()
                End Using
            End Using

        Catch ex As Exception
            ' Failures go to the console and the main form's log only. The caller gets no signal
            ' that the row was left unchanged.
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Turns the row into a movie-stop job with the fixed XML payload used for protocol 0. It does
    ''' not look up the terminal's protocol the way StopMovie does. Returns True when the update
    ''' runs. On an exception it shows the message and falls off the end, so the function returns
    ''' its default value, False.
    ''' </summary>
    Private Function DeleteMovie(ByVal intFTPID As Integer) As Boolean

        Dim strSQL As String
        Dim strParam As String

        ' The payload contains only double quotes. It can therefore sit inside the single-quoted
        ' SQL literal built below without ending it early.
        strParam = "<?xml version=""1.0"" encoding=""ISO-8859-1""?>"
        strParam &= "<parameter>"
        strParam &= "<source>../movie/stop</source>"
        strParam &= "</parameter>"

        Try
            Using cn As New SqlConnection(strDBConnection)
                cn.Open()

                strSQL = "update "
                strSQL &= "NVFTPUpload set "
                ' The enum member is concatenated as its numeric value, so the Type column
                ' receives the integer code.
                strSQL &= "Type = " & talvaTix.viewMAXDrawing.ImageType.vmMovieStop & ", "
                ' The note uses the form's intPreSelectedTerminalID, not the terminal stored on
                ' the row being changed.
                strSQL &= "Note = 'ID:" & intPreSelectedTerminalID & " - Movie stop', "
                ' GetDate() takes the start time from the database server's clock, not the
                ' client's.
                strSQL &= "DateTime_From = GetDate(), "
                strSQL &= "Status = 'N', "
                strSQL &= "Counter = 0, "
                strSQL &= "ParameterXML = '" & strParam & "' "
                strSQL &= "where ID = " & intFTPID.ToString
                Using cm As New SqlCommand(strSQL, cn)
                    cm.ExecuteNonQuery()
                End Using

            End Using
            Return True

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        End Try
    End Function

    ''' <summary>
    ''' Runs two steps on one connection. First it reads the row's start time and its terminal's
    ''' Protocol through the NVTerminal join. Then it rewrites the row as a movie-stop job whose
    ''' ParameterXML matches that protocol. Like DeleteMovie, it returns True on success and False
    ''' after showing an error.
    ''' </summary>
    Private Function StopMovie(ByVal intUploadID As Integer) As Boolean

        Dim strSQL As String
        Dim strParam As String
        Dim dateDateFrom As DateTime
        dateDateFrom = CDate(Nothing)

        ' strParam stays empty if the row is not found or if Protocol is not 0, 1 or 4. In that
        ' case ParameterXML is written as an empty string.
        strParam = ""

        Try
            Using cn As New SqlConnection(strDBConnection)
                cn.Open()

                strSQL = "select "
                strSQL &= "NVFTPUpload.DateTime_From, NVTerminal.Protocol "
                strSQL &= "from NVFTPUpload "
                strSQL &= "inner join NVTerminal "
                strSQL &= "on NVFTPUpload.NVTerminalID = NVTerminal.ID "
                strSQL &= "where NVFTPUpload.ID = " & intUploadID.ToString & " "
                Using cm As New SqlCommand(strSQL, cn)
                    Using dr As SqlDataReader = cm.ExecuteReader
                        If dr.Read Then
                            ' CDate on a NULL DateTime_From throws. Control then jumps to the
                            ' Catch block and the update never runs.
                            dateDateFrom = CDate(dr("DateTime_From"))
                            'Create ParameterXml Data
                            Select Case CInt(dr("Protocol"))
                                ' Protocol 0 gets the same stop request as DeleteMovie.
                                Case 0
                                    strParam = ""
                                    strParam &= "<?xml version=""1.0"" encoding=""ISO-8859-1""?>"
                                    strParam &= "<parameter>"
                                    strParam &= "<source>../movie/stop</source>"
                                    strParam &= "</parameter>"
                                ' Protocols 1 and 4 get a SMIL document instead. It holds a single
                                ' blank-screen reference that repeats indefinitely, so the screen
                                ' is cleared rather than sent a stop command.
                                Case 1, 4
                                    strParam = ""
                                    strParam &= "<smil>"
                                    strParam &= "<head/>"
                                    strParam &= "<body>"
                                    strParam &= "<excl repeatCount=""indefinite"">"
                                    strParam &= "<ref src=""adapi:blankScreen"" dur=""indefinite""/> "
                                    strParam &= "</excl>"
                                    strParam &= "</body>"
                                    strParam &= "</smil>"
                            End Select
                        End If
                    End Using
                End Using

                ' The update is built only after the reader's Using block has closed. Without
                ' MARS, a connection cannot run a second command while a data reader on it is
                ' still open.
                strSQL = "update "
                strSQL &= "NVFTPUpload set "
                strSQL &= "Type = " & talvaTix.viewMAXDrawing.ImageType.vmMovieStop & ", "
                strSQL &= "Note = 'ID:" & intPreSelectedTerminalID & " - Movie stop', "
                strSQL &= "DateTime_From = GetDate(), "
                strSQL &= "Status = 'N', "
                strSQL &= "Counter = 0, "
                strSQL &= "ParameterXML = '" & strParam & "' "
                strSQL &= "where ID = " & intUploadID.ToString
                Using cm As New SqlCommand(strSQL, cn)
                    cm.ExecuteNonQuery()
                End Using

            End Using
            Return True

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        End Try
    End Function

    ''' <summary>
    ''' The end date, end time and the disable-event-signage option are enabled or disabled
    ''' together, following the checkbox.
    ''' </summary>
    Private Sub chkDateTo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDateTo.CheckedChanged


        If chkDateTo.Checked = True Then
            chkDisableEventSignage.Enabled = True
            dtpDateTo.Enabled = True
            cdtTimeTo.Enabled = True
        Else
            chkDisableEventSignage.Enabled = False
            dtpDateTo.Enabled = False
            cdtTimeTo.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Every save button is hidden and disabled first, so only the selected tab's button can end up
    ''' visible. Tab indexes 0, 1 and 2 map to image, sequence and movie.
    ''' </summary>
    Private Sub tabImage_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabMedia.SelectedIndexChanged

        'Disable button save image
        btnSaveImage.Visible = False
        btnSaveImage.Enabled = False
        btnSaveSequence.Visible = False
        btnSaveSequence.Enabled = False
        btnSaveMovie.Visible = False
        btnSaveMovie.Enabled = False

        Select Case tabMedia.SelectedIndex
            Case 0
                btnSaveImage.Enabled = False
                btnSaveImage.Visible = True
                ' Mode is compared in upper case, so any casing of "update" matches. In update
                ' mode the button is enabled only when the stored job type belongs to this tab and
                ' content is loaded. For example, an existing vmMovie job viewed on tab 0 shows a
                ' visible but disabled image button.
                If Me.Mode.ToUpper = "UPDATE" Then
                    If intImageType = talvaTix.viewMAXDrawing.ImageType.vmScreen Or intImageType = talvaTix.viewMAXDrawing.ImageType.vmDefaultScreen Or intImageType = talvaTix.viewMAXDrawing.ImageType.vmPublicScreen Or intImageType = talvaTix.viewMAXDrawing.ImageType.vmPublicDefaultScreen Or intImageType = talvaTix.viewMAXDrawing.ImageType.vmManualScreen Or intImageType = talvaTix.viewMAXDrawing.ImageType.vmManualDefaultScreen Then
                        If picImage.Image IsNot Nothing Then
                            btnSaveImage.Enabled = True
                        End If
                    End If
                Else
                    ' For a new job, loaded content alone enables saving, and the end-date
                    ' checkbox is also made available.
                    If picImage.Image IsNot Nothing Then
                        btnSaveImage.Enabled = True
                        chkDateTo.Enabled = True
                    End If
                End If

            Case 1
                btnSaveSequence.Enabled = False
                btnSaveSequence.Visible = True
                If Me.Mode.ToUpper = "UPDATE" Then
                    If intImageType = talvaTix.viewMAXDrawing.ImageType.vmMultiScreen Or intImageType = talvaTix.viewMAXDrawing.ImageType.vmPublicMultiScreen Or intImageType = talvaTix.viewMAXDrawing.ImageType.vmManualMultiScreen Then
                        If lsvSlideShow.Items.Count > 0 Then
                            btnSaveSequence.Enabled = True
                        End If
                    End If
                Else
                    If lsvSlideShow.Items.Count > 0 Then
                        btnSaveSequence.Enabled = True
                        chkDateTo.Enabled = True
                    End If
                End If

            Case 2
                btnSaveMovie.Enabled = False
                btnSaveMovie.Visible = True
                If Me.Mode.ToUpper = "UPDATE" Then
                    If intImageType = talvaTix.viewMAXDrawing.ImageType.vmMovie Or intImageType = talvaTix.viewMAXDrawing.ImageType.vmMovieStop Or intImageType = talvaTix.viewMAXDrawing.ImageType.vmMovieSys Then
                        ' File.Exists returns False for an empty or nonexistent path, so the
                        ' button stays disabled until a real file is chosen.
                        If File.Exists(txtMovieFileName.Text) Then
                            btnSaveMovie.Enabled = True
                        End If
                    End If
                Else
                    If File.Exists(txtMovieFileName.Text) Then
                        btnSaveMovie.Enabled = True
                        ' Unlike the image and sequence tabs, choosing a movie for a new job
                        ' disables the end-date checkbox.
                        chkDateTo.Enabled = False
                    End If
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Reads the row's comma-separated RecurrentDay text and ticks every checkbox in grpRecurrent
    ''' whose Tag equals one of the tokens. For example, "1,3" splits to {"1","3"} and checks the
    ''' boxes tagged 1 and 3. Boxes that are already ticked are not cleared. The group stays
    ''' disabled when the row is missing or the column is NULL.
    ''' </summary>
    Private Sub ShowRecurrentDays(ByVal intFTPUploadID As Integer)

        'Create new Connection
        Dim serCommand As SqlCommand = Nothing
        Dim serConnection As SqlConnection = Nothing
        Dim serReader As SqlDataReader = Nothing

        Dim strSQL As String
        Dim l, i As Integer
        Dim strDays() As String
        Dim chkCheckbox As CheckBox
        Try

            serConnection = New SqlConnection(strDBConnection)

            ' Open Connection
            serConnection.Open()
            strSQL = "select "
            strSQL &= "RecurrentDay "
            strSQL &= "from NVFTPUpload "
            strSQL &= "where NVFTPUpload.ID = " & intFTPUploadID & " "
            serCommand = New SqlCommand(strSQL, serConnection)
            serReader = serCommand.ExecuteReader

            'Daily Schedule Script Here
            grpRecurrent.Enabled = False
            If serReader.Read Then
                If Not IsDBNull(serReader("RecurrentDay")) Then
                    ' Tokens are compared exactly as split, so a value such as "1, 3" yields " 3",
                    ' which matches no Tag.
                    strDays = Split(serReader("RecurrentDay").ToString, ",")
                    For i = 0 To UBound(strDays)
                        chkCheckbox = New CheckBox
                        For l = 0 To grpRecurrent.Controls.Count - 1
                            ' The test is on the exact type name, so only plain CheckBox controls
                            ' are considered, not subclasses.
                            If grpRecurrent.Controls(l).GetType.ToString = ("System.Windows.Forms.CheckBox") Then
                                ' Assigning a Control to a CheckBox variable compiles only because
                                ' Option Strict is Off.
                                chkCheckbox = grpRecurrent.Controls(l)
                                ' A checkbox whose Tag is Nothing throws here, which ends the load
                                ' through the Catch block.
                                If chkCheckbox.Tag.ToString = strDays(i) Then
                                    chkCheckbox.Checked = True
                                End If
                            End If
                        Next
                        chkCheckbox = Nothing
                    Next
                    grpRecurrent.Enabled = True
                End If
            End If

            'Close reader
            serReader.Close()

            'Close Connection
            serConnection.Close()

            'Free Resources
            serCommand.Dispose()
            serConnection.Dispose()

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "General Error")
        Finally
            ' On the success path these objects were already closed and disposed. ADO.NET accepts
            ' the repeated Close and Dispose calls.
            If serReader IsNot Nothing Then serReader.Close()
            If serCommand IsNot Nothing Then serCommand.Dispose()
            If serConnection IsNot Nothing Then serConnection.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Loads every image of the row's sequence in SequenceOrder. Each one is added both to
    ''' lsvSlideShow and, rotated, to seqSequence, and the blending type and interval are then
    ''' shown. seqSequence is appended to, not cleared, here. A list row's index matches its
    ''' seqSequence entry only if that collection is empty on entry.
    ''' </summary>
    Private Sub FillSequenceList(ByVal intFTPUploadID As Integer)

        'Create new Connection
        Dim serCommand As SqlCommand = Nothing
        Dim serConnection As SqlConnection = Nothing
        Dim serReader As SqlDataReader = Nothing

        Dim strSQL As String
        Dim seqSeq As New viewMAXSequence.SequenceItems
        Dim btByte() As Byte
        Dim msData As MemoryStream
        Dim intInterval As Integer

        Try

            'Set SELECT Statement
            strSQL = "select "
            strSQL &= "NVImages.ID ImageID, NVImages.Name ImageName, "
            strSQL &= "SequenceOrder, Image, Rotate, "
            strSQL &= "NVSequences.ID as SequenceID, BlendingType, Interval, "
            strSQL &= "NVFTPUpload.Type JobType "
            strSQL &= "from NVSequences, NVImages, NVTerminal, NVFTPUpload "
            strSQL &= "where NVFTPUpload.NVSequenceID = NVSequences.ID "
            strSQL &= "and NVImages.NVSequenceID = NVSequences.ID "
            strSQL &= "and NVImages.NVTerminalID = NVTerminal.ID "
            strSQL &= "and NVFTPUpload.ID = " & intFTPUploadID & " "
            strSQL &= "order by NVImages.SequenceOrder "

            'Create new Connection
            serConnection = New SqlConnection(strDBConnection)

            ' Open Connection
            serConnection.Open()

            'Create new Command
            serCommand = New SqlCommand(strSQL, serConnection)

            'Populate Reader
            serReader = serCommand.ExecuteReader

            ' The list is emptied before reading, so calling again with another ID does not mix
            ' sequences in the list.
            lsvSlideShow.Clear()
            Do While serReader.Read

                'Clear Bitmap object
                seqSeq = New viewMAXSequence.SequenceItems

                ' These form fields are overwritten on every row, so after the loop they hold the
                ' last row's values.
                intSequenceID = CInt(serReader("SequenceID"))
                intBlendingTypeID = CInt(serReader("BlendingType"))
                intInterval = CInt(serReader("Interval"))
                intRotate = CInt(serReader("Rotate"))

                itmListItem = New ListViewItem
                With itmListItem

                    ' Rotations 1 and 3 turn the picture by 90 degrees and swap its orientation,
                    ' so they use the second list icon. Rotations 0 and 2 use the first.
                    If CInt(serReader("rotate")) = 0 Or CInt(serReader("rotate")) = 2 Then
                        .ImageIndex = 0
                    End If
                    If CInt(serReader("rotate")) = 1 Or CInt(serReader("rotate")) = 3 Then
                        .ImageIndex = 1
                    End If
                    ' For a ListView item, SubItems(0) is the item's own text. Setting it below
                    ' therefore replaces the ImageID with ImageName. After the three Adds the four
                    ' subitems hold ImageName, ImageID, SequenceOrder and an empty string.
                    .Text = serReader("ImageID").ToString
                    .SubItems.Add("")
                    .SubItems(0).Text = serReader("ImageName").ToString
                    .SubItems.Add("")
                    .SubItems(1).Text = serReader("ImageID").ToString
                    .SubItems.Add("")
                    .SubItems(2).Text = serReader("SequenceOrder").ToString
                End With
                lsvSlideShow.Items.Add(itmListItem)

                'Required Code to Rotate 
                'Load Image from database
                btByte = CType(serReader("Image"), Byte())
                msData = New MemoryStream(btByte)
                ' GDI+ needs the stream to stay open for the bitmap's lifetime. Setting msData to
                ' Nothing later only drops the variable's reference and does not close the stream.
                picSequenceTemp.Image = System.Drawing.Bitmap.FromStream(msData)

                If picSequenceTemp.Image IsNot Nothing Then
                    ' RotateFlip changes the image in place. Rotate 1 turns 270 degrees clockwise,
                    ' 2 turns 180 and 3 turns 90.
                    Select Case intRotate
                        Case 0
                        Case 1
                            picSequenceTemp.Image.RotateFlip(RotateFlipType.Rotate270FlipNone)
                        Case 2
                            picSequenceTemp.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
                        Case 3
                            picSequenceTemp.Image.RotateFlip(RotateFlipType.Rotate90FlipNone)
                    End Select
                End If

                seqSeq.Name = serReader("ImageName").ToString
                ' The slide holds the same Image object as picSequenceTemp. The next row assigns a
                ' new image to the picture box, so slides stored earlier keep their own bitmaps.
                seqSeq.Bitmap = picSequenceTemp.Image

                'Add Slides to an temporary object
                seqSequence.Add(seqSeq)

                ' Free Resources
                '---------------------------------
                btByte = Nothing
                msData = Nothing

            Loop

            ' When the query returns no rows, the blending type keeps its previous value and
            ' intInterval is still 0, so the textbox shows "0".
            FindItemByID(cboBlendingTypes, intBlendingTypeID)
            txtInterval.Text = intInterval.ToString

            'Close reader
            serReader.Close()

            'Close Connection
            serConnection.Close()

            'Free Resources
            serCommand.Dispose()
            serConnection.Dispose()

            ' Selecting and focusing the first row only happens when at least one slide was
            ' loaded.
            If lsvSlideShow.Items.Count > 0 Then
                'Highlight first line
                lsvSlideShow.Items(0).Selected = True
                lsvSlideShow.Items(0).Focused = True
                lsvSlideShow.Select()
            End If

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "General Error")
        Finally
            If serReader IsNot Nothing Then serReader.Close()
            If serCommand IsNot Nothing Then serCommand.Dispose()
            If serConnection IsNot Nothing Then serConnection.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Shows the single image linked to the upload row in the image tab's preview. The row's
    ''' rotation code is stored in intRotate, but the image is displayed here exactly as stored.
    ''' </summary>
    Private Sub LoadImage(ByVal intFTPUploadID As Integer)
        'Declaration
        Dim strSQL As String
        Dim btByte() As Byte
        Dim msData As MemoryStream

        ' Execute Sql Query
        '-----------------------
        Try
            Using cn As New SqlConnection(strDBConnection)

                ' Open Connection
                cn.Open()

                ' Create Sql query
                strSQL = "select "
                strSQL &= "Image, Rotate,  "
                strSQL &= "NVFTPUpload.Type ImageType "
                strSQL &= "from NVImages, NVTerminal, NVFTPUpload "
                strSQL &= "where NVFTPUpload.NVImageID = NVImages.ID "
                strSQL &= "and NVImages.NVTerminalID = NVTerminal.ID "
                strSQL &= "and NVFTPUpload.ID = " & intFTPUploadID & " "

                Using cm As New SqlCommand(strSQL, cn)
                    Using dr As SqlDataReader = cm.ExecuteReader
                        If dr.Read Then

                            'Required Code to Rotate 
                            btByte = CType(dr("Image"), Byte())
                            msData = New MemoryStream(btByte)
                            intRotate = CInt(dr("Rotate"))
                            'Create an Image object.
                            PreviewImage(picImage, panShowImage, msData)
                        End If
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' Only the first row is read. If the upload has no matching image, nothing is shown
            ' and no message appears.
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub

    ''' <summary>
    ''' Shows, in the movie tab's preview, the image of the terminal's most recent job that started
    ''' before StartDateTime. An intTerminalID of -1 means the terminal is taken from the given
    ''' upload row instead.
    ''' </summary>
    Public Sub LoadLastImage(ByVal intFTPUploadID As Integer, ByVal intTerminalID As Integer, ByVal StartDateTime As Date)
        Dim strSQL As String
        Dim btByte() As Byte
        Dim msData As MemoryStream

        ' Execute Sql Query
        '-----------------------
        Try
            Using cn As New SqlConnection(strDBConnection)

                ' Open Connection
                cn.Open()

                ' Create Sql query
                strSQL = "select "
                strSQL &= "NVImages.Image "
                strSQL &= "from NVImages "
                strSQL &= "inner join NVFTPUpload "
                strSQL &= "on NVImages.ID = NVFTPUpload.NVImageID "
                strSQL &= "inner join NVTerminal "
                strSQL &= "on NVTerminal.ID = NVFTPUpload.NVTerminalID "
                If intTerminalID = -1 Then
                    strSQL &= "where NVTerminal.ID in "
                    strSQL &= "(select NVTerminalID from NVFTPUpload where ID = " & intFTPUploadID & ") "
                    ' CONVERT style 120 produces "yyyy-mm-dd hh:mi:ss", the same layout as the
                    ' Format pattern. Comparing the two strings therefore orders by time. The
                    ' comparison is strict, so a job starting in that same second is excluded.
                    strSQL &= "and CONVERT(varchar,NVFTPUpload.DateTime_From,120 ) < '" & Format(StartDateTime, "yyyy-MM-dd HH:mm:ss") & "' "
                    strSQL &= "order by DateTime_From desc "


                Else
                    strSQL &= "where NVTerminal.ID = " & intTerminalID & " "
                    strSQL &= "and CONVERT(varchar,NVFTPUpload.DateTime_From,120 ) < '" & Format(StartDateTime, "yyyy-MM-dd HH:mm:ss") & "' "
                    strSQL &= "order by DateTime_From desc "

                End If

                Using cm As New SqlCommand(strSQL, cn)
                    Using dr As SqlDataReader = cm.ExecuteReader

                        ' Rows are sorted newest first, so reading one row yields the latest
                        ' earlier image. A NULL image leaves the preview unchanged.
                        If dr.Read Then

                            If Not IsDBNull(dr("Image")) Then
                                'Required Code to Rotate 
                                btByte = CType(dr("Image"), Byte())
                                msData = New MemoryStream(btByte)

                                'Create an Image object.
                                PreviewImage(picMovie, panShowMovie, msData)
                            End If
                        End If
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub

    ''' <summary>
    ''' Loads the bitmap into the picture box and centres the box inside the panel without resizing
    ''' it. StretchImage then fits the image to the box's current size. The box is hidden while it
    ''' changes and shown again at the end.
    ''' </summary>
    Private Sub PreviewImage(ByRef picPicture As PictureBox, ByVal panPanel As Panel, ByVal ms As MemoryStream)
        With picPicture
            .Visible = False
            .SizeMode = PictureBoxSizeMode.StretchImage
            .Image = Bitmap.FromStream(ms)
            .BorderStyle = BorderStyle.Fixed3D
            ' Int rounds down. A 400-wide panel with a 250-wide box gives Left = 75. A box wider
            ' than the panel gets a negative offset, for example 300 - 401 gives -50.5, which
            ' becomes -51.
            .Left = Int((panPanel.Size.Width - .Size.Width) / 2)
            .Top = Int((panPanel.Size.Height - .Size.Height) / 2)
            .Visible = True
        End With
    End Sub

    ''' <summary>
    ''' Displays an already rotated slide from seqSequence, centred in its panel the same way
    ''' PreviewImage centres a picture. An index outside the collection throws and is reported
    ''' through the message box.
    ''' </summary>
    Private Sub ShowSequenceImage(ByVal index As Integer)

        Try

            With picSequenceImage
                .Visible = False
                .SizeMode = PictureBoxSizeMode.StretchImage
                .Image = seqSequence(index).Bitmap
                .BorderStyle = BorderStyle.Fixed3D
                .Left = Int((panSequenceImage.Size.Width - .Size.Width) / 2)
                .Top = Int((panSequenceImage.Size.Height - .Size.Height) / 2)
                .Visible = True
            End With

        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub

    ''' <summary>
    ''' Copies the movie record linked to the upload row into the movie fields and controls. The
    ''' path, network flag and URL are kept in the Old variables so later code can compare them with
    ''' the user's edits. A NULL in X, Y, Width, Height, Loop, Sound, Local or FullScreen makes a
    ''' conversion throw, leaving the remaining controls unset.
    ''' </summary>
    Private Sub LoadMovie(ByVal intFTPUploadID As Integer)

        Dim strSQL As String

        Try
            Using cn As New SqlConnection(strDBConnection)
                cn.Open()
                strSQL = "select "
                strSQL &= "NVMovies.ID as MovieID, NVMovies.Name as MovieName, "
                strSQL &= "PhysicalPath, Local, URL, Rotate, X, Y, Width, Height, Loop, Sound, Buffer, FullScreen, "
                strSQL &= "NVFTPUpload.Type ImageType "
                strSQL &= "from NVMovies, NVFTPUpload "
                strSQL &= "where NVFTPUpload.NVMovieID = NVMovies.ID "
                strSQL &= "and NVFTPUpload.ID = " & intFTPUploadID & " "
                Using cm As New SqlCommand(strSQL, cn)
                    Using dr As SqlDataReader = cm.ExecuteReader
                        If dr.Read Then
                            intSelectedMovieID = CInt(dr("MovieID"))
                            strMovieFileName = dr("MovieName").ToString
                            strMoviePhysicalPath = dr("PhysicalPath").ToString
                            strOldMoviePhysicalPath = strMoviePhysicalPath
                            txtMovieFileName.Text = strMovieFileName

                            intMovieX = CInt(dr("X"))
                            intMovieY = CInt(dr("Y"))
                            intMovieWidth = CInt(dr("Width"))
                            intMovieHeight = CInt(dr("Height"))

                            labMoviePositionX.Text = intMovieX.ToString
                            labMoviePositionY.Text = intMovieY.ToString
                            labMovieWidth.Text = intMovieWidth.ToString
                            labMovieHeight.Text = intMovieHeight.ToString
                            ' ToString on a DBNull value gives an empty string, so a NULL buffer
                            ' or URL shows as blank rather than throwing.
                            txtMovieBuffer.Text = dr("Buffer").ToString

                            'bolOldNetSource used to track network parameter changed
                            bolOldNetSource = Not CBool(dr("Local"))
                            strOldHTTPMovieURL = dr("URL").ToString

                            If bolOldNetSource Then
                                chkNetSource.Checked = True
                            Else
                                chkNetSource.Checked = False
                            End If

                            'Rotation parameter can be changed on the fly
                            If Not IsDBNull(dr("Rotate")) Then
                                ' When Rotate is NULL, intRotate keeps whatever value it held
                                ' before this call.
                                intRotate = CInt(dr("Rotate"))
                            End If

                            If CBool(dr("Loop")) Then
                                chkMovieLoop.Checked = True
                            Else
                                chkMovieLoop.Checked = False
                            End If
                            If CBool(dr("Sound")) Then
                                chkMovieSound.Checked = True
                            Else
                                chkMovieSound.Checked = False
                            End If

                            If CBool(dr("FullScreen")) Then
                                ' Exactly one of the two option buttons is set, so the layout
                                ' choice always reflects the stored flag.
                                radMovieFullScreen.Checked = True
                            Else
                                radMovieTemplate.Checked = True
                            End If

                            'Extract file extension
                            strMovieExtension = Path.GetExtension(strMovieFileName)

                        End If
                    End Using
                End Using
            End Using
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub

End Class
