' A start-up splash form that finds a SQL Server connection string in the current user's registry
' and checks on a background worker that the server can be reached. It then brings the database
' schema up to the version named in an update.sql script before opening the main form. Load fills
' the labels and input boxes, and Shown runs ExecuteStartTasks once. A one-second timer, driven by
' intStartPhase, adds waiting dots and, in phase 2, opens the main form and closes this one. If
' the connection fails, an input panel appears whose check button rebuilds the connection string
' and reruns the same start tasks.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text.RegularExpressions
Imports Microsoft.Win32

Public Class frmStart

    ''' <summary>
    ''' Makes sure Shown starts the start tasks only once.
    ''' </summary>
    Private bolstart As Boolean = True
    Private bolDBconnected As Boolean = False
    ''' <summary>
    ''' Phases read by the timer: 0 until the first tick, 1 adds waiting dots, 2 counts down to the
    ''' main form, and -1 waits for the user's input so the timer does nothing.
    ''' </summary>
    Private intStartPhase As Integer = 0
    ''' <summary>
    ''' Counts phase-2 ticks; the main form opens on the second one, about two seconds at the 1000
    ''' ms interval.
    ''' </summary>
    Private intWaitTimer As Integer = 0
    ''' <summary>
    ''' Shared by every database method; it comes from the registry in Load or from the input boxes
    ''' in btnCheckDB_Click.
    ''' </summary>
    Private strDBConnection As String = ""
    ''' <summary>
    ''' Set by ExecuteUpdates and read straight after it by ExecuteStartTasks.
    ''' </summary>
    Private bolUpdateFailed As Boolean = False

    ''' <summary>
    ''' Opening the connection runs off the UI thread, so timer ticks can keep adding dots while it
    ''' waits.
    ''' </summary>
    Private WithEvents bgwCheckDB As BackgroundWorker = New BackgroundWorker()

    Private Sub frmStart_Load( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs) _
    Handles MyBase.Load

        Try
            panInput.Visible = False
            timWaiting.Interval = 1000
            timWaiting.Start()

            'Apply resources to labels
            If My.Application.Info.Title <> "" Then
                ApplicationTitle.Text = My.Application.Info.Title
            Else
                ApplicationTitle.Text = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
            End If

            ' The label's designer text serves as the format pattern, filled with the major and
            ' minor version numbers.
            Version.Text = System.String.Format(Version.Text, My.Application.Info.Version.Major, My.Application.Info.Version.Minor)
            Copyright.Text = My.Application.Info.Copyright

            'Read database connection string
            Dim objRegKey As Microsoft.Win32.RegistryKey
            'Check registry value at first
            objRegKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\\synoBex GmbH\\viewMAX", True)
            If objRegKey Is Nothing Then
                ' A missing key is created writable here, so the later SetValue after a successful
                ' connection finds it.
                objRegKey = Registry.CurrentUser.CreateSubKey("SOFTWARE\\synoBex GmbH\\viewMAX", RegistryKeyPermissionCheck.ReadWriteSubTree)
            End If

            Dim objRegValue = objRegKey.GetValue("ConnectString") 'Check if entry exists at all
            If Not objRegValue Is Nothing Then
                'Entry exists
                strDBConnection = objRegKey.GetValue("ConnectString").ToString
            Else
                'No entry in Registry
                strDBConnection = "Server=localhost\SYNOBEX;Database=viewMAX;User ID=synoBex;Password=YOUR_PASSWORD;"
            End If
            objRegKey.Close()

            'read connection string and fill textboxes
            Dim objConnBuilder As New SqlConnectionStringBuilder(strDBConnection)
            txtServer.Text = objConnBuilder.DataSource
            txtDatabase.Text = objConnBuilder.InitialCatalog
            txtUser.Text = objConnBuilder.UserID
            txtPassword.Text = objConnBuilder.Password

        Catch ex As Exception
            ' Errors in Load are only written to the console, and the form still shows.
            Console.WriteLine(ex.ToString)
        End Try

    End Sub

    Private Sub frmStart_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        If bolstart Then
            bolstart = False
            ExecuteStartTasks()
        End If
    End Sub

    Private Sub ExecuteStartTasks()
        Try

            Dim strCurrentVersion As String
            Dim strSQLUpdate As String
            Dim strNewVersion As String
            Dim objRegKey As Microsoft.Win32.RegistryKey

            timWaiting.Enabled = True
            txtUpdate.Text = "> try to connect to database  ."
            ' Busy-waits while pumping messages with DoEvents, so repaints and timer ticks still
            ' run; the worker's completion event, which sets bolDBconnected, is also dispatched
            ' through this loop.
            bgwCheckDB.RunWorkerAsync()
            While bgwCheckDB.IsBusy
                Application.DoEvents()
            End While
            timWaiting.Enabled = False
            txtUpdate.Text += vbCrLf

            If bolDBconnected Then

                'Save db connection string in registry
                objRegKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\\synoBex GmbH\\viewMAX", True)
                ' The connection string is stored only after it has been shown to work, so values
                ' typed into the panel are used on the next start.
                objRegKey.SetValue("ConnectString", strDBConnection, RegistryValueKind.String)
                objRegKey.Close()

                txtUpdate.Text += "> database online" + vbCrLf
                txtUpdate.Text += "> checking database version  ."
                timWaiting.Enabled = True

                strCurrentVersion = GetCurrentDBVersion()
                ' The script's target version is taken from the script text itself, not from the
                ' database.
                strSQLUpdate = ReadSQLUpdate()
                strNewVersion = GetUpdateDBVersion(strSQLUpdate)

                timWaiting.Enabled = False
                txtUpdate.Text += vbCrLf
                txtUpdate.Text += "> current database version: " + strCurrentVersion + vbCrLf

                ' Versions are compared as integers with the dots removed, e.g. "2.05" becomes
                ' 205. An empty current version always runs the update. An empty update version
                ' otherwise skips the update.
                If strCurrentVersion = "" OrElse (strNewVersion <> "" AndAlso CInt(Replace(strCurrentVersion, ".", "")) < CInt(Replace(strNewVersion, ".", ""))) Then
                    'update version or no version
                    txtUpdate.Text += "> updating Database structure  ."
                    timWaiting.Enabled = True
                    ' Runs on the UI thread; the DoEvents between batches keeps the dots moving.
                    ExecuteUpdates(strSQLUpdate)
                    timWaiting.Enabled = False
                    txtUpdate.Text += vbCrLf
                    If bolUpdateFailed Then
                        txtUpdate.Text += "> database update failed" + vbCrLf
                    Else
                        txtUpdate.Text += "> database version is now: " + strNewVersion + vbCrLf
                    End If
                Else
                    'nothing changed
                    txtUpdate.Text += "> database version OK" + vbCrLf
                End If
                ' Phase 2 hands control to the timer, which opens the main form; this happens
                ' after a failed update as well.
                intStartPhase = 2
                timWaiting.Enabled = True
                txtUpdate.Text += "> starting, please wait  ."
            Else
                ' Phase -1 stops the dots and leaves the next step to the user through the input
                ' panel.
                intStartPhase = -1
                panInput.Visible = True
                panInput.Enabled = True
                txtUpdate.Text += "> no viewMAX database" + vbCrLf
            End If


        Catch ex As Exception
            Console.WriteLine(ex.ToString)
        End Try
    End Sub

    Private Sub bgwCheckDB_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles bgwCheckDB.DoWork
        ' Runs on the worker thread and touches only strDBConnection, none of the controls.
        e.Result = CheckDatabase()
    End Sub

    Private Sub bgwCheckDB_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles bgwCheckDB.RunWorkerCompleted
        ' Raised back on the UI thread, where ExecuteStartTasks reads the flag.
        bolDBconnected = CBool(e.Result)
    End Sub

    Private Sub timWaiting_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timWaiting.Tick
        Select Case intStartPhase
            ' The first tick adds no dot; it only moves to phase 1.
            Case 0
                'set to Phase 1
                intStartPhase = 1
            Case 1
                'Show waiting dots
                txtUpdate.Text += " ."
                Me.Refresh()
            Case 2
                'Show waiting dots
                txtUpdate.Text += " ."
                intWaitTimer += 1
                ' With a 1000 ms interval, ticks at about one and two seconds give counts 1 and 2,
                ' so the main form opens on the second tick.
                If intWaitTimer = 2 Then
                    'Start Main Module
                    timWaiting.Enabled = False
                    Dim frmStartMain As New frmMain()
                    frmMain.Show()
                    Me.Close()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Success means only that Open did not throw; any exception, including one from a malformed
    ''' connection string, gives False.
    ''' </summary>
    Private Function CheckDatabase() As Boolean
        Dim bolReturn As Boolean = False
        Try
            'try to connect
            Using oConnection As New SqlConnection(strDBConnection)
                oConnection.Open()
                bolReturn = True
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            bolReturn = False
        End Try
        Return bolReturn
    End Function

    ''' <summary>
    ''' Reads Version from the first row of NVConfig. A missing table, no rows or a null value all
    ''' give an empty string, which makes ExecuteStartTasks run the whole update script.
    ''' </summary>
    Private Function GetCurrentDBVersion() As String
        Dim strReturn As String = ""
        Try
            Dim SQL As String
            Using oConnection As New SqlConnection(strDBConnection)
                oConnection.Open()
                'prepare
                SQL = "select "
                SQL += "Version "
                SQL += "from NVConfig "
                'read Data
                Using oCommand As New SqlCommand(SQL, oConnection)
                    Using oRead As SqlDataReader = oCommand.ExecuteReader()
                        ' always call Read before accessing data.
                        If oRead.Read Then
                            If IsDBNull(oRead.Item("Version")) Then
                                strReturn = ""
                            Else
                                strReturn = oRead.Item("Version").ToString
                            End If
                        Else
                            strReturn = ""
                        End If
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            strReturn = ""
        End Try
        Return strReturn
    End Function

    ''' <summary>
    ''' The file name is resolved against the current directory. Encoding.Default with detection off
    ''' reads the file in the system ANSI code page. A missing file gives an empty script, whose
    ''' version is empty and which runs no batches.
    ''' </summary>
    Private Function ReadSQLUpdate() As String
        Dim strReturn As String = ""
        Try
            'Read Update SQL Statement from file
            Using sr As New StreamReader("update.sql", System.Text.Encoding.Default, False)
                ' Read the stream to a string
                strReturn = sr.ReadToEnd()
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            strReturn = ""
        End Try
        Return strReturn
    End Function

    ''' <summary>
    ''' Worked example: for text containing SET [Version] = '2.05', the marker is 17 characters
    ''' long, so Mid starts just after the opening quote and takes end minus start minus 17 = 4
    ''' characters, "2.05". CompareMethod.Text makes the marker match in any case. With no closing
    ''' quote, the end position is 0, the length goes negative, and Mid throws, which gives an empty
    ''' string.
    ''' </summary>
    Private Function GetUpdateDBVersion(ByVal strSQLUpdate As String) As String
        'Local declarations
        Dim intStartPos As Integer = 0
        Dim intEndPos As Integer = 0
        Dim strStartString As String = "SET [Version] = '"
        Dim strReturn As String = ""

        Try
            intStartPos = InStr(strSQLUpdate, strStartString, CompareMethod.Text)
            If intStartPos = 0 Then Return ""
            intEndPos = InStr(intStartPos + Len(strStartString), strSQLUpdate, "'", CompareMethod.Text)
            strReturn = Mid(strSQLUpdate, intStartPos + Len(strStartString), intEndPos - intStartPos - Len(strStartString))
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            strReturn = ""
        End Try

        Return strReturn
    End Function

    Private Sub ExecuteUpdates(ByVal strUpdateSQL As String)
        ' Reset on each run, so a failure from an earlier attempt is not reported again.
        bolUpdateFailed = False
        Try
            Using oConnection As New SqlConnection(strDBConnection)
                oConnection.Open()

                ' GO is not T-SQL, so the script is sent batch by batch. A line holding only GO,
                ' in any case, separates batches.
                Dim tsqlLines As String() = Regex.Split(strUpdateSQL, "^\s*go\s*$", RegexOptions.IgnoreCase Or RegexOptions.Multiline)
                For Each line As String In tsqlLines
                    ' Skips empty pieces, such as the one after a trailing GO.
                    If line.Trim() = "" Then Continue For
                    Try
                        Using oCommand As New SqlCommand(line, oConnection)
                            oCommand.CommandText = line
                            oCommand.ExecuteNonQuery()
                        End Using
                    Catch ex As Exception
                        ' A failing batch never stops the run; it is logged and marks the
                        ' update as failed.
                        bolUpdateFailed = True
                        Console.WriteLine(line)
                        Console.WriteLine(ex.ToString)
                    End Try
                    ' Pumps messages between batches, so timer dots still appear during a long
                    ' update.
                    Application.DoEvents()
                Next
            End Using
        Catch ex As Exception
            ' Reached when the connection cannot be opened, so no batch has run.
            bolUpdateFailed = True
            Console.WriteLine(ex.ToString)
        End Try
    End Sub

    Private Sub btnExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Application.Exit()
    End Sub

    Private Sub btnCheckDB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCheckDB.Click
        ' Phase 1 makes the timer show dots again during the retry.
        intStartPhase = 1
        ' The panel stays visible but locked; ExecuteStartTasks enables it again if this attempt
        ' fails too.
        panInput.Enabled = False
        ' Every field except the password is trimmed, so spaces in a password are kept; each value
        ' is quoted where needed so it cannot break the key=value list.
        strDBConnection = "Server=" + QuoteConnValue(txtServer.Text.Trim()) + ";Database=" + QuoteConnValue(txtDatabase.Text.Trim()) + ";User ID=" + QuoteConnValue(txtUser.Text.Trim()) + ";Password=" + QuoteConnValue(txtPassword.Text) + ";"
        ExecuteStartTasks()
    End Sub

    ''' <summary>
    ''' Plain values pass unchanged. A value with ; = " ' or with outer spaces is wrapped in double
    ''' quotes with inner ones doubled, e.g. ab"c becomes "ab""c".
    ''' </summary>
    Private Function QuoteConnValue(ByVal strValue As String) As String
        If strValue.IndexOfAny(New Char() {";"c, "="c, """"c, "'"c}) < 0 AndAlso strValue = strValue.Trim() Then
            Return strValue
        End If
        Return """" + strValue.Replace("""", """""") + """"
    End Function
End Class
