' Saves the configuration form to the NVConfig table and handles the form's control events.
' btnSave_Click first runs IsValidForm, which may clamp or highlight fields. It then calls
' SaveConfig, which builds an insert or an update depending on Mode from the form controls and the
' class fields intIFCTypeID, intIFCEncoding and intIFCExchangeVersion. Only after a successful
' write are selected values copied into frmMain and the form closed. The three ID fields are kept
' current by the combo-box SelectedIndexChanged handlers, which FindItemByID triggers by selecting
' an item by its ID, while several check-box handlers write to frmMain at once, apart from saving.
Option Explicit On
Imports System.Data.SqlClient
Partial Public Class frmConfiguration
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only after ExecuteNonQuery completes. On any exception it writes to the console
    ''' and frmMain.LogMessage, shows a message box, and reaches the end without a Return, so the
    ''' result is the default False, which btnSave_Click uses to keep the form open. It relies on
    ''' IsValidForm having passed, because several numeric text boxes are placed straight into the
    ''' SQL text and must already be numbers for the statement to parse.
    ''' </summary>
    Private Function SaveConfig() As Boolean

        ' Two empty PIN boxes give "0000"; otherwise the first box is used, and IsValidForm has
        ' already required both boxes to match. frmMain.strPIN is set here, before the database
        ' write, so it holds the new value even when SaveConfig returns False.
        If txtPIN1.Text = "" And txtPIN2.Text = "" Then frmMain.strPIN = "0000" Else frmMain.strPIN = txtPIN1.Text

        Dim intSecEnabled As Integer
        Dim intBigDispStatus As Integer
        Dim intAutoUpdateBigDisp As Integer
        Dim intBigDispAllRooms As Integer
        Dim strIFCDoNotShow As String
        Dim intIFCLogging As Integer
        Dim intIFCAutoDiscover As Integer
        Dim intNextDayEventEnabled As Integer
        Dim intAuthenticationEnabled As Integer
        Dim intShowNextEvent As Integer

        ' Each check box becomes the digit 1 or 0, which is written into the SQL text as a
        ' literal, not as a parameter.
        If chkSecurityEnabled.Checked Then intSecEnabled = 1 Else intSecEnabled = 0
        If chkShowNextEvent.Checked Then intShowNextEvent = 1 Else intShowNextEvent = 0
        If ChkBoxAutoUpdate.Checked Then intAutoUpdateBigDisp = 1 Else intAutoUpdateBigDisp = 0
        ' This flag is the reverse of the others: a checked box stores 0 in BigDispAllRoom and a
        ' cleared box stores 1.
        If ChkBoxInclAllRoom.Checked Then intBigDispAllRooms = 0 Else intBigDispAllRooms = 1
        ' The terminal status box is stored in the FTPCheckStatus column, in both the insert and
        ' the update.
        If chkTerminalStatus.Checked Then intBigDispStatus = 1 Else intBigDispStatus = 0
        ' An empty do-not-show field is saved as the literal "./." instead of an empty string, but
        ' btnSave_Click copies the raw, possibly empty, text to frmMain.strDoNotShow.
        If txtIFCDoNotShow.Text = "" Then strIFCDoNotShow = "./." Else strIFCDoNotShow = txtIFCDoNotShow.Text
        If chkIFCLogging.Checked Then intIFCLogging = 1 Else intIFCLogging = 0
        If chkIFCExchangeAutodiscover.Checked Then intIFCAutoDiscover = 1 Else intIFCAutoDiscover = 0
        If chkNextDayEventsEnabled.Checked Then intNextDayEventEnabled = 1 Else intNextDayEventEnabled = 0
        If chkGitNETAuthRequired.Checked Then intAuthenticationEnabled = 1 Else intAuthenticationEnabled = 0


        Try
            Dim strSQL As String
            Dim Connect As SqlClient.SqlConnection
            Connect = New SqlClient.SqlConnection(strDBConnection)
            ' The Using block disposes the connection whether the command succeeds or throws,
            ' before the Catch below runs.
            Using (Connect)
                Connect.Open()
                ' Mode picks between creating the configuration row and rewriting it; any value
                ' other than "Add" takes the update path.
                If Mode = "Add" Then
                    strSQL = "insert "
                    strSQL = strSQL & "NVConfig("
                    strSQL = strSQL & "HotelName, LicenseKey, PIN, SecurityEnabled, ShowNextEvent, "
                    strSQL = strSQL & "DefaultQRCodeBookingURL, DefaultText1, DefaultText2, DefaultText3, DefaultPrivateMessage, "
                    strSQL = strSQL & "PreStartTime, PostEndTime, PublicPreStartTime, PublicPostEndTime, "
                    strSQL = strSQL & "AutoUpdateBigDisp, BigDispAllRoom, "
                    strSQL = strSQL & "IFCType, IFCAddress, IFCPollingInterval, IFCDoNotShow, IFCDataSchema, IFCSeparationChar, IFCEncoding, "
                    strSQL = strSQL & "IFCImportTable, IFCLogging, IFCUser, IFCPassword, "
                    strSQL = strSQL & "IFCExchangeAccount, IFCExchangeDomain, IFCExchangePassword, IFCExchangeVersion, IFCExchangeAutodiscover, "
                    strSQL = strSQL & "EventNextDayPublishEnabled, EventNextDayPublishTime, EventDefaultStartTime, EventDefaultEndTime, DaysInAdvance, "
                    strSQL = strSQL & "DBReorgHistory, FTPTimeOut, FTPCheckStatus, FTPCheckInterval, DefaultExportPath, "
                    strSQL = strSQL & "HTTPPhysicalPath, HTTPDefaultURL, "
                    strSQL = strSQL & "GitNETDefaultURL, GitNETAuthRequired, GitNETDefaultUser, GitNETDefaultPassword "
                    strSQL = strSQL & ") "

                    ' Values pair with the column list above only by position, so adding or moving
                    ' a column means changing both lists at the same place. Quoted text-box values
                    ' and Format results go in as SQL string literals; unquoted ones go in as
                    ' numbers.
                    strSQL = strSQL & "values("
                    strSQL = strSQL & "@HotelName, "
                    strSQL = strSQL & "@LicenseKey, "
                    strSQL = strSQL & "@PIN, "
                    strSQL = strSQL & intSecEnabled.ToString & ", "
                    strSQL = strSQL & intShowNextEvent.ToString & ", "
                    strSQL = strSQL & "@DefaultQRCodeBookingURL, "
                    strSQL = strSQL & "@DefaultText1, "
                    strSQL = strSQL & "@DefaultText2, "
                    strSQL = strSQL & "@DefaultText3, "
                    strSQL = strSQL & "@DefaultPrivateMessage, "
                    strSQL = strSQL & "'" & txtPreStart.Text & "', "
                    strSQL = strSQL & "'" & txtPostEnd.Text & "', "
                    strSQL = strSQL & "'" & txtPublicPreStart.Text & "', "
                    strSQL = strSQL & "'" & txtPublicPostEnd.Text & "', "
                    strSQL = strSQL & intAutoUpdateBigDisp.ToString & ", "
                    strSQL = strSQL & intBigDispAllRooms.ToString & ", "
                    ' intIFCTypeID, intIFCEncoding and intIFCExchangeVersion hold the IDs last
                    ' stored by their combo-box handlers; a combo left with no selection keeps
                    ' whatever value the field had before.
                    strSQL = strSQL & intIFCTypeID.ToString & ", "
                    strSQL = strSQL & "@IFCAddress, "
                    strSQL = strSQL & txtIFCPolling.Text & ", "
                    strSQL = strSQL & "@IFCDoNotShow, "
                    strSQL = strSQL & "@IFCDataSchema, "
                    strSQL = strSQL & txtIFCSeparationChar.Text & ", "
                    strSQL = strSQL & intIFCEncoding.ToString & ", "
                    strSQL = strSQL & "@IFCImportTable, "
                    strSQL = strSQL & intIFCLogging.ToString & ", "
                    strSQL = strSQL & "@IFCUser, "
                    strSQL = strSQL & "@IFCPassword, "
                    strSQL = strSQL & "@IFCExchangeAccount, "
                    strSQL = strSQL & "@IFCExchangeDomain, "
                    strSQL = strSQL & "@IFCExchangePassword, "
                    strSQL = strSQL & intIFCExchangeVersion.ToString & ", "
                    strSQL = strSQL & intIFCAutoDiscover.ToString & ", "
                    strSQL = strSQL & intNextDayEventEnabled.ToString & ", "
                    ' Format with "HH:mm:ss" writes only a 24-hour time and drops the date, so a
                    ' picker value of 2:05:00 PM is stored as '14:05:00'. The update path formats
                    ' the same three pickers the same way.
                    strSQL = strSQL & "'" & Format(cdeNextDayEventsPublishTime.Value, "HH:mm:ss") & "', "
                    strSQL = strSQL & "'" & Format(cdeDefaultEventStartTime.Value, "HH:mm:ss") & "', "
                    strSQL = strSQL & "'" & Format(cdeDefaultEventEndTime.Value, "HH:mm:ss") & "', "
                    strSQL = strSQL & txtDaysInAdvance.Text & ", "
                    strSQL = strSQL & "'" & txtDBReorgHistory.Text & "', "
                    strSQL = strSQL & "'" & txtFTPTimeout.Text & "', "
                    strSQL = strSQL & intBigDispStatus.ToString & ", "
                    strSQL = strSQL & "'" & txtFTPCheckInterval.Text & "', "
                    strSQL = strSQL & "@DefaultExportPath, "
                    strSQL = strSQL & "@HTTPPhysicalPath, "
                    strSQL = strSQL & "@HTTPDefaultURL, "
                    strSQL = strSQL & "@GitNETDefaultURL, "
                    strSQL = strSQL & intAuthenticationEnabled.ToString & ", "
                    strSQL = strSQL & "@GitNETDefaultUser, "
                    strSQL = strSQL & "@GitNETDefaultPassword "
                    strSQL = strSQL & ") "
                Else
                    ' The update has no WHERE clause, so every existing row in NVConfig gets the
                    ' same values.
                    strSQL = "update "
                    strSQL = strSQL & "NVConfig set "

                    strSQL = strSQL & "HotelName = @HotelName, "
                    strSQL = strSQL & "LicenseKey = @LicenseKey, "
                    strSQL = strSQL & "PIN = @PIN, "
                    strSQL = strSQL & "SecurityEnabled = " & intSecEnabled.ToString & ", "
                    strSQL = strSQL & "ShowNextEvent = " & intShowNextEvent.ToString & ", "
                    strSQL = strSQL & "DefaultQRCodeBookingURL = @DefaultQRCodeBookingURL, "
                    strSQL = strSQL & "DefaultText1 = @DefaultText1, "
                    strSQL = strSQL & "DefaultText2 = @DefaultText2, "
                    strSQL = strSQL & "DefaultText3 = @DefaultText3, "
                    strSQL = strSQL & "DefaultPrivateMessage = @DefaultPrivateMessage, "
                    strSQL = strSQL & "PreStartTime = '" & txtPreStart.Text & "', "
                    strSQL = strSQL & "PostEndTime = '" & txtPostEnd.Text & "', "
                    strSQL = strSQL & "PublicPreStartTime = '" & txtPublicPreStart.Text & "', "
                    strSQL = strSQL & "PublicPostEndTime = '" & txtPublicPostEnd.Text & "', "
                    strSQL = strSQL & "AutoUpdateBigDisp = " & intAutoUpdateBigDisp.ToString & ", "
                    strSQL = strSQL & "BigDispAllRoom = " & intBigDispAllRooms.ToString & ", "
                    strSQL = strSQL & "IFCType = " & intIFCTypeID.ToString & ", "
                    strSQL = strSQL & "IFCAddress = @IFCAddress, "
                    strSQL = strSQL & "IFCPollingInterval = " & txtIFCPolling.Text & ", "
                    strSQL = strSQL & "IFCDoNotShow = @IFCDoNotShow, "
                    strSQL = strSQL & "IFCDataSchema = @IFCDataSchema, "
                    strSQL = strSQL & "IFCSeparationChar = " & txtIFCSeparationChar.Text & ", "
                    strSQL = strSQL & "IFCEncoding = " & intIFCEncoding.ToString & ", "
                    strSQL = strSQL & "IFCImportTable = @IFCImportTable, "
                    strSQL = strSQL & "IFCLogging = " & intIFCLogging.ToString & ", "
                    strSQL = strSQL & "IFCUser = @IFCUser, "
                    strSQL = strSQL & "IFCPassword = @IFCPassword, "
                    strSQL = strSQL & "IFCExchangeAccount = @IFCExchangeAccount, "
                    strSQL = strSQL & "IFCExchangeDomain = @IFCExchangeDomain, "
                    strSQL = strSQL & "IFCExchangePassword = @IFCExchangePassword, "
                    strSQL = strSQL & "IFCExchangeVersion = " & intIFCExchangeVersion.ToString & ", "
                    strSQL = strSQL & "IFCExchangeAutodiscover = " & intIFCAutoDiscover.ToString & ", "
                    strSQL = strSQL & "EventNextDayPublishEnabled = " & intNextDayEventEnabled.ToString & ", "
                    strSQL = strSQL & "EventNextDayPublishTime = '" & Format(cdeNextDayEventsPublishTime.Value, "HH:mm:ss") & "', "
                    strSQL = strSQL & "EventDefaultStartTime = '" & Format(cdeDefaultEventStartTime.Value, "HH:mm:ss") & "', "
                    strSQL = strSQL & "EventDefaultEndTime = '" & Format(cdeDefaultEventEndTime.Value, "HH:mm:ss") & "', "
                    strSQL = strSQL & "DaysInAdvance = '" & txtDaysInAdvance.Text & "', "
                    strSQL = strSQL & "DBReorgHistory = " & txtDBReorgHistory.Text & ", "
                    strSQL = strSQL & "FTPTimeOut = " & txtFTPTimeout.Text & ", "
                    strSQL = strSQL & "FTPCheckStatus = " & intBigDispStatus.ToString & ", "
                    strSQL = strSQL & "FTPCheckInterval = " & txtFTPCheckInterval.Text & ", "
                    strSQL = strSQL & "DefaultExportPath = @DefaultExportPath, "
                    strSQL = strSQL & "HTTPPhysicalPath = @HTTPPhysicalPath, "
                    strSQL = strSQL & "HTTPDefaultURL = @HTTPDefaultURL, "
                    strSQL = strSQL & "GitNETDefaultURL = @GitNETDefaultURL, "
                    strSQL = strSQL & "GitNETAuthRequired = " & intAuthenticationEnabled.ToString & ", "
                    strSQL = strSQL & "GitNETDefaultUser = @GitNETDefaultUser, "
                    strSQL = strSQL & "GitNETDefaultPassword = @GitNETDefaultPassword "

                End If

                ' Both statement shapes use the same named placeholders, so this one parameter
                ' list serves both. It adds one parameter for each of the 23 @names above, and
                ' AddWithValue types each one from its String value.
                Using Command As New SqlClient.SqlCommand(strSQL, Connect)
                    Command.Parameters.AddWithValue("@HotelName", txtHotelName.Text)
                    Command.Parameters.AddWithValue("@LicenseKey", txtLicenseKey.Text)
                    ' @PIN takes frmMain.strPIN, which was set from the first PIN box, or to the
                    ' default, at the top of SaveConfig.
                    Command.Parameters.AddWithValue("@PIN", frmMain.strPIN)
                    Command.Parameters.AddWithValue("@DefaultQRCodeBookingURL", txtQRCodeBookingURL.Text)
                    Command.Parameters.AddWithValue("@DefaultText1", txtDefaultText1.Text)
                    Command.Parameters.AddWithValue("@DefaultText2", txtDefaultText2.Text)
                    Command.Parameters.AddWithValue("@DefaultText3", txtDefaultText3.Text)
                    Command.Parameters.AddWithValue("@DefaultPrivateMessage", txtDefaultPrivateMessage.Text)
                    Command.Parameters.AddWithValue("@IFCAddress", txtIFCAddress.Text)
                    ' Uses strIFCDoNotShow, with the "./." substitution, not the raw text box.
                    Command.Parameters.AddWithValue("@IFCDoNotShow", strIFCDoNotShow)
                    Command.Parameters.AddWithValue("@IFCDataSchema", txtIFCDataSchema.Text)
                    Command.Parameters.AddWithValue("@IFCImportTable", txtIFCImportTable.Text)
                    Command.Parameters.AddWithValue("@IFCUser", txtIFCUser.Text)
                    Command.Parameters.AddWithValue("@IFCPassword", txtIFCPassword.Text)
                    Command.Parameters.AddWithValue("@IFCExchangeAccount", txtIFCExchangeAccount.Text)
                    Command.Parameters.AddWithValue("@IFCExchangeDomain", txtIFCExchangeDomain.Text)
                    Command.Parameters.AddWithValue("@IFCExchangePassword", txtIFCExchangePassword.Text)
                    Command.Parameters.AddWithValue("@DefaultExportPath", txtExportPath.Text)
                    Command.Parameters.AddWithValue("@HTTPPhysicalPath", txtHTTPPhysicalPath.Text)
                    Command.Parameters.AddWithValue("@HTTPDefaultURL", txtHTTPdefaultURL.Text)
                    Command.Parameters.AddWithValue("@GitNETDefaultURL", txtGitNETdefaultURL.Text)
                    Command.Parameters.AddWithValue("@GitNETDefaultUser", txtGitNETdefaultUSER.Text)
                    Command.Parameters.AddWithValue("@GitNETDefaultPassword", txtGitNETdefaultPassword.Text)
                    Command.ExecuteNonQuery()
                End Using
            End Using
            ' Reached only after ExecuteNonQuery has returned and both Using blocks have disposed
            ' the command and the connection.
            Return True

        Catch ex As Exception
            Console.WriteLine(ex.ToString)

            frmMain.LogMessage("ERROR > " & ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        End Try

    End Function

    ''' <summary>
    ''' Selects the first item whose DisplayItem.ID equals intID, or clears the selection (-1) when
    ''' none matches, including on an empty list. Every item must be a DisplayItem, or the cast throws.
    ''' Setting SelectedIndex raises SelectedIndexChanged, which refreshes the matching intIFC*
    ''' field.
    ''' </summary>
    Private Sub FindItemByID(ByVal cboCombo As ComboBox, ByVal intID As Integer)

        Dim bolFound As Boolean
        Dim intCount As Integer
        Dim TheItem As New DisplayItem

        cboCombo.Refresh()
        ' Or evaluates both tests on each pass. After a match, bolFound ends the loop at the next
        ' test, so a later item with the same ID is never selected.
        Do Until bolFound = True Or intCount > cboCombo.Items.Count - 1
            TheItem = CType(cboCombo.Items(intCount), DisplayItem)
            If TheItem.ID = intID Then
                cboCombo.SelectedIndex = intCount
                bolFound = True
            End If

            intCount = intCount + 1
        Loop

        If bolFound = False Then
            cboCombo.SelectedIndex = -1
        End If

    End Sub

    Private Sub cboIFCTypes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboIFCTypes.SelectedIndexChanged

        ' Clearing the selection, as FindItemByID does when no ID matches, also raises this event;
        ' the guard leaves intIFCTypeID and the group boxes as they were.
        If cboIFCTypes.SelectedIndex <> -1 Then
            ' By the Select below, credentials show for IDs 2, 3, 4, 5, 6 and 8, the schema group
            ' for 3 and 5, the Excel group only for 3, and the Exchange group only for 9. An ID
            ' outside 0 to 9 leaves visibility unchanged. Hiding a group does not clear its text
            ' boxes, so SaveConfig still writes their contents.
            intIFCTypeID = CType(cboIFCTypes.Items(cboIFCTypes.SelectedIndex), DisplayItem).ID

            ' Config interface depending on IFC type
            Select Case intIFCTypeID
                Case 0
                    ' None
                    grpIFCCredentials.Visible = False
                    grpIFCSchema.Visible = False
                    grpIFCExcel.Visible = False
                    grpIFCExchange.Visible = False
                Case 1
                    ' Event Triggered
                    grpIFCCredentials.Visible = False
                    grpIFCSchema.Visible = False
                    grpIFCExcel.Visible = False
                    grpIFCExchange.Visible = False
                Case 2
                    ' Web Polling HTTP
                    grpIFCCredentials.Visible = True
                    grpIFCSchema.Visible = False
                    grpIFCExcel.Visible = False
                    grpIFCExchange.Visible = False
                Case 3
                    ' Table Read
                    grpIFCCredentials.Visible = True
                    grpIFCSchema.Visible = True
                    grpIFCExcel.Visible = True
                    grpIFCExchange.Visible = False
                Case 4
                    ' Web Polling HTTPS
                    grpIFCCredentials.Visible = True
                    grpIFCSchema.Visible = False
                    grpIFCExcel.Visible = False
                    grpIFCExchange.Visible = False
                Case 5
                    ' Table Read FTP
                    grpIFCCredentials.Visible = True
                    grpIFCSchema.Visible = True
                    grpIFCExcel.Visible = False
                    grpIFCExchange.Visible = False
                Case 6
                    ' Web Polling FTP
                    grpIFCCredentials.Visible = True
                    grpIFCSchema.Visible = False
                    grpIFCExcel.Visible = False
                    grpIFCExchange.Visible = False
                Case 7
                    ' Manual Import
                    grpIFCCredentials.Visible = False
                    grpIFCSchema.Visible = False
                    grpIFCExcel.Visible = False
                    grpIFCExchange.Visible = False
                Case 8
                    ' Web Polling HTTP(s)
                    grpIFCCredentials.Visible = True
                    grpIFCSchema.Visible = False
                    grpIFCExcel.Visible = False
                    grpIFCExchange.Visible = False
                Case 9
                    ' Web Exchange mail
                    grpIFCCredentials.Visible = False
                    grpIFCSchema.Visible = False
                    grpIFCExcel.Visible = False
                    grpIFCExchange.Visible = True
            End Select

        End If

    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        ' A failed database write keeps the form open with the edits, and the frmMain fields
        ' below unchanged.
        If IsValidForm() Then
            If Not SaveConfig() Then Exit Sub
            frmMain.strDoNotShow = txtIFCDoNotShow.Text
            frmMain.strHTTPPhysicalPath = txtHTTPPhysicalPath.Text
            frmMain.strHTTPDefaultURL = txtHTTPdefaultURL.Text
            frmMain.strQRBookingURL = txtQRCodeBookingURL.Text
            ' strDefaultText is indexed from 0, so text boxes 1 to 3 map to elements 0 to 2.
            frmMain.strDefaultText(0) = txtDefaultText1.Text
            frmMain.strDefaultText(1) = txtDefaultText2.Text
            frmMain.strDefaultText(2) = txtDefaultText3.Text
            ' IsValidForm has confirmed this text is numeric, and txtDaysInAdvance_TextChanged
            ' lowers any numeric value above 14 to 14 as it is typed.
            frmMain.intDaysInAdvance = CType(txtDaysInAdvance.Text, Integer)
            Me.Close()
        Else
            MsgBox("Please enter a valid value for each field.", MsgBoxStyle.Exclamation, Me.Text)
        End If

    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and stop at the first failure, so one click highlights at most
    ''' one field, and btnSave_Click shows a single generic message for all of them.
    ''' </summary>
    Private Function IsValidForm() As Boolean

        ' Every checked box is reset to the window colour first, so a highlight from an earlier
        ' failed click goes away once that field is corrected.
        txtIFCPolling.BackColor = Color.FromKnownColor(KnownColor.Window)
        txtIFCSeparationChar.BackColor = Color.FromKnownColor(KnownColor.Window)
        txtDBReorgHistory.BackColor = Color.FromKnownColor(KnownColor.Window)
        txtPreStart.BackColor = Color.FromKnownColor(KnownColor.Window)
        txtPostEnd.BackColor = Color.FromKnownColor(KnownColor.Window)
        txtPublicPreStart.BackColor = Color.FromKnownColor(KnownColor.Window)
        txtPublicPostEnd.BackColor = Color.FromKnownColor(KnownColor.Window)
        txtFTPTimeout.BackColor = Color.FromKnownColor(KnownColor.Window)
        txtFTPCheckInterval.BackColor = Color.FromKnownColor(KnownColor.Window)
        txtDaysInAdvance.BackColor = Color.FromKnownColor(KnownColor.Window)

        ' WPOLL: set minimum to 10 and maximum to 3600
        If Not IsNumeric(txtIFCPolling.Text) Then
            txtIFCPolling.BackColor = Color.LightCoral
            Return False
        Else
            ' Polling is clamped, not rejected: "5" becomes "10" and "7200" becomes "3600". The
            ' rewritten text is what SaveConfig later places into the SQL.
            If CType(txtIFCPolling.Text, Integer) < 10 Then
                txtIFCPolling.Text = "10"
            End If
            If CType(txtIFCPolling.Text, Integer) > 3600 Then
                txtIFCPolling.Text = "3600"
            End If
        End If

        ' check for valid <PRE-START TIME>
        If Not IsNumeric(txtPreStart.Text) Then
            txtPreStart.BackColor = Color.LightCoral
            Return False
        End If

        ' check for valid <POST-END TIME>
        If Not IsNumeric(txtPostEnd.Text) Then
            txtPostEnd.BackColor = Color.LightCoral
            Return False
        End If

        If Not IsNumeric(txtPublicPreStart.Text) Then
            txtPublicPreStart.BackColor = Color.LightCoral
            Return False
        End If

        ' check for valid <POST-END TIME>
        If Not IsNumeric(txtPublicPostEnd.Text) Then
            txtPublicPostEnd.BackColor = Color.LightCoral
            Return False
        End If

        If Not IsNumeric(txtDBReorgHistory.Text) Then
            txtDBReorgHistory.BackColor = Color.LightCoral
            Return False
        End If

        If Not IsNumeric(txtFTPTimeout.Text) Then
            txtFTPTimeout.BackColor = Color.LightCoral
            Return False
        End If

        If Not IsNumeric(txtFTPCheckInterval.Text) Then
            txtFTPCheckInterval.BackColor = Color.LightCoral
            Return False
        End If

        ' Runs only after the IsNumeric test above has passed, so this conversion gets numeric
        ' text; "0" or a negative interval fails here.
        If CType(txtFTPCheckInterval.Text, Integer) < 1 Then
            txtFTPCheckInterval.BackColor = Color.LightCoral
            Return False
        End If

        If Not IsNumeric(txtDaysInAdvance.Text) Then
            txtDaysInAdvance.BackColor = Color.LightCoral
            Return False
        End If

        ' The separation character must be numeric because SaveConfig writes it into the SQL
        ' without quotes.
        If Not IsNumeric(txtIFCSeparationChar.Text) Then
            txtIFCSeparationChar.BackColor = Color.LightCoral
            Return False
        End If

        'check if pin match
        If txtPIN1.Text <> txtPIN2.Text Then
            ' A PIN mismatch returns False without highlighting any field. Two empty boxes match,
            ' and SaveConfig then stores the default PIN.
            Return False
        End If

        Return True

    End Function

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        ' Closing here discards unsaved edits, but the security and next-event handlers may
        ' already have changed frmMain's flags.
        Me.Close()

    End Sub

    Private Sub btnHTTPPhysicalPathBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHTTPPhysicalPathBrowse.Click

        Try

            ' With an empty path the dialog opens at the process's current directory; otherwise it
            ' opens at the typed path.
            If txtHTTPPhysicalPath.Text = "" Then
                FolderBrowserDialog1.SelectedPath = System.IO.Directory.GetCurrentDirectory()
            Else
                FolderBrowserDialog1.SelectedPath = txtHTTPPhysicalPath.Text
            End If

            ' Cancelling the dialog leaves the text box as it was.
            If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                txtHTTPPhysicalPath.Text = FolderBrowserDialog1.SelectedPath
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        End Try


    End Sub

    Private Sub chkGitNETAuthRequired_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGitNETAuthRequired.CheckedChanged

        If chkGitNETAuthRequired.Checked Then
            txtGitNETdefaultUSER.Enabled = True
            txtGitNETdefaultPassword.Enabled = True
        Else
            ' Unchecking clears the user and password, so a later save writes empty strings for
            ' both, and checking the box again does not restore them.
            txtGitNETdefaultUSER.Text = ""
            txtGitNETdefaultPassword.Text = ""
            txtGitNETdefaultUSER.Enabled = False
            txtGitNETdefaultPassword.Enabled = False
        End If

    End Sub

    Private Sub chkNextDayEventsEnabled_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNextDayEventsEnabled.CheckedChanged
        ' Disabling only greys out the picker; SaveConfig still writes its Value whether or not
        ' the box is checked.
        If chkNextDayEventsEnabled.Checked Then
            cdeNextDayEventsPublishTime.Enabled = True
        Else
            cdeNextDayEventsPublishTime.Enabled = False
        End If
    End Sub

    Private Sub chkSecurityEnabled_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSecurityEnabled.CheckedChanged

        ' frmMain.bolSecurityEnabled changes on every toggle, before any save, so closing without
        ' saving keeps the new flag while the database column is written only by SaveConfig.
        If chkSecurityEnabled.Checked Then
            frmMain.bolSecurityEnabled = True
        Else
            frmMain.bolSecurityEnabled = False
        End If

    End Sub

    Private Sub chkShowNextEvent_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowNextEvent.CheckedChanged

        ' As with the security flag, frmMain.bolShowNextEvent follows the box at once, whether or
        ' not the form is later saved.
        If chkShowNextEvent.Checked Then
            frmMain.bolShowNextEvent = True
        Else
            frmMain.bolShowNextEvent = False
        End If

    End Sub

    Private Sub cboIFCEncoding_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboIFCEncoding.SelectedIndexChanged
        ' A cleared selection keeps the previous intIFCEncoding; the item's ID is stored, not its
        ' index.
        If Not cboIFCEncoding.SelectedIndex = -1 Then
            intIFCEncoding = CType(cboIFCEncoding.Items(cboIFCEncoding.SelectedIndex), DisplayItem).ID
        End If
    End Sub

    Private Sub cboIFCExchangeVersion_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboIFCExchangeVersion.SelectedIndexChanged
        ' Same pattern as the encoding combo: a cleared selection keeps the previous version ID.
        If Not cboIFCExchangeVersion.SelectedIndex = -1 Then
            intIFCExchangeVersion = CType(cboIFCExchangeVersion.Items(cboIFCExchangeVersion.SelectedIndex), DisplayItem).ID
        End If
    End Sub

    Private Sub labIFCPassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles labIFCPassword.Click

    End Sub

    Private Sub txtDaysInAdvance_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDaysInAdvance.TextChanged
        ' Caps typed values at 14, so "20" becomes "14". Setting Text raises TextChanged again,
        ' which then sees 14 and stops. Non-numeric text is left for IsValidForm, and values up to
        ' 14, including negatives, are left unchanged here.
        If IsNumeric(txtDaysInAdvance.Text) Then
            ' check if the selected number is bigger then 14
            If CType(txtDaysInAdvance.Text, Integer) > 14 Then
                txtDaysInAdvance.Text = "14"
            End If
        End If
    End Sub
End Class
