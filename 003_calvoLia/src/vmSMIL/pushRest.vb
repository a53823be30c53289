Imports System.Net
Imports System.Net.WebClient
Imports System.Data.SqlClient
Imports System.IO

Namespace vmSMIL
    ''' <summary>
    ''' Talks to a playback device over an HTTP REST interface on a fixed port. The constructor
    ''' fetches an access token, and every later request reuses it. The class uploads files as
    ''' multipart posts, deletes remote files by tag, and starts SMIL playback. The task data it
    ''' needs comes from SQL tables, keyed by mTaskID.
    ''' </summary>
    Public Class pushRest

#Region "Private Fields"

        ''' <summary>
        ''' Appended to the host in the constructor. The playback URI sent to the device in
        ''' LaunchSMIL and SetStartupApp also names port 8080, but on the device's own localhost.
        ''' </summary>
        Private intPort As Integer = 8080
        ''' <summary>
        ''' Set once by the constructor and sent as the access_token query value on every later
        ''' request. UploadFile also uses it as the multipart boundary. It is empty when the token
        ''' request failed.
        ''' </summary>
        Private AccessToken As String
        Private mDBConnectString As String
        Private mTaskID As Integer
        Private mConnectorName As String
        Private mHost As String
        Private mCredential As NetworkCredential
        ''' <summary>
        ''' Given in seconds. UploadFile multiplies it by 1000 and a per-call factor, because
        ''' WebRequest.Timeout expects milliseconds.
        ''' </summary>
        Private mTimeOut As Integer
        Private mDeviceName As String
        Private mNotUseProxy As Boolean
        ''' <summary>
        ''' When set, timeout failures log the full exception text in addition to the short timeout
        ''' line.
        ''' </summary>
        Private mDebugMode As Boolean
        Private vmlWrite As New vmLog

#End Region

        ''' <summary>
        ''' Stores the settings, appends the fixed port to the host and then requests the token. The
        ''' token request must come last, because GetAccessToken reads mHost, mCredential, mTaskID
        ''' and mConnectorName. TaskID and TimeOut are passed ByRef but only read. Example: Host
        ''' "player" gives mHost "player:8080".
        ''' </summary>
        Public Sub New(ByVal ConnectorName As String, ByRef TaskID As Integer, ByVal Host As String, ByVal Credendial As NetworkCredential, _
                       ByRef TimeOut As Integer, ByVal DeviceName As String, ByVal NotUseProxy As Boolean, ByVal DebugMode As Boolean, _
                       ByVal DBConnectString As String)

            mConnectorName = ConnectorName
            mTaskID = TaskID
            mHost = Host + ":" + intPort.ToString
            mCredential = Credendial
            mTimeOut = TimeOut
            mDeviceName = DeviceName
            mNotUseProxy = NotUseProxy
            mDebugMode = DebugMode
            mDBConnectString = DBConnectString
            ' The log object gets the same connection string that the SQL queries in this class
            ' use.
            vmlWrite.ConnectString = mDBConnectString

            ' GetAccessToken catches its own errors. A failed request therefore leaves the token
            ' empty instead of throwing here, and later requests go out with that empty token.
            AccessToken = GetAccessToken()

        End Sub

#Region "Public Methods"

        ''' <summary>
        ''' Deletes remote files whose etag equals eTag ("*" matches all) and logs how many were
        ''' removed. DeleteFilesByTag catches its own errors and returns -1. In that case the count
        ''' -1 is logged and the result stays True; False only comes from an exception raised in
        ''' this method itself.
        ''' </summary>
        Public Function ClearRemoteDirectory(ByVal eTag As String) As Boolean
            ClearRemoteDirectory = True
            Dim intNoOfFiles As Integer = 0

            Try

                ' The count covers only files that were matched and whose delete request
                ' succeeded.
                intNoOfFiles = DeleteFilesByTag(eTag)
                frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : Tag " & eTag & """" & ", " & intNoOfFiles.ToString & " files deleted")
                vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : Tag " & """" & eTag & """" & ", " & intNoOfFiles.ToString & " files deleted")

            Catch ex As Exception
                ClearRemoteDirectory = False
                Console.WriteLine(ex.ToString)
                frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : Tag " & """" & eTag & """" & " : " & ex.ToString)

            End Try

        End Function

        ''' <summary>
        ''' Posts form-encoded password-grant fields to the token endpoint and reads "access_token"
        ''' from the JSON reply with GetJSONValue. The result is "" when the request fails or the
        ''' key is absent; failures are logged and not thrown.
        ''' </summary>
        Private Function GetAccessToken() As String

            GetAccessToken = ""

            Try

                Dim strParameter As String
                Dim Request As WebRequest = Nothing
                Dim Response As WebResponse = Nothing
                Dim strUrl As String

                ' Plain http is used, so the credentials below travel unencrypted on the network.
                strUrl = "http://" & mHost & "/v2/oauth2/token"
                Request = WebRequest.Create(strUrl)
                Request.Method = "POST"
                Request.ContentType = "application/x-www-form-urlencoded; charset=UTF-8"

                ' The user name and password are URL-encoded so that characters like & or = cannot
                ' split the form fields. Example: a password "a&b" is sent as "a%26b".
                strParameter = "grant_type=password&username=" & WebUtility.UrlEncode(mCredential.UserName) & "&password=" & WebUtility.UrlEncode(mCredential.Password)
                Dim requestBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(strParameter)

                ' ContentLength must be set before GetRequestStream is called. It is the UTF-8
                ' byte count, which can exceed the character count for non-ASCII text.
                Request.ContentLength = requestBytes.Length

                Using requestStream As Stream = Request.GetRequestStream()
                    requestStream.Write(requestBytes, 0, requestBytes.Length)
                    requestStream.Close()

                    ' GetResponse throws a WebException for an HTTP error status as well as for
                    ' network faults, so both end in the Catch.
                    Response = Request.GetResponse()

                    Using reader As StreamReader = New StreamReader(Response.GetResponseStream(), System.Text.Encoding.UTF8)
                        GetAccessToken = GetJSONValue("access_token", reader.ReadToEnd())
                    End Using

                End Using

            Catch ex As Exception

                Console.WriteLine(ex.ToString)

                ' Timeouts are recognised by comparing the exception message text. For a timeout,
                ' only a short "Connection TimeOut" line is logged, with the full trace added in
                ' debug mode. Any other error logs the full exception text. The other request
                ' methods repeat this pattern.
                If ex.Message = "The operation has timed out" Then
                    frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & mHost & " Connection TimeOut")
                    vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & mHost & " Connection TimeOut")
                    If mDebugMode Then
                        frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                        vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                    End If
                Else
                    frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                    vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                End If

            End Try

        End Function

        ''' <summary>
        ''' Uploads SMIL text as index.smil with the index tag and timeout factor 1. UploadFile
        ''' catches its own errors, so this Catch only sees failures before that call, for example
        ''' GetBytes throwing on a Nothing strSMIL.
        ''' </summary>
        Public Function UploadIndex(ByVal strSMIL As String) As Boolean

            Dim blnResult As Boolean = True

            Try
                blnResult = UploadFile("index.smil", "viewMAX Index", System.Text.Encoding.UTF8.GetBytes(strSMIL), 1)
            Catch ex As Exception
                blnResult = False
                frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
            End Try

            UploadIndex = blnResult

        End Function

        ''' <summary>
        ''' Sends one file as a single multipart/form-data POST. The body holds four text fields
        ''' (downloadPath, etag, fileSize, mimeType) and then the binary data part. The whole body
        ''' is built in memory first so ContentLength can be set exactly. The result is True when
        ''' the server answered without an error status or exception.
        ''' </summary>
        Public Function UploadFile(ByVal strFileName As String, ByVal strTag As String, ByVal bytImage As Byte(), ByVal intTimeOutFaktor As Integer) As Boolean

            Dim blnResult As Boolean = True
            Dim strBoundary As String
            Dim strUrl As String

            Try

                ' Every part below starts with "--" plus this token, and the body ends with "--"
                ' plus the token plus "--".
                strBoundary = AccessToken

                Dim Request As WebRequest = Nothing
                Dim Response As WebResponse = Nothing

                strUrl = "http://" & mHost & "/v2/files/new?access_token=" & AccessToken
                Request = WebRequest.Create(strUrl)
                Request.Method = "POST"
                Request.ContentType = "multipart/form-data; charset=UTF-8; boundary=" & strBoundary
                ' Example: mTimeOut 30 with factor 1 gives 30000 ms; UploadMovie passes factor 3,
                ' which gives 90000 ms.
                Request.Timeout = mTimeOut * 1000 * intTimeOutFaktor

                Using memStream = New MemoryStream()
                    ' Text goes through the writer while the raw bytes are written to memStream
                    ' directly. The Flush calls keep both in the right order.
                    Dim writer As StreamWriter = New StreamWriter(memStream)

                    writer.Write("--" & strBoundary & vbCrLf)
                    ' The device stores the file under /user-data/ plus the bare file name,
                    ' because Path.GetFileName drops any folder part. LaunchSMIL and SetStartupApp
                    ' point at this same folder.
                    writer.Write("Content-Disposition: form-data; name=""downloadPath""" & vbCrLf & vbCrLf & "/user-data/" & Path.GetFileName(strFileName) & vbCrLf)
                    writer.Flush()

                    writer.Write("--" & strBoundary & vbCrLf)
                    writer.Write("Content-Disposition: form-data; name=""etag""" & vbCrLf & vbCrLf & strTag & vbCrLf)
                    writer.Flush()

                    writer.Write("--" & strBoundary & vbCrLf)
                    ' The declared size is the raw byte count of bytImage, not the size of the
                    ' whole multipart body.
                    writer.Write("Content-Disposition: form-data; name=""fileSize""" & vbCrLf & vbCrLf & bytImage.Length.ToString & vbCrLf)
                    writer.Flush()

                    writer.Write("--" & strBoundary & vbCrLf)
                    ' GetContentType gives the same value for this field and for the part header
                    ' below, including the charset suffix.
                    writer.Write("Content-Disposition: form-data; name=""mimeType""" & vbCrLf & vbCrLf & GetContentType(strFileName) & vbCrLf)
                    writer.Flush()

                    writer.Write("--" & strBoundary & vbCrLf)
                    writer.Write("Content-Disposition: form-data; name=""data""; filename=""" & Path.GetFileName(strFileName) & """" & vbCrLf)
                    ' The double CRLF closes the part headers, so the file bytes must follow
                    ' immediately.
                    writer.Write("Content-Type: " & GetContentType(strFileName) & vbCrLf & vbCrLf)
                    writer.Flush()

                    ' This CRLF is not flushed before the image bytes go straight into memStream.
                    ' It therefore stays in the writer's buffer and reaches the stream after the
                    ' image, at the next Flush. That is where a CRLF belongs, before the closing
                    ' boundary. Flushing here would place it in front of the data and add two
                    ' bytes to the stored file.
                    writer.Write(vbCrLf)
                    ' Writing past the writer keeps the binary data from being re-encoded as text.
                    memStream.Write(bytImage, 0, bytImage.Length)

                    writer.Write("--" & strBoundary & "--" & vbCrLf)
                    writer.Flush()
                    ' The writer is dropped without Dispose, because disposing a StreamWriter
                    ' would also close memStream, which is still needed below.
                    writer = Nothing

                    ' After the last Flush, the stream length is the exact body size in bytes.
                    Request.ContentLength = memStream.Length
                    Using requestStream As Stream = Request.GetRequestStream()
                        ' MemoryStream.WriteTo copies the whole buffer whatever the current
                        ' Position is, so no rewind is needed.
                        memStream.WriteTo(requestStream)
                    End Using

                    memStream.Close()

                    Dim strPostResponse As String
                    Response = Request.GetResponse()
                    Using Response
                        ' The reply is read in full, but only its "id" value is used, and only for
                        ' the log line.
                        strPostResponse = New StreamReader(Response.GetResponseStream()).ReadToEnd()
                    End Using

                    blnResult = True
                    ' Only the first five characters of the returned id are logged, after a "..."
                    ' prefix.
                    frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : File: " & """" & strFileName & """" & " / ID:" & """" & " ..." & Left(GetJSONValue("id", strPostResponse), 5) & """" & " transfer successfull")
                    vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : File: " & """" & strFileName & """" & " / ID:" & """" & " ..." & Left(GetJSONValue("id", strPostResponse), 5) & """" & " transfer successfull")

                End Using

            Catch ex As Exception
                blnResult = False
                Console.WriteLine(ex.ToString)

                If ex.Message = "The operation has timed out" Then
                    frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & mHost & " Connection TimeOut")
                    vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & mHost & " Connection TimeOut")
                    If mDebugMode Then
                        frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                        vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                    End If
                Else
                    frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                    vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                End If

            End Try

            UploadFile = blnResult

        End Function

        ''' <summary>
        ''' Uploads each stored image of the sequence linked to this task as picture01.jpg,
        ''' picture02.jpg and so on. It returns their names joined by commas, together with the
        ''' sequence interval. If an image has no data or an upload fails, the loop stops and the
        ''' list is emptied, but the interval is still returned. Nothing is returned when an
        ''' exception occurs.
        ''' </summary>
        Public Function UploadSequence(ByVal intWidth As Integer, ByVal intHeight As Integer) As General.sUploadFileList

            Dim blnError As Boolean = False
            Dim strFileList As String
            Dim strParameter As String
            Dim strImageName As String = ""
            Dim strTerminalName As String = ""
            Dim bytImage As Byte()
            Dim blnResult As Boolean
            Dim intSequenceDuration As Integer

            UploadSequence = Nothing

            Try

                Using cn1 As New SqlConnection(mDBConnectString)
                    cn1.Open()

                    strParameter = "select "
                    strParameter = strParameter & "NVTerminal.Name TerminalName,  "
                    strParameter = strParameter & "NVSequences.Interval Duration "
                    strParameter = strParameter & "from NVSequences "
                    strParameter = strParameter & "inner join NVterminal "
                    strParameter = strParameter & "on NVTerminal.ID = NVSequences.NVTerminalID "
                    strParameter = strParameter & "inner join NVFTPUpload "
                    strParameter = strParameter & "on NVFTPUpload.NVSequenceID = NVSequences.ID "
                    ' Both queries reach the sequence through the NVFTPUpload row whose ID is
                    ' mTaskID. If this first query finds no row, the name stays "" and the
                    ' duration stays 0.
                    strParameter = strParameter & "where NVFTPUpload.ID = " & mTaskID & " "

                    Using cmd1 As New SqlCommand(strParameter, cn1)
                        Using dt1 As SqlDataReader = cmd1.ExecuteReader
                            If dt1.Read Then
                                strTerminalName = dt1.Item("TerminalName").ToString
                                intSequenceDuration = dt1.Item("Duration")
                            End If
                        End Using
                    End Using

                    ' get All images
                    strParameter = "select "
                    strParameter = strParameter & "NVFTPUpload.ID, NVFTPUpload.Counter, "
                    strParameter = strParameter & "NVImages.Image, NVImages.Name ImageName, "
                    strParameter = strParameter & "NVSequences.ImageCount "
                    strParameter = strParameter & "from NVSequences, NVImages, NVFTPUpload "
                    strParameter = strParameter & "where NVFTPUpload.NVSequenceID = NVSequences.ID "
                    strParameter = strParameter & "and NVImages.NVSequenceID = NVSequences.ID "
                    strParameter = strParameter & "and NVFTPUpload.ID = " & mTaskID & " "
                    ' Sorting by SequenceOrder makes the file numbering follow the playback order.
                    strParameter = strParameter & "order by NVImages.SequenceOrder "

                    Using cmd2 As New SqlCommand(strParameter, cn1)
                        Using dt2 As SqlDataReader = cmd2.ExecuteReader
                            Dim intImageCounter As Integer = 0
                            strFileList = ""

                            ' Rows after the first error are neither read for upload nor counted.
                            While dt2.Read And blnError = False

                                If IsDBNull(dt2.Item("Image")) = False Then

                                    intImageCounter += 1
                                    ' "D2" pads to at least two digits: counter 1 gives
                                    ' picture01.jpg, 12 gives picture12.jpg and 100 gives
                                    ' picture100.jpg. Null images do not advance the counter, but
                                    ' they end the loop anyway.
                                    strImageName = "picture" & intImageCounter.ToString("D2") & ".jpg"

                                    bytImage = dt2.Item("Image")
                                    ' Each image goes into the device's /user-data/ folder. A
                                    ' later sequence with the same names replaces earlier files of
                                    ' the same name, while remote files with higher numbers are
                                    ' left in place.
                                    blnResult = UploadFile(strImageName, "viewMAX", bytImage, 1)

                                    blnError = Not blnResult
                                    ' The name is added even when its upload failed; the list is
                                    ' emptied below in that case.
                                    strFileList = strFileList & strImageName & ","
                                    bytImage = Nothing
                                Else
                                    blnError = True
                                End If

                            End While
                            ' Any error clears the whole list, so a caller gets either every name
                            ' or none.
                            If blnError Then strFileList = ""

                            ' TrimEnd removes the trailing comma: "picture01.jpg,picture02.jpg,"
                            ' becomes "picture01.jpg,picture02.jpg". With no image rows the list
                            ' is "" and no error is flagged.
                            UploadSequence = New General.sUploadFileList(strFileList.TrimEnd(CChar(",")), intSequenceDuration)

                        End Using
                    End Using
                End Using
            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                UploadSequence = Nothing
            End Try

        End Function

        ''' <summary>
        ''' Looks up the movie and terminal for this task and uploads a local movie file to the
        ''' device. It then builds SMIL index text that places the movie at its stored position and
        ''' size within the terminal resolution. It returns that text, or "" when no row is found,
        ''' the local file is missing, the upload fails or an exception occurs. Uploading and
        ''' launching the index is left to the caller.
        ''' </summary>
        Public Function UploadMovie() As String

            Dim strSMIL As String = ""
            Dim blnError As Boolean = False
            Dim blnLocal As Boolean = True

            Dim strParameter As String
            Dim intTerminalID As Integer = -1
            Dim intMovieID As Integer = -1
            Dim intSequenceID As Integer = -1
            Dim strTerminalName As String = ""
            Dim strMovieName As String = ""
            Dim strMovieURL As String = ""
            Dim strPhysicalPath As String = ""
            Dim intMovieX As Integer
            Dim intMovieY As Integer
            Dim intMovieWidth As Integer
            Dim intMovieHeight As Integer
            Dim intResolutionX As Integer
            Dim intResolutionY As Integer
            Dim task As vmMedia.sTask
            Dim bytMovie As Byte() = Nothing

            UploadMovie = ""

            Try

                Using cn1 As New SqlConnection(mDBConnectString)
                    cn1.Open()

                    strParameter = "select "
                    strParameter = strParameter & "NVTerminal.ID TerminalID, NVTerminal.IP_Add, NVTerminal.Login, NVTerminal.Password,   "
                    strParameter = strParameter & "NVTerminal.Name TerminalName, NVTerminal.Rotate, NVTerminal.Res_Horizontal ResolutionX, NVTerminal.Res_Vertical ResolutionY, "
                    strParameter = strParameter & "NVMovies.ID MovieID, NVMovies.Name MovieName, URL MovieURL, ParameterXML, "
                    strParameter = strParameter & "NVMovies.X MoviePositionX, NVMovies.Y MoviePositionY, NVMovies.Width MovieWidth, NVMovies.Height MovieHeight,"
                    strParameter = strParameter & "NVMovies.Local, NVMovies.PhysicalPath, NVMovies.PlayerType Player, "
                    strParameter = strParameter & "NVFTPUpload.DateTime_From StartDate, NVFTPUpload.NVSequenceID SequenceID "
                    strParameter = strParameter & "from NVTerminal, NVFTPUpload, NVMovies "
                    strParameter = strParameter & "where NVFTPUpload.NVTerminalID = NVTerminal.ID "
                    strParameter = strParameter & "and NVFTPUpload.NVMovieID = NVMovies.ID "
                    ' The select joins NVTerminal, NVFTPUpload and NVMovies on the task row, so a
                    ' task without a linked movie or terminal yields no row.
                    strParameter = strParameter & "and NVFTPUpload.ID = " & mTaskID & " "

                    Using cmd1 As New SqlCommand(strParameter, cn1)
                        Using dt1 As SqlDataReader = cmd1.ExecuteReader

                            If dt1.Read Then

                                ' Local movies are uploaded from PhysicalPath. For remote ones the
                                ' URL replaces the name, so the SMIL refers to that URL and
                                ' nothing is uploaded.
                                blnLocal = dt1.Item("Local")
                                strTerminalName = dt1.Item("TerminalName").ToString
                                intResolutionX = dt1.Item("ResolutionX")
                                intResolutionY = dt1.Item("ResolutionY")
                                intMovieID = dt1.Item("MovieID")
                                strMovieURL = dt1.Item("MovieURL").ToString
                                strMovieName = dt1.Item("MovieName").ToString
                                If Not blnLocal Then strMovieName = strMovieURL
                                intMovieX = dt1.Item("MoviePositionX")
                                intMovieY = dt1.Item("MoviePositionY")
                                intMovieWidth = dt1.Item("MovieWidth")
                                intMovieHeight = dt1.Item("MovieHeight")
                                ' The returned task's Type chooses the layout branch below.
                                task = vmMedia.GetCurrentTaskID(dt1.Item("TerminalID"), mTaskID, mDBConnectString)
                                strPhysicalPath = dt1.Item("PhysicalPath").ToString

                                If blnLocal Then
                                    ' Older movie-tagged files are deleted first so the device
                                    ' keeps only this movie. The result is not checked, so a
                                    ' failed cleanup does not stop the upload.
                                    ClearRemoteDirectory("viewMAX Movie")
                                    If File.Exists(strPhysicalPath) Then
                                        frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : Movie " & strMovieName & " upload started - " & strTerminalName & ": ")
                                        vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : Movie " & strMovieName & " upload started - " & strTerminalName & ": ")
                                        Dim bytMovie2() As Byte
                                        Using BR As New BinaryReader(File.OpenRead(strPhysicalPath))
                                            ' The whole file is read into memory, with its length
                                            ' taken from the underlying stream.
                                            bytMovie2 = BR.ReadBytes(BR.BaseStream.Length)
                                        End Using
                                        ' The name sent to the device is the stored movie name,
                                        ' not the file name on disk, and the timeout is tripled
                                        ' for the larger transfer.
                                        blnError = Not UploadFile(strMovieName, "viewMAX Movie", bytMovie2, 3)
                                    Else
                                        ' A missing file counts as an error, so no SMIL is built
                                        ' and "" is returned.
                                        blnError = True
                                    End If
                                End If

                                If blnError = False Then

                                    ' The three multi-screen task types take their image count and
                                    ' duration from the linked sequence. Every other type uses one
                                    ' image with a fixed duration value.
                                    Select Case task.Type

                                        Case ComChannel.TaskType.vmPublicMultiScreen, ComChannel.TaskType.vmMultiScreen, ComChannel.TaskType.vmManualMultiScreen

                                            Dim sq As vmMedia.sSequence

                                            sq = vmMedia.GetSequenceDetails(task.ID, mDBConnectString)

                                            Dim index As New IndexSMIL(intResolutionX, intResolutionY,
                                                                 sq.ImageCount, sq.Duration,
                                                                 intMovieX, intMovieY, intMovieWidth, intMovieHeight, strMovieName)
                                            strSMIL = index.Create

                                        Case Else

                                            Dim index As New IndexSMIL(intResolutionX, intResolutionY,
                                                                 1, 38400,
                                                                 intMovieX, intMovieY, intMovieWidth, intMovieHeight, strMovieName)
                                            strSMIL = index.Create
                                    End Select

                                End If
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Exception
                ' Clearing the text makes any failure return "", so callers never get a half-built
                ' index.
                strSMIL = ""
                Console.WriteLine(ex.ToString)
                If ex.Message = "The operation has timed out" Then
                    frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & mHost & " Connection TimeOut")
                    vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & mHost & " Connection TimeOut")
                    If mDebugMode Then
                        frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                        vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                    End If
                Else
                    frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                    vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                End If
            End Try

            Return strSMIL

        End Function

        ''' <summary>
        ''' Starts playback on the device by posting JSON to app/exec. The uri points at the file in
        ''' /user-data/, served by the device itself on localhost:8080, where UploadFile stored it.
        ''' The result is True unless an exception occurs; the reply body is read but not inspected.
        ''' </summary>
        Public Function LaunchSMIL(ByVal strFileName As String) As Boolean

            LaunchSMIL = True

            Try

                Dim strParameter As String
                Dim Request As WebRequest = Nothing
                Dim Response As WebResponse = Nothing
                Dim strUrl As String

                strUrl = "http://" & mHost & "/v2/app/exec?access_token=" & AccessToken
                Request = WebRequest.Create(strUrl)
                Request.Method = "POST"
                Request.ContentType = "application/json"

                strParameter = "{"
                ' The name must match the file name UploadFile sent: for index.smil the uri ends
                ' in /v2/user-data/index.smil.
                strParameter = strParameter & """uri"":""http://localhost:8080/v2/user-data/" & strFileName & ""","
                strParameter = strParameter & """packageName"":""com.iadea.player"","
                strParameter = strParameter & """className"":""com.iadea.player.SmilActivity"","
                strParameter = strParameter & """action"":""android.intent.action.VIEW"""
                strParameter = strParameter & "}"

                Dim requestBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(strParameter)
                Request.ContentLength = requestBytes.Length

                Using requestStream As Stream = Request.GetRequestStream()
                    requestStream.Write(requestBytes, 0, requestBytes.Length)
                    requestStream.Close()

                    Response = Request.GetResponse()

                    Dim strResponse As String

                    Using reader As StreamReader = New StreamReader(Response.GetResponseStream(), System.Text.Encoding.UTF8)
                        strResponse = reader.ReadToEnd()
                    End Using
                End Using

            Catch ex As Exception

                LaunchSMIL = False
                Console.WriteLine(ex.ToString)
                If ex.Message = "The operation has timed out" Then
                    frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & mHost & " Connection TimeOut")
                    vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & mHost & " Connection TimeOut")
                    If mDebugMode Then
                        frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                        vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                    End If
                Else
                    frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                    vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                End If

            End Try

        End Function

        ''' <summary>
        ''' Posts the same JSON body as LaunchSMIL, but to app/start instead of app/exec. Unlike the
        ''' other request methods, a failure here is written only to the database log, not to the
        ''' form log, and timeouts get no separate message.
        ''' </summary>
        Public Function SetStartupApp(ByVal strFileName As String) As Boolean

            SetStartupApp = True

            Try

                Dim strParameter As String
                Dim Request As WebRequest = Nothing
                Dim Response As WebResponse = Nothing
                Dim strUrl As String

                strUrl = "http://" & mHost & "/v2/app/start?access_token=" & AccessToken
                Request = WebRequest.Create(strUrl)
                Request.Method = "POST"
                Request.ContentType = "application/json"

                strParameter = "{"
                strParameter = strParameter & """uri"":""http://localhost:8080/v2/user-data/" & strFileName & ""","
                strParameter = strParameter & """packageName"":""com.iadea.player"","
                strParameter = strParameter & """className"":""com.iadea.player.SmilActivity"","
                strParameter = strParameter & """action"":""android.intent.action.VIEW"""
                strParameter = strParameter & "}"

                Dim requestBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(strParameter)
                Request.ContentLength = requestBytes.Length

                Using requestStream As Stream = Request.GetRequestStream()
                    requestStream.Write(requestBytes, 0, requestBytes.Length)
                    requestStream.Close()

                    Response = Request.GetResponse()

                    Dim strResponse As String

                    Using reader As StreamReader = New StreamReader(Response.GetResponseStream(), System.Text.Encoding.UTF8)
                        strResponse = reader.ReadToEnd()
                    End Using
                End Using

            Catch ex As Exception
                SetStartupApp = False
                Console.WriteLine(ex.ToString)
                vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
            End Try

        End Function

        ''' <summary>
        ''' Reads the terminal and movie for this task, deletes the movie-tagged files on the device
        ''' and removes the local movie file through vmMedia when it exists. It then deletes the
        ''' movie row and the task rows. The result is True unless an exception occurs, including
        ''' when no matching row was found.
        ''' </summary>
        Public Function StopMovie() As Boolean
            StopMovie = True
            Dim strParameter As String

            Try
                Using cn1 As New SqlConnection(mDBConnectString)

                    cn1.Open()
                    strParameter = "select "
                    strParameter = strParameter & "NVTerminal.Name TerminalName, IP_Add, "
                    strParameter = strParameter & "NVMovies.ID MovieID, NVMovies.Local MovieLocal, PhysicalPath, FileHash "
                    strParameter = strParameter & "from NVTerminal, NVFTPUpload, NVMovies "
                    strParameter = strParameter & "where NVFTPUpload.NVTerminalID = NVTerminal.ID "
                    strParameter = strParameter & "and NVFTPUpload.NVMovieID = NVMovies.ID "
                    strParameter = strParameter & "and NVFTPUpload.ID = " & mTaskID & " "

                    Using cmd1 As New SqlCommand(strParameter, cn1)
                        Using dt1 As SqlDataReader = cmd1.ExecuteReader

                            If dt1.Read Then

                                frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : stopping movie  - " & dt1.Item("TerminalName").ToString & ": ")
                                vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : stopping movie  - " & dt1.Item("TerminalName").ToString & ": ")
                                ' Its result is not checked, so the "movie stopped" line is logged
                                ' even if the remote delete failed.
                                ClearRemoteDirectory("viewMAX Movie")

                                frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : movie stopped - " & dt1.Item("TerminalName").ToString)
                                vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : movie stopped - " & dt1.Item("TerminalName").ToString)

                                ' File.Exists returns False for an empty or missing path, so rows
                                ' without a stored file skip the removal call.
                                If File.Exists(dt1.Item("PhysicalPath").ToString) Then
                                    vmMedia.RemoveMovieFile(dt1.Item("MovieLocal"), dt1.Item("MovieID"), dt1.Item("FileHash").ToString, dt1.Item("PhysicalPath").ToString, mDBConnectString)
                                End If

                            End If
                        End Using
                    End Using

                    ' The movie row is deleted first because it is found through the join on
                    ' NVFTPUpload. Deleting the task rows first would leave nothing to match. Both
                    ' deletes run even when the select above found no row.
                    strParameter = "delete NVMovies "
                    strParameter = strParameter & "from NVMovies "
                    strParameter = strParameter & "inner join NVFTPUpload "
                    strParameter = strParameter & "on NVFTPUpload.NVMovieID = NVMovies.ID "
                    strParameter = strParameter & "where NVFTPUpload.ID = " & mTaskID & " "
                    Using cmd3 As New SqlCommand(strParameter, cn1)
                        cmd3.ExecuteNonQuery()
                    End Using

                    strParameter = "delete "
                    strParameter = strParameter & "from NVFTPUpload "
                    strParameter = strParameter & "where ID = " & mTaskID & " "
                    ' Removes the task row together with every row whose ParentID is this task,
                    ' which covers direct children only.
                    strParameter = strParameter & "or ParentID = " & mTaskID & " "
                    Using cmd2 As New SqlCommand(strParameter, cn1)
                        cmd2.ExecuteNonQuery()
                    End Using
                End Using

            Catch ex As Exception
                StopMovie = False
                Console.WriteLine(ex.ToString)
                frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)

            End Try

        End Function

#End Region

#Region "Private Methods"

        ''' <summary>
        ''' Performs a flat key lookup on JSON text. It strips the outer braces, splits on commas,
        ''' then splits each pair on colons and compares the quote-trimmed key. Example:
        ''' {"access_token":"abc","token_type":"bearer"} with key access_token returns abc. Values
        ''' that contain a comma or colon are cut at that character. Only quotes are trimmed, so
        ''' spaces around a key stop it from matching. A missing key returns "".
        ''' </summary>
        Private Function GetJSONValue(ByVal Parameter As String, ByVal Code As String) As String

            GetJSONValue = ""

            Try
                Dim arrPairs() As String
                Dim arrKeyValue() As String

                Dim element As String
                Code = Code.TrimStart("{"c)
                Code = Code.TrimEnd("}"c)

                arrPairs = Split(Code, ",")

                For Each element In arrPairs
                    ' An element without a colon has no second item, so reading it throws. The
                    ' Catch then logs the error and returns "".
                    arrKeyValue = Split(element, ":")
                    If Parameter = arrKeyValue(0).Trim(""""c) Then
                        Return arrKeyValue(1).Trim(""""c)
                    End If
                Next
            Catch ex As Exception
                GetJSONValue = ""
                Console.WriteLine(ex.ToString)
                frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
            End Try

        End Function

        ''' <summary>
        ''' Maps the lowercased extension to a MIME type and always appends a UTF-8 charset.
        ''' Example: "Picture01.JPG" has extension ".jpg" and gives "image/jpeg; charset=UTF-8". An
        ''' unknown or missing extension gives "application/octet-stream; charset=UTF-8".
        ''' </summary>
        Public Function GetContentType(ByVal FileName As String) As String

            Dim finfo As New FileInfo(FileName)

            Dim returnValue As String
            Select Case finfo.Extension.ToLower
                Case ".bmp"
                    returnValue = "image/bmp"
                Case ".gif"
                    returnValue = "image/gif"
                Case ".jpg"
                    returnValue = "image/jpeg"
                Case ".png"
                    returnValue = "image/png"
                Case ".smil"
                    returnValue = "application/smil+xml"
                Case ".html"
                    returnValue = "text/html"
                Case ".mpeg", ".mpg", ".mpe"
                    returnValue = "video/mpeg"
                Case ".avi"
                    returnValue = "video/x-msvideo"
                Case ".qt", ".mov"
                    returnValue = "video/quicktime"
                Case Else
                    returnValue = "application/octet-stream"
            End Select

            returnValue &= "; charset=UTF-8"
            Return returnValue

        End Function

        ''' <summary>
        ''' Asks files/find for up to 100 entries, parses the reply by hand and deletes each entry
        ''' whose etag equals strTag, or every entry when strTag is "*". Files beyond those returned
        ''' are not seen in one call. The result is the number of successful deletes, or -1 when an
        ''' exception occurs.
        ''' </summary>
        Private Function DeleteFilesByTag(ByVal strTag As String) As Integer

            Dim IntResult As Integer = 0

            Try

                Dim bytParameter As Byte()
                Dim strParameter As String
                Dim Request As WebRequest = Nothing
                Dim Response As WebResponse = Nothing
                Dim strUrl As String
                Dim strResponse As String

                strUrl = "http://" & mHost & "/v2/files/find?access_token=" & AccessToken
                Request = WebRequest.Create(strUrl)
                Request.Method = "POST"
                Request.ContentType = "application/x-www-form-urlencoded; charset=UTF-8"

                strParameter = "maxResults=100"
                bytParameter = System.Text.Encoding.UTF8.GetBytes(strParameter)
                Request.ContentLength = bytParameter.Length

                Using requestStream As Stream = Request.GetRequestStream()
                    requestStream.Write(bytParameter, 0, bytParameter.Length)
                    requestStream.Close()
                    Response = Request.GetResponse()
                    Using reader As StreamReader = New StreamReader(Response.GetResponseStream(), System.Text.Encoding.UTF8)
                        strResponse = reader.ReadToEnd()
                    End Using
                End Using

                Dim strCodes As String
                Dim strFileList As String
                Dim FileArray() As String
                Dim blnDelete As Boolean
                Dim ID As String
                Dim arrFields() As String
                Dim element As String
                ' The records lie between "[{" and "}]"; an empty list gives an empty text.
                strCodes = Mid(strResponse, InStr(strResponse, "[{", CompareMethod.Text) + 2, Math.Max(0, InStr(strResponse, "}]", CompareMethod.Text) - InStr(strResponse, "[{", CompareMethod.Text) - 2))

                ' Example: for tag T, the text "id":"a1","etag":"T"},{"id":"b2","etag":"x" splits
                ' into two records. Only a1 matches, so one delete is sent.
                FileArray = Split(strCodes, "},{")

                For Each strFileList In FileArray
                    ID = ""
                    blnDelete = False

                    ' Fields are split on commas, so a value containing a comma shifts the
                    ' following fields; only keys that still match exactly are used.
                    arrFields = Split(strFileList, ",")

                    For Each element In arrFields
                        Dim arrKeyValue() As String
                        arrKeyValue = Split(element, ":")
                        ' Keys are compared with their quotes, so a field matches only when it
                        ' reads exactly "id" with no spaces around it.
                        If arrKeyValue(0) = """id""" Then
                            ID = arrKeyValue(1).Trim(""""c)
                        End If
                        If arrKeyValue(0) = """etag""" Then
                            ' "*" selects every record, whatever its etag.
                            If strTag = "*" Or strTag = arrKeyValue(1).Trim(""""c) Then
                                blnDelete = True
                            End If
                        End If
                    Next
                    If blnDelete Then
                        ' A record with a matching tag but no id field sends an empty id. Failed
                        ' deletes are not counted, but the loop carries on.
                        If DeleteFile(ID) Then
                            IntResult = IntResult + 1
                        End If
                    End If
                Next

            Catch ex As Exception
                ' -1 tells an exception apart from a result of 0 deletes.
                IntResult = -1
                Console.WriteLine(ex.ToString)
                frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
            End Try

            Return IntResult

        End Function

        ''' <summary>
        ''' Deletes one remote file by id through files/delete. The id is inserted into the form
        ''' body without URL encoding. The result is True when the server answered without an error
        ''' status, and False after logging any exception.
        ''' </summary>
        Private Function DeleteFile(ByVal strFileID As String) As Boolean

            DeleteFile = True

            Try

                Dim strParameter As String
                Dim Request As WebRequest = Nothing
                Dim Response As WebResponse = Nothing
                Dim strUrl As String

                strUrl = "http://" & mHost & "/v2/files/delete?access_token=" & AccessToken
                Request = WebRequest.Create(strUrl)
                Request.Method = "POST"
                Request.ContentType = "application/x-www-form-urlencoded; charset=UTF-8"

                strParameter = "id=" & strFileID

                Dim requestBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(strParameter)
                Request.ContentLength = requestBytes.Length

                Using requestStream As Stream = Request.GetRequestStream()
                    requestStream.Write(requestBytes, 0, requestBytes.Length)
                    requestStream.Close()

                    Response = Request.GetResponse()

                    Dim strPostResponse As String

                    Using reader As StreamReader = New StreamReader(Response.GetResponseStream(), System.Text.Encoding.UTF8)
                        strPostResponse = reader.ReadToEnd()
                        DeleteFile = True
                    End Using
                End Using

            Catch ex As Exception

                DeleteFile = False
                Console.WriteLine(ex.ToString)
                If ex.Message = "The operation has timed out" Then
                    frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & mHost & " Connection TimeOut")
                    vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & mHost & " Connection TimeOut")
                    If mDebugMode Then
                        frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                        vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                    End If
                Else
                    frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                    vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                End If

            End Try

        End Function

#End Region

    End Class
End Namespace
