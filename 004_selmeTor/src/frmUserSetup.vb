' Maintains the rows of the NVUsers table from a Windows form. FillUserListview loads every user
' into the list view. Selecting a row runs PopulateForm, which loads that user into the entry
' fields. The Save, New and Delete buttons write changes back through AddUser, UpdateUser and
' DeleteUser. Each database method opens its own connection from the string taken from frmMain and
' releases it in a Finally block. Mode chooses insert or update, and intUserRights carries the
' rights code picked by the radio buttons. Every edit event raises bolChanged, so New, Refresh,
' selection changes and Close first offer to save through SaveDataFirst.
Imports System.Data.SqlClient
Imports System.Security.Principal

Public Class frmUserSetup
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' True after any edit to the name, locked or rights controls; cleared after a load, a clear or
    ''' a save.
    ''' </summary>
    Private bolChanged As Boolean
    Private HasConnected As Boolean = False
    ''' <summary>
    ''' Rights code written to the Rights column: 1, 3 or 7 from the radio buttons, or 0 when the
    ''' loaded row held another code.
    ''' </summary>
    Private intUserRights As Integer = 0
    ''' <summary>
    ''' Save code tests only for "Add" and sends any other value, such as the "update" set by
    ''' PopulateForm, to UpdateUser.
    ''' </summary>
    Private Mode As String = "Add"
    ''' <summary>
    ''' Read from frmMain once, when this form instance is created.
    ''' </summary>
    Private strDBConnection As String = frmMain.strDBConnection

    ''' <summary>
    ''' Clearing and reloading fire the change handlers, so bolChanged is reset last to start with
    ''' no pending edits.
    ''' </summary>
    Private Sub frmUserSetup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ClearForm()
        FillUserListview()
        EnableFields(False)
        btnNew.Enabled = True
        bolChanged = False
    End Sub
    Private Sub ClearForm()
        '   Purpose:    Clears the entry form
        txtUserID.Text = ""
        txtUserName.Text = ""
        chkLocked.Checked = False
        ' Checking radUser sets intUserRights to 1 through its handler, but only when its check
        ' state actually changes.
        radUser.Checked = True
        Mode = "Add"
        ' The assignments above fire TextChanged and CheckedChanged handlers that set bolChanged,
        ' so it is cleared after them.
        bolChanged = False
    End Sub
    ''' <summary>
    ''' Toggling the grpUser container enables or disables every entry control inside it at once.
    ''' </summary>
    Private Sub EnableFields(ByVal State As Boolean)
        '   Purpose:    This sub enables and disables all the fields.
        grpUser.Enabled = State
    End Sub
    ''' <summary>
    ''' Each call also resets the entry form and buttons to the idle state, so unsaved edits are
    ''' dropped; callers ask through SaveDataFirst beforehand.
    ''' </summary>
    Private Sub FillUserListview()
        '   Purpose:    This sub populates the listview with the user names and rights
        '               from the NVUsers tables.

        ClearForm()
        EnableFields(False)
        btnNew.Enabled = True
        btnSave.Enabled = False
        btnDelete.Enabled = False

        Dim cmd As SqlCommand
        Dim cnn As New SqlConnection
        Dim rdr As SqlDataReader

        Dim objList As ListViewItem
        Dim strSQL As String

        ' Starting at Nothing lets the Finally block tell which objects exist when Open or the
        ' query throws.
        cmd = Nothing
        rdr = Nothing

        Try
            cnn = New SqlConnection(strDBConnection)
            cnn.Open()

            strSQL = "select "
            strSQL &= "ID, Name, Locked, Rights "
            strSQL &= "from NVUsers "
            strSQL &= "order by Name "

            cmd = New SqlCommand(strSQL, cnn)
            rdr = cmd.ExecuteReader
            lsvUsers.Items.Clear()
            While rdr.Read
                objList = New ListViewItem()
                objList.Text = rdr("ID").ToString
                ' A new ListViewItem already holds its own text as SubItems(0), so after the three
                ' Add calls the item carries ID, Name and the rights label in indexes 0 to 2, plus
                ' one trailing empty subitem.
                objList.SubItems.Add("")
                objList.SubItems(0).Text = rdr("ID").ToString
                objList.SubItems.Add("")
                objList.SubItems(1).Text = rdr("Name").ToString
                objList.SubItems.Add("")
                ' Codes 7, 3 and 1 are labelled Admin, Editor and User, and any other code shows
                ' "-"; a NULL Rights makes CInt throw, ending the load at that row through the
                ' Catch.
                Select Case CInt(rdr("Rights"))
                    Case 7
                        objList.SubItems(2).Text = "Admin"
                    Case 3
                        objList.SubItems(2).Text = "Editor"
                    Case 1
                        objList.SubItems(2).Text = "User"
                    Case Else
                        objList.SubItems(2).Text = "-"
                End Select
                ' Locked users are drawn in the greyed ControlDark colour.
                If CBool(rdr("Locked")) Then
                    objList.ForeColor = Color.FromKnownColor(KnownColor.ControlDark)
                Else
                    objList.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                End If
                lsvUsers.Items.Add(objList)
            End While

            If lsvUsers.Items.Count > 0 Then
                ' Select only gives the list focus; it selects no item, so PopulateForm is not
                ' triggered.
                lsvUsers.Select()
            End If

            rdr.Close()
            cmd.Dispose()

        Catch ex As Exception
            ' Failures are only logged, and the list keeps the rows read before the error.
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)
        Finally
            ' Covers the exception path; on success the reader is already closed and the repeated
            ' Dispose does nothing more.
            If Not rdr Is Nothing AndAlso Not rdr.IsClosed Then
                rdr.Close()
            End If
            If Not cmd Is Nothing Then cmd.Dispose()
            If Not cnn Is Nothing Then
                If cnn.State <> ConnectionState.Closed Then cnn.Close()
                cnn.Dispose()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Builds the INSERT as literal text. PrepareStr supplies the name, intUserRights the rights,
    ''' and CInt of the Boolean the lock flag, so VB writes -1 for checked and 0 for unchecked.
    ''' </summary>
    Private Sub AddUser()
        '   Purpose:    Adds a new user to the NVUsers table

        Dim cmd As SqlCommand
        Dim cnn As New SqlConnection
        Dim strSQL As String
        Dim bolLocked As Boolean

        If chkLocked.Checked Then bolLocked = True Else bolLocked = False
        cmd = Nothing

        Try
            cnn = New SqlConnection(strDBConnection)
            cnn.Open()

            strSQL = "insert "
            strSQL &= "NVusers(Name, Rights, Locked) "
            strSQL &= "values("
            strSQL &= PrepareStr(txtUserName.Text) & ", "
            strSQL &= CType(intUserRights, String) & ", "
            strSQL &= CType(CInt(bolLocked), String) & ") "

            cmd = New SqlCommand(strSQL, cnn)
            cmd.ExecuteNonQuery()
            cnn.Close()
            cmd.Dispose()
            cnn.Dispose()

            ' The form is cleared only after a successful insert; on an error the entries stay as
            ' typed and the message is shown.
            ClearForm()
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "General Error")
        Finally
            If Not cmd Is Nothing Then cmd.Dispose()
            If Not cnn Is Nothing Then
                If cnn.State <> ConnectionState.Closed Then cnn.Close()
                cnn.Dispose()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' CInt(txtUserID.Text) throws on an empty or non-numeric ID before any SQL runs, and the Catch
    ''' reports it.
    ''' </summary>
    Private Sub UpdateUser()
        '   Purpose:    This Sub updates user information

        Dim cmd As SqlCommand
        Dim cnn As New SqlConnection
        Dim strSQL As String
        Dim bolLocked As Boolean

        If chkLocked.Checked Then bolLocked = True Else bolLocked = False
        cmd = Nothing

        Try
            cnn = New SqlConnection(strDBConnection)
            cnn.Open()

            strSQL = "update "
            strSQL &= "NVUsers set "
            strSQL &= "Name = " & PrepareStr(txtUserName.Text) & ", "
            strSQL &= "Rights = " & CType(intUserRights, String) & ", "
            strSQL &= "Locked = " & CType(CInt(bolLocked), String) & " "
            strSQL &= "where ID = " & CStr(CInt(txtUserID.Text))

            cmd = New SqlCommand(strSQL, cnn)
            cmd.ExecuteNonQuery()
            cmd.Dispose()
            ' Clearing happens only on success, leaving the entries in place after a failed
            ' update.
            ClearForm()
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "General Error")
        Finally
            If Not cmd Is Nothing Then cmd.Dispose()
            If Not cnn Is Nothing Then
                If cnn.State <> ConnectionState.Closed Then cnn.Close()
                cnn.Dispose()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Deletes with no confirmation prompt, using the ID text as typed in the WHERE clause, and
    ''' reloads the list once the statement has run.
    ''' </summary>
    Private Sub DeleteUser()
        '   Purpose:    This sub physically deletes the user from NVUsers

        Dim cmd As SqlCommand
        Dim cnn As New SqlConnection
        Dim strSQL As String
        Dim intAffected As Integer

        cmd = Nothing

        Try
            cnn = New SqlConnection(strDBConnection)
            cnn.Open()

            strSQL = "delete "
            strSQL &= "from NVUsers "
            strSQL &= "where ID = " & txtUserID.Text

            cmd = New SqlCommand(strSQL, cnn)
            intAffected = cmd.ExecuteNonQuery()
            ' Zero affected rows means the ID no longer exists, and the user is told so.
            If intAffected <> 1 Then MsgBox("Delete Failed. User ID " & txtUserID.Text & " not found.", MsgBoxStyle.Critical, "Delete")
            cmd.Dispose()
            FillUserListview()
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "General Error")
        Finally
            If Not cmd Is Nothing Then
                cmd.Dispose()
            End If
            If Not cnn Is Nothing Then
                If cnn.State <> ConnectionState.Closed Then
                    cnn.Close()
                End If
                cnn.Dispose()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Takes the ID from the first selected list item, then re-reads that row from the database
    ''' instead of using the list columns.
    ''' </summary>
    Private Sub PopulateForm()
        '   Purpose:    This sub populates the viewer screen fields from the selected 
        '               entry in the listview

        Dim cmd As SqlCommand = Nothing
        Dim cnn As SqlConnection = Nothing
        Dim rdr As SqlDataReader = Nothing
        Dim strSQL As String

        Try
            EnableFields(True)
            txtUserID.Text = lsvUsers.SelectedItems(0).Text
            Mode = "update"
            btnSave.Enabled = True
            btnDelete.Enabled = True

            strSQL = "select "
            strSQL &= "ID, Name, Rights, Locked "
            strSQL &= "from NVUsers "
            strSQL &= "where ID = " & txtUserID.Text

            cnn = New SqlConnection(strDBConnection)
            cnn.Open()

            cmd = New SqlCommand(strSQL, cnn)
            rdr = cmd.ExecuteReader

            If rdr.Read Then
                txtUserID.Text = rdr("id").ToString
                txtUserName.Text = rdr("Name").ToString
                ' A NULL Locked value is shown as unlocked.
                If Not IsDBNull(rdr("Locked")) Then
                    If CBool(rdr("Locked")) Then
                        chkLocked.Checked = True
                    Else
                        chkLocked.Checked = False
                    End If
                Else
                    chkLocked.Checked = False
                End If
                ' intUserRights is assigned explicitly after each radio, because a radio that is
                ' already checked raises no event.
                Select Case CInt(rdr("Rights"))
                    Case 7
                        radAdmin.Checked = True
                        intUserRights = 7
                    Case 3
                        radEditor.Checked = True
                        intUserRights = 3
                    Case 1
                        radUser.Checked = True
                        intUserRights = 1
                    ' Any other code, for example 5, shows as a locked User with intUserRights 0,
                    ' so saving without touching the radios writes 0 back.
                    Case Else
                        chkLocked.Checked = True
                        radUser.Checked = True
                        intUserRights = 0
                End Select
            End If

            rdr.Close()
            cnn.Close()
            cmd.Dispose()
            cnn.Dispose()
            ' Loading the fields fired the change handlers, so the form is marked unchanged
            ' afterwards.
            bolChanged = False
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "General Error")
        Finally
            If Not rdr Is Nothing AndAlso Not rdr.IsClosed Then
                rdr.Close()
            End If
            If Not cmd Is Nothing Then cmd.Dispose()
            If Not cnn Is Nothing Then
                If cnn.State <> ConnectionState.Closed Then cnn.Close()
                cnn.Dispose()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Scans the combo items in order, treating each as a DisplayItem, and selects the first whose
    ''' ID matches; when none matches, the selection is cleared to -1.
    ''' </summary>
    Private Sub FindItemByID(ByVal cboCombo As ComboBox, ByVal intID As Integer)
        '   Purpose:    This sub searches a combobox for an item with the specified
        '               ID and selects it.

        Dim Found As Boolean
        Dim i As Integer
        Dim it As New DisplayItem

        Try
            ' For an Integer, Nothing is 0, so an ID of 0 leaves the selection untouched; any
            ' exception during the scan is swallowed.
            If intID = Nothing Then Exit Sub
            cboCombo.Refresh()
            While Found = False And i <= cboCombo.Items.Count - 1
                it = cboCombo.Items.Item(i)
                If it.ID = intID Then
                    cboCombo.SelectedIndex = i
                    Found = True
                End If
                i += 1
            End While
            If Found = False Then cboCombo.SelectedIndex = -1
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' With pending edits, Cancel or a failed validation in SaveDataFirst leaves everything as it
    ''' was; otherwise the form opens empty in Add mode.
    ''' </summary>
    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        If bolChanged Then
            If SaveDataFirst() Then
                ClearForm()
                EnableFields(True)
                btnDelete.Enabled = False
                btnSave.Enabled = True
                Mode = "Add"
            Else
                Exit Sub
            End If
        Else
            ClearForm()
            EnableFields(True)
            btnDelete.Enabled = False
            btnSave.Enabled = True
            Mode = "Add"
        End If

    End Sub
    ''' <summary>
    ''' Removes the user currently loaded in the fields; DeleteUser itself reloads the list.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        DeleteUser()
        btnNew.Enabled = True
    End Sub
    ''' <summary>
    ''' A reload clears the entry form, so pending edits are first offered for saving.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        If bolChanged Then
            If SaveDataFirst() Then
                FillUserListview()
            Else
                Exit Sub
            End If
        Else
            FillUserListview()
        End If

    End Sub
    ''' <summary>
    ''' An invalid form changes nothing. Otherwise the list is reloaded, which also clears and
    ''' disables the entry fields, whether or not the write succeeded.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        If IsValidForm() Then
            If Mode = "Add" Then
                AddUser()
            Else
                UpdateUser()
            End If
            btnNew.Enabled = True
        Else
            Exit Sub
        End If
        FillUserListview()
        bolChanged = False
    End Sub
    ''' <summary>
    ''' The event also fires when the selection becomes empty, which is ignored; after a Cancel the
    ''' fields keep the previous user even though the highlight has moved.
    ''' </summary>
    Private Sub lsvUsers_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lsvUsers.SelectedIndexChanged
        If lsvUsers.SelectedItems.Count > 0 Then
            If bolChanged Then
                If SaveDataFirst() Then
                    ClearForm()
                    PopulateForm()
                Else
                    Exit Sub
                End If
            Else
                ClearForm()
                PopulateForm()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Only the user name is required; it must contain something other than spaces.
    ''' </summary>
    Private Function IsValidForm() As Boolean
        '   Purpose:    This function checks the required fields and returns a boolean

        If txtUserName.Text.Trim = "" Then
            MsgBox("Please enter a valid value for each field.", _
            MsgBoxStyle.Exclamation, Me.Text)
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Trims the value and doubles single quotes inside a quoted literal, so " O'Neil " becomes
    ''' 'O''Neil', while a blank value becomes unquoted NULL.
    ''' </summary>
    Private Function PrepareStr(ByVal strValue As String) As String
        '   Purpose:    This function formats a string so that it can be used
        '               in an SQL update or insert statement

        If strValue.Trim = "" Then
            PrepareStr = "NULL"
        Else
            PrepareStr = "'" & strValue.Trim.Replace("'", "''") & "'"
        End If
    End Function
    ''' <summary>
    ''' Yes validates and saves in the current Mode, No discards the edits, and Cancel returns
    ''' False. A failed validation also returns False, so callers abort their action.
    ''' </summary>
    Public Function SaveDataFirst() As Boolean
        Dim ret As MsgBoxResult
        ret = MsgBox("Do you want to save the changes?", _
        MsgBoxStyle.YesNoCancel, "viewMAX Director")

        If ret = MsgBoxResult.Cancel Then
            SaveDataFirst = False
            Exit Function
        End If

        If ret = MsgBoxResult.Yes Then
            If Not IsValidForm() Then Return False
            If Mode = "Add" Then
                AddUser()
            Else
                UpdateUser()
            End If
        End If

        bolChanged = False
        SaveDataFirst = True
    End Function
    ''' <summary>
    ''' No closes without saving and Cancel keeps the form open.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Dim ret As MsgBoxResult
        If bolChanged Then
            ret = MsgBox("Do you want to save the changes?", _
            MsgBoxStyle.YesNoCancel, "viewMAX Director")
            If ret = MsgBoxResult.Cancel Then
                Exit Sub
            End If
            If ret = MsgBoxResult.Yes Then
                ' If validation fails inside btnSave_Click, the form stays open.
                btnSave_Click(sender, e)
                If bolChanged Then Exit Sub
            End If
        End If
        Me.Close()
    End Sub
    ''' <summary>
    ''' A name of only spaces still enables Save, but IsValidForm rejects it at save time.
    ''' </summary>
    Private Sub txtUserName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtUserName.TextChanged
        If txtUserName.Text = "" Then
            btnSave.Enabled = False
        Else
            btnSave.Enabled = True
        End If
        bolChanged = True
    End Sub
    Private Sub chkLocked_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLocked.CheckedChanged
        bolChanged = True
    End Sub
    Private Sub radUser_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radUser.CheckedChanged
        ' The rights value is kept in intUserRights by these handlers rather than read from the
        ' radio buttons at save time.
        intUserRights = 1
        bolChanged = True
    End Sub

    Private Sub radEditor_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radEditor.CheckedChanged
        intUserRights = 3
        bolChanged = True
    End Sub

    Private Sub radAdmin_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radAdmin.CheckedChanged
        intUserRights = 7
        bolChanged = True
    End Sub

    Private Sub btnGetUser_Click(sender As System.Object, e As System.EventArgs) Handles btnGetUser.Click
        ' Setting the name fires TextChanged, which marks the form as changed.
        txtUserName.Text = GetUserName()
    End Sub
    ''' <summary>
    ''' Returns the Windows account name of the running process with any domain prefix removed:
    ''' "SERVER\account" yields "account", and a name with no backslash gives IndexOf -1, so
    ''' Substring(0) returns it whole.
    ''' </summary>
    Public Function GetUserName() As String
        Dim currentPrincipal As WindowsPrincipal
        Dim LoginName As String
        Dim intPos As Integer

        currentPrincipal = New WindowsPrincipal(WindowsIdentity.GetCurrent())
        LoginName = currentPrincipal.Identity.Name
        intPos = LoginName.IndexOf("\")

        GetUserName = LoginName.Substring(intPos + 1)
    End Function

End Class
