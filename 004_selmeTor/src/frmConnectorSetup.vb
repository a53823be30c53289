' Windows form for keeping the connector rows of the NVConnectors table in a SQL Server database
' and for assigning NVTerminal rows to them. Picking a row in lsvConnectors sets intConnectorID,
' and PopulateForm loads that record and its attached terminals; New clears the form into Add
' mode, and Save runs AddConnector or UpdateConnector according to Mode. Each save is then
' followed by WriteSelectedDisplays and, where needed, the default-connector checks. The fields
' intConnectorID, Mode and bolChanged are shared by all these steps, so a record must be loaded,
' or the form cleared, before saving. Each database step opens its own connection from the string
' taken from frmMain, and most catch any exception and show it in a message box instead of
' rethrowing.
Imports System.Data.OleDb
Imports System.Data.SqlClient


Public Class frmConnectorSetup
    '-----------------------------------------------------------------------------
    '   declaration of variables and objects
    '-----------------------------------------------------------------------------
    Private bolChanged As Boolean = False
    Private HasConnected As Boolean = False
    ''' <summary>
    ''' Chooses what Save does. btnSave_Click and SaveDataFirst test only for the exact string "Add"
    ''' and then run AddConnector; any other value, including the "update" set by PopulateForm, runs
    ''' UpdateConnector against intConnectorID.
    ''' </summary>
    Private Mode As String = "Update"
    Private intMainGroupID As Integer = 0
    ''' <summary>
    ''' Key of the connector shown in the form, and 0 after ClearForm. PopulateForm,
    ''' UpdateConnector, DeleteConnector, WriteSelectedDisplays and CheckDefaultConnector all put it
    ''' into their WHERE clauses. AddConnector replaces it with the new row's identity before the
    ''' display and default steps run.
    ''' </summary>
    Private intConnectorID As Integer = 0
    ''' <summary>
    ''' Copied from frmMain once, when this form is created, so a later change to
    ''' frmMain.strDBConnection is not seen by an open instance.
    ''' </summary>
    Private strDBConnection As String = frmMain.strDBConnection
    '-----------------------------------------------------------------------------
    '   form load
    '-----------------------------------------------------------------------------
    Private Sub frmConnectorSetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '=====================================================================================
        '   show main form
        '=====================================================================================
        EnableFields(False)
        ' Loads the connector list. Through ClearForm this also resets every field, sets Mode to
        ' "Add" and fills the display combo, and the following call fills the combo a second time.
        FillConnectorListview()
        FillDisplayCombo()
        ' Leaves the form with no pending change, so the first row selection or the Close button
        ' does not ask to save.
        bolChanged = False
    End Sub
    Private Sub ClearForm()
        '-----------------------------------------------------------------------------
        '   reset all field vars
        '-----------------------------------------------------------------------------
        intConnectorID = 0
        txtName.Text = ""
        chkDefault.Checked = False
        txtDescription.Text = ""
        ' Defaults for a new connector; these values go straight into the INSERT if the user
        ' changes nothing.
        nudUploadInterval.Value = 15
        nudMaxThreads.Value = 5
        nudPingInterval.Value = 5
        chkIgnoreStatus.Checked = False
        chkMonitorPort.Checked = False
        chkMonitorMe.Checked = False
        nudTimeOut.Value = 30
        nudRetries.Value = 10
        chkNotUseProxy.Checked = False
        chkExecuteNoFTPJobs.Checked = False
        chkNoFTPassiveMode.Checked = False
        'web server parameter
        panWebServer.Visible = False
        chkWebServerEnabled.Checked = False
        txtWebServerBaseDirectory.Text = "C:\inetpub\wwwroot\viewMAX\"
        txtWebServerBasePath.Text = "viewMAX"
        txtWebServerPort.Text = "8030"
        ' Rebuilds the empty display list with its two columns, so a new connector starts with no
        ' attached terminals.
        ClearDisplayListview()

        'reset selected display data
        btnAddDisplay.Enabled = False
        btnRemoveDisplay.Enabled = False

        'show select display panel
        If frmMain.bolLicenseEnterprise Then
            panDisplay.Visible = True
        Else
            panDisplay.Visible = False
        End If
        FillDisplayCombo()
        Mode = "Add"
        ' Reset last because the text assignments above raise DataChanged and set the flag.
        bolChanged = False
    End Sub
    Private Sub PopulateForm()
        '-----------------------------------------------------------------------------
        '   populate the form with the contents of the selected record
        '-----------------------------------------------------------------------------
        EnableFields(True)
        ' Any value other than "Add" routes Save to UpdateConnector.
        Mode = "update"
        btnSave.Enabled = True
        btnDelete.Enabled = True
        ' Only SqlException is caught here. A DBNull in a flag or number column, or a number
        ' outside a NumericUpDown's Minimum to Maximum range, raises another exception that leaves
        ' this method.
        Try
            Dim strSQL As String
            Using dbConn As New SqlConnection(strDBConnection)
                dbConn.Open()
                strSQL = "select "
                strSQL &= "ID, Name, IsDefault, Description, "
                strSQL &= "TimeOut, Interval, Retries, IgnoreStatus, CheckInterval, "
                strSQL &= "MonitorPort, MaxThreads, NotUseProxy, NoFTPJobs, NoFTPPassiveMode, MonitorConnector, "
                strSQL &= "WebServerEnabled, WebServerPort, WebServerBasePath, WebServerBaseDirectory "
                strSQL &= "from NVConnectors "
                ' intConnectorID comes from the list item's Text, which FillConnectorListview
                ' fills from the ID column, so it is numeric. An ID with no row leaves the fields
                ' as they were.
                strSQL &= "where ID = " & CStr(intConnectorID)

                Using cmd As New SqlCommand(strSQL, dbConn)
                    Using reader As SqlDataReader = cmd.ExecuteReader()
                        If reader.Read() Then
                            intConnectorID = CInt(reader("ID").ToString())
                            txtName.Text = reader("Name").ToString()
                            ' Setting Checked raises chkDefault_CheckedChanged, which disables the
                            ' Delete button enabled above when this row is the default.
                            chkDefault.Checked = CBool(reader("IsDefault"))
                            txtDescription.Text = reader("Description").ToString()
                            nudTimeOut.Value = CInt(reader("TimeOut"))
                            nudUploadInterval.Value = CInt(reader("Interval"))
                            nudRetries.Value = CInt(reader("Retries"))
                            chkIgnoreStatus.Checked = CBool(reader("IgnoreStatus"))
                            nudPingInterval.Value = CInt(reader("CheckInterval"))
                            chkMonitorPort.Checked = CBool(reader("MonitorPort"))
                            nudMaxThreads.Value = CInt(reader("MaxThreads"))
                            chkNotUseProxy.Checked = CBool(reader("NotUseProxy"))
                            chkExecuteNoFTPJobs.Checked = CBool(reader("NoFTPJobs"))
                            chkNoFTPassiveMode.Checked = CBool(reader("NoFTPPassiveMode"))
                            chkMonitorMe.Checked = CBool(reader("MonitorConnector"))

                            '-----------------------------------------------------------------------------
                            '   web server paremater
                            '-----------------------------------------------------------------------------
                            chkWebServerEnabled.Checked = CBool(reader("WebServerEnabled"))
                            txtWebServerBasePath.Text = reader("WebServerBasePath").ToString()
                            txtWebServerPort.Text = reader("WebServerPort").ToString()
                            txtWebServerBaseDirectory.Text = reader("WebServerBaseDirectory").ToString()

                        End If
                    End Using
                End Using
            End Using


            'fill listview with associated classes
            FillDisplayListview()

            ' Cleared after loading because the text assignments above raised DataChanged.
            bolChanged = False

        Catch exSQL As SqlException
            ' The error goes to the console as well as to the message box.
            Console.WriteLine(exSQL.ToString)
            MsgBox(exSQL.ToString, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub
    ''' <summary>
    ''' Looks up a list view row by the numeric ID in its first column and returns the text of
    ''' column intColumn. An ID of 0 gives Nothing and an ID not present gives "-". For example, for
    ''' a row whose columns are "7" and "North", intID 7 with intColumn 1 returns "North". A first
    ''' column that is not numeric makes CInt throw.
    ''' </summary>
    Private Function FindPositionByID(ByVal lsvListview As ListView, ByVal intID As Integer, _
    ByVal intColumn As Integer) As String
        '--------------------------------------------------------------------
        '   find position of given ID in listview
        '--------------------------------------------------------------------

        'first check value for zero
        If intID = 0 Then
            Return Nothing
        End If

        lsvListview.Refresh()
        For intCount As Integer = 0 To lsvListview.Items.Count - 1
            ' SubItems(0) is the item's own Text, where the fill methods put the ID.
            If intID = CInt(lsvListview.Items(intCount).SubItems(0).Text) Then
                Return lsvListview.Items(intCount).SubItems(intColumn).Text
            End If
        Next

        Return "-"
    End Function
    ''' <summary>
    ''' Selects the combo entry whose DisplayItem.ID equals intID, or sets SelectedIndex to -1 if none
    ''' matches. An intID of 0 leaves the selection untouched. Every item must be a DisplayItem or the
    ''' cast throws.
    ''' </summary>
    Private Sub FindItemByID(ByVal cboCombo As ComboBox, ByVal intID As Integer)
        '-----------------------------------------------------------------------------
        '   find position of given ID in Combobox
        '-----------------------------------------------------------------------------

        'quick check
        If intID = 0 Then
            Exit Sub
        End If

        'define vars
        Dim bolFound As Boolean
        Dim intCount As Integer
        Dim item As New DisplayItem

        'first refresh the listview
        cboCombo.Refresh()

        'iterate thru item collection of combo
        Do Until bolFound _
        Or intCount = cboCombo.Items.Count
            item = CType(cboCombo.Items(intCount), DisplayItem)
            If item.ID = intID Then
                ' Setting SelectedIndex raises the combo's SelectedIndexChanged event.
                cboCombo.SelectedIndex = intCount
                bolFound = True
            End If
            intCount = intCount + 1
        Loop

        'reset index when not found
        If Not bolFound Then
            cboCombo.SelectedIndex = -1
        End If

    End Sub
    ''' <summary>
    ''' Reloads lsvConnectors with every connector ordered by name and puts the form back into its
    ''' empty, read-only Add state. It runs on load, after each save, after a delete and on Refresh.
    ''' </summary>
    Private Sub FillConnectorListview()
        '-----------------------------------------------------------------------------
        '   empty connector listview
        '-----------------------------------------------------------------------------
        ClearForm()
        EnableFields(False)
        btnNew.Enabled = True
        btnSave.Enabled = False
        btnDelete.Enabled = False
        Try
            Dim lsiItem As ListViewItem
            Dim strSQL As String

            'combine query and connect to database
            strSQL = "select "
            strSQL += "ID, Name "
            strSQL += "from NVConnectors "
            strSQL += "order by Name "
            Using dbConn As New SqlConnection(strDBConnection)
                dbConn.Open()
                Using cmd As New SqlCommand(strSQL, dbConn)
                    Using reader As SqlDataReader = cmd.ExecuteReader()
                        lsvConnectors.Items.Clear()
                        While reader.Read()
                            'instantiate new listview item
                            lsiItem = New ListViewItem()
                            lsiItem.Text = reader.Item("ID").ToString
                            lsiItem.SubItems.Add("")
                            lsiItem.SubItems.Item(0).Text = reader.Item("ID").ToString()
                            lsiItem.SubItems.Add("")
                            lsiItem.SubItems.Item(1).Text = reader.Item("Name").ToString()


                            'add item to listview
                            lsvConnectors.Items.Add(lsiItem)

                        End While
                        'select first item
                        If lsvConnectors.Items.Count > 0 Then
                            lsvConnectors.Enabled = True
                            ' Select gives the list focus without selecting a row, so PopulateForm
                            ' runs only once the user picks one.
                            lsvConnectors.Select()
                        End If
                    End Using
                End Using
            End Using

        Catch excError As Exception
            ' A failure leaves in the list whatever rows were added before it.
            MsgBox(excError.ToString, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub
    ''' <summary>
    ''' Fills cboDisplays with DisplayItem entries, each holding a name and an ID, for every
    ''' terminal whose SubDisplay column is 0, sorted by name. These are the terminals that can be
    ''' added to a connector.
    ''' </summary>
    Private Sub FillDisplayCombo()
        '-----------------------------------------------------------------------------
        '   fill combobox with available display
        '-----------------------------------------------------------------------------
        Try
            Dim item As DisplayItem
            Dim strSQL As String
            Using dbConn As New SqlConnection(strDBConnection)
                dbConn.Open()
                strSQL = "select "
                strSQL += "ID, Name "
                strSQL += "from NVTerminal "
                strSQL += "where SubDisplay = 0 "
                strSQL += "order by Name "
                Using cmd As New SqlCommand(strSQL, dbConn)
                    Using reader As SqlDataReader = cmd.ExecuteReader()
                        cboDisplays.Items.Clear()
                        While reader.Read()
                            item = New DisplayItem(reader("Name").ToString(), CInt(reader("ID")))
                            cboDisplays.Items.Add(item)
                        End While
                    End Using
                End Using
            End Using
            ' Starting with nothing selected keeps btnAddDisplay disabled until the user picks an
            ' entry.
            cboDisplays.SelectedIndex = -1
            ' An empty combo is disabled, so no display can be added.
            If cboDisplays.Items.Count > 0 Then
                cboDisplays.Enabled = True
            Else
                cboDisplays.Enabled = False
            End If
        Catch excError As Exception
            Console.WriteLine(excError.ToString)
            MsgBox(excError.ToString, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub
    Private Sub ClearDisplayListview()
        '-----------------------------------------------------------------------------
        '   clear and reset listview
        '-----------------------------------------------------------------------------

        Try
            ' Clear removes the columns as well as the items, so both columns are added again
            ' below.
            lsvDisplays.Clear()
            Dim chrID As New System.Windows.Forms.ColumnHeader()
            Dim chrDisplayGroup As New System.Windows.Forms.ColumnHeader()

            With chrID
                .Text = "ID"
                .TextAlign = HorizontalAlignment.Left
                ' Width 0 hides the ID column, while its text stays available to
                ' WriteSelectedDisplays and to the duplicate check in
                ' cboDisplays_SelectedIndexChanged.
                .Width = 0
            End With

            With chrDisplayGroup
                .Text = "Group"
                .TextAlign = HorizontalAlignment.Left
                .Width = 128
            End With

            'add columns to listview
            lsvDisplays.Columns.Add(chrID)
            lsvDisplays.Columns.Add(chrDisplayGroup)
        Catch excError As Exception
            Console.WriteLine(excError.ToString)
            MsgBox(excError.ToString, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub
    ''' <summary>
    ''' Lists every terminal already attached to intConnectorID, with no SubDisplay filter, using
    ''' the same ID and name subitem layout as FillConnectorListview.
    ''' </summary>
    Private Sub FillDisplayListview()
        '-----------------------------------------------------------------------------
        '   fill role listview
        '-----------------------------------------------------------------------------
        Try
            ClearDisplayListview()
            Dim lsiItem As ListViewItem
            Dim strSQL As String
            Using dbConn As New SqlConnection(strDBConnection)
                dbConn.Open()
                strSQL = "select "
                strSQL += "ID, Name "
                strSQL += "from NVTerminal "
                strSQL += "where NVConnectorID = " & intConnectorID.ToString & " "

                Using cmd As New SqlCommand(strSQL, dbConn)
                    Using reader As SqlDataReader = cmd.ExecuteReader()
                        ' The list was already emptied by ClearDisplayListview, so a failed query
                        ' leaves it empty but with its columns.
                        lsvDisplays.Items.Clear()
                        While reader.Read()
                            'instantiate new listview item
                            lsiItem = New ListViewItem()
                            lsiItem.Text = reader.Item("ID").ToString()
                            lsiItem.SubItems.Add("")
                            lsiItem.SubItems.Item(0).Text = reader.Item("ID").ToString()
                            lsiItem.SubItems.Add("")
                            lsiItem.SubItems.Item(1).Text = reader.Item("Name").ToString()


                            'add item to listview
                            lsvDisplays.Items.Add(lsiItem)

                        End While
                        'select first item
                        If lsvDisplays.Items.Count > 0 Then
                            lsvDisplays.Enabled = True
                            lsvDisplays.Select()
                        End If
                    End Using
                End Using
            End Using
        Catch excError As Exception
            Console.WriteLine(excError.ToString)
            MsgBox(excError.ToString, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub
    ''' <summary>
    ''' Enabling or disabling panRight switches all the controls it contains at once.
    ''' </summary>
    Private Sub EnableFields(ByVal State As Boolean)
        '-----------------------------------------------------------------------------
        '   enable form fields
        '-----------------------------------------------------------------------------
        panRight.Enabled = State
    End Sub
    ''' <summary>
    ''' Inserts a connector built from the form fields, stores the new identity in intConnectorID,
    ''' then attaches the listed displays and makes the row default if no other row is. Text goes
    ''' through PrepareStr, check boxes are written as 1 or 0, and the three web server values are
    ''' passed as parameters.
    ''' </summary>
    Private Sub AddConnector()
        '=====================================================================================
        '   add connector to database
        '=====================================================================================
        If chkDefault.Checked Then
            ResetDefaultConnector()
        End If
        Try
            Dim strSQL As String
            Using dbConn As New SqlConnection(strDBConnection)
                dbConn.Open()
                strSQL = "insert "
                strSQL &= "NVConnectors ("
                strSQL &= "Name, "
                strSQL &= "IsDefault, "
                strSQL &= "Description, "
                strSQL &= "TimeOut, "
                strSQL &= "Interval, "
                strSQL &= "Retries, "
                strSQL &= "IgnoreStatus, "
                strSQL &= "CheckInterval, "
                strSQL &= "MonitorPort, "
                strSQL &= "MaxThreads, "
                strSQL &= "NotUseProxy, "
                strSQL &= "NoFTPJobs, "
                strSQL &= "NoFTPPassiveMode, "
                strSQL &= "LastHeartBeat, "
                strSQL &= "MonitorConnector,"
                strSQL &= "WebServerEnabled, "
                strSQL &= "WebServerBasePath, "
                strSQL &= "WebServerPort, "
                strSQL &= "WebServerBaseDirectory "
                strSQL &= ") values ("
                strSQL &= PrepareStr(txtName.Text) & ", "
                ' Convert.ToInt16 turns True into 1 and False into 0, matching the IsDefault = 1
                ' tests elsewhere.
                strSQL &= CStr(System.Convert.ToInt16(chkDefault.Checked)) & ", "
                strSQL &= PrepareStr(txtDescription.Text) & ", "
                strSQL &= nudTimeOut.Value.ToString & ", "
                strSQL &= nudUploadInterval.Value.ToString & ", "
                strSQL &= nudRetries.Value.ToString & ", "
                strSQL &= CStr(System.Convert.ToInt16(chkIgnoreStatus.Checked)) & ", "
                strSQL &= nudPingInterval.Value.ToString & ", "
                strSQL &= CStr(System.Convert.ToInt16(chkMonitorPort.Checked)) & ", "
                strSQL &= nudMaxThreads.Value.ToString & ", "
                strSQL &= CStr(System.Convert.ToInt16(chkNotUseProxy.Checked)) & ", "
                strSQL &= CStr(System.Convert.ToInt16(chkExecuteNoFTPJobs.Checked)) & ", "
                strSQL &= CStr(System.Convert.ToInt16(chkNoFTPassiveMode.Checked)) & ", "
                ' LastHeartBeat starts at the server's current time.
                strSQL &= "GetDate(), "
                strSQL &= CStr(System.Convert.ToInt16(chkMonitorMe.Checked)) & ", "

                '-----------------------------------------------------------------------------
                '   web server paremater
                '-----------------------------------------------------------------------------
                strSQL &= CStr(System.Convert.ToInt16(chkWebServerEnabled.Checked)) & ", "
                strSQL &= "@WebServerBasePath, "
                strSQL &= "@WebServerPort, "
                strSQL &= "@WebServerBaseDirectory "
                strSQL &= "); "
                ' The batch returns one result set, the new row's ID selected through @@IDENTITY,
                ' and ExecuteScalar reads it.
                strSQL &= "select id FROM NVConnectors WHERE id = @@IDENTITY"

                Using cmd As New SqlCommand(strSQL, dbConn)
                    cmd.Parameters.AddWithValue("@WebServerBasePath", txtWebServerBasePath.Text)
                    cmd.Parameters.AddWithValue("@WebServerPort", txtWebServerPort.Text)
                    cmd.Parameters.AddWithValue("@WebServerBaseDirectory", txtWebServerBaseDirectory.Text)
                    ' Must be set before WriteSelectedDisplays and CheckDefaultConnector, which
                    ' both use intConnectorID. If no row came back, ExecuteScalar gives Nothing
                    ' and CInt makes it 0.
                    intConnectorID = CInt(cmd.ExecuteScalar())
                End Using

                'save selected displays
                WriteSelectedDisplays()
                ' With the box unchecked, the new row still becomes default when no row is, so the
                ' first connector ever added ends as default either way.
                If Not chkDefault.Checked Then
                    CheckDefaultConnector()
                End If
            End Using
        Catch excError As Exception
            Console.WriteLine(excError.ToString)
            ' Of the methods here, only this one also writes the error to frmMain's log.
            frmMain.LogMessage("ERROR > " & excError.ToString)
            MsgBox(excError.ToString, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub
    ''' <summary>
    ''' Writes every form field back to the row whose ID is intConnectorID and leaves LastHeartBeat
    ''' untouched, then rewrites the display assignments and the default flag. The statement's
    ''' connection is closed before those follow-up steps, which open their own.
    ''' </summary>
    Private Sub UpdateConnector()
        '=====================================================================================
        '   update connector data
        '=====================================================================================
        If chkDefault.Checked Then
            ResetDefaultConnector()
        End If
        Try
            Dim strSQL As String
            Using dbConn As New SqlConnection(strDBConnection)
                dbConn.Open()
                strSQL = "update "
                strSQL &= "NVConnectors set "
                strSQL &= "Name = " & PrepareStr(txtName.Text) & ", "
                strSQL &= "IsDefault = " & CStr(System.Convert.ToInt16(chkDefault.Checked)) & ", "
                strSQL &= "Description = " & PrepareStr(txtDescription.Text) & ", "
                strSQL &= "TimeOut = " & nudTimeOut.Value.ToString & ", "
                strSQL &= "Interval = " & nudUploadInterval.Value.ToString & ", "
                strSQL &= "Retries = " & nudRetries.Value.ToString & ", "
                strSQL &= "IgnoreStatus = " & CStr(System.Convert.ToInt16(chkIgnoreStatus.Checked)) & ", "
                strSQL &= "CheckInterval = " & nudPingInterval.Value.ToString & ", "
                strSQL &= "MonitorPort = " & CStr(System.Convert.ToInt16(chkMonitorPort.Checked)) & ", "
                strSQL &= "MaxThreads = " & nudMaxThreads.Value.ToString & ", "
                strSQL &= "NotUseProxy = " & CStr(System.Convert.ToInt16(chkNotUseProxy.Checked)) & ", "
                strSQL &= "NoFTPJobs = " & CStr(System.Convert.ToInt16(chkExecuteNoFTPJobs.Checked)) & ", "
                strSQL &= "NoFTPPassiveMode = " & CStr(System.Convert.ToInt16(chkNoFTPassiveMode.Checked)) & ", "
                strSQL &= "MonitorConnector = " & CStr(System.Convert.ToInt16(chkMonitorMe.Checked)) & ", "

                '-----------------------------------------------------------------------------
                '   web server paremater
                '-----------------------------------------------------------------------------
                strSQL &= "WebServerEnabled = " & CStr(System.Convert.ToInt16(chkWebServerEnabled.Checked)) & ", "
                strSQL &= "WebServerBasePath = @WebServerBasePath, "
                strSQL &= "WebServerPort = @WebServerPort, "
                strSQL &= "WebServerBaseDirectory = @WebServerBaseDirectory "

                ' With intConnectorID at 0, or at an ID that no longer exists, the UPDATE changes
                ' no rows, yet the display and default steps below still run for that ID.
                strSQL &= "where ID = " & CStr(intConnectorID)

                Using cmd As New SqlCommand(strSQL, dbConn)
                    cmd.Parameters.AddWithValue("@WebServerBasePath", txtWebServerBasePath.Text)
                    cmd.Parameters.AddWithValue("@WebServerPort", txtWebServerPort.Text)
                    cmd.Parameters.AddWithValue("@WebServerBaseDirectory", txtWebServerBaseDirectory.Text)
                    cmd.ExecuteNonQuery()
                End Using
            End Using

            ' Skipped when the UPDATE throws, since control jumps to the Catch.
            WriteSelectedDisplays()
            ' Example: if the only connector is the default and the user unchecks the box and
            ' saves, the UPDATE writes IsDefault = 0; CheckDefaultConnector then finds no default
            ' and sets it back to 1.
            If Not chkDefault.Checked Then
                CheckDefaultConnector()
            End If

        Catch excError As Exception
            Console.WriteLine(excError.ToString)
            MsgBox(excError.ToString, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub
    ''' <summary>
    ''' Deletes the connector intConnectorID unless it is the default one. It first detaches its
    ''' terminals by setting their NVConnectorID to 0, then deletes the row and reloads the list.
    ''' All three statements share one connection.
    ''' </summary>
    Private Sub DeleteConnector()
        '=====================================================================================
        '   delete connector
        '=====================================================================================
        Dim bolDefaultItem As Boolean = False

        Try
            Dim strSQL As String
            Using dbConn As New SqlConnection(strDBConnection)
                dbConn.Open()

                'check if we try to delete the default connector
                strSQL = "select "
                strSQL &= "ID "
                strSQL &= "from NVConnectors "
                strSQL &= "where ID = " & CStr(intConnectorID) & " "
                strSQL &= "and IsDefault = 1 "
                Using cmd As New SqlCommand(strSQL, dbConn)
                    Using reader As SqlDataReader = cmd.ExecuteReader()
                        If reader.Read() Then
                            bolDefaultItem = True
                        End If
                    End Using
                End Using

                If bolDefaultItem = True Then
                    MsgBox("The default connector can't deleted!", MsgBoxStyle.Information, "Delete Connector")
                    ' Leaving the Using block through Exit Sub still disposes the connection, and
                    ' btnDelete_Click still runs ClearForm afterwards.
                    Exit Sub
                End If

                'delete association between displays and connector
                strSQL = "update "
                strSQL &= "NVTerminal set "
                strSQL &= "NVConnectorID = 0 "
                strSQL &= "where NVConnectorID = " & CStr(intConnectorID)
                Using cmd As New SqlCommand(strSQL, dbConn)
                    cmd.ExecuteNonQuery()
                End Using

                'delete connector
                strSQL = "delete "
                strSQL &= "from NVConnectors "
                strSQL &= "where ID = " & CStr(intConnectorID)
                Using cmd As New SqlCommand(strSQL, dbConn)
                    cmd.ExecuteNonQuery()
                End Using

                FillConnectorListview()
            End Using

        Catch excError As Exception
            Console.WriteLine(excError.ToString)
            MsgBox(excError.ToString, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub
    ''' <summary>
    ''' Sets IsDefault to 0 on every connector, making way for the row about to be saved as default.
    ''' Errors are shown but do not stop the caller's save.
    ''' </summary>
    Private Sub ResetDefaultConnector()
        Try
            Dim strSQL As String
            Using dbConn As New SqlConnection(strDBConnection)
                dbConn.Open()
                strSQL = "update "
                strSQL &= "NVConnectors set "
                strSQL &= "IsDefault = 0 "
                strSQL &= "where IsDefault = 1 "
                Using cmd As New SqlCommand(strSQL, dbConn)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        Catch excError As Exception
            Console.WriteLine(excError.ToString)
            MsgBox(excError.ToString, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub
    ''' <summary>
    ''' Makes the database match lsvDisplays. Every terminal attached to intConnectorID is detached,
    ''' then each listed terminal ID is attached. A display removed from the list is therefore
    ''' detached, and a listed terminal is taken from whichever connector held it before.
    ''' </summary>
    Private Sub WriteSelectedDisplays()
        '-----------------------------------------------------------------------------
        '   update selected displays
        '-----------------------------------------------------------------------------
        Try
            'first reset association in terminal table
            Dim strSQL As String
            Using dbConn As New SqlConnection(strDBConnection)
                dbConn.Open()
                strSQL = "update "
                strSQL &= "NVTerminal set "
                strSQL &= "NVConnectorID = 0 "
                strSQL &= "where NVConnectorID = " & CStr(intConnectorID) & " "
                Using cmd As New SqlCommand(strSQL, dbConn)
                    cmd.ExecuteNonQuery()
                End Using

                'now update it with really assigned terminals
                Dim intClassID As Integer
                For i As Integer = 0 To lsvDisplays.Items.Count - 1
                    ' SubItems(0) is the item's Text, which both FillDisplayListview and
                    ' btnAddRoom_Click fill with the terminal ID. A non-numeric entry makes CInt
                    ' throw, and the Catch then skips the remaining updates after the detaching
                    ' step has already run.
                    intClassID = CInt(lsvDisplays.Items(i).SubItems.Item(0).Text)
                    strSQL = "update "
                    strSQL &= "NVTerminal set "
                    strSQL &= "NVConnectorID = " & CStr(intConnectorID) & " "
                    strSQL &= "where ID = " & CStr(intClassID) & " "
                    Using cmd As New SqlCommand(strSQL, dbConn)
                        cmd.ExecuteNonQuery()
                    End Using
                Next
            End Using
        Catch excError As Exception
            Console.WriteLine(excError.ToString)
            MsgBox(excError.ToString, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub
    ''' <summary>
    ''' Makes sure at least one connector is default: if no row has IsDefault = 1, the current
    ''' intConnectorID is marked default. bolFound is True when no default row was found.
    ''' </summary>
    Private Sub CheckDefaultConnector()
        '-----------------------------------------------------------------------------
        '   check if there is at least one default connector
        '-----------------------------------------------------------------------------
        Dim bolFound As Boolean = False
        Try
            Dim strSQL As String
            Using dbConn As New SqlConnection(strDBConnection)
                dbConn.Open()
                strSQL = "select "
                strSQL &= "ID "
                strSQL &= "from NVConnectors "
                strSQL &= "where IsDefault = 1 "
                Using cmd As New SqlCommand(strSQL, dbConn)
                    Using reader As SqlDataReader = cmd.ExecuteReader()
                        ' Read returning False means the query found no default row.
                        If reader.Read() = False Then
                            bolFound = True
                        End If
                    End Using
                End Using

                If bolFound Then
                    strSQL = "update "
                    strSQL &= "NVConnectors set "
                    strSQL &= "IsDefault = 1 "
                    ' Marks the connector just saved, whose ID the caller has already set.
                    strSQL &= "where ID = " & CStr(intConnectorID) & " "
                    Using cmd As New SqlCommand(strSQL, dbConn)
                        cmd.ExecuteNonQuery()
                    End Using
                End If
            End Using

        Catch excError As Exception
            Console.WriteLine(excError.ToString)
            MsgBox(excError.ToString, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub
    '--------------------------------------------------------------------
    '   button events
    '--------------------------------------------------------------------
    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        '-----------------------------------------------------------------------------
        '   new button
        '-----------------------------------------------------------------------------
        If bolChanged = True Then
            If Not SaveDataFirst() Then
                Exit Sub
            End If
        End If
        ClearForm()

        EnableFields(True)
        ' Set after ClearForm, whose unchecking of chkDefault enables Delete through
        ' chkDefault_CheckedChanged; a new, unsaved record cannot be deleted.
        btnDelete.Enabled = False
        btnSave.Enabled = True
        Mode = "Add"
    End Sub
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        '-----------------------------------------------------------------------------
        '   save data to DB
        '-----------------------------------------------------------------------------
        If Not IsValidForm() Then
            Exit Sub
        End If

        'add or update data
        If Mode = "Add" Then
            AddConnector()
        Else
            UpdateConnector()
        End If


        ' Runs even when the save failed, since AddConnector and UpdateConnector catch their own
        ' errors. It reloads the list and clears the form back to Add mode, so the saved record is
        ' no longer shown.
        FillConnectorListview()
        bolChanged = False
    End Sub
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        '-----------------------------------------------------------------------------
        '   refresh button
        '-----------------------------------------------------------------------------
        If bolChanged = True Then
            ' Reloading the list discards the form contents, so unsaved changes are offered for
            ' saving first.
            If Not SaveDataFirst() Then
                Exit Sub
            End If
        End If
        FillConnectorListview()
    End Sub
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        '-----------------------------------------------------------------------------
        '   delete button
        '-----------------------------------------------------------------------------
        DeleteConnector()
        ClearForm()
    End Sub
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        '-----------------------------------------------------------------------------
        '   close button
        '-----------------------------------------------------------------------------
        Dim iAns As MsgBoxResult
        ' Offers to save before closing; Cancel keeps the form open and No closes without saving.
        If bolChanged Then
            iAns = MsgBox("Do you want to save the changes?", MsgBoxStyle.YesNoCancel, "viewMAX Director")
            If iAns = MsgBoxResult.Cancel Then Exit Sub
            If iAns = MsgBoxResult.Yes Then
                btnSave_Click(sender, e)
                ' bolChanged is still True only when IsValidForm rejected the input, because
                ' btnSave_Click clears it after every attempted save; the form then stays open.
                If bolChanged Then Exit Sub
            End If
        End If
        Me.Close()
    End Sub
    '-----------------------------------------------------------------------------
    '   form events
    '-----------------------------------------------------------------------------
    Private Sub lsvConnectors_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lsvConnectors.SelectedIndexChanged
        '-----------------------------------------------------------------------------
        '   change selection
        '-----------------------------------------------------------------------------
        If bolChanged = True Then
            ' The save prompt comes before the new selection is read, so a save uses the
            ' intConnectorID and Mode of the record being left.
            If Not SaveDataFirst() Then
                Exit Sub
            End If
        End If

        ' Moving to another row also raises this event for the deselection, with no item selected,
        ' and that pass loads nothing.
        If lsvConnectors.SelectedItems.Count > 0 Then
            ' The item's Text holds the connector ID set by FillConnectorListview.
            intConnectorID = CInt(lsvConnectors.SelectedItems.Item(0).Text)
            btnSave.Enabled = True
            PopulateForm()
        End If
    End Sub
    '------------------------------------------------------------------
    '   anything else
    '------------------------------------------------------------------
    Private Sub DataChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtName.TextChanged, txtDescription.TextChanged
        '-----------------------------------------------------------------------------
        '   set change flag to TRUE
        '-----------------------------------------------------------------------------
        bolChanged = True
    End Sub
    ''' <summary>
    ''' Turns a form string into an SQL literal. Blank or whitespace-only text becomes NULL;
    ''' anything else is trimmed, has each single quote doubled and is wrapped in quotes. For
    ''' example, "  O'Neil " becomes 'O''Neil'.
    ''' </summary>
    Private Function PrepareStr(ByVal strValue As String) As String
        '-----------------------------------------------------------------------------
        '   prepare data for entry into sql database
        '-----------------------------------------------------------------------------
        If strValue.Trim = "" Then
            Return "NULL"
        Else
            Return "'" & strValue.Trim.Replace("'", "''") & "'"
        End If
    End Function
    ''' <summary>
    ''' Accepts the form when the trimmed name is not empty; no other field is checked.
    ''' </summary>
    Private Function IsValidForm() As Boolean
        '-----------------------------------------------------------------------------
        '   check if form input is ok
        '-----------------------------------------------------------------------------
        If txtName.Text.Trim = "" Then
            MsgBox("Please enter a valid value for each field.", MsgBoxStyle.Exclamation, Me.Text)
            Return (False)
        End If

        Return (True)
    End Function
    ''' <summary>
    ''' Asks whether to save pending changes and returns False when the caller must stop. Yes saves
    ''' through AddConnector or UpdateConnector according to Mode, and No discards the changes; both
    ''' return True with bolChanged cleared. Cancel, or Yes with an invalid form, returns False and
    ''' leaves bolChanged set. Unlike btnSave_Click, it does not reload the connector list.
    ''' </summary>
    Private Function SaveDataFirst() As Boolean
        '-----------------------------------------------------------------------------
        '   function for saving input
        '-----------------------------------------------------------------------------
        Dim iAns As MsgBoxResult
        iAns = MsgBox("Do you want to save the changes?", MsgBoxStyle.YesNoCancel, "viewMAX Director")
        If iAns = MsgBoxResult.Cancel Then Return (False)
        If iAns = MsgBoxResult.Yes Then
            If Not IsValidForm() Then Return (False)
            If Mode = "Add" Then
                AddConnector()
            Else
                UpdateConnector()
            End If
        End If
        bolChanged = False
        Return (True)
    End Function
    ''' <summary>
    ''' Appends the display chosen in cboDisplays to lsvDisplays; the database changes only when the
    ''' connector is saved. btnAddDisplay is enabled only while the combo has a selection that is
    ''' not already listed, so SelectedIndex is valid here.
    ''' </summary>
    Private Sub btnAddRoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddDisplay.Click
        '--------------------------------------------------------------------
        ' add selected display to list
        '--------------------------------------------------------------------
        btnAddDisplay.Enabled = False
        Dim lsi As New ListViewItem
        With lsi
            lsi = New ListViewItem()
            ' Text first gets the combo index, but SubItems(0) is the same value as Text, so the
            ' assignment two lines down replaces it with the terminal ID. The item ends as ID,
            ' display name and an empty trailing subitem.
            lsi.Text = cboDisplays.SelectedIndex.ToString
            lsi.SubItems.Add("")
            lsi.SubItems.Item(0).Text = CType(cboDisplays.Items.Item(cboDisplays.SelectedIndex), DisplayItem).ID.ToString
            lsi.SubItems.Add("")
            lsi.SubItems.Item(1).Text = CType(cboDisplays.Items.Item(cboDisplays.SelectedIndex), DisplayItem).Value.ToString
        End With
        ' Neither adding nor removing displays sets bolChanged, so these edits alone raise no save
        ' prompt.
        lsvDisplays.Items.Add(lsi)
        ' Ascending sorting orders by Text, the ID as a string, so for example ID 10 comes before
        ' ID 9.
        lsvDisplays.Sorting = SortOrder.Ascending
        ' Clearing the selection disables btnAddDisplay through cboDisplays_SelectedIndexChanged.
        cboDisplays.SelectedIndex = -1

    End Sub
    Private Sub btnRemoveDisplay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveDisplay.Click
        '-----------------------------------------------------------------------------
        '   remove selected display from list
        '-----------------------------------------------------------------------------
        For Each item As ListViewItem In lsvDisplays.SelectedItems
            lsvDisplays.Items.Remove(item)
        Next

        btnRemoveDisplay.Enabled = False
    End Sub
    Private Sub lsvDisplays_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lsvDisplays.SelectedIndexChanged
        '-----------------------------------------------------------------------------
        '   enable remove button if listview has any items selected
        '-----------------------------------------------------------------------------
        If lsvDisplays.SelectedItems.Count > 0 Then
            btnRemoveDisplay.Enabled = True
        Else
            btnRemoveDisplay.Enabled = False
        End If
    End Sub
    Private Sub cboDisplays_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDisplays.SelectedIndexChanged
        '-----------------------------------------------------------------------------
        '   enabled add button
        '-----------------------------------------------------------------------------
        If cboDisplays.SelectedIndex <> -1 Then
            btnAddDisplay.Enabled = True

            'check if item is already in the listview and enable / disable the add button
            For i As Integer = 0 To lsvDisplays.Items.Count - 1
                Console.WriteLine(CStr(CType(cboDisplays.SelectedItem, DisplayItem).ID) & " : " & lsvDisplays.Items(i).Text)
                If CType(cboDisplays.SelectedItem, DisplayItem).ID = CInt(lsvDisplays.Items(i).Text) Then
                    btnAddDisplay.Enabled = False
                    Exit For
                End If
            Next
        Else
            btnAddDisplay.Enabled = False
        End If
    End Sub
    Private Sub chkDefault_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDefault.CheckedChanged
        '-----------------------------------------------------------------------------
        '   disable delete button when default connector is created
        '-----------------------------------------------------------------------------
        If chkDefault.Checked Then
            btnDelete.Enabled = False
        Else
            btnDelete.Enabled = True
        End If
    End Sub
    Private Sub chkWebServerEnabled_CheckedChanged(sender As Object, e As EventArgs) Handles chkWebServerEnabled.CheckedChanged
        ' The panel holding the web server fields follows the check box.
        If chkWebServerEnabled.Checked Then
            panWebServer.Visible = True
        Else
            panWebServer.Visible = False
        End If
    End Sub
    Private Sub btnBrowseBaseDirectory_Click(sender As Object, e As EventArgs) Handles btnBrowseBaseDirectory.Click
        Try
            ' An empty text gives the dialog an empty SelectedPath; otherwise the dialog opens at
            ' the current directory.
            If txtWebServerBaseDirectory.Text = "" Then
                Me.FolderBrowserDialog1.SelectedPath = ""
            Else
                Me.FolderBrowserDialog1.SelectedPath = txtWebServerBaseDirectory.Text
            End If
            ' Only OK changes the text; Cancel keeps the previous directory.
            If Me.FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                txtWebServerBaseDirectory.Text = FolderBrowserDialog1.SelectedPath
            End If
        Catch ex As Exception
            ' Errors from the dialog are shown by their message only.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub
End Class
