' Handles the movie part of the direct display form: choosing a movie file, fingerprinting it with
' an MD5 hash, storing its settings in NVMovies and queuing an NVFTPUpload row that carries
' terminal parameter XML. btnSelectMovie_Click hashes the chosen file and either reuses the stored
' name when NVMovies already has that hash or finds a free name under frmMain.strHTTPPhysicalPath.
' It leaves the source path, extension, hash and target path in shared form fields.
' btnSaveMovie_Click then calls AddMovie, which reads those fields and the layout labels, and
' copies the file to the target path when the hash was new or the target is missing. UpdateMovie
' rewrites an existing row from the same fields, and the two TextChanged handlers keep saving
' possible only while a file name or URL is present.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Security.Cryptography

Imports talvaTix
Imports talvaTix.viewMAXDrawing


Partial Public Class frmDirectDisplayAccess
    Inherits System.Windows.Forms.Form


#Region "Property declaration"

    ' terminal dialog

    ' movie properties

    ' database


#End Region

#Region "Controls"

#End Region


#Region "Movie"

#Region "Movie - select movie file to be uploaded"

    ''' <summary>
    ''' Lets the user pick a local movie and works out the name and server path it will be stored
    ''' under. It fills strMovieSource, strMovieExtension, strMD5MovieFileHash and
    ''' strMoviePhysicalPath, which AddMovie and btnSaveMovie_Click read later.
    ''' </summary>
    Private Sub btnSelectMovie_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectMovie.Click

        Dim intFileCounter As Integer
        Dim strTextFileNameWithoutPath As String
        Dim strTextFileName As String
        Dim strTextFileExtension As String
        Dim strFileExists As String
        Dim ex As Exception

        Try

            ' The panel is locked while the dialog is open. It is re-enabled after the Try block,
            ' so an error does not leave it locked.
            panMovie.Enabled = False

            ' Numbering starts at 1, so the first alternative name tried is "name(1).ext".
            intFileCounter = 1
            chkStreaming.Checked = False
            chkNetSource.Checked = False

            With OpenFileDialog1
                .RestoreDirectory = False      ' True = save and restore working directory
                .FileName = ""
                ' "*.mp*" matches any extension that starts with "mp", for example .mp4 or .mpg.
                .Filter = "Movie Files (*.avi;*.flv;*.mov;*.mp*;*.wmv)|*.avi;*.flv;*.mov;*.mp*;*.wmv"
                .FilterIndex = 1
            End With

            If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                strMovieSource = OpenFileDialog1.FileName
                strTextFileNameWithoutPath = IO.Path.GetFileNameWithoutExtension(strMovieSource)
                strTextFileExtension = IO.Path.GetExtension(strMovieSource)
                strMovieExtension = strTextFileExtension
                ' The hash is taken from the source file before any name is chosen, so an
                ' identical file is recognised even if it has a different name.
                strMD5MovieFileHash = CreateMD5FileHash(strMovieSource)
                txtMovieFileName.Text = IO.Path.GetFileName(strMovieSource)

                ' Movie file name exists?
                strFileExists = CheckMovieFileHash(strMD5MovieFileHash)
                ' A non-empty result means NVMovies already holds a movie with this hash. Its
                ' stored Name is shown and the collision loop is skipped.
                If strFileExists <> "" Then
                    txtMovieFileName.Text = IO.Path.GetFileName(strFileExists)
                Else
                    ' The existence check uses the underscore form, but the text keeps the
                    ' original spaces. Example: "my clip.avi" when "my_clip.avi" exists becomes
                    ' "my clip(1).avi", and then "my_clip(1).avi" is checked. This repeats until a
                    ' free name is found.
                    Do While (IO.File.Exists(IO.Path.Combine(frmMain.strHTTPPhysicalPath, Replace(txtMovieFileName.Text, " ", "_"))))
                        txtMovieFileName.Text = strTextFileNameWithoutPath & "(" & intFileCounter.ToString & ")" & strTextFileExtension
                        intFileCounter = intFileCounter + 1
                    Loop
                End If

                ' The target path is built from the final displayed name with spaces turned into
                ' underscores. It replaces the path CheckMovieFileHash may have set a few lines
                ' earlier.
                strMoviePhysicalPath = IO.Path.Combine(frmMain.strHTTPPhysicalPath, Replace(txtMovieFileName.Text, " ", "_"))
                chkStreaming.Checked = False
                chkMovieLoop.Checked = True
                btnSelectMovie.Enabled = True   ' used by Modify
            End If
            OpenFileDialog1.Dispose()

        Catch ex
            ' Only the message is shown; the fields set before the failure keep their values.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")

        End Try
        panMovie.Enabled = True

    End Sub

#End Region

#Region "Movie - save"

    ''' <summary>
    ''' Saves the movie entered on the form. In ADD mode it records the movie and upload through
    ''' AddMovie and copies the file when needed; in every mode it then resets the form and
    ''' refreshes the upload list.
    ''' </summary>
    Private Sub btnSaveMovie_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveMovie.Click

        Me.Cursor = Cursors.WaitCursor
        ' The save button is both disabled and hidden, which blocks a second click while saving.
        ' It comes back only in the Catch block; after a successful save it stays hidden.
        btnSaveMovie.Enabled = False
        btnSaveMovie.Visible = False

        Try
            ' The start date is parsed from the date picker text joined to the time text. A value
            ' CDate cannot parse throws straight into the Catch block, before anything is written.
            datStartDate = CDate(dtpDateFrom.Text & " " & cdtTimeFrom.Text)
            ' The URL is normalised before AddMovie stores it and places it in the parameter XML:
            ' backslashes become forward slashes and spaces become underscores.
            txtHTTPMovieURL.Text = Replace(txtHTTPMovieURL.Text, "\", "/")
            txtHTTPMovieURL.Text = Replace(txtHTTPMovieURL.Text, " ", "_")


            ' Only ADD mode writes anything here; other modes just run the cleanup that follows.
            If Mode.ToUpper = "ADD" Then

                ' strMovieFileName is the shared value AddMovie writes as the Name column and uses
                ' as the SMIL file reference.
                strMovieFileName = txtMovieFileName.Text
                ' Or evaluates both operands, so AddMovie always runs in ADD mode. File.Exists is
                ' evaluated afterwards, against a path AddMovie may have replaced with a stored
                ' one. The copy happens when the hash was new or that path is missing, and only if
                ' a file name was chosen.
                If (AddMovie(intPreSelectedTerminalID) Or (File.Exists(strMoviePhysicalPath) = False)) AndAlso Not txtMovieFileName.Text = "" Then

                    ' File.Copy without an overwrite flag throws if the target already exists;
                    ' that exception is reported by the Catch below.
                    File.Copy(strMovieSource, strMoviePhysicalPath)

                End If

            End If

            ' update buttons
            If cboSelectDisplay.SelectedIndex > 0 Then btnNew.Enabled = True

            ' disable form fields
            EnableFields(False)
            ' The form is cleared only after a successful save; on failure the entered values stay
            ' for a retry.
            ClearForm()

            ' update listview with FTP details and disable buttons
            FillFTPuploadListView()

            ' enable lhs (slide control)
            panLeft.Enabled = True
            ' After saving, control returns to the slide list on the left, and the movie editor on
            ' the right is locked.
            panRight.Enabled = False

        Catch ex As Exception
            ' No transaction spans the work above. A failure after AddMovie's first insert leaves
            ' that NVMovies row in place while the button returns for another attempt.
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "General Error")
            btnSaveMovie.Visible = True
            btnSaveMovie.Enabled = True

        Finally
            Me.Cursor = Cursors.Default

        End Try

    End Sub

#End Region

#Region "Movie - create MD5 file hash"

    ''' <summary>
    ''' Streams the file read-only through MD5 and returns the digest as 32 uppercase hex
    ''' characters. If the file cannot be opened or read, it shows the error and returns an empty
    ''' string.
    ''' </summary>
    Public Function CreateMD5FileHash(ByVal strFile As String) As String


        Dim MD5 As MD5CryptoServiceProvider = New MD5CryptoServiceProvider      ' used to create hash
        Dim ByteHash As Byte()                  ' byte output returned from Hash.ComputeHash
        Dim ex As Exception

        ' Compute the file's hash
        Try
            ' FileShare.Read lets other readers keep the file open while it is hashed. The 8192
            ' value is the stream's buffer size in bytes.
            Dim MyFile As FileStream = New FileStream(strFile, FileMode.Open, FileAccess.Read, FileShare.Read, 8192)
            ' The return value of ComputeHash is not used; the same digest is read from MD5.Hash
            ' afterwards.
            MD5.ComputeHash(MyFile)
            MyFile.Close()
            ' fill the byte type array with hash values
            ByteHash = MD5.Hash
            ' BitConverter gives "0A-FF-..."; the hyphens are removed so the value matches the
            ' stored FileHash format.
            ' And finally return the file's hash
            ' value as hex values without hyphens
            CreateMD5FileHash = Replace(BitConverter.ToString(ByteHash), "-", "")

        Catch ex
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "General Error")
            Return ""

        End Try

    End Function

#End Region

#Region "Movie - check file hash"

    ''' <summary>
    ''' Looks up a movie by hash and returns its Name, or an empty string when no row matches or the
    ''' query fails. When a row is found it also overwrites the shared strMoviePhysicalPath with
    ''' that row's PhysicalPath, and callers see that change.
    ''' </summary>
    Private Function CheckMovieFileHash(ByVal strFileHash As String) As String

        Dim strError As String
        Dim strMovieFileName As String = ""

        Try

            ' get movie url & file type variable
            Using oSqlConnection As New SqlClient.SqlConnection(strDBConnection)
                oSqlConnection.Open()

                ' Despite its name, strError holds the SQL text; the hash is passed as a parameter
                ' rather than spliced into it.
                strError = "select Name, PhysicalPath "
                strError = strError & "from NVMovies "
                strError = strError & "where FileHash = @FileHash"

                Using oSqlCommand As New SqlClient.SqlCommand(strError, oSqlConnection)
                    oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@FileHash", SqlDbType.VarChar)).Value = strFileHash
                    Using dtrMovie As SqlDataReader = oSqlCommand.ExecuteReader

                        ' Only the first matching row is used if several share the same hash.
                        If dtrMovie.Read Then
                            strMovieFileName = dtrMovie("Name").ToString
                            strMoviePhysicalPath = dtrMovie("PhysicalPath").ToString
                        End If

                    End Using
                End Using

            End Using

        Catch ex As Exception
            ' The error is reported and swallowed. The caller then gets an empty string, which it
            ' treats the same as an unknown hash.
            System.Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")

        End Try

        ' return movie file name
        Return strMovieFileName

    End Function

#End Region

#Region "Movie - get terminal protocol"

    ''' <summary>
    ''' Returns the Protocol value stored for the terminal. It returns -1 when no row matches or the
    ''' query or conversion fails, and AddMovie's protocol Select then builds no parameter XML.
    ''' </summary>
    Private Function GetTerminalProtocol(ByVal intTerminalID As Integer) As Integer

        Dim strError As String
        Dim intProtocol As Integer = -1

        Try

            ' get terminal protocol
            Using oSqlConnection As New SqlClient.SqlConnection(strDBConnection)
                oSqlConnection.Open()

                strError = "select Protocol  "
                strError = strError & "from NVTerminal "
                strError = strError & "where ID = @ID "

                Using oSqlCommand As New SqlClient.SqlCommand(strError, oSqlConnection)
                    oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@ID", SqlDbType.Int)).Value = intTerminalID
                    Using dtrMovie As SqlDataReader = oSqlCommand.ExecuteReader

                        If dtrMovie.Read Then
                            ' The value is turned into a string and then implicitly converted to
                            ' Integer. If it is not numeric, the exception leaves intProtocol at
                            ' -1.
                            intProtocol = dtrMovie("Protocol").ToString
                        End If

                    End Using
                End Using

            End Using

        Catch ex As Exception
            System.Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        End Try

        ' return terminal protocol
        Return intProtocol

    End Function

#End Region

#Region "Movie - add to database and create parameter xml"

    ''' <summary>
    ''' Inserts the NVMovies row, builds the terminal parameter XML for the terminal's protocol, and
    ''' queues an NVFTPUpload row. Errors are shown and passed on to the caller. The return value reflects
    ''' only the hash lookup made before the insert.
    ''' </summary>
    Private Function AddMovie(ByVal intTerminalID As Integer) As Boolean

        ' This flag ends up True when the hash lookup finds no existing row, and that value is
        ' what the function returns.
        Dim blnMovieFileNameExists As Boolean = False
        Dim blnLocal As Boolean
        Dim intMovieRotate As Integer
        Dim blnLoop As Boolean
        Dim blnSound As Boolean
        Dim blnFullScreen As Boolean
        Dim intMovieID As Integer
        Dim intPositionX As Integer
        Dim intPositionY As Integer
        Dim strMovieURL As String
        Dim intResolutionX As Integer
        Dim intResolutionY As Integer

        Dim strError As String
        Dim strParameterXml As String = ""
        Dim strMovieFile As String

        ' local
        If chkNetSource.Checked Then
            blnLocal = False
        Else
            blnLocal = True
        End If

        ' loop
        If chkMovieLoop.Checked Then
            blnLoop = True
        Else
            blnLoop = False
        End If

        ' rotate
        Select Case intRotate
            Case 0
                intMovieRotate = MovieRotate.vmRotate0FlipNone
            Case 1
                intMovieRotate = MovieRotate.vmRotate90FlipNone
            Case 3
                intMovieRotate = MovieRotate.vmRotate270FlipNone
            Case 2
                intMovieRotate = MovieRotate.vmRotate180FlipNone
        End Select

        ' sound
        If chkMovieSound.Checked Then
            blnSound = True
        Else
            blnSound = False
        End If

        ' fullscreen
        If radMovieFullScreen.Checked Then
            blnFullScreen = True
        Else
            blnFullScreen = False
        End If

        Try

            Using oSqlConnection As New SqlClient.SqlConnection(strDBConnection)
                oSqlConnection.Open()

                ' movie file hash not yet known?
                If CheckMovieFileHash(strMD5MovieFileHash) = "" Then
                    blnMovieFileNameExists = True
                Else
                    blnMovieFileNameExists = False
                End If

                ' insert values into database
                strError = "insert "
                strError = strError & "into NVMovies "
                strError = strError & "(Name, PhysicalPath, Local, URL, Rotate, X, Y, Width, Height, Loop, Sound, Buffer, FileHash, FullScreen) "
                strError = strError & "values "
                strError = strError & "(@Name, @PhysicalPath, @Local, @URL, @Rotate, @X, @Y, @Width, @Height, @Loop, @Sound, @Buffer, @FileHash, @FullScreen) "
                ' The trailing select returns the new row's identity. ExecuteScalar below reads it
                ' as the first column of the first row.
                strError = strError & "select ID from NVMovies where ID = @@IDENTITY"

                ' get movie url & file type variable
                Using oSqlCommand As New SqlClient.SqlCommand(strError, oSqlConnection)
                    With oSqlCommand
                        .Parameters.Add(New SqlClient.SqlParameter("@Name", SqlDbType.VarChar)).Value = strMovieFileName
                        .Parameters.Add(New SqlClient.SqlParameter("@PhysicalPath", SqlDbType.VarChar)).Value = strMoviePhysicalPath
                        .Parameters.Add(New SqlClient.SqlParameter("@Local", SqlDbType.Bit)).Value = blnLocal
                        .Parameters.Add(New SqlClient.SqlParameter("@URL", SqlDbType.VarChar)).Value = txtHTTPMovieURL.Text
                        .Parameters.Add(New SqlClient.SqlParameter("@Rotate", SqlDbType.Int)).Value = intMovieRotate
                        ' Position and size come from label text through CInt. Non-numeric text
                        ' throws, and the exception is passed on to the caller.
                        .Parameters.Add(New SqlClient.SqlParameter("@X", SqlDbType.Int)).Value = CInt(labMoviePositionX.Text)
                        .Parameters.Add(New SqlClient.SqlParameter("@Y", SqlDbType.Int)).Value = CInt(labMoviePositionY.Text)
                        .Parameters.Add(New SqlClient.SqlParameter("@Width", SqlDbType.Int)).Value = CInt(labMovieWidth.Text)
                        .Parameters.Add(New SqlClient.SqlParameter("@Height", SqlDbType.Int)).Value = CInt(labMovieHeight.Text)
                        .Parameters.Add(New SqlClient.SqlParameter("@Loop", SqlDbType.Bit)).Value = blnLoop
                        .Parameters.Add(New SqlClient.SqlParameter("@Sound", SqlDbType.Bit)).Value = blnSound
                        .Parameters.Add(New SqlClient.SqlParameter("@Buffer", SqlDbType.Int)).Value = CInt(txtMovieBuffer.Text)
                        .Parameters.Add(New SqlClient.SqlParameter("@FileHash", SqlDbType.VarChar)).Value = strMD5MovieFileHash
                        .Parameters.Add(New SqlClient.SqlParameter("@FullScreen", SqlDbType.Bit)).Value = blnFullScreen
                    End With

                    ' get movie ID
                    intMovieID = CInt(oSqlCommand.ExecuteScalar)

                End Using

                ' set resolution, position x and y
                ' sets position x and y, resolution x and y
                Select Case intMovieRotate
                    ' Example: on a 1920x1080 screen, a movie at X=100, Y=50, width 640 becomes
                    ' resolution 1080x1920, PositionX 50 and PositionY 1920-640-100 = 1180.
                    Case MovieRotate.vmRotate270FlipNone
                        intResolutionX = labResVertical.Text
                        intResolutionY = labResHorizontal.Text
                        intPositionX = labMoviePositionY.Text
                        intPositionY = (CInt(labResHorizontal.Text) - CInt(labMovieWidth.Text) - CInt(labMoviePositionX.Text))
                    ' Example: on a 1920x1080 screen, a movie at X=100, Y=50, height 360 becomes
                    ' resolution 1080x1920, PositionX 1080-360-50 = 670 and PositionY 100.
                    Case MovieRotate.vmRotate90FlipNone
                        intResolutionX = labResVertical.Text
                        intResolutionY = labResHorizontal.Text
                        intPositionX = (CInt(labResVertical.Text) - CInt(labMovieHeight.Text) - CInt(labMoviePositionY.Text))
                        intPositionY = labMoviePositionX.Text
                    ' No rotation and 180 degrees keep the screen resolution and the movie
                    ' position as entered.
                    Case Else
                        intResolutionX = labResHorizontal.Text
                        intResolutionY = labResVertical.Text
                        intPositionX = labMoviePositionX.Text
                        intPositionY = labMoviePositionY.Text
                End Select

                ' create movie parameter XML to be uploaded to terminal as ppl script
                ' write interface command parameters into xml file
                Select Case GetTerminalProtocol(intTerminalID)
                    ' 0 = ftp
                    Case 0
                        ' set movie url & file type variable
                        If chkNetSource.Checked Then
                            strMovieFile = txtHTTPMovieURL.Text
                        Else
                            ' A local movie is referenced by its new database ID, for example ID
                            ' 42 with ".avi" gives "../movie/movie42.avi". The new ID therefore
                            ' has to be read before this step.
                            strMovieFile = "../movie/movie" & intMovieID & strMovieExtension
                        End If

                        ' The FTP parameter file receives rotation, buffer, sound and frame rate.
                        ' The SMIL file built for protocols 1 and 4 receives only loop, geometry
                        ' and the file reference.
                        Dim xmlFTPMovieParameterFile As New talvaTix.xmlMovie.FTPParameterFile( _
                                                                                                blnLoop, _
                                                                                                intResolutionX, _
                                                                                                intResolutionY, _
                                                                                                intPositionX, _
                                                                                                intPositionY, _
                                                                                                intMovieRotate, _
                                                                                                CInt(labMovieWidth.Text), _
                                                                                                CInt(labMovieHeight.Text), _
                                                                                                CInt(txtMovieBuffer.Text), _
                                                                                                blnSound, _
                                                                                                intMovieFPS, _
                                                                                                strMovieFile)
                        ' set return value
                        strParameterXml = xmlFTPMovieParameterFile.Create

                        ' 1 = belvara
                    Case 1, 4
                        ' set movie url & file type variable
                        If chkNetSource.Checked Then
                            strMovieFile = txtHTTPMovieURL.Text
                        Else
                            ' Unlike the FTP case, SMIL terminals get the stored file name itself
                            ' rather than an ID-based path.
                            strMovieFile = strMovieFileName
                        End If

                        Dim xmlSMILMovieParameterFile As New talvaTix.xmlMovie.SMILParameterFile( _
                                                                                                blnLoop, _
                                                                                                intResolutionX, _
                                                                                                intResolutionY, _
                                                                                                intPositionX, _
                                                                                                intPositionY, _
                                                                                                CInt(labMovieWidth.Text), _
                                                                                                CInt(labMovieHeight.Text), _
                                                                                                strMovieFile)
                        ' set return value
                        strParameterXml = xmlSMILMovieParameterFile.Create

                End Select

                ' CheckRecurrentDay runs just before the insert that binds strRecurrentDays to
                ' @RecurrentDay.
                CheckRecurrentDay()

                ' write to ftp upload database
                strError = "insert "
                strError = strError & "into NVFTPUpload "
                strError = strError & "(DateTime_From, NVTerminalID, NVMovieID, "
                strError = strError & "Type, Status, Note, Counter, RecurrentDay, ParameterXML) "
                strError = strError & "values "
                strError = strError & "(@DateTime_From, @NVTerminalID, @NVMovieID, "
                strError = strError & "@Type, @Status, @Note, @Counter, @RecurrentDay, @ParameterXML); "
                strError = strError & "select ID from NVFTPUpload where ID = @@IDENTITY "

                Using oSqlCommand As New SqlClient.SqlCommand(strError, oSqlConnection)
                    With oSqlCommand
                        ' value
                        .Parameters.Add(New SqlClient.SqlParameter("@DateTime_From", SqlDbType.DateTime, 8)).Value = datStartDate
                        .Parameters.Add(New SqlClient.SqlParameter("@NVTerminalID", SqlDbType.Int)).Value = intTerminalID
                        .Parameters.Add(New SqlClient.SqlParameter("@NVMovieID", SqlDbType.Int)).Value = intMovieID
                        .Parameters.Add(New SqlClient.SqlParameter("@Type", SqlDbType.Int)).Value = ImageType.Movie
                        ' Every new upload row starts with status "N" and a counter of 0.
                        .Parameters.Add(New SqlClient.SqlParameter("@Status", SqlDbType.Char)).Value = "N"
                        ' The note takes its ID from intPreSelectedTerminalID, not from the
                        ' intTerminalID parameter; the save handler passes the same value for
                        ' both.
                        .Parameters.Add(New SqlClient.SqlParameter("@Note", SqlDbType.NVarChar)).Value = "ID:" & CStr(intPreSelectedTerminalID) & " - Movie " & txtMovieFileName.Text
                        .Parameters.Add(New SqlClient.SqlParameter("@Counter", SqlDbType.Int)).Value = 0
                        .Parameters.Add(New SqlClient.SqlParameter("@RecurrentDay", SqlDbType.VarChar)).Value = strRecurrentDays
                        .Parameters.Add(New SqlClient.SqlParameter("@ParameterXML", SqlDbType.VarChar)).Value = strParameterXml

                    End With

                    ' return value
                    Dim intReturn As Integer = oSqlCommand.ExecuteScalar
                End Using

            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            ' Throw keeps the original exception. btnSaveMovie_Click shows it and restores the
            ' save button.
            Throw

        End Try

        ' return true if the movie file hash was not yet known
        Return blnMovieFileNameExists

    End Function

#End Region

#Region "Movie - update database"

    ''' <summary>
    ''' Rewrites the NVMovies row intMovieID from the current form values and queues a new
    ''' NVFTPUpload row for the terminal. The update does not touch the Sound and Buffer columns.
    ''' This method always builds the FTP-style parameter file, whatever the terminal's protocol.
    ''' Errors are shown here and not passed on.
    ''' </summary>
    Private Sub UpdateMovie(ByVal intTerminalID As Integer, ByVal intMovieID As Integer)

        Dim blnLocal As Boolean
        Dim intMovieRotate As Integer
        Dim blnLoop As Boolean
        Dim blnSound As Boolean
        Dim blnFullScreen As Boolean
        Dim strParameterXml As String = ""
        Dim strError As String
        Dim xmlMovieParameterFile As New talvaTix.xmlMovie.FTPParameterFile         ' seting up the movie name
        Dim ex As Exception

        ' local
        If chkNetSource.Checked Then
            blnLocal = False
        Else
            blnLocal = True
        End If

        ' loop
        If chkMovieLoop.Checked Then
            blnLoop = True
        Else
            blnLoop = False
        End If

        ' rotate
        Select Case intRotate
            Case 0
                intMovieRotate = MovieRotate.vmRotate0FlipNone
            Case 1
                intMovieRotate = MovieRotate.vmRotate90FlipNone
            Case 3
                intMovieRotate = MovieRotate.vmRotate270FlipNone
            Case 2
                intMovieRotate = MovieRotate.vmRotate180FlipNone
        End Select

        ' sound
        If chkMovieSound.Checked Then
            blnSound = True
        Else
            blnSound = False
        End If

        ' fullscreen
        If radMovieFullScreen.Checked Then
            blnFullScreen = True
        Else
            blnFullScreen = False
        End If

        ' update movie database
        Try

            Using oSqlConnection As New SqlClient.SqlConnection(strDBConnection)
                oSqlConnection.Open()

                ' The column list matches AddMovie's insert except that Sound and Buffer are left
                ' out, so their stored values stay as they were.
                strError = "update "
                strError = strError & "NVMovies set "
                strError = strError & "Name = @Name, "
                strError = strError & "PhysicalPath = @PhysicalPath, "
                strError = strError & "Local = @Local, "
                strError = strError & "URL = @URL, "
                strError = strError & "Rotate = @Rotate, "
                strError = strError & "X = @X, "
                strError = strError & "Y = @Y, "
                strError = strError & "Width = @Width, "
                strError = strError & "Height = @Height, "
                strError = strError & "Loop = @Loop, "
                strError = strError & "FileHash = @FileHash,  "
                strError = strError & "FullScreen = @FullScreen "
                strError = strError & "where ID = @ID"

                Using oSqlCommand As New SqlClient.SqlCommand(strError, oSqlConnection)
                    With oSqlCommand
                        .Parameters.Add(New SqlClient.SqlParameter("@Name", SqlDbType.VarChar)).Value = strMovieFileName
                        .Parameters.Add(New SqlClient.SqlParameter("@PhysicalPath", SqlDbType.VarChar)).Value = strMoviePhysicalPath
                        .Parameters.Add(New SqlClient.SqlParameter("@Local", SqlDbType.Bit)).Value = blnLocal
                        .Parameters.Add(New SqlClient.SqlParameter("@URL", SqlDbType.VarChar)).Value = txtHTTPMovieURL.Text
                        .Parameters.Add(New SqlClient.SqlParameter("@Rotate", SqlDbType.Int)).Value = intMovieRotate
                        .Parameters.Add(New SqlClient.SqlParameter("@X", SqlDbType.Int)).Value = CInt(labMoviePositionX.Text)
                        .Parameters.Add(New SqlClient.SqlParameter("@Y", SqlDbType.Int)).Value = CInt(labMoviePositionY.Text)
                        .Parameters.Add(New SqlClient.SqlParameter("@Width", SqlDbType.Int)).Value = CInt(labMovieWidth.Text)
                        .Parameters.Add(New SqlClient.SqlParameter("@Height", SqlDbType.Int)).Value = CInt(labMovieHeight.Text)
                        .Parameters.Add(New SqlClient.SqlParameter("@Loop", SqlDbType.Bit)).Value = blnLoop
                        .Parameters.Add(New SqlClient.SqlParameter("@FileHash", SqlDbType.VarChar)).Value = strMD5MovieFileHash
                        .Parameters.Add(New SqlClient.SqlParameter("@FullScreen", SqlDbType.Bit)).Value = blnFullScreen
                        .Parameters.Add(New SqlClient.SqlParameter("@ID", SqlDbType.Int)).Value = intMovieID
                    End With

                    ' update database
                    oSqlCommand.ExecuteNonQuery()
                End Using


                ' set movie url & file type variable
                With xmlMovieParameterFile

                    If chkNetSource.Checked Then
                        .Location = txtHTTPMovieURL.Text
                    Else
                        ' The location format is the same as AddMovie's FTP case, so an existing
                        ' terminal reference keeps pointing to the same ID-based file name.
                        .Location = "../movie/movie" & CStr(intMovieID) & strMovieExtension
                    End If

                    ' movie loop
                    If chkMovieLoop.Checked Then
                        .Looping = True
                    Else
                        .Looping = False
                    End If

                    ' sound
                    If chkMovieSound.Checked Then
                        .Sound = True
                    Else
                        .Sound = False
                    End If

                    ' fps
                    .FPS = intMovieFPS

                    ' buffer
                    .Buffer = txtMovieBuffer.Text

                    ' rotate
                    .Rotate = intMovieRotate

                    ' width & height
                    Select Case intMovieRotate
                        Case MovieRotate.vmRotate270FlipNone
                            .ResolutionX = labResVertical.Text
                            .ResolutionY = labResHorizontal.Text
                            .PositionX = labMoviePositionY.Text
                            .PositionY = CInt(labResHorizontal.Text) - CInt(labMovieWidth.Text) - CInt(labMoviePositionX.Text)
                        Case MovieRotate.vmRotate90FlipNone
                            .ResolutionX = labResVertical.Text
                            .ResolutionY = labResHorizontal.Text
                            .PositionX = (CInt(labResVertical.Text) - CInt(labMovieHeight.Text) - CInt(labMoviePositionY.Text))
                            .PositionY = labMoviePositionX.Text
                        Case Else
                            .ResolutionX = labResHorizontal.Text
                            .ResolutionY = labResVertical.Text
                            .PositionX = labMoviePositionX.Text
                            .PositionY = labMoviePositionY.Text
                    End Select
                    .Width = CInt(labMovieWidth.Text)
                    .Height = CInt(labMovieHeight.Text)

                    .Width = labMovieWidth.Text
                    .Height = labMovieHeight.Text

                    ' build parameter command string in XML for writing file
                    strParameterXml = .Create

                End With

                ' CheckRecurrentDay runs before strRecurrentDays is bound to the upload insert, as
                ' it does in AddMovie.
                CheckRecurrentDay()

                ' write to ftp upload database
                strError = "insert "
                strError = strError & "into NVFTPUpload "
                strError = strError & "(DateTime_From, NVTerminalID, NVMovieID, "
                strError = strError & "Type, Status, Note, Counter, RecurrentDay, ParameterXML) "
                strError = strError & "values "
                strError = strError & "(@DateTime_From, @NVTerminalID, @NVMovieID, "
                strError = strError & "@Type, @Status, @Note, @Counter, @RecurrentDay, @ParameterXML); "
                strError = strError & "select ID from NVFTPUpload where ID = @@IDENTITY "

                Using oSqlCommand As New SqlClient.SqlCommand(strError, oSqlConnection)
                    With oSqlCommand
                        ' value
                        .Parameters.Add(New SqlClient.SqlParameter("@DateTime_From", SqlDbType.DateTime, 8)).Value = datStartDate
                        .Parameters.Add(New SqlClient.SqlParameter("@NVTerminalID", SqlDbType.Int)).Value = intTerminalID
                        .Parameters.Add(New SqlClient.SqlParameter("@NVMovieID", SqlDbType.Int)).Value = intMovieID
                        .Parameters.Add(New SqlClient.SqlParameter("@Type", SqlDbType.Int)).Value = ImageType.Movie
                        .Parameters.Add(New SqlClient.SqlParameter("@Status", SqlDbType.Char)).Value = "N"
                        ' Unlike AddMovie, the note uses the terminal ID passed in and the shared
                        ' strMovieFileName.
                        .Parameters.Add(New SqlClient.SqlParameter("@Note", SqlDbType.NVarChar)).Value = "ID:" & CStr(intTerminalID) & " - Movie " & strMovieFileName
                        .Parameters.Add(New SqlClient.SqlParameter("@Counter", SqlDbType.Int)).Value = 0
                        .Parameters.Add(New SqlClient.SqlParameter("@RecurrentDay", SqlDbType.VarChar)).Value = strRecurrentDays
                        .Parameters.Add(New SqlClient.SqlParameter("@ParameterXML", SqlDbType.VarChar)).Value = strParameterXml
                    End With

                    ' write to database
                    oSqlCommand.ExecuteScalar()

                End Using

            End Using

        Catch ex
            Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")

        End Try

    End Sub

#End Region

#Region "Movie - helper methods"

#Region "Movie - disable save button when HTTP textbox has been cleared"

    ''' <summary>
    ''' Allows saving whenever a local file name or a URL is present. It changes only Enabled, so it
    ''' does not bring back a button that btnSaveMovie_Click has hidden.
    ''' </summary>
    Private Sub txtHTTPMovieURL_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtHTTPMovieURL.TextChanged

        If txtMovieFileName.Text = "" And txtHTTPMovieURL.Text = "" Then
            btnSaveMovie.Enabled = False
        Else
            btnSaveMovie.Enabled = True
        End If

    End Sub

#End Region

#Region "Movie - disable streaming checkbox if no file is selected"

    ''' <summary>
    ''' Streaming can be chosen only for a selected file. The save button follows the same rule as
    ''' the URL handler, so editing either field keeps both in agreement.
    ''' </summary>
    Private Sub txtMovieFileName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMovieFileName.TextChanged

        If txtMovieFileName.Text = "" Then
            chkStreaming.Enabled = False
        Else
            chkStreaming.Enabled = True
        End If

        If txtMovieFileName.Text = "" And txtHTTPMovieURL.Text = "" Then
            btnSaveMovie.Enabled = False
        Else
            btnSaveMovie.Enabled = True
        End If

    End Sub

#End Region

#End Region

#End Region


End Class
