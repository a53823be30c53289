' Loads the display setup form: it reads terminals, rooms, connectors and templates from SQL
' Server and fills the form's list view, combos and room grid from them. The Load handler calls
' the fill routines in a fixed sequence, and then clears bolChanged. FillDisplayListview also
' counts the main displays against frmMain.intMaxDisplays, which gates the New and Copy buttons
' and sets bolLicenseLimit. Each database routine opens its own connection from strDBConnection
' and releases it in a Finally or Using block. Errors go to the console and to frmMain.LogMessage
' and are not rethrown, so a failed query leaves its control empty or unchanged.
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid
Imports System.Drawing.Font

Partial Public Class frmDisplaySetup
    Inherits System.Windows.Forms.Form

    Private Sub frmDisplaySetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The height is fixed in code, so whatever size the designer stored is overridden on every
        ' load.
        Me.Height = 640

        ' The connector panel is shown only under an enterprise licence. FillConnectorCombo still
        ' fills cboConnectors either way.
        If frmMain.bolLicenseEnterprise Then
            Me.panConnector.Visible = True
        Else
            Me.panConnector.Visible = False
        End If

        ' This is a placeholder showing zero displays. FillDisplayListview rewrites it with the
        ' real count once its query succeeds, so the placeholder stays only if that query fails.
        labHeader.Text = " 0 of " & frmMain.intMaxDisplays.ToString & " displays configured"

        ' Editing fields start disabled and stay so until a display is chosen elsewhere on the
        ' form.
        Call EnableFields(False)

        ' FillRoomGrid builds the grid's columns through DrawRoomGrid before adding rows, so it
        ' can run before any other fill routine.
        Call FillRoomGrid()
        Call FillGroupGrid()
        Call FillTerminalTypeCombo()
        Call FillRotateCombo()
        Call FillDisplayListview()
        Call FillConnectorCombo()

        Call FillDisplayCombo()
        Call FillRoomCombo()
        Call FillTemplateCombo()

        Call FillDefaultScreenCombo()


        ' This is cleared after every fill call, so any change flag raised while the controls were
        ' being populated is discarded and the form opens as unchanged.
        bolChanged = False

    End Sub

    ''' <summary>
    ''' Rebuilds the display list from NVTerminal joined to room names and recounts the main
    ''' displays. From that count it sets the header, the New and Copy buttons and bolLicenseLimit.
    ''' Sub-displays are listed in grey and are neither counted nor given a status colour.
    ''' </summary>
    Private Sub FillDisplayListview()

        '
        ' Populates the listview control with entries from SQL database
        '

        Dim mySqlConn As New SqlConnection
        Dim mySqlCmd As SqlCommand = Nothing
        Dim mySqlRdr As SqlDataReader = Nothing

        Dim strSQL As String
        Dim lsvRow As ListViewItem
        Dim intDifference As Int32

        ' The form is cleared and the action buttons disabled before the query. If the query
        ' throws, New and Copy stay disabled, because they are re-enabled only after a complete
        ' read.
        ClearForm()
        Call EnableFields(False)
        btnNew.Enabled = False
        btnSave.Enabled = False
        btnDelete.Enabled = False
        btnCopy.Enabled = False

        Try
            mySqlConn = New SqlConnection(strDBConnection)
            mySqlConn.Open()

            strSQL = "select "
            strSQL = strSQL & "NVTerminal.ID TerminalID, NVTerminal.name TerminalName, "
            strSQL = strSQL & "Protocol, SubDisplay, IP_add, Status, LastConnected, "
            strSQL = strSQL & "NVRoom.Name RoomName "
            strSQL = strSQL & "from NVTerminal "
            strSQL = strSQL & "left outer join NVRoom "
            strSQL = strSQL & "on NVTerminal.NVRoomID = NVRoom.ID "
            ' The left outer join keeps terminals that have no room, and for them RoomName comes
            ' back as DBNull, which ToString turns into an empty string.
            strSQL = strSQL & "order by TerminalName, NVTerminal.NVParentTerminalID "

            mySqlCmd = New SqlCommand(strSQL, mySqlConn)
            mySqlRdr = mySqlCmd.ExecuteReader

            lsvDisplays.Items.Clear()

            ' intDisplayCount is a form field, so the count stays readable by other routines after
            ' this method returns.
            intDisplayCount = 0

            Do While mySqlRdr.Read

                ' Only count main displays, sub-displays take no resources
                If IsDBNull(mySqlRdr("SubDisplay")) OrElse Not CBool(mySqlRdr("SubDisplay")) Then
                    intDisplayCount = intDisplayCount + 1
                End If

                ' Calculate difference between last time of connection and now
                If Not IsDBNull(mySqlRdr("LastConnected")) Then
                    If DateDiff(DateInterval.Minute, mySqlRdr("LastConnected"), Now) < 120 Then
                        intDifference = DateDiff(DateInterval.Minute, mySqlRdr("LastConnected"), Now)
                    Else
                        intDifference = 120
                    End If
                Else
                    intDifference = 0
                End If

                If intDifference < 0 Then
                    intDifference = 0
                End If

                lsvRow = New ListViewItem

                ' The text colour marks row type: black for main displays, where SubDisplay is
                ' NULL or false, and grey for sub-displays.
                Select Case IsDBNull(mySqlRdr("SubDisplay"))
                    Case True
                        lsvRow.ForeColor = Color.FromKnownColor(KnownColor.Black)
                    Case Else
                        Select Case CBool(mySqlRdr("SubDisplay"))
                            Case False
                                lsvRow.ForeColor = Color.FromKnownColor(KnownColor.Black)
                            Case Else
                                lsvRow.ForeColor = Color.FromKnownColor(KnownColor.Gray)
                        End Select
                End Select

                ' The item's Text and SubItems(0) are the same slot. Each SubItems.Add below runs
                ' one step ahead of the index that is then written. The columns come out as ID,
                ' name, room, protocol, IP and status, with one empty subitem trailing at the end.
                lsvRow.Text = mySqlRdr("TerminalID").ToString

                lsvRow.SubItems.Add("")
                lsvRow.SubItems(0).Text = mySqlRdr("TerminalID").ToString
                lsvRow.SubItems.Add("")
                lsvRow.SubItems(1).Text = mySqlRdr("TerminalName").ToString
                lsvRow.SubItems.Add("")
                lsvRow.SubItems(2).Text = mySqlRdr("RoomName").ToString

                lsvRow.SubItems.Add("")
                ' A Protocol value matching none of the listed cases leaves the protocol column
                ' empty. A NULL Protocol makes CInt throw, which ends the load through the Catch
                ' with only the earlier rows listed.
                Select Case CInt(mySqlRdr("Protocol"))
                    Case Protocol.vmFTP
                        lsvRow.SubItems(3).Text = "FTP"
                    Case Protocol.vmSMILad
                        lsvRow.SubItems(3).Text = "SMIL"
                    Case Protocol.vmUNC
                        lsvRow.SubItems(3).Text = "UNC"
                    Case Protocol.vmMoDi
                        lsvRow.SubItems(3).Text = "MoDi"
                    Case Protocol.vmSMILrest
                        lsvRow.SubItems(3).Text = "REST"
                    Case Protocol.vmLCtag
                        lsvRow.SubItems(3).Text = "LCTag"
                    Case Protocol.vmHTML5
                        lsvRow.SubItems(3).Text = "HTML5"
                End Select

                lsvRow.SubItems.Add("")
                lsvRow.SubItems(4).Text = mySqlRdr("IP_Add").ToString

                lsvRow.SubItems.Add("")
                ' Status text and back colour are set only for main displays. Sub-display rows
                ' keep the default background and an empty status column.
                If IsDBNull(mySqlRdr("SubDisplay")) OrElse Not CBool(mySqlRdr("SubDisplay")) Then
                    Select Case CInt(mySqlRdr("Status"))
                        Case TerminalStatus.vmConnected     ' Player sent "LISTENING" command --> looks ready for action
                            lsvRow.SubItems(5).Text = "---"
                            lsvRow.BackColor = Color.FromKnownColor(KnownColor.PaleGreen)
                        Case TerminalStatus.vmDisconnected     ' No connection from player re-produced within timeout period
                            lsvRow.SubItems(5).Text = "-X-"
                            ' A disconnected row fades from white toward red as intDifference
                            ' grows. At 30 minutes the colour is (255, 225, 225), and at the 120
                            ' cap it is (255, 135, 135). The clamp above keeps each component
                            ' between 135 and 255, which FromArgb needs.
                            lsvRow.BackColor = Color.FromArgb(&HFF, &HFF, &HFF - intDifference, &HFF - intDifference)
                        Case TerminalStatus.vmUnknown     ' Hasn't reacted to DMP command yet
                            lsvRow.SubItems(5).Text = "-?-"
                            lsvRow.BackColor = Color.FromKnownColor(KnownColor.LightBlue)
                        Case Else
                            lsvRow.SubItems(5).Text = ""
                            lsvRow.BackColor = Color.FromKnownColor(KnownColor.PaleGoldenrod)
                    End Select
                End If

                lsvDisplays.Items.Add(lsvRow)

            Loop

            ' The list is enabled and focused only when it has rows. An empty table leaves it in
            ' whatever enabled state it had before.
            If lsvDisplays.Items.Count > 0 Then
                lsvDisplays.Enabled = True
                lsvDisplays.Select()
            End If

            labHeader.Text = " " & intDisplayCount.ToString & " of " & frmMain.intMaxDisplays.ToString & " displays configured"
            ' New and Copy are allowed only while there is room under the licence limit. With a
            ' maximum of 10, nine displays enable them and ten disables them.
            If intDisplayCount < frmMain.intMaxDisplays Then
                btnNew.Enabled = True
                btnCopy.Enabled = True
            Else
                btnNew.Enabled = False
                btnCopy.Enabled = False
            End If

            ' The limit flag is set only when the count exceeds the maximum, not when it equals
            ' it. With a maximum of 10, ten displays leave it False and eleven set it True.
            If intDisplayCount > frmMain.intMaxDisplays Then
                bolLicenseLimit = True
            Else
                bolLicenseLimit = False
            End If

            mySqlRdr.Close()
            mySqlCmd.Dispose()


        Catch myerror As Exception
            Console.WriteLine(myerror.ToString)
            Call frmMain.LogMessage("ERROR > " & myerror.ToString)

        Finally
            ' The IsClosed and Nothing checks let this cleanup run after the normal close above,
            ' or after an exception at any step, without closing the reader twice. Release order
            ' is reader, then command, then connection.
            If Not mySqlRdr Is Nothing AndAlso Not mySqlRdr.IsClosed Then
                mySqlRdr.Close()
            End If
            If Not mySqlCmd Is Nothing Then
                mySqlCmd.Dispose()
            End If
            If Not mySqlConn Is Nothing Then
                If Not mySqlConn.State = ConnectionState.Closed Then
                    mySqlConn.Close()
                End If
                mySqlConn.Dispose()
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Lists the connectors with a "default" entry of ID 0 at the top. The Using blocks dispose the
    ''' reader, command and connection even when a read fails.
    ''' </summary>
    Private Sub FillConnectorCombo()

        Dim strSQL As String
        Dim strConnectorName As String
        Dim intConnectorID As Integer
        Dim lstConnector As DisplayItem

        Try

            Using mySqlConn As New SqlClient.SqlConnection(strDBConnection)
                mySqlConn.Open()

                strSQL = "select "
                strSQL = strSQL & "ID, Name "
                strSQL = strSQL & "from NVConnectors "
                strSQL = strSQL & "order by Name "

                Using mySqlCmd As New SqlClient.SqlCommand(strSQL, mySqlConn)
                    Using mySqlRdr As SqlClient.SqlDataReader = mySqlCmd.ExecuteReader

                        ' Populate Terminal combo basd on SQL query
                        Me.cboConnectors.Text = ""
                        ' The combo is cleared only after the reader has opened. If the connection
                        ' or the query fails, the combo keeps its previous items, and no default
                        ' entry is added.
                        Me.cboConnectors.Items.Clear()

                        ' add default entry as first entry to list
                        lstConnector = New DisplayItem("default", 0)
                        Me.cboConnectors.Items.Add(lstConnector)

                        Do While mySqlRdr.Read

                            strConnectorName = mySqlRdr("Name").ToString
                            intConnectorID = CInt(mySqlRdr("ID"))

                            lstConnector = New DisplayItem(strConnectorName, intConnectorID)

                            Me.cboConnectors.Items.Add(lstConnector)

                        Loop

                    End Using
                End Using
            End Using

        Catch myerror As Exception
            Console.WriteLine(myerror.ToString)
            Call frmMain.LogMessage("ERROR > " & myerror.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Fills cboSelectTerminal with one TerminalDetails object per main display, sorted by name.
    ''' Each object carries the connection and resolution details of its terminal.
    ''' </summary>
    Private Sub FillDisplayCombo()

        '
        ' Populates Terminal combo with terminal entries from database
        '

        Dim mySqlConn As New SqlConnection
        Dim mySqlCmd As SqlCommand = Nothing
        Dim mySqlRdr As SqlDataReader = Nothing

        Dim intHorizontal As Integer
        Dim intVertical As Integer

        Dim strSQL As String
        Dim objTerminalDetails As TerminalDetails    ' Object for detailed terminal properties

        Try
            mySqlConn = New SqlConnection(strDBConnection)
            mySqlConn.Open()

            strSQL = "select "
            strSQL = strSQL & "ID, Name, IP_add, login, password, Res_Horizontal, Res_Vertical, rotate "
            strSQL = strSQL & "from NVTerminal "
            ' The where clause admits the same main displays as the count in FillDisplayListview:
            ' SubDisplay 0 or NULL.
            strSQL = strSQL & "where SubDisplay = 0 "
            strSQL = strSQL & "or SubDisplay is null "
            strSQL = strSQL & "order by Name "

            mySqlCmd = New SqlCommand(strSQL, mySqlConn)
            mySqlRdr = mySqlCmd.ExecuteReader


            ' Populate Terminal combo basd on SQL query
            Me.cboSelectTerminal.Text = ""
            Me.cboSelectTerminal.Items.Clear()

            Do While mySqlRdr.Read

                ' Values may be empty (NULL) 
                If Not IsDBNull(mySqlRdr("Res_Horizontal")) Then
                    intHorizontal = CInt(mySqlRdr("Res_Horizontal"))
                Else
                    intHorizontal = 0
                End If
                If Not IsDBNull(mySqlRdr("Res_Vertical")) Then
                    intVertical = CInt(mySqlRdr("Res_Vertical"))
                Else
                    intVertical = 0
                End If

                ' Add terminal to combo

                objTerminalDetails = New TerminalDetails(
                    mySqlRdr("Name").ToString,
                    CType(mySqlRdr("ID"), Integer),
                    mySqlRdr("IP_add").ToString,
                    mySqlRdr("Login").ToString,
                    mySqlRdr("Password").ToString,
                    intHorizontal,
                    intVertical,
                    CInt(mySqlRdr("rotate"))
                    )

                Me.cboSelectTerminal.Items.Add(objTerminalDetails)

            Loop

            mySqlRdr.Close()
            mySqlCmd.Dispose()

        Catch myerror As Exception
            Console.WriteLine(myerror.ToString)
            Call frmMain.LogMessage("ERROR > " & myerror.ToString)
        Finally
            If Not mySqlRdr Is Nothing AndAlso Not mySqlRdr.IsClosed Then
                mySqlRdr.Close()
            End If
            If Not mySqlCmd Is Nothing Then
                mySqlCmd.Dispose()
            End If
            If Not mySqlConn Is Nothing Then
                If Not mySqlConn.State = ConnectionState.Closed Then
                    mySqlConn.Close()
                End If
                mySqlConn.Dispose()
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Fills the rotate combo with four fixed entries and does not touch the database.
    ''' </summary>
    Private Sub FillRotateCombo()

        Dim lstItem As DisplayItem

        Try
            ' populate Rotate combo with static entries
            Me.cboRotate.Text = ""
            Me.cboRotate.Items.Clear()

            lstItem = New DisplayItem("none", 0)
            Me.cboRotate.Items.Add(lstItem)

            ' The listing goes by angle, but the stored IDs for 90° and 270° are 3 and 1. Code
            ' that matches a rotate value must therefore search by the item's ID, not by its list
            ' index.
            lstItem = New DisplayItem("90° (cw)", 3)
            Me.cboRotate.Items.Add(lstItem)

            lstItem = New DisplayItem("180°", 2)
            Me.cboRotate.Items.Add(lstItem)

            lstItem = New DisplayItem("270° (ccw)", 1)
            Me.cboRotate.Items.Add(lstItem)

        Catch myerror As Exception
            Console.WriteLine(myerror.ToString)
            Call frmMain.LogMessage("ERROR > " & myerror.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Entries are appended without clearing the combo, so running this a second time would list
    ''' every type twice. The items are plain strings with no ID, so only their position identifies
    ''' them.
    ''' </summary>
    Private Sub FillTerminalTypeCombo()

        With Me.cboTerminalType
            .Items.Add("Room (regular signage)")
            .Items.Add("Public Display")
            .Items.Add("Display Cluster")                   ' parent panel for multiple DVP 22/11/2014
            .Items.Add("External Source")                   ' parent panel for external display 29/02/2016

            .Items.Add("Group Displays")
        End With

    End Sub

    ''' <summary>
    ''' Lists every room from NVRoom in DispOrder, hidden ones included, after a "--- none ---"
    ''' entry with ID 0.
    ''' </summary>
    Private Sub FillRoomCombo()

        Dim mySqlConn As New SqlConnection
        Dim mySqlCmd As SqlCommand = Nothing
        Dim mySqlRdr As SqlDataReader = Nothing

        Dim strSQL As String
        Dim dummy As DisplayItem

        Try
            ' Populate room combo from data in SQL table
            mySqlConn = New SqlConnection(strDBConnection)
            mySqlConn.Open()

            strSQL = "select "
            strSQL = strSQL & "ID, Name "
            strSQL = strSQL & "from NVRoom "
            ' Unlike FillRoomGrid, this query has no Hide filter, so hidden rooms can still be
            ' picked here.
            strSQL = strSQL & "order by DispOrder "

            mySqlCmd = New SqlCommand(strSQL, mySqlConn)
            mySqlRdr = mySqlCmd.ExecuteReader

            Me.cboSelectRoom.Text = ""
            Me.cboSelectRoom.Items.Clear()

            ' add default entry as first entry to list
            dummy = New DisplayItem("--- none ---", 0)
            Me.cboSelectRoom.Items.Add(dummy)

            Do While mySqlRdr.Read
                dummy = New DisplayItem(mySqlRdr("Name").ToString, CType(mySqlRdr("ID"), Integer))
                Me.cboSelectRoom.Items.Add(dummy)
            Loop

            mySqlRdr.Close()
            mySqlCmd.Dispose()

        Catch myerror As Exception
            Console.WriteLine(myerror.ToString)
            Call frmMain.LogMessage("ERROR > " & myerror.ToString)
        Finally
            If Not mySqlRdr Is Nothing AndAlso Not mySqlRdr.IsClosed Then
                mySqlRdr.Close()
            End If
            If Not mySqlCmd Is Nothing Then
                mySqlCmd.Dispose()
            End If
            If Not mySqlConn Is Nothing Then
                If Not mySqlConn.State = ConnectionState.Closed Then
                    mySqlConn.Close()
                End If
                mySqlConn.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Lists the templates by name after a "--- none ---" entry with ID 0. An empty table leaves
    ''' only that entry.
    ''' </summary>
    Private Sub FillTemplateCombo()

        Dim mySqlConn As New SqlConnection
        Dim mySqlCmd As SqlCommand = Nothing
        Dim mySqlRdr As SqlDataReader = Nothing

        Dim strSQL As String        ' holds SQL query
        Dim lstItem As DisplayItem        ' a single term in the listbox

        Try
            strSQL = "Select "
            strSQL = strSQL & "ID, Name "
            strSQL = strSQL & "from NVTemplate "
            strSQL = strSQL & "order by Name "

            ' Populate template combo from database
            mySqlConn = New SqlConnection(strDBConnection)
            mySqlConn.Open()

            mySqlCmd = New SqlCommand(strSQL, mySqlConn)
            mySqlRdr = mySqlCmd.ExecuteReader

            Me.cboSelectTemplate.Text = ""
            Me.cboSelectTemplate.Items.Clear()

            ' add default entry as first entry to list
            lstItem = New DisplayItem("--- none ---", 0)
            Me.cboSelectTemplate.Items.Add(lstItem)

            Do While mySqlRdr.Read
                lstItem = New DisplayItem(mySqlRdr("Name").ToString, CType(mySqlRdr("ID"), Integer))
                Me.cboSelectTemplate.Items.Add(lstItem)
            Loop

            mySqlRdr.Close()
            mySqlCmd.Dispose()

        Catch myerror As Exception
            Console.WriteLine(myerror.ToString)
            Call frmMain.LogMessage("ERROR > " & myerror.ToString)

        Finally
            If Not mySqlRdr Is Nothing AndAlso Not mySqlRdr.IsClosed Then
                mySqlRdr.Close()
            End If
            If Not mySqlCmd Is Nothing Then
                mySqlCmd.Dispose()
            End If
            If Not mySqlConn Is Nothing Then
                If Not mySqlConn.State = ConnectionState.Closed Then
                    mySqlConn.Close()
                End If
                mySqlConn.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Fills the default screen combo from the same NVTemplate table, again after a "--- none ---"
    ''' entry with ID 0.
    ''' </summary>
    Private Sub FillDefaultScreenCombo()

        Dim mySqlConn As New SqlConnection
        Dim mySqlCmd As SqlCommand = Nothing
        Dim mySqlRdr As SqlDataReader = Nothing

        Dim strSQL As String        ' holds SQL query
        Dim lstItem As DisplayItem        ' a single term in the listbox

        Try
            strSQL = "Select "
            strSQL = strSQL & "ID, Name "
            ' There is no order by, so the entries appear in whatever order the server returns.
            strSQL = strSQL & "from NVTemplate "

            ' Populate default screen combo from database
            mySqlConn = New SqlConnection(strDBConnection)
            mySqlConn.Open()

            mySqlCmd = New SqlCommand(strSQL, mySqlConn)
            mySqlRdr = mySqlCmd.ExecuteReader

            Me.cboDefaultScreen.Text = ""
            Me.cboDefaultScreen.Items.Clear()

            ' add default entry as first entry to list
            lstItem = New DisplayItem("--- none ---", 0)
            Me.cboDefaultScreen.Items.Add(lstItem)

            Do While mySqlRdr.Read
                lstItem = New DisplayItem(mySqlRdr("Name").ToString, CType(mySqlRdr("ID"), Integer))
                Me.cboDefaultScreen.Items.Add(lstItem)
            Loop

            mySqlRdr.Close()
            mySqlCmd.Dispose()

        Catch myerror As Exception
            Console.WriteLine(myerror.ToString)
            Call frmMain.LogMessage("ERROR > " & myerror.ToString)
        Finally
            If Not mySqlRdr Is Nothing AndAlso Not mySqlRdr.IsClosed Then
                mySqlRdr.Close()
            End If
            If Not mySqlCmd Is Nothing Then
                mySqlCmd.Dispose()
            End If
            If Not mySqlConn Is Nothing Then
                If Not mySqlConn.State = ConnectionState.Closed Then
                    mySqlConn.Close()
                End If
                mySqlConn.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Resets flxRooms to seven columns with no rows. FillRoomGrid reads and writes these columns
    ''' by name, so renaming one here breaks that lookup.
    ''' </summary>
    Private Sub DrawRoomGrid()

        Dim flxStyle As CellStyle

        ' new cell style that uses the viewMAX font; as it emulates icons
        flxStyle = Me.flxRooms.Styles.Add("Marker")
        flxStyle.Font = New Font("viewMAX", 12)
        flxStyle.TextAlign = TextAlignEnum.CenterCenter

        With Me.flxRooms
            ' Setting the row count to 0 removes every row left from an earlier fill before the
            ' columns are redefined.
            .Rows.Count = 0
            .Cols.Count = 7

            .Tree.Style = TreeStyleFlags.Leaf
            .Styles.Normal.Border.Style = BorderStyleEnum.Dotted
            .SelectionMode = SelectionModeEnum.Row
            .Cols(0).Name = "ID"
            .Cols(0).AllowEditing = False
            .Cols(0).Visible = False

            .Cols(1).Name = "Check"
            .Cols(1).AllowEditing = True
            .Cols(1).Width = 20
            ' A Boolean data type makes the grid draw and edit this column as a check box.
            .Cols(1).DataType = Type.GetType("System.Boolean")
            .Cols(1).ImageAlign = ImageAlignEnum.CenterCenter


            .Cols(2).Name = "Rooms"
            .Cols(2).AllowEditing = False
            .Cols(2).Width = 100

            .Cols(3).Name = "Marker"
            .Cols(3).AllowEditing = True
            .Cols(3).Style = .Styles("Marker")
            ' The editor offers a blank, "@" and the letters A to Z. Cells in this column are
            ' shown in the Marker font set up above.
            .Cols(3).ComboList = " |@|A|B|C|D|E|F|G|H|I|J|K|L|M|N|O|P|Q|R|S|T|U|V|W|X|Y|Z"
            .Cols(3).Width = 40

            .Cols(4).Name = "Direction1"
            .Cols(4).AllowEditing = True
            .Cols(4).AllowDragging = True
            .Cols(4).TextAlign = TextAlignEnum.CenterCenter
            .Cols(4).TextAlignFixed = TextAlignEnum.CenterCenter
            .Cols(4).Width = 65

            .Cols(5).Name = "Direction2"
            .Cols(5).AllowEditing = True
            .Cols(5).AllowDragging = True
            .Cols(5).TextAlign = TextAlignEnum.CenterCenter
            .Cols(5).TextAlignFixed = TextAlignEnum.CenterCenter
            .Cols(5).Width = 65

            .Cols(6).Name = "Direction3"
            .Cols(6).AllowEditing = True
            .Cols(6).AllowDragging = True
            .Cols(6).TextAlign = TextAlignEnum.CenterCenter
            .Cols(6).TextAlignFixed = TextAlignEnum.CenterCenter
            .Cols(6).Width = 65

        End With

    End Sub

    ''' <summary>
    ''' Rebuilds flxRooms with one row per room that is not hidden, storing the room ID in the
    ''' hidden ID column and the name in Rooms. Save is disabled first and is not re-enabled in this
    ''' method.
    ''' </summary>
    Private Sub FillRoomGrid()


        Dim mySqlConn As New SqlConnection
        Dim mySqlCmd As SqlCommand = Nothing
        Dim mySqlRdr As SqlDataReader = Nothing

        Dim strSQL As String        ' holds SQL query

        btnSave.Enabled = False

        Try

            Call DrawRoomGrid()

            mySqlConn = New SqlConnection(strDBConnection)
            mySqlConn.Open()

            strSQL = "select "
            strSQL = strSQL & "ID, Name "
            strSQL = strSQL & "from NVRoom "
            strSQL = strSQL & "where Hide = 0 "
            ' The rows are read in descending order, and each one is then inserted at position 0
            ' so it lands above the last. The grid therefore ends up in ascending DispOrder, then
            ' Name. Rooms read as 3, 2, 1 end up shown as 1, 2, 3.
            strSQL = strSQL & "order by DispOrder desc, Name desc "

            mySqlCmd = New SqlCommand(strSQL, mySqlConn)
            mySqlRdr = mySqlCmd.ExecuteReader

            Do While mySqlRdr.Read

                ' Rows.Insert returns the new row, so the ID is written into it directly. The next
                ' line writes the name into row 0 of the Rooms column, which is that same row.
                Me.flxRooms.Rows.Insert(0)("ID") = mySqlRdr("ID")
                Me.flxRooms.Cols("Rooms")(0) = mySqlRdr("Name")

            Loop

            mySqlRdr.Close()
            mySqlCmd.Dispose()

        Catch myerror As Exception
            ' An exception after DrawRoomGrid leaves the grid with its columns and whatever rows
            ' were inserted before the failure.
            Console.WriteLine(myerror.ToString)
            Call frmMain.LogMessage("ERROR > " & myerror.ToString)

        Finally
            If Not mySqlRdr Is Nothing AndAlso Not mySqlRdr.IsClosed Then
                mySqlRdr.Close()
            End If
            If Not mySqlCmd Is Nothing Then
                mySqlCmd.Dispose()
            End If
            If Not mySqlConn Is Nothing Then
                If Not mySqlConn.State = ConnectionState.Closed Then
                    mySqlConn.Close()
                End If
                mySqlConn.Dispose()
            End If
        End Try


    End Sub


End Class
