' Maintains groups in the NVGroups table and each group's ordered room list in NVGroupsRooms
' through one form. Picking a row in the group list sets intGroupID, and PopulateForm then loads
' that row and its rooms into the edit panel. Edits raise bolChanged, so moving to another group,
' starting a new one, cancelling or closing first asks whether to save. Saving follows Mode: "Add"
' inserts a row and captures its new ID, and any other value updates the row. Either path then
' rewrites the room links from lstRooms, storing each room's list position as its order.
Imports System.Data.SqlClient


Public Class frmGroupSetup

    Private HasConnected As Boolean = False
    ''' <summary>
    ''' Shared initializer, so the connection string is read once when the class is first used and
    ''' later changes to frmMain's value are not seen here.
    ''' </summary>
    Private Shared strDBConnection As String = frmMain.strDBConnection
    ''' <summary>
    ''' Set by DataChanged and by the room combo; cleared by ClearForm, PopulateForm and
    ''' SaveDataFirst. While it is True, New, Cancel, a group selection and Close all prompt before
    ''' continuing.
    ''' </summary>
    Private bolChanged As Boolean
    ''' <summary>
    ''' ID of the group being edited, 0 for a new one. AddGroup replaces it with the inserted row's
    ''' ID so WriteSelectedRooms links rooms to that row.
    ''' </summary>
    Private intGroupID As Integer = 0
    Private intSelectedRoomID As Integer = 0
    ''' <summary>
    ''' Either "Add" or "update"; only an exact "Add" takes the insert path, and anything else
    ''' updates.
    ''' </summary>
    Private Mode As String = "Add"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' bolChanged is reset last because filling the controls fires their change handlers, which set
    ''' it.
    ''' </summary>
    Private Sub frmGroupSetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ClearForm()
        EnableFields(False)
        FillGroupListview()

        btnNew.Enabled = True
        btnRemove.Enabled = False

        bolChanged = False

    End Sub

    ''' <summary>
    ''' Returns the panel to a blank "Add" state without touching button or panel enablement.
    ''' bolChanged is cleared after FillRoomCombo because that method's preselection of index 1
    ''' fires cboSelectRoom_SelectedIndexChanged and the text resets fire DataChanged.
    ''' </summary>
    Private Sub ClearForm()

        intGroupID = 0
        txtID.Text = ""
        txtName.Text = ""
        txtDisplayName.Text = ""
        txtDefaultText.Text = ""
        txtText.Text = ""
        nudOrder.Value = 0
        lstRooms.Items.Clear()

        FillRoomCombo()


        chkHide.Checked = False
        chkSortAlphabetical.Checked = False

        Mode = "Add"
        bolChanged = False

    End Sub

    Private Sub EnableFields(ByVal State As Boolean)

        panGroup.Enabled = State

    End Sub

    ''' <summary>
    ''' Reloads every group ordered by GroupOrder, then Name, and resets the panel to disabled and
    ''' blank. Each item's Text is the group ID, which the selection handler and PopulateForm read
    ''' back.
    ''' </summary>
    Private Sub FillGroupListview()

        ClearForm()
        EnableFields(False)

        btnNew.Enabled = True
        btnSave.Enabled = False
        btnDelete.Enabled = False

        Try
            Dim lvi As ListViewItem
            Dim strSQL As String

            strSQL = "select "
            strSQL += "ID, Name, DisplayName, Hide, SortAlphabetical,"
            strSQL += "DefaultText, SortAlphabetical, GroupOrder, Description "
            strSQL += "from NVGroups "
            strSQL += "order by GroupOrder, Name "

            Using sqlConn As New SqlConnection(strDBConnection)
                sqlConn.Open()
                Using sqlCmd As New SqlCommand(strSQL, sqlConn)
                    Using sqlRead As SqlDataReader = sqlCmd.ExecuteReader

                        lsvGroups.Items.Clear()

                        While sqlRead.Read

                            lvi = New ListViewItem
                            lvi.Text = sqlRead("ID").ToString
                            ' SubItems(0) is the item's own text, so after these steps the columns
                            ' read ID, Name, DisplayName, followed by one empty trailing subitem.
                            lvi.SubItems.Add("")
                            lvi.SubItems(0).Text = sqlRead("ID").ToString
                            lvi.SubItems.Add("")
                            lvi.SubItems(1).Text = sqlRead("Name").ToString
                            lvi.SubItems.Add("")
                            lvi.SubItems(2).Text = sqlRead("DisplayName").ToString

                            lsvGroups.Items.Add(lvi)

                        End While

                        ' Select() gives the list view focus; it does not select any item.
                        If lsvGroups.Items.Count > 0 Then lsvGroups.Select()

                    End Using
                End Using
            End Using

        Catch excError As Exception

            Console.WriteLine(excError.ToString)
            MsgBox(excError.ToString, MsgBoxStyle.Critical, "General Error")

        End Try

    End Sub

    ''' <summary>
    ''' Lists visible rooms (Hide = 0) in DispOrder behind a "--- none ---" entry with ID 0. With at
    ''' least one real room, the first real room is preselected and Add is enabled; with none, only
    ''' the placeholder remains and Add is disabled.
    ''' </summary>
    Private Sub FillRoomCombo()


        Try

            Dim strSQL As String
            Dim sqlConn As SqlConnection
            Dim sqlCmd As SqlCommand
            Dim sqlRead As SqlDataReader

            Dim oItem As DisplayItem

            strSQL = "select "
            strSQL += "ID, Name "
            strSQL += "from NVRoom "
            strSQL += "where Hide = 0 "
            strSQL += "order by DispOrder "

            sqlConn = New SqlConnection(strDBConnection)
            sqlConn.Open()
            sqlCmd = New SqlCommand(strSQL, sqlConn)
            sqlRead = sqlCmd.ExecuteReader

            cboSelectRoom.Text = ""
            cboSelectRoom.Items.Clear()

            ' The placeholder has ID 0, which FindItemByID treats as "no selection" and never
            ' searches for.
            oItem = New DisplayItem("--- none ---", 0)
            cboSelectRoom.Items.Add(oItem)

            While sqlRead.Read

                oItem = New DisplayItem(sqlRead("Name").ToString, CInt(sqlRead("ID")))
                cboSelectRoom.Items.Add(oItem)

            End While

            sqlRead.Close()
            sqlConn.Close()
            sqlCmd.Dispose()
            sqlConn.Dispose()

            If cboSelectRoom.Items.Count > 1 Then
                cboSelectRoom.SelectedIndex = 1
                btnAdd.Enabled = True
            Else
                btnAdd.Enabled = False
            End If

        Catch excError As Exception

            MsgBox(excError.ToString, MsgBoxStyle.Critical, "General Error")

        End Try

    End Sub

    ''' <summary>
    ''' Loads the rooms linked to intGroupID in RoomOrder, so the caller must set intGroupID first.
    ''' Because WriteSelectedRooms stores each list index as RoomOrder, this reproduces the saved
    ''' order. Hidden rooms still appear here because no Hide filter is applied.
    ''' </summary>
    Private Sub FillRoomList()

        Try

            Dim strSQL As String
            Dim sqlConn As SqlConnection
            Dim sqlCmd As SqlCommand
            Dim sqlRead As SqlDataReader

            Dim oItem As DisplayItem

            strSQL = "select "
            strSQL += "NVRoom.ID as RoomID, NVRoom.Name RoomName "
            strSQL += "from NVRoom, NVGroupsRooms "
            strSQL += "where NVRoom.ID = NVGroupsRooms.NVRoomID "
            strSQL += "and NVGroupID = " & intGroupID & " "
            strSQL += "order by NVGroupsRooms.RoomOrder "

            sqlConn = New SqlConnection(strDBConnection)
            sqlConn.Open()
            sqlCmd = New SqlCommand(strSQL, sqlConn)
            sqlRead = sqlCmd.ExecuteReader

            lstRooms.Items.Clear()

            While sqlRead.Read

                oItem = New DisplayItem(sqlRead("RoomName").ToString, CInt(sqlRead("RoomID")))
                lstRooms.Items.Add(oItem)

            End While

            sqlRead.Close()
            sqlConn.Close()
            sqlCmd.Dispose()
            sqlConn.Dispose()

        Catch excError As Exception

            MsgBox(excError.ToString, MsgBoxStyle.Critical, "General Error")

        End Try


    End Sub

    ''' <summary>
    ''' Inserts the group, reads back its identity and then writes its room links.
    ''' </summary>
    Private Sub AddGroup()

        If Not IsValidForm() Then Exit Sub

        Dim bolHide, bolSortAlphabetical As Boolean
        If chkHide.Checked Then
            bolHide = True
        Else
            bolHide = False
        End If

        If chkSortAlphabetical.Checked Then
            bolSortAlphabetical = True
        Else
            bolSortAlphabetical = False
        End If

        Try

            Dim strSQL As String
            Dim sqlConn As SqlConnection
            Dim sqlCmd As SqlCommand

            strSQL = "insert "
            strSQL += "NVGroups(Name, DisplayName, Hide, DefaultText, SortAlphabetical, GroupOrder, Description) "
            strSQL += "values("
            strSQL += "@Name, "
            strSQL += "@DisplayName, "
            ' In VB, CInt(True) is -1 and CInt(False) is 0, so those literals go into the SQL text
            ' for Hide and SortAlphabetical.
            strSQL += CInt(bolHide) & ", "
            strSQL += "@DefaultText, "
            strSQL += CInt(bolSortAlphabetical) & ", "
            strSQL += nudOrder.Value & ", "
            strSQL += "@Description "
            strSQL += "); "
            ' The second statement returns the new row's ID. ExecuteScalar yields that first
            ' column of the first row, and it is converted into intGroupID, which
            ' WriteSelectedRooms depends on.
            strSQL += "select id FROM NVGroups WHERE id = @@IDENTITY"

            sqlConn = New SqlConnection(strDBConnection)
            sqlConn.Open()
            sqlCmd = New SqlCommand(strSQL, sqlConn)
            sqlCmd.Parameters.AddWithValue("@Name", txtName.Text)
            sqlCmd.Parameters.AddWithValue("@DisplayName", txtDisplayName.Text)
            sqlCmd.Parameters.AddWithValue("@DefaultText", txtDefaultText.Text)
            ' Description passes through PrepareStr, so a blank value is stored as NULL and other
            ' values are trimmed; the other text fields are stored exactly as typed.
            sqlCmd.Parameters.AddWithValue("@Description", PrepareStr(txtText.Text))
            intGroupID = sqlCmd.ExecuteScalar

            sqlConn.Close()
            sqlCmd.Dispose()
            sqlConn.Dispose()

            ' Runs after this connection is closed, because WriteSelectedRooms opens its own.
            WriteSelectedRooms()

        Catch excError As Exception

            Console.WriteLine(excError.ToString)
            MsgBox(excError.ToString, MsgBoxStyle.Critical, "General Error")

        End Try

    End Sub

    ''' <summary>
    ''' Updates the row whose ID is in txtID, then replaces that group's room links with the current
    ''' contents of lstRooms. txtID and intGroupID both come from the same list selection, set by
    ''' the selection handler and PopulateForm.
    ''' </summary>
    Private Sub UpdateGroup()

        If Not IsValidForm() Then Exit Sub

        Dim bolHide, bolSortAlphabetical As Boolean
        If chkHide.Checked Then
            bolHide = True
        Else
            bolHide = False
        End If

        If chkSortAlphabetical.Checked Then
            bolSortAlphabetical = True
        Else
            bolSortAlphabetical = False
        End If

        Try

            Dim strSQL As String
            Dim sqlConn As SqlConnection
            Dim sqlCmd As SqlCommand

            strSQL = "update "
            strSQL += "NVGroups set "
            strSQL += "Name = @Name, "
            strSQL += "DisplayName = @DisplayName, "
            strSQL += "Hide = " & CInt(bolHide) & ", "
            strSQL += "DefaultText = @DefaultText, "
            strSQL += "SortAlphabetical = " & CInt(bolSortAlphabetical) & ", "
            strSQL += "GroupOrder = " & nudOrder.Value & ", "
            strSQL += "Description = @Description "
            strSQL += "where ID = " & CInt(txtID.Text)


            sqlConn = New SqlConnection(strDBConnection)
            sqlConn.Open()
            sqlCmd = New SqlCommand(strSQL, sqlConn)
            sqlCmd.Parameters.AddWithValue("@Name", txtName.Text)
            sqlCmd.Parameters.AddWithValue("@DisplayName", txtDisplayName.Text)
            sqlCmd.Parameters.AddWithValue("@DefaultText", txtDefaultText.Text)
            sqlCmd.Parameters.AddWithValue("@Description", PrepareStr(txtText.Text))

            sqlCmd.ExecuteNonQuery()

            ' All existing links are removed first so WriteSelectedRooms can reinsert the list
            ' with fresh RoomOrder values 0, 1, 2… and leave no stale rows.
            strSQL = "delete "
            strSQL += "from NVGroupsRooms "
            strSQL += "where NVGroupID = " & intGroupID

            sqlConn = New SqlConnection(strDBConnection)
            sqlConn.Open()
            sqlCmd = New SqlCommand(strSQL, sqlConn)

            sqlCmd.ExecuteNonQuery()


            WriteSelectedRooms()

            sqlConn.Close()
            sqlCmd.Dispose()
            sqlConn.Dispose()

        Catch excError As Exception

            excError.ToString()

            MsgBox(excError.ToString, MsgBoxStyle.Critical, "General Error")

        End Try
    End Sub

    ''' <summary>
    ''' Deletes the link rows before the group row, on one connection and keyed by txtID, so no
    ''' NVGroupsRooms rows remain for a removed group. It then reloads the list, which also clears
    ''' and disables the panel.
    ''' </summary>
    Private Sub DeleteGroup()

        Dim strSQL As String

        Dim intCount As Integer

        Try

            Using sqlConn As New SqlConnection(strDBConnection)
                sqlConn.Open()

                strSQL = "delete "
                strSQL += "from NVGroupsRooms "
                strSQL += "where NVGroupID = " & CInt(txtID.Text)
                Using sqlCmd As New SqlCommand(strSQL, sqlConn)
                    intCount += sqlCmd.ExecuteNonQuery()
                End Using

                strSQL = "delete "
                strSQL += "from NVGroups "
                strSQL += "where ID = " & CInt(txtID.Text)
                Using sqlCmd As New SqlCommand(strSQL, sqlConn)
                    intCount += sqlCmd.ExecuteNonQuery()
                End Using
            End Using

            FillGroupListview()

        Catch excError As Exception

            MsgBox(excError.ToString, MsgBoxStyle.Critical, "General Error")

        End Try

    End Sub

    ''' <summary>
    ''' Switches the panel to editing the selected group: it enables the fields, sets Mode to
    ''' "update" and turns on Save and Delete. It then reads the row whose ID is the selected item's
    ''' Text. The NULL checks below map a missing Hide or SortAlphabetical to unchecked and a
    ''' missing GroupOrder to 0.
    ''' </summary>
    Private Sub PopulateForm()

        Dim strSQL As String
        Dim sqlConn As SqlConnection
        Dim sqlCmd As SqlCommand
        Dim sqlRead As SqlDataReader

        Try

            EnableFields(True)

            Mode = "update"

            btnSave.Enabled = True
            btnDelete.Enabled = True

            strSQL = "select "
            strSQL += "ID, Name, DisplayName, Hide, DefaultText, SortAlphabetical, GroupOrder, Description "
            strSQL += "from NVGroups "
            strSQL += "where ID = " & lsvGroups.SelectedItems(0).Text

            sqlConn = New SqlConnection(strDBConnection)
            sqlConn.Open()
            sqlCmd = New SqlCommand(strSQL, sqlConn)
            sqlRead = sqlCmd.ExecuteReader

            If sqlRead.Read Then

                txtID.Text = sqlRead("ID").ToString
                txtName.Text = sqlRead("Name").ToString
                txtDisplayName.Text = sqlRead("DisplayName").ToString
                txtDefaultText.Text = sqlRead("DefaultText").ToString

                If Not IsDBNull(sqlRead("Hide")) Then
                    If CBool(sqlRead("Hide")) = True Then
                        chkHide.Checked = True
                    Else
                        chkHide.Checked = False
                    End If
                Else
                    chkHide.Checked = False
                End If

                If Not IsDBNull(sqlRead("SortAlphabetical")) Then
                    If CBool(sqlRead("SortAlphabetical")) = True Then
                        chkSortAlphabetical.Checked = True
                    Else
                        chkSortAlphabetical.Checked = False
                    End If
                Else
                    chkSortAlphabetical.Checked = False
                End If

                If Not IsDBNull(sqlRead("GroupOrder")) Then
                    ' A stored GroupOrder outside nudOrder's Minimum..Maximum range makes this
                    ' assignment throw, which sends control to the catch with the form only partly
                    ' filled.
                    nudOrder.Value = CDec(sqlRead("GroupOrder"))
                Else
                    nudOrder.Value = 0
                End If

                txtText.Text = sqlRead("Description").ToString

            End If

            sqlRead.Close()
            sqlConn.Close()
            sqlCmd.Dispose()
            sqlConn.Dispose()

            ' Room loading uses intGroupID, which the selection handler set before calling here.
            FillRoomList()

            ' Cleared only after every control is filled, since each assignment above can fire
            ' DataChanged.
            bolChanged = False

        Catch excError As Exception

            MsgBox(excError.ToString, MsgBoxStyle.Critical, "General Error")

        End Try

    End Sub

    ''' <summary>
    ''' Scans the combo items in order, casting each to DisplayItem, and selects the first whose ID
    ''' matches. If none matches, the selection is set to -1; an intID of 0 returns early and leaves
    ''' the selection unchanged. Any exception is swallowed.
    ''' </summary>
    Private Sub FindItemByID(ByVal cboCombo As ComboBox, ByVal intID As Integer)

        Try

            If intID = 0 Then Exit Sub

            Dim x As Integer
            Dim found As Boolean
            Dim oItem As New DisplayItem

            cboCombo.Refresh()

            x = 0
            While found = False And x <= cboCombo.Items.Count - 1

                oItem = cboCombo.Items(x)

                If oItem.ID = intID Then
                    cboCombo.SelectedIndex = x
                    found = True
                End If

                x = x + 1

            End While

            If found = False Then cboCombo.SelectedIndex = -1

        Catch excError As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Marks the form changed and caches the chosen room's ID; -1 occurs when the combo is cleared.
    ''' </summary>
    Private Sub cboSelectRoom_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSelectRoom.SelectedIndexChanged

        bolChanged = True

        If cboSelectRoom.SelectedIndex <> -1 Then

            intSelectedRoomID = CType(cboSelectRoom.Items(cboSelectRoom.SelectedIndex), DisplayItem).ID

        End If

    End Sub

    ''' <summary>
    ''' After unsaved edits are saved or discarded, this opens a blank, enabled panel in Add mode.
    ''' Cancel or a failed validation in SaveDataFirst leaves everything as it was.
    ''' </summary>
    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click

        If bolChanged Then
            If Not SaveDataFirst() Then Exit Sub
        End If

        ClearForm()
        EnableFields(True)

        btnDelete.Enabled = False
        btnSave.Enabled = True

        Mode = "Add"

    End Sub

    ''' <summary>
    ''' Acts on the group in txtID; no save prompt is shown because the row is being removed.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click

        DeleteGroup()
        btnNew.Enabled = True

    End Sub

    ''' <summary>
    ''' Wired to btnCancel. After any save prompt, reloading the list discards the panel's contents
    ''' and returns it to the disabled blank state.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        If bolChanged Then
            If Not SaveDataFirst() Then Exit Sub
        End If

        FillGroupListview()

    End Sub

    ''' <summary>
    ''' Validation runs here so that an invalid form never reaches ClearForm. This keeps bolChanged
    ''' True in that case, and btnClose_Click relies on it to abort closing.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        If Not IsValidForm() Then Exit Sub

        If Mode = "Add" Then
            AddGroup()
        Else
            UpdateGroup()
        End If

        ClearForm()
        btnNew.Enabled = True
        FillGroupListview()

    End Sub

    ''' <summary>
    ''' SelectedIndexChanged also fires when the old item is deselected; the count check ignores
    ''' that half.
    ''' </summary>
    Private Sub lsvGroups_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lsvGroups.SelectedIndexChanged

        If lsvGroups.SelectedItems.Count > 0 Then

            If bolChanged Then
                If Not SaveDataFirst() Then Exit Sub
            End If

            intGroupID = CInt(lsvGroups.SelectedItems(0).Text)
            PopulateForm()

        End If

    End Sub

    ''' <summary>
    ''' Requires non-empty Name and DisplayName, checked in that order. The first empty field is
    ''' highlighted and the check stops there. For example, with both empty only Name turns coral. A
    ''' whitespace-only value passes because it is compared to "" untrimmed.
    ''' </summary>
    Private Function IsValidForm() As Boolean

        If txtName.Text = "" Then
            MsgBox("Please enter a valid value for each field.", MsgBoxStyle.Exclamation, Me.Text)
            txtName.BackColor = System.Drawing.Color.LightCoral
            Return False
        Else
            txtName.BackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Window)
        End If

        If txtDisplayName.Text = "" Then
            MsgBox("Please enter a valid value for each field.", MsgBoxStyle.Exclamation, Me.Text)
            txtDisplayName.BackColor = System.Drawing.Color.LightCoral
            Return False
        Else
            txtDisplayName.BackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Window)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Returns Object so DBNull.Value can go to AddWithValue as NULL. For example, "  note "
    ''' becomes "note" and "   " becomes DBNull.
    ''' </summary>
    Private Function PrepareStr(ByVal strValue As String) As Object
        If strValue.Trim = "" Then Return DBNull.Value
        Return strValue.Trim
    End Function

    ''' <summary>
    ''' Returns False for Cancel and for a form that fails its check. Yes saves and No discards.
    ''' </summary>
    Public Function SaveDataFirst() As Boolean

        Dim intAnswer As Integer = MsgBox("Do you want to save the changes?", MsgBoxStyle.YesNoCancel, "belvaRa Director")
        If intAnswer = MsgBoxResult.Cancel Then Return False

        ' On Yes this returns True even if the insert or update hit an error, because those
        ' methods catch and report their own exceptions.
        If intAnswer = MsgBoxResult.Yes Then

            If Not IsValidForm() Then Return False
            If Mode = "Add" Then
                AddGroup()
            Else
                UpdateGroup()
            End If

        End If

        bolChanged = False

        Return True

    End Function

    ''' <summary>
    ''' A successful save ends in ClearForm, which clears bolChanged. If validation fails in
    ''' btnSave_Click, bolChanged stays True and the close is abandoned.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        If bolChanged Then
            Dim intAnswer As Integer = MsgBox("Do you want to save the changes?", MsgBoxStyle.YesNoCancel, "belvaRa Director")
            If intAnswer = MsgBoxResult.Cancel Then Exit Sub
            If intAnswer = MsgBoxResult.Yes Then
                btnSave_Click(sender, e)
                If bolChanged Then Exit Sub
            End If
        End If

        Me.Close()

    End Sub

    ''' <summary>
    ''' Inserts one link row per lstRooms entry, using intGroupID and the entry's index as
    ''' RoomOrder. For example, three rooms give orders 0, 1 and 2. A room added twice gets two
    ''' rows, and an empty list inserts nothing.
    ''' </summary>
    Private Sub WriteSelectedRooms()

        Dim strSQL As String
        Dim sqlConn As SqlConnection
        Dim intRoomID, intLoop As Integer
        Dim sqlCmd As SqlCommand

        Try

            sqlConn = New SqlConnection(strDBConnection)
            sqlConn.Open()

            For intLoop = 0 To lstRooms.Items.Count - 1

                intRoomID = CType(lstRooms.Items(intLoop), DisplayItem).ID

                strSQL = "insert "
                strSQL += "NVGroupsRooms ("
                strSQL += "NVGroupID, NVRoomID, RoomOrder ) "
                strSQL += "values("
                strSQL += intGroupID & ", "
                strSQL += intRoomID & ", "
                strSQL += intLoop & " "
                strSQL += ") "

                sqlCmd = New SqlCommand(strSQL, sqlConn)

                sqlCmd.ExecuteNonQuery()

            Next

            sqlConn.Close()
            sqlConn.Dispose()

        Catch excError As Exception

            Console.WriteLine(excError.ToString)
            MsgBox(excError.ToString, MsgBoxStyle.Critical, "General Error")

        End Try

    End Sub

    ''' <summary>
    ''' One handler for the edit controls; any change in these marks the form as needing a save.
    ''' </summary>
    Private Sub DataChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudOrder.TextChanged, txtName.TextChanged, txtDisplayName.TextChanged, txtText.TextChanged, chkHide.CheckedChanged, chkSortAlphabetical.CheckedChanged

        bolChanged = True

    End Sub

    ''' <summary>
    ''' Copies the selected combo entry into lstRooms as a new DisplayItem with the same ID and
    ''' text. Nothing prevents the same room from being added more than once.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click

        Dim intID As Integer = CType(cboSelectRoom.Items(cboSelectRoom.SelectedIndex), DisplayItem).ID
        Dim strName As String = CType(cboSelectRoom.Items(cboSelectRoom.SelectedIndex), DisplayItem).Value.ToString
        Dim oItem As New DisplayItem(strName, intID)

        lstRooms.Items.Add(oItem)

    End Sub

    ''' <summary>
    ''' Remove is disabled afterwards because the selection is gone; only
    ''' lstRooms_SelectedIndexChanged enables it again.
    ''' </summary>
    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click

        lstRooms.Items.Remove(lstRooms.Items(lstRooms.SelectedIndex))
        btnRemove.Enabled = False

    End Sub

    ''' <summary>
    ''' Keeps Remove enabled only while a room in the list is selected.
    ''' </summary>
    Private Sub lstRooms_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstRooms.SelectedIndexChanged

        If lstRooms.SelectedIndex > -1 Then
            btnRemove.Enabled = True
        Else
            btnRemove.Enabled = False
        End If

    End Sub

End Class
