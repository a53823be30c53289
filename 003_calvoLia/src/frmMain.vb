' Runs a connector that, on a repeating upload timer, tests the SQL Server connection, sends a UDP
' heartbeat, reloads its settings, runs end-of-day maintenance and starts one thread per eligible
' configuration or content job. A second timer probes terminals and records their status in
' NVTerminal. An optional HttpListener serves static files from a base directory, one thread per
' request, and stamps the requesting terminal's LastConnected. The shared flag bolDBStatus gates
' nearly every database call: any failing call clears it, and the next upload tick that opens a
' connection sets it again. frmMain_Load builds the timers, the first Activated event starts them,
' and other threads update the GUI through Invoke-based helpers.
Imports System.Timers
Imports System.IO
Imports System.Data.SqlClient
Imports System.Threading
Imports System.Net
Imports System.Net.Sockets
Imports System.Xml

Public Class frmMain
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Cleared by the first Activated event, which starts both timers; later activations only
    ''' re-apply the intervals.
    ''' </summary>
    Public bolStart As Boolean = True

#Region "Enumeration"

    ' Enumeration list for Protocols
    Public Enum Protocol
        ''' <summary>
        ''' Members take the values 0 (vmFTP) to 6 (vmHTML5) by position. They are compared with
        ''' NVTerminal.Protocol and concatenated into SQL, so inserting or reordering members
        ''' changes which stored rows each case matches.
        ''' </summary>
        vmFTP           'IP FTP
        vmSMILad        'Active SMIL
        vmUNC           'UNC
        vmMoDi          'MoDi
        vmSMILre        'SMIL Request
        vmLCtag         'LC/tag 
        vmHTML5         'html
    End Enum

    ' Enumeration list for JobType
    Public Enum JobType
        ''' <summary>
        ''' Passed to each ComChannel alongside the job ID: with vmConfig the ID comes from
        ''' NVTerminal, with vmContent from NVFTPUpload.
        ''' </summary>
        vmConfig        'Configuration
        vmContent       'Content
    End Enum

    ' Enumeration list for MoDi Configurations
    Public Enum MoDiConfig
        ''' <summary>
        ''' ReadConfigJobsFromDB queues terminals whose MoDiConfiguration is above 1, that is vmAdd,
        ''' vmRemove or vmReplace; the lower values are not queued.
        ''' </summary>
        vmInConfiguration = -1
        vmUnconfigured = 0
        vmConfigured = 1
        vmAdd = 2
        vmRemove = 3
        vmReplace = 4
    End Enum

    ' Enumeration list for Terminal Stati
    Public Enum TerminalStatus
        ''' <summary>
        ''' Stored as numbers in NVTerminal.Status. vmFailed and vmDisconnected share the value 3,
        ''' so a stored 3 stands for both. Unless bolIgnoreStatus is set, ReadContentJobsFromDB only
        ''' schedules terminals at vmConnected (2) or vmUnknown (4).
        ''' </summary>
        vmDisabled = 0
        vmEnabled = 1
        vmConnected = 2
        vmDisconnected = 3
        vmFailed = 3
        vmUnknown = 4
    End Enum

#End Region

    Public strComLine() As String 'Commandline arguments
    ''' <summary>
    ''' Refilled on each tick by ReadContentJobsFromDB with NVFTPUpload IDs.
    ''' </summary>
    Private arrListOfContentJobs As ArrayList 'JobList
    ''' <summary>
    ''' Refilled on each tick by ReadConfigJobsFromDB with NVTerminal IDs.
    ''' </summary>
    Private arrListOfConfigJobs As ArrayList 'JobList
    ''' <summary>
    ''' Incremented once per upload tick whose job-reading block finishes without an exception.
    ''' </summary>
    Private intCount As Integer 'Total how many times has the Timer runs
    ''' <summary>
    ''' ReadConfig overwrites this on each tick from NVConfig.CurrentDate. OnUploadTimer runs
    ''' EndOfDay when today's short date differs from it.
    ''' </summary>
    Private datCurrent As Date = Now 'Last date
    Private bolCheckDeviceStatus As Boolean = True 'True, if device status has to be checked
    ''' <summary>
    ''' Sent as the second field of the heartbeat message, after the connector ID.
    ''' </summary>
    Private intLastStatus As Integer = 0 'HeartBeat Status: 0,1,2,3
    ''' <summary>
    ''' Shared so WebServerRequestWorker threads can read it and clear it on failure. Every database
    ''' method returns at once while it is False.
    ''' </summary>
    Private Shared bolDBStatus As Boolean = False 'True, if database connection is avaiable
    Private Shared strDBConnection As String 'Connection string for database
    Private intHeartBeatPort As Integer = 40723 'HeartBeat Port
    ''' <summary>
    ''' The value -1, set when NVConfig.DBReorgHistory is NULL, makes ReorgDatabase skip all
    ''' deletions. Any other value removes rows dated before today minus this many days.
    ''' </summary>
    Private intDBReorgHistory As Integer = 30 'How many days of history to be checked during DB reorganisation
    ''' <summary>
    ''' ReadConfig always leaves it with exactly one trailing backslash. Every ComChannel receives
    ''' it.
    ''' </summary>
    Private strDefaultExportPath As String = "" 'Default import folder for html5 packages
    ''' <summary>
    ''' True for the connector row flagged IsDefault, or when running on the XML defaults. Only such
    ''' a connector runs EndOfDay, and with a positive ID it also takes jobs whose NVConnectorID is
    ''' 0.
    ''' </summary>
    Public bolIsDefault As Boolean = False
    ''' <summary>
    ''' Shared, so the job threads (ComChannel.ContentJob) read the value ReadConfig loaded.
    ''' </summary>
    Public Shared bolIgnoreStatus As Boolean = False
    Public bolNotUseProxy As Boolean = False
    ''' <summary>
    ''' When True, ReadContentJobsFromDB leaves vmFTP out of its protocol list.
    ''' </summary>
    Public bolNoFTPJobs As Boolean = False
    Public bolNoFTPassiveMode As Boolean = False
    ''' <summary>
    ''' Read by CheckAllTerminals: when True, FTP and SMIL terminals are neither pinged nor updated.
    ''' </summary>
    Public bolMonitorIPPort As Boolean = False
    Public bolMonitorConnector As Boolean = False
    ''' <summary>
    ''' Holds -1 until ReadConfig finds a row, 0 when it falls back to My.Settings, and otherwise
    ''' the NVConnectors ID. A value of 0 or less drops the connector filter from both job queries;
    ''' the value is also sent in the heartbeat.
    ''' </summary>
    Public intConnectorID As Integer = -1
    ''' <summary>
    ''' Shared, like bolDBStatus, so job threads (frmMain.intUploadTimeOut, frmMain.intUploadRetries) read
    ''' the values ReadConfig set: a default instance is made per thread.
    ''' </summary>
    Public Shared intUploadTimeOut As Integer = 30
    ''' <summary>
    ''' Seconds between upload ticks. It is converted to milliseconds when the timer is built and
    ''' again on each later Activated event, so 15 becomes 15000.
    ''' </summary>
    Public intUploadInterval As Integer = 15
    ''' <summary>
    ''' ReadContentJobsFromDB accepts uploads whose Counter is at most this value.
    ''' </summary>
    Public Shared intUploadRetries As Integer = 10
    ''' <summary>
    ''' Seconds between device checks, converted and re-applied the same way as intUploadInterval.
    ''' </summary>
    Public intCheckInterval As Integer = 5
    ''' <summary>
    ''' Upper bound on running content jobs: each tick starts at most this many minus the active
    ''' count.
    ''' </summary>
    Public intMaxThreads As Integer = 10
    Public strConnectorName As String = ""
    Public strDescription As String
    Public arrUploadJobs As ArrayList
    ''' <summary>
    ''' Tray icon. Clicking it brings back the window, which hides itself whenever it loses focus.
    ''' </summary>
    Dim ntiConnector As New System.Windows.Forms.NotifyIcon

    ''' <summary>
    ''' System.Timers timers raise Elapsed on thread-pool threads, not on the UI thread, so their
    ''' handlers reach controls through the Invoke helpers at the end of the class.
    ''' </summary>
    Friend WithEvents timUpload As System.Timers.Timer
    Friend WithEvents timCheckDevices As System.Timers.Timer

    Public bolWebServerEnabled As Boolean = True 'Start of stop webServer
    Public intWebServerPort As Integer = 8030 'Port for health check
    Public strWebServerBasePath As String = "viewMAX" 'BasePath for webServer
    Public strWebServerBaseDirectory As String = "C:\inetpub\wwwroot\viewMAX\" 'BaseDirectory for webServer
    ''' <summary>
    ''' Created and started by WebServerRequestLoop. frmMain_FormClosing aborts it, which ends the
    ''' loop's blocking GetContext call.
    ''' </summary>
    Private hplWebServer As HttpListener
    ''' <summary>
    ''' Started at most once, by the first upload tick that reaches the database while
    ''' WebServerEnabled is set.
    ''' </summary>
    Private thrWebServer As Thread
    Private Shared validExtensions() As [String] = {".htm", ".html", ".jpg", ".png", ".gif"}
    ''' <summary>
    ''' Handles one HttpListener request on its own thread. It keeps the context and the form so it
    ''' can read the web-server settings and write to the web-server log.
    ''' </summary>
    Private Class WebServerRequestWorker
        Private context As HttpListenerContext
        Private caller As frmMain

        Public Sub New(ByVal context As HttpListenerContext, ByVal f As frmMain)
            Me.context = context
            Me.caller = f
        End Sub

        ''' <summary>
        ''' Maps the URL to a file under strWebServerBaseDirectory, answers HEAD with an empty body
        ''' and GET with the whole file, and returns 404 when the file is missing or resolves
        ''' outside the base. Any exception gives 500, and Finally closes the response on every
        ''' path.
        ''' </summary>
        Public Sub ProcessRequest()
            Dim strRequest As String = (context.Request.HttpMethod + " " + context.Request.Url.ToString())

            'get local path of request URI
            Dim localPath As String
            With context.Request.Url
                localPath = .GetComponents(UriComponents.Path, UriFormat.SafeUnescaped)
            End With

            'split local path by '/' cut off any remaining base directories    
            Dim pathElements() As String = New String() {}
            Dim filePath As String = String.Empty
            Dim contentType As String = String.Empty

            Dim response As HttpListenerResponse = context.Response
            Dim contentLength As Integer = 0

            Try
                Dim bolNotFound As Boolean

                ' A directory request is served as its index.html, so media/42/ becomes
                ' media/42/index.html.
                If localPath.EndsWith("/") Then
                    localPath += "index.html"
                End If

                pathElements = localPath.Split("/".ToCharArray())
                ' Only requests under the configured base path stamp a terminal. The flag is
                ' computed again below before it decides the response.
                bolNotFound = Not (pathElements(0) = caller.strWebServerBasePath)
                If Not bolNotFound Then
                    SetTerminalLastConnected(localPath)
                End If
                ' Each pass replaces filePath, so the result is the base directory joined with the
                ' segment just before the file name. For media/42/index.html this gives base\42
                ' here and base\42\index.html after the next line.
                For i As Integer = 1 To UBound(pathElements) - 1
                    filePath = System.IO.Path.Combine(caller.strWebServerBaseDirectory, pathElements(i))
                Next
                filePath = System.IO.Path.Combine(filePath, pathElements(UBound(pathElements)))
                contentType = GetMediaType(filePath)

                If contentType = "" Then
                    bolNotFound = True
                End If
                ' The resolved file must lie inside the base directory and must exist; otherwise
                ' the request is answered with 404.
                bolNotFound = Not IsInsideBaseDirectory(filePath, caller.strWebServerBaseDirectory) OrElse Not System.IO.File.Exists(filePath)
                If bolNotFound Then
                    'Return Not Found
                    caller.UpdateWebServerLog("Error 404: " + filePath + " - not found")
                    response.StatusCode = 404
                Else
                    'Get FileInfo
                    Dim fileInfo As New System.IO.FileInfo(filePath)
                    'Set Response Headers
                    With response
                        ' The no-cache headers make clients fetch again each time. Last-Modified
                        ' uses the "r" pattern, the standard HTTP date form, of the file's UTC
                        ' write time.
                        .AddHeader("Cache-Control", "no-cache")
                        .AddHeader("Pragma", "no-cache")
                        .AddHeader("Last-Modified", fileInfo.LastWriteTimeUtc.ToString("r"))
                        .StatusCode = 200
                        ' Only HEAD and GET write a body. Any other method keeps status 200 with
                        ' no body, and the response is closed in Finally.
                        Select Case context.Request.HttpMethod.ToUpper()
                            Case "HEAD"
                                ' HEAD writes zero bytes and sets Content-Length to 0 rather than
                                ' to the file size.
                                Dim enc = System.Text.Encoding.UTF8
                                .ContentEncoding = enc
                                .ContentType = contentType
                                Dim content As String
                                content = ""
                                Dim contentBytes As Byte() = enc.GetBytes(content)
                                .ContentLength64 = contentBytes.Length
                                Dim os = .OutputStream
                                contentLength = contentBytes.Length

                                os.Write(contentBytes, 0, contentLength)
                                os.Close()


                            Case "GET"
                                Dim enc = System.Text.Encoding.UTF8
                                .ContentEncoding = enc
                                .ContentType = contentType
                                ' CInt throws for a file larger than Int32.MaxValue bytes, and the
                                ' Catch below turns that into a 500. The whole file is read into
                                ' memory before any of it is written.
                                Dim contentFileLen As Int32 = CInt(fileInfo.Length)
                                Dim contentBytes As Byte()
                                ' Read the file, stream it out to browser.
                                Using fs As New FileStream(filePath, FileMode.Open, FileAccess.Read)
                                    Using br As New BinaryReader(fs)
                                        contentBytes = br.ReadBytes(contentFileLen)
                                    End Using
                                End Using
                                .ContentLength64 = contentBytes.Length
                                Dim os = .OutputStream
                                contentLength = contentBytes.Length

                                os.Write(contentBytes, 0, contentLength)
                                os.Close()

                        End Select
                    End With

                    'Log:
                    caller.UpdateWebServerLog(strRequest & " (" & contentLength & " bytes)")


                End If ' file exists
            Catch exc As System.Exception
                'Return Internal Server Error
                Console.WriteLine(exc.ToString())
                ' UpdateWebServerLog marshals this to the UI thread, as it does for every log call
                ' from these worker threads.
                caller.UpdateWebServerLog("Error 500: Server failure")
                response.StatusCode = 500
            Finally
                ' Closing in Finally sends whatever status was set above, even when writing
                ' failed.
                response.Close()
            End Try
        End Sub
        ''' <summary>
        ''' Takes the path segment before the file name as a terminal ID and sets that NVTerminal
        ''' row's LastConnected to the server time, so media/42/index.html updates ID 42. Segments
        ''' that IsNumeric rejects are ignored, so only numeric text is concatenated into the SQL.
        ''' </summary>
        Protected Sub SetTerminalLastConnected(ByVal strURL As String)
            If frmMain.bolDBStatus = False Then Exit Sub
            Dim strSQL As String
            Dim arrLocalPath() As String = New String() {}
            arrLocalPath = strURL.Split("/".ToCharArray())
            ' For a single-segment path UBound - 1 is -1. The resulting exception is outside the
            ' Try and is caught by ProcessRequest's handler.
            If Not IsNumeric(arrLocalPath(UBound(arrLocalPath) - 1)) Then Exit Sub
            Try
                Using dbConnection As New SqlConnection(frmMain.strDBConnection)
                    dbConnection.Open()
                    strSQL = "update NVTerminal set "
                    strSQL += "LastConnected = getDate() "
                    strSQL += "where ID = " + arrLocalPath(UBound(arrLocalPath) - 1)
                    Using dbCommand As New SqlCommand(strSQL, dbConnection)
                        dbCommand.ExecuteNonQuery()
                    End Using
                End Using
            Catch Exc As Exception
                Console.WriteLine(Exc.ToString)
                ' Clearing the shared flag stops database work on every thread until the next
                ' upload tick reconnects.
                frmMain.bolDBStatus = False
            End Try
        End Sub
        ''' <summary>
        ''' Resolves both paths with GetFullPath and checks, ignoring case, that the file path
        ''' starts with the base plus a trailing separator. With base C:\web the root is C:\web\, so
        ''' C:\web\42\a.html passes, while C:\webx\a.html and C:\web\..\a.html (which resolves to
        ''' C:\a.html) fail. Any exception, such as from an invalid path, returns False.
        ''' </summary>
        Private Shared Function IsInsideBaseDirectory(ByVal strPath As String, ByVal strBase As String) As Boolean
            Try
                ' Combining with "." and resolving gives the absolute base. If turns a Nothing
                ' base into the empty string, which resolves to the working directory.
                Dim strRoot As String = System.IO.Path.GetFullPath(System.IO.Path.Combine(If(strBase, String.Empty), "."))
                If Not strRoot.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) Then
                    strRoot &= System.IO.Path.DirectorySeparatorChar.ToString()
                End If
                Dim strFull As String = System.IO.Path.GetFullPath(strPath)
                Return strFull.StartsWith(strRoot, StringComparison.OrdinalIgnoreCase)
            Catch Exc As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Chooses the Content-Type from the lower-cased extension. An extension not in the list
        ''' returns an empty string.
        ''' </summary>
        Private Function GetMediaType(ByVal FileName As String) As String
            Dim File As New FileInfo(FileName)
            Dim strContentType As String
            Select Case File.Extension.ToLower()
                Case ".gif"
                    strContentType = "image/gif"
                    Exit Select
                Case ".jpg", ".jpeg"
                    strContentType = "image/jpeg"
                    Exit Select
                Case ".png"
                    strContentType = "image/png"
                    Exit Select
                Case ".html", ".htm"
                    strContentType = "text/html"
                    Exit Select
                Case ".avi"
                    strContentType = "video/x-msvideo"
                    Exit Select
                Case ".mp4"
                    strContentType = "video/mp4"
                    Exit Select
                Case ".wmv"
                    strContentType = "video/x-ms-wmv"
                Case Else
                    strContentType = ""
                    Exit Select
            End Select

            Return strContentType
        End Function

    End Class

    ''' <summary>
    ''' Hiding on focus loss keeps the window off screen. The tray icon, or an offline database in
    ''' OnUploadTimer, brings it back.
    ''' </summary>
    Private Sub frmMain_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Runs once on the UI thread. It registers this form in frmLoaded before anything can log,
    ''' sets up the tray icon and job counters, and builds both timers disabled from the field
    ''' defaults, because ReadConfig has not run yet. Window bounds come from My.Settings, and any
    ''' exception is only written to the console.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strConnection As String = Nothing
        ' Must come first, because the shared UpdateLog dereferences frmLoaded and the WriteLog
        ' calls below go through it.
        frmLoaded = Me
        Try
            ntiConnector.Icon = Me.Icon
            ntiConnector.Text = "viewMAX Connector"
            ntiConnector.Visible = True

            AddHandler ntiConnector.Click, _
               AddressOf ntiConnector_Click

            Me.ShowInTaskbar = True

            Call SetControlText(labDate, Now.ToShortDateString)
            ' Shown until ReadConfig replaces it with the connector name and ID, or clears it on
            ' the XML fallback.
            Call SetControlText(labName, "Single mode")
            ' Read the command line arguments
            strComLine = Environment.GetCommandLineArgs()
            ' Reset the job counters
            Call updateTotalJobs("-")
            Call updateCurrentJobs("-")
            Call updateActiveJobs("-")

            ' Init ArrayList
            arrListOfConfigJobs = New ArrayList
            arrListOfContentJobs = New ArrayList

            ' Init Timer
            timUpload = New System.Timers.Timer()

            ' Built from the default 15 seconds. Values loaded later by ReadConfig take effect on
            ' the next Activated event.
            timUpload.Interval = intUploadInterval * 1000
            timUpload.Enabled = False
            AddHandler timUpload.Elapsed, AddressOf OnUploadTimer

            timCheckDevices = New System.Timers.Timer()
            timCheckDevices.Interval = intCheckInterval * 1000
            timCheckDevices.Enabled = False
            AddHandler timCheckDevices.Elapsed, AddressOf OnCheckDeviceTimer

            Console.WriteLine("Service started")
            WriteLog(Color.Orange, "[" & strConnectorName & "] " & "Service started")
            WriteLog(Color.Orange, "[" & strConnectorName & "] " & "Database offline")

            With Me
                .Text = "viewMAX Connector v" & Application.ProductVersion
                .Top = My.Settings.top
                .Left = My.Settings.left
                .Width = My.Settings.width
                .Height = My.Settings.height
            End With

        Catch Exc As System.Exception
            Console.WriteLine(Exc.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' The first activation starts both timers. Later ones re-apply intervals that ReadConfig may
    ''' have changed, so a CheckInterval of 10 becomes 10000 ms.
    ''' </summary>
    Private Sub frmMain_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If bolStart Then
            bolStart = False
            timCheckDevices.Start()
            timUpload.Start()
        Else
            timCheckDevices.Interval = intCheckInterval * 1000
            timUpload.Interval = intUploadInterval * 1000
        End If
    End Sub

    ''' <summary>
    ''' Shows the window normal and topmost. Because Deactivate hides it, it stays visible only
    ''' while it has focus.
    ''' </summary>
    Private Sub ntiConnector_Click(ByVal sender As Object, _
       ByVal e As System.EventArgs)


        Me.Show()
        WindowState = FormWindowState.Normal
        TopMost = True

    End Sub

    ''' <summary>
    ''' Reloads the connection string from My.Settings into the shared field on each call and
    ''' reports whether a connection opens. It leaves bolDBStatus alone; OnUploadTimer sets the flag
    ''' from the result. On failure the exception text goes to the log and the status label, with
    ''' orange status.
    ''' </summary>
    Private Function CheckDatabase() As Boolean
        Dim bolReturn As Boolean = False
        Try
            strDBConnection = My.Settings.ConnectionString
            Using dbConnection As New SqlConnection(strDBConnection)
                dbConnection.Open()
                bolReturn = True
            End Using
        Catch Exc As Exception
            Console.WriteLine(Exc.ToString)

            UpdateLog(Exc.ToString)
            Call UpdateStatusColor(Color.Orange)
            Call SetControlText(labStatus, Exc.ToString)
        End Try
        Return bolReturn
    End Function

    ''' <summary>
    ''' Loads this connector's settings from NVConnectors and the global values from NVConfig. With
    ''' a command-line argument the row is found by that name; without one the row flagged IsDefault
    ''' is used, and only the first row read counts. If no row is found, the My.Settings values
    ''' apply with ID 0 and the connector is treated as default. A failure clears bolDBStatus and
    ''' keeps whichever fields were already assigned.
    ''' </summary>
    Private Sub ReadConfig()
        If bolDBStatus = False Then Exit Sub
        Dim strSQL As String
        Dim dbConnection As SqlConnection

        intConnectorID = -1

        Try
            dbConnection = New SqlConnection(strDBConnection)
            Using dbConnection
                dbConnection.Open()

                strSQL = "select "
                strSQL += "ID, Name, IsDefault, Description, "
                strSQL += "TimeOut, Interval, Retries, IgnoreStatus, CheckInterval, "
                strSQL += "MaxThreads, NotUseProxy, NoFTPJobs, NoFTPPassiveMode, MonitorConnector, "
                strSQL += "WebServerEnabled, WebServerPort, WebServerBasePath, WebServerBaseDirectory "
                strSQL += "from NVConnectors "
                ' GetCommandLineArgs puts the executable path at index 0, so an upper bound above
                ' 0 means a name was passed, and strComLine(1) holds it.
                If strComLine.GetUpperBound(0) > 0 Then
                    strSQL += "where Name = @Name "
                Else
                    strSQL += "where IsDefault = 1 "
                End If

                Using dbCommand As New SqlCommand(strSQL, dbConnection)
                    If strComLine.GetUpperBound(0) > 0 Then
                        dbCommand.Parameters.AddWithValue("@Name", strComLine(1))
                    End If
                    Using dbReader As SqlDataReader = dbCommand.ExecuteReader()
                        If dbReader.Read Then
                            intConnectorID = dbReader.Item("ID").ToString
                            strConnectorName = dbReader.Item("Name").ToString
                            ' These columns are assigned through implicit conversion, so a NULL in
                            ' any of them throws, and the Catch clears bolDBStatus.
                            bolIsDefault = dbReader.Item("IsDefault")
                            strDescription = dbReader.Item("Description").ToString
                            intUploadTimeOut = dbReader.Item("TimeOut")
                            intUploadInterval = dbReader.Item("Interval")
                            intUploadRetries = dbReader.Item("Retries")
                            bolIgnoreStatus = dbReader.Item("IgnoreStatus")
                            intCheckInterval = dbReader.Item("CheckInterval")
                            intMaxThreads = dbReader.Item("MaxThreads")
                            bolNotUseProxy = dbReader.Item("NotUseProxy")
                            bolNoFTPJobs = dbReader.Item("NoFTPJobs")
                            bolNoFTPassiveMode = dbReader.Item("NoFTPPassiveMode")
                            bolMonitorConnector = dbReader.Item("MonitorConnector")
                            bolWebServerEnabled = dbReader.Item("WebServerEnabled")
                            strWebServerBasePath = dbReader.Item("WebServerBasePath").ToString
                            intWebServerPort = dbReader.Item("WebServerPort")
                            strWebServerBaseDirectory = dbReader.Item("WebServerBaseDirectory").ToString
                            Call SetControlText(labName, strConnectorName & " [" & intConnectorID.ToString & "]")
                            ' The configuration menu is disabled whenever a connector row is
                            ' found, and the fallback below enables it.
                            mnuConfiguration.Enabled = False
                        End If
                    End Using
                End Using

                ' No entry in DB > Use defaults configured in XML file
                If intConnectorID = -1 Then
                    ' Queue is assigned to Connector defaults
                    bolIsDefault = True
                    ' ID 0 drops the connector filter in both job queries, so this connector sees
                    ' the jobs of every terminal.
                    intConnectorID = 0
                    intUploadTimeOut = My.Settings.TimeOut
                    intUploadInterval = My.Settings.UploadInterval
                    intUploadRetries = My.Settings.FailCount
                    bolIgnoreStatus = My.Settings.IgnoreStatus
                    intCheckInterval = My.Settings.PingInterval
                    intMaxThreads = My.Settings.Threads
                    bolNotUseProxy = My.Settings.NotUseProxy
                    bolNoFTPJobs = My.Settings.IgnoreFTP
                    bolNoFTPassiveMode = My.Settings.FTPPassiveMode
                    Call SetControlText(labName, "")
                    mnuConfiguration.Enabled = True
                End If

                ' Assign date for last upload
                strSQL = "select "
                strSQL += "CurrentDate, DBReorgHistory, DefaultExportPath "
                strSQL += "from NVConfig "

                Using dbCommand As New SqlCommand(strSQL, dbConnection)
                    Using dbReader As SqlDataReader = dbCommand.ExecuteReader()
                        If dbReader.Read Then
                            ' A NULL CurrentDate starts end-of-day processing at once, and
                            ' EndOfDay then sets datCurrent to now.
                            If IsDBNull(dbReader.Item("CurrentDate")) = False Then
                                datCurrent = dbReader.Item("CurrentDate")
                            Else
                                Call EndOfDay()
                            End If
                            Call SetControlText(labDate, datCurrent.ToShortDateString)

                            If IsDBNull(dbReader.Item("DBReorgHistory")) = False Then
                                intDBReorgHistory = dbReader.Item("DBReorgHistory")
                            Else
                                ' If NULL - no DB reorganisation
                                intDBReorgHistory = -1
                            End If

                            If IsDBNull(dbReader.Item("DefaultExportPath")) = False Then
                                ' Trimming first avoids a doubled separator: both D:\export and
                                ' D:\export\ become D:\export\.
                                strDefaultExportPath = dbReader.Item("DefaultExportPath").ToString.TrimEnd("\"c) & "\"
                            Else
                                ' Without a configured path, the per-user application data folder
                                ' is used, normalised the same way.
                                strDefaultExportPath = Application.UserAppDataPath.TrimEnd("\"c) & "\"
                            End If
                        End If
                    End Using
                End Using
            End Using

        Catch Exc As Exception
            bolDBStatus = False
            Console.WriteLine(Exc.ToString)
            ' Log for failed reading config file
            WriteLog(Color.Orange, "[" & strConnectorName & "] " & "Failure loading configuration")
        End Try

    End Sub

    ' Checking status of terminal(s)
    Protected Sub OnCheckDeviceTimer(ByVal source As Object, ByVal e As ElapsedEventArgs)
        ' Skipped while the database is down or while status checks are switched off.
        If bolDBStatus = False Then Exit Sub
        If bolIgnoreStatus = True Then Exit Sub

        ' Stopping the timer keeps a slow round of probes from overlapping the next Elapsed event.
        ' It is restarted after the Try, even after a failure.
        timCheckDevices.Stop()

        Try
            Dim strSQL As String
            Using dbConnection As New SqlConnection(strDBConnection)
                dbConnection.Open()

                ' Checks the three parent terminals whose StatusTime is oldest. Because
                ' SetTerminalStatus stamps StatusTime, each tick moves on to others: with nine
                ' parent terminals and a 5-second interval, each one is checked about every 15
                ' seconds plus the probe time.
                strSQL = "select top " & 3 & " "
                strSQL += "ID, Protocol, IP_add, HTMLReload, LastConnected "
                strSQL += "from NVTerminal "
                strSQL += "where ID = NVParentTerminalID "
                strSQL += "order by StatusTime "

                Using dbCommand As New SqlCommand(strSQL, dbConnection)
                    Using dbReader As SqlDataReader = dbCommand.ExecuteReader()
                        Do While dbReader.Read
                            Select Case CInt(dbReader.Item("Protocol"))
                                ' vmMoDi and vmLCtag terminals are not probed and are recorded as
                                ' connected.
                                Case Protocol.vmMoDi, Protocol.vmLCtag
                                    SetTerminalStatus(dbReader.Item("ID"), TerminalStatus.vmConnected, True)

                                ' vmFTP and vmSMILad terminals are probed with a ping that waits
                                ' up to 2 seconds.
                                Case Protocol.vmFTP, Protocol.vmSMILad
                                    If PingTerminal(dbReader.Item("IP_add").ToString) = False Then
                                        SetTerminalStatus(dbReader.Item("ID"), TerminalStatus.vmFailed, True)
                                    Else
                                        SetTerminalStatus(dbReader.Item("ID"), TerminalStatus.vmConnected, True)
                                    End If

                                Case Protocol.vmSMILre
                                    ' vmSMILre terminals count as up only if a TCP connection to
                                    ' port 8080 opens.
                                    If CheckTerminalPort(dbReader.Item("IP_add").ToString, 8080) = False Then
                                        SetTerminalStatus(dbReader.Item("ID"), TerminalStatus.vmFailed, True)
                                    Else
                                        SetTerminalStatus(dbReader.Item("ID"), TerminalStatus.vmConnected, True)
                                    End If

                                Case Else
                                    SetTerminalStatus(dbReader.Item("ID"), TerminalStatus.vmConnected, True)
                            End Select
                            Application.DoEvents()
                        Loop
                    End Using
                End Using
            End Using
        Catch Exc As Exception
            bolDBStatus = False
            Console.WriteLine(Exc.ToString)
            ' Log for failed ping
            WriteLog(Color.Orange, "[" & strConnectorName & "] " & Exc.ToString)
        End Try
        timCheckDevices.Start()
        Application.DoEvents()

    End Sub

    ' Checking for new LC/tag label uploads
    Private Function CheckLCtags() As Boolean
        ' Requests label information from a local HTTP service with GET and writes the response's
        ' status description and body to the console. An exception is written to the console
        ' instead.
        Dim bolReturn As Boolean = False
        Try
            ' Create a WebRequest for LC/tag
            Dim request = DirectCast(WebRequest.Create("http://localhost:8001/service/labelinfo"), HttpWebRequest)

            ' Set the Method property of the request to GET.
            request.Method = "GET"

            ' Get the response.
            Using response As WebResponse = request.GetResponse()
                Using dataStream As Stream = response.GetResponseStream()
                    ' Open the stream using a StreamReader for easy access.
                    Dim reader As New StreamReader(dataStream)
                    ' Read the content.
                    Dim responseFromServer As String = reader.ReadToEnd()
                    Dim xmlR As XmlReader = XmlReader.Create(dataStream)
                    xmlR.MoveToElement()
                    ' Display the status.
                    Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
                    ' Display the content.
                    Console.WriteLine(responseFromServer)
                    ' Clean up the streams.
                    reader.Close()
                    dataStream.Close()
                    response.Close()
                End Using
            End Using

        Catch Exc As Exception
            Console.WriteLine(Exc.ToString)
        End Try
        Return bolReturn
    End Function


    ' Checking status of terminal(s)
    Protected Sub SetTerminalStatus(ByVal intTerminalID As Integer, _
     ByVal intTerminalStatus As Integer, ByVal bolLastChanged As Boolean)
        If bolDBStatus = False Then Exit Sub

        Try
            Dim strSQL As String

            Using dbConnection As New SqlConnection(strDBConnection)
                dbConnection.Open()

                ' Writes the status number and stamps StatusTime for one terminal. LastConnected
                ' is also stamped, but only when the status is vmConnected and bolLastChanged is
                ' True. For ID 7 and vmConnected the statement reads: update NVTerminal set Status
                ' = 2, LastConnected = getDate(), StatusTime = getDate() where ID = 7.
                strSQL = "update NVTerminal set "
                strSQL += "Status = " & intTerminalStatus.ToString & ", "

                If intTerminalStatus = TerminalStatus.vmConnected And bolLastChanged Then
                    strSQL += "LastConnected = getDate(), "
                End If
                strSQL += "StatusTime = getDate() "
                strSQL += "where ID = " & intTerminalID.ToString

                Using dbCommand As New SqlCommand(strSQL, dbConnection)
                    dbCommand.ExecuteNonQuery()
                End Using
            End Using
        Catch Exc As Exception
            bolDBStatus = False
            Console.WriteLine(Exc.ToString)
            ' Log for failed status
            WriteLog(Color.Orange, "[" & strConnectorName & "] " & Exc.ToString)
        End Try
    End Sub

#Region " Loading Uploads "

    ''' <summary>
    ''' Main work cycle, run on a thread-pool thread. The timer is disabled at the start and
    ''' re-enabled in Finally, so ticks never overlap and the interval counts from the end of a run.
    ''' Each tick tests the connection, sends the heartbeat, resets jobs and reloads the log on
    ''' reconnect, reloads configuration, starts the web server once, runs end of day on a date
    ''' change, and then starts configuration jobs before content jobs. An exception outside the
    ''' inner handlers, such as from SendHeartbeat, ends the tick early.
    ''' </summary>
    Protected Sub OnUploadTimer(ByVal source As Object, ByVal e As ElapsedEventArgs)
        Dim bolDBRestart As Boolean = False
        Dim intJobCounter As Integer


        Try
            timUpload.Enabled = False

            ' Check database connection
            If bolDBStatus = False Then
                ' bolDBStatus starts as False, so the first tick that reaches the database is also
                ' treated as a reconnect.
                bolDBRestart = True
            End If

            ' Get connector DB information
            If CheckDatabase() Then
                bolDBStatus = True

                ' Send HeartBeat
                Call SendHeartbeat()

                If bolDBRestart Then
                    WriteLog(Color.PaleGreen, "[" & strConnectorName & "] " & "Database connected")
                    ' Jobs left at 'AC' while the database was lost go back to 'N', so the content
                    ' job query picks them up again.
                    ResetJobs()
                    ReadLog("")
                End If

                'Start or Stop the webServer depending on the configuration
                Call ReadConfig()
                Try
                    If bolWebServerEnabled = True Then
                        ' Once started, the listener thread keeps running. Turning
                        ' WebServerEnabled off later only disables the log box.
                        If thrWebServer Is Nothing Then
                            thrWebServer = New Thread(New ThreadStart(AddressOf Me.WebServerRequestLoop))
                            thrWebServer.Start()
                            Call SetControlEnabled(txtWebServerLog, True)
                            UpdateWebServerLog("viewMAX webServer started")
                            WriteLog(Color.PaleGreen, "[" & strConnectorName & "] " & "viewMAX webServer started")
                        End If
                    Else
                        Call SetControlEnabled(txtWebServerLog, False)
                    End If
                Catch Exc As Exception
                    Console.WriteLine(Exc.ToString)
                    UpdateWebServerLog("webServer Failure:" & Exc.ToString)
                End Try


                ' Has the date changed
                If Now.ToShortDateString <> datCurrent.ToShortDateString Then
                    ' For a non-default connector EndOfDay returns at once. The date check
                    ' therefore triggers again on each tick until the default connector's
                    ' SetCurrentDate updates NVConfig.CurrentDate, which ReadConfig then loads
                    ' into datCurrent.
                    Call EndOfDay()
                End If

                ' Find all eligible jobs
                Try
                    ' 1. Execute all config jobs
                    If ReadConfigJobsFromDB() = True Then
                        For intJobCounter = 0 To arrListOfConfigJobs.Count - 1
                            ' Each job gets its own ComChannel and thread. The loop does not wait
                            ' for them, and a thread that fails to start is only written to the
                            ' console.
                            Dim cJob As ComChannel = New ComChannel(arrListOfConfigJobs(intJobCounter), _
                                intUploadTimeOut, strConnectorName, strDBConnection, strDefaultExportPath, JobType.vmConfig, bolNotUseProxy, bolNoFTPassiveMode)
                            Dim cThread As Thread = New Thread(AddressOf cJob.ExecuteJob)
                            Try
                                cThread.Start()
                            Catch Exc As Exception
                                Console.WriteLine(Exc.ToString)
                            End Try
                        Next
                    End If

                    ' 2. Execute all content jobs
                    If ReadContentJobsFromDB() = True Then

                        ' ReadContentJobsFromDB has capped this list at intMaxThreads minus the
                        ' active jobs, with at most one upload per terminal.
                        For intJobCounter = 0 To arrListOfContentJobs.Count - 1
                            Dim cJob As ComChannel = New ComChannel(arrListOfContentJobs(intJobCounter), _
                                intUploadTimeOut, strConnectorName, strDBConnection, strDefaultExportPath, JobType.vmContent, bolNotUseProxy, bolNoFTPassiveMode)
                            Dim cThread As Thread = New Thread(AddressOf cJob.ExecuteJob)
                            Try
                                cThread.Start()
                            Catch Exc As Exception
                                Console.WriteLine(Exc.ToString)
                            End Try
                        Next
                    End If
                    intCount += 1
                Catch Exc As Exception
                    Console.WriteLine(Exc.ToString)
                    ' Any exception while reading or starting jobs marks the database offline, so
                    ' the next tick runs the reconnect steps.
                    bolDBStatus = False
                    WriteLog(Color.Orange, "[" & strConnectorName & "] " & "Database Failure")
                End Try

            Else
                ' Acts only when the flag is already False, for example at start-up before the
                ' first successful connection.
                If bolDBStatus = False Then
                    ' The window is brought up so the offline state is visible, on the window's
                    ' own thread.
                    Me.Invoke(New MethodInvoker(Sub()
                                                    Me.Show()
                                                    WindowState = FormWindowState.Normal
                                                End Sub))
                    WriteLog(Color.Orange, "[" & strConnectorName & "] " & "Database offline")
                End If
            End If

        Catch Exc As Exception
            Console.WriteLine(Exc.ToString)
        Finally
            ' Re-enabling in Finally keeps the cycle alive after any exception.
            timUpload.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Sends "ConnectorID,Status" in ASCII to port 40723 of My.Settings.HeartBeatAddress (default: the limited broadcast address):
    ''' connector 5 with status 0 sends "5,0". It then stamps LastHeartBeat. A failed Send throws to
    ''' the caller.
    ''' </summary>
    Public Sub SendHeartbeat()
        ' Use UdpClient to send a broadcast on the port
        Dim udpClient As New System.Net.Sockets.UdpClient
        ' IPAddress.Parse throws on a malformed HeartBeatAddress setting. Like a failed Send, that
        ' exception ends the current upload tick.
        Dim broadcast As New System.Net.IPEndPoint(System.Net.IPAddress.Parse(My.Settings.HeartBeatAddress), intHeartBeatPort)
        ' Compose the message string
        Dim message As String = intConnectorID.ToString & "," & intLastStatus.ToString

        ' Encode the message
        Dim message_bytes As Byte() = _
           System.Text.Encoding.ASCII.GetBytes(message)

        ' Send the message
        udpClient.Send(message_bytes, message_bytes.Length, _
           broadcast)
        udpClient.Close()
        ' Write the last heartbeat time into DB

        Call SetLastHeartBeat()

    End Sub

    ''' <summary>
    ''' Stamps LastHeartBeat on this connector's NVConnectors row. On the XML defaults
    ''' intConnectorID is 0, so the update matches only a row with ID 0.
    ''' </summary>
    Private Sub SetLastHeartBeat()
        If bolDBStatus = False Then Exit Sub

        Dim strSQL As String

        Try
            Using dbConnection As New SqlConnection(strDBConnection)
                dbConnection.Open()

                ' Update "last heartbeat" information
                strSQL = "update NVConnectors set "
                strSQL += "LastHeartBeat = GetDate() "
                strSQL += "where ID = " + intConnectorID.ToString
                Using dbCommand As New SqlCommand(strSQL, dbConnection)
                    dbCommand.ExecuteNonQuery()
                End Using

            End Using

        Catch Exc As Exception
            Console.WriteLine(Exc.ToString)
            bolDBStatus = False
            ' Log for failed upload
            WriteLog(Color.Orange, "[" & strConnectorName & "] " & Exc.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Runs on thrWebServer. It listens for any host name on the configured port under the base
    ''' path; with port 8030 and base path media it serves /media/ on port 8030. Each request goes
    ''' to a new WebServerRequestWorker thread. GetContext blocks until a request arrives, and Abort
    ''' from FormClosing makes it throw, which ends the loop in the inner Catch. A failure to
    ''' register the prefix or start the listener goes to the web-server log.
    ''' </summary>
    Private Sub WebServerRequestLoop()
        Try
            ' Simple HTTPListener at the configured port
            Me.hplWebServer = New HttpListener()
            Me.hplWebServer.Prefixes.Add("http://*:" & intWebServerPort.ToString & "/" & strWebServerBasePath & "/")
            Me.hplWebServer.Start()

            Try
                While True
                    Dim context As HttpListenerContext = Me.hplWebServer.GetContext()
                    Dim job As New WebServerRequestWorker(context, Me)
                    Dim thr As New Thread(New ThreadStart(AddressOf job.ProcessRequest))
                    thr.Start()
                End While
            Catch Exc As Exception
                Console.WriteLine(Exc.ToString)
            End Try
        Catch exc As System.Exception
            Console.WriteLine(exc.ToString())
            UpdateWebServerLog(exc.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' To be executed at the end of every day to:
    ''' 1) Move all jobs from current day to expired
    ''' 2) Reset all recurrent events
    ''' 3) Reorganise the database
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub EndOfDay()
        ' Only a default connector with a live database performs the steps. Other connectors
        ' return here without changing datCurrent.
        If bolDBStatus = False Then Exit Sub
        If bolIsDefault = False Then Exit Sub

        ' The device timer is stopped so status probes do not start during maintenance. It is
        ' restarted at the end whatever the outcome.
        timCheckDevices.Stop()
        Dim bolFinishError As Boolean = False

        Try
            ' The order of steps matters. LockJobs marks today's uploads 'AC', and ResetJobs at
            ' the end turns every 'AC' into 'N', the status ReadContentJobsFromDB selects.
            ' Recurrent rows are moved to their next date before ReorgDatabase deletes rows older
            ' than the history window.
            WriteLog(Color.PaleGreen, "[" & strConnectorName & "] " & "Starting - End of day")
            ' 1) Expire all scheduled jobs with delivery date older then today
            Call LockJobs()

            ' 2) Reset all recurrent events which are set to "EX"
            If ResetRecurrentEvents() = True Then
                ' ResetRecurrentEvents and ReorgDatabase return True on failure, and only they
                ' mark the run as failed. LockJobs, ClearLog, SetCurrentDate and ResetJobs only
                ' log their own errors.
                bolFinishError = True
            End If

            ' 3) Delete all events from the database which are "out dated"
            If ReorgDatabase() = True Then
                bolFinishError = True
            End If

            ' 4) Delete all old log entries
            Call ClearLog(30)

            ' 5) Refresh log
            Call ReadLog("")

            ' 6) Set the new current date in the database
            Call SetCurrentDate()

            ' 7) Set all entries with pending items which are in the final chance to "N"
            Call ResetJobs()

            If bolFinishError = False Then
                WriteLog(Color.PaleGreen, "[" & strConnectorName & "] " & "End of Day - successful")
            Else
                WriteLog(Color.PaleGreen, "[" & strConnectorName & "] " & "End of Day - exit with failure")
            End If

        Catch Exc As Exception
            bolDBStatus = False
            Console.WriteLine(Exc.ToString)
            WriteLog(Color.White, "[" & strConnectorName & "] " & "End of Day - Failure: " & Exc.ToString)
        End Try

        ' Set even after a failure. ReadConfig replaces it with NVConfig.CurrentDate on the next
        ' tick, so whether end of day repeats depends on whether SetCurrentDate succeeded.
        datCurrent = Now
        timCheckDevices.Start()
    End Sub

    ''' <summary>
    ''' To lock all expired jobs in the database
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LockJobs()
        ' Runs two updates on one connection. First, uploads dated before today that are still 'N'
        ' or 'AC' become 'EX' with Counter 0. Then every upload dated today, whatever its status,
        ' becomes 'AC' with Counter 0. Dates are compared as style-112 strings (yyyymmdd), which
        ' sort in the same order as the dates.
        If bolDBStatus = False Then Exit Sub

        Dim strSQL As String

        Try
            Using dbConnection As New SqlConnection(strDBConnection)
                dbConnection.Open()

                ' SQL statement(s) to lock all expired jobs 
                strSQL = "update NVFTPUpload set "
                strSQL += "Status = 'EX', "
                strSQL += "Counter = 0 "
                strSQL += "where CONVERT(varchar,NVFTPUpload.DateTime_From,112) < CONVERT(varchar,getdate(),112) "
                strSQL += "and (Status = 'N' or Status = 'AC') "

                Using dbCommand As New SqlCommand(strSQL, dbConnection)
                    dbCommand.ExecuteNonQuery()
                End Using

                ' SQL statement(s) to re-enable all current jobs
                strSQL = "update NVFTPUpload set "
                strSQL += "Status = 'AC', "
                strSQL += "Counter = 0 "
                strSQL += "where CONVERT(varchar,NVFTPUpload.DateTime_From,112) = CONVERT(varchar,getdate(),112) "
                Using dbCommand As New SqlCommand(strSQL, dbConnection)
                    dbCommand.ExecuteNonQuery()
                End Using

            End Using

        Catch Exc As Exception
            bolDBStatus = False
            Console.WriteLine(Exc.ToString)
            ' Log for failed locking
            WriteLog(Color.Orange, "[" & strConnectorName & "] " & "Error locking jobs")
        End Try

    End Sub

    ''' <summary>
    ''' Reset all recurrent scheduled jobs to the next scheduled time
    ''' </summary>
    ''' <remarks></remarks>
    Private Function ResetRecurrentEvents() As Boolean
        ' Moves every upload that has a RecurrentDay list to the next listed weekday, at its
        ' original time of day, with status 'N' and Counter 0. Returns True on failure; the early
        ' exit when the database is down returns False.
        If bolDBStatus = False Then Exit Function
        Dim bolFinishError = False

        Dim datFirst As Date
        Dim intItem As Integer
        Dim strSQL As String
        Dim dbConnection As SqlConnection
        Dim dbCommand As SqlCommand
        Dim dbReader As SqlDataReader

        Try
            dbConnection = New SqlConnection(strDBConnection)
            Using dbConnection
                dbConnection.Open()

                strSQL = "select ID, DateTime_From, RecurrentDay "
                strSQL += "from NVFTPUpload "
                strSQL += "where RecurrentDay <> '' "

                dbCommand = New SqlCommand(strSQL, dbConnection)
                Using dbCommand
                    dbReader = dbCommand.ExecuteReader
                    Using dbReader
                        Do While dbReader.Read
                            Dim intEventDay As Integer = 0
                            ' RecurrentDay holds comma-separated weekday numbers compared with
                            ' DayOfWeek, from 0 for Sunday to 6 for Saturday. A non-numeric entry
                            ' throws and fails the whole reset.
                            Dim arrReCurrentDays() As String = Split(dbReader.Item("Recurrentday").ToString, ",")
                            ' Today's date with the stored time of day, so an upload stored at
                            ' 08:30 becomes today at 08:30.
                            Dim datEvent As Date = CDate(CStr(Now.Date) & " " & TimeValue(dbReader.Item("DateTime_From").ToString))

                            ' Sort reCurrent days, set intEventDay to the earlist date after TODAY
                            intEventDay = arrReCurrentDays(0)
                            ' Starting from the first listed day, a listed day at or after today
                            ' replaces the pick only while the current pick is before today. The
                            ' first such day in list order wins, so it is the earliest only for an
                            ' ascending list. On a Wednesday (3) with 1,4,6 the pick goes 1, then
                            ' 4, and stays 4.
                            For intItem = 0 To UBound(arrReCurrentDays)
                                If intEventDay < Now.DayOfWeek And CInt(arrReCurrentDays(intItem)) >= Now.DayOfWeek Then
                                    intEventDay = arrReCurrentDays(intItem)
                                End If
                            Next

                            ' Prevent negative "AddDays" - possible if we are in a second "Start" (for single execution)
                            If intEventDay - Now.DayOfWeek >= 0 Then
                                ' Today or a later day this week is reached by adding the
                                ' difference, so pick 4 on a Wednesday adds 1 day. An earlier day
                                ' wraps into next week: pick 1 on a Wednesday adds 1 - 3 + 7 = 5
                                ' days, giving the next Monday. Today itself is kept even if its
                                ' time has already passed.
                                datFirst = datEvent.AddDays(intEventDay - Now.DayOfWeek)
                            Else
                                datFirst = datEvent.AddDays(intEventDay - Now.DayOfWeek + 7)
                            End If

                            ' reset reCurrent event to NEW DateTime_From and status = "N"
                            Using dbConnectionUpdate As New SqlConnection(strDBConnection)
                                ' A second connection is needed because the first is still busy
                                ' with the open reader.
                                dbConnectionUpdate.Open()
                                strSQL = "update "
                                strSQL += "NVFTPUpload set "
                                strSQL += "DateTime_From = @DateTime_From, "
                                strSQL += "Status = @Status, "
                                strSQL += "Counter = @Counter "
                                strSQL += "where ID = " & dbReader.Item("ID").ToString & " "

                                Using dbCommandUpdate As New SqlCommand(strSQL, dbConnectionUpdate)
                                    With dbCommandUpdate
                                        .Parameters.Add(New SqlParameter("@DateTime_From", SqlDbType.DateTime, 8)).Value = _
                                         datFirst
                                        .Parameters.Add(New SqlParameter("@Status", SqlDbType.Char)).Value = "N"
                                        .Parameters.Add(New SqlParameter("@Counter", SqlDbType.Int)).Value = 0
                                    End With
                                    dbCommandUpdate.ExecuteScalar()
                                End Using
                            End Using
                            arrReCurrentDays = Nothing
                            intEventDay = Nothing
                            datEvent = Nothing

                        Loop
                    End Using
                End Using
            End Using
            WriteLog(Color.PaleGreen, "[" & strConnectorName & "] " & "Recurrent events reseted")

        Catch Exc As Exception
            bolDBStatus = False
            Console.WriteLine(Exc.ToString)
            ' Log for failed deletion of interface events
            WriteLog(Color.White, "[" & strConnectorName & "] " & "Reseting recurrent events failed")
            bolFinishError = True
        End Try
        Return bolFinishError
    End Function

    ''' <summary>
    ''' Reorganiser to delete all images, upload information, interface information and events in database
    ''' older than intDBReorgHistory
    ''' </summary>
    ''' <remarks></remarks>
    Private Function ReorgDatabase() As Boolean
        ' Deletes content linked to uploads older than the history window, then images and
        ' sequences that nothing references any more. Each statement's count is added to
        ' countRows, and most counts are logged. Returns True on failure; both early exits return
        ' False, which EndOfDay reads as success.
        If bolDBStatus = False Then Exit Function
        Dim bolFinishError = False

        Dim numRows As Long
        Dim countRows As Long

        Try
            ' DELETE ITEMS AS OF FTP TABLE 

            Dim strSQL As String

            ' No DB reorganisation if no history is configured
            If intDBReorgHistory = -1 Then Exit Function

            Dim dbConnection As New SqlConnection(strDBConnection)

            Using dbConnection
                dbConnection.Open()
                ' Delete all physical files from file system
                strSQL = "select PhysicalPath "
                strSQL += "from NVMovies inner join NVFTPupload "
                strSQL += "on NVMovies.ID = NVFTPupload.NVMovieID "
                ' The cut-off is today minus intDBReorgHistory days as yyyyMMdd, compared with the
                ' style-112 string of the row's date. With 30 days, rows from 31 or more days ago
                ' match and rows from exactly 30 days ago do not.
                strSQL += "where Convert(varchar(8), DateTime_From, 112) < " & Format(DateAdd(DateInterval.Day, -intDBReorgHistory, Date.Today), "yyyyMMdd") & " "
                Using dbCommand = New SqlCommand(strSQL, dbConnection)
                    Using dbReader = dbCommand.ExecuteReader
                        ' Files are removed before the NVMovies rows because their paths come from
                        ' those rows. A file that cannot be deleted is written to the console, and
                        ' the loop continues.
                        While dbReader.Read

                            Try
                                File.Delete(dbReader.Item("PhysicalPath").ToString)
                            Catch Exc As Exception
                                Console.WriteLine(Exc.ToString)
                            End Try
                        End While
                    End Using
                End Using


                ' Delete all movies
                strSQL = "delete NVMovies "
                strSQL += "from NVMovies inner join NVFTPupload "
                strSQL += "on NVMovies.ID = NVFTPupload.NVMovieID "
                strSQL += "where Convert(varchar(8), DateTime_From, 112) < " & Format(DateAdd(DateInterval.Day, -intDBReorgHistory, Date.Today), "yyyyMMdd") & " "
                Using dbCommand = New SqlCommand(strSQL, dbConnection)
                    ' Long deletes get 300 seconds instead of the default 30.
                    dbCommand.CommandTimeout = 300
                    numRows = dbCommand.ExecuteNonQuery()
                    countRows += numRows
                End Using

                ' Delete all images
                strSQL = "delete NVImages "
                strSQL += "from NVImages inner join NVFTPupload "
                strSQL += "on NVImages.ID = NVFTPupload.NVImageID "
                strSQL += "where Convert(varchar(8), DateTime_From, 112) < " & Format(DateAdd(DateInterval.Day, -intDBReorgHistory, Date.Today), "yyyyMMdd") & " "
                ' Images of old uploads that reference an infoboard (NVInfoBoardID other than 0)
                ' are left for the later statements.
                strSQL += "and NVFTPupload.NVInfoBoardID = 0 "
                Using dbCommand = New SqlCommand(strSQL, dbConnection)
                    dbCommand.CommandTimeout = 300
                    numRows = dbCommand.ExecuteNonQuery()
                    countRows += numRows
                End Using

                ' Delete all images of sequences
                strSQL = "delete NVImages "
                ' Sequence images are deleted before their sequences because the join that finds
                ' them runs through NVSequences.
                strSQL += "from NVImages inner join NVSequences "
                strSQL += "on NVImages.NVSequenceID = NVSequences.ID inner join NVFTPUpload "
                strSQL += "on NVSequences.ID = NVFTPUpload.NVSequenceID "
                strSQL += "where Convert(varchar(8), NVFTPUpload.DateTime_From, 112) < " & Format(DateAdd(DateInterval.Day, -intDBReorgHistory, Date.Today), "yyyyMMdd") & " "
                strSQL += "and NVFTPupload.NVInfoBoardID = 0 "
                Using dbCommand = New SqlCommand(strSQL, dbConnection)
                    dbCommand.CommandTimeout = 300
                    numRows = dbCommand.ExecuteNonQuery()
                    countRows += numRows
                End Using
                'Delete sequences
                strSQL = "delete NVSequences "
                strSQL += "from NVSequences inner join NVFTPUpload "
                strSQL += "on NVSequences.ID = NVFTPUpload.NVSequenceID "
                strSQL += "where Convert(varchar(8), NVFTPUpload.DateTime_From, 112) < " & Format(DateAdd(DateInterval.Day, -intDBReorgHistory, Date.Today), "yyyyMMdd") & " "

                Using dbCommand = New SqlCommand(strSQL, dbConnection)
                    dbCommand.CommandTimeout = 300
                    numRows = dbCommand.ExecuteNonQuery()
                    countRows += numRows
                End Using
                WriteLog(Color.PaleGreen, "[" & strConnectorName & "] " & "DB Reorganisation - Start deleting old images w/o sequence")
                'Delete all images to which all sequences(or any other images) have already been deleted
                strSQL = "delete " _
                & "NVImages " _
                & "from NVImages " _
                & "where NVSequenceID not in " _
                & "(" _
                & "select NVSequences.ID from NVSequences " _
                & "inner join NVFTPUpload " _
                & "on NVSequences.ID = NVFTPUpload.NVSequenceID " _
                & ")" _
                & "and NVImages.ID not in " _
                & "(" _
                & "select NVImages.ID from NVImages " _
                & "inner join NVFTPUpload " _
                & "on NVImages.ID = NVFTPUpload.NVImageID " _
                & ")"
                ' Removes images whose sequence is not referenced by any upload and that no upload
                ' references directly.
                Using dbCommand = New SqlCommand(strSQL, dbConnection)
                    dbCommand.CommandTimeout = 300
                    numRows = dbCommand.ExecuteNonQuery()
                    countRows += numRows
                End Using
                WriteLog(Color.PaleGreen, "[" & strConnectorName & "] " & "DB Reorganisation - " & numRows & " old images w/o sequence")


                WriteLog(Color.PaleGreen, "[" & strConnectorName & "] " & "DB Reorganisation - Start deleting old images")

                ' Delete all images of old uploads
                strSQL = "delete NVImages "
                strSQL += "from NVImages inner join NVFTPUpload "
                strSQL += "on NVImages.ID = NVFTPUpload.NVImageID "
                strSQL += "where Convert(varchar(8), NVFTPUpload.DateTime_From, 112) < " & Format(DateAdd(DateInterval.Day, -intDBReorgHistory, Date.Today), "yyyyMMdd") & " "

                ' Unlike the earlier image delete, this one has no NVInfoBoardID condition. It
                ' runs before the NVFTPUpload rows it joins on are deleted.
                Using dbCommand = New SqlCommand(strSQL, dbConnection)
                    dbCommand.CommandTimeout = 300
                    numRows = dbCommand.ExecuteNonQuery()
                    countRows += numRows
                End Using
                WriteLog(Color.PaleGreen, "[" & strConnectorName & "] " & "DB Reorganisation - " & numRows & " old images deleted")

                WriteLog(Color.PaleGreen, "[" & strConnectorName & "] " & "DB Reorganisation - Start deleting interface records")

                ' Delete interface entries older then intDBHistory
                strSQL = "delete "
                strSQL += "from NVInterface "
                ' Interface rows are aged by DateTimeTo rather than by an upload's date.
                strSQL += "where Convert(varchar(8), DateTimeTo, 112) < " & Format(DateAdd(DateInterval.Day, -intDBReorgHistory, Date.Today), "yyyyMMdd") & " "
                Using dbCommand = New SqlCommand(strSQL, dbConnection)
                    dbCommand.CommandTimeout = 300
                    numRows = dbCommand.ExecuteNonQuery()
                    countRows += numRows
                End Using
                WriteLog(Color.PaleGreen, "[" & strConnectorName & "] " & "DB Reorganisation - " & numRows & " interface records deleted")

                WriteLog(Color.PaleGreen, "[" & strConnectorName & "] " & "DB Reorganisation - Start deleting old events")

                ' Delete events in infobaord which are older then intDBHistory
                strSQL = "delete "
                strSQL += "from NVInfoBoard "
                strSQL += "where Convert(varchar(8), NVInfoBoard.DateTime_To, 112) < " & Format(DateAdd(DateInterval.Day, -intDBReorgHistory, Date.Today), "yyyyMMdd") & " "
                Using dbCommand = New SqlCommand(strSQL, dbConnection)
                    dbCommand.CommandTimeout = 300
                    numRows = dbCommand.ExecuteNonQuery()
                    countRows += numRows
                End Using
                WriteLog(Color.PaleGreen, "[" & strConnectorName & "] " & "DB Reorganisation - " & numRows & " old events deleted")

                ' Delete terminal events in infobaord which are older then intDBHistory
                WriteLog(Color.PaleGreen, "[" & strConnectorName & "] " & "DB Reorganisation - Start deleting terminal schedules")
                strSQL = "delete NVTerminalSchedule "
                strSQL += "from NVTerminalSchedule "
                strSQL += "where Convert(varchar(8), DateTime_To, 112) < " & Format(DateAdd(DateInterval.Day, -intDBReorgHistory, Date.Today), "yyyyMMdd") & " "
                Using dbCommand = New SqlCommand(strSQL, dbConnection)
                    dbCommand.CommandTimeout = 300
                    numRows = dbCommand.ExecuteNonQuery()
                    countRows += numRows
                End Using
                WriteLog(Color.PaleGreen, "[" & strConnectorName & "] " & "DB Reorganisation - " & numRows & " terminal schedules deleted")

                WriteLog(Color.PaleGreen, "[" & strConnectorName & "] " & "DB Reorganisation - Start deleting old upload tasks")

                ' Delete all expired uploads
                strSQL = "delete NVFTPUpload "
                strSQL += "from NVFTPUpload "
                ' Upload rows are deleted after every statement that joins through them. The
                ' statements that follow find what no remaining upload references.
                strSQL += "where Convert(varchar(8), DateTime_From, 112) < " & Format(DateAdd(DateInterval.Day, -intDBReorgHistory, Date.Today), "yyyyMMdd") & " "
                Using dbCommand = New SqlCommand(strSQL, dbConnection)
                    dbCommand.CommandTimeout = 300
                    numRows = dbCommand.ExecuteNonQuery()
                    countRows += numRows
                End Using
                WriteLog(Color.PaleGreen, "[" & strConnectorName & "] " & "DB Reorganisation - " & numRows & " old upload tasks deleted")

                WriteLog(Color.PaleGreen, "[" & strConnectorName & "] " & "DB Reorganisation - Start deleting images w/o event")
                ' Delete images for which no event and no other uploads exists
                strSQL = "delete NVImages "
                strSQL += "from NVImages "
                ' Only images of type 0, 1 or NULL are removed here. The next statement also
                ' covers type 2 and drops the infoboard condition.
                strSQL += "where NVInfoboardID not in "
                strSQL += "(select ID from NVInfoBoard) "
                strSQL += "and ID not in "
                strSQL += "(select NVImageID from NVFTPupload) "
                strSQL += "and ("
                strSQL += "type=0 or type=1 or type is null "
                strSQL += ") "
                Using dbCommand = New SqlCommand(strSQL, dbConnection)
                    dbCommand.CommandTimeout = 300
                    numRows = dbCommand.ExecuteNonQuery()
                    countRows += numRows
                End Using
                WriteLog(Color.PaleGreen, "[" & strConnectorName & "] " & "DB Reorganisation - " & numRows & " images w/o upload time deleted")

                WriteLog(Color.PaleGreen, "[" & strConnectorName & "] " & "DB Reorganisation - Start deleting images w/o upload time")
                ' Delete images for which no other uploads exists
                strSQL = "delete NVImages "
                strSQL += "from NVImages "
                strSQL += "where ID not in "
                strSQL += "(select NVImageID from NVFTPupload) "
                strSQL += "and ("
                strSQL += "type=0 or type=1 or type=2 or type is null "
                strSQL += ") "
                Using dbCommand = New SqlCommand(strSQL, dbConnection)
                    dbCommand.CommandTimeout = 300
                    numRows = dbCommand.ExecuteNonQuery()
                    countRows += numRows
                End Using
                WriteLog(Color.PaleGreen, "[" & strConnectorName & "] " & "DB Reorganisation - " & numRows & " images w/o upload time deleted")
                WriteLog(Color.PaleGreen, "[" & strConnectorName & "] " & "DB Reorganisation - Start deleting sequences w/o upload time")

                ' Delete sequences without upload time
                strSQL = "delete NVSequences "
                strSQL += "from NVSequences "
                strSQL += "where ID not in "
                strSQL += "(select NVSequenceID from NVFTPupload) "
                Using dbCommand = New SqlCommand(strSQL, dbConnection)
                    dbCommand.CommandTimeout = 300
                    numRows = dbCommand.ExecuteNonQuery()
                    countRows += numRows
                End Using
                WriteLog(Color.PaleGreen, "[" & strConnectorName & "] " & "DB Reorganisation - " & numRows & " Sequences w/o upload time deleted")

                WriteLog(Color.PaleGreen, "[" & strConnectorName & "] " & "DB Reorganisation - Start deleting Images w/o Sequences entries")
                ' Delete sequence images without upload time
                strSQL = "delete NVImages "
                strSQL += "from NVImages "
                strSQL += "where ID not in "
                strSQL += "(select NVImageID from NVFTPupload) "
                ' Removes the sequence images still left that no upload references directly.
                strSQL += "and NVSequenceID is not null "
                Using dbCommand = New SqlCommand(strSQL, dbConnection)
                    dbCommand.CommandTimeout = 300
                    numRows = dbCommand.ExecuteNonQuery()
                    countRows += numRows
                End Using
                WriteLog(Color.PaleGreen, "[" & strConnectorName & "] " & "DB Reorganisation -  " & numRows & " Images w/o Sequences deleted")
            End Using

            ' Write result message for reorg in log file
            If countRows = 0 Then
                WriteLog(Color.PaleGreen, "[" & strConnectorName & "] " & "DB Reorganisation - Nothing to delete")
            Else
                WriteLog(Color.PaleGreen, "[" & strConnectorName & "] " & "DB Reorganisation - " & countRows & " rows deleted")
            End If

        Catch Exc As Exception
            bolDBStatus = False
            Console.WriteLine(Exc.ToString)
            ' Log for failed deletion of interface events 
            WriteLog(Color.White, "[" & strConnectorName & "] " & "Database Reorganisation failed")
            bolFinishError = True
        End Try
        Return bolFinishError
    End Function

    ''' <summary>
    ''' Clear log entries from database table NVLog
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClearLog(ByVal intDays As Integer)
        ' Deletes this module's NVLog rows dated on or before the day intDays ago. With 30, an
        ' entry from exactly 30 days ago goes and one from 29 days ago stays. The module name
        ' literal must match vmModule for WriteLog's entries to be found. The start and result
        ' messages are themselves new log rows.
        If bolDBStatus = False Then Exit Sub

        Dim numRows As Long
        Dim strSQL As String

        Try
            Dim dbConnection As New SqlConnection(strDBConnection)
            Using dbConnection
                dbConnection.Open()

                ' Delete viewMAX Connector log entries
                WriteLog(Color.PaleGreen, "[" & strConnectorName & "] " & _
                    "Clearing DB Log  - Start deleting rows older " & intDays.ToString & " days")

                ' Prepare sql for database

                strSQL = "delete "
                strSQL += "from NVLog "
                strSQL += "where LogModule = 'viewMAX Connector' "
                strSQL += "and CONVERT(varchar, LogDateTime, 112) <= CONVERT(varchar,dateadd(day, -" & intDays.ToString & ", getdate()), 112) "

                Using dbCommand = New SqlCommand(strSQL, dbConnection)
                    dbCommand.CommandTimeout = 300
                    numRows = dbCommand.ExecuteNonQuery()
                End Using

                If numRows = 0 Then
                    WriteLog(Color.PaleGreen, "[" & strConnectorName & "] " & "Clearing DB Log  - Nothing to delete")
                Else
                    WriteLog(Color.PaleGreen, "[" & strConnectorName & "] " & "Clearing DN Log - " & numRows & " rows deleted")
                End If
            End Using

        Catch Exc As Exception
            bolDBStatus = False
            Console.WriteLine(Exc.ToString)
            ' Log for failed log clearance
            WriteLog(Color.Orange, "[" & strConnectorName & "] " & "Error clearing log")
        End Try
    End Sub

    ''' <summary>
    ''' Writes today's server date as a yyyymmdd string to NVConfig.CurrentDate. ReadConfig reads it
    ''' back into datCurrent, which keeps the date check from starting end of day again.
    ''' </summary>
    Private Sub SetCurrentDate()
        If bolDBStatus = False Then Exit Sub

        Dim strSQL As String

        Try
            Using dbConnection As New SqlConnection(strDBConnection)
                dbConnection.Open()

                strSQL = "update NVConfig set "
                strSQL += "CurrentDate = Convert(varchar(8), GetDate(), 112)"
                Using dbCommand As New SqlCommand(strSQL, dbConnection)
                    dbCommand.ExecuteNonQuery()
                End Using
            End Using

        Catch Exc As Exception
            bolDBStatus = False
            Console.WriteLine(Exc.ToString)
            ' Log for failed date set
            WriteLog(Color.Orange, "[" & strConnectorName & "] " & "Error setting current date")
        End Try
    End Sub

    ''' <summary>
    ''' Resets all "in the air" jobs to new, so that they will be executed at next run of the timer
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ResetJobs()
        ' Every 'AC' upload goes back to 'N' with Counter 0. Called when the database reconnects,
        ' including the first tick after start, and as the last step of end of day.
        If bolDBStatus = False Then Exit Sub

        Dim strSQL As String

        Try
            Using dbConnection As New SqlConnection(strDBConnection)
                dbConnection.Open()

                ' SQL statement(s) to re-enable all "in the air" jobs (after computer failure)
                strSQL = "update NVFTPUpload set "
                strSQL += "Status = 'N', "
                strSQL += "Counter = 0 "
                strSQL += "where Status = 'AC' "
                Using dbCommand As New SqlCommand(strSQL, dbConnection)
                    dbCommand.ExecuteNonQuery()
                End Using

            End Using

        Catch Exc As Exception
            bolDBStatus = False
            Console.WriteLine(Exc.ToString)
            ' Log for failed reseting jobs
            WriteLog(Color.Orange, "[" & strConnectorName & "] " & "Error reseting jobs")
        End Try
    End Sub

    ''' <summary>
    ''' Reads all eligible config jobs from database
    ''' </summary>
    ''' <remarks>
    ''' Any MoDi terminal that
    ''' 1) Has a pending configuration
    ''' 2) Is eligible for the current connector
    ''' </remarks>
    ''' <return>
    ''' Read was successful
    ''' </return>
    Private Function ReadConfigJobsFromDB() As Boolean
        ' Fills arrListOfConfigJobs with the IDs of vmMoDi terminals whose MoDiConfiguration is
        ' vmAdd, vmRemove or vmReplace. Returns True only when the query completed; the early exit
        ' returns False, so OnUploadTimer starts nothing.
        If bolDBStatus = False Then Exit Function
        Dim bolReturn As Boolean = False


        Try
            ' Delete all elements of config job list
            arrListOfConfigJobs.Clear()

            Dim strSQL As String

            Using dbConnection As New SqlConnection(strDBConnection)
                dbConnection.Open()

                strSQL = "select "
                strSQL += "ID "
                strSQL += "from NVTerminal "
                strSQL += "where MoDiConfiguration > 1 "
                strSQL += "and Protocol = " & Protocol.vmMoDi & " "

                ' Connector filter: a default connector with ID 4 adds "and (NVConnectorID = 4 or
                ' NVConnectorID = 0)", a non-default one adds only its own ID, and an ID of 0 or
                ' less adds no filter.
                If bolIsDefault And intConnectorID > 0 Then
                    strSQL += "and (NVConnectorID = " & intConnectorID & " "
                    strSQL += "or NVConnectorID = 0) "
                End If
                If bolIsDefault = False And intConnectorID > 0 Then
                    strSQL += "and NVConnectorID = " & intConnectorID & " "
                End If


                Using dbCommand As New SqlCommand(strSQL, dbConnection)
                    Using dbReader As SqlDataReader = dbCommand.ExecuteReader()
                        While dbReader.Read()
                            arrListOfConfigJobs.Add(CInt(dbReader.Item("ID")))
                        End While
                        dbReader.Close()
                    End Using
                End Using
            End Using

            bolReturn = True

        Catch Exc As Exception
            bolDBStatus = False
            Console.WriteLine(Exc.ToString)
            ' Log for failed reading of jobs
            WriteLog(Color.Orange, "[" & strConnectorName & "] " & "Error reading jobs")
        End Try
        Return bolReturn

    End Function


    ''' <summary>
    ''' Reads all eligible content jobs from database
    ''' </summary>
    ''' <remarks>
    ''' Any Content job that
    ''' 1) Has the "right time" (or any time in the past)
    ''' 2) Is eligible for the current connector
    ''' 3) Has the right protocol
    ''' 4) Doesn't have too much retries
    ''' </remarks>
    ''' <return>
    ''' Read was successful
    ''' </return>
    Private Function ReadContentJobsFromDB() As Boolean
        ' Fills arrListOfContentJobs with due upload IDs, at most one per terminal and no more
        ' than the free thread budget, and shows the total, picked and active counts in the GUI.
        ' Returns True only when the query and the counting completed.
        If bolDBStatus = False Then Exit Function
        Dim bolReturn As Boolean = False
        Dim intMaxJobs As Integer = 0
        Dim intJobCounter As Integer = 0
        Dim intTotalJobCounter As Integer = 0

        ' The budget is intMaxThreads minus the running jobs: with 10 threads and 3 active, at
        ' most 7 uploads are taken this tick. A budget of zero or below takes none.
        Try
            ' Number of jobs that may still be started
            intMaxJobs = intMaxThreads - CountActiveJobs()

            ' Delete all elements of content job list
            arrListOfContentJobs.Clear()
            ' Terminals already given a job on this tick; it enforces one job per terminal.
            Dim arrlTerminal As New List(Of Integer)


            Dim strSQL As String

            Using dbConnection As New SqlConnection(strDBConnection)
                dbConnection.Open()

                strSQL = "select "
                strSQL += "NVFTPUpload.ID as UploadID, "
                strSQL += "NVTerminal.ID as TerminalID, NVTerminal.Status as TerminalStatus, "
                strSQL += "CONVERT(varchar,NVFTPUpload.DateTime_From,108) as StartTime "
                strSQL += "from NVFTPUpload "
                strSQL += "inner join NVTerminal "
                strSQL += "on NVTerminal.ID = NVFTPUpload.NVTerminalID "
                strSQL += "where ("
                strSQL += "("
                ' Style 112 pins the date to today. On the same date the style-113 comparison
                ' reduces to the time of day, so uploads due later today wait.
                strSQL += "CONVERT(varchar,NVFTPUpload.DateTime_From,112) = CONVERT(varchar,getdate(),112) "
                strSQL += "and CONVERT(varchar,NVFTPUpload.DateTime_From,113) <= CONVERT(varchar,getdate(),113) "
                strSQL += ") "
                strSQL += ") "
                ' The literal is 'N ' with a trailing space. SQL Server ignores trailing spaces
                ' when comparing strings with =, so it matches status N.
                strSQL += "and NVFTPUpload.Status = '" & "N " & "' "

                If bolIsDefault And intConnectorID > 0 Then
                    strSQL += "and (NVConnectorID = " & intConnectorID & " "
                    strSQL += "or NVConnectorID = 0) "
                End If

                If bolIsDefault = False And intConnectorID > 0 Then
                    strSQL += "and NVConnectorID = " & intConnectorID & " "
                End If


                ' With bolNoFTPJobs the protocol list leaves out vmFTP; otherwise all seven
                ' protocols are accepted.
                If bolNoFTPJobs = True Then
                    strSQL += "and (Protocol = " & Protocol.vmSMILad & " "
                    strSQL += "or Protocol = " & Protocol.vmSMILre & " "
                    strSQL += "or Protocol = " & Protocol.vmMoDi & " "
                    strSQL += "or Protocol = " & Protocol.vmLCtag & " "
                    strSQL += "or Protocol = " & Protocol.vmHTML5 & " "
                    strSQL += "or Protocol = " & Protocol.vmUNC & ") "
                Else
                    strSQL += "and (Protocol = " & Protocol.vmSMILad & " "
                    strSQL += "or Protocol = " & Protocol.vmSMILre & " "
                    strSQL += "or Protocol = " & Protocol.vmFTP & " "
                    strSQL += "or Protocol = " & Protocol.vmMoDi & " "
                    strSQL += "or Protocol = " & Protocol.vmLCtag & " "
                    strSQL += "or Protocol = " & Protocol.vmHTML5 & " "
                    strSQL += "or Protocol = " & Protocol.vmUNC & ") "
                End If

                ' Only fetch FTP upload with counter less then config retries
                strSQL += "and NVFTPUpload.Counter <= " & intUploadRetries & " "
                ' Order by most current first, then by intCount
                strSQL += "order by StartTime desc, NVFTPUpload.Counter, TerminalID "

                ' Counter may equal intUploadRetries, so with 10 retries counters 0 to 10 qualify.
                ' Rows come latest start time first, then fewest attempts, then by terminal, which
                ' decides which upload a terminal gets when it has several.
                Using dbCommand As New SqlCommand(strSQL, dbConnection)
                    Using dbReader As SqlDataReader = dbCommand.ExecuteReader()

                        While dbReader.Read()
                            intTotalJobCounter += 1
                            ' Terminals at vmConnected or vmUnknown qualify, or any terminal when
                            ' bolIgnoreStatus is set. Rows for other terminals count toward the
                            ' total but are neither started nor expired.
                            If CInt(dbReader.Item("TerminalStatus")) = TerminalStatus.vmConnected Or CInt(dbReader.Item("TerminalStatus")) = TerminalStatus.vmUnknown Or bolIgnoreStatus = True Then
                                ' Read file only if less jobs are currently executed then maximum job allowed 
                                If intJobCounter < intMaxJobs Then
                                    ' Only allow one transfer job per device in each timer loop 
                                    If arrlTerminal.Contains(CInt(dbReader.Item("TerminalID"))) = False Then
                                        intJobCounter += 1

                                        ' Ingest UploadID and DeviceID
                                        arrListOfContentJobs.Add(CInt(dbReader.Item("UploadID")))
                                        arrlTerminal.Add(CInt(dbReader.Item("TerminalID")))
                                    Else
                                        ' A further due upload for a terminal already served on
                                        ' this tick is set to 'EX', unless its Type is 11. Once
                                        ' the budget is used up, the remaining rows are left
                                        ' unchanged for a later tick.
                                        Call JobExpired(dbReader.Item("UploadID"))
                                    End If
                                End If
                            End If
                        End While

                    End Using
                End Using
            End Using

            ' Update total iterations of scheduled jobs
            updateTotalJobs(intTotalJobCounter.ToString)

            ' Update iterations of eligible content jobs
            updateCurrentJobs(intJobCounter.ToString)

            ' Update iterations of active jobs
            updateActiveJobs(CountActiveJobs.ToString)


            bolReturn = True

        Catch Exc As Exception
            bolDBStatus = False
            Console.WriteLine(Exc.ToString)
            ' Log for failed reading of jobs
            WriteLog(Color.Orange, "[" & strConnectorName & "] " & "Error reading content jobs")
        End Try
        Return bolReturn

    End Function

    ''' <summary>
    ''' Get number of current active executed jobs in the database
    ''' </summary>
    ''' <remarks>
    ''' Any Upload that
    ''' 1) Has the "right date"
    ''' 2) Is active
    ''' 3) Has the right protocol
    ''' </remarks>
    ''' <return>
    ''' Integer with number of active jobs
    ''' </return>
    Private Function CountActiveJobs() As Integer
        ' Counts 'AC' uploads of vmSMILad terminals that are either non-recurrent and due today,
        ' or recurrent with today's weekday number in RecurrentDay (on a Tuesday the pattern is
        ' %2%). A failure or a down database yields 0, so the caller's budget becomes the full
        ' intMaxThreads.
        If bolDBStatus = False Then Exit Function
        Dim numJobs As Integer

        Try
            Using dbConnection As New SqlConnection(strDBConnection)
                dbConnection.Open()

                Dim strSQL As String

                strSQL = "select "
                strSQL += "Count(NVFTPUpload.ID) as JobCounter  "
                strSQL += "from NVFTPUpload "
                strSQL += "inner join NVTerminal "
                strSQL += "on NVTerminal.ID = NVFTPUpload.NVTerminalID "
                strSQL += "where ((CONVERT(varchar,NVFTPUpload.DateTime_From,112) = CONVERT(varchar,getdate(),112) "
                strSQL += "and CONVERT(varchar,NVFTPUpload.DateTime_From,113) <= CONVERT(varchar,getdate(),113) "
                strSQL += "and (RecurrentDay is null or RecurrentDay ='')) "
                strSQL += "or RecurrentDay like '%" & CInt(Now.DayOfWeek) & "%') "
                strSQL += "and NVFTPUpload.Status = '" & "AC " & "' "
                strSQL += "and Protocol = " & Protocol.vmSMILad & " "

                ' Count the active jobs
                Using dbCommand As New SqlCommand(strSQL, dbConnection)
                    Using dbReader As SqlDataReader = dbCommand.ExecuteReader()
                        If dbReader.Read Then
                            numJobs = dbReader.Item("JobCounter")
                        End If
                    End Using
                End Using
            End Using

        Catch Exc As Exception
            bolDBStatus = False
            Console.WriteLine(Exc.ToString)
            ' Log for failure in counting jobs
            WriteLog(Color.Orange, "[" & strConnectorName & "] " & "Error counting jobs")
            numJobs = 0
        End Try
        Return numJobs
    End Function

    ''' <summary>
    ''' Expiring any job that is not eligible
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub JobExpired(ByVal intJobID As Integer)
        ' Sets one upload to 'EX' with Counter 0 unless its Type is 11. It is called while
        ' ReadContentJobsFromDB's reader is still open, so it uses its own connection.
        If bolDBStatus = False Then Exit Sub

        Try
            Using dbConnection As New SqlConnection(strDBConnection)
                dbConnection.Open()

                Dim strSQL As String

                strSQL = "update NVFTPUpload set "
                strSQL += "Status = 'EX', "
                strSQL += "Counter = 0 "
                strSQL += "where NVFTPUpload.ID = " & intJobID.ToString & " "
                strSQL += "and Type <> 11 "

                ' Set the job to expired
                Using dbCommand As New SqlCommand(strSQL, dbConnection)
                    dbCommand.ExecuteReader()
                End Using
            End Using

        Catch Exc As Exception
            bolDBStatus = False
            Console.WriteLine(Exc.ToString)
            ' Log for failure setting a job to "expired"
            WriteLog(Color.Orange, "[" & strConnectorName & "] " & "Error setting expired jobs")
        End Try

    End Sub

#End Region

    Private Function PingTerminal(ByVal strHost As String) As Boolean
        Try
            ' Ping waits up to 2000 ms. An unresolvable host or any other ping error counts as
            ' unreachable.
            If My.Computer.Network.Ping(strHost, 2000) = True Then
                Return True
            Else
                Return False
            End If
        Catch Exc As System.Exception
            Return False
        End Try
    End Function

    Private Function CheckTerminalPort(ByVal strHost As String, ByVal intPort As Integer) As Boolean
        Try
            ' A completed Connect counts as reachable. Any exception, including a refused
            ' connection, returns False.
            Using Client As New TcpClient
                With Client
                    .SendTimeout = 5
                    .ReceiveTimeout = 5
                    .Connect(strHost, intPort)
                End With
                Client.Close()
            End Using

            Return True
        Catch Exc As System.Exception
            Return False
        End Try
    End Function

#Region "Mouse Click"
    ''' <summary>
    ''' Opens the configuration dialog modally. ReadConfig enables the menu only when it falls back
    ''' to My.Settings. Exceptions from the dialog are ignored.
    ''' </summary>
    Private Sub mnuConfiguration_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuConfiguration.Click
        Dim dialog As New frmConfiguration
        Try
            dialog.ShowDialog()
            dialog.Dispose()
        Catch Exc As Exception

        End Try
    End Sub

    Private Sub mnuExit_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Me.Close()
    End Sub
#End Region


#Region "Log"
    ''' <summary>
    ''' Write activities into gui and database log. WriteLog is handling threading properly because it only
    ''' calls methods that hopfully (!) do thread synchronasation. One has to check this for the global
    ''' variables intConnectorID, strConnectorName
    ''' </summary>
    ''' <param name="colLog">Color to be displayed in Status and Log</param>
    ''' <param name="strMessage">Message to be displayed in Status and Log</param>
    Private Sub WriteLog(ByVal colLog As Color, ByVal strMessage As String)

        ' Updates the on-screen log, the status colour and the status label, then writes to NVLog
        ' under vmModule, but only while bolDBStatus is True. Failure handlers clear the flag
        ' before calling here, so their messages appear only on screen.
        Try
            ' Write into visual log
            UpdateLog(strMessage)
            UpdateStatusColor(colLog)
            SetControlText(labStatus, strMessage)

            ' Write into DB log (thread save)
            If bolDBStatus = True Then
                Dim vLog As New vmLog
                vLog.ConnectString = strDBConnection
                vmLog.WriteToDBLog(vmModule, strMessage)
            End If

        Catch Exc As System.Exception
            Console.WriteLine(Exc.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Module name written to NVLog. ReadLog and ClearLog filter on the same text as a literal, so
    ''' all three must stay equal.
    ''' </summary>
    Public vmModule As String = "viewMAX Connector"

    Private Sub btnCheckStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckStatus.Click
        ' The check runs on the UI thread and calls DoEvents. Disabling the button keeps it from
        ' being started again while it runs.
        btnCheckStatus.Enabled = False
        Call CheckAllTerminals()
        btnCheckStatus.Enabled = True
    End Sub


    ''' <summary>
    ''' Like OnCheckDeviceTimer, but covers every parent terminal and has no port probe. vmMoDi and
    ''' protocols not listed are set connected. vmFTP, vmSMILad and vmSMILre are pinged only when
    ''' bolMonitorIPPort is False; otherwise they are left unchanged.
    ''' </summary>
    Private Sub CheckAllTerminals()
        If bolDBStatus = False Then Exit Sub
        If bolIgnoreStatus = True Then Exit Sub
        Dim intTotalTerminals As Integer = 0
        Dim intDisconnected As Integer = 0

        Try

            ' Stop the watchdog until finished
            UpdateLog("Checking terminal status")
            timCheckDevices.Stop()

            Dim strSQL As String
            Using dbConnection As New SqlConnection(strDBConnection)
                dbConnection.Open()

                strSQL = "select "
                strSQL += "ID, Protocol, IP_add "
                strSQL += "from NVTerminal "
                strSQL += "where ID = NVParentTerminalID "

                Using dbCommand As New SqlCommand(strSQL, dbConnection)
                    Using dbReader As SqlDataReader = dbCommand.ExecuteReader()

                        Do While dbReader.Read
                            intTotalTerminals += 1
                            Select Case CInt(dbReader.Item("Protocol"))
                                Case Protocol.vmMoDi
                                    SetTerminalStatus(dbReader.Item("ID"), TerminalStatus.vmConnected, True)

                                Case Protocol.vmFTP, Protocol.vmSMILad, Protocol.vmSMILre
                                    If bolMonitorIPPort = False Then
                                        If PingTerminal(dbReader.Item("IP_add").ToString) = False Then
                                            SetTerminalStatus(dbReader.Item("ID"), TerminalStatus.vmFailed, True)
                                            intDisconnected += 1
                                        Else
                                            SetTerminalStatus(dbReader.Item("ID"), TerminalStatus.vmConnected, True)
                                        End If
                                    End If

                                Case Else
                                    SetTerminalStatus(dbReader.Item("ID"), TerminalStatus.vmConnected, True)

                            End Select
                            Application.DoEvents()
                        Loop
                        ' intTotalTerminals counts every parent terminal read, including those
                        ' that were not pinged.
                        UpdateLog(intDisconnected.ToString & " of " & intTotalTerminals.ToString & " terminals are disconnected")
                    End Using
                End Using
            End Using

        Catch Exc As Exception
            bolDBStatus = False
            Console.WriteLine(Exc.ToString)
            ' Log for failed ping
            WriteLog(Color.Orange, "[" & strConnectorName & "] " & Exc.ToString)

        Finally
            ' Restarting in Finally resumes the periodic checks even after a failure.
            timCheckDevices.Start()
        End Try

    End Sub

    Private Sub btnReload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReload.Click
        ' The log panel is hidden and the reading label shown while the read runs. Refresh paints
        ' that state at once, because ReadLog keeps the UI thread busy apart from its DoEvents
        ' calls.
        panLog.Visible = False
        txtDBLog.Visible = False
        labReadingLog.Visible = True
        panLog.Refresh()

        Call ReadLog("")

        labReadingLog.Visible = False
        panLog.Visible = True
        txtDBLog.Visible = True
    End Sub

    ''' <summary>
    ''' Replaces txtDBLog with this module's NVLog entries, newest first: the latest 100 when the
    ''' search is empty, otherwise every entry whose details contain the search text. It is also
    ''' called from the upload timer thread, so the text box is read and written through the Invoke
    ''' helpers.
    ''' </summary>
    Private Sub ReadLog(ByVal strSearch As String)
        If bolDBStatus = False Then Exit Sub

        Dim strSQL As String
        Dim dbConnection As SqlConnection

        Try
            ' Create new connection because of thread safety
            dbConnection = New SqlConnection(strDBConnection)
            Using dbConnection
                dbConnection.Open()

                strSearch = Trim(strSearch)

                If strSearch = "" Then
                    strSQL = "select top 100 "
                    strSQL += "LogDateTime, LogDetails "
                    strSQL += "from NVLog "
                    strSQL += "where LogModule = 'viewMAX Connector' "
                    strSQL += "order by LogDateTime desc "
                Else
                    strSQL = "select "
                    strSQL += "LogDateTime, LogDetails "
                    strSQL += "from NVLog "
                    strSQL += "where LogModule = 'viewMAX Connector' "
                    strSQL += "and LogDetails like @Search "
                    strSQL += "order by LogDateTime desc "
                End If

                Using dbCommand As New SqlCommand(strSQL, dbConnection)
                    If strSearch <> "" Then
                        ' Wrapping the text in % makes a substring match, so error becomes
                        ' %error%. A % or _ typed by the user also acts as a LIKE wildcard.
                        dbCommand.Parameters.AddWithValue("@Search", "%" & strSearch & "%")
                    End If
                    Using dbReader As SqlDataReader = dbCommand.ExecuteReader()

                        Call SetControlText(txtDBLog, "")

                        While dbReader.Read()

                            ' Append date, time and details
                            SetControlText(txtDBLog, GetControlText(txtDBLog) & _
                                dbReader.Item("LogDateTime").ToString & " : " & _
                                dbReader.Item("LogDetails").ToString & vbCrLf)
                            Application.DoEvents()

                        End While

                        dbReader.Close()
                    End Using

                End Using
            End Using

        Catch Exc As Exception
            bolDBStatus = False
            Console.WriteLine(Exc.ToString)
            ' Log for failure of reading log
            WriteLog(Color.Orange, "[" & strConnectorName & "] " & Exc.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Same display sequence as btnReload_Click, filtered by the text in the search box.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        panLog.Visible = False
        txtDBLog.Visible = False
        labReadingLog.Visible = True
        panLog.Refresh()
        ReadLog(GetControlText(txtSearch))

        labReadingLog.Visible = False
        panLog.Visible = True
        txtDBLog.Visible = True
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        panLog.Visible = False
        txtDBLog.Visible = False

        ' Only entries 30 or more days old are removed; the newer ones are reloaded next.
        ClearLog(30)
        Call ReadLog("")

        panLog.Visible = True
        txtDBLog.Visible = True
    End Sub

    ''' <summary>
    ''' When the user closes the window, a confirmation is asked for and No cancels the close.
    ''' Otherwise the listener is aborted, which ends the request loop, and the loop thread is
    ''' joined. Any exception during this shutdown is only written to the console, so closing
    ''' continues. The window state is saved, but the bounds only when not maximized, so the next
    ''' start restores the last normal size.
    ''' </summary>
    Private Sub frmMain_FormClosing(ByVal sender As Object, _
       ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        If e.CloseReason = CloseReason.UserClosing Then

            Dim result As MsgBoxResult
            result = MsgBox("Do you want to shut down the viewMAX Connector?", _
               MsgBoxStyle.YesNo, "viewMAX Connector")

            If result = MsgBoxResult.No Then
                e.Cancel = True
                Exit Sub
            End If

        End If
        Try
            If Me.hplWebServer IsNot Nothing Then
                Me.hplWebServer.Abort()
            End If
            If thrWebServer.IsAlive Then
                thrWebServer.Join()
            End If
        Catch Exc As System.Exception
            Console.WriteLine(Exc.ToString())
        End Try
        ntiConnector.Dispose()

        With My.Settings
            .WindowState = Me.WindowState
            If WindowState <> FormWindowState.Maximized Then
                ' Save window size
                .top = Top
                .left = Left
                .width = Width
                .height = Height
            End If
        End With
    End Sub

    ''' <summary>
    ''' Runs after the form has closed; WriteLog still records the shutdown in NVLog while the
    ''' database flag is True.
    ''' </summary>
    Private Sub frmMain_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Log the shutdown
        WriteLog(Color.White, "[" & strConnectorName & "] " & "viewMAX Connector shutting down")
    End Sub

#End Region

#Region "Form Update Stuff"
    ''' <summary>
    ''' Each update helper below calls itself again on the UI thread through its delegate when
    ''' called from another thread. Invoke waits until the UI thread has run it.
    ''' </summary>
    Private Delegate Sub updateTotalJobsCount(ByVal strMessage As String)

    ' This delegate enables asynchronous calls for setting
    ' the text property on a TextBox control.
    Public Sub updateTotalJobs(ByVal [strMessage] As String)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        If Me.InvokeRequired Then
            Dim d As New updateTotalJobsCount(AddressOf updateTotalJobs)
            Me.Invoke(d, New String() {[strMessage]})
        Else
            Me.txtTotalJobs.Text = [strMessage]
        End If
    End Sub

    Private Delegate Sub updateCurrentJobsCount(ByVal strMessage As String)

    Public Sub updateCurrentJobs(ByVal [strMessage] As String)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        If Me.InvokeRequired Then
            Dim d As New updateCurrentJobsCount(AddressOf updateCurrentJobs)
            Me.Invoke(d, New String() {[strMessage]})
        Else
            Me.txtCurrentJobs.Text = [strMessage]
        End If
    End Sub

    Private Delegate Sub updateActiveJobsCount(ByVal strMessage As String)

    Public Sub updateActiveJobs(ByVal [strMessage] As String)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        If Me.InvokeRequired Then
            Dim d As New updateActiveJobsCount(AddressOf updateActiveJobs)
            Me.Invoke(d, New String() {[strMessage]})
        Else
            Me.txtActiveJobs.Text = [strMessage]
        End If
    End Sub

    Private Delegate Sub updateMessageLog(ByVal strMessage As String)

    ''' <summary>
    ''' The form that was loaded. Job threads log as frmMain.UpdateLog; a default instance would be
    ''' a new hidden form on each thread, so the line goes to this one.
    ''' </summary>
    Private Shared frmLoaded As frmMain

    ''' <summary>
    ''' Lets job threads log without a form reference. frmLoaded must already be set by
    ''' frmMain_Load; otherwise the call fails on Nothing.
    ''' </summary>
    Public Shared Sub UpdateLog(ByVal [strMessage] As String)
        frmLoaded.UpdateLogText(strMessage)
    End Sub

    Private Sub UpdateLogText(ByVal [strMessage] As String)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        If Me.InvokeRequired Then
            Dim d As New updateMessageLog(AddressOf UpdateLogText)
            Me.Invoke(d, New String() {[strMessage]})
        Else
            ' Puts the newest line first with an HH:mm:ss stamp and keeps the first 5000
            ' characters, so the oldest lines drop off the bottom. A message logged at 9:05:07
            ' appears as 09:05:07 followed by two spaces and the text.
            Me.txtLog.Text = _
            Strings.Left(Now.Hour.ToString("D2") & ":" & _
            Now.Minute.ToString("D2") & ":" & _
            Now.Second.ToString("D2") & _
            "  " & [strMessage] & vbCrLf & _
            GetControlText(txtLog), 5000)
        End If
    End Sub

    Private Delegate Sub updateWebServerMessageLog(ByVal strMessage As String)

    Public Sub UpdateWebServerLog(ByVal [strMessage] As String)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        If Me.InvokeRequired Then
            Dim d As New updateWebServerMessageLog(AddressOf UpdateWebServerLog)
            Me.Invoke(d, New String() {[strMessage]})
        Else
            ' Same newest-first, 5000-character scheme as UpdateLogText, used for the web-server
            ' log box.
            Me.txtWebServerLog.Text = _
            Strings.Left(Now.Hour.ToString("D2") & ":" & _
            Now.Minute.ToString("D2") & ":" & _
            Now.Second.ToString("D2") & _
            "  " & [strMessage] & vbCrLf & _
            GetControlText(txtWebServerLog), 5000)
        End If
    End Sub

    Private Delegate Sub updateStatusColorInfo(ByVal colStatus As Color)

    Public Sub UpdateStatusColor(ByVal [colStatus] As Color)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        If Me.InvokeRequired Then
            Dim d As New updateStatusColorInfo(AddressOf UpdateStatusColor)
            ' Color is a structure, so the argument array is of type Object rather than String as
            ' in the text helpers.
            Me.Invoke(d, New Object() {[colStatus]})
        Else
            Me.txtStatus.BackColor = [colStatus]
        End If
    End Sub

    Private Delegate Function delGetControlText(ByVal ctlGet As Control) As String

    ''' <summary>
    ''' From another thread it calls itself on the control's UI thread and returns the text from
    ''' that call. Invoke returns an Object, hence the ToString.
    ''' </summary>
    Private Function GetControlText(ByVal ctlGet As Control) As String
        If ctlGet.InvokeRequired Then
            Dim d As New delGetControlText(AddressOf GetControlText)
            Return ctlGet.Invoke(d, New Object() {ctlGet}).ToString
        Else
            Return ctlGet.Text
        End If
    End Function

    Private Delegate Sub delSetControlText(ByVal ctlSet As Control, ByVal strText As String)

    ''' <summary>
    ''' Lets timer and worker threads set labels and text boxes; a call made on the UI thread sets
    ''' Text directly.
    ''' </summary>
    Private Sub SetControlText(ByVal ctlSet As Control, ByVal strText As String)
        If ctlSet.InvokeRequired Then
            Dim d As New delSetControlText(AddressOf SetControlText)
            ctlSet.Invoke(d, New Object() {ctlSet, strText})
        Else
            ctlSet.Text = strText
        End If
    End Sub

    Private Delegate Sub delSetControlEnabled(ByVal ctlSet As Control, ByVal bolValue As Boolean)

    ''' <summary>
    ''' Same pattern for Enabled; OnUploadTimer uses it for the web-server log box.
    ''' </summary>
    Private Sub SetControlEnabled(ByVal ctlSet As Control, ByVal bolValue As Boolean)
        If ctlSet.InvokeRequired Then
            Dim d As New delSetControlEnabled(AddressOf SetControlEnabled)
            ctlSet.Invoke(d, New Object() {ctlSet, bolValue})
        Else
            ctlSet.Enabled = bolValue
        End If
    End Sub
#End Region

End Class
