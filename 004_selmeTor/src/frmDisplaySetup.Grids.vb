' Loads and saves one display terminal's setup through this form. It fills two grids with
' selectable rooms and groups, ticks the rows linked to the terminal in `intTerminalID`, and
' writes the terminal row back. The group grid must be built and filled by `FillGroupGrid` before
' `PopulateGroupGrid` runs, because marking finds existing rows by their hidden ID column and
' never adds rows. The room grid is marked the same way and so must already hold its rows. Every
' database method opens its own connection from `strDBConnection` and releases it before
' returning. The read methods log errors and swallow them, while `AddDisplay` and `UpdateDisplay`
' log and rethrow.
Imports System.Data.SqlClient

Partial Public Class frmDisplaySetup
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Resets the editable cells of every row from index 0 up but leaves the ID column alone, so
    ''' the rows can still be matched by `PopulateRoomGrid`.
    ''' </summary>
    Private Sub ClearRoomGrid()

        Dim I As Integer
        With flxRooms
            For I = 0 To .Rows.Count - 1
                .Cols("Check")(I) = 0
                .Cols("Marker")(I) = ""
                .Cols("Direction1")(I) = ""
                .Cols("Direction2")(I) = ""
                .Cols("Direction3")(I) = ""
            Next
        End With
    End Sub

    ''' <summary>
    ''' Ticks and fills the room rows linked to `intTerminalID`. Each reader record is matched to a
    ''' grid row by a linear search, so the cost is rows times records. Rows with no link stay
    ''' cleared, and a linked room with no grid row is skipped without notice.
    ''' </summary>
    Private Sub PopulateRoomGrid()

        Dim blnFound As Boolean
        Dim cmdDB3 As SqlCommand = Nothing
        Dim msSQL2 As String
        Dim rsData3 As SqlDataReader = Nothing

        Dim cnnDB As New SqlConnection

        Dim I As Integer

        ' Clearing first stops ticks and markers from the previously shown terminal from surviving
        ' on rooms this terminal does not link.
        ClearRoomGrid()

        Try

            cnnDB = New SqlConnection(strDBConnection)
            cnnDB.Open()

            msSQL2 = "select "
            msSQL2 = msSQL2 & "NVRoom.ID RoomID, NVRoom.Name RoomName, "
            msSQL2 = msSQL2 & "NVTermiRoom.ID tID, MarkerCode, Direction, Direction_2, Direction_3 "
            msSQL2 = msSQL2 & "from NVRoom, NVTermiRoom "
            msSQL2 = msSQL2 & "where NVRoom.ID = NVTermiRoom.NVRoomID "
            msSQL2 = msSQL2 & "and NVTermiRoom.NVTerminalID = " & intTerminalID & " "
            ' The sort order does not affect the result, because each record is placed by matching
            ' its ID rather than its position.
            msSQL2 = msSQL2 & "order by NVRoom.DispOrder desc, RoomName desc"

            cmdDB3 = New SqlCommand(msSQL2, cnnDB)
            rsData3 = cmdDB3.ExecuteReader()
            Do While rsData3.Read()
                blnFound = False
                I = 0
                Do Until blnFound = True Or I > flxRooms.Rows.Count - 1
                    If CInt(flxRooms.Cols("ID")(I)) = CInt(rsData3("RoomID")) Then
                        flxRooms.Cols("Check")(I) = True
                        If Not IsDBNull(rsData3("MarkerCode")) Then
                            ' MarkerCode is stored as a character code, and ChrW turns it back
                            ' into the letter shown, so 65 becomes "A".
                            flxRooms.Cols("Marker")(I) = ChrW(rsData3("MarkerCode"))
                        End If
                        If Not IsDBNull(rsData3("Direction")) Then
                            flxRooms.Cols("Direction1")(I) = rsData3("Direction").ToString()
                        End If
                        If Not IsDBNull(rsData3("Direction_2")) Then
                            flxRooms.Cols("Direction2")(I) = rsData3("Direction_2").ToString()
                        End If
                        If Not IsDBNull(rsData3("Direction_3")) Then
                            flxRooms.Cols("Direction3")(I) = rsData3("Direction_3").ToString()
                        End If
                        blnFound = True
                    End If
                    I = I + 1
                Loop
            Loop
            ' Closing here frees the reader on the normal path. The IsClosed check in Finally then
            ' avoids a second close.
            rsData3.Close()
            cmdDB3.Dispose()

            ' The grid and Save are enabled only after the whole read succeeds. On an exception
            ' both keep whatever state they had before.
            flxRooms.Enabled = True
            btnSave.Enabled = True

        Catch ex As Exception
            ' The error is logged to the console and to the main form's log and then dropped, so
            ' the caller cannot tell that marking failed.
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString())
        Finally
            ' Cleanup runs in the order reader, command, connection, and each step is guarded
            ' because the failure may have happened before that object was created.
            If Not rsData3 Is Nothing Then
                If rsData3.IsClosed = False Then
                    rsData3.Close()
                End If
            End If
            If Not cmdDB3 Is Nothing Then cmdDB3.Dispose()
            If Not cnnDB Is Nothing Then
                If Not cnnDB.State = ConnectionState.Closed Then cnnDB.Close()
                cnnDB.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the group grid layout from nothing. Setting Rows.Count to 0 removes every row, so
    ''' data rows start at index 0, which the fill and clear loops rely on. Columns are set up by
    ''' position but used elsewhere only by name.
    ''' </summary>
    Private Sub DrawGroupGrid()
        ' --- Define Marker Style
        Dim style As C1.Win.C1FlexGrid.CellStyle = flxGroups.Styles.Add("Marker")
        With style
            ' Marker cells use this font at 12 points and are centred, so the single marker
            ' character appears as a glyph of that font.
            .Font = New Font("viewMAX", 12)
            .TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        End With

        With flxGroups
            .Rows.Count = 0
            ' The count of 7 has to match the column indexes 0 to 6 set up below.
            .Cols.Count = 7
            .Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.ButtonBar
            .Styles.Normal.Border.Style = C1.Win.C1FlexGrid.BorderStyleEnum.Dotted
            .SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
            ' ID is hidden and read-only. It holds the NVGroups key that `PopulateGroupGrid`
            ' compares against GroupID.
            .Cols(0).Name = "ID"
            .Cols(0).AllowEditing = False
            .Cols(0).Visible = False
            .Cols(1).Name = "Check"
            .Cols(1).AllowEditing = True
            .Cols(1).Width = 20
            ' A Boolean data type makes C1FlexGrid draw the cells as check boxes. That is why the
            ' populate code stores True and the clear code stores 0.
            .Cols(1).DataType = Type.GetType("System.Boolean")
            .Cols(1).ImageAlign = C1.Win.C1FlexGrid.ImageAlignEnum.CenterCenter
            .Cols(2).Name = "Groups"
            .Cols(2).AllowEditing = False
            .Cols(2).Width = 100
            .Cols(3).Name = "Marker"
            .Cols(3).AllowEditing = True
            .Cols(3).Style = flxGroups.Styles("Marker")
            ' The pipe-separated list offers a blank entry, then "@" and A to Z. These are the
            ' characters ChrW yields from stored codes, for example 64 gives "@".
            .Cols(3).ComboList = " |@|A|B|C|D|E|F|G|H|I|J|K|L|M|N|O|P|Q|R|S|T|U|V|W|X|Y|Z"
            .Cols(3).Width = 40
            .Cols(4).Name = "Direction1"
            .Cols(4).AllowEditing = True
            ' The three direction columns are editable free-text cells that can also be dragged to
            ' reorder them.
            .Cols(4).AllowDragging = True
            .Cols(4).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            .Cols(4).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            .Cols(4).Width = 65
            .Cols(5).Name = "Direction2"
            .Cols(5).AllowEditing = True
            .Cols(5).AllowDragging = True
            .Cols(5).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            .Cols(5).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            .Cols(5).Width = 65
            .Cols(6).Name = "Direction3"
            .Cols(6).AllowEditing = True
            .Cols(6).AllowDragging = True
            .Cols(6).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            .Cols(6).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            .Cols(6).Width = 65
        End With

    End Sub

    ''' <summary>
    ''' Disables Save, rebuilds the grid and loads every group whose Hide is 0. Save stays disabled
    ''' until `PopulateGroupGrid` finishes successfully.
    ''' </summary>
    Private Sub FillGroupGrid()
        Dim cmdDB As SqlCommand = Nothing
        Dim msSQL As String
        Dim rsData As SqlDataReader = Nothing

        Dim cnnDB As New SqlConnection

        btnSave.Enabled = False

        Try
            cnnDB = New SqlConnection(strDBConnection)
            cnnDB.Open()

            ' The grid is rebuilt only after the connection opens, so a failed open leaves the old
            ' rows and layout in place.
            DrawGroupGrid()

            msSQL = "select "
            msSQL = msSQL & "ID, Name "
            msSQL = msSQL & "from NVGroups "
            msSQL = msSQL & "where Hide = 0 "
            ' Each row is inserted at index 0, which reverses the descending order of the query.
            ' Records arriving with GroupOrder 3, 2, 1 end up in the grid as 1, 2, 3.
            msSQL = msSQL & "order by GroupOrder desc, Name desc "
            cmdDB = New SqlCommand(msSQL, cnnDB)
            rsData = cmdDB.ExecuteReader
            Do While rsData.Read()
                ' Rows.Insert returns the new row, whose ID cell is set here. The name is then
                ' written to the same row, now at index 0.
                flxGroups.Rows.Insert(0)("ID") = rsData("ID")
                flxGroups.Cols("Groups")(0) = rsData("Name")
            Loop
            rsData.Close()
            cmdDB.Dispose()

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString())
        Finally
            If Not rsData Is Nothing Then
                If rsData.IsClosed = False Then
                    rsData.Close()
                End If
            End If
            If Not cmdDB Is Nothing Then cmdDB.Dispose()
            If Not cnnDB Is Nothing Then
                If Not cnnDB.State = ConnectionState.Closed Then cnnDB.Close()
                cnnDB.Dispose()
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Same reset as the room grid: every row loses its tick, marker and directions but keeps its
    ''' ID.
    ''' </summary>
    Private Sub ClearGroupGrid()

        Dim I As Integer
        With flxGroups
            For I = 0 To .Rows.Count - 1
                .Cols("Check")(I) = 0
                .Cols("Marker")(I) = ""
                .Cols("Direction1")(I) = ""
                .Cols("Direction2")(I) = ""
                .Cols("Direction3")(I) = ""
            Next
        End With
    End Sub

    ''' <summary>
    ''' Ticks and fills the group rows linked to `intTerminalID`. Groups with Hide set are not in
    ''' the grid, so their link records are passed over by the search.
    ''' </summary>
    Private Sub PopulateGroupGrid()
        ClearGroupGrid()

        Dim blnFound As Boolean
        Dim cmdDB3 As SqlCommand = Nothing
        Dim msSQL2 As String
        Dim rsData3 As SqlDataReader = Nothing

        Dim cnnDB As New SqlConnection

        Dim I As Integer
        Try
            cnnDB = New SqlConnection(strDBConnection)
            cnnDB.Open()

            msSQL2 = "select "
            msSQL2 = msSQL2 & "NVGroups.ID GroupID, NVGroups.Name GroupName, "
            msSQL2 = msSQL2 & "NVTerminalGroups.ID tID, MarkerCode, Direction, Direction_2, Direction_3 "
            msSQL2 = msSQL2 & "from NVGroups, NVTerminalGroups "
            msSQL2 = msSQL2 & "where NVGroups.ID = NVTerminalGroups.NVGroupID "
            msSQL2 = msSQL2 & "and NVTerminalGroups.NVTerminalID = " & intTerminalID & " "
            msSQL2 = msSQL2 & "order by NVGroups.GroupOrder desc, GroupName desc"

            cmdDB3 = New SqlCommand(msSQL2, cnnDB)
            rsData3 = cmdDB3.ExecuteReader()
            Do While rsData3.Read()
                blnFound = False
                I = 0
                With flxGroups
                    Do Until blnFound = True Or I > .Rows.Count - 1
                        If CInt(.Cols("ID")(I)) = CInt(rsData3("GroupID")) Then
                            .Cols("Check")(I) = True
                            If Not IsDBNull(rsData3("MarkerCode")) Then
                                ' The stored code becomes the marker letter that the Marker
                                ' column's combo list offers.
                                .Cols("Marker")(I) = ChrW(rsData3("MarkerCode"))
                            End If
                            If Not IsDBNull(rsData3("Direction")) Then
                                .Cols("Direction1")(I) = rsData3("Direction").ToString()
                            End If
                            If Not IsDBNull(rsData3("Direction_2")) Then
                                .Cols("Direction2")(I) = rsData3("Direction_2").ToString()
                            End If
                            If Not IsDBNull(rsData3("Direction_3")) Then
                                .Cols("Direction3")(I) = rsData3("Direction_3").ToString()
                            End If
                            blnFound = True
                        End If
                        I = I + 1
                    Loop
                End With
            Loop
            rsData3.Close()
            cmdDB3.Dispose()

            ' Enabling the grid and Save here completes the sequence that `FillGroupGrid` started
            ' by disabling Save.
            flxGroups.Enabled = True
            btnSave.Enabled = True

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            ' The error is logged and swallowed, leaving the grid partly marked and Save disabled.
            frmMain.LogMessage("ERROR > " & ex.ToString())
        Finally
            If Not rsData3 Is Nothing Then
                If rsData3.IsClosed = False Then
                    rsData3.Close()
                End If
            End If
            If Not cmdDB3 Is Nothing Then cmdDB3.Dispose()
            If Not cnnDB Is Nothing Then
                If Not cnnDB.State = ConnectionState.Closed Then cnnDB.Close()
                cnnDB.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Inserts a new NVTerminal row from the form, then writes its rooms and groups. Any exception
    ''' is logged and passed on to the caller, and the room and group writes are then skipped.
    ''' </summary>
    Private Sub AddDisplay()

        ' Each flag below copies one check box. chkShowAllRooms feeds `blnNeedATemplate`, which is
        ' written to the ShowAllRooms column.
        Dim blnNeedATemplate As Boolean
        Dim blnShowInfoText As Boolean
        Dim blnEnableStatusLED As Boolean
        Dim blnSubDisplay As Boolean
        Dim blnUseDefaultExportPath As Boolean

        Dim intDefaultScreen As Integer
        Dim strSQL As String

        '--- Handle Sub Display ---
        If chkSubDisplay.Checked Then
            blnSubDisplay = True
        Else
            blnSubDisplay = False
        End If

        '--- Handle Export File Path
        If chkExportPath.Checked Then
            blnUseDefaultExportPath = True
        Else
            blnUseDefaultExportPath = False
        End If

        If chkInfoText.Checked Then
            blnShowInfoText = True
        Else
            blnShowInfoText = False
        End If

        If chkEnableStatusLED.Checked Then
            blnEnableStatusLED = True
        Else
            blnEnableStatusLED = False
        End If

        ' SendDef is stored as 1 or 0 from chkDefaultScreen.
        If chkDefaultScreen.Checked Then
            intDefaultScreen = 1
        Else
            intDefaultScreen = 0
        End If

        If chkShowAllRooms.Checked Then
            blnNeedATemplate = True
        Else
            blnNeedATemplate = False
        End If

        Try
            Using cnnDB As New SqlConnection(strDBConnection)
                cnnDB.Open()

                strSQL = "insert "
                strSQL += "NVTerminal("
                strSQL += "IP_add, VirtualID, SubDisplay, Protocol, NVParentTerminalID, NVConnectorID, "
                strSQL += "login, password, Res_Horizontal, Res_Vertical, "
                strSQL += "Description, name, TerminalType, Status, Rotate, "
                strSQL += "SendDef, NVRoomID, NVTemplateID, NVDefaultScreenID, "
                strSQL += "AllowInfoText, EnableStatusLED, UseDefaultExportPath, "
                strSQL += "ExportPath, ShowAllRooms, MoDiConfiguration, HTMLReload) "
                strSQL += "values("
                strSQL += PrepareStr(txtBIPAdd.Text) & ", "
                strSQL += PrepareStr(txtVirtualID.Text) & ", "
                ' CInt(True) in Visual Basic is -1, so the flag values are sent as -1 or 0. SQL
                ' Server stores any nonzero value in a bit column as 1.
                strSQL += CInt(blnSubDisplay) & ", "
                ' The combo's SelectedIndex is stored as is, so the item order defines the stored
                ' Protocol value, and no selection gives -1.
                strSQL += cboProtocol.SelectedIndex & ", "
                strSQL += intParentTerminalID & ", "
                strSQL += intConnectorID & ", "

                strSQL += PrepareStr(txtBLogin.Text) & ", "
                strSQL += PrepareStr(txtBPass.Text) & ", "
                strSQL += PrepareStr(txtResHorizontal.Text) & ", "
                strSQL += PrepareStr(txtResVertical.Text) & ", "

                strSQL += PrepareStr(txtBText.Text) & ", "
                strSQL += PrepareStr(txtBName.Text) & ", "
                strSQL += cboTerminalType.SelectedIndex & ", "
                ' Status is always inserted as 4.
                strSQL += 4 & ", "
                ' Rotate takes the ID of the selected DisplayItem. With no selection, Items(-1)
                ' throws and the insert is never run.
                strSQL += DirectCast(cboRotate.Items(cboRotate.SelectedIndex), DisplayItem).ID & ", "

                strSQL += intDefaultScreen & ", "
                strSQL += intRoomID & ", "
                strSQL += intTemplateID & ", "
                strSQL += intDefaultScreenID & ", "

                strSQL += CInt(blnShowInfoText) & ", "
                strSQL += CInt(blnEnableStatusLED) & ","
                strSQL += CInt(blnUseDefaultExportPath) & ", "
                strSQL += PrepareStr(txtExportPath.Text) & ", "
                strSQL += CInt(blnNeedATemplate) & ", "
                strSQL += intMoDiConfiguration & ", "

                ' HTMLReload is the only value sent as a command parameter. Every other value is
                ' spliced into the text.
                strSQL += "@HTMLReload); "

                ' A display that is not a sub display becomes its own parent: the new row's
                ' NVParentTerminalID is set to its own identity value.
                If Not chkSubDisplay.Checked Then
                    strSQL += "update NVTerminal set NVParentTerminalID = @@IDENTITY WHERE id = @@IDENTITY;"
                End If
                ' ExecuteScalar returns the first column of the first result set. The insert and
                ' update produce none, so the value returned is this select's new ID.
                strSQL += "select id FROM NVTerminal WHERE id = @@IDENTITY"

                Using cmd = New SqlCommand(strSQL, cnnDB)
                    cmd.Parameters.AddWithValue("@HTMLReload", txtHTMLReload.Text)
                    ' `intTerminalID` takes the new ID before the room and group writes, so those
                    ' writes link to the row just inserted.
                    intTerminalID = cmd.ExecuteScalar()
                End Using
            End Using


            ' These run after the connection has been disposed, and only if the insert did not
            ' throw.
            WriteSelectedRooms()
            WriteSelectedGroups()
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString())
            ' Rethrowing keeps the original stack trace and hands the failure to the caller after
            ' logging.
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' Updates the NVTerminal row whose ID is in txtBID, then replaces the terminal's room and
    ''' group links by deleting them all and writing the current grid selections. Exceptions are
    ''' logged and rethrown.
    ''' </summary>
    Private Sub UpdateDisplay()

        Dim blnNeedATemplate As Boolean
        Dim blnShowInfoText As Boolean
        Dim blnEnableStatusLED As Boolean
        Dim blnUseDefaultExportPath As Boolean
        Dim blnSubDisplay As Boolean
        Dim intDefaultScreen As Integer
        Dim strSQL As String
        Dim intRetVal As Integer

        Dim strIPAddress As String

        strIPAddress = PrepareStr(txtBIPAdd.Text)
        ' When PrepareStr yields the literal NULL for the IP text, 'N/A' is stored instead, so an
        ' update never writes a null IP_add.
        If strIPAddress = "NULL" Then strIPAddress = "'N/A'"

        If chkExportPath.Checked Then
            blnUseDefaultExportPath = True
        Else
            blnUseDefaultExportPath = False
        End If

        If chkInfoText.Checked Then
            blnShowInfoText = True
        Else
            blnShowInfoText = False
        End If

        If chkEnableStatusLED.Checked Then
            blnEnableStatusLED = True
        Else
            blnEnableStatusLED = False
        End If

        If chkDefaultScreen.Checked Then
            intDefaultScreen = 1
        Else
            intDefaultScreen = 0
        End If

        If chkShowAllRooms.Checked Then
            blnNeedATemplate = True
        Else
            blnNeedATemplate = False
        End If

        If chkSubDisplay.Checked Then
            blnSubDisplay = True
        Else
            blnSubDisplay = False
            ' A main display is made its own parent from txtBID, and a non-numeric ID throws here
            ' before any database work. `UpdateSubDisplays` runs before the Try, so its errors are
            ' not logged by this method.
            intParentTerminalID = CInt(txtBID.Text)

            UpdateSubDisplays(intParentTerminalID, blnUseDefaultExportPath)
        End If

        Try
            Using cnnDB As New SqlConnection(strDBConnection)
                cnnDB.Open()

                strSQL = "update "
                strSQL += "NVTerminal set "

                strSQL += "IP_add = " & strIPAddress & ", "
                strSQL += "VirtualID = " & PrepareStr(txtVirtualID.Text) & ", "
                strSQL += "SubDisplay = " & CInt(blnSubDisplay) & ", "
                strSQL += "Protocol = " & cboProtocol.SelectedIndex & ", "
                ' For a sub display, `intParentTerminalID` keeps whatever value the form already
                ' holds.
                strSQL += "NVParentTerminalID = " & intParentTerminalID & ", "
                strSQL += "NVConnectorID = " & intConnectorID & ", "
                strSQL += "login = " & PrepareStr(txtBLogin.Text) & ", "
                strSQL += "password = " & PrepareStr(txtBPass.Text) & ", "
                strSQL += "Res_Horizontal = " & PrepareStr(txtResHorizontal.Text) & ", "
                strSQL += "Res_Vertical = " & PrepareStr(txtResVertical.Text) & ", "

                strSQL += "Description = " & PrepareStr(txtBText.Text) & ", "
                strSQL += "TerminalType = " & cboTerminalType.SelectedIndex & ", "
                strSQL += "name = " & PrepareStr(txtBName.Text) & ", "
                strSQL += "Rotate = " & DirectCast(cboRotate.Items(cboRotate.SelectedIndex), DisplayItem).ID & ", "
                strSQL += "SendDef = " & intDefaultScreen & ", "

                strSQL += "AllowInfoText = " & CInt(blnShowInfoText) & ", "
                strSQL += "EnableStatusLED = " & CInt(blnEnableStatusLED) & ", "
                strSQL += "NVRoomID = " & intRoomID & ", "
                strSQL += "NVDefaultScreenID = " & intDefaultScreenID & ", "
                strSQL += "NVTemplateID = " & intTemplateID & ", "

                strSQL += "UseDefaultExportPath = " & CInt(blnUseDefaultExportPath) & ", "
                strSQL += "ExportPath = " & PrepareStr(txtExportPath.Text) & ", "
                strSQL += "ShowAllRooms = " & CInt(blnNeedATemplate) & ", "
                ' MoDiConfiguration and OldAddress are written only when the configuration is 1 or
                ' more. Otherwise those columns keep their stored values.
                If intMoDiConfiguration >= 1 Then
                    strSQL += "MoDiConfiguration = " & intMoDiConfiguration & ", "
                    If txtBIPAdd.Text <> strOldAddress Then
                        ' When the IP text has changed, the previous address is stored with each
                        ' quote doubled, so a'b becomes 'a''b'. When it is unchanged, an empty
                        ' string is stored.
                        strSQL += "OldAddress = '" & Replace(strOldAddress, "'", "''") & "', "
                    Else
                        strSQL += "OldAddress = '', "
                    End If
                End If
                ' MoDiBatteryLow is written on every update, whatever the configuration.
                strSQL += "MoDiBatteryLow = " & intMoDiBatteryLow & ", "

                strSQL += "HTMLReload = @HTMLReload "

                ' The row is chosen by txtBID, while the link deletes below use `intTerminalID`.
                strSQL += "where ID = " & CInt(txtBID.Text)
                Using cmd = New SqlCommand(strSQL, cnnDB)
                    cmd.Parameters.AddWithValue("@HTMLReload", txtHTMLReload.Text)
                    intRetVal = cmd.ExecuteNonQuery()
                End Using
                ' Any affected-row count other than 1 only shows a message. The method goes on to
                ' delete and rewrite the links anyway.
                If intRetVal <> 1 Then
                    MsgBox("Update Failed.", vbCritical, "Update")
                End If

                ' Links are replaced wholesale rather than compared, so every room and group link
                ' of the terminal is removed before the grids are written back.
                strSQL = "delete "
                strSQL += "from NVTermiRoom "
                strSQL += "where NVTerminalID = " & intTerminalID
                Using cmd = New SqlCommand(strSQL, cnnDB)
                    intRetVal = cmd.ExecuteNonQuery()
                End Using

                strSQL = "delete "
                strSQL += "from NVTerminalGroups "
                strSQL += "where NVTerminalID = " & intTerminalID
                Using cmd = New SqlCommand(strSQL, cnnDB)
                    intRetVal = cmd.ExecuteNonQuery()
                End Using

                ' These writes run while this method's connection is still open, right after the
                ' deletes, so the link tables end up holding only the current selections.
                WriteSelectedRooms()
                WriteSelectedGroups()

            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString())
            Throw
        End Try

    End Sub

End Class
