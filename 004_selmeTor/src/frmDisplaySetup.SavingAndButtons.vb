' Loads, edits, saves and deletes display terminal records on the display setup form, and copies a
' display's settings to the linked grid rows and sub displays in the database. PopulateForm reads
' one NVTerminal row into the controls, while ClearForm and EnableFields prepare the form for a
' new entry. The buttons route saving through SaveDisplay and deletion through DeleteDisplay, then
' refresh the list. The methods share form state: Mode decides insert versus update, bolChanged
' tracks unsaved edits, and fields such as intConnectorID and intTemplateID hold the IDs behind
' the combos. Each database method opens its own connection and logs exceptions to the console and
' frmMain.LogMessage instead of passing them to the caller.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid
Imports System.Runtime.CompilerServices
Imports System.Drawing.Color

Partial Public Class frmDisplaySetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the form's current settings onto every NVTerminal row whose NVParentTerminalID equals
    ''' intTerminalID, so all sub displays of one parent get the same connector, address, protocol,
    ''' resolution, rotation, template and export settings in a single UPDATE. The parameter hides
    ''' any field of the same name. When nothing matches, zero rows change and no error is raised.
    ''' </summary>
    Private Sub UpdateSubDisplays(ByVal intTerminalID As Integer, ByVal bolUseDefaultExportPath As Boolean)

        Dim SQLcmd As SqlClient.SqlCommand
        Dim SQLConn As New SqlClient.SqlConnection
        Dim strSQL As String
        Dim intRowCount As Integer
        Dim strBIPAdd As String

        SQLcmd = Nothing

        ' When PrepareStr gives the text NULL for the address, the column gets the string 'N/A'
        ' instead of a database null.
        strBIPAdd = PrepareStr(txtBIPAdd.Text)

        If strBIPAdd = "NULL" Then
            strBIPAdd = "'N/A'"
        End If

        Try
            SQLConn = New SqlClient.SqlConnection(strDBConnection)
            SQLConn.Open()

            strSQL = "update "
            strSQL = strSQL & "NVTerminal set "
            strSQL = strSQL & "NVConnectorID = " & intConnectorID & ", "
            strSQL = strSQL & "IP_add = " & strBIPAdd & ", "
            strSQL = strSQL & "VirtualID = " & PrepareStr(txtVirtualID.Text) & ", "
            ' Protocol is stored as the combo position, while Rotate below stores the ID of
            ' the selected DisplayItem. A Rotate index of -1 makes Items() throw, which ends up
            ' in the Catch block.
            strSQL = strSQL & "Protocol = " & cboProtocol.SelectedIndex & ", "
            strSQL = strSQL & "login = " & PrepareStr(txtBLogin.Text) & ", "
            strSQL = strSQL & "password = " & PrepareStr(txtBPass.Text) & ", "
            strSQL = strSQL & "Res_Horizontal = " & PrepareStr(txtResHorizontal.Text) & ", "
            strSQL = strSQL & "Res_Vertical = " & PrepareStr(txtResVertical.Text) & ", "
            strSQL = strSQL & "Rotate = " & DirectCast(cboRotate.Items(cboRotate.SelectedIndex), DisplayItem).ID & ", "
            strSQL = strSQL & "NVTemplateID = " & intTemplateID & ", "
            ' CInt(True) is -1 in Visual Basic, so the flag is written as -1 for True and 0 for
            ' False.
            strSQL = strSQL & "UseDefaultExportPath = " & CInt(bolUseDefaultExportPath) & ", "
            strSQL = strSQL & "ExportPath = " & PrepareStr(txtExportPath.Text) & " "
            strSQL = strSQL & "where NVParentTerminalID = " & intTerminalID

            SQLcmd = New SqlClient.SqlCommand(strSQL, SQLConn)
            intRowCount = SQLcmd.ExecuteNonQuery()
            SQLcmd.Dispose()

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)
        Finally
            ' Calling Dispose again on a command that is already disposed is harmless, so this
            ' block can dispose whichever command was assigned last. The connection is closed only
            ' if it is still open.
            If SQLcmd IsNot Nothing Then
                SQLcmd.Dispose()
            End If
            If SQLConn IsNot Nothing Then
                If Not SQLConn.State = ConnectionState.Closed Then SQLConn.Close()
                SQLConn.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Inserts one NVTermiRoom link row for each checked row of flxRooms, using the terminal ID
    ''' held in intTerminalID. The inserts run one by one with no transaction, so if a later row
    ''' fails, the rows already inserted stay and the rest are skipped.
    ''' </summary>
    Private Sub WriteSelectedRooms()

        Dim SQLcmd As SqlClient.SqlCommand
        Dim SQLConn As New SqlClient.SqlConnection
        Dim strSQL As String
        Dim i As Integer
        Dim intMarkerCode As Integer

        SQLcmd = Nothing

        Try
            SQLConn = New SqlClient.SqlConnection(strDBConnection)
            SQLConn.Open()

            With flxRooms
                For i = 0 To .Rows.Count - 1
                    ' Row indexes start at 0, so every grid row, including any at index 0, goes
                    ' through the Check test.
                    If CBool(.Cols("Check")(i)) Then

                        ' The marker is stored as a character code. Empty text gives 32, the space
                        ' code. Asc reads only the first character: "B" gives 66, while "5" gives
                        ' 53, which is below 64, so it also becomes 32.
                        If (.Cols("Marker")(i)).ToString = "" Then
                            intMarkerCode = 32
                        Else
                            If Asc((.Cols("Marker")(i)).ToString) < 64 Then
                                intMarkerCode = 32
                            Else
                                intMarkerCode = Asc((.Cols("Marker")(i)).ToString)
                            End If
                        End If

                        ' Each direction text longer than 20 characters is cut to its first 20.
                        ' The cut text is written back into the grid cell, so the grid then shows
                        ' the stored value. A 25-character entry keeps characters 1 to 20.
                        If .Cols("Direction1")(i).ToString.Length > 20 Then
                            .Cols("Direction1")(i) = Strings.Left(.Cols("Direction1")(i).ToString, 20)
                        End If
                        If .Cols("Direction2")(i).ToString.Length > 20 Then
                            .Cols("Direction2")(i) = Strings.Left(.Cols("Direction2")(i).ToString, 20)
                        End If
                        If .Cols("Direction3")(i).ToString.Length > 20 Then
                            .Cols("Direction3")(i) = Strings.Left(.Cols("Direction3")(i).ToString, 20)
                        End If

                        strSQL = "insert "
                        strSQL = strSQL & "NVTermiRoom ("
                        strSQL = strSQL & "NVTerminalID, NVRoomID, MarkerCode, Direction, Direction_2, Direction_3 ) "
                        strSQL = strSQL & "values("
                        strSQL = strSQL & intTerminalID & ", "
                        ' The terminal ID, room ID and marker code are numbers and are joined into
                        ' the SQL text. The three direction texts go in as parameters.
                        strSQL = strSQL & CInt(.Cols("ID")(i)) & ", "
                        strSQL = strSQL & intMarkerCode & ", "
                        strSQL = strSQL & "@Direction1, "
                        strSQL = strSQL & "@Direction2, "
                        strSQL = strSQL & "@Direction3) "

                        SQLcmd = New SqlClient.SqlCommand(strSQL, SQLConn)
                        SQLcmd.Parameters.AddWithValue("@Direction1", (.Cols("Direction1")(i)).ToString)
                        SQLcmd.Parameters.AddWithValue("@Direction2", (.Cols("Direction2")(i)).ToString)
                        SQLcmd.Parameters.AddWithValue("@Direction3", (.Cols("Direction3")(i)).ToString)
                        SQLcmd.ExecuteNonQuery()
                        ' A new command is created for each checked row. Disposing it here keeps
                        ' only the latest one for the Finally block.
                        SQLcmd.Dispose()

                    End If
                Next
            End With

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)
        Finally
            If SQLcmd IsNot Nothing Then
                SQLcmd.Dispose()
            End If
            If SQLConn IsNot Nothing Then
                If Not SQLConn.State = ConnectionState.Closed Then SQLConn.Close()
                SQLConn.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Works the same way as WriteSelectedRooms, but reads flxGroups and inserts NVTerminalGroups
    ''' rows with NVGroupID. Marker codes, the 20-character direction limit and error handling
    ''' follow the same rules.
    ''' </summary>
    Private Sub WriteSelectedGroups()

        Dim SQLcmd As SqlClient.SqlCommand
        Dim SQLConn As New SqlClient.SqlConnection
        Dim strSQL As String
        Dim i As Integer
        Dim intMarkerCode As Integer

        SQLcmd = Nothing

        Try
            SQLConn = New SqlClient.SqlConnection(strDBConnection)
            SQLConn.Open()

            With flxGroups
                For i = 0 To flxGroups.Rows.Count - 1
                    ' Writes the marker of every grid row to the console, checked or not, before
                    ' the Check test.
                    Console.WriteLine((.Cols("Marker")(i)).ToString)

                    If CBool(.Cols("Check")(i)) Then

                        If (.Cols("Marker")(i)).ToString = "" Then
                            intMarkerCode = 32
                        Else
                            If Asc((.Cols("Marker")(i)).ToString) < 64 Then
                                intMarkerCode = 32
                            Else
                                intMarkerCode = Asc((.Cols("Marker")(i)).ToString)
                            End If
                        End If


                        If .Cols("Direction1")(i).ToString.Length > 20 Then
                            .Cols("Direction1")(i) = Strings.Left(.Cols("Direction1")(i).ToString, 20)
                        End If
                        If .Cols("Direction2")(i).ToString.Length > 20 Then
                            .Cols("Direction2")(i) = Strings.Left(.Cols("Direction2")(i).ToString, 20)
                        End If
                        If .Cols("Direction3")(i).ToString.Length > 20 Then
                            .Cols("Direction3")(i) = Strings.Left(.Cols("Direction3")(i).ToString, 20)
                        End If

                        strSQL = "insert "
                        strSQL = strSQL & "NVTerminalGroups ("
                        strSQL = strSQL & "NVTerminalID, NVGroupID, MarkerCode, Direction, Direction_2, Direction_3 ) "
                        strSQL = strSQL & "values("
                        strSQL = strSQL & intTerminalID & ", "
                        strSQL = strSQL & CInt(.Cols("ID")(i)) & ", "
                        strSQL = strSQL & intMarkerCode & ", "
                        strSQL = strSQL & "@Direction1, "
                        strSQL = strSQL & "@Direction2, "
                        strSQL = strSQL & "@Direction3) "

                        SQLcmd = New SqlClient.SqlCommand(strSQL, SQLConn)
                        SQLcmd.Parameters.AddWithValue("@Direction1", (.Cols("Direction1")(i)).ToString)
                        SQLcmd.Parameters.AddWithValue("@Direction2", (.Cols("Direction2")(i)).ToString)
                        SQLcmd.Parameters.AddWithValue("@Direction3", (.Cols("Direction3")(i)).ToString)
                        SQLcmd.ExecuteNonQuery()
                        SQLcmd.Dispose()
                    End If
                Next
            End With

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)
        Finally
            If SQLcmd IsNot Nothing Then
                SQLcmd.Dispose()
            End If
            If SQLConn IsNot Nothing Then
                If Not SQLConn.State = ConnectionState.Closed Then SQLConn.Close()
                SQLConn.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Deletes the display whose ID is shown in txtBID. The rows in NVTermiRoom, NVTerminalGroups
    ''' and NVInfoTextSchedule that refer to it are removed first, then the NVTerminal row itself.
    ''' Each statement runs on its own, so if a later one fails, the earlier deletions are kept.
    ''' </summary>
    Private Sub DeleteDisplay()

        Dim SQLcmd As SqlClient.SqlCommand
        Dim SQLConn As New SqlClient.SqlConnection
        Dim strSQL As String
        Dim intRowCount As Integer

        SQLcmd = Nothing

        Try
            SQLConn = New SqlClient.SqlConnection(strDBConnection)
            SQLConn.Open()


            strSQL = "delete "
            strSQL = strSQL & "from NVTermiRoom "
            ' CInt throws when txtBID holds text such as "N/A" or "", so the Catch block logs the
            ' error and nothing is deleted.
            strSQL = strSQL & "where NVTerminalID = " & CInt(txtBID.Text)

            SQLcmd = New SqlClient.SqlCommand(strSQL, SQLConn)
            SQLcmd.ExecuteNonQuery()
            SQLcmd.Dispose()


            strSQL = "delete "
            strSQL = strSQL & "from NVTerminalGroups "
            strSQL = strSQL & "where NVTerminalID = " & CInt(txtBID.Text)

            SQLcmd = New SqlClient.SqlCommand(strSQL, SQLConn)
            SQLcmd.ExecuteNonQuery()
            SQLcmd.Dispose()


            strSQL = "delete "
            strSQL = strSQL & "from NVInfoTextSchedule "
            strSQL = strSQL & "where NVTerminalID = " & CInt(txtBID.Text)

            SQLcmd = New SqlClient.SqlCommand(strSQL, SQLConn)
            SQLcmd.ExecuteNonQuery()
            SQLcmd.Dispose()


            strSQL = "delete "
            strSQL = strSQL & "from NVTerminal "
            strSQL = strSQL & "where ID = " & CInt(txtBID.Text)

            SQLcmd = New SqlClient.SqlCommand(strSQL, SQLConn)
            intRowCount = SQLcmd.ExecuteNonQuery()
            SQLcmd.Dispose()

            ' The row count of the final delete decides the message. Zero rows means the ID was
            ' not found. The child deletes before it have already run either way.
            If intRowCount <> 1 Then
                MsgBox("Delete Failed. display ID " & txtBID.Text & " not found.", MsgBoxStyle.Critical, "Delete")
            End If

            ' The list is refreshed only when every delete finished without an exception.
            FillDisplayListview()

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)
        Finally
            If SQLcmd IsNot Nothing Then
                SQLcmd.Dispose()
            End If
            If SQLConn IsNot Nothing Then
                If Not SQLConn.State = ConnectionState.Closed Then SQLConn.Close()
                SQLConn.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Loads the terminal whose ID is in intTerminalID into the form and switches to update mode.
    ''' It then fills the room and group grids and marks the form as unchanged.
    ''' </summary>
    Private Sub PopulateForm()


        Dim strSQL As String

        Dim intMasterTerminalID As Integer

        Try

            EnableFields(True)
            Mode = "update"
            btnDelete.Enabled = True
            ' New and Copy stay available only while the display count is below the limit. For
            ' example, with intMaxDisplays at 10 and intDisplayCount at 10, both are disabled.
            If intDisplayCount < frmMain.intMaxDisplays Then
                btnNew.Enabled = True
                btnCopy.Enabled = True
            Else
                btnNew.Enabled = False
                btnCopy.Enabled = False
            End If

            ' The ID fields are reset to 0 first, so if no row is read they stay 0 instead of
            ' keeping the previous display's values.
            intParentTerminalID = 0
            intConnectorID = 0
            intRoomID = 0
            intTemplateID = 0
            intDefaultScreenID = 0

            Using SQLConn As New SqlClient.SqlConnection(strDBConnection)
                SQLConn.Open()

                strSQL = "select "
                strSQL = strSQL & "ID, Name, VirtualID, SubDisplay, NVParentTerminalID, NVConnectorID, "
                strSQL = strSQL & "Protocol, UseDefaultExportPath, ExportPath, "
                strSQL = strSQL & "IP_add, login, password, Res_Horizontal, Res_Vertical, Rotate, "
                strSQL = strSQL & "NVRoomID, NVTemplateID, NVDefaultScreenID, "
                strSQL = strSQL & "SendDef, TerminalType, "
                strSQL = strSQL & "AllowInfoText, EnableStatusLED, Description, ShowAllRooms, MoDiConfiguration, MoDiBatteryLow, HTMLReload "
                strSQL = strSQL & "from NVTerminal "
                strSQL = strSQL & "where ID = " & intTerminalID

                Using SQLcmd As New SqlClient.SqlCommand(strSQL, SQLConn)

                    Using SQLreader As SqlClient.SqlDataReader = SQLcmd.ExecuteReader

                        If SQLreader.Read Then

                            txtBID.Text = SQLreader("ID").ToString
                            txtVirtualID.Text = SQLreader("VirtualID").ToString
                            txtBIPAdd.Text = SQLreader("IP_add").ToString
                            strOldAddress = SQLreader("IP_add").ToString

                            ' Setting Checked to the opposite value first makes sure the final
                            ' assignment changes the state. This raises CheckedChanged even when
                            ' the box already held that value. A null value is treated as False.
                            If Not IsDBNull(SQLreader("UseDefaultExportPath")) Then
                                If CBool(SQLreader("UseDefaultExportPath")) Then
                                    chkExportPath.Checked = False
                                    chkExportPath.Checked = True
                                Else
                                    chkExportPath.Checked = True
                                    chkExportPath.Checked = False
                                End If
                            Else
                                chkExportPath.Checked = True
                                chkExportPath.Checked = False
                            End If

                            ' subDisplay is called with the same value as the checkbox, so the
                            ' dependent controls match the loaded flag. A null value counts as not
                            ' a sub display.
                            If Not IsDBNull(SQLreader("SubDisplay")) Then
                                If CBool(SQLreader("SubDisplay")) Then
                                    chkSubDisplay.Checked = True
                                    subDisplay(True)
                                Else
                                    chkSubDisplay.Checked = False
                                    subDisplay(False)
                                End If
                            Else
                                chkSubDisplay.Checked = False
                                subDisplay(False)
                            End If

                            txtExportPath.Text = SQLreader("ExportPath").ToString
                            txtBLogin.Text = SQLreader("login").ToString
                            txtBPass.Text = SQLreader("password").ToString

                            ' A null resolution is shown as 0, unlike ClearForm, which uses 800 by
                            ' 600 for new entries.
                            If IsDBNull(SQLreader("Res_Horizontal")) Then
                                txtResHorizontal.Text = "0"
                            Else
                                txtResHorizontal.Text = SQLreader("Res_Horizontal").ToString
                            End If

                            If IsDBNull(SQLreader("Res_Vertical")) Then
                                txtResVertical.Text = "0"
                            Else
                                txtResVertical.Text = SQLreader("Res_Vertical").ToString
                            End If

                            txtBText.Text = SQLreader("Description").ToString
                            txtBName.Text = SQLreader("name").ToString

                            ' A null Rotate selects the first item. Otherwise FindItemByID matches
                            ' the stored DisplayItem ID and clears the selection if nothing
                            ' matches.
                            If IsDBNull(SQLreader("Rotate")) Then
                                cboRotate.SelectedIndex = 0
                            Else
                                FindItemByID(cboRotate, CInt(SQLreader("Rotate")))
                            End If

                            If CInt(SQLreader("SendDef")) = 1 Then
                                chkDefaultScreen.Checked = True
                            Else
                                chkDefaultScreen.Checked = False
                            End If

                            If CBool(SQLreader("AllowInfoText")) Then
                                chkInfoText.Checked = True
                            Else
                                chkInfoText.Checked = False
                            End If

                            If CBool(SQLreader("EnableStatusLED")) Then
                                chkEnableStatusLED.Checked = True
                            Else
                                chkEnableStatusLED.Checked = False
                            End If

                            ' A stored TerminalType is used directly as the combo index. Only a
                            ' null falls back to vmRoom.
                            If IsDBNull(SQLreader("TerminalType")) Then
                                cboTerminalType.SelectedIndex = TerminalType.vmRoom
                            Else
                                cboTerminalType.SelectedIndex = CInt(SQLreader("TerminalType"))
                            End If

                            cboSelectTerminal.SelectedIndex = -1

                            ' A parent ID of 0 or null means the terminal is its own parent, so
                            ' intParentTerminalID becomes its own ID. Otherwise it takes the
                            ' stored parent. Example: ID 12 with parent 0 gives 12, and ID 12 with
                            ' parent 5 gives 5.
                            If Not IsDBNull(SQLreader("NVParentTerminalID")) Then

                                intMasterTerminalID = CInt(SQLreader("NVParentTerminalID"))

                                If CInt(SQLreader("NVParentTerminalID")) = 0 Then
                                    intParentTerminalID = CInt(SQLreader("ID"))
                                Else
                                    intParentTerminalID = CInt(SQLreader("NVParentTerminalID"))
                                End If
                                FindTerminalByID(cboSelectTerminal, intParentTerminalID)

                            Else
                                intParentTerminalID = CInt(SQLreader("ID"))
                            End If

                            ' The first connector is selected before the search. If the stored ID
                            ' has no match, FindItemByID clears the selection. The loaded
                            ' connector ID is also kept in intOldConnectorID.
                            cboConnectors.SelectedIndex = 0
                            intConnectorID = CInt(SQLreader("NVConnectorID"))
                            intOldConnectorID = intConnectorID
                            FindItemByID(cboConnectors, intConnectorID)

                            cboSelectRoom.SelectedIndex = -1
                            intRoomID = CInt(SQLreader("NVroomID"))
                            FindItemByID(cboSelectRoom, intRoomID)

                            cboSelectTemplate.SelectedIndex = -1
                            intTemplateID = CInt(SQLreader("NVTemplateID"))
                            FindItemByID(cboSelectTemplate, intTemplateID)

                            cboDefaultScreen.SelectedIndex = -1
                            intDefaultScreenID = CInt(SQLreader("NVDefaultScreenID"))
                            FindItemByID(cboDefaultScreen, intDefaultScreenID)


                            If CInt(SQLreader("SendDef")) = 1 Then
                                chkDefaultScreen.Checked = True
                            End If

                            If Not IsDBNull(SQLreader("ShowAllRooms")) Then
                                If CBool(SQLreader("ShowAllRooms")) Then
                                    chkShowAllRooms.Checked = True
                                Else
                                    chkShowAllRooms.Checked = False
                                End If
                            Else
                                chkShowAllRooms.Checked = False
                            End If

                            ' FTP is the default protocol and is replaced only when the column
                            ' holds a value. The stored number is used directly as the combo
                            ' index.
                            cboProtocol.SelectedIndex = Protocol.vmFTP
                            If Not IsDBNull(SQLreader("Protocol")) Then
                                cboProtocol.SelectedIndex = CInt(SQLreader("Protocol"))
                            End If

                            ' A MoDi configuration is read only for MoDi terminals. Every other
                            ' protocol, and a null configuration, gives vmUnconfigured. The status
                            ' box shows the resulting value as text.
                            If CInt(SQLreader("Protocol")) = Protocol.vmMoDi Then

                                If Not IsDBNull(SQLreader("MoDiConfiguration")) Then
                                    intMoDiConfiguration = CInt(SQLreader("MoDiConfiguration"))
                                Else
                                    intMoDiConfiguration = MoDiConfig.vmUnconfigured
                                End If
                                txtMoDiConfigurationStatus.Text = intMoDiConfiguration.ToString
                            Else
                                intMoDiConfiguration = MoDiConfig.vmUnconfigured
                                txtMoDiConfigurationStatus.Text = intMoDiConfiguration.ToString
                            End If

                            ' A null battery flag becomes -1. The battery button is shown only
                            ' when the flag is exactly 1.
                            If Not IsDBNull(SQLreader("MoDiBatteryLow")) Then
                                intMoDiBatteryLow = CInt(SQLreader("MoDiBatteryLow"))
                            Else
                                intMoDiBatteryLow = -1 ' default 
                            End If

                            If intMoDiBatteryLow = 1 Then
                                btnBatteryLow.Visible = True
                            Else
                                btnBatteryLow.Visible = False
                            End If

                            txtHTMLReload.Text = SQLreader("HTMLReload").ToString

                            CheckMoDiConfiguration()

                        End If

                        ' The grids are filled after the reader block, whether or not a row was
                        ' found.
                        PopulateRoomGrid()
                        PopulateGroupGrid()

                        SQLreader.Close()

                        SQLcmd.Dispose()

                        ' bolChanged is cleared only after every control has been set, so the
                        ' freshly loaded record counts as unsaved-free. If an exception occurs,
                        ' this line is skipped.
                        bolChanged = False

                    End Using
                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Selects the first item of the combo whose DisplayItem.ID matches. An ID of -1 leaves the
    ''' current selection unchanged, and an ID with no match clears the selection. Every item
    ''' must be a DisplayItem, or the cast throws.
    ''' </summary>
    Private Sub FindItemByID(ByVal cboCombo As ComboBox, ByVal intID As Integer)

        If intID = -1 Then
            Exit Sub
        End If

        Dim bolFound As Boolean
        Dim intCount As Integer
        Dim clsItem As New DisplayItem

        cboCombo.Refresh()

        Do While Not bolFound And intCount <= cboCombo.Items.Count - 1

            clsItem = CType(cboCombo.Items(intCount), DisplayItem)
            If clsItem.ID = intID Then
                cboCombo.SelectedIndex = intCount
                bolFound = True
            End If

            intCount = intCount + 1

        Loop

        If Not bolFound Then
            cboCombo.SelectedIndex = -1
        End If

    End Sub

    ''' <summary>
    ''' Selects the TerminalDetails item in the combo whose ID matches. An ID of 0 leaves the
    ''' selection as it is, and an ID with no match clears it. Example: items with IDs 3, 7 and 9
    ''' and a wanted ID of 7 select index 1. Every item must be a TerminalDetails, or the cast
    ''' throws.
    ''' </summary>
    Private Sub FindTerminalByID(ByVal cboCombo As ComboBox, ByVal intID As Integer)

        If intID = 0 Then
            Exit Sub
        End If

        Dim bolFound As Boolean
        Dim intCount As Integer
        Dim clsItem As New TerminalDetails

        cboCombo.Refresh()

        Do While Not bolFound And intCount <= cboCombo.Items.Count - 1

            clsItem = CType(cboCombo.Items(intCount), TerminalDetails)
            If clsItem.ID = intID Then
                cboCombo.SelectedIndex = intCount
                bolFound = True
            End If

            intCount = intCount + 1

        Loop

        If Not bolFound Then
            cboCombo.SelectedIndex = -1
        End If

    End Sub

    ''' <summary>
    ''' Resets every input to the defaults for a new display: resolution 800 by 600, HTML reload 60,
    ''' FTP protocol, the first rotation and the room terminal type. It also sets all IDs to 0,
    ''' clears every selection and both grids, and leaves the form in "Add" mode with no pending
    ''' changes.
    ''' </summary>
    Private Sub ClearForm()

        ' The remembered address and host are cleared so that no earlier display's values carry
        ' over to a new one.
        strOldAddress = ""
        strOldHost = ""

        txtBID.Text = ""
        txtBIPAdd.Text = ""
        txtBLogin.Text = ""
        txtBPass.Text = ""
        txtResHorizontal.Text = "800"
        txtResVertical.Text = "600"
        txtBText.Text = ""
        txtBName.Text = ""
        txtExportPath.Text = ""
        txtHTMLReload.Text = "60"
        chkSubDisplay.Checked = False
        chkDefaultScreen.Checked = False
        chkInfoText.Checked = False
        chkEnableStatusLED.Checked = False
        chkShowAllRooms.Checked = False

        ' Both link panels are hidden, whatever the other controls were showing.
        panDisplayRooms.Visible = False
        panDisplayGroups.Visible = False

        cboProtocol.SelectedIndex = Protocol.vmFTP
        cboRotate.SelectedIndex = 0
        cboTerminalType.SelectedIndex = TerminalType.vmRoom

        intConnectorID = 0
        intRoomID = 0
        intTemplateID = 0
        intDefaultScreenID = 0

        cboConnectors.SelectedIndex = -1
        cboSelectTerminal.SelectedIndex = -1
        cboSelectRoom.SelectedIndex = -1
        cboSelectTemplate.SelectedIndex = -1
        cboDefaultScreen.SelectedIndex = -1

        ClearRoomGrid()
        ClearGroupGrid()

        Mode = "Add"

        bolChanged = False

    End Sub

    ''' <summary>
    ''' Enables or disables the editable controls together. The terminal selector is always
    ''' disabled, and the address box is always disabled when viewMAX is "OPD".
    ''' </summary>
    Private Sub EnableFields(ByVal State As Boolean)

        cboSelectTerminal.Enabled = False
        btnCopyDeviceName.Enabled = State

        cboDefaultScreen.Enabled = State
        cboRotate.Enabled = State

        If viewMAX = "OPD" Then
            txtBIPAdd.Enabled = False
        Else
            txtBIPAdd.Enabled = State
        End If

        ' The ID box is set to "N/A" on every call, so a caller that shows a real ID must fill it
        ' afterwards, as PopulateForm does.
        txtBID.Text = "N/A"
        txtBLogin.Enabled = State
        txtBPass.Enabled = State
        txtResHorizontal.Enabled = State
        txtResVertical.Enabled = State
        txtBText.Enabled = State
        txtBName.Enabled = State
        txtHTMLReload.Enabled = State
        cboConnectors.Enabled = State
        chkExportPath.Enabled = State
        txtExportPath.Enabled = State
        chkSubDisplay.Enabled = State
        chkDefaultScreen.Enabled = State
        chkInfoText.Enabled = State
        chkEnableStatusLED.Enabled = State
        chkShowAllRooms.Enabled = State
        cboProtocol.Enabled = State

        cboTerminalType.Enabled = State


    End Sub

    ''' <summary>
    ''' Starts a new display. Unsaved edits are offered for saving first, and a False result from
    ''' SaveDataFirst cancels the new entry.
    ''' </summary>
    Private Sub btnNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNew.Click

        If bolChanged Then
            If Not SaveDataFirst() Then
                Exit Sub
            End If
        End If

        ClearForm()
        ' ClearForm runs before EnableFields, so the ID box ends up showing "N/A".
        EnableFields(True)
        btnDelete.Enabled = False
        btnSave.Enabled = True
        ' A new display starts in the vmAdd MoDi state.
        intMoDiConfiguration = MoDiConfig.vmAdd
        txtMoDiConfigurationStatus.Text = intMoDiConfiguration.ToString
        Mode = "Add"
    End Sub

    ''' <summary>
    ''' Turns the displayed record into a new one by keeping every field except the ID and name.
    ''' Save then inserts it because Mode is "Add".
    ''' </summary>
    Private Sub btnCopy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCopy.Click

        txtBID.Text = ""
        txtBName.Text = ""

        ' For a MoDi display, the copied address is replaced with "N/A" and the copy starts in the
        ' vmAdd state with its configuration panel disabled.
        If cboProtocol.SelectedIndex = Protocol.vmMoDi Then
            txtBIPAdd.Text = "N/A"
            txtBIPAdd.Enabled = True
            intMoDiConfiguration = MoDiConfig.vmAdd
            txtMoDiConfigurationStatus.Text = intMoDiConfiguration.ToString
            panMoDiConfiguration.Enabled = False
        End If

        btnDelete.Enabled = False
        btnSave.Enabled = True
        Mode = "Add"

    End Sub

    ''' <summary>
    ''' Nothing is saved unless IsValidForm passes. The list, the combo and the changed flag are
    ''' updated only after a successful save.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click

        If Not IsValidForm() Then
            Exit Sub
        End If

        ' A failed save is shown and keeps the edits.
        If Not SaveDisplay() Then Exit Sub
        FillDisplayListview()
        FillDisplayCombo()
        bolChanged = False

    End Sub

    ''' <summary>
    ''' Saves the form through AddDisplay or UpdateDisplay. The comparison is case-sensitive: any
    ''' Mode other than exactly "Add", including "update", saves as an update. A failed save is
    ''' shown and gives False.
    ''' </summary>
    Private Function SaveDisplay() As Boolean
        Try
            If Mode = "Add" Then
                AddDisplay()
            Else
                UpdateDisplay()

            End If
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Unsaved edits are offered for saving before the list is reloaded, and declining cancels the
    ''' refresh.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRefresh.Click
        If bolChanged Then
            If Not SaveDataFirst() Then
                Exit Sub
            End If
        End If
        FillDisplayListview()
    End Sub

    ''' <summary>
    ''' The form is cleared whatever the outcome of the delete, because DeleteDisplay reports its
    ''' own failures.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDelete.Click
        DeleteDisplay()
        ClearForm()
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class
