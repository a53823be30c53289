' Drives a networked media player over its Adapi HTTP interface for one connector task, and reads
' what to send from SQL Server tables. Each remote method builds its own AdapiWrapper from the
' host and credential, optionally clears the proxy, logs in, does its work and logs out. Each
' public method catches any exception, writes it to the form log and the database log, and returns
' a failure value. UploadMovie is the main flow: it loads the task's movie and terminal rows,
' pushes a local movie file, and uploads the current task's images through UploadSequence or
' UploadImage, which push JPEG streams via SendFile. It then returns SMIL markup from IndexSMIL.
' SendIndex pushes such markup and starts playback, while StopMovie clears the player's files and
' deletes the task's rows.
Imports calvoLia.Adapi
Imports calvoLia.vmSMIL.General
Imports System.Net
Imports System.Data.SqlClient


Namespace vmSMIL
Public Class pushAdapi

#Region "Declarations"
    ''' <summary>
    ''' Every query in this class opens its own SqlConnection with this string, and the string is
    ''' also handed to the vmMedia helpers and to vmlWrite.
    ''' </summary>
    Private mDBConnectString As String
    Private mTaskID As Integer
    Private mConnectorName As String

    Private mHost As String
    Private mCredential As NetworkCredential
    ''' <summary>
    ''' Multiplied by 1000 before it is given to the session, so a value of 30 becomes 30000.
    ''' </summary>
    Private mTimeOut As Integer

    Private mDeviceName As String
    ''' <summary>
    ''' When True, the session proxy is set to Nothing before login in every remote method.
    ''' </summary>
    Private mNotUseProxy As Boolean
    ''' <summary>
    ''' Only adds the full exception text to the timeout branch in ClearRemoteDirectory and
    ''' UploadMovie; the other branches always log it.
    ''' </summary>
    Private mDebugMode As Boolean

    ''' <summary>
    ''' Only receives the connection string in the constructor; the log calls below go through the
    ''' vmLog type itself.
    ''' </summary>
    Dim vmlWrite As New vmLog

#End Region

#Region "Constructor"

    ''' <summary>
    ''' TaskID and TimeOut are declared ByRef but only read here, so later changes to the caller's
    ''' variables do not reach this instance. All fields are set here and not reassigned afterwards.
    ''' </summary>
    Public Sub New(ByVal ConnectorName As String, ByRef TaskID As Integer, ByVal Host As String, ByVal Credendial As NetworkCredential, ByRef TimeOut As Integer, ByVal DeviceName As String, ByVal NotUseProxy As Boolean, ByVal DebugMode As Boolean, ByVal DBConnectString As String)
        mConnectorName = ConnectorName
        mTaskID = TaskID

        mHost = Host
        mCredential = Credendial
        mTimeOut = TimeOut

        mDeviceName = DeviceName
        mNotUseProxy = NotUseProxy
        mDebugMode = DebugMode

        mDBConnectString = DBConnectString
        vmlWrite.ConnectString = mDBConnectString

    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Removes every object from the first player's content directory except those whose URI
    ''' contains "builtin-data". Returns True only when login, the listing, each removal and logout
    ''' all succeed.
    ''' </summary>
    Public Function ClearRemoteDirectory() As Boolean

        ' Unlike the other remote methods, no Timeout is set, so the session keeps its own
        ' default.
        Dim adapiConnect As New AdapiWrapper("http://" & mHost, mCredential)
        Dim bolLoggedIn As Boolean = False

        Try

            If mNotUseProxy Then
                adapiConnect.Session.Proxy = Nothing
            End If

            adapiConnect.Session.Login()
            ' Set only after Login returns, so the catch block tries to log out only when a
            ' session was actually opened.
            bolLoggedIn = True

            Dim aListOfFilters() As ObjectFilter = Nothing
            ' The same Nothing array is passed as both filter arguments.
            Dim lListOfObjects As Adapi.DeviceReport = adapiConnect.Contents.FindObject(aListOfFilters, Nothing, aListOfFilters)
            Dim lObjectInList As Adapi.[Object] = Nothing

            ' Only player(0) is walked; an empty player array or a missing contentDirectory throws
            ' and ends up in the catch below.
            For Each lObjectInList In lListOfObjects.player(0).contentDirectory.objectInfo
                If InStr(lObjectInList.resourceURI, "builtin-data", CompareMethod.Binary) = 0 Then
                    adapiConnect.Contents.RemoveResource(lObjectInList.resourceURI)
                    Console.WriteLine(lObjectInList.resourceURI)

                End If
            Next

            adapiConnect.Session.Logout()

        Catch exAuth As Exception

            Console.WriteLine(exAuth.ToString)

            ' Timeouts are detected by comparing the exact message text; any other wording, even
            ' for a timeout, takes the general branch below.
            If exAuth.Message = "The operation has timed out" Then

                frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & exAuth.ToString)
                vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & mHost & " TimeOut")

                If mDebugMode Then
                    frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & exAuth.ToString)
                    vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & exAuth.ToString)

                End If

            Else

                frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & exAuth.ToString)
                vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & exAuth.ToString)

            End If
            ' Also runs when the Logout above threw. A second failure is swallowed so the method
            ' still returns False instead of throwing.
            If bolLoggedIn Then
                Try
                    adapiConnect.Session.Logout()
                Catch
                End Try
            End If
            Return False

        End Try

        Return True

    End Function

    ''' <summary>
    ''' Writes the given SMIL text to the player as its index file and starts it on the first
    ''' display. Returns False if any step throws, including login.
    ''' </summary>
    Public Function SendIndex(ByVal strSMIL As String) As Boolean

        ' The same fixed URI is used for the push and for Play, so both calls refer to the same
        ' file.
        Dim strIndexFile As String = "file:///user-data/index.smil"

        Try

            Dim adapiConnect As New AdapiWrapper("http://" & mHost, mCredential)

            With adapiConnect

                If mNotUseProxy Then
                    .Session.Proxy = Nothing
                End If
                ' Must be set before Login so that the login request already uses it.
                .Session.Timeout = mTimeOut * 1000

                ' If Login throws, the inner Try is never entered and no logout is attempted.
                .Session.Login()

                Try
                    .PushSmil(strIndexFile, strSMIL)

                    ' Play only runs after PushSmil returns, so a failed push never starts a stale
                    ' index.
                    .MediaControl.Play("display:0", strIndexFile, "")

                Finally
                    ' Runs whether the push or Play succeeded or threw. Any exception from those
                    ' steps still propagates to the outer catch and gives False.
                    .Session.LogoutAsync()
                End Try

            End With

        Catch exAuth As Exception

            Console.WriteLine(exAuth.ToString)
            If exAuth.Message = "The operation has timed out" Then

                frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & mHost & " TimeOut")
                vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & mHost & " TimeOut")

            Else

                frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & exAuth.ToString)
                vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & exAuth.ToString)

            End If

            Return False

        End Try

        Return True

    End Function

    ''' <summary>
    ''' Pushes one in-memory file into the player's user-data folder under the given name. The
    ''' caller owns the stream; it is not closed here.
    ''' </summary>
    Public Function SendFile(ByVal strFileName As String, ByVal mstImage As System.IO.MemoryStream) As Boolean

        ' The result defaults to True and is only changed to False in the catch block, so the
        ' function falls off its end with True on success.
        SendFile = True

        Dim strFileLocation As String = "file:///user-data/"

        Try

            Dim adapiConnect As New AdapiWrapper("http://" & mHost, mCredential)

            adapiConnect.Session.Timeout = mTimeOut * 1000

            If mNotUseProxy Then
                adapiConnect.Session.Proxy = Nothing
            End If
            adapiConnect.Session.Login()
            Try
                Dim ojID As String = adapiConnect.PushObject(strFileLocation & strFileName, mstImage, "")
            Finally
                ' An exception from Logout reaches the outer catch, so the method returns False
                ' even when the push itself succeeded.
                adapiConnect.Session.Logout()
            End Try

        Catch exAuth As Exception

            If exAuth.Message = "The operation has timed out" Then

                frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : TimeOut")
                vmLog.WriteToDBLog("viewMAX Connector", mHost & " [" & mConnectorName & "] : TimeOut")

            Else

                frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & exAuth.ToString)
                vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & exAuth.ToString)

            End If

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Uploads the single image linked to the upload row whose ID is TaskID. Returns False when
    ''' there is no row, when the image column is null, or when SendFile or the database fails.
    ''' </summary>
    Public Function UploadImage(ByVal TaskID As Integer) As Boolean

        ' Stays False when the query returns no row, because no branch below assigns it in that
        ' case.
        UploadImage = False

        Dim strText As String = ""

        Dim strSQLCommand As String
        Dim strImageFileName As String = ""


        Dim lImageByte() As Byte

        Try

            Using dbConnect As New SqlConnection(mDBConnectString)

                dbConnect.Open()

                strSQLCommand = "select "
                strSQLCommand &= "NVFTPUpload.ID, NVFTPUpload.Counter, "
                strSQLCommand &= "NVImages.Image, NVImages.Name ImageName "
                strSQLCommand &= "from NVImages "
                strSQLCommand &= "inner join NVFTPUpload "
                strSQLCommand &= "on NVFTPUpload.NVImageID = NVImages.ID "
                ' The query is keyed by the TaskID argument, while logging and WriteJpegToStream
                ' use the instance's mTaskID; the two differ when UploadMovie passes the current
                ' task's ID.
                strSQLCommand &= "where NVFTPUpload.ID = @TaskID "

                Using lrdReadDelCmd As New SqlCommand(strSQLCommand, dbConnect)
                    lrdReadDelCmd.Parameters.AddWithValue("@TaskID", TaskID)

                    Using rdReader = lrdReadDelCmd.ExecuteReader

                        ' Only the first row is read; any further rows are ignored.
                        If rdReader.Read Then

                            If Not IsDBNull(rdReader("Image")) Then
                                ' The name is fixed, so each call overwrites the same file on the
                                ' player.
                                strImageFileName = "picture.jpg"
                                lImageByte = rdReader("Image")
                                ' The raw image bytes are converted into a JPEG stream by vmMedia
                                ' before the push.
                                Dim lstream As System.IO.MemoryStream = vmMedia.WriteJpegToStream(lImageByte, strImageFileName, mTaskID, mConnectorName)

                                UploadImage = SendFile(strImageFileName, lstream)
                                lImageByte = Nothing
                                lstream = Nothing
                            Else

                                ' A null image counts as failure, just like a missing row.
                                UploadImage = False

                            End If

                        End If
                    End Using

                End Using
            End Using

        Catch exDemoAuth As Exception
            UploadImage = False

            Console.WriteLine(exDemoAuth.ToString)

            frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & exDemoAuth.ToString)
            vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & exDemoAuth.ToString)

            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Pushes every image of the sequence linked to the upload row TaskID, in SequenceOrder, and
    ''' returns the pushed file names together with the sequence interval. Returns Nothing when an
    ''' exception is thrown.
    ''' </summary>
    Public Function UploadSequence(ByVal TaskID As Integer) As sUploadFileList

        Dim blnImageUploadError As Boolean = False
        Dim i As Integer

        Dim strText As String = ""
        Dim cmdCommand As SqlCommand
        Dim strSQLCommand As String
        Dim rdReader As SqlDataReader
        Dim strImageFileName As String = ""
        Dim strImageList As String = ""
        Dim sFileList As sUploadFileList
        Dim lByte As Object
        Dim lImageByte() As Byte
        Dim lSeqDuration As Integer

        ' Stays Nothing if an exception occurs before the result is built.
        sFileList = Nothing

        Try

            Using dbConnect As New SqlConnection(mDBConnectString)

                dbConnect.Open()

                ' First query: the terminal name and the sequence's Interval, which becomes the
                ' duration in the result.
                strSQLCommand = "select "
                strSQLCommand &= "NVTerminal.Name TerminalName,  "
                strSQLCommand &= "NVSequences.Interval Duration "
                strSQLCommand &= "from NVSequences "
                strSQLCommand &= "inner join NVterminal "
                strSQLCommand &= "on NVTerminal.ID = NVSequences.NVTerminalID "
                strSQLCommand &= "inner join NVFTPUpload "
                strSQLCommand &= "on NVFTPUpload.NVSequenceID = NVSequences.ID "
                strSQLCommand &= "where NVFTPUpload.ID = @TaskID "

                Using lrdReadDelCmd As New SqlCommand(strSQLCommand, dbConnect)
                    lrdReadDelCmd.Parameters.AddWithValue("@TaskID", TaskID)

                    Using rdTerminalReader As SqlDataReader = lrdReadDelCmd.ExecuteReader

                        ' With no matching row, lSeqDuration keeps its default of 0 and is still
                        ' passed to the result.
                        If rdTerminalReader.Read Then
                            strText = rdTerminalReader("TerminalName").ToString
                            lSeqDuration = rdTerminalReader("Duration")
                        End If

                    End Using
                End Using

                ' Second query: one row per image of the sequence, in display order.
                strSQLCommand = "select "
                strSQLCommand &= "NVFTPUpload.ID, NVFTPUpload.Counter, "
                strSQLCommand &= "NVImages.Image, NVImages.Name ImageName, "
                strSQLCommand &= "NVSequences.ImageCount "
                strSQLCommand &= "from NVSequences, NVImages, NVFTPUpload "
                strSQLCommand &= "where NVFTPUpload.NVSequenceID = NVSequences.ID "
                strSQLCommand &= "and NVImages.NVSequenceID = NVSequences.ID "
                strSQLCommand &= "and NVFTPUpload.ID = @TaskID "
                strSQLCommand &= "order by NVImages.SequenceOrder "

                cmdCommand = New SqlCommand(strSQLCommand, dbConnect)
                cmdCommand.Parameters.AddWithValue("@TaskID", TaskID)

                Using cmdCommand

                    rdReader = cmdCommand.ExecuteReader

                    Using rdReader

                        i = 0
                        strImageList = ""
                        ' Both operands of And are evaluated, so Read is still called before the
                        ' error flag ends the loop; no row is processed after the first failure.
                        While rdReader.Read And Not blnImageUploadError

                            lByte = rdReader("Image")
                            If Not IsDBNull(lByte) Then

                                i += 1
                                ' D2 pads to two digits: the first image becomes picture01.jpg,
                                ' the twelfth picture12.jpg, and the hundredth picture100.jpg.
                                strImageFileName = "picture" & i.ToString("D2") & ".jpg"
                                lImageByte = rdReader("Image")
                                Dim mstImage As System.IO.MemoryStream = vmMedia.WriteJpegToStream(lImageByte, strImageFileName, mTaskID, mConnectorName)
                                ' A failed push sets the flag, which stops the loop and empties
                                ' the returned list.
                                blnImageUploadError = Not SendFile(strImageFileName, mstImage)
                                ' The name is appended even when its push failed; the flag check
                                ' after the loop clears the list in that case.
                                strImageList &= strImageFileName & ","
                                lImageByte = Nothing
                                mstImage = Nothing
                            Else
                                ' A null image is treated as an upload error, so the whole list is
                                ' discarded.
                                blnImageUploadError = True
                            End If
                        End While

                        ' The list is comma-separated with the last comma trimmed, e.g.
                        ' "picture01.jpg,picture02.jpg". It is empty when the loop stopped early on
                        ' an error. Only an exception gives Nothing.
                        If blnImageUploadError Then strImageList = ""
                        sFileList = New sUploadFileList(strImageList.TrimEnd(","c), lSeqDuration)

                    End Using

                End Using

            End Using

        Catch exDemoAuth As Exception

            Console.WriteLine(exDemoAuth.ToString)

            frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & exDemoAuth.ToString)
            vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & exDemoAuth.ToString)

            Return Nothing

        Finally
            ' Runs on every exit path, including the early Return in the catch block.
            cmdCommand = Nothing
        End Try

        Return sFileList

    End Function

    ''' <summary>
    ''' Returns SMIL markup that places the task's movie over the terminal's current images, or an
    ''' empty string on any failure. Local movie files are pushed to the player first. The current
    ''' task's images are uploaded as a side effect.
    ''' </summary>
    Public Function UploadMovie() As String
        Dim strSMILConfig As String = ""

        Dim clocal As Boolean
        Dim lRes_X As Integer
        Dim lRes_Y As Integer
        Dim lImage() As Byte
        Dim strSQLCommand As String

        Dim lError As Boolean = False
        clocal = True
        lRes_Y = 0
        lRes_X = 0
        Dim strMovieName As String = ""
        Dim lMovieID As Integer = -1
        Dim strUserDataUri As String
        Dim strTerminalName As String = ""
        Dim strMovieURL As String = ""
        Dim strMoviePath As String = ""
        Dim lImagePanelWidth As Integer
        Dim lImagePanelHeight As Integer

        Dim lMovieX As Integer
        Dim lMovieY As Integer
        Dim lMovieWidth As Integer
        Dim lMovieHeight As Integer

        Dim currentTask As vmMedia.sTask
        Dim mObjectID As String


        lImage = Nothing
        Dim str As String
        strUserDataUri = "file:///user-data/"

        ' First pass: loads the task's terminal and movie row. A failure is logged and clears the
        ' SMIL text, but execution still continues into the second pass.
        Try

            Using dbConnect As New SqlConnection(mDBConnectString)

                dbConnect.Open()

                str = "select "
                str &= "NVTerminal.ID TerminalID, NVTerminal.IP_Add, NVTerminal.Login, NVTerminal.Password,   "
                str &= "NVTerminal.Name TerminalName, NVTerminal.Rotate, Res_Horizontal, Res_Vertical, "
                str &= "NVMovies.ID MovieID, NVMovies.Name MovieName, URL MovieURL, ParameterXML, "
                str &= "NVMovies.Local, NVMovies.PhysicalPath, NVMovies.PlayerType Player, "
                str &= "NVFTPUpload.DateTime_From StartDate  "
                str &= "from NVTerminal, NVFTPUpload, NVMovies "
                str &= "where NVFTPUpload.NVTerminalID = NVTerminal.ID "
                str &= "and NVFTPUpload.NVMovieID = NVMovies.ID "
                str &= "and NVFTPUpload.ID = @TaskID "

                Using lrdReadDelCmd As New SqlCommand(str, dbConnect)
                    lrdReadDelCmd.Parameters.AddWithValue("@TaskID", mTaskID)

                    Using rdReader = lrdReadDelCmd.ExecuteReader
                        If rdReader.Read Then
                            clocal = rdReader("Local")
                            lRes_X = rdReader("Res_Horizontal")

                            lRes_Y = rdReader("Res_Vertical")

                            lMovieID = rdReader("MovieID")
                            strTerminalName = rdReader("TerminalName").ToString

                            strMovieName = rdReader("MovieName").ToString


                            strMovieURL = rdReader("MovieURL").ToString
                            strMoviePath = rdReader("PhysicalPath").ToString

                            strSMILConfig = rdReader("ParameterXML").ToString


                            ' The last image is looked up by terminal ID and the task's start
                            ' date.
                            lImage = vmMedia.GetLastImage(rdReader("TerminalID"), rdReader("StartDate"), mDBConnectString)
                        End If
                    End Using

                End Using
            End Using

        Catch exDemoAuth As Exception


            If exDemoAuth.Message = "The operation has timed out" Then

                frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : TimeOut")
                vmLog.WriteToDBLog("viewMAX Connector", mHost & " [" & mConnectorName & "] : TimeOut")

            Else

                frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & exDemoAuth.ToString)
                vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & exDemoAuth.ToString)

            End If

            ' Cleared so that a failure here returns empty unless the second pass rebuilds the
            ' markup.
            strSMILConfig = ""

        End Try

        ' Second pass: loads the movie geometry and panel resolution, pushes the movie, uploads
        ' the images and builds the SMIL. If no row matches, nothing is built and the value left
        ' by the first pass is returned.
        Try

            Using dbConnect As New SqlConnection(mDBConnectString)

                dbConnect.Open()

                strSQLCommand = "select "
                strSQLCommand &= "NVTerminal.ID TerminalID, NVTerminal.IP_Add, NVTerminal.Login, NVTerminal.Password,   "
                strSQLCommand &= "NVTerminal.Name TerminalName, NVTerminal.Rotate, NVTerminal.Res_Horizontal ResolutionX, NVTerminal.Res_Vertical ResolutionY, "
                strSQLCommand &= "NVMovies.ID MovieID, NVMovies.Name MovieName, URL MovieURL, ParameterXML, "
                strSQLCommand &= "NVMovies.X MoviePositionX, NVMovies.Y MoviePositionY, NVMovies.Width MovieWidth, NVMovies.Height MovieHeight,"
                strSQLCommand &= "NVMovies.Local, NVMovies.PhysicalPath, NVMovies.PlayerType Player, "
                strSQLCommand &= "NVFTPUpload.DateTime_From StartDate, NVFTPUpload.NVSequenceID SequenceID "
                strSQLCommand &= "from NVTerminal, NVFTPUpload, NVMovies "
                strSQLCommand &= "where NVFTPUpload.NVTerminalID = NVTerminal.ID "
                strSQLCommand &= "and NVFTPUpload.NVMovieID = NVMovies.ID "
                strSQLCommand &= "and NVFTPUpload.ID = @TaskID "

                Using lrdReadDelCmd As New SqlCommand(strSQLCommand, dbConnect)
                    lrdReadDelCmd.Parameters.AddWithValue("@TaskID", mTaskID)

                    Using rdReader = lrdReadDelCmd.ExecuteReader

                        If rdReader.Read Then
                            clocal = rdReader("Local")
                            strTerminalName = rdReader("TerminalName").ToString
                            lImagePanelWidth = rdReader("ResolutionX")
                            lImagePanelHeight = rdReader("ResolutionY")

                            lMovieID = rdReader("MovieID")
                            strMovieURL = rdReader("MovieURL").ToString
                            strMovieName = rdReader("MovieName").ToString
                            ' For a remote movie the URL stands in for the name, so the SMIL
                            ' refers to it directly.
                            If Not clocal Then strMovieName = strMovieURL
                            lMovieX = rdReader("MoviePositionX")
                            lMovieY = rdReader("MoviePositionY")
                            lMovieWidth = rdReader("MovieWidth")
                            lMovieHeight = rdReader("MovieHeight")

                            ' The terminal's current task decides below whether a sequence or a
                            ' single image is uploaded.
                            currentTask = vmMedia.GetCurrentTaskID(rdReader("TerminalID"), mTaskID, mDBConnectString)

                            strMoviePath = rdReader("PhysicalPath").ToString

                            Dim adapiConnect As New AdapiWrapper("http://" & mHost, mCredential)

                            adapiConnect.Session.Timeout = mTimeOut * 1000

                            If mNotUseProxy Then
                                adapiConnect.Session.Proxy = Nothing
                            End If

                            ' The session is opened even for non-local movies, which push nothing;
                            ' the Finally below always tries to log out and swallows any failure.
                            adapiConnect.Session.Login()
                            Try

                            ' Only local movies are pushed to the player. For other movies the
                            ' SMIL is still built, naming the movie by its URL.
                            If clocal Then
                                If System.IO.File.Exists(strMoviePath) Then
                                    frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : Movie " & strMovieName & " upload started - " & strTerminalName & ": ")
                                    vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : Movie " & strMovieName & " upload started - " & strTerminalName & ": ")

                                    Using binReader As New System.IO.BinaryReader(System.IO.File.OpenRead(strMoviePath))
                                    ' The whole file is read into memory. The length is converted
                                    ' to Integer, so a file larger than Integer.MaxValue bytes
                                    ' throws an overflow exception, and the method returns an
                                    ' empty string.
                                    Dim bin() As Byte = binReader.ReadBytes(CType(binReader.BaseStream.Length, Integer))
                                    Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream(bin, 0, bin.Length)
                                    ms.Write(bin, 0, bin.Length)
                                    mObjectID = adapiConnect.PushObject(strUserDataUri & strMovieName, ms, "")
                                    ms.Dispose()
                                    End Using
                                Else
                                    lError = True
                                    strSMILConfig = ""
                                End If
                            End If
                            Finally
                                Try
                                    adapiConnect.Session.Logout()
                                Catch
                                End Try
                            End Try

                            ' A missing local file sets lError and clears strSMILConfig, which
                            ' skips the SMIL build. The method then returns empty.
                            If Not lError Then

                                ' The type of the terminal's current task decides the layout.
                                ' The multi-screen tasks place the movie over the slideshow of
                                ' that task's sequence. Any other type places it over
                                ' a single uploaded image.
                                Select Case currentTask.Type
                                    Case ComChannel.TaskType.vmPublicMultiScreen, ComChannel.TaskType.vmMultiScreen, ComChannel.TaskType.vmManualMultiScreen
                                        Dim mySequenceDetails As vmMedia.sSequence = vmMedia.GetSequenceDetails(currentTask.ID, mDBConnectString)
                                        ' Its return value is not checked here, so the SMIL is
                                        ' created whatever the outcome of the image upload.
                                        UploadSequence(currentTask.ID)
                                        ' Image count and slide duration come from the sequence
                                        ' details, not from the list returned by UploadSequence.
                                        Dim iSMIL As New IndexSMIL(lImagePanelWidth, lImagePanelHeight, mySequenceDetails.ImageCount, mySequenceDetails.Duration, lMovieX, lMovieY, lMovieWidth, lMovieHeight, strMovieName)
                                        strSMILConfig = iSMIL.Create


                                    Case Else
                                        ' Its Boolean result is likewise not checked before the
                                        ' SMIL is built.
                                        UploadImage(currentTask.ID)

                                        ' A single image is assumed, with the constant 38400
                                        ' passed as the duration argument.
                                        Dim iSMIL As New IndexSMIL(lImagePanelWidth, lImagePanelHeight, 1, 38400, lMovieX, lMovieY, lMovieWidth, lMovieHeight, strMovieName)
                                        strSMILConfig = iSMIL.Create

                                End Select

                            End If
                        End If
                    End Using
                End Using
            End Using

        Catch exDemoAuth As Exception
            ' Any exception in the second pass, including a failed push or login, makes the method
            ' return an empty string.
            strSMILConfig = ""
            Console.WriteLine(exDemoAuth.ToString)

            If exDemoAuth.Message = "The operation has timed out" Then

                frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & mHost & " Connection TimeOut")
                vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & mHost & " Connection TimeOut")

                If mDebugMode Then
                    frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & exDemoAuth.ToString)
                    vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & exDemoAuth.ToString)

                End If

            Else

                frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & exDemoAuth.ToString)
                vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & exDemoAuth.ToString)

            End If

        End Try

        Return strSMILConfig

    End Function

    ''' <summary>
    ''' Stops the task's movie by clearing the player, removes the movie file through vmMedia, and
    ''' deletes the task's database rows. Returns False on any exception.
    ''' </summary>
    Public Function StopMovie() As Boolean
        ' The result is True unless the catch block returns False.
        StopMovie = True
        Dim strSQLCommand As String

        Try

            'delete NV database tables fro this task

            Using dbConnect As New SqlConnection(mDBConnectString)

                dbConnect.Open()
                'Select 
                strSQLCommand = "select "
                strSQLCommand &= "NVTerminal.Name TerminalName, IP_Add, "
                strSQLCommand &= "NVMovies.ID MovieID, NVMovies.Local MovieLocal, PhysicalPath, FileHash "
                strSQLCommand &= "from NVTerminal, NVFTPUpload, NVMovies "
                strSQLCommand &= "where NVFTPUpload.NVTerminalID = NVTerminal.ID "
                strSQLCommand &= "and NVFTPUpload.NVMovieID = NVMovies.ID "
                strSQLCommand &= "and NVFTPUpload.ID = @TaskID "

                Using lrdReadDelCmd As New SqlCommand(strSQLCommand, dbConnect)
                    lrdReadDelCmd.Parameters.AddWithValue("@TaskID", mTaskID)

                    Using lrdDelReader As SqlDataReader = lrdReadDelCmd.ExecuteReader()

                        ' Player clearing and file removal happen only when the task row exists;
                        ' the deletes below run either way.
                        If lrdDelReader.Read Then
                            frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : stopping movie  - " & lrdDelReader("TerminalName").ToString & ": ")
                            vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : stopping movie  - " & lrdDelReader("TerminalName").ToString & ": ")
                            ' Its result is ignored; a failed clear is logged inside that method,
                            ' and the stop still continues.
                            ClearRemoteDirectory()
                            frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : movie stopped - " & lrdDelReader("TerminalName").ToString)
                            vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : movie stopped - " & lrdDelReader("TerminalName").ToString)
                            ' The file is passed to vmMedia only if it still exists at the stored
                            ' path.
                            If System.IO.File.Exists(lrdDelReader("PhysicalPath").ToString) Then
                                vmMedia.RemoveMovieFile(lrdDelReader("MovieLocal"), lrdDelReader("MovieID"), lrdDelReader("FileHash").ToString, lrdDelReader("PhysicalPath").ToString, mDBConnectString)
                            End If
                        End If

                    End Using
                End Using
                'delete NV table
                strSQLCommand = "delete NVMovies "
                strSQLCommand &= "from NVMovies "
                strSQLCommand &= "inner join NVFTPUpload "
                strSQLCommand &= "on NVFTPUpload.NVMovieID = NVMovies.ID "
                strSQLCommand &= "where NVFTPUpload.ID = @TaskID "

                ' This delete finds the movie by joining through NVFTPUpload, so it must run
                ' before the upload rows are deleted; in the reverse order the join would match
                ' nothing.
                Using cmdCommand As New SqlCommand(strSQLCommand, dbConnect)
                    cmdCommand.Parameters.AddWithValue("@TaskID", mTaskID)
                    cmdCommand.ExecuteNonQuery()
                End Using

                ' Removes the task row and any child rows whose ParentID points to it.
                strSQLCommand = "delete "
                strSQLCommand &= "from NVFTPUpload "
                strSQLCommand &= "where ID = @TaskID "
                strSQLCommand &= "or ParentID = @TaskID "

                ' The deletes are not wrapped in a transaction, so an exception here leaves the
                ' earlier movie delete in place.
                Using cmdCommand As New SqlCommand(strSQLCommand, dbConnect)
                    cmdCommand.Parameters.AddWithValue("@TaskID", mTaskID)
                    cmdCommand.ExecuteNonQuery()
                End Using
            End Using

        Catch ex As Exception

            Console.WriteLine(ex.ToString)

            frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
            vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)

            ' A failure after some deletes returns False without restoring the removed rows.
            Return False

        End Try

    End Function

#End Region

End Class
End Namespace
