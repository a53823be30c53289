' Sends content for one upload task to a remote device over FTP and logs each step. Every instance
' is bound to one task ID, one FTP host and one database connection string. Each public method
' builds its own FtpWebRequest objects from those fields and reads the task's rows from
' NVFTPUpload and its joined tables. UploadSequence writes parameter.xml and then numbered images
' through UploadImage. UploadMovie creates the movie folder, sends a local movie file and then
' writes mplayer.xml; StopMovie overwrites mplayer.xml and then deletes the movie and task rows.
' Failures are caught inside each method and logged, and are reported to the caller only through a
' Boolean result, or not at all for ClearRemoteDirectory.
Imports System.Net
Imports System.IO
Imports System.IO.File
Imports System.Web
Imports System.Windows.Forms
Imports System.Text
Imports System.Data.SqlClient
Imports Bounce

''' <summary>
''' Holds no open connections between calls, because each method opens and closes its own database
''' connection and FTP requests; the effect on the remote device still depends on which methods run
''' and in what order.
''' </summary>
Public Class vmFTP

    ''' <summary>
    ''' Connection string used for every database query in this class; it is also handed to vmlWrite
    ''' and to vmMedia.RemoveMovieFile.
    ''' </summary>
    Private mDBConnectString As String
    ''' <summary>
    ''' Primary key of the NVFTPUpload row that every query filters on, and the number shown after
    ''' "Task #C" in each log message.
    ''' </summary>
    Private mTaskID As Integer
    Private mConnectorName As String

    Private mHost As String
    Private mCredential As NetworkCredential
    ''' <summary>
    ''' Timeout in seconds, multiplied by 1000 because FtpWebRequest.Timeout is in milliseconds, so
    ''' 30 becomes 30000; the image and XML uploads in UploadImage, UploadSequence and UploadMovie
    ''' use frmMain.intUploadTimeOut instead.
    ''' </summary>
    Private mTimeOut As Integer
    Private mDeviceName As String
    ''' <summary>
    ''' When True, each request's Proxy is set to Nothing so it connects directly instead of through
    ''' the default proxy.
    ''' </summary>
    Private mNotUseProxy As Boolean
    ''' <summary>
    ''' Copied to UsePassive on every request, so one setting covers listing, deleting, folder
    ''' creation and uploads.
    ''' </summary>
    Private mPassiveMode As Boolean
    Private mDebugMode As Boolean

    Private vmlWrite As vmLog = New vmLog

    ''' <summary>
    ''' Only stores its arguments; nothing is contacted until a method is called. TaskID and TimeOut
    ''' are declared ByRef but only read, and their Integer values are copied into fields, so later
    ''' changes to the caller's variables do not reach this instance.
    ''' </summary>
    Public Sub New(ByVal ConnectorName As String, _
                   ByRef TaskID As Integer, _
                   ByVal Host As String, _
                   ByVal Credendial As NetworkCredential, _
                   ByRef TimeOut As Integer, _
                   ByVal DeviceName As String, _
                   ByVal NotUseProxy As Boolean, _
                   ByVal PassivMode As Boolean, _
                   ByVal DebugMode As Boolean, _
                   ByVal DBConnectString As String)

        mConnectorName = ConnectorName
        mTaskID = TaskID
        mHost = Host
        mCredential = Credendial
        mTimeOut = TimeOut
        mDeviceName = DeviceName
        mNotUseProxy = NotUseProxy
        mPassiveMode = PassivMode
        mDebugMode = DebugMode
        mDBConnectString = DBConnectString

        vmlWrite.ConnectString = mDBConnectString

    End Sub

    ''' <summary>
    ''' Lists strPath on the host and deletes the listed entries one at a time, each with its own
    ''' DeleteFile request. strPath must be empty or begin with "/", because it is appended straight
    ''' after the host. An error stops the loop at that entry and is logged, except FTP 550 replies,
    ''' which are only written to the console.
    ''' </summary>
    Public Sub ClearRemoteDirectory(ByVal strPath As String)

        Try

            Dim reqDir As FtpWebRequest = Nothing
            Dim rspDir As FtpWebResponse = Nothing
            Dim reqDelFile As FtpWebRequest = Nothing
            Dim rspDelFile As FtpWebResponse = Nothing

            Try
                reqDir = CType(WebRequest.Create("ftp://" & mHost & strPath), FtpWebRequest)
                With reqDir
                    If mNotUseProxy Then
                        .Proxy = Nothing
                    End If
                    .Credentials = mCredential
                    .Method = WebRequestMethods.Ftp.ListDirectory
                    .UsePassive = mPassiveMode
                    .UseBinary = True
                    .KeepAlive = False
                    .Timeout = mTimeOut * 1000
                End With
                ' GetResponse throws a WebException when the folder does not exist; its message
                ' then contains "(550)", which the catch below treats as nothing to clear.
                rspDir = CType(reqDir.GetResponse, FtpWebResponse)

                Using sr As StreamReader = New StreamReader(rspDir.GetResponseStream)

                    ' Nothing is read when the listing is empty, so no delete request is made.
                    If Not sr.EndOfStream Then
                        Dim strLine As String = sr.ReadLine
                        ' ReadLine returns Nothing at end of stream, and in Visual Basic Nothing =
                        ' "" is True, so the loop ends at the end of the listing or at the first
                        ' blank line, whichever comes first.
                        While Not strLine = ""
                            Console.WriteLine(strLine)
                            ' Or does not short-circuit, so every test runs, and any non-empty
                            ' strPath makes the whole condition True. Example: at the root
                            ' "picture01.jpg" and "parameter.xml" are deleted but "mplayer.xml" is
                            ' kept, while in "/movie" a name like "movie42.mp4" is deleted. The
                            ' comparisons are case-sensitive, so "PICTURE01.JPG" is kept at the
                            ' root.
                            If Not strPath = "" Or strLine.EndsWith(".jpg") Or strLine.EndsWith(".gif") Or strLine.EndsWith(".bmp") Or strLine.EndsWith(".png") Or strLine = "parameter.xml" Then
                                ' A server may list "movie1.mp4" or "movie/movie1.mp4"; either way the
                                ' file is deleted in strPath.
                                reqDelFile = CType(WebRequest.Create("ftp://" & mHost & strPath & "/" & Path.GetFileName(strLine)), FtpWebRequest)
                                With reqDelFile
                                    If mNotUseProxy Then
                                        .Proxy = Nothing
                                    End If
                                    .Credentials = mCredential
                                    .UsePassive = mPassiveMode
                                    .KeepAlive = True
                                    .Method = WebRequestMethods.Ftp.DeleteFile
                                End With
                                ' Each delete runs while the listing response is still open; the
                                ' reply text is only printed, and a failure here jumps to the
                                ' catch and leaves the rest of the listing unprocessed.
                                rspDelFile = CType(reqDelFile.GetResponse, FtpWebResponse)
                                Console.WriteLine(rspDelFile.StatusDescription)
                                rspDelFile.Close()
                                rspDelFile = Nothing
                            End If

                            strLine = sr.ReadLine
                        End While
                    End If
                End Using

                rspDir.Close()
                rspDir = Nothing

            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                ' 550 is the FTP reply for an unavailable file or folder, so a missing folder is
                ' not passed to frmMain.UpdateLog or the database log.
                If InStr(ex.Message, "(550)") = 0 Then
                    frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                    vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                End If

            Finally
                If Not reqDir Is Nothing Then
                    reqDir = Nothing
                End If
                If Not rspDir Is Nothing Then
                    rspDir = Nothing
                End If
                If Not reqDelFile Is Nothing Then
                    reqDelFile = Nothing
                End If
                If Not rspDelFile Is Nothing Then
                    rspDelFile = Nothing
                End If
            End Try
        Catch ex As Exception
            ' Only writes to the console, so an exception raised while logging an error is not
            ' passed on to the caller.
            Console.WriteLine(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Sends bytBuffer in one write as strFileName in the host's root folder. Returns True on
    ''' success, or False after logging any exception. The whole buffer is held in memory and its
    ''' length is sent as ContentLength. UploadSequence calls this once per image and stops after
    ''' the first False.
    ''' </summary>
    Public Function UploadImage(ByVal strFileName As String, _
                                ByVal bytBuffer() As Byte) As Boolean

        ' Variables declaration
        Dim blnReturn As Boolean = True

        '  Ftp request
        Dim reqFTP As FtpWebRequest = Nothing

        Try
            reqFTP = CType(WebRequest.Create("ftp://" & mHost & "/" & strFileName), FtpWebRequest)

            With reqFTP
                If mNotUseProxy Then
                    .Proxy = Nothing
                End If

                .Credentials = mCredential
                .Method = WebRequestMethods.Ftp.UploadFile
                .UsePassive = mPassiveMode
                .UseBinary = True
                ' KeepAlive True lets the consecutive image uploads from UploadSequence reuse the
                ' control connection instead of reconnecting for each file.
                .KeepAlive = True
                ' Uses frmMain.intUploadTimeOut in seconds rather than mTimeOut; a value of 60
                ' gives 60000 ms.
                .Timeout = frmMain.intUploadTimeOut * 1000
            End With

            ' Reading chunk of bytes from the file
            reqFTP.ContentLength = bytBuffer.Length

            ' Writing the chunk to the FTP server
            Using streamFTP As Stream = reqFTP.GetRequestStream
                ' Writing and closing the stream performs the transfer; any failure raised here is
                ' caught below and turns the result to False.
                streamFTP.Write(bytBuffer, 0, bytBuffer.Length)
                streamFTP.Close()
            End Using

            frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : Image " & strFileName & " sent - " & mDeviceName)
            vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : Image " & strFileName & " sent - " & mDeviceName)
            Console.WriteLine("Image sent " & Now.ToLongTimeString & " - " & mTaskID.ToString & " - " & mDeviceName)


        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
            vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
            blnReturn = False

        Finally
            If Not reqFTP Is Nothing Then
                reqFTP = Nothing
            End If
        End Try

        Return blnReturn

    End Function

    ''' <summary>
    ''' Sends the task's image sequence: first the terminal's ParameterXML as parameter.xml, then
    ''' each image as picture01.jpg, picture02.jpg and so on in SequenceOrder. Both queries share
    ''' one open connection, and the first reader is closed before the second command runs, because
    ''' a SqlConnection without multiple active result sets allows only one open reader. A failed
    ''' parameter.xml upload, a failed image or a null image makes the result False and stops
    ''' further images.
    ''' </summary>
    Public Function UploadSequence() As Boolean

        ' The return value 
        Dim blnSucceess As Boolean = True

        Dim objFTPUploaded As FtpWebRequest = Nothing
        Dim intImgCount As Integer
        Dim strImageName As String
        Dim strTerminal As String = ""
        Dim strXMLParameter As String = ""

        Try


            ' Select Information from Database
            Using sqlConn As New SqlConnection(mDBConnectString)
                sqlConn.Open()

                Dim strSQLString As String = "select "
                strSQLString += "NVTerminal.Name TerminalName, "
                strSQLString += "NVFTPUpload.ParameterXML "
                strSQLString += "from NVTerminal, NVFTPUpload "
                strSQLString += "where NVFTPUpload.NVTerminalID = NVTerminal.ID "
                strSQLString += "and NVFTPUpload.ID = " & mTaskID & " "

                Using sqlCommand As SqlCommand = New SqlCommand(strSQLString, sqlConn)

                    Using sqlReader As SqlDataReader = sqlCommand.ExecuteReader()

                        ' Only the first row is read. With no match, strTerminal and
                        ' strXMLParameter stay "", so parameter.xml is skipped, log lines show an
                        ' empty terminal name, and the image query still runs.
                        If sqlReader.Read Then
                            strTerminal = sqlReader("TerminalName").ToString
                            ' Parameter XML File

                            If Not IsDBNull(sqlReader("ParameterXML")) Then
                                strXMLParameter = sqlReader("ParameterXML").ToString
                            Else
                                strXMLParameter = ""
                            End If
                        End If

                    End Using
                End Using

                ' Uploading parameter XML file
                Try
                    ' The request object is created even when strXMLParameter is empty, but no
                    ' connection is made until GetRequestStream, which only runs inside the If.
                    objFTPUploaded = CType(WebRequest.Create("ftp://" & mHost & "/parameter.xml"), FtpWebRequest)

                    If Not strXMLParameter = "" Then
                        With objFTPUploaded
                            If mNotUseProxy Then
                                .Proxy = Nothing
                            End If

                            .Credentials = mCredential
                            .Method = WebRequestMethods.Ftp.UploadFile
                            .UsePassive = mPassiveMode
                            .UseBinary = True
                            .KeepAlive = True
                            .Timeout = frmMain.intUploadTimeOut * 1000
                        End With

                        ' Encoding the string into Byte Array
                        Dim OneByte As System.Text.ASCIIEncoding = New System.Text.ASCIIEncoding()
                        ' ASCIIEncoding replaces every character above 127 with "?", so the XML
                        ' text arrives unchanged only if it is plain ASCII.
                        Dim Bytes() As Byte = OneByte.GetBytes(strXMLParameter)

                        ' Reading chunk of bytes from the file
                        objFTPUploaded.ContentLength = Bytes.Length

                        ' Writing the chunk to the FTP server
                        Using Stream As Stream = objFTPUploaded.GetRequestStream
                            Stream.Write(Bytes, 0, Bytes.Length)
                            Stream.Close()
                        End Using

                        frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : ParameterXML sent - " & strTerminal)
                        vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : ParameterXML sent - " & strTerminal)
                        Console.WriteLine("Parameter XML sent " & Now.ToLongTimeString & " - " & mTaskID.ToString & " - " & strTerminal)

                    End If

                Catch e As Exception
                    ' A failed parameter.xml upload is logged here and does not end the method,
                    ' but the False value makes the image loop below end before any image is
                    ' uploaded.
                    blnSucceess = False
                    Console.WriteLine(e.ToString)
                    frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & e.ToString)
                    vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & e.ToString)

                Finally
                    objFTPUploaded = Nothing
                End Try

                ' Select Information from Database
                strSQLString = "select "
                strSQLString += "NVFTPUpload.ID, NVFTPUpload.Counter, "
                strSQLString += "NVImages.Image, NVImages.Name ImageName, "
                strSQLString += "NVSequences.ImageCount "
                strSQLString += "from NVSequences, NVImages, NVFTPUpload "
                strSQLString += "where NVFTPUpload.NVSequenceID = NVSequences.ID "
                strSQLString += "and NVImages.NVSequenceID = NVSequences.ID "
                strSQLString += "and NVFTPUpload.ID = " & mTaskID & " "
                ' Rows come in SequenceOrder, and the counter below, not the stored image name,
                ' decides the remote file name, so the first image becomes picture01.jpg.
                strSQLString += "order by NVImages.SequenceOrder "

                Using sqlCommand As SqlCommand = New SqlCommand(strSQLString, sqlConn)

                    Using sqlReader As SqlDataReader = sqlCommand.ExecuteReader()

                        intImgCount = 0

                        ' And evaluates both sides, so Read still advances once after a failure;
                        ' the loop then ends because blnSucceess is False.
                        While sqlReader.Read And blnSucceess

                            If Not IsDBNull(sqlReader("Image")) Then

                                ' Reading image
                                Dim bytImageSequence() As Byte = CType(sqlReader("Image"), Byte())

                                intImgCount = intImgCount + 1
                                ' PadLeft(2, "0"c) pads to at least two digits: 1 becomes
                                ' picture01.jpg, 12 becomes picture12.jpg and 100 becomes
                                ' picture100.jpg. Every file gets a .jpg name whatever format the
                                ' stored bytes have.
                                strImageName = "picture" & intImgCount.ToString.PadLeft(2, "0"c) & ".jpg"

                                blnSucceess = UploadImage(strImageName, bytImageSequence)

                                ' Release memory
                                bytImageSequence = Nothing
                            Else
                                ' A null Image column counts as a failure: the counter does not
                                ' advance, the loop stops, and the images sent before it stay on
                                ' the host.
                                blnSucceess = False
                            End If

                        End While
                    End Using

                End Using
            End Using

        Catch e As Exception
            Console.WriteLine(e.ToString)
            frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & e.ToString)
            vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & e.ToString)
            blnSucceess = False

        End Try

        Return blnSucceess

    End Function

    ''' <summary>
    ''' Delivers the task's movie to the terminal. It creates /movie, uploads the local file as
    ''' movie plus the ID plus the extension when the movie is marked Local, then writes the
    ''' ParameterXML to mplayer.xml. Nothing is sent when the task has no row or its ParameterXML is
    ''' null or empty, and the result stays True in that case. mplayer.xml is sent only if the movie
    ''' upload did not throw; a missing local file is logged but does not stop it.
    ''' </summary>
    Public Function UploadMovie() As Boolean

        Dim blnFTPResult As Boolean = True
        Dim blnLocal As Boolean

        Dim intRotate As Integer


        ' Variables declaration
        Dim strMovieID As String = Nothing
        Dim strTerminalName As String = Nothing
        Dim strMovieName As String = Nothing
        Dim strMovieFileName As String = Nothing
        Dim strPhysicalPath As String = Nothing
        Dim strSQLString As String
        Dim strXMLParameter As String = Nothing
        Dim strXMLMovie As String = Nothing
        Dim strFileHash As String = Nothing

        Try
            ' Connecting to DB
            Using sqlConn As New SqlConnection(mDBConnectString)

                sqlConn.Open()

                ' Select Information from Database
                strSQLString = "select "
                strSQLString += "NVTerminal.IP_Add, NVTerminal.Login, NVTerminal.Password, "
                strSQLString += "NVTerminal.Name TerminalName, NVTerminal.Rotate TerminalRotate, "
                strSQLString += "ParameterXML, "
                strSQLString += "NVMovies.ID as MovieID, NVMovies.Name as MovieName, "
                strSQLString += "NVMovies.Local, NVMovies.PhysicalPath, NVMovies.PlayerType as Player "
                strSQLString += "from NVTerminal, NVFTPUpload, NVMovies "
                strSQLString += "where NVFTPUpload.NVTerminalID = NVTerminal.ID "
                strSQLString += "and NVFTPUpload.NVMovieID = NVMovies.ID "
                strSQLString += "and NVFTPUpload.ID = " & mTaskID & " "

                ' Select Result
                Using sqlCommand As SqlCommand = New SqlCommand(strSQLString, sqlConn)
                    Using sqlReader As SqlDataReader = sqlCommand.ExecuteReader()
                        If sqlReader.Read Then

                            ' CBool and CInt throw on a DBNull Local or Rotate value; the outer
                            ' catch then logs the error and returns False.
                            blnLocal = CBool(sqlReader("Local"))

                            ' Terminal Info
                            intRotate = CInt(sqlReader("TerminalRotate"))

                            ' Movie Info
                            strMovieID = sqlReader("MovieID").ToString
                            strTerminalName = sqlReader("TerminalName").ToString
                            strMovieName = sqlReader("MovieName").ToString
                            strPhysicalPath = sqlReader("PhysicalPath").ToString

                            ' Parameter XML File
                            If Not IsDBNull(sqlReader("ParameterXML")) Then
                                strXMLParameter = sqlReader("ParameterXML").ToString
                            Else
                                strXMLParameter = ""
                            End If

                        End If

                        strMovieFileName = strMovieName
                    End Using
                End Using
            End Using

            ' With no row, strXMLParameter is still Nothing, and Nothing = "" is True in Visual
            ' Basic, so this test also skips the whole transfer.
            If Not strXMLParameter = "" Then

                ' Creating the FTP folder
                frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : Starting FTP movie - " & strTerminalName & ": ")
                vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : Starting FTP movie - " & strTerminalName & ": ")
                ' Any error here, such as the folder already existing, is only printed to the
                ' console, so the upload goes on into whatever folder is there.
                Dim strMovieDirectory As FtpWebRequest = CType(WebRequest.Create("ftp://" & mHost & "/movie"), FtpWebRequest)
                Try
                    With strMovieDirectory
                        If mNotUseProxy Then
                            .Proxy = Nothing
                        End If

                        .Credentials = mCredential
                        .Method = WebRequestMethods.Ftp.MakeDirectory
                        .UsePassive = mPassiveMode
                        .UseBinary = True
                        .Timeout = mTimeOut * 1000
                    End With

                    Using objSFolderResponse As FtpWebResponse = CType(strMovieDirectory.GetResponse, FtpWebResponse)
                        Console.WriteLine(objSFolderResponse.StatusDescription)
                    End Using
                Catch ex As Exception
                    Console.WriteLine(ex.ToString)
                Finally
                    If Not strMovieDirectory Is Nothing Then
                        strMovieDirectory = Nothing
                    End If
                End Try

                If blnLocal Then

                    frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : Movie " & strMovieName & " upload started - " & strTerminalName & ": ")
                    vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : Movie " & strMovieName & " upload started - " & strTerminalName & ": ")

                    ' The remote name is built from the movie ID plus the extension of the stored
                    ' name: ID 42 and name "Promo.mp4" give "movie42.mp4", and a name without an
                    ' extension gives just "movie42".
                    strMovieFileName = "movie" & strMovieID & Path.GetExtension(strMovieFileName)

                    ' Creating movie file FTP
                    Dim objFTPUploaded As FtpWebRequest = CType(WebRequest.Create("ftp://" & mHost & "/movie/" & strMovieFileName), FtpWebRequest)

                    Try
                        With objFTPUploaded
                            If mNotUseProxy Then
                                .Proxy = Nothing
                            End If

                            .Credentials = mCredential
                            .Method = WebRequestMethods.Ftp.UploadFile
                            .UsePassive = mPassiveMode
                            .UseBinary = True
                            .KeepAlive = False
                            .Timeout = mTimeOut * 1000
                        End With

                        ' Copy the contents of the file to the request stream.
                        If File.Exists(strPhysicalPath) Then
                            ' ReadAllBytes loads the entire movie into memory before the write, so
                            ' the process needs room for the whole file at once.
                            Dim bytBufferRead() As Byte = ReadAllBytes(strPhysicalPath)

                            ' Writing the file to the FTP server
                            Dim streamFTP As Stream = objFTPUploaded.GetRequestStream
                            streamFTP.Write(bytBufferRead, 0, bytBufferRead.Length)
                            streamFTP.Close()
                            streamFTP.Dispose()

                            Console.WriteLine("Movie file sent " & Now.ToLongTimeString & " - " & mTaskID.ToString & " - " & strTerminalName)
                            frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : Movie " & strMovieName & " sent - " & strTerminalName)
                            vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : Movie " & strMovieName & " sent - " & strTerminalName)

                        Else
                            ' Nothing is uploaded in this branch, and blnFTPResult stays True, so
                            ' mplayer.xml is still written below.
                            frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : Movie not available - " & strTerminalName & ": ")
                            vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : Movie not available - " & strTerminalName & ": ")

                        End If

                    Catch ex As Exception
                        blnFTPResult = False
                        Console.WriteLine(ex.ToString)
                        frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                        vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)

                    Finally
                        If Not objFTPUploaded Is Nothing Then
                            objFTPUploaded = Nothing
                        End If
                    End Try
                End If

                ' Also reached for non-local movies, which get only mplayer.xml and no file
                ' transfer.
                If blnFTPResult Then
                    frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : MovieXML upload started - " & strTerminalName)
                    vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : MovieXML upload started - " & strTerminalName)
                    Console.WriteLine("MovieXML upload started " & Now.ToLongTimeString & " - " & mTaskID.ToString & " - " & strTerminalName)

                    ' Creating player xml ftp file
                    Dim objFTPUploaded As FtpWebRequest = CType(WebRequest.Create("ftp://" & mHost & "/mplayer.xml"), FtpWebRequest)

                    Try
                        With objFTPUploaded
                            If mNotUseProxy Then
                                .Proxy = Nothing
                            End If

                            .Credentials = mCredential
                            .Method = WebRequestMethods.Ftp.UploadFile
                            .UsePassive = mPassiveMode
                            .UseBinary = True

                            .KeepAlive = False
                            .Timeout = frmMain.intUploadTimeOut * 1000

                            ' Encoding the string into Byte Array
                            Dim OneByte As System.Text.ASCIIEncoding = New System.Text.ASCIIEncoding()
                            ' The same ParameterXML text that UploadSequence writes to
                            ' parameter.xml is written here to mplayer.xml.
                            Dim Bytes() As Byte = OneByte.GetBytes(strXMLParameter)

                            ' Reading chunk of bytes from the file
                            .ContentLength = Bytes.Length

                            ' Writing the chunk to the FTP server
                            Dim Stream As Stream = .GetRequestStream
                            Stream.Write(Bytes, 0, Bytes.Length)
                            Stream.Close()
                            Stream = Nothing
                        End With

                        frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : MovieXML sent - " & strTerminalName)
                        vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : MovieXML sent - " & strTerminalName)
                        Console.WriteLine("MovieXML sent " & Now.ToLongTimeString & " - " & mTaskID.ToString & " - " & strTerminalName)

                    Catch ex As Exception
                        blnFTPResult = False
                        Console.WriteLine(ex.ToString)
                        frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                        vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)

                    Finally
                        If Not objFTPUploaded Is Nothing Then
                            objFTPUploaded = Nothing
                        End If
                    End Try

                End If

            End If

        Catch ex As Exception
            blnFTPResult = False
            Console.WriteLine(ex.ToString)
            frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
            vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)

        End Try

        Return blnFTPResult

    End Function

    ''' <summary>
    ''' Writes the task's ParameterXML to mplayer.xml on the terminal, removes the local movie file
    ''' through vmMedia.RemoveMovieFile, then deletes the movie row and the task rows. The deletes
    ''' run even when the mplayer.xml upload fails, because that failure is caught inside and only
    ''' sets the result to False. An exception from the database or from file removal skips the
    ''' remaining steps and also returns False.
    ''' </summary>
    Public Function StopMovie() As Boolean

        Dim blnFTPstopmovieResult As Boolean = True
        Dim blnLocal As Boolean
        Dim intMovieID As Integer = -1

        Dim strTerminalName As String = Nothing
        Dim strPhysicalPath As String = Nothing
        Dim strSQLString As String
        Dim strXMLParameter As String = Nothing
        Dim strFileHash As String = Nothing

        Try
            ' Connecting to DB
            Using sqlConn As New SqlConnection(mDBConnectString)
                sqlConn.Open()

                ' Select Information from Database
                strSQLString = "select "
                strSQLString += "NVTerminal.Name TerminalName, "
                strSQLString += "ParameterXML, "
                strSQLString += "NVMovies.ID as MovieID, NVMovies.Local, PhysicalPath, FileHash "
                strSQLString += "from NVTerminal, NVFTPUpload, NVMovies "
                strSQLString += "where NVFTPUpload.NVTerminalID = NVTerminal.ID "
                strSQLString += "and NVFTPUpload.NVMovieID = NVMovies.ID "
                strSQLString += "and NVFTPUpload.ID = " & mTaskID.ToString & " "

                ' Select Result
                Using sqlCommand As SqlCommand = New SqlCommand(strSQLString, sqlConn)
                    Using sqlReader As SqlDataReader = sqlCommand.ExecuteReader()

                        ' With no matching row, intMovieID stays -1 and strPhysicalPath stays
                        ' Nothing; File.Exists(Nothing) returns False, so no file removal is
                        ' attempted.
                        If sqlReader.Read Then
                            blnLocal = CBool(sqlReader("Local"))
                            intMovieID = CInt(sqlReader("MovieID"))
                            strTerminalName = sqlReader("TerminalName").ToString
                            strPhysicalPath = sqlReader("PhysicalPath").ToString
                            ' Parameter XML File
                            If Not IsDBNull(sqlReader("ParameterXML")) Then
                                strXMLParameter = sqlReader("ParameterXML").ToString
                            Else
                                strXMLParameter = ""
                            End If

                            ' FileHash is passed on to vmMedia.RemoveMovieFile together with the
                            ' Local flag, the movie ID and the path.
                            strFileHash = sqlReader("FileHash").ToString
                        End If

                    End Using
                End Using


                If Not strXMLParameter = "" Then

                    ' Creating FTP parameter file
                    Dim objFTPUploaded As FtpWebRequest = CType(WebRequest.Create("ftp://" & mHost & "/mplayer.xml"), FtpWebRequest)

                    Try
                        frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : stopping Movie  - " & strTerminalName & ": ")
                        vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : stopping Movie  - " & strTerminalName & ": ")

                        With objFTPUploaded
                            If mNotUseProxy Then
                                .Proxy = Nothing
                            End If

                            .Credentials = mCredential
                            .Method = WebRequestMethods.Ftp.UploadFile
                            .UsePassive = mPassiveMode
                            .UseBinary = True
                            ' Unlike the mplayer.xml upload in UploadMovie, this one leaves
                            ' KeepAlive at its default and uses mTimeOut rather than
                            ' frmMain.intUploadTimeOut.
                            .Timeout = mTimeOut * 1000

                            ' Encoding the string into Byte Array
                            Dim OneByte As System.Text.ASCIIEncoding = New System.Text.ASCIIEncoding()
                            Dim Bytes() As Byte = OneByte.GetBytes(strXMLParameter)

                            ' Reading chunk of bytes from the file
                            .ContentLength = Bytes.Length

                            ' Writing the chunk to the FTP server
                            Dim Stream As Stream = .GetRequestStream
                            Stream.Write(Bytes, 0, Bytes.Length)
                            Stream.Close()
                            Stream = Nothing
                        End With

                        frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : Movie stopped - " & strTerminalName)
                        vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : Movie stopped - " & strTerminalName)
                        Console.WriteLine("Movie stopped " & Now.ToLongTimeString & " - " & mTaskID.ToString & " - " & strTerminalName)

                    Catch ex As Exception
                        blnFTPstopmovieResult = False
                        Console.WriteLine(ex.ToString)
                        frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                        vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)

                    Finally
                        objFTPUploaded = Nothing
                    End Try

                End If

                ' Removal depends only on the path existing on this machine, not on the upload
                ' result; the Local flag is only passed on.
                If File.Exists(strPhysicalPath) Then
                    vmMedia.RemoveMovieFile(blnLocal, intMovieID, strFileHash, strPhysicalPath, mDBConnectString)
                End If 'File Exist

                ' The movie row is deleted first because this join finds it through the task row;
                ' deleting the NVFTPUpload rows first would leave nothing to locate it by here.
                strSQLString = "delete NVMovies "
                strSQLString += "from NVMovies "
                strSQLString += "inner join NVFTPUpload "
                strSQLString += "on NVFTPUpload.NVMovieID = NVMovies.ID "
                strSQLString += "where NVFTPUpload.ID = " & mTaskID.ToString & " "

                Using sqlCommand As SqlCommand = New SqlCommand(strSQLString, sqlConn)
                    sqlCommand.ExecuteNonQuery()
                End Using

                ' Also removes child tasks whose ParentID is this task: for task 17, rows with ID
                ' 17 and rows with ParentID 17 are both deleted.
                strSQLString = "delete "
                strSQLString += "from NVFTPUpload "
                strSQLString += "where ID = " & mTaskID.ToString & " "
                strSQLString += "or ParentID = " & mTaskID.ToString & " "

                Using sqlCommand As SqlCommand = New SqlCommand(strSQLString, sqlConn)
                    sqlCommand.ExecuteNonQuery()
                End Using
            End Using


        Catch ex As Exception
            blnFTPstopmovieResult = False
            Console.WriteLine(ex.ToString)
            frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
            vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)

        End Try

        Return blnFTPstopmovieResult

    End Function

End Class
