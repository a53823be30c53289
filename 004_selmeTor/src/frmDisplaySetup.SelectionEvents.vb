' Handles the selection, check and text events of the display setup form. Nearly every edit sets
' the shared bolChanged flag, and that flag decides whether switching to another display in
' lsvDisplays or closing the form first asks to save, through SaveDataFirst or the FormClosing
' handler. The combo handlers copy the chosen item's ID into form-level fields such as
' intConnectorID, intRoomID and intParentTerminalID. The protocol and terminal type combos show or
' hide panels by comparing their SelectedIndex with the private enums, so the combo item order
' must match the enum values. The MoDi buttons write intMoDiConfiguration as text into a status
' box, and that box's TextChanged handler colours it from the number.
Option Strict Off
Option Explicit On
Imports System

Imports System.Data.SqlClient

Imports vb = Microsoft.VisualBasic
Imports selmeTor.frmMain
Imports selmeTor.Terminal
Imports System.Runtime.InteropServices

Partial Public Class frmDisplaySetup

    Inherits System.Windows.Forms.Form

    Dim belvaRa As String
    'the parent terminalid

    Private Enum MoDiConfig

        'in configuration
        vmInConfiguration = -1
        'un configured
        vmUnconfigured = 0
        'configured
        vmConfigured = 1
        'add display to modevice
        vmAdd = 2
        'remove display from modevice
        vmRemove = 3
        'replace display in modevice
        vmReplace = 4
    End Enum

    ''' <summary>
    ''' cboTerminalType_SelectedIndexChanged compares SelectedIndex directly with these values, so
    ''' the combo's items must be listed in this order.
    ''' </summary>
    Private Enum TerminalType
        vmRoom = 0
        vmPublic = 1
        vmCluster = 2
        vmExternal = 3
        vmGroup = 4 'Group
    End Enum

    ''' <summary>
    ''' cboProtocol and chkExportPath compare cboProtocol.SelectedIndex with these values, so the
    ''' items must appear in this order, from 0 to 6.
    ''' </summary>
    Private Enum Protocol
        vmFTP = 0
        vmSMILad = 1
        vmUNC = 2
        vmMoDi = 3
        vmSMILrest = 4
        vmLCtag = 5
        vmHTML5 = 6
    End Enum

    Private Enum TerminalStatus
        vmDisabled = 0
        vmEnabled = 1
        vmConnected = 2
        vmDisconnected = 3
        vmFailed = 3
        vmUnknown = 4
    End Enum

    ''' <summary>
    ''' By the time this runs, the list selection has already moved to the new item. The pending
    ''' edits, which belong to the previous display, are therefore resolved before intTerminalID is
    ''' replaced.
    ''' </summary>
    Private Sub lsvDisplays_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lsvDisplays.SelectedIndexChanged

        If bolChanged Then
            ' Cancel, a failed validation or a failed save stops here, so the new item is not
            ' loaded.
            If Not SaveDataFirst() Then Exit Sub
        End If
        If lsvDisplays.SelectedItems.Count > 0 Then
            intTerminalID = lsvDisplays.SelectedItems(0).Text
            PopulateForm()

        End If


    End Sub

    Private Sub cboSelectTerminal_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSelectTerminal.SelectedIndexChanged

        'caputer display parent ip address 
        bolChanged = True
        ' Values are copied only for a sub display, which takes its address, credentials and
        ' resolution from the chosen parent. Every item must be a TerminalDetails, otherwise the
        ' CType calls throw.
        If chkSubDisplay.Checked = True AndAlso cboSelectTerminal.SelectedIndex <> -1 Then
            intParentTerminalID = (CType(cboSelectTerminal.Items(cboSelectTerminal.SelectedIndex), TerminalDetails).ID)
            txtBIPAdd.Text = (CType(cboSelectTerminal.Items(cboSelectTerminal.SelectedIndex), TerminalDetails).IP).ToString
            txtBLogin.Text = (CType(cboSelectTerminal.Items(cboSelectTerminal.SelectedIndex), TerminalDetails).Login).ToString
            txtBPass.Text = (CType(cboSelectTerminal.Items(cboSelectTerminal.SelectedIndex), TerminalDetails).Password).ToString
            txtResHorizontal.Text = (CType(cboSelectTerminal.Items(cboSelectTerminal.SelectedIndex), TerminalDetails).Horizontal).ToString
            txtResVertical.Text = (CType(cboSelectTerminal.Items(cboSelectTerminal.SelectedIndex), TerminalDetails).Vertical).ToString
        End If


    End Sub

    Private Sub cboConnectors_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboConnectors.SelectedIndexChanged

        bolChanged = True
        If cboConnectors.SelectedIndex <> -1 Then
            ' SelectedIndex is -1 when the combo is cleared. In that case the previous
            ' intConnectorID is kept instead of being reset.
            intConnectorID = CType(cboConnectors.Items(cboConnectors.SelectedIndex), DisplayItem).ID
        End If


    End Sub

    Private Sub cboSelectRoom_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSelectRoom.SelectedIndexChanged

        bolChanged = True
        If cboSelectRoom.SelectedIndex <> -1 Then
            intRoomID = CType(cboSelectRoom.Items(cboSelectRoom.SelectedIndex), DisplayItem).ID
        End If


    End Sub

    Private Sub cboSelectTemplate_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSelectTemplate.SelectedIndexChanged

        bolChanged = True
        If cboSelectTemplate.SelectedIndex <> -1 Then
            intTemplateID = CType(cboSelectTemplate.Items(cboSelectTemplate.SelectedIndex), DisplayItem).ID
        End If

    End Sub

    Private Sub cboDefaultScreen_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDefaultScreen.SelectedIndexChanged

        bolChanged = True
        If cboDefaultScreen.SelectedIndex <> -1 Then
            intDefaultScreenID = CType(cboDefaultScreen.Items(cboDefaultScreen.SelectedIndex), DisplayItem).ID
        End If

    End Sub

    ''' <summary>
    ''' Builds a SQL literal for string concatenation. For example, " it's " becomes 'it''s' and "
    ''' " becomes the bare word NULL. Passing Nothing would raise on Trim.
    ''' </summary>
    Private Function PrepareStr(ByVal strValue As String) As String

        'stripe value from start and end empty chars to store nothing in the database instead of empty spaces
        If strValue.Trim() = "" Then
            Return "NULL"

        Else
            Return "'" & strValue.Trim().Replace("'", "''") & "'"
        End If


    End Function

    ''' <summary>
    ''' Because Or does not short-circuit, every check runs. Any single failure, such as a width of
    ''' "abc" or an empty name, shows one shared message and blocks the save.
    ''' </summary>
    Private Function IsValidForm() As Boolean

        If txtBName.Text.Trim = "" Or _
           Not IsNumeric(txtResHorizontal.Text) Or _
           Not IsNumeric(txtResVertical.Text) Or _
           Not IsNumeric(txtHTMLReload.Text) Then
            MsgBox("Please enter a valid value for each field.", vbOKOnly + MsgBoxStyle.Exclamation, Me.Text)
            Return False
        End If

        Return True


    End Function

    Private Sub chkShowAllRooms_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowAllRooms.CheckedChanged
        bolChanged = True

    End Sub

    ''' <summary>
    ''' One handler covers several controls, so all of them only mark the form dirty.
    ''' </summary>
    Private Sub DataChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResVertical.TextChanged, txtResHorizontal.TextChanged, txtBName.TextChanged, cboRotate.SelectedIndexChanged, txtBText.TextChanged

        bolChanged = True

    End Sub

    Private Sub flxRooms_CellChanged(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flxRooms.CellChanged

        bolChanged = True

    End Sub
    Private Sub flxGroups_CellChanged(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flxGroups.CellChanged
        bolChanged = True

    End Sub

    Private Sub chkSubDisplay_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSubDisplay.CheckedChanged

        subDisplay(chkSubDisplay.Checked)
        bolChanged = True

    End Sub

    ''' <summary>
    ''' A checked state hands the protocol, file, connector, type, access and credential settings to
    ''' the parent terminal. Only the parent picker stays active.
    ''' </summary>
    Private Sub subDisplay(ByVal State As Boolean)

        If State Then

            cboSelectTerminal.Enabled = True

            cboProtocol.Enabled = False
            panWriteFile.Enabled = False
            panDisplay.Enabled = False
            panConnector.Enabled = False
            panDisplayType.Enabled = False
            panDisplayAccess.Enabled = False
            panCredentials.Enabled = False


        Else
            cboSelectTerminal.Enabled = False

            cboProtocol.Enabled = True
            panWriteFile.Enabled = True
            panDisplay.Enabled = True
            panConnector.Enabled = True
            panDisplayType.Enabled = True
            panDisplayAccess.Enabled = True
            panCredentials.Enabled = True


            'select current terminal in branch
            FindTerminalByID(cboSelectTerminal, intTerminalID)
            ' A display that is not a sub display records itself as its own parent.
            intParentTerminalID = intTerminalID

        End If

    End Sub

    Private Sub chkExportPath_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExportPath.CheckedChanged

        'activate textbox if not checked,otherwise deactivate
        If chkExportPath.Checked = False And (cboProtocol.SelectedIndex() = Protocol.vmUNC Or cboProtocol.SelectedIndex() = Protocol.vmHTML5) Then
            txtExportPath.Enabled = True

        Else
            txtExportPath.Enabled = False

        End If

        bolChanged = True

    End Sub

    Private Function SaveDataFirst() As Boolean

        ' Yes checks the form and saves it through SaveDisplay. No drops the edits. Either answer
        ' clears bolChanged and returns True so the caller goes on. Cancel, a form that fails the
        ' check and a failed save return False.
        Select Case MsgBox("Do you want to save the changes?", vbYesNoCancel, "belvaRa Director")

            Case MsgBoxResult.Yes

                ' Validation runs before SaveDisplay, so an invalid form never reaches the save
                ' and the caller stays on the current display.
                If Not IsValidForm() Then Return False
                'save changes
                If Not SaveDisplay() Then Return False
                bolChanged = False
                Return True

            Case MsgBoxResult.Cancel

                Return False

            Case Else

                bolChanged = False
                Return True

        End Select

    End Function
    Private Sub cboTerminalType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTerminalType.SelectedIndexChanged

        ' Every branch enables the address box. Public adds the rooms panel, Group adds the groups
        ' panel, and External swaps the defaults panel for the template panel. An index outside 0
        ' to 4 changes no panel but still marks the form dirty.
        Select Case cboTerminalType.SelectedIndex

            Case TerminalType.vmRoom

                txtBIPAdd.Enabled = True
                panDisplayRooms.Visible = False
                panDisplayGroups.Visible = False
                panDefaults.Visible = True
                panTemplate.Visible = False


            Case TerminalType.vmPublic

                txtBIPAdd.Enabled = True
                panDisplayRooms.Visible = True
                panDisplayGroups.Visible = False
                panDefaults.Visible = True
                panTemplate.Visible = False




            Case TerminalType.vmCluster

                txtBIPAdd.Enabled = True
                panDisplayRooms.Visible = False
                panDisplayGroups.Visible = False
                panDefaults.Visible = True
                panTemplate.Visible = False


            Case TerminalType.vmExternal

                txtBIPAdd.Enabled = True
                panDisplayRooms.Visible = False
                panDisplayGroups.Visible = False
                panDefaults.Visible = False
                panTemplate.Visible = True

            Case TerminalType.vmGroup

                txtBIPAdd.Enabled = True
                panDisplayRooms.Visible = False
                panDisplayGroups.Visible = True
                panDefaults.Visible = True
                panTemplate.Visible = False

        End Select
        bolChanged = True

    End Sub

    Private Sub chkSelectAllRooms_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelectAllRooms.CheckedChanged

        Dim i As Integer

        ' Writes 1 or 0 into the Check column of every row, starting at index 0, so every row is
        ' set the same way.
        For i = 0 To flxRooms.Rows.Count - 1
            If chkSelectAllRooms.Checked Then
                flxRooms.Cols("Check")(i) = 1
            Else
                flxRooms.Cols("Check")(i) = 0
            End If
        Next

    End Sub
    Private Sub cboProtocol_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboProtocol.SelectedIndexChanged

        Select Case cboProtocol.SelectedIndex

            Case Protocol.vmFTP

                panDisplayAccess.Visible = True
                panDisplayAccess.Enabled = True

                txtBID.Visible = False
                labID.Visible = False

                txtBIPAdd.Enabled = True
                panCredentials.Visible = True
                panWriteFile.Visible = False
                panMoDiConfiguration.Visible = False

                txtBIPAdd.Text = strOldHost


            Case Protocol.vmSMILad

                panDisplayAccess.Visible = True
                panDisplayAccess.Enabled = True

                txtBID.Visible = False
                labID.Visible = False

                txtBIPAdd.Enabled = True
                panCredentials.Visible = True
                panWriteFile.Visible = False
                panMoDiConfiguration.Visible = False

                txtBIPAdd.Text = strOldHost

            Case Protocol.vmUNC

                panDisplayAccess.Visible = False

                txtBID.Visible = True
                labID.Visible = True

                txtBIPAdd.Enabled = True
                panCredentials.Visible = True
                panWriteFile.Visible = True
                panMoDiConfiguration.Visible = False
                txtBIPAdd.Text = "N/A"

            ' For MoDi the configuration panel is shown but locked. Only CheckMoDiConfiguration,
            ' called after the panel is double-clicked, enables it again.
            Case Protocol.vmMoDi


                panDisplayAccess.Visible = True
                panDisplayAccess.Enabled = True
                txtBID.Visible = False
                labID.Visible = False


                panCredentials.Visible = False
                panWriteFile.Visible = False
                panMoDiConfiguration.Visible = True
                panMoDiConfiguration.Enabled = False
                txtBIPAdd.Text = strOldHost

            Case Protocol.vmSMILrest

                panDisplayAccess.Visible = True
                panDisplayAccess.Enabled = True
                txtBID.Visible = False
                labID.Visible = False

                panCredentials.Visible = True
                panWriteFile.Visible = False
                panMoDiConfiguration.Visible = False
                txtBIPAdd.Text = strOldHost

            Case Protocol.vmLCtag

                panDisplayAccess.Enabled = True
                panDisplayAccess.Visible = True
                txtBID.Visible = False
                labID.Visible = False

                panCredentials.Visible = False
                panWriteFile.Visible = False
                panMoDiConfiguration.Visible = False
                txtBIPAdd.Text = strOldHost

            Case Protocol.vmHTML5

                panDisplayAccess.Visible = False

                txtBID.Visible = True
                labID.Visible = True

                txtBIPAdd.Enabled = True
                panCredentials.Visible = True
                panWriteFile.Visible = True
                panMoDiConfiguration.Visible = False
                txtBIPAdd.Text = "N/A"

        End Select

        ' Checking the box raises chkExportPath_CheckedChanged only when it was unchecked, and
        ' that handler then disables the export path box.
        chkExportPath.Checked = True
        bolChanged = True

    End Sub

    Private Sub frmDisplaySetup_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

        ' The licence flag is only ever lowered here. A valid licence becomes the inverse of
        ' bolLicenseLimit, for example True stays True when there is no limit, and an invalid
        ' licence is left as it is.
        If frmMain.bolLicenseValid Then
            If bolLicenseLimit Then
                frmMain.bolLicenseValid = False
            Else
                frmMain.bolLicenseValid = True
            End If
        End If
    End Sub

    Private Sub btnAddMoDi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddMoDi.Click
        'add display to mode
        intMoDiConfiguration = MoDiConfig.vmAdd
        ' Writing the number to the status box fires its TextChanged handler, which turns the box
        ' gold for a pending action.
        txtMoDiConfigurationStatus.Text = intMoDiConfiguration.ToString()
        panMoDiConfiguration.Enabled = False

    End Sub

    Private Sub btnRemoveMoDi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveMoDi.Click

        ' Clearing the host also passes through txtBIPAdd_TextChanged, which stores the empty text
        ' in strOldHost.
        txtBIPAdd.Text = ""
        txtBIPAdd.Enabled = True

        'remove display from mode
        intMoDiConfiguration = MoDiConfig.vmRemove
        txtMoDiConfigurationStatus.Text = intMoDiConfiguration.ToString()
        panMoDiConfiguration.Enabled = False
        cboConnectors.Enabled = False


    End Sub

    Private Sub btnReplaceMoDi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReplaceMoDi.Click

        intMoDiConfiguration = MoDiConfig.vmReplace
        txtMoDiConfigurationStatus.Text = intMoDiConfiguration.ToString()
        txtBIPAdd.Enabled = True
        panMoDiConfiguration.Enabled = False
        cboConnectors.Enabled = False

    End Sub


    ''' <summary>
    ''' Re-enables the configuration panel and lets the state choose the buttons. A configured
    ''' device locks the host and offers only remove and replace. Any other state unlocks the host
    ''' and offers only add.
    ''' </summary>
    Private Sub CheckMoDiConfiguration()


        panMoDiConfiguration.Enabled = True


        If intMoDiConfiguration = MoDiConfig.vmConfigured Then
            txtBIPAdd.Enabled = False
            btnRemoveMoDi.Enabled = True
            btnReplaceMoDi.Enabled = True
            btnAddMoDi.Enabled = False
        Else
            txtBIPAdd.Enabled = True
            btnRemoveMoDi.Enabled = False
            btnReplaceMoDi.Enabled = False
            btnAddMoDi.Enabled = True
        End If


    End Sub

    Private Sub txtMoDiConfigurationStatus_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMoDiConfigurationStatus.TextChanged

        ' The text must read as a whole number, because CType throws on anything else. Each button
        ' and the double-click handler write intMoDiConfiguration.ToString() here.
        Select Case CType(txtMoDiConfigurationStatus.Text, Integer)

            Case MoDiConfig.vmUnconfigured
                txtMoDiConfigurationStatus.BackColor = Color.Tomato
            Case MoDiConfig.vmConfigured
                txtMoDiConfigurationStatus.BackColor = Color.PaleGreen
            Case MoDiConfig.vmAdd
                txtMoDiConfigurationStatus.BackColor = Color.Gold
            Case MoDiConfig.vmRemove
                txtMoDiConfigurationStatus.BackColor = Color.Gold
            Case MoDiConfig.vmReplace
                txtMoDiConfigurationStatus.BackColor = Color.Gold
            Case Else
                txtMoDiConfigurationStatus.BackColor = Color.FromKnownColor(KnownColor.Control)

        End Select

    End Sub

    Private Sub panMoDiConfiguration_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles panMoDiConfiguration.DoubleClick


        ' Marks the device as configured and then rebuilds the button states from that value.
        intMoDiConfiguration = MoDiConfig.vmConfigured
        txtMoDiConfigurationStatus.Text = intMoDiConfiguration.ToString()

        CheckMoDiConfiguration()


    End Sub

    Private Sub btnBatteryLow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBatteryLow.Click

        ' Clearing intMoDiBatteryLow and hiding the button acknowledge the warning. Nothing here
        ' shows the button again.
        intMoDiBatteryLow = 0
        btnBatteryLow.Visible = False

    End Sub

    Private Sub btnCopyDeviceName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyDeviceName.Click

        'transfer room name to display name.
        txtBName.Text = cboSelectRoom.Text

    End Sub

    Private Sub frmDisplaySetup_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' No closes the form and drops the edits. Cancel keeps the form open.
        If bolChanged Then
            Select Case MsgBox("Do you want to save the changes?", vbYesNoCancel, "belvaRa Director")
                Case MsgBoxResult.Cancel
                    e.Cancel = True
                Case MsgBoxResult.Yes
                    'save changes
                    btnSave_Click(sender, e)
                    ' If bolChanged is still set after btnSave_Click returns, the close is
                    ' cancelled so the unsaved edits stay on screen.
                    If bolChanged Then e.Cancel = True
            End Select
        End If

    End Sub

    Private Sub txtBIPAdd_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBIPAdd.TextChanged

        ' "N/A" is placed here only by the UNC and HTML5 protocols. Skipping it keeps the last
        ' real host for when the protocol switches back.
        If txtBIPAdd.Text <> "N/A" Then
            strOldHost = txtBIPAdd.Text
        End If

    End Sub

End Class
