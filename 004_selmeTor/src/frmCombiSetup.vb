''' <summary>
''' Maintains room combinations in SQL Server: rows of NVCombis with a name, order and remark, each
''' linked to rooms of NVRoom through NVCombiRooms rows. Selecting a row in lsvCombis loads it
''' through PopulateForm and FillRoomListview. Save dispatches on Mode to AddCombi or UpdateCombi,
''' and both end by calling WriteSelectedRooms to rewrite the link rows from lsvRooms. The fields
''' bolChanged, Mode, intCombiID and bolSaveFailed are shared state: DataChanged sets bolChanged,
''' New, Refresh and list selection ask first through SaveDataFirst, and Close asks with its own
''' prompt. Each database method opens its own connection and builds SQL text by concatenation, with
''' PrepareStr quoting text values, and errors are shown in message boxes, so callers learn of a
''' failed save only through bolSaveFailed.
''' </summary>
Public Class frmCombiSetup

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Set when the user edits the name, the description or the room combo, and cleared after loads
    ''' and saves so that filling the form from code does not count as an edit.
    ''' </summary>
    Private bolChanged As Boolean = False
    Private HasConnected As Boolean = False
    ''' <summary>
    ''' "Add" makes Save insert. Any other value, including the lowercase "update" set by
    ''' PopulateForm, makes Save update. ClearForm replaces the initial value during Load.
    ''' </summary>
    Private Mode As String = "Update"
    ''' <summary>
    ''' AddCombi and UpdateCombi return nothing, so their catch blocks set this flag; callers reset
    ''' it before saving and read it afterwards.
    ''' </summary>
    Private bolSaveFailed As Boolean = False
    Private intRoomID As Integer = 0
    ''' <summary>
    ''' ID of the combination being edited. It is set by the list selection or by the identity
    ''' returned in AddCombi, and FillRoomListview, PopulateForm and WriteSelectedRooms use it to
    ''' pick rows.
    ''' </summary>
    Private intCombiID As Integer = 0
    ''' <summary>
    ''' Read from frmMain once, when this form instance is created.
    ''' </summary>
    Private strDBConnection As String = frmMain.strDBConnection

    Private Sub frmClusterSetup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Initial state code
        EnableFields(False)
        FillCombiListview()
        ' Filling the room combo selects its first entry, which raises DataChanged, so the flag is
        ' cleared after loading.
        bolChanged = False
    End Sub

    Private Sub FillCombiListview()
        'Purpose fill listview with combinations

        Dim Command As SqlClient.SqlCommand = Nothing
        Dim Conn As SqlClient.SqlConnection
        Dim Reader As SqlClient.SqlDataReader = Nothing
        Dim strQuery As String
        Dim Combi As ListViewItem

        ' ClearForm also reloads the room combo, so each list refresh rereads NVRoom as well.
        ClearForm()
        EnableFields(False)
        btnNew.Enabled = True
        btnSave.Enabled = False
        btnDelete.Enabled = False

        Try
            strQuery = "select "
            strQuery &= "ID, Name, cOrder, Remark "
            strQuery &= "from NVCombis "
            strQuery &= "order by cOrder, Name "

            Conn = New SqlClient.SqlConnection(strDBConnection)
            Conn.Open()
            Command = New SqlClient.SqlCommand(strQuery, Conn)
            Reader = Command.ExecuteReader()

            lsvCombis.Items.Clear()

            ' SubItems(0) is the item's own text, so each Add creates the slot after the one being
            ' written. The ID, Name, cOrder and Remark end up in subitems 0 to 3, with one empty
            ' subitem after them. The selection handler parses the ID from the item text.
            While Reader.Read()
                Combi = New ListViewItem
                Combi.Text = Reader("ID").ToString()

                Combi.SubItems.Add("")
                Combi.SubItems(0).Text = Reader("ID").ToString()

                Combi.SubItems.Add("")
                Combi.SubItems(1).Text = Reader("Name").ToString()

                Combi.SubItems.Add("")
                Combi.SubItems(2).Text = Reader("cOrder").ToString()

                Combi.SubItems.Add("")
                Combi.SubItems(3).Text = Reader("Remark").ToString()

                lsvCombis.Items.Add(Combi)
            End While
            If lsvCombis.Items.Count > 0 Then
                lsvCombis.Enabled = True
                ' Select focuses the list without selecting a row, so no record loads until the
                ' user picks one.
                lsvCombis.Select()
            End If
            Reader.Close()
            Conn.Close()
            Command.Dispose()
            Conn.Dispose()
        Catch Ex As Exception
            MsgBox(Ex.ToString, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub
    Private Sub FillRoomCombo()
        'Purpose fill Room listview from database

        Dim Command As SqlClient.SqlCommand = Nothing
        Dim Conn As SqlClient.SqlConnection
        Dim Reader As SqlClient.SqlDataReader = Nothing
        Dim Room As DisplayItem

        Dim strQuery As String
        Try

            Conn = New SqlClient.SqlConnection(strDBConnection)
            Conn.Open()

            strQuery = "select "
            strQuery &= "ID, Name "
            strQuery &= "from NVRoom "
            ' Rooms with a nonzero Hide are not offered for adding. FillRoomListview still shows
            ' them if they are already linked, because its join has no such filter.
            strQuery &= "where Hide = 0 "
            strQuery &= "order by Name "

            Command = New SqlClient.SqlCommand(strQuery, Conn)
            Reader = Command.ExecuteReader()

            cboRooms.Items.Clear()

            While Reader.Read()
                ' Each entry keeps the display name and the numeric ID together, and btnAddRoom
                ' reads the ID back from the entry.
                Room = New DisplayItem(Reader("Name").ToString, CInt(Reader("ID")))
                cboRooms.Items.Add(Room)
            End While

            Reader.Close()
            Conn.Close()
            Command.Dispose()
            Conn.Dispose()


            If cboRooms.Items.Count > 0 Then
                ' Setting SelectedIndex raises the combo's SelectedIndexChanged, which DataChanged
                ' handles by setting bolChanged.
                cboRooms.SelectedIndex = 0
                cboRooms.Enabled = True
            Else
                cboRooms.Enabled = False
            End If
        Catch Ex As Exception
            Console.WriteLine(Ex.ToString)
            MsgBox(Ex.ToString, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub
    Private Sub ClearRoomListview()
        'Purpose reinit coulumn heaading
        Dim Column1 As ColumnHeader
        Dim Column2 As ColumnHeader
        Try
            ' Clear on a ListView removes the columns as well as the items, so both headers are
            ' rebuilt each time.
            lsvRooms.Clear()
            Column1 = New ColumnHeader
            Column2 = New ColumnHeader
            With Column1
                .Text = "ID"
                .TextAlign = HorizontalAlignment.Left
                ' A width of zero hides the ID column but keeps it as subitem 0, where
                ' WriteSelectedRooms reads the room ID.
                .Width = 0
            End With
            With Column2
                .Text = "Room"
                .TextAlign = HorizontalAlignment.Left
                .Width = 128
            End With
            lsvRooms.Columns.Add(Column1)
            lsvRooms.Columns.Add(Column2)
        Catch Ex As Exception
            Console.WriteLine(Ex.ToString)
            MsgBox(Ex.ToString, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub
    Private Sub FillRoomListview()
        'Purpose fill Room listview from database

        Dim Command As SqlClient.SqlCommand = Nothing
        Dim Conn As SqlClient.SqlConnection
        Dim Reader As SqlClient.SqlDataReader = Nothing
        Dim Room As ListViewItem
        Dim strQuery As String

        Try
            ClearRoomListview()
            Conn = New SqlClient.SqlConnection(strDBConnection)
            Conn.Open()

            strQuery = "select "
            strQuery &= "NVRoom.ID as RoomID, NVRoom.Name as RoomName "
            strQuery &= "from NVCombiRooms "
            strQuery &= "inner join NVRoom "
            strQuery &= "on NVRoom.ID = NVCombiRooms.NVRoomID "
            ' The join yields one row per link, so a room linked twice to the same combination
            ' appears twice.
            strQuery &= "where NVCombiID = " & intCombiID.ToString & " "

            Command = New SqlClient.SqlCommand(strQuery, Conn)
            Reader = Command.ExecuteReader()

            lsvRooms.Items.Clear()

            While Reader.Read()
                Room = New ListViewItem
                Room.Text = Reader("RoomID").ToString()

                Room.SubItems.Add("")
                ' This uses the same layout as the combination list: subitem 0 holds the room ID
                ' and subitem 1 holds the name.
                Room.SubItems(0).Text = Reader("RoomID").ToString()

                Room.SubItems.Add("")
                Room.SubItems(1).Text = Reader("RoomName").ToString()

                lsvRooms.Items.Add(Room)
            End While
            If lsvRooms.Items.Count > 0 Then
                lsvRooms.Enabled = True
                lsvRooms.Select()
            End If
            Reader.Close()
            Conn.Close()
            Command.Dispose()
            Conn.Dispose()
        Catch Ex As Exception
            Console.WriteLine(Ex.ToString)
            MsgBox(Ex.ToString, MsgBoxStyle.Critical, "General Error")
        End Try

    End Sub

    Private Sub ClearForm()
        txtCombiID.Text = ""
        txtCombiName.Text = ""
        txtCombiDescription.Text = ""
        intRoomID = 0
        ClearRoomListview()
        FillRoomCombo()
        Mode = "Add"
        ' This must stay after FillRoomCombo, whose default selection sets bolChanged through
        ' DataChanged.
        bolChanged = False
    End Sub

    Private Sub EnableFields(ByVal State As Boolean)
        ' Disabling the panel also disables the controls inside it, so one call locks or unlocks
        ' the editor.
        panRight.Enabled = State
    End Sub

    Private Sub AddCombi()
        Dim Command As SqlClient.SqlCommand = Nothing
        Dim Conn As New SqlClient.SqlConnection
        Dim strQuery As String

        Try
            ' Both statements run as one batch. ExecuteScalar returns the first column of the
            ' first row, which is the id of the row just inserted, found through @@IDENTITY.
            strQuery = "insert "
            strQuery &= "NVCombis(Name, cOrder, Remark) "
            strQuery &= "values("
            strQuery &= PrepareStr(txtCombiName.Text) & ", "
            ' CInt throws on an empty or non-numeric order such as "2a", and the catch then sets
            ' bolSaveFailed. A value of "2.6" is rounded and stored as 3.
            strQuery &= CStr(CInt(txtCombiOrder.Text)) & ", "
            strQuery &= PrepareStr(txtCombiDescription.Text) & "); "
            strQuery &= "select id FROM NVCombis WHERE id = @@IDENTITY"

            Conn = New SqlClient.SqlConnection(strDBConnection)
            Conn.Open()
            Command = New SqlClient.SqlCommand(strQuery, Conn)
            ' intCombiID must be set before WriteSelectedRooms, which writes the links under that
            ' ID.
            intCombiID = CInt(Command.ExecuteScalar)
            ' WriteSelectedRooms handles its own errors, so a failure there does not set
            ' bolSaveFailed.
            WriteSelectedRooms()
            Command.Dispose()
        Catch Ex As Exception
            Console.WriteLine(Ex.ToString)
            frmMain.LogMessage("ERROR > " & Ex.ToString)
            bolSaveFailed = True
            MsgBox(Ex.ToString, MsgBoxStyle.Critical, "General Error")
        Finally
            If Not Command Is Nothing Then
                Command.Dispose()
            End If
            If Not Conn Is Nothing Then
                If Not Conn.State = ConnectionState.Closed Then
                    Conn.Close()
                End If
                Conn.Dispose()
            End If
        End Try
    End Sub

    Private Sub UpdateCombi()
        Dim Command As SqlClient.SqlCommand = Nothing
        Dim strQuery As String
        Dim intAffected As Integer

        Try
            strQuery = "update "
            strQuery &= "NVCombis set "
            strQuery &= "Name = " & PrepareStr(txtCombiName.Text) & ", "
            ' Unlike AddCombi, the order goes through PrepareStr and is sent as quoted text. For
            ' example, " 4 " becomes '4', and a blank order becomes NULL.
            strQuery &= "cOrder = " & PrepareStr(txtCombiOrder.Text) & ", "
            strQuery &= "Remark = " & PrepareStr(txtCombiDescription.Text) & " "
            ' The row key comes from the text box that PopulateForm filled. A blank box makes CInt
            ' throw, which sets bolSaveFailed.
            strQuery &= "where ID = " & CStr(CInt(txtCombiID.Text))

            Dim Conn As New SqlClient.SqlConnection(strDBConnection)
            Conn.Open()
            Command = New SqlClient.SqlCommand(strQuery, Conn)
            intAffected = Command.ExecuteNonQuery()
            ' Zero affected rows is reported but not treated as a failed save: the room links are
            ' still rewritten and bolSaveFailed stays False.
            If Not intAffected = 1 Then
                MsgBox("Update Failed.", MsgBoxStyle.Critical, "Update")
            End If
            ' WriteSelectedRooms uses intCombiID, which was set when the row was selected, not the
            ' text box.
            Call WriteSelectedRooms()
            Conn.Close()
            Command.Dispose()
            Conn.Dispose()
        Catch Ex As Exception
            Console.WriteLine(Ex.ToString)
            bolSaveFailed = True
            MsgBox(Ex.ToString, MsgBoxStyle.Critical, "General Error")
        End Try

    End Sub

    Private Sub DeleteCombi()
        Dim Command As SqlClient.SqlCommand = Nothing
        Dim intAffected As Integer
        Dim strQuery As String
        Try
            Dim Conn As New SqlClient.SqlConnection(strDBConnection)
            Conn.Open()

            ' Link rows are deleted before the combination row, so no NVCombiRooms row is left
            ' pointing at the removed ID.
            strQuery = "delete "
            strQuery &= "from NVCombiRooms "
            strQuery &= "where NVCombiID = " & CStr(CInt(txtCombiID.Text))
            Command = New SqlClient.SqlCommand(strQuery, Conn)
            Command.ExecuteNonQuery()

            strQuery = "delete "
            strQuery &= "from NVCombis "
            strQuery &= "where ID = " & CStr(CInt(txtCombiID.Text))
            Command = New SqlClient.SqlCommand(strQuery, Conn)
            intAffected = Command.ExecuteNonQuery()
            If Not intAffected = 1 Then
                MsgBox("Delete Failed. Room combination ID " & txtCombiID.Text & " not found.", MsgBoxStyle.Critical, "Delete")
            End If
            Conn.Close()
            Command.Dispose()
            Conn.Dispose()

            ' Refreshing also clears the editor through ClearForm.
            Call FillCombiListview()

        Catch Ex As Exception
            Console.WriteLine(Ex.ToString)
            MsgBox(Ex.ToString, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the stored room set instead of comparing it with the old one: every link for
    ''' intCombiID is deleted, then one row is inserted per list entry, all over a single
    ''' connection.
    ''' </summary>
    Private Sub WriteSelectedRooms()
        Dim Command As SqlClient.SqlCommand = Nothing
        Dim intRow As Integer
        Dim intRoomID As Integer
        Dim strQuery As String
        Try
            Dim Conn As New SqlClient.SqlConnection(strDBConnection)
            Conn.Open()

            'Delete all rows for given combination
            strQuery = "delete "
            strQuery &= "from NVCombiRooms "
            strQuery &= "where NVCombiID = " & CStr(intCombiID) & " "
            Command = New SqlClient.SqlCommand(strQuery, Conn)
            Command.ExecuteNonQuery()

            'Then insert all rows for given combination
            For intRow = 0 To lsvRooms.Items.Count - 1
                ' Rows from both FillRoomListview and btnAddRoom hold the room ID in subitem 0. An
                ' empty list leaves the combination with no rooms, and a room listed twice is
                ' inserted twice.
                intRoomID = CType(lsvRooms.Items.Item(intRow).SubItems(0).Text, Integer)

                strQuery = "insert "
                strQuery &= "NVCombiRooms ("
                strQuery &= "NVCombiID, NVRoomID ) "
                strQuery &= "values("
                strQuery &= CStr(intCombiID) & ", "
                strQuery &= CStr(intRoomID) & " "
                strQuery &= ") "

                Command = New SqlClient.SqlCommand(strQuery, Conn)
                Command.ExecuteNonQuery()
            Next
            Conn.Close()
            Conn.Dispose()
        Catch Ex As Exception
            Console.WriteLine(Ex.ToString)
            MsgBox(Ex.ToString, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub

    Private Sub PopulateForm()
        Dim strQuery As String
        Dim Command As SqlClient.SqlCommand = Nothing
        Dim Conn As SqlClient.SqlConnection
        Dim Reader As SqlClient.SqlDataReader = Nothing

        Try
            EnableFields(True)
            ' Any value other than "Add" makes the next Save run UpdateCombi.
            Mode = "update"
            btnSave.Enabled = True
            btnDelete.Enabled = True
            Conn = New SqlClient.SqlConnection(strDBConnection)
            Conn.Open()

            strQuery = "select "
            strQuery &= "ID, Name, cOrder, Remark "
            strQuery &= "from NVCombis "
            strQuery &= "where ID = " & CStr(intCombiID)

            Command = New SqlClient.SqlCommand(strQuery, Conn)
            Reader = Command.ExecuteReader()

            ' If no row matches, the text boxes keep their previous values.
            If Reader.Read() Then
                txtCombiID.Text = Reader("ID").ToString()
                txtCombiName.Text = Reader("Name").ToString()
                txtCombiOrder.Text = Reader("cOrder").ToString()
                txtCombiDescription.Text = Reader("Remark").ToString()
            End If
            Reader.Close()
            Conn.Close()
            Command.Dispose()
            Conn.Dispose()
            FillRoomListview()
            ' Filling the text boxes fires TextChanged and so DataChanged. Clearing the flag here
            ' keeps a freshly loaded record from counting as edited.
            bolChanged = False
        Catch Ex As SqlClient.SqlException
            Console.WriteLine(Ex.ToString)
            MsgBox(Ex.ToString, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub

    ''' <summary>
    ''' Finds the row whose subitem 0 equals intID and returns the text of column intColumn. It
    ''' returns Nothing for ID 0 and "-" when no row matches. For example, ID 7 with column 1 on
    ''' lsvRooms gives that room's name.
    ''' </summary>
    Private Function FindPositionByID(ByVal lsvListview As ListView, ByVal intID As Integer, ByVal intColumn As Integer) As String
        Dim intRow As Integer

        If intID = 0 Then
            Return Nothing
        End If

        lsvListview.Refresh()

        For intRow = 0 To lsvListview.Items.Count - 1
            If intID = CInt(lsvListview.Items(intRow).SubItems(0).Text) Then
                Return lsvListview.Items(intRow).SubItems(intColumn).Text
            End If
        Next
        Return "-"
    End Function

    ''' <summary>
    ''' Selects the first combo entry whose DisplayItem.ID equals intID, or sets the index to -1
    ''' when none matches. An ID of 0 leaves the selection as it is.
    ''' </summary>
    Private Sub FindItemByID(ByVal cboCombo As ComboBox, ByVal intID As Integer)
        If intID = 0 Then Exit Sub

        Dim intRow As Integer
        Dim bolFound As Boolean
        Dim Item As DisplayItem = New DisplayItem

        cboCombo.Refresh()

        While bolFound = False And intRow <= cboCombo.Items.Count - 1
            Item = CType(cboCombo.Items(intRow), DisplayItem)
            If Item.ID = intID Then
                cboCombo.SelectedIndex = intRow
                bolFound = True
            End If
            intRow = intRow + 1
        End While
        If Not bolFound Then
            cboCombo.SelectedIndex = -1
        End If
    End Sub

#Region "Button Code"

    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click

        'Purpose load form with default data for new Room

        If bolChanged Then
            ' A Cancel, a failed validation or a failed save keeps the current record on screen.
            If Not SaveDataFirst() Then
                Exit Sub
            End If
        End If
        ClearForm()
        EnableFields(True)
        btnDelete.Enabled = False
        btnSave.Enabled = True
        Mode = "Add"
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        If Not IsValidForm() Then
            Exit Sub
        End If
        If lsvRooms.Items.Count = 1 Then
        End If
        bolSaveFailed = False
        If Mode = "Add" Then
            AddCombi()
        Else
            UpdateCombi()
        End If
        ' On failure the list is not refreshed and bolChanged stays True, so the user's entries
        ' remain for correction.
        If bolSaveFailed Then Exit Sub
        ' The refresh also clears the editor, so no record is loaded after a save.
        FillCombiListview()
        bolChanged = False
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        If bolChanged Then
            If Not SaveDataFirst() Then
                Exit Sub
            End If
        End If
        FillCombiListview()
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        ' This runs without a confirmation prompt and without checking bolChanged, so pending
        ' edits to the record are dropped.
        DeleteCombi()
        ClearForm()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Dim Response As MsgBoxResult
        If bolChanged Then
            Response = MsgBox("Do you want to save the changes?", MsgBoxStyle.YesNoCancel, "belvaRa Director")
            If Response = MsgBoxResult.Cancel Then
                Exit Sub
            ElseIf Response = MsgBoxResult.Yes Then
                ' btnSave_Click leaves bolChanged True when validation or the save fails, which
                ' keeps the form open. Answering No closes without saving.
                btnSave_Click(sender, e)
                If bolChanged Then Exit Sub
            End If
        End If
        Me.Close()
    End Sub

#End Region

#Region "Listview and Combobox Control Code"

    Private Sub lsvCombis_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lsvCombis.SelectedIndexChanged
        ' A ListView raises this event when the old row is deselected and again when the new one
        ' is selected. The first raise prompts, and once SaveDataFirst clears bolChanged the
        ' second does not prompt again.
        If bolChanged Then
            If Not SaveDataFirst() Then
                Exit Sub
            End If
        End If
        ' While no row is selected, as during deselection, nothing is loaded.
        If lsvCombis.SelectedItems.Count > 0 Then
            ' The item text holds the combination ID written by FillCombiListview.
            intCombiID = CInt(lsvCombis.SelectedItems.Item(0).Text)
            btnSave.Enabled = True
            PopulateForm()
        End If
    End Sub

#End Region

#Region "User Modified Data Code"

    ''' <summary>
    ''' txtCombiOrder and the room list are not wired here, so changing only those leaves bolChanged
    ''' False and no save prompt appears.
    ''' </summary>
    Private Sub DataChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCombiName.TextChanged, txtCombiDescription.TextChanged, cboRooms.SelectedIndexChanged
        bolChanged = True
    End Sub

    ''' <summary>
    ''' Trims the value, doubles each single quote and wraps the result in quotes for use in SQL
    ''' text. A blank value becomes the bare keyword NULL. For example, " Main's hall " becomes
    ''' 'Main''s hall'.
    ''' </summary>
    Private Function PrepareStr(ByVal strValue As String) As String
        If strValue.Trim = "" Then
            Return "NULL"
        Else
            Return "'" & strValue.Trim.Replace("'", "''") & "'"
        End If
    End Function

    Private Function IsValidForm() As Boolean
        ' Only the name is required; the order and the description may be blank at this point.
        If txtCombiName.Text.Trim = "" Then
            MsgBox("Please enter a valid value for each field.", MsgBoxStyle.Exclamation, Me.Text)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Yes saves, No discards, Cancel aborts. Returns False on Cancel or when the save fails its
    ''' check or the database, and clears bolChanged otherwise.
    ''' </summary>
    Private Function SaveDataFirst() As Boolean
        Dim Response As MsgBoxResult

        Response = MsgBox("Do you want to save the changes?", MsgBoxStyle.YesNoCancel, "belvaRa Director")
        If Response = MsgBoxResult.Cancel Then
            Return False
        ElseIf Response = MsgBoxResult.Yes Then
            If Not IsValidForm() Then Return False
            bolSaveFailed = False
            ' This uses the same Mode dispatch as btnSave_Click, but the combination list is not
            ' refreshed afterwards.
            If Mode = "Add" Then
                AddCombi()
            Else
                UpdateCombi()
            End If
            If bolSaveFailed Then Return False
        End If
        bolChanged = False
        Return True
    End Function

#End Region

#Region "Room Methods"

    Private Sub btnAddRoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddRoom.Click
        Dim NewRoom As ListViewItem
        ' Nothing is added while no room is selected in the combo.
        If Not cboRooms.SelectedIndex < 0 Then
            NewRoom = New ListViewItem()
            ' SubItems(0) is the item text, so the next assignment replaces this index with the
            ' room ID. The ID column then matches the rows from FillRoomListview.
            NewRoom.Text = cboRooms.SelectedIndex.ToString()

            NewRoom.SubItems.Add("")
            NewRoom.SubItems(0).Text = CType(cboRooms.Items(cboRooms.SelectedIndex), DisplayItem).ID.ToString()

            NewRoom.SubItems.Add("")
            NewRoom.SubItems(1).Text = CType(cboRooms.Items(cboRooms.SelectedIndex), DisplayItem).Value.ToString()

            ' The room is only added to the list. Nothing reaches the database until Save runs
            ' WriteSelectedRooms.
            lsvRooms.Items.Add(NewRoom)
        End If
    End Sub

    Private Sub btnRemoveRoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveRoom.Click
        Dim RoomItem As ListViewItem
        For Each RoomItem In lsvRooms.SelectedItems
            ' Removal changes only the list; the stored links change on the next save.
            lsvRooms.Items.Remove(RoomItem)
        Next
        btnRemoveRoom.Enabled = False
    End Sub

    Private Sub lsvRooms_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lsvRooms.SelectedIndexChanged
        If lsvRooms.SelectedItems.Count > 0 Then
            ' Remove is enabled only while at least one room row is selected.
            btnRemoveRoom.Enabled = True
        Else
            btnRemoveRoom.Enabled = False
        End If
    End Sub

#End Region

End Class
