' Maintains the rooms stored in NVRoom. A list shows each room with its template, and selecting
' one loads it into the edit fields. Save inserts or updates the room from those fields, and
' Delete removes it with its dependent rows in one transaction. Shared fields carry state between
' handlers: Mode picks insert or update, bolChanged marks unsaved edits and is checked before any
' action that would discard them, and bolSaveFailed reports a failed save back to the caller. Both
' routines that reload the list or load a room reset the form first, then clear bolChanged last.
Imports System.Data.Sqlclient
Imports belvaRa_Common
Imports selmeTor.frmMain
Imports System.IO
Public Class frmRoomSetup
    ''' <summary>
    ''' Set by DataChanged and the template combo handler, and cleared by ClearForm, PopulateForm
    ''' and successful saves; New, Refresh, list selection and Close test it before discarding the
    ''' fields.
    ''' </summary>
    Dim bolChanged As Boolean
    Dim HasConnected As Boolean = False
    ''' <summary>
    ''' Template for the room being edited: -1 is the none entry and is written as NULL. ClearForm
    ''' sets 0 when the combo has no items. Any other value, including 0, is written to NVTemplateID
    ''' as it stands.
    ''' </summary>
    Dim intTemplateID As Integer = 0
    ''' <summary>
    ''' AddRoom and UpdateRoom return nothing, so callers reset this flag before the call, the catch
    ''' blocks set it, and callers read it afterwards.
    ''' </summary>
    Dim bolSaveFailed As Boolean = False
    ''' <summary>
    ''' Read from frmMain when this form instance is created; all database calls here open their own
    ''' connection with it.
    ''' </summary>
    Private strDBConnection As String = frmMain.strDBConnection
    ''' <summary>
    ''' Only the exact value "Add" selects an insert; PopulateForm sets "update", and every other
    ''' value sends saves to UpdateRoom.
    ''' </summary>
    Dim Mode As String = "Add"

    ''' <summary>
    ''' FillRoomListview already clears the form, so ClearForm runs before the combo is filled,
    ''' finds it empty and sets intTemplateID to 0. Resetting bolChanged last discards flags raised
    ''' by change events while the controls were filled.
    ''' </summary>
    Private Sub frmRoomSetup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ClearForm()
        FillRoomListview()
        FillTemplateCombo()
        EnableFields(False)
        btnNew.Enabled = True
        bolChanged = False
    End Sub

    ''' <summary>
    ''' Loads the template combo with a leading none entry at index 0 and then one entry per
    ''' NVTemplate row by name; ClearForm and PopulateForm select index 0 expecting that none entry.
    ''' </summary>
    Private Sub FillTemplateCombo()

        Dim cmdCommand As SqlCommand
        Dim cntConnection As New SqlConnection()
        cmdCommand = Nothing
        Dim drdData As SqlDataReader = Nothing

        Try
            'setup and open connection
            cntConnection.ConnectionString = strDBConnection
            cntConnection.Open()

            'setup command object
            Dim sqlSQL As String = "Select "
            sqlSQL &= "ID, Name "
            sqlSQL &= "from NVTemplate "
            sqlSQL &= "order by Name "

            cmdCommand = New SqlCommand(sqlSQL, cntConnection)
            drdData = cmdCommand.ExecuteReader

            ' Items are cleared first so a repeated call does not add the templates twice.
            cboSelectTemplate.Text = ""
            cboSelectTemplate.Items.Clear()

            ' The -1 ID of this entry is what AddRoom and UpdateRoom turn into a NULL
            ' NVTemplateID.
            Dim iItem As New DisplayItem("--- none ---", -1)
            cboSelectTemplate.Items.Add(iItem)

            While drdData.Read
                iItem = New DisplayItem(drdData.Item("Name").ToString, _
                                     CType(drdData.Item("ID"), Integer))
                cboSelectTemplate.Items.Add(iItem)
            End While

            ' Closing here is the success path; the Finally block repeats the cleanup after a
            ' failure, and the IsClosed and Nothing checks keep it from acting twice or on objects
            ' never created.
            drdData.Close()
            cmdCommand.Dispose()

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "General Error")
        Finally
            'cleaup objects
            If Not drdData Is Nothing Then
                If Not drdData.IsClosed Then drdData.Close()
            End If
            If Not cmdCommand Is Nothing Then cmdCommand.Dispose()
            If Not cntConnection Is Nothing Then
                If cntConnection.State <> ConnectionState.Closed Then
                    cntConnection.Close()
                End If
                cntConnection.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Resets every edit field to its empty default and returns to Add mode. Setting the controls
    ''' raises DataChanged and the combo handler, which set bolChanged, so it is cleared as the last
    ''' step.
    ''' </summary>
    Private Sub ClearForm()
        txtBID.Text = ""
        txtBName.Text = ""
        txtSymbol.Text = ""
        txtBText.Text = ""
        txtInterfaceID.Text = ""
        txtBDispOrder.Value = 0
        txtSize.Text = "0"
        txtStaticField1.Text = ""
        txtStaticField2.Text = ""
        txtStaticField3.Text = ""
        txtStaticField4.Text = ""
        txtStaticField5.Text = ""
        ' Goes through SetStaticImage so the previously shown bitmap is disposed.
        SetStaticImage(Nothing)
        chkHide.Checked = False
        chkMultiOccupancy.Checked = False

        ' With the combo filled, index 0 is the none entry; before FillTemplateCombo has run there
        ' are no items, so the template ID is set to 0 directly.
        If cboSelectTemplate.Items.Count > 0 Then
            cboSelectTemplate.SelectedIndex = 0
        Else
            intTemplateID = 0
            cboSelectTemplate.SelectedIndex = -1
        End If

        tbcRoom.SelectedIndex = 0
        Mode = "Add"
        bolChanged = False
    End Sub

    ''' <summary>
    ''' Turns the room's edit controls on or off together; buttons are set by the callers. txtBID is
    ''' not among them, so the room ID is never made editable here.
    ''' </summary>
    Private Sub EnableFields(ByVal State As Boolean)
        txtBName.Enabled = State
        txtBText.Enabled = State
        txtBDispOrder.Enabled = State
        txtInterfaceID.Enabled = State
        txtSymbol.Enabled = State
        txtStaticField1.Enabled = State
        txtStaticField2.Enabled = State
        txtStaticField3.Enabled = State
        txtStaticField4.Enabled = State
        txtStaticField5.Enabled = State
        ' Disabling the panel also disables the controls it contains.
        panStaticImage.Enabled = State
        txtSize.Enabled = State
        chkHide.Enabled = State
        chkMultiOccupancy.Enabled = State
        cboSelectTemplate.Enabled = State
    End Sub

    ''' <summary>
    ''' Resets the form to an empty, disabled state with only New usable. It then reloads the list
    ''' from NVRoom left-joined to NVTemplate, ordered by display order, then name. Because of the
    ''' left join, rooms without a template still appear, with an empty template column.
    ''' </summary>
    Private Sub FillRoomListview()
        'connect to the DB and load the Room Listview
        ClearForm()
        EnableFields(False)
        btnNew.Enabled = True
        btnSave.Enabled = False
        btnDelete.Enabled = False

        Dim cmdCommand As SqlCommand
        Dim cntConnection As New SqlConnection()

        cmdCommand = Nothing
        Dim drdData As SqlDataReader = Nothing

        Try
            cntConnection.ConnectionString = strDBConnection
            cntConnection.Open()

            Dim sqlSQL As String = "select "
            sqlSQL &= "NVRoom.ID, NVRoom.Name RName, NVTemplate.Name TName, Symbol "
            sqlSQL &= "from NVRoom "
            sqlSQL &= "left outer join NVTemplate "
            sqlSQL &= "on NVRoom.NVTemplateID = NVTemplate.ID "
            sqlSQL &= "order by NVRoom.DispOrder, NVRoom.Name "

            cmdCommand = New SqlCommand(sqlSQL, cntConnection)
            drdData = cmdCommand.ExecuteReader

            ' With no item selected, the list handler does nothing, so clearing the items does not
            ' load a room.
            lsvRooms.Items.Clear()

            Dim lviReturn As ListViewItem

            While drdData.Read

                ' The item Text is the room ID; PopulateForm reads SelectedItems(0).Text back as
                ' the ID to load.
                lviReturn = New ListViewItem

                'fill listview directly, population the hidden 0 column and the actual visible listview objects
                lviReturn.Text = drdData.Item("ID").ToString

                'do the hidden 0 column first
                lviReturn.SubItems.Add("")
                ' A new ListViewItem already holds sub-item 0, which is its Text. After the three
                ' Adds, the item has four sub-items: 0 the ID, 1 the name with symbol, 2 the
                ' template name, and an empty last one.
                lviReturn.SubItems(0).Text = drdData.Item("ID").ToString

                'now the two visible columns
                lviReturn.SubItems.Add("")
                ' Example: name Lobby with symbol LB shows as "Lobby (LB)"; a NULL symbol converts
                ' to an empty string and shows "Lobby ()".
                lviReturn.SubItems(1).Text = drdData.Item("RName").ToString + " (" + drdData.Item("Symbol").ToString + ")"
                lviReturn.SubItems.Add("")
                ' Rooms without a template get a NULL TName from the left join, which shows as an
                ' empty cell.
                lviReturn.SubItems(2).Text = drdData.Item("TName").ToString

                lsvRooms.Items.Add(lviReturn)
            End While

            ' Select gives the list focus only; no item is selected, so no room is loaded.
            If lsvRooms.Items.Count > 0 Then lsvRooms.Select()

            drdData.Close()
            cmdCommand.Dispose()
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "General Error")
        Finally
            'cleaup objects
            If Not drdData Is Nothing Then
                If Not drdData.IsClosed Then drdData.Close()
            End If
            If Not cmdCommand Is Nothing Then cmdCommand.Dispose()
            If Not cntConnection Is Nothing Then
                If cntConnection.State <> ConnectionState.Closed Then
                    cntConnection.Close()
                End If
                cntConnection.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Inserts a new NVRoom row from the edit fields with parameters. On success it clears the
    ''' form. Any error, including a failed CInt on the display order or size text, lands in the
    ''' catch block, which logs it, sets bolSaveFailed and shows it. IsValidForm only checks that
    ''' Size is numeric, so CInt rounds it: "2.5" is stored as 2 and "3.5" as 4.
    ''' </summary>
    Private Sub AddRoom()
        Dim bolMultiOccupancy As Boolean
        Dim hide As Integer
        Dim imagebytes() As Byte = Nothing
        'convert checkboxes
        If chkHide.Checked Then
            hide = 1
        Else
            hide = 0
        End If
        If chkMultiOccupancy.Checked Then
            bolMultiOccupancy = True
        Else
            bolMultiOccupancy = False
        End If


        Try
            ' The Using blocks close the connection and command even when the insert throws.
            Using cntConnection As New SqlConnection(strDBConnection)

                cntConnection.Open()

                Dim sqlSQL As String = "insert "
                sqlSQL &= "NVroom ("
                sqlSQL &= "Name, DispOrder, Symbol, Hide, MultiOccupancy, Description, NVTemplateID, InterfaceID, "
                sqlSQL &= "StaticField1, StaticField2, StaticField3, StaticField4, StaticField5, StaticImage, Size) "
                sqlSQL &= "values ("
                sqlSQL &= "@Name, @DispOrder, @Symbol, @Hide, @MultiOccupancy, @Description, @NVTemplateID, @InterfaceID, "
                sqlSQL &= "@StaticField1, @StaticField2, @StaticField3, @StaticField4, @StaticField5, @StaticImage, @Size) "

                Using cmdCmdText As New SqlCommand(sqlSQL, cntConnection)
                    With cmdCmdText
                        .Parameters.Add(New SqlParameter("@Name", SqlDbType.NVarChar, 60)).Value = txtBName.Text
                        ' Converts the control's Text rather than its Value; text that is not a
                        ' whole number range makes CInt throw into the catch block.
                        .Parameters.Add(New SqlParameter("@DispOrder", SqlDbType.Int)).Value = CInt(txtBDispOrder.Text)
                        .Parameters.Add(New SqlParameter("@Symbol", SqlDbType.VarChar, 3)).Value = txtSymbol.Text
                        .Parameters.Add(New SqlParameter("@Hide", SqlDbType.Int)).Value = hide
                        .Parameters.Add(New SqlParameter("@MultiOccupancy", SqlDbType.Bit)).Value = bolMultiOccupancy
                        .Parameters.Add(New SqlParameter("@Description", SqlDbType.NVarChar, 100)).Value = txtBText.Text
                        ' The none entry's -1 becomes a database NULL; every other template ID,
                        ' including 0, is sent as is.
                        If intTemplateID = -1 Then
                            .Parameters.Add(New SqlParameter("@NVTemplateID", SqlDbType.Int)).Value = SqlTypes.SqlInt16.Null
                        Else
                            .Parameters.Add(New SqlParameter("@NVTemplateID", SqlDbType.Int)).Value = intTemplateID
                        End If
                        .Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.NVarChar, 300)).Value = txtInterfaceID.Text

                        .Parameters.Add(New SqlParameter("@StaticField1", SqlDbType.NVarChar, 200)).Value = txtStaticField1.Text
                        .Parameters.Add(New SqlParameter("@StaticField2", SqlDbType.NVarChar, 200)).Value = txtStaticField2.Text
                        .Parameters.Add(New SqlParameter("@StaticField3", SqlDbType.NVarChar, 200)).Value = txtStaticField3.Text
                        .Parameters.Add(New SqlParameter("@StaticField4", SqlDbType.NVarChar, 200)).Value = txtStaticField4.Text
                        .Parameters.Add(New SqlParameter("@StaticField5", SqlDbType.NVarChar, 200)).Value = txtStaticField5.Text
                        ' The picture is always re-encoded as PNG, whatever format it was loaded
                        ' from, and the parameter size is the byte count of that PNG.
                        If picStaticImage.Image IsNot Nothing Then
                            Using ms As New MemoryStream()
                                picStaticImage.Invalidate()
                                picStaticImage.Image.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
                                imagebytes = ms.ToArray()

                                .Parameters.Add(New SqlParameter("@StaticImage", SqlDbType.Image, imagebytes.Length)).Value = imagebytes
                            End Using
                        Else
                            ' With no picture the column is written as NULL.
                            .Parameters.Add(New SqlParameter("@StaticImage", SqlDbType.Image)).Value = SqlTypes.SqlBinary.Null
                        End If
                        .Parameters.Add(New SqlParameter("@Size", SqlDbType.Int)).Value = CInt(txtSize.Text)

                        .ExecuteNonQuery()
                    End With
                End Using
            End Using


            ' On failure the form is not cleared and the error is shown.
            ClearForm()
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            LogMessage("ERROR > " + ex.ToString)
            bolSaveFailed = True
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub

    ''' <summary>
    ''' Same parameters and conversions as AddRoom, applied as an update to the room whose ID is in
    ''' txtBID. PopulateForm filled that ID, and an empty or non-numeric txtBID makes CInt throw
    ''' into the catch block. StaticImage is always overwritten, so a picture removed on screen
    ''' clears the stored one.
    ''' </summary>
    Private Sub UpdateRoom()
        Dim bolMultiOccupancy As Boolean
        Dim hide As Integer
        Dim imagebytes() As Byte = Nothing
        If chkHide.Checked Then
            hide = 1
        Else
            hide = 0
        End If
        If chkMultiOccupancy.Checked Then
            bolMultiOccupancy = True
        Else
            bolMultiOccupancy = False
        End If

        Try
            Using cntConnection As New SqlConnection(strDBConnection)
                cntConnection.Open()

                Dim sqlSQL As String = "update "
                sqlSQL &= "NVroom set "
                sqlSQL &= "Name = @Name, "
                sqlSQL &= "DispOrder = @DispOrder, "
                sqlSQL &= "Symbol = @Symbol, "
                sqlSQL &= "Hide = @Hide, "
                sqlSQL &= "MultiOccupancy = @MultiOccupancy, "
                sqlSQL &= "Description = @Description, "
                sqlSQL &= "NVTemplateID = @NVTemplateID, "
                sqlSQL &= "InterfaceID = @InterfaceID, "
                sqlSQL &= "StaticField1 = @StaticField1, "
                sqlSQL &= "StaticField2 = @StaticField2, "
                sqlSQL &= "StaticField3 = @StaticField3, "
                sqlSQL &= "StaticField4 = @StaticField4, "
                sqlSQL &= "StaticField5 = @StaticField5, "
                sqlSQL &= "StaticImage = @StaticImage, "
                sqlSQL &= "Size = @Size "
                ' CInt turns the ID text into an integer before it is appended to the SQL text.
                sqlSQL &= "where ID = " & CInt(txtBID.Text)

                Using cmdCmdText As New SqlCommand(sqlSQL, cntConnection)
                    With cmdCmdText
                        .Parameters.Add(New SqlParameter("@Name", SqlDbType.NVarChar, 60)).Value = txtBName.Text
                        .Parameters.Add(New SqlParameter("@DispOrder", SqlDbType.Int)).Value = CInt(txtBDispOrder.Text)
                        .Parameters.Add(New SqlParameter("@Symbol", SqlDbType.VarChar, 3)).Value = txtSymbol.Text
                        .Parameters.Add(New SqlParameter("@Hide", SqlDbType.Int)).Value = hide
                        .Parameters.Add(New SqlParameter("@MultiOccupancy", SqlDbType.Bit)).Value = bolMultiOccupancy
                        .Parameters.Add(New SqlParameter("@Description", SqlDbType.NVarChar, 100)).Value = txtBText.Text
                        If intTemplateID = -1 Then
                            .Parameters.Add(New SqlParameter("@NVTemplateID", SqlDbType.Int)).Value = SqlTypes.SqlInt16.Null
                        Else
                            .Parameters.Add(New SqlParameter("@NVTemplateID", SqlDbType.Int)).Value = intTemplateID
                        End If
                        .Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.NVarChar, 300)).Value = txtInterfaceID.Text

                        .Parameters.Add(New SqlParameter("@StaticField1", SqlDbType.NVarChar, 200)).Value = txtStaticField1.Text
                        .Parameters.Add(New SqlParameter("@StaticField2", SqlDbType.NVarChar, 200)).Value = txtStaticField2.Text
                        .Parameters.Add(New SqlParameter("@StaticField3", SqlDbType.NVarChar, 200)).Value = txtStaticField3.Text
                        .Parameters.Add(New SqlParameter("@StaticField4", SqlDbType.NVarChar, 200)).Value = txtStaticField4.Text
                        .Parameters.Add(New SqlParameter("@StaticField5", SqlDbType.NVarChar, 200)).Value = txtStaticField5.Text
                        If picStaticImage.Image IsNot Nothing Then
                            Using ms As New MemoryStream()
                                picStaticImage.Invalidate()
                                picStaticImage.Image.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
                                imagebytes = ms.ToArray()

                                .Parameters.Add(New SqlParameter("@StaticImage", SqlDbType.Image, imagebytes.Length)).Value = imagebytes
                            End Using
                        Else
                            .Parameters.Add(New SqlParameter("@StaticImage", SqlDbType.Image)).Value = SqlTypes.SqlBinary.Null
                        End If
                        .Parameters.Add(New SqlParameter("@Size", SqlDbType.Int)).Value = CInt(txtSize.Text)

                        ' If no row has that ID, the update affects zero rows without raising an
                        ' error, and the form is still cleared.
                        .ExecuteNonQuery()
                    End With
                End Using
            End Using

            ClearForm()
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            ' The form keeps the entries so the caller can leave the user on them after the
            ' failure.
            bolSaveFailed = True
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the room in txtBID and its dependent rows. Terminals pointing at it are reset to
    ''' room 0. Images are deleted before the info boards, because that delete finds them through a
    ''' join on NVInfoBoard and would find none once the boards are gone. Room links in NVTermiRoom
    ''' go next, and the NVRoom row goes last.
    ''' </summary>
    Private Sub DeleteRoom()
        Dim cmdCommand As SqlCommand
        Dim cntConnection As New SqlConnection()

        cmdCommand = Nothing

        Dim trnDelete As SqlTransaction = Nothing
        ' The statements below run in one transaction. If a later one fails, the earlier changes
        ' are rolled back and the error is shown.
        Try
            cntConnection.ConnectionString = strDBConnection
            cntConnection.Open()
            ' While this transaction is open, ADO.NET requires every command on the connection to
            ' be given it, which is why each SqlCommand below takes trnDelete.
            trnDelete = cntConnection.BeginTransaction()
            Dim RecordsAffected As Integer

            'set the room field to 0 in any terminals with the room we are deleting
            Dim sqlSQL As String = "update "
            sqlSQL &= "NVTerminal set "
            sqlSQL &= "NVRoomID = 0 "
            sqlSQL &= "where NVRoomID = " & CInt(txtBID.Text)

            cmdCommand = New SqlCommand(sqlSQL, cntConnection, trnDelete)
            ' The affected row count of this update is not needed, so the result is discarded.
            cmdCommand.ExecuteScalar()

            'delele images
            sqlSQL = "delete NVImages "
            sqlSQL &= "from NVImages inner join NVInfoBoard "
            sqlSQL &= "on NVImages.NVInfoBoardID = NVInfoBoard.ID "
            sqlSQL &= "where NVInfoBoard.NVRoomID = " & CInt(txtBID.Text) & " "
            cmdCommand = New SqlCommand(sqlSQL, cntConnection, trnDelete)
            ' RecordsAffected is overwritten at each step; only the value from the final NVRoom
            ' delete is checked.
            RecordsAffected = cmdCommand.ExecuteNonQuery()

            'delete Infoboards
            sqlSQL = "delete "
            sqlSQL &= "from NVInfoBoard "
            sqlSQL &= "where NVroomID = " & CInt(txtBID.Text)
            cmdCommand = New SqlCommand(sqlSQL, cntConnection, trnDelete)
            RecordsAffected = cmdCommand.ExecuteNonQuery()

            'delete from NVTermiRoom 
            sqlSQL = "delete "
            sqlSQL &= "from NVTermiRoom "
            sqlSQL &= "where NVRoomID = " & CInt(txtBID.Text)
            cmdCommand = New SqlCommand(sqlSQL, cntConnection, trnDelete)
            RecordsAffected = cmdCommand.ExecuteNonQuery()

            'delete form NVRoom
            sqlSQL = "delete "
            sqlSQL &= "from NVroom "
            sqlSQL &= "where ID = " & CInt(txtBID.Text)
            cmdCommand = New SqlCommand(sqlSQL, cntConnection, trnDelete)
            RecordsAffected = cmdCommand.ExecuteNonQuery()
            ' The row count is checked after Commit, so a room that was not found only produces a
            ' message; the earlier statements stay committed.
            trnDelete.Commit()

            ' Example: for ID 7 with no NVRoom row, the final delete returns 0 and the message
            ' names ID 7.
            If RecordsAffected <> 1 Then
                MsgBox("Delete Failed. Product ID " & txtBID.Text & " not found.", MsgBoxStyle.Critical, "Delete")
            End If
            ' Reloading the list also clears the form and disables the fields.
            FillRoomListview()
            cmdCommand.Dispose()
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            ' After Commit or a server-side rollback, the transaction's Connection is Nothing, and
            ' calling Rollback then would throw; the check avoids that.
            If trnDelete IsNot Nothing AndAlso trnDelete.Connection IsNot Nothing Then trnDelete.Rollback()
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "General Error")
        Finally
            'cleaup objects
            If Not cmdCommand Is Nothing Then cmdCommand.Dispose()
            If Not cntConnection Is Nothing Then
                If cntConnection.State <> ConnectionState.Closed Then
                    cntConnection.Close()
                End If
                cntConnection.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Loads the room whose ID is the selected item's Text into the edit fields. Before reading, it
    ''' switches to update mode and enables the fields and the Save and Delete buttons. The template
    ''' combo is reset to the none entry and moved to the room's template only when NVTemplateID is
    ''' not NULL. bolChanged is cleared at the end because the assignments raise DataChanged.
    ''' </summary>
    Private Sub PopulateForm()
        'connect to the DB and populate the form
        Dim cmdCommand As SqlCommand
        Dim cntConnection As New SqlConnection()

        cmdCommand = Nothing
        Dim drdData As SqlDataReader = Nothing

        Try
            cntConnection.ConnectionString = strDBConnection
            cntConnection.Open()
            EnableFields(True)

            Mode = "update"
            btnSave.Enabled = True
            btnDelete.Enabled = True
            ' Index 0 is the none entry, which a room with a NULL NVTemplateID keeps.
            cboSelectTemplate.SelectedIndex = 0

            Dim sqlSQL As String = "select "
            sqlSQL &= "ID, Name, DispOrder, Symbol, Hide, MultiOccupancy, Description, InterfaceID, NVTemplateID, "
            sqlSQL &= "StaticField1, StaticField2, StaticField3, StaticField4, StaticField5, StaticImage, Size "
            sqlSQL &= "from NVRoom "
            sqlSQL &= "where ID = @ID"

            cmdCommand = New SqlCommand(sqlSQL, cntConnection)
            cmdCommand.Parameters.Add(New SqlParameter("@ID", SqlDbType.Int)).Value = CInt(lsvRooms.SelectedItems(0).Text)
            drdData = cmdCommand.ExecuteReader

            ' If the room no longer exists, the fields stay as ClearForm left them, while the form
            ' stays in update mode.
            If drdData.Read Then
                txtBID.Text = drdData.Item("id").ToString
                txtBName.Text = drdData.Item("Name").ToString
                ' A NULL DispOrder makes CInt throw, and the fields after it stay unfilled.
                txtBDispOrder.Text = CInt(drdData.Item("DispOrder")).ToString
                txtSymbol.Text = drdData.Item("Symbol").ToString
                If CInt(drdData.Item("Hide")) = 1 Then
                    chkHide.Checked = True
                Else
                    chkHide.Checked = False
                End If

                ' A NULL MultiOccupancy shows as unchecked.
                If Not IsDBNull(drdData.Item("MultiOccupancy")) Then
                    If CBool(drdData.Item("MultiOccupancy")) Then
                        chkMultiOccupancy.Checked = True
                    Else
                        chkMultiOccupancy.Checked = False
                    End If
                Else
                    chkMultiOccupancy.Checked = False
                End If

                txtBText.Text = drdData.Item("Description").ToString
                txtInterfaceID.Text = drdData.Item("InterfaceId").ToString

                txtStaticField1.Text = drdData.Item("StaticField1").ToString
                txtStaticField2.Text = drdData.Item("StaticField2").ToString
                txtStaticField3.Text = drdData.Item("StaticField3").ToString
                txtStaticField4.Text = drdData.Item("StaticField4").ToString
                txtStaticField5.Text = drdData.Item("StaticField5").ToString
                SetStaticImage(Nothing)
                If Not IsDBNull(drdData.Item("StaticImage")) Then
                    Dim bytes As Byte() = CType(drdData.Item("StaticImage"), Byte())
                    ' Image.FromStream needs its stream to stay open for the image's lifetime, so
                    ' the image is copied into a new Bitmap, and both stream and source image can
                    ' be disposed.
                    Using ms As New MemoryStream(bytes)
                        Using img As System.Drawing.Image = System.Drawing.Image.FromStream(ms)
                            SetStaticImage(New Bitmap(img))
                        End Using
                        picStaticImage.Invalidate()

                    End Using
                End If
                ' A NULL Size shows as empty text, which IsValidForm then rejects as non-numeric
                ' on save.
                txtSize.Text = drdData.Item("Size").ToString
                If Not IsDBNull(drdData.Item("NVTemplateID")) Then
                    intTemplateID = CInt(drdData.Item("NVTemplateID"))
                    ' Selecting the found entry raises the combo handler, which sets intTemplateID
                    ' again from that entry.
                    FindItemByID(cboSelectTemplate, intTemplateID)
                End If
            End If

            drdData.Close()
            cmdCommand.Dispose()
            bolChanged = False

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "General Error")
        Finally
            'cleaup objects
            If Not drdData Is Nothing Then
                If Not drdData.IsClosed Then drdData.Close()
            End If
            If Not cmdCommand Is Nothing Then cmdCommand.Dispose()
            If Not cntConnection Is Nothing Then
                If cntConnection.State <> ConnectionState.Closed Then
                    cntConnection.Close()
                End If
                cntConnection.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Scans the combo for the first DisplayItem whose ID equals intID and selects it, or clears
    ''' the selection when none matches. An ID of 0 returns without changing anything, and any
    ''' exception is ignored, leaving the selection as it was. Example: with entries none(-1), A(3)
    ''' and B(8), an ID of 8 selects index 2.
    ''' </summary>
    Private Sub FindItemByID(ByVal cboCombo As ComboBox, ByVal intID As Integer)
        Dim bolFound As Boolean
        Try
            If intID = 0 Then Exit Sub
            Dim i As Integer
            Dim iItem As New DisplayItem
            cboCombo.Refresh()
            i = 0
            While Not bolFound And i <= cboCombo.Items.Count - 1
                iItem = CType(cboCombo.Items(i), DisplayItem)
                If iItem.ID = intID Then
                    cboCombo.SelectedIndex = i
                    bolFound = True
                End If
                i += 1
            End While
            If Not bolFound Then
                ' With index -1 the combo handler does not update intTemplateID, so it keeps the
                ' ID PopulateForm assigned.
                cboCombo.SelectedIndex = -1
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' If SaveDataFirst saves or discards, the form is cleared and opened for a new room; a Cancel
    ''' or failed save leaves everything as it was.
    ''' </summary>
    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        ' SaveDataFirst returns False on Cancel or when the save does not succeed.
        If bolChanged AndAlso (Not SaveDataFirst()) Then Return
        ClearForm()
        EnableFields(True)

        btnDelete.Enabled = False
        btnSave.Enabled = True
        Mode = "Add"
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        ' Deletes the room in txtBID; DeleteRoom reloads the list itself.
        DeleteRoom()
        btnNew.Enabled = True
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        ' Refresh reloads the list, which clears the form, so unsaved edits are offered for saving
        ' first.
        If bolChanged AndAlso (Not SaveDataFirst()) Then Return
        FillRoomListview()
    End Sub

    ''' <summary>
    ''' Validates, then inserts or updates according to Mode. On failure it returns with bolChanged
    ''' still set and the entries kept; btnClose relies on that to stay open. On success it reloads
    ''' the list, which clears and disables the form.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        If Not IsValidForm() Then
            Exit Sub
        End If

        bolSaveFailed = False
        If Mode = "Add" Then
            AddRoom()
        Else
            UpdateRoom()
        End If
        If bolSaveFailed Then Exit Sub

        btnNew.Enabled = True
        FillRoomListview()
        bolChanged = False
    End Sub

    Private Sub lsvRooms_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lsvRooms.SelectedIndexChanged
        ' Events with no selected item are ignored. On a Cancel, the list selection has already
        ' moved while the form keeps the earlier entries.
        If lsvRooms.SelectedItems.Count > 0 Then
            If bolChanged AndAlso (Not SaveDataFirst()) Then Exit Sub
            ClearForm()
            PopulateForm()
        End If
    End Sub

    Private Sub cboSelectTemplate_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSelectTemplate.SelectedIndexChanged
        ' Programmatic selections from ClearForm, PopulateForm and FindItemByID also land here;
        ' those callers clear bolChanged afterwards.
        bolChanged = True
        ' DisplayItem.ID holds -1 for the none entry, otherwise the NVTemplate ID.
        If cboSelectTemplate.SelectedIndex <> -1 Then intTemplateID = CType(cboSelectTemplate.Items(cboSelectTemplate.SelectedIndex), DisplayItem).ID
    End Sub

    ''' <summary>
    ''' Requires a name, a non-negative display order and numeric Size text; other fields are not
    ''' checked. Example: a Size of "12" passes, while "abc" or "" fails.
    ''' </summary>
    Private Function IsValidForm() As Boolean
        If ((txtBName.Text = "") Or Convert.ToInt32(txtBDispOrder.Value) < 0) Then
            MsgBox("Please enter a valid value for each field.", MsgBoxStyle.Exclamation, Me.Text)
            Return False
        End If
        If IsNumeric(txtSize.Text) = False Then
            MsgBox("Size must be numeric", MsgBoxStyle.Exclamation, Me.Text)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Trims the value and wraps it in single quotes, or returns the literal NULL for blank input.
    ''' Example: " Lobby " gives 'Lobby', and "   " gives NULL.
    ''' </summary>
    Private Function PrepareStr(ByVal strValue As String) As String
        If strValue.Trim = "" Then
            Return "NULL"
        Else
            Return "'" + strValue.Trim + "'"
        End If
    End Function

    ''' <summary>
    ''' Hidden and multi-occupancy exclude each other: checking Hide clears and disables the
    ''' multi-occupancy box, and unchecking re-enables it. DataChanged also handles this event.
    ''' </summary>
    Private Sub chkHide_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHide.CheckedChanged
        If chkHide.Checked Then
            chkMultiOccupancy.Checked = False
            chkMultiOccupancy.Enabled = False
        Else
            chkMultiOccupancy.Enabled = True
        End If
    End Sub

    ' Ask if the user wants to save the changes before continuing
    Public Function SaveDataFirst() As Boolean
        Dim intChoice As MsgBoxResult
        ' Yes validates and saves in the current mode, and No discards the edits. In both cases
        ' the method returns True with bolChanged cleared. A successful save here does not reload
        ' the list.
        intChoice = MsgBox("Do you want to save the changes?", MsgBoxStyle.YesNoCancel, "belvaRa Director")
        ' Cancel, or a save that does not succeed, returns False, and the caller then aborts.
        If intChoice = MsgBoxResult.Cancel Then Return False
        If intChoice = MsgBoxResult.Yes Then
            If Not IsValidForm() Then Return False
            bolSaveFailed = False
            If Mode = "Add" Then
                AddRoom()
            Else
                UpdateRoom()
            End If
            If bolSaveFailed Then Return False
        End If

        bolChanged = False
        Return True
    End Function

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' btnSave_Click clears bolChanged only after a successful save, so a flag still set after
        ' the call means the save was rejected or failed, and the form stays open.
        If bolChanged Then
            Dim intChoice As MsgBoxResult
            intChoice = MsgBox("Do you want to save the changes?", MsgBoxStyle.YesNoCancel, "belvaRa Director")
            If intChoice = MsgBoxResult.Cancel Then Exit Sub
            If intChoice = MsgBoxResult.Yes Then
                Call btnSave_Click(sender, e)
                If bolChanged Then Exit Sub
            End If
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only these five controls mark the form changed; edits to the symbol, interface ID, static
    ''' fields, size and image do not set bolChanged by themselves.
    ''' </summary>
    Private Sub DataChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBName.TextChanged, txtBText.TextChanged, txtBDispOrder.TextChanged, chkHide.CheckedChanged, chkMultiOccupancy.CheckedChanged
        bolChanged = True
    End Sub

    Private Sub btnStaticImageLoad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStaticImageLoad.Click
        With OpenFileDialog1
            .RestoreDirectory = False
            .Filter = "Image Files (*.bmp;*.jpg;*.gif;*.png)|*.bmp;*.jpg;*.gif;*.png"
            .FilterIndex = 1
        End With

        ' Nothing changes if the dialog is cancelled.
        If OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' The file is copied into a new Bitmap, so it is not kept locked.
            Using img As System.Drawing.Image = System.Drawing.Image.FromFile(OpenFileDialog1.FileName)
                SetStaticImage(New Bitmap(img))
            End Using
        End If
    End Sub

    Private Sub btnStaticImageRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStaticImageRemove.Click
        ' With no picture, the next save writes NULL to StaticImage.
        SetStaticImage(Nothing)
    End Sub

    ''' <summary>
    ''' Every picture change goes through here. The new image is assigned before the old one is
    ''' disposed, so the picture box never holds a disposed image.
    ''' </summary>
    Private Sub SetStaticImage(ByVal imgNew As System.Drawing.Image)
        Dim imgOld As System.Drawing.Image = picStaticImage.Image
        picStaticImage.Image = imgNew
        If imgOld IsNot Nothing Then imgOld.Dispose()
    End Sub
End Class
