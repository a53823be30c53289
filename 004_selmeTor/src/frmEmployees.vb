' Manages the NVCustomers table through one form: a list view shows each customer's ID and Name,
' selecting a row loads its details and large image into the edit panel, and New, Save and Delete
' write changes back through SqlClient commands. The Mode field links the two halves: New sets it
' to "Add", loading a row sets it to "update", and Save inserts only when it equals "Add",
' otherwise updating the row whose ID is in txtID. Each database routine opens its own connection
' from the string copied from frmMain. Every completed write ends by reloading the list, which
' also clears and disables the edit panel. Images live only in picImage until saved, when they are
' re-encoded as JPEG.
Imports System.Data.SqlClient
Public Class frmEmployees
    ''' <summary>
    ''' Save compares only against "Add", so this initial "Update" and the "update" set by
    ''' PopulateForm both lead to the update path.
    ''' </summary>
    Private Mode As String = "Update"
    ''' <summary>
    ''' Holds the ID returned by the most recent insert; AddCustomer resets it to 0 first, so it
    ''' stays 0 when the insert throws.
    ''' </summary>
    Public intCustomerID As Integer = 0
    ''' <summary>
    ''' Read once when the form instance is constructed, so later changes to frmMain.strDBConnection
    ''' are not seen by this form.
    ''' </summary>
    Private strDBConnection As String = frmMain.strDBConnection

#Region "Form Events Handlers"
    ''' <summary>
    ''' FillCustomerListview already clears and disables the panel; the calls around it leave the
    ''' form opening with only the list and New active.
    ''' </summary>
    Private Sub frmCustomerManagement_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call ClearForm()
        Call FillCustomerListview()
        Call EnableFields(False)
        Me.btnNew.Enabled = True
    End Sub

    Private Sub FillCustomerListview()
        Dim dbCommand As SqlCommand = Nothing               'database command
        Dim dbConnection As SqlConnection                   'database connection
        Dim dbReader As SqlDataReader = Nothing             'data reader
        Dim sqlstr As String                                'sql statement string
        Dim liNewListItem As ListViewItem                   'new list item

        Call ClearForm()
        Call EnableFields(False)
        Me.btnNew.Enabled = True
        Me.btnSave.Enabled = False
        Me.btnDelete.Enabled = False

        Try
            ' Only ID and Name are needed for the list; ordering by Name keeps the rows
            ' alphabetical by customer name.
            sqlstr = "select "
            sqlstr &= "ID, Name "
            sqlstr &= "from NVCustomers "
            sqlstr &= "order by NVCustomers.Name "

            dbConnection = New SqlConnection(Me.strDBConnection)                'initialize db connection
            dbConnection.Open()                                                 'open connection
            dbCommand = New SqlCommand(sqlstr, dbConnection)                    'initialize command
            dbReader = dbCommand.ExecuteReader()                                'execute reader 

            Me.lsvCustomers.Items.Clear()

            Do While dbReader.Read()
                liNewListItem = New ListViewItem
                ' An item's Text is its first subitem, so after the two Add calls the row holds
                ' the ID in column 0, the Name in column 1 and an empty third subitem. The ID text
                ' is what PopulateForm later passes as @ID.
                liNewListItem.Text = dbReader.Item("ID").ToString
                liNewListItem.SubItems.Add("")
                liNewListItem.SubItems(0).Text = dbReader.Item("ID").ToString
                liNewListItem.SubItems.Add("")
                liNewListItem.SubItems(1).Text = dbReader.Item("Name").ToString
                Me.lsvCustomers.Items.Add(liNewListItem)
            Loop

            ' The list is enabled and focused only when rows came back; with an empty table it
            ' keeps whatever Enabled state it had.
            If Me.lsvCustomers.Items.Count > 0 Then
                Me.lsvCustomers.Enabled = True
                Me.lsvCustomers.Select()
            End If

            dbReader.Close()
            dbConnection.Close()
            dbCommand.Dispose()
            dbConnection.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub

    Private Sub lsvCustomers_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lsvCustomers.SelectedIndexChanged
        ' The event also fires when a selection is removed, for example as the first of two events
        ' when clicking another row, so the count check skips that empty state.
        If Me.lsvCustomers.SelectedItems.Count > 0 Then
            Call PopulateForm()
        End If
    End Sub

    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        Call ClearForm()
        Call EnableFields(True)
        Me.btnDelete.Enabled = False
        Me.btnSave.Enabled = True
        ' Marks the next Save as an insert rather than an update.
        Me.Mode = "Add"
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        ' DeleteCustomer uses txtID rather than the selected item, but both refer to the same row
        ' because selecting a row fills txtID.
        If Me.lsvCustomers.SelectedItems.Count > 0 Then
            Call DeleteCustomer()
            Call FillCustomerListview()
            Me.btnNew.Enabled = True
        Else
            MsgBox("Please Select the Entry to Delete", MsgBoxStyle.Information, "Note")
        End If
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        If Me.Mode = "Add" Then
            Call Me.AddCustomer()
        Else
            Call Me.UpdateCustomer()
        End If

        Me.btnNew.Enabled = True
    End Sub
#End Region

#Region "Form handling routines"
    Private Sub ClearForm()
        Me.txtID.Text = ""
        Me.txtLastName.Text = ""
        Me.txtPublicDisplay.Text = ""
        ' With no image in picImage, a following Save writes NULL to Image_large.
        Me.picImage.Image = Nothing
    End Sub

    Private Sub PopulateForm()
        Dim arImage() As Byte                                                   'image array

        Dim dbConnection As New System.Data.SqlClient.SqlConnection             'database connection
        Dim dbCommand As System.Data.SqlClient.SqlCommand = Nothing             'database command
        Dim dbReader As SqlDataReader = Nothing                                 'data reader
        Dim sqlstr As String                                                    'sql statement string

        Try
            Call Me.EnableFields(True)
            ' Marks the form as editing an existing row; any value other than "Add" makes Save
            ' call UpdateCustomer.
            Me.Mode = "update"
            Me.btnSave.Enabled = True
            Me.btnDelete.Enabled = True

            sqlstr = "select "
            sqlstr &= "ID, Name, PublicDisplay, Image_large, Image_small, "
            sqlstr &= "Address, City, ZIP, State, Country, URL,  "
            sqlstr &= "Contact, Department, Phone, Fax, Email "
            sqlstr &= "from NVCustomers "
            ' Only ID, Name, PublicDisplay and Image_large are copied into controls below; the
            ' remaining selected columns are not used.
            sqlstr &= "where ID = @ID"

            dbConnection.ConnectionString = Me.strDBConnection                  'initialize connection
            dbConnection.Open()                                                 'open connection
            dbCommand = New SqlCommand(sqlstr, dbConnection)                    'initialize command
            ' The selected item's Text is the ID column written by FillCustomerListview.
            dbCommand.Parameters.AddWithValue("@ID", Me.lsvCustomers.SelectedItems(0).Text)
            dbReader = dbCommand.ExecuteReader()                                'execute reader 

            If dbReader.Read() Then
                Me.txtID.Text = dbReader.Item("ID").ToString
                Me.txtLastName.Text = dbReader.Item("Name").ToString
                Me.txtPublicDisplay.Text = dbReader.Item("PublicDisplay").ToString

                Me.picImage.Image = Nothing

                If Not IsDBNull(dbReader.Item("Image_large")) Then
                    arImage = CType(dbReader.Item("Image_large"), Byte())
                    Using objStream = New System.IO.MemoryStream(arImage)
                        ' Copying into a new Bitmap detaches the image from the MemoryStream,
                        ' which the Using block disposes; a GDI+ image read from a stream needs
                        ' that stream to stay open.
                        Me.picImage.Image = New Bitmap(Bitmap.FromStream(objStream))
                        Me.picImage.Invalidate()
                    End Using
                End If
            End If

            dbReader.Close()
            dbCommand.Dispose()
        Catch ex As Exception
            ' Load errors go to the console and the frmMain log rather than a message box, and the
            ' fields stay enabled as set above.
            Console.WriteLine(ex.ToString)
            Call frmMain.LogMessage("ERROR > " & ex.ToString)
        Finally
            ' Runs on success and failure alike; the Nothing checks cover objects never created
            ' when an early step threw, and IsClosed avoids closing a reader already closed on the
            ' success path.
            If Not dbReader Is Nothing Then
                If Not dbReader.IsClosed Then dbReader.Close()
            End If
            If Not dbCommand Is Nothing Then dbCommand.Dispose()

            If Not dbConnection Is Nothing Then
                If Not dbConnection.State = ConnectionState.Closed Then dbConnection.Close()
                dbConnection.Dispose()
            End If
        End Try
    End Sub

    Private Sub EnableFields(ByVal State As Boolean)
        ' PanData is the container of the edit inputs, so toggling it enables or disables every
        ' child control together.
        Me.PanData.Enabled = State
    End Sub

    Private Sub AddCustomer()
        ' On failed validation the form, Mode and buttons stay as they are, so the user can
        ' correct the entry and press Save again.
        If Not Me.IsValidForm Then Exit Sub

        Dim objStreamLarge As New System.IO.MemoryStream                 'input stream
        Dim objStreamSmall As New System.IO.MemoryStream                 'input stream
        Dim arImageLarge() As Byte                                           'image array
        Dim arImageSmall() As Byte                                           'image array
        Dim dbCommand As System.Data.SqlClient.SqlCommand                    'database command
        Dim sqlstr As String                                                 'sql statement string

        Me.intCustomerID = 0                                                 'initialize customer id to zero

        arImageLarge = Nothing                                               'set image to nothing
        arImageSmall = Nothing                                               'set image to nothing
        dbCommand = Nothing

        Try
            Me.picImage.Invalidate()

            If Not Me.picImage.Image Is Nothing Then
                'convert large image to byte array and do not resize
                Me.picImage.Image.Save(objStreamLarge, System.Drawing.Imaging.ImageFormat.Jpeg)
                arImageLarge = objStreamLarge.ToArray()
            End If

            sqlstr = "insert "
            sqlstr &= "NVCustomers("
            sqlstr &= "Name, PublicDisplay, Image_large, Image_small "
            sqlstr &= ") "
            sqlstr &= "values("
            sqlstr &= "@Name, @PublicDisplay, @Image_large, @Image_small "
            sqlstr &= "); "
            ' The batch inserts and then selects the new row's ID through @@IDENTITY;
            ' ExecuteScalar returns the first column of that first result row.
            sqlstr &= "select ID from NVCustomers where ID = @@IDENTITY"

            Dim dbConnection As New SqlConnection(Me.strDBConnection)   'database connection
            dbConnection.Open()                                         'open connection
            dbCommand = New SqlCommand(sqlstr, dbConnection)            'initialize command

            With dbCommand
                .Parameters.Add(New SqlParameter("@Name", SqlDbType.NVarChar)).Value = Me.txtLastName.Text
                .Parameters.Add(New SqlParameter("@PublicDisplay", SqlDbType.NVarChar)).Value = Me.txtPublicDisplay.Text

                'large image
                If Not arImageLarge Is Nothing Then
                    ' The size is the exact byte count; when no image is present, the
                    ' SqlBinary.Null branch stores a database NULL.
                    .Parameters.Add(New SqlParameter("@Image_large", SqlDbType.Image, arImageLarge.Length)).Value = arImageLarge
                Else
                    .Parameters.Add(New SqlParameter("@Image_large", SqlDbType.Image)).Value = System.Data.SqlTypes.SqlBinary.Null
                End If

                'small image
                If Not arImageSmall Is Nothing Then
                    .Parameters.Add(New SqlParameter("@Image_small", SqlDbType.Image, arImageSmall.Length)).Value = arImageSmall
                Else
                    .Parameters.Add(New SqlParameter("@Image_small", SqlDbType.Image)).Value = System.Data.SqlTypes.SqlBinary.Null
                End If
            End With

            Me.intCustomerID = CInt(dbCommand.ExecuteScalar())

            dbConnection.Close()
            dbCommand.Dispose()
            dbConnection.Dispose()

            ' Reloading the list also clears and disables the panel; Save stays disabled until a
            ' row is selected or New is pressed.
            Call Me.ClearForm()
            Call Me.FillCustomerListview()

            objStreamLarge.Close()
            objStreamLarge = Nothing
            objStreamSmall.Close()
            objStreamSmall = Nothing
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub

    Private Sub UpdateCustomer()
        'check validity of form
        If Not Me.IsValidForm Then Exit Sub

        Dim objStreamLarge As New System.IO.MemoryStream                 'input stream
        Dim arImageLarge() As Byte                                           'image array
        Dim dbCommand As System.Data.SqlClient.SqlCommand = Nothing          'database command
        Dim sqlstr As String                                                 'sql statement string
        Dim intTemp As Integer                                               'temporary integer

        Dim dbConnection As New SqlConnection()                     'database connection

        arImageLarge = Nothing                                      'set image to nothing

        Try
            dbConnection.ConnectionString = Me.strDBConnection      'initialize connection
            dbConnection.Open()                                     'open connection

            Me.picImage.Invalidate()

            ' When picImage is empty the update stores NULL, so Remove followed by Save deletes
            ' the stored image.
            If Not Me.picImage.Image Is Nothing Then
                'convert large image to byte array and do not resize
                Me.picImage.Image.Save(objStreamLarge, System.Drawing.Imaging.ImageFormat.Jpeg)
                arImageLarge = objStreamLarge.ToArray()
            End If

            sqlstr = "update "
            sqlstr &= "NVCustomers set "
            sqlstr &= "Name = @Name, "
            sqlstr &= "PublicDisplay = @PublicDisplay, "
            sqlstr &= "Image_large = @Image_large "
            ' CInt throws on an empty or non-numeric ID, which the Catch below reports; for txtID
            ' "42" the clause is "where ID = 42".
            sqlstr &= "where ID = " & CInt(Me.txtID.Text)

            dbCommand = New SqlCommand(sqlstr, dbConnection)        'initialize command

            With dbCommand
                .Parameters.Add(New SqlParameter("@Name", SqlDbType.NVarChar)).Value = Me.txtLastName.Text
                .Parameters.Add(New SqlParameter("@PublicDisplay", SqlDbType.NVarChar)).Value = Me.txtPublicDisplay.Text

                'large image
                If Not arImageLarge Is Nothing Then
                    .Parameters.Add(New SqlParameter("@Image_large", SqlDbType.Image, arImageLarge.Length)).Value = arImageLarge
                Else
                    .Parameters.Add(New SqlParameter("@Image_large", SqlDbType.Image)).Value = System.Data.SqlTypes.SqlBinary.Null
                End If
            End With

            ' ExecuteNonQuery returns the number of rows changed; it is 0 when no row has that ID
            ' any more.
            intTemp = dbCommand.ExecuteNonQuery()

            If intTemp <> 1 Then
                MsgBox("Update Failed.", MsgBoxStyle.Critical, "Update")
            End If

            dbConnection.Close()
            dbCommand.Dispose()
            dbConnection.Dispose()

            ' The form is cleared and the list reloaded even after a failed update, so the edited
            ' values are discarded.
            Call Me.ClearForm()
            Call Me.FillCustomerListview()

            objStreamLarge.Close()
            objStreamLarge = Nothing
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub

    Private Sub DeleteCustomer()
        Dim dbCommand As SqlCommand = Nothing       'database command
        Dim intTemp As Integer                      'temporary integer
        Dim sqlstr As String                        'sql statement string

        Try
            sqlstr = "delete "
            sqlstr &= "from NVCustomers "
            ' Same CInt conversion as in UpdateCustomer; a blank ID throws and is reported by the
            ' Catch.
            sqlstr &= "where ID = " & CInt(Me.txtID.Text)

            Dim dbConnection As New SqlConnection(Me.strDBConnection)   'database connection
            dbConnection.Open()                                         'open connection

            dbCommand = New SqlCommand(sqlstr, dbConnection)            'initialize command
            intTemp = dbCommand.ExecuteNonQuery()                       'execute command

            ' A count other than 1, for example 0 when the row was already removed, is reported
            ' but the list is still refreshed.
            If intTemp <> 1 Then
                MsgBox("Delete Failed. Customer ID " & Me.txtID.Text & " not found.", MsgBoxStyle.Critical, "Delete")
            End If

            dbConnection.Close()
            dbCommand.Dispose()
            dbConnection.Dispose()

            Call FillCustomerListview()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub

    Private Function IsValidForm() As Boolean
        ' Only the Name is required, and without Trim a name of spaces passes this check.
        If Me.txtLastName.Text = "" Then
            MsgBox("Please enter a valid value for each field.", MsgBoxStyle.Exclamation, Me.Text)
            Return False
        End If

        Return True
    End Function

    Private Function PrepareStr(ByVal strValue As String) As String
        If strValue.Trim() = "" Then
            Return "NULL"
        Else
            Return "'" & strValue.Trim() & "'"
        End If
    End Function
#End Region

#Region "image handling"
    Private Sub btnSelectImageLG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectImageLG.Click
        With Me.OpenFileDialog1
            .RestoreDirectory = False
            ' A single filter entry, so FilterIndex 1 selects it.
            .Filter = "Image Files (*.bmp;*.jpg;*.gif;*.png)|*.bmp;*.jpg;*.gif;*.png"
            .FilterIndex = 1
        End With

        'show dialog and display image
        If Me.OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' The picture is only displayed; nothing reaches the database until Save.
            Me.picImage.Image = System.Drawing.Bitmap.FromFile(Me.OpenFileDialog1.FileName)
        End If
    End Sub

    Private Sub picImageLG_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picImage.Click
        Try
            Dim frmPreview As New Preview
            frmPreview.picPreview.Image = Me.picImage.Image
            frmPreview.ShowDialog()
            frmPreview.Dispose()
            ' Re-running the selection handler reloads the selected row from the database, so
            ' unsaved text or image changes are replaced by the stored values; with no selection
            ' nothing is reloaded.
            Call lsvCustomers_SelectedIndexChanged(sender, e)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnRemoveImageLG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveImageLG.Click
        ' The stored image is kept until Save writes NULL for it.
        Me.picImage.Image = Nothing
    End Sub
#End Region


    Private Sub txtName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLastName.TextChanged
        'Automatically copy last name into PublicDisplay
        If Me.txtLastName.Text.Length > 0 Then
            ' PublicDisplay follows the name only while it equals the name minus its last
            ' character, which holds while typing at the end. With Name "Smit" and PublicDisplay
            ' "Smit", typing "h" gives Left("Smith", 4) = "Smit", so PublicDisplay becomes
            ' "Smith". Once PublicDisplay is edited, for example to "Mr Smith", the match fails
            ' and syncing stops; deleting a character also breaks the match.
            If Me.txtPublicDisplay.Text = Microsoft.VisualBasic.Left(Me.txtLastName.Text, Me.txtLastName.Text.Length - 1) Then
                Me.txtPublicDisplay.Text = Me.txtLastName.Text
            End If
        End If
    End Sub

    Private Sub labHeader_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles labHeader.Click

    End Sub
End Class
