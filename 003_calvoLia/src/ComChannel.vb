' Runs one upload job, identified by its job ID, against a single display terminal. The
' constructor only stores the job settings. ExecuteJob then chooses a configuration run or a
' content run from the job type. A content run reads the job row joined to its terminal row and
' works out the resolution, LED and export-path settings. It then dispatches first on task type
' and then on the terminal's protocol to an uploader object, which clears the remote side and
' sends an image, a sequence, a movie or a stop command. Each uploader step reports a Boolean, and
' later steps run only while no earlier step failed; the Task Status methods then record the
' outcome in NVFTPUpload and NVTerminal, and WriteToLog copies messages to the main form and the
' NVLog table.
Imports Bounce
Imports System.IO

''' <summary>
''' Each instance carries the settings of one job. They are given once in the constructor and only
''' read afterwards, and ExecuteJob is the entry point that starts the work.
''' </summary>
Public Class ComChannel

    ''' <summary>
    ''' Numeric codes for kinds of display terminal, kept beside the other enums of this class.
    ''' </summary>
    Public Enum TerminalType
        vmRoomDisplay = 0
        vmPublicDisplay = 1
        vmExternDisplay = 2
        vmClusterDisplay = 3
        vmGroupDisplay = 4
        vmVirtualDisplay = 5
    End Enum

    ''' <summary>
    ''' Passed unchanged to the FTP and SMIL uploaders as their proxy switch.
    ''' </summary>
    Private bolNotUseProxy As Boolean
    Private bolNoFTPJobs As Boolean
    ''' <summary>
    ''' Stored inverted from the constructor's NoFTPPassiveMode argument, so True here means passive
    ''' mode is wanted. Only the FTP uploader receives it, in every FTP branch of ContentJob.
    ''' </summary>
    Private bolUseFTPPassiveMode As Boolean

    ''' <summary>
    ''' ID of the NVFTPUpload row this instance works on. Every job query and job status update
    ''' filters on it, with the number concatenated into the SQL text, and log lines show it as
    ''' "Task #C" followed by the ID.
    ''' </summary>
    Private intJobID As Integer
    ''' <summary>
    ''' Passed to the FTP and SMIL uploaders as their timeout; ExecuteJob prints it to the console
    ''' at the start of each run.
    ''' </summary>
    Private intTimeOut As Integer
    ''' <summary>
    ''' Each method here opens its own short-lived connection from this string, and the same string
    ''' is handed to every uploader so they can reach the database themselves.
    ''' </summary>
    Private strDBConnection As String
    ''' <summary>
    ''' Shown in brackets in the started, complete and failed log lines and passed as the first
    ''' argument to every uploader.
    ''' </summary>
    Private strConnectorName As String
    ''' <summary>
    ''' Base folder for File and HTML5 terminals whose row asks for the default path; ContentJob
    ''' appends the terminal's VirtualID beneath it.
    ''' </summary>
    Private strDefaultExportPath As String
    ''' <summary>
    ''' Raw job type from the caller. ExecuteJob compares it with the private JobType enum, so only
    ''' the values 0 and 1 lead to any work.
    ''' </summary>
    Private intJobType As Integer

    Private intBrightness As Integer = 3

#Region "Public Enums"
    ''' <summary>
    ''' Values written to and compared with NVTerminal.Status. ContentJob contacts a terminal only
    ''' when its stored status equals vmConnected, unless the ignore flag on the main form is set,
    ''' and its Finally block writes either vmConnected or vmFailed back.
    ''' </summary>
    Public Enum TerminalStatus
        vmDisabled = 0
        vmEnabled = 1
        vmConnected = 2
        vmDisconnected = 3
        vmFailed = 3
    End Enum

    ''' <summary>
    ''' Codes of the NVFTPUpload.Type column. ContentJob groups them as follows: single-image types
    ''' 0, 1, 2, 3, 4 and 7; multi-image types 5, 6 and 12; movie 9; and movie stop 11. Codes 8, 10
    ''' and 99 reach branches that send nothing.
    ''' </summary>
    Public Enum TaskType
        vmDefaultScreen = 0
        vmScreen = 1
        vmPublicScreen = 2
        vmManualScreen = 3
        vmManualDefaultScreen = 4
        vmPublicMultiScreen = 5
        vmMultiScreen = 6
        vmPublicDefaultScreen = 7
        vmRemoteControlCommand = 8
        vmMovie = 9
        vmMovieSys = 10
        vmMovieStop = 11
        vmManualMultiScreen = 12
        vmAlias = 99
    End Enum

    ''' <summary>
    ''' Codes of the NVTerminal.Protocol column. Within each task type they choose which uploader
    ''' class ContentJob builds and which sequence of clear, upload, index and launch calls it
    ''' makes.
    ''' </summary>
    Public Enum Protocol
        vmFTP = 0
        vmSMILad = 1
        vmFile = 2
        vmEPOP = 3
        vmSMILrest = 4
        vmLCtag = 5
        vmHTML5 = 6
    End Enum

    ''' <summary>
    ''' Private codes for intJobType: 0 runs ConfigJob and 1 runs ContentJob.
    ''' </summary>
    Private Enum JobType
        vmConfig = 0
        vmContent = 1
    End Enum
#End Region

    ''' <summary>
    ''' Only stores values, with no connection or I/O until ExecuteJob. The last argument is negated
    ''' on storage, so passing NoFTPPassiveMode = False turns passive FTP on.
    ''' </summary>
    Public Sub New(ByVal JobID As Integer, _
                   ByVal TimeOut As Integer, _
                   ByVal ConnectorName As String, _
                   ByVal DBConnectionString As String, _
                   ByVal DefaultExportPath As String, _
                   ByVal JobType As Integer, _
                   ByVal NotUseProxy As Boolean, _
                   ByVal NoFTPPassiveMode As Boolean)

        Me.intJobID = JobID
        Me.intTimeOut = TimeOut
        Me.strConnectorName = ConnectorName
        Me.strDBConnection = DBConnectionString
        Me.strDefaultExportPath = DefaultExportPath
        Me.intJobType = JobType

        Me.bolNotUseProxy = NotUseProxy
        Me.bolUseFTPPassiveMode = Not NoFTPPassiveMode
    End Sub

    ''' <summary>
    ''' Runs synchronously on the caller's thread and returns after the chosen job has finished. A
    ''' job type other than 0 or 1 matches no case, so the method returns after printing the timeout
    ''' without touching the database.
    ''' </summary>
    Public Sub ExecuteJob()

        System.Console.WriteLine("TimeOut: " & intTimeOut)

        Select Case intJobType
            Case JobType.vmConfig
                Me.ConfigJob()
            Case JobType.vmContent
                Me.ContentJob()
        End Select

    End Sub

    ''' <summary>
    ''' Hands the whole configuration step to vmMoDi.EPOP.Configure. No job or terminal status is
    ''' written in this method, so an exception from the constructor or from Configure is only
    ''' printed and logged.
    ''' </summary>
    Private Sub ConfigJob()

        Try
            ' This constructor takes the connector name, job ID, a False flag and the connection
            ' string, but no terminal address or name, unlike the EPOP constructor used in
            ' ContentJob.
            Dim m As New vmMoDi.EPOP(Me.strConnectorName, _
                                    Me.intJobID, _
                                    False, _
                                    Me.strDBConnection)

            m.Configure()

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            WriteToLog("viewMAX Connector", ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Performs one content upload. It loads the job row, decides whether the terminal may be
    ''' contacted, dispatches by task type and protocol, and records success or failure in the
    ''' Finally block. bolTaskFail starts False and changes only through an uploader's result, an
    ''' empty index or movie result, or an exception; this matters because the Finally block reads
    ''' False as success.
    ''' </summary>
    Private Sub ContentJob()

        Dim bolTaskFail As Boolean = False
        Dim bolDisabledTerminal As Boolean = False
        Dim bolUseDefaultExportPath As Boolean = True
        Dim intTaskType As Integer
        ' The value -1 shows that no job row was read. If no row is read it stays -1 and reaches
        ' SetTerminalStatus unchanged.
        Dim intTerminalID As Integer = -1
        ' intTerminalRes and intImageRes hold the terminal's two resolutions after rotation has
        ' been applied in the Rotate branch. Index builders and the HTML5 uploader receive them in
        ' the order image first, terminal second.
        Dim intTerminalRes As Integer = 0
        ' Retry count read from the job row, to which JobFail adds one. It stays 0 when the
        ' failure happens before the Counter column is read.
        Dim intUploadCounter As Integer = 0
        Dim intHTMLReload As Integer = 0
        Dim intImageRes As Integer = 0
        ' Stays 0 when StatusLEDColor is NULL. Only the SMIL REST index builders receive it; the
        ' SMIL ad branches pass 0 in its place.
        Dim lngStatusLEDColor As Long = 0
        Dim strExportPath As String
        Dim strFileList() As String
        ' Holds index text for SMIL terminals. For movie uploads it is the return value of
        ' UploadMovie, and an empty string there counts as failure.
        Dim strIndex As String = Nothing
        Dim strFileListDefault() As String = Nothing
        Dim intIntervalDefault As Long = 0
        ' Stays 0 unless EnableStatusLED is true and StatusLEDLevel is not NULL. Like the colour,
        ' it reaches only the SMIL REST index builders.
        Dim intLEDLevel As Integer = 0

        Try
            Dim strSQL As String
            ' The connection and the reader below stay open for the whole upload, because every
            ' branch keeps reading columns such as IP_Add and TerminalName from the reader while
            ' it transfers. The Using blocks close both even when an uploader throws.
            Using SQLCon = New SqlClient.SqlConnection(strDBConnection)
                SQLCon.Open()

                ' Reads one row that joins the job to its terminal. The column aliases TaskType,
                ' ImageID, TerminalID, VirtualID, TerminalName and TerminalStatus are the names
                ' the reader is indexed by below, so renaming one here needs the same change at
                ' every use.
                strSQL = "select "
                strSQL &= "NVFTPUpload.Type as TaskType, NVFTPUpload.NVImageID as ImageID, Counter, StatusLEDColor, StatusLEDLevel, "
                strSQL &= "NVTerminal.ID TerminalID, NVTerminal.VirtualID VirtualID, NVTerminal.Name TerminalName, NVTerminal.Status TerminalStatus, EnableStatusLED, "
                strSQL &= "NVTerminal.IP_Add, NVTerminal.Login, NVTerminal.Password, HTMLReload, Rotate, Res_Horizontal, Res_Vertical, "
                strSQL &= "NVTerminal.Protocol, NVTerminal.UseDefaultExportPath, NVTerminal.ExportPath "
                strSQL &= "from NVFTPUpload "
                strSQL &= "inner join NVTerminal "
                strSQL &= "on NVFTPUpload.NVTerminalID  = NVTerminal.ID "

                ' The job ID goes in as an integer string. Only the first row returned is read.
                strSQL &= "where NVFTPUpload.ID = " & Me.intJobID.ToString & " "
           
                Using SQLCmd = New SqlClient.SqlCommand(strSQL, SQLCon), _
                      reader = SQLCmd.ExecuteReader

                    ' When no row matches, nothing below runs, so no started line is logged and
                    ' JobActive is not called.
                    If reader.Read Then
                        ' The terminal ID is taken before anything else. Because of this, an
                        ' exception later in this block still lets the Finally block update the
                        ' right terminal rather than ID -1. TerminalID and HTMLReload are cast
                        ' without a NULL check, so a NULL in either throws and fails the job.
                        intTerminalID = CType(reader("TerminalID"), Integer)
                        ' The HTMLReload column is passed only to the HTML5 uploader.
                        intHTMLReload = CType(reader("HTMLReload"), Integer)

                        ' Logged before any status checks, so a started line also appears for
                        ' terminals that are then skipped as not connected.
                        Me.WriteToLog("viewMAX Connector", "Task #C" & Me.intJobID.ToString & " [" & Me.strConnectorName & "] : started - " & reader("TerminalName").ToString & "/" & reader("Protocol").ToString)

                        ' ----------------------------
                        ' Assign Terminal Originations
                        ' ----------------------------

                        If CType(reader("Rotate"), Integer) = 0 Or CType(reader("Rotate"), Integer) = 2 Then
                            ' Rotate values 0 and 2 keep Res_Vertical as intTerminalRes and
                            ' Res_Horizontal as intImageRes, and any other value swaps them. For
                            ' example, with Res_Horizontal 1920 and Res_Vertical 1080, Rotate 0
                            ' gives intTerminalRes 1080 and intImageRes 1920, while Rotate 1 gives
                            ' 1920 and 1080. A NULL Rotate or resolution makes CType throw, which
                            ' the Catch turns into a failed job.
                            intTerminalRes = CType(reader("Res_Vertical"), Integer)
                            intImageRes = CType(reader("Res_Horizontal"), Integer)
                        Else
                            ' Reached for Rotate 1, 3 or any other non-NULL value, with the two
                            ' resolutions swapped.
                            intTerminalRes = CType(reader("Res_Horizontal"), Integer)
                            intImageRes = CType(reader("Res_Vertical"), Integer)
                        End If

                        ' StatusLEDColor is read as Long, and a NULL keeps the default 0.
                        If Not IsDBNull(reader("StatusLEDColor")) Then
                            lngStatusLEDColor = CType(reader("StatusLEDColor"), Long)
                        End If

                        ' EnableStatusLED has no NULL check, so a NULL there throws and fails the
                        ' job. The level is cast through its string form, so it must hold digits
                        ' an Integer can take.
                        If CType(reader("EnableStatusLED"), Boolean) = True Then
                            If Not IsDBNull(reader("StatusLEDLevel")) Then
                                intLEDLevel = CType(reader("StatusLEDLevel").ToString, Integer)
                            End If
                        End If


                        ' A console-only trace with the local time, which is not written to NVLog.
                        Console.WriteLine("Thread started: " & Now.ToLongTimeString & " - C" & Me.intJobID.ToString & " - " & reader("TerminalName").ToString)


                        ' --------------------------------------------------------
                        'get export path (default or configured)
                        ' --------------------------------------------------------
                        If Not IsDBNull(reader("UseDefaultExportPath")) Then
                            ' A NULL UseDefaultExportPath is treated as True, the same as the
                            ' initial value.
                            bolUseDefaultExportPath = CType(reader("UseDefaultExportPath"), Boolean)
                        Else
                            bolUseDefaultExportPath = True
                        End If

                        If bolUseDefaultExportPath Then
                            ' TrimEnd removes all trailing backslashes so that exactly one
                            ' separator comes before the VirtualID. For example, a default path of
                            ' D:\Export\ with VirtualID 17 gives D:\Export\17. Only the File and
                            ' HTML5 uploaders use strExportPath.
                            strExportPath = Me.strDefaultExportPath.TrimEnd("\") & "\" & reader("VirtualID").ToString
                        Else
                            ' A NULL ExportPath turns into an empty string, so the result is a
                            ' backslash followed by the VirtualID.
                            strExportPath = reader("ExportPath").ToString.TrimEnd("\") & "\" & reader("VirtualID").ToString
                        End If

                        ' When the ignore flag on the main form is False, only a terminal whose
                        ' Status equals vmConnected (2) is contacted, and NULL or any other value
                        ' skips the upload. When the flag is True, the stored status is not read
                        ' at all.
                        If frmMain.bolIgnoreStatus = False Then
                            If Not IsDBNull(reader("TerminalStatus")) Then
                                If CType(reader("TerminalStatus"), Integer) <> TerminalStatus.vmConnected Then
                                    bolDisabledTerminal = True
                                End If
                            Else
                                bolDisabledTerminal = True
                            End If
                        End If


                        ' Nothing below runs for a skipped terminal, including JobActive, so such
                        ' a job does not pass through status AC.
                        If bolDisabledTerminal = False Then

                            ' Built once from the row for the FTP, SMIL, File and HTML5 uploaders.
                            ' The EPOP and LC tag uploaders take only the address and the terminal
                            ' name.
                            Dim userCred As New Net.NetworkCredential(reader("Login").ToString, reader("Password").ToString)

                            ' Marks the job AC before any transfer. JobActive catches its own
                            ' errors, so a failed status update is logged and the upload goes on.
                            Me.JobActive()

                            ' Counter is read before the task type. If it is NULL the cast throws,
                            ' and JobFail then receives 0 as the previous count.
                            intUploadCounter = CType(reader("Counter"), Integer)

                            intTaskType = CType(reader("TaskType"), Integer)

                            ' The outer dispatch is on what is being sent and the inner one on how
                            ' the terminal receives it. Each inner branch builds its uploader,
                            ' uses it, and then sets the variable to Nothing.
                            Select Case intTaskType
                                Case TaskType.vmDefaultScreen, TaskType.vmScreen, TaskType.vmPublicScreen, TaskType.vmManualScreen, TaskType.vmManualDefaultScreen, TaskType.vmPublicDefaultScreen

                                    ' The image bytes are loaded before the protocol is known.
                                    ' They are used by the FTP, SMIL ad, SMIL REST, File and EPOP
                                    ' branches, while LC tag reads its image itself from ImageID
                                    ' and HTML5 uploads by job ID. GetImage returns Nothing when
                                    ' the row is missing or the query fails.
                                    Dim by() As Byte = GetImage(reader("ImageID"))

                                    Select Case CType(reader("Protocol"), Integer)
                                        Case Protocol.vmFTP
                                            ' FTP ..................................................
                                            '.......................................................
                                            Dim myFTP As New vmFTP(Me.strConnectorName, _
                                                                    Me.intJobID, _
                                                                    reader("IP_Add").ToString, _
                                                                    userCred, _
                                                                    Me.intTimeOut, _
                                                                    reader("TerminalName").ToString, _
                                                                    bolNotUseProxy, _
                                                                    bolUseFTPPassiveMode, _
                                                                    False, _
                                                                    strDBConnection)

                                            ' The FTP root (empty path) is cleared first, but this
                                            ' step is not checked. Only UploadImage's Boolean
                                            ' decides success, and the image is stored on the
                                            ' terminal as picture.jpg whatever its ID.
                                            myFTP.ClearRemoteDirectory("")
                                            bolTaskFail = Not myFTP.UploadImage("picture.jpg", by)
                                            myFTP = Nothing
                                        Case Protocol.vmSMILad
                                            'SMIL ..................................................
                                            '.......................................................
                                            Dim imageStream As MemoryStream = vmMedia.WriteJpegToStream(by, intTerminalID.ToString & ".jpg", Me.intJobID, Me.strConnectorName)
                                            ' The SMIL ad push sends the JPEG stream and then,
                                            ' only if that succeeded, an index built for one
                                            ' image. The index gets 0 for LED level and colour, so
                                            ' the LED values read above do not reach these
                                            ' terminals.
                                            Dim smil As New vmSMIL.pushAdapi(Me.strConnectorName, _
                                                                             Me.intJobID, _
                                                                             reader("IP_Add").ToString, _
                                                                             userCred, _
                                                                             Me.intTimeOut, _
                                                                             reader("TerminalName").ToString, _
                                                                             bolNotUseProxy, _
                                                                             False, _
                                                                             Me.strDBConnection)

                                            smil.ClearRemoteDirectory()
                                            ' The file name picture.jpg is also written into the
                                            ' index below, so the two names must be changed
                                            ' together.
                                            bolTaskFail = Not smil.SendFile("picture.jpg", imageStream)

                                            If bolTaskFail = False Then
                                                ' Arguments are the image resolution, then the
                                                ' terminal resolution, as derived from Rotate, then
                                                ' the file name.
                                                strIndex = vmSMIL.General.CreateSingleImageIndex(intImageRes, intTerminalRes, "picture.jpg", 38400, 0, 0)
                                                bolTaskFail = Not smil.SendIndex(strIndex)
                                            End If
                                            smil = Nothing

                                        Case Protocol.vmSMILrest
                                            'SMIL REST ..............................................
                                            '.......................................................
                                            Dim smil As New vmSMIL.pushRest(Me.strConnectorName, _
                                                                            Me.intJobID, _
                                                                            reader("IP_Add").ToString, _
                                                                            userCred, _
                                                                            Me.intTimeOut, _
                                                                            reader("TerminalName").ToString, _
                                                                            bolNotUseProxy, _
                                                                            False, _
                                                                            Me.strDBConnection)


                                            ' Three folders are cleared and none of the results is
                                            ' checked. The image then goes into viewMAX and the
                                            ' index is uploaded separately. LaunchSMIL starts
                                            ' index.smil last, so the launch happens only after
                                            ' both uploads succeeded.
                                            smil.ClearRemoteDirectory("viewMAX")
                                            smil.ClearRemoteDirectory("viewMAX Index")
                                            smil.ClearRemoteDirectory("viewMAX Movie")

                                            bolTaskFail = Not smil.UploadFile("picture.jpg", "viewMAX", by, 1)
                                            If bolTaskFail = False Then
                                                ' Unlike the SMIL ad case, the LED level and colour
                                                ' from the terminal row go into the index.
                                                strIndex = vmSMIL.General.CreateSingleImageIndex(intImageRes, intTerminalRes, "picture.jpg", 38400, intLEDLevel, lngStatusLEDColor)
                                                bolTaskFail = Not smil.UploadIndex(strIndex)
                                            End If

                                            If bolTaskFail = False Then
                                                bolTaskFail = Not smil.LaunchSMIL("index.smil")
                                            End If

                                            smil = Nothing

                                        Case Protocol.vmFile
                                            'UNC ...................................................
                                            '.......................................................
                                            If Left(reader("IP_Add").ToString, 7) <> "http://" Then
                                                ' The UNC uploader writes to strExportPath and not
                                                ' to IP_Add; only its UploadImage result counts, and
                                                ' the clear step is not checked.
                                                Dim myUNC As New vmFile.UNC(Me.strConnectorName, _
                                                                            Me.intJobID, _
                                                                            userCred, _
                                                                            intTerminalID, _
                                                                            reader("TerminalName").ToString, _
                                                                            strExportPath, _
                                                                            False, _
                                                                            strDBConnection)


                                                myUNC.ClearRemoteDirectory()
                                                bolTaskFail = Not myUNC.UploadImage("picture.jpg", by)
                                                myUNC = Nothing
                                            End If

                                        ' Five steps run in order, each only if the one before
                                        ' succeeded: clear, upload the job's sequence, write the
                                        ' display page, write the index page, then upload the
                                        ' single image. Here the clear step's result also decides
                                        ' failure.
                                        Case Protocol.vmHTML5
                                            'HTML 5 ................................................
                                            '.......................................................
                                            Dim myHTML As New vmHTML.Files(Me.strConnectorName, _
                                                                           Me.intJobID, _
                                                                           userCred, _
                                                                           intTerminalID, _
                                                                           reader("TerminalName").ToString, _
                                                                           intHTMLReload, _
                                                                           intImageRes, _
                                                                           intTerminalRes, _
                                                                           strExportPath, _
                                                                           False, _
                                                                           strDBConnection)

                                            bolTaskFail = Not myHTML.ClearRemoteDirectory()

                                            If bolTaskFail = False Then
                                                bolTaskFail = Not myHTML.UploadSequence(Me.intJobID)
                                            End If

                                            If bolTaskFail = False Then
                                                ' The sequence passed here is built in place from
                                                ' the job ID with the fixed values 1 and 0, whereas
                                                ' the multi-image branch reads its sequence with
                                                ' GetSequenceDetails.
                                                bolTaskFail = Not myHTML.GenerateImageDisplayHTML(New vmMedia.sSequence(Me.intJobID, 1, 0))
                                            End If

                                            If bolTaskFail = False Then
                                                bolTaskFail = Not myHTML.GenerateIndexHTML()
                                            End If

                                            If bolTaskFail = False Then
                                                bolTaskFail = Not myHTML.UploadSingle(Me.intJobID)
                                            End If
                                            myHTML = Nothing

                                        ' EPOP receives a JPEG stream named after the terminal ID.
                                        ' On failure GetMoDiFailStatus is called, but its result
                                        ' is not used here, so the failure stands.
                                        Case Protocol.vmEPOP
                                            'EPOP ..................................................
                                            '.......................................................
                                            Dim myEPOP As New vmMoDi.EPOP(Me.strConnectorName, _
                                                                          Me.intJobID, _
                                                                          reader("IP_Add").ToString, _
                                                                          reader("TerminalName").ToString, _
                                                                          False, _
                                                                          strDBConnection)

                                            Dim imageStream As MemoryStream = vmMedia.WriteJpegToStream(by, intTerminalID.ToString & ".jpg", Me.intJobID, Me.strConnectorName)
                                            bolTaskFail = Not myEPOP.SendImage(imageStream)
                                            If bolTaskFail Then
                                                myEPOP.GetMoDiFailStatus()
                                            End If
                                            myEPOP = Nothing

                                        Case Protocol.vmLCtag
                                            'LC TAG ................................................
                                            '.......................................................
                                            Dim myLC As New vmMoDi.LCTAG(Me.strConnectorName, _
                                                                         Me.intJobID, _
                                                                         reader("IP_Add").ToString, _
                                                                         reader("TerminalName").ToString, _
                                                                         False, _
                                                                         strDBConnection)

                                            ' The LC tag uploader reads its own image from
                                            ' ImageID, so the bytes in by are not used. ReadPNG's
                                            ' result goes straight to SendingLCtag, whose Boolean
                                            ' sets the outcome.
                                            bolTaskFail = Not myLC.SendingLCtag(myLC.ReadPNG(CType(reader("ImageID"), Integer), intTerminalID.ToString & ".jpg"))

                                            myLC = Nothing
                                        Case Else

                                            ' unknown protocol

                                    End Select

                                ' Multi-image tasks leave each uploader to fetch the sequence
                                ' itself, using the job ID or the resolutions.
                                Case TaskType.vmPublicMultiScreen, TaskType.vmMultiScreen, TaskType.vmManualMultiScreen
                                    Select Case CType(reader("Protocol"), Integer)
                                        Case Protocol.vmFTP
                                            ' FTP ..................................................
                                            '.......................................................
                                            Dim myFTP As New vmFTP(Me.strConnectorName, _
                                                                    Me.intJobID, _
                                                                    reader("IP_Add").ToString, _
                                                                    userCred, _
                                                                    Me.intTimeOut, _
                                                                    reader("TerminalName").ToString, _
                                                                    bolNotUseProxy, _
                                                                    bolUseFTPPassiveMode, _
                                                                    False, _
                                                                    strDBConnection)

                                            ' Only UploadSequence's result counts; clearing the
                                            ' root is not checked.
                                            myFTP.ClearRemoteDirectory("")
                                            bolTaskFail = Not myFTP.UploadSequence()
                                            myFTP = Nothing
                                        Case Protocol.vmSMILad
                                            'SMIL ..................................................
                                            '.......................................................
                                            Dim smil As New vmSMIL.pushAdapi(Me.strConnectorName, _
                                                                             Me.intJobID, _
                                                                             reader("IP_Add").ToString, _
                                                                             userCred, _
                                                                             Me.intTimeOut, _
                                                                             reader("TerminalName").ToString, _
                                                                             bolNotUseProxy, _
                                                                             False, _
                                                                             Me.strDBConnection)

                                            smil.ClearRemoteDirectory()
                                            ' UploadSequence returns the uploaded file list and a
                                            ' duration. An empty ListOfFiles counts as failure, so
                                            ' no index is sent that points at no files. As in the
                                            ' single-image SMIL ad case, the LED arguments are 0.
                                            Dim uploadFiles As vmSMIL.General.sUploadFileList = smil.UploadSequence(Me.intJobID)
                                            If uploadFiles.ListOfFiles <> "" Then
                                                strIndex = vmSMIL.General.CreateMultiImageIndex(intImageRes, intTerminalRes, uploadFiles.ListOfFiles, uploadFiles.Duration, 0, 0)
                                                bolTaskFail = Not smil.SendIndex(strIndex)
                                            Else
                                                bolTaskFail = True
                                            End If
                                            smil = Nothing

                                        Case Protocol.vmSMILrest
                                            'SMIL REST ..............................................
                                            '.......................................................
                                            Dim smil As New vmSMIL.pushRest(Me.strConnectorName, _
                                                                            Me.intJobID, _
                                                                            reader("IP_Add").ToString, _
                                                                            userCred, _
                                                                            Me.intTimeOut, _
                                                                            reader("TerminalName").ToString, _
                                                                            bolNotUseProxy, _
                                                                            False, _
                                                                            Me.strDBConnection)


                                            smil.ClearRemoteDirectory("viewMAX")
                                            smil.ClearRemoteDirectory("viewMAX Index")
                                            smil.ClearRemoteDirectory("viewMAX Movie")


                                            ' The REST overload takes the two resolutions instead
                                            ' of the job ID.
                                            Dim uploadFiles As vmSMIL.General.sUploadFileList = smil.UploadSequence(intImageRes, intTerminalRes)
                                            ' An empty file list from the upload counts as a
                                            ' failure and no index is sent, as in the SMIL ad case.
                                            If uploadFiles.ListOfFiles <> "" Then
                                                ' The index carries the LED level and colour from
                                                ' the terminal row. index.smil is launched only
                                                ' after the image sequence and the index have both
                                                ' been uploaded.
                                                strIndex = vmSMIL.General.CreateMultiImageIndex(intImageRes, intTerminalRes, uploadFiles.ListOfFiles, uploadFiles.Duration, intLEDLevel, lngStatusLEDColor)
                                                bolTaskFail = Not smil.UploadIndex(strIndex)
                                            Else
                                                bolTaskFail = True
                                            End If

                                            If bolTaskFail = False Then
                                                bolTaskFail = Not smil.LaunchSMIL("index.smil")
                                            End If
                                            smil = Nothing
                                        Case Protocol.vmFile
                                            'UNC ...................................................
                                            '.......................................................
                                            Dim myUNC As New vmFile.UNC(strConnectorName, _
                                                                        intJobID, _
                                                                        userCred, _
                                                                        intTerminalID, _
                                                                        reader("TerminalName").ToString, _
                                                                        strExportPath, _
                                                                        False, _
                                                                        strDBConnection)

                                            myUNC.ClearRemoteDirectory()
                                            bolTaskFail = Not myUNC.UploadSequence
                                            myUNC = Nothing
                                        Case Protocol.vmHTML5
                                            'HTML 5 ................................................
                                            '.......................................................
                                            Dim myHTML As New vmHTML.Files(strConnectorName, _
                                                                           intJobID, _
                                                                           userCred, _
                                                                           intTerminalID, _
                                                                           reader("TerminalName").ToString, _
                                                                           intHTMLReload, _
                                                                           intImageRes, _
                                                                           intTerminalRes, _
                                                                           strExportPath, _
                                                                           False, _
                                                                           strDBConnection)


                                            ' Sequence details are read before the remote folder
                                            ' is cleared and are passed to
                                            ' GenerateImageDisplayHTML. This branch ends after the
                                            ' index page, with no UploadSingle step.
                                            Dim m_Sequence As vmMedia.sSequence = vmMedia.GetSequenceDetails(intJobID, strDBConnection)

                                            bolTaskFail = Not myHTML.ClearRemoteDirectory()
                                            If bolTaskFail = False Then
                                                bolTaskFail = Not myHTML.UploadSequence(Me.intJobID)
                                            End If
                                            If bolTaskFail = False Then
                                                bolTaskFail = Not myHTML.GenerateImageDisplayHTML(m_Sequence)
                                            End If
                                            If bolTaskFail = False Then
                                                bolTaskFail = Not myHTML.GenerateIndexHTML()
                                            End If
                                            myHTML = Nothing
                                        Case Else
                                            Exit Select
                                    End Select

                                ' Movies are handled for FTP, SMIL ad, SMIL REST and HTML5. The
                                ' File branch is empty, so a movie job for a file-share terminal
                                ' sends nothing.
                                Case TaskType.vmMovie
                                    Select Case CType(reader("Protocol"), Integer)
                                        Case Protocol.vmFTP
                                            'FTP ...................................................
                                            '.......................................................

                                            Dim mFTP As New vmFTP(Me.strConnectorName, _
                                                                  Me.intJobID, _
                                                                  reader("IP_Add").ToString, _
                                                                  userCred, _
                                                                  Me.intTimeOut, _
                                                                  reader("TerminalName").ToString, _
                                                                  bolNotUseProxy, _
                                                                  bolUseFTPPassiveMode, _
                                                                  False, _
                                                                  strDBConnection)

                                            ' Only the /movie folder is cleared, so files in the
                                            ' FTP root stay in place. UploadMovie's Boolean alone
                                            ' decides success.
                                            mFTP.ClearRemoteDirectory("/movie")
                                            bolTaskFail = Not mFTP.UploadMovie()
                                            mFTP = Nothing

                                        Case Protocol.vmSMILad
                                            'SMIL ..................................................
                                            '.......................................................
                                            
                                            Dim mSMIL As New vmSMIL.pushAdapi(Me.strConnectorName, _
                                                                              Me.intJobID, _
                                                                              reader("IP_Add").ToString, _
                                                                              userCred, _
                                                                              Me.intTimeOut, _
                                                                              reader("TerminalName").ToString, _
                                                                              bolNotUseProxy, _
                                                                              False, _
                                                                              Me.strDBConnection)

                                            mSMIL.ClearRemoteDirectory()
                                            ' UploadMovie returns the index text. An empty string
                                            ' counts as failure, and no index is sent.
                                            strIndex = mSMIL.UploadMovie()
                                            If strIndex <> "" Then
                                                bolTaskFail = Not mSMIL.SendIndex(strIndex)
                                            Else
                                                bolTaskFail = True
                                            End If
                                            mSMIL = Nothing

                                        Case Protocol.vmSMILrest
                                            'SMIL REST ..............................................
                                            '.......................................................

                                            Dim mREST As New vmSMIL.pushRest(Me.strConnectorName, _
                                                                intJobID, _
                                                                reader("IP_Add").ToString, _
                                                                userCred, _
                                                                intTimeOut, _
                                                                reader("TerminalName").ToString, _
                                                                bolNotUseProxy, _
                                                                False, _
                                                                strDBConnection)

                                            ' Only the index folder is cleared for SMIL REST
                                            ' movies, whereas image jobs clear all three viewMAX
                                            ' folders. index.smil is launched only after the index
                                            ' upload succeeded.
                                            mREST.ClearRemoteDirectory("viewMAX Index")
                                            strIndex = mREST.UploadMovie()
                                            If strIndex <> "" Then
                                                bolTaskFail = Not mREST.UploadIndex(strIndex)
                                            Else
                                                bolTaskFail = True
                                            End If

                                            If bolTaskFail = False Then
                                                bolTaskFail = Not mREST.LaunchSMIL("index.smil")
                                            End If
                                            mREST = Nothing

                                        Case Protocol.vmFile
                                            'UNC ...................................................
                                            '.......................................................

                                        Case Protocol.vmHTML5
                                            'HTML 5 ................................................
                                            '.......................................................

                                            Dim myHTML As New vmHTML.Files(strConnectorName, _
                                                                           intJobID, _
                                                                           userCred, _
                                                                           intTerminalID, _
                                                                           reader("TerminalName").ToString, _
                                                                           intHTMLReload, _
                                                                           intImageRes, _
                                                                           intTerminalRes, _
                                                                           strExportPath, _
                                                                           False, _
                                                                           strDBConnection)

                                            ' The clear must succeed before the movie goes up. The
                                            ' current task for this terminal and job is looked up,
                                            ' the uploader returns a movie record, and an ID below
                                            ' zero means the upload failed.
                                            bolTaskFail = Not myHTML.ClearRemoteDirectory()

                                            If bolTaskFail = False Then


                                                ' TerminalID is read again from the reader; it holds
                                                ' the same value stored in intTerminalID earlier.
                                                Dim currentTask As vmMedia.sTask = vmMedia.GetCurrentTaskID(CType(reader("TerminalID"), Integer), Me.intJobID, strDBConnection)
                                                Dim m_Movie As vmMedia.sMovie = myHTML.UploadMovie(currentTask)

                                                If m_Movie.ID >= 0 Then
                                                    ' Sequence details come from the current task's ID,
                                                    ' whereas the multi-image HTML5 branch uses this
                                                    ' job's ID.
                                                    Dim m_Sequence As vmMedia.sSequence = vmMedia.GetSequenceDetails(currentTask.ID, strDBConnection)
                                                    If bolTaskFail = False Then
                                                        bolTaskFail = Not myHTML.GenerateMediaDisplayHTML(m_Sequence, m_Movie)
                                                    End If

                                                    If bolTaskFail = False Then
                                                        bolTaskFail = Not myHTML.GenerateIndexHTML()
                                                    End If
                                                Else
                                                    bolTaskFail = True
                                                End If
                                            End If
                                            myHTML = Nothing
                                        Case Else
                                            Exit Select
                                    End Select

                                Case TaskType.vmRemoteControlCommand
                                    ' !!!!!!!!!!!!!!!!!!!!!!
                                    ' not for content upload
                                    ' !!!!!!!!!!!!!!!!!!!!!!
                                Case TaskType.vmMovieStop
                                    ' Stopping a movie is handled for FTP, SMIL ad and SMIL REST.
                                    ' The File and HTML5 branches are empty and send nothing.
                                    Select Case CType(reader("Protocol"), Integer)
                                        Case Protocol.vmFTP
                                            'FTP ...................................................
                                            '.......................................................
                                            Dim fFTP As New vmFTP(Me.strConnectorName, _
                                                                  Me.intJobID, _
                                                                  reader("IP_Add").ToString, _
                                                                  userCred, _
                                                                  Me.intTimeOut, _
                                                                  reader("TerminalName").ToString, _
                                                                  bolNotUseProxy, _
                                                                  bolUseFTPPassiveMode, _
                                                                  False, _
                                                                  strDBConnection)


                                            ' The order here is stop first, then clear /movie. The
                                            ' clear runs even if the stop failed, and its result
                                            ' is not checked.
                                            bolTaskFail = Not fFTP.StopMovie()
                                            fFTP.ClearRemoteDirectory("/movie")
                                            fFTP = Nothing

                                        Case Protocol.vmSMILad
                                            'SMIL ..................................................
                                            '.......................................................

                                            Dim mSMIL As New vmSMIL.pushAdapi(Me.strConnectorName, _
                                                                              Me.intJobID, _
                                                                              reader("IP_Add").ToString, _
                                                                              userCred, _
                                                                              Me.intTimeOut, _
                                                                              reader("TerminalName").ToString, _
                                                                              bolNotUseProxy, _
                                                                              False, _
                                                                              Me.strDBConnection)

                                            bolTaskFail = Not mSMIL.StopMovie()

                                            mSMIL = Nothing

                                        Case Protocol.vmSMILrest
                                            'SMIL REST ..............................................
                                            '.......................................................

                                            Dim mREST As New vmSMIL.pushRest(Me.strConnectorName, _
                                                                Me.intJobID, _
                                                                reader("IP_Add").ToString, _
                                                                userCred, _
                                                                Me.intTimeOut, _
                                                                reader("TerminalName").ToString, _
                                                                Me.bolNotUseProxy, _
                                                                False, _
                                                                Me.strDBConnection)

                                            ' After a successful stop, index.smil is launched
                                            ' again on the player, and a failed launch also fails
                                            ' the job.
                                            bolTaskFail = Not mREST.StopMovie()
                                            If bolTaskFail = False Then
                                                bolTaskFail = Not mREST.LaunchSMIL("index.smil")
                                            End If
                                            mREST = Nothing

                                        Case Protocol.vmFile
                                            'UNC ...................................................
                                            '.......................................................

                                        Case Protocol.vmHTML5
                                            'HTML 5 ................................................
                                            '.......................................................

                                        Case Else

                                    End Select

                                ' Alias tasks (99), and any task type not listed, including
                                ' vmMovieSys (10), do nothing here.
                                Case TaskType.vmAlias

                                Case Else

                            End Select


                        End If
                    End If

                    ' Closed explicitly before the Using blocks end; if an exception skips this
                    ' line, the Using still disposes the reader.
                    reader.Close()

                End Using

            End Using
        Catch ex As Exception
            ' An exception fails the job; the Finally block writes that result for the job and
            ' terminal.
            Console.WriteLine(ex.ToString)
            ' WriteToLog catches its own errors, so a logging failure cannot replace the original
            ' exception or stop bolTaskFail from being set.
            WriteToLog("viewMAX Connector", ex.ToString)
            bolTaskFail = True
        Finally
            ' This decides the recorded result for every path through the Try: no job row, a
            ' skipped terminal, or a task type or protocol that sends nothing. In all of those
            ' bolTaskFail is still False, so the job is marked 'S' and the terminal set to
            ' connected. When no row was read, intTerminalID is still -1 and the status update
            ' targets ID -1.
            If bolTaskFail = False Then
                ' The terminal update runs before the job update. vmConnected is written even when
                ' the stored status check was skipped through the ignore flag.
                SetTerminalStatus(intTerminalID, TerminalStatus.vmConnected)
                JobComplete()
            Else
                ' vmFailed is written to the terminal, and JobFail receives the counter read from
                ' the row. A failure before the Counter column was read therefore counts as the
                ' first one.
                SetTerminalStatus(intTerminalID, TerminalStatus.vmFailed)
                JobFail(Me.intJobID, intUploadCounter)
            End If
        End Try

    End Sub

#Region "Task Status"
    ''' <summary>
    ''' Sets the job status to AC using its own connection. Errors are printed and logged but not
    ''' rethrown, so ContentJob goes on with the upload regardless.
    ''' </summary>
    Public Sub JobActive()
        Try
            Dim strSQL As String
            Using SQLCon = New SqlClient.SqlConnection(strDBConnection)
                SQLCon.Open()

                strSQL = "update NVFTPUpload set "
                strSQL &= "Status = 'AC' "

                strSQL &= "where NVFTPUpload.ID = " & Me.intJobID.ToString & " "

                Using SQLCmd = New SqlClient.SqlCommand(strSQL, SQLCon)
                    SQLCmd.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            WriteToLog("viewMAX Connector", ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Marks the job S and resets Counter to 0, so a later failure of the same job starts its retry
    ''' count again. The completion line is logged only if the update did not throw; an error here
    ''' goes to the console but not to NVLog.
    ''' </summary>
    Public Sub JobComplete()
        Try
            Dim strSQL As String
            Using SQLCon = New SqlClient.SqlConnection(strDBConnection)
                SQLCon.Open()

                strSQL = "update NVFTPUpload set "
                strSQL &= "Status = 'S', "
                strSQL &= "Counter = 0 "

                strSQL &= "where NVFTPUpload.ID = " & Me.intJobID.ToString & " "

                Using SQLCmd = New SqlClient.SqlCommand(strSQL, SQLCon)
                    SQLCmd.ExecuteNonQuery()
                End Using
            End Using
            Me.WriteToLog("viewMAX Connector", "Task #C" & Me.intJobID.ToString & " [" & Me.strConnectorName & "] : complete")
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Adds one to the passed counter and then chooses the status: below frmMain.intUploadRetries
    ''' the job goes back to N, otherwise it becomes SF. For example, with intUploadRetries 3, a row
    ''' read with Counter 1 becomes Counter 2 and N, and one read with Counter 2 becomes 3 and SF.
    ''' If intUploadRetries is 1 or less, the first failure already gives SF.
    ''' </summary>
    Public Sub JobFail(ByVal intTaskID As Integer, ByVal intCounter As Integer)
        intCounter = intCounter + 1
        Try
            Dim strSQL As String
            Using SQLCon = New SqlClient.SqlConnection(strDBConnection)
                SQLCon.Open()

                strSQL = "update NVFTPUpload set "
                If intCounter < frmMain.intUploadRetries Then
                    strSQL &= "Status = 'N', "
                Else
                    strSQL &= "Status = 'SF', "
                End If
                strSQL &= "Counter = " & intCounter.ToString & " "

                strSQL &= "where NVFTPUpload.ID = " & Me.intJobID.ToString & " "

                Using SQLCmd = New SqlClient.SqlCommand(strSQL, SQLCon)
                    SQLCmd.ExecuteNonQuery()
                End Using
            End Using
            ' The failed line shows the incremented count, and it is written only when the update
            ' succeeded; errors go to the console only.
            Me.WriteToLog("viewMAX Connector", "Task #C" & Me.intJobID.ToString & " [" & Me.strConnectorName & "] : failed (" & intCounter & ")")
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Returns the Image column of the matching NVImages row as a byte array. It returns Nothing
    ''' when no row matches or when any error occurs, and errors are logged, not thrown. A NULL
    ''' Image column makes the cast throw, which also ends in Nothing.
    ''' </summary>
    Private Function GetImage(ByVal intImageID As Integer) As Byte()
        Dim by As Byte() = Nothing
        Try
            Dim strSQL As String
            Using SQLCon = New SqlClient.SqlConnection(strDBConnection)
                SQLCon.Open()

                strSQL = "select Image "
                strSQL &= "from NVImages "
                strSQL &= "where ID = " & intImageID.ToString & " "
                ' The query text is echoed to the console for tracing.
                Console.WriteLine(strSQL)
                Using SQLCmd = New SqlClient.SqlCommand(strSQL, SQLCon), SQLReader = SQLCmd.ExecuteReader
                    If SQLReader.Read Then
                        by = CType(SQLReader("Image"), Byte())
                    End If
                End Using

            End Using
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            WriteToLog("viewMAX Connector", ex.ToString)
        End Try
        Return by
    End Function

    ''' <summary>
    ''' Has the parameter shape of a RemoteCertificateValidationCallback. It accepts a server
    ''' certificate only when SslPolicyErrors is None, so any name or chain problem rejects it.
    ''' </summary>
    Private Function CheckCertificateResult(ByVal sender As Object, _
                                            ByVal cert As System.Security.Cryptography.X509Certificates.X509Certificate, _
                                            ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, _
                                            ByVal errors As System.Net.Security.SslPolicyErrors) As Boolean

        Return errors = System.Net.Security.SslPolicyErrors.None

    End Function

    ''' <summary>
    ''' Writes the status code and stamps StatusTime with the database server's getDate(), with both
    ''' IDs concatenated into the text as integers. An ID that matches no row changes nothing, and
    ''' errors go only to the console.
    ''' </summary>
    Protected Sub SetTerminalStatus(ByVal TerminalID As Integer, _
                                    ByVal TerminalStatus As Integer)
        Try
            Dim strSQL As String
            Using SQLCon = New SqlClient.SqlConnection(strDBConnection)
                SQLCon.Open()

                strSQL = "update NVTerminal set "
                strSQL &= "Status = " & TerminalStatus.ToString & ", "
                strSQL &= "StatusTime = getDate() "
                strSQL &= "where ID = " & TerminalID.ToString

                Using SQLCmd = New SqlClient.SqlCommand(strSQL, SQLCon)
                    SQLCmd.ExecuteNonQuery()
                End Using

            End Using
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Shows the text on the main form first, then inserts it into NVLog through parameters,
    ''' storing Nothing for either argument as an empty string. The whole method sits inside one
    ''' Try, so a failure in UpdateLog also skips the database insert, and no error leaves this
    ''' method.
    ''' </summary>
    Public Sub WriteToLog(ByVal LogModule As String, ByVal LogText As String)
        Try
            frmMain.UpdateLog(LogText)
            Dim strSQL As String
            Using SQLCon = New SqlClient.SqlConnection(strDBConnection)
                SQLCon.Open()

                strSQL = "insert into "
                strSQL &= "NVLog ("
                strSQL &= "LogDateTime, LogModule, LogDetails "
                strSQL &= ") values ("
                strSQL &= "getdate(), "
                strSQL &= "@LogModule, "
                strSQL &= "@LogText "
                strSQL &= ")"

                Using SQLCmd = New SqlClient.SqlCommand(strSQL, SQLCon)
                    SQLCmd.Parameters.AddWithValue("@LogModule", If(LogModule, String.Empty))
                    SQLCmd.Parameters.AddWithValue("@LogText", If(LogText, String.Empty))
                    SQLCmd.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
        End Try
    End Sub
End Class
