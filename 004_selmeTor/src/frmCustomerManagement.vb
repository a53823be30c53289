' Maintains the rows of the NVCustomers table through a Windows form. A list view shows the ID and
' Name of every customer, selecting one loads all its columns and its two stored images into the
' edit panel, and Save or Delete write changes back. Each database method opens its own
' SqlConnection from the connection string taken from frmMain, runs one command, and on success
' clears the form and reloads the list through FillCustomerListview. The Mode field carries state
' from the New button and PopulateForm to btnSave_Click and decides whether Save inserts or
' updates. Images move between the picture boxes and the Image_large and Image_small columns as
' PNG bytes, and an empty picture box or a NULL column maps to the other.
Imports System.IO
Imports System.Data.SqlClient

Public Class frmCustomerManagement

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Set to "Add" by btnNew_Click and to "update" by PopulateForm; btnSave_Click tests only for
    ''' the exact text "Add", so any other value, whatever its case, sends Save to UpdateCustomer.
    ''' </summary>
    Dim Mode As String = "Update"
    ''' <summary>
    ''' In the shown code this is written only by AddCustomer, with the ID of the row just inserted;
    ''' it is public so code holding the form can read it.
    ''' </summary>
    Public intCustomerID As Integer = 0
    ''' <summary>
    ''' Copied once when the form instance is constructed, so a later change to
    ''' frmMain.strDBConnection does not reach this form.
    ''' </summary>
    Dim strDBConnection As String = frmMain.strDBConnection

    ''' <summary>
    ''' Starts with an empty, locked edit panel and a filled list, so only New is usable until a
    ''' customer is selected.
    ''' </summary>
    Private Sub frmCustomerManagement_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ClearForm()
        FillCustomerListview()
        EnableFields(False)
        btnNew.Enabled = True

    End Sub

    ''' <summary>
    ''' Reloads the list view with the ID and Name of every customer, ordered by name, and resets
    ''' the form to its idle state: fields cleared, panel locked, Save and Delete off.
    ''' </summary>
    Private Sub FillCustomerListview()

        Dim cmd As SqlCommand = Nothing
        Dim cnt As SqlConnection = Nothing
        Dim rs As SqlDataReader = Nothing
        Dim item As ListViewItem
        Dim strCmd As String

        ClearForm()
        EnableFields(False)
        btnNew.Enabled = True
        btnSave.Enabled = False
        btnDelete.Enabled = False

        Try
            strCmd = "select "
            strCmd += "ID, Name "
            strCmd += "from NVCustomers "
            strCmd += "order by NVCustomers.Name "

            cnt = New SqlConnection(strDBConnection)
            cnt.Open()
            cmd = New SqlCommand(strCmd, cnt)
            rs = cmd.ExecuteReader()

            ' Reached only after the query has run, so on a database error the old rows stay in
            ' the list.
            lsvCustomers.Items.Clear()

            While rs.Read
                item = New ListViewItem
                item.Text = rs("ID").ToString
                item.SubItems.Add("")
                item.SubItems(0).Text = rs("ID").ToString
                item.SubItems.Add("")
                item.SubItems(1).Text = rs("Name").ToString
                lsvCustomers.Items.Add(item)
            End While

            ' With no rows the list keeps its current Enabled state; otherwise it is enabled and
            ' takes the focus, which does not select any item.
            If lsvCustomers.Items.Count > 0 Then
                lsvCustomers.Enabled = True
                lsvCustomers.Select()
            End If

            ' The explicit closes cover the success path; the Finally block repeats the cleanup so
            ' an exception after opening still releases the reader and the connection.
            rs.Close()
            cnt.Close()
            cmd.Dispose()
            cnt.Dispose()

        Catch ex As Exception
            ' The form stays cleared and locked from the steps above; only the error text is
            ' shown.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        Finally
            If Not rs Is Nothing AndAlso Not rs.IsClosed Then
                rs.Close()
            End If
            If Not cnt Is Nothing Then
                cnt.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' WinForms raises this event both when an item is deselected and when one is selected; the
    ''' count check skips the moment when nothing is selected, so PopulateForm can read
    ''' SelectedItems(0).
    ''' </summary>
    Private Sub lsvCustomers_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lsvCustomers.SelectedIndexChanged

        If lsvCustomers.SelectedItems.Count > 0 Then
            PopulateForm()
        End If

    End Sub

    ''' <summary>
    ''' Prepares an empty, editable panel for a new customer; setting Mode to "Add" makes the next
    ''' Save insert instead of update.
    ''' </summary>
    Private Sub btnNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNew.Click

        ClearForm()
        EnableFields(True)
        btnDelete.Enabled = False
        btnSave.Enabled = True
        Mode = "Add"

    End Sub

    ''' <summary>
    ''' A selection is needed because DeleteCustomer takes the ID from txtID, which PopulateForm
    ''' filled from that selection.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click

        If lsvCustomers.SelectedItems.Count > 0 Then
            DeleteCustomer()
            FillCustomerListview()
            btnNew.Enabled = True
        Else
            MsgBox("Please Select the Entry to Delete", MsgBoxStyle.Information, "Note")
        End If

    End Sub

    ''' <summary>
    ''' On success both paths reload the list, which disables Save; New is re-enabled in every case,
    ''' including when validation stops the save.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click

        If Mode = "Add" Then
            AddCustomer()
        Else
            UpdateCustomer()
        End If
        btnNew.Enabled = True

    End Sub

    ''' <summary>
    ''' Empties every edit box and both picture boxes; Mode is left unchanged.
    ''' </summary>
    Private Sub ClearForm()

        txtID.Text = ""
        txtName.Text = ""
        txtPublicDisplay.Text = ""
        txtAddress.Text = ""
        txtCity.Text = ""
        txtZIP.Text = ""
        txtState.Text = ""
        txtCountry.Text = ""
        txtURL.Text = ""
        txtContact.Text = ""
        txtDepartment.Text = ""
        txtPhone.Text = ""
        txtFax.Text = ""
        txtEmail.Text = ""
        ' With the images cleared, a later Save without choosing a picture stores NULL in the
        ' image column.
        picImageLG.Image = Nothing
        picImageSM.Image = Nothing

    End Sub

    ''' <summary>
    ''' Loads the selected customer's full row by ID and switches the form into edit mode: panel
    ''' unlocked, Save and Delete enabled, and Mode set so that Save runs UpdateCustomer.
    ''' </summary>
    Private Sub PopulateForm()

        Dim cnt As New SqlConnection
        Dim cmd As SqlCommand = Nothing
        Dim rs As SqlDataReader = Nothing
        Dim tmpImgByte As Byte()
        Dim strSQL As String

        Try
            EnableFields(True)
            Mode = "update"
            btnSave.Enabled = True
            btnDelete.Enabled = True

            strSQL = "select "
            strSQL += "ID, Name, PublicDisplay, Image_large, Image_small, "
            strSQL += "Address, City, ZIP, State, Country, URL,  "
            strSQL += "Contact, Department, Phone, Fax, Email "
            strSQL += "from NVCustomers "
            strSQL += "where ID = @ID"

            cnt.ConnectionString = strDBConnection
            cnt.Open()
            cmd = New SqlCommand(strSQL, cnt)
            ' The ID comes from the list item's Text set in FillCustomerListview and is sent as an
            ' int parameter.
            cmd.Parameters.Add(New SqlParameter("@ID", SqlDbType.Int)).Value = CInt(lsvCustomers.SelectedItems(0).Text)
            rs = cmd.ExecuteReader()

            If rs.Read Then
                ' ToString on a DBNull column gives an empty string, so NULL text columns show as
                ' empty boxes.
                txtID.Text = rs("ID").ToString
                txtName.Text = rs("Name").ToString
                ' PublicDisplay is assigned after Name, so whatever txtName_TextChanged copied
                ' into it is replaced by the stored value.
                txtPublicDisplay.Text = rs("PublicDisplay").ToString
                txtAddress.Text = rs("Address").ToString
                txtCity.Text = rs("City").ToString
                txtZIP.Text = rs("ZIP").ToString
                txtState.Text = rs("State").ToString
                txtCountry.Text = rs("Country").ToString
                txtURL.Text = rs("URL").ToString
                txtContact.Text = rs("Contact").ToString
                txtDepartment.Text = rs("Department").ToString
                txtPhone.Text = rs("Phone").ToString
                txtFax.Text = rs("Fax").ToString
                txtEmail.Text = rs("Email").ToString

                'clean the buffered visual image
                picImageLG.Image = Nothing

                'get the database image into the pictureBox
                If Not IsDBNull(rs("Image_large")) Then
                    ' Image.FromStream needs its stream to stay open for the image's lifetime, so
                    ' a new Bitmap copy is made before the Using block disposes the MemoryStream.
                    tmpImgByte = rs("Image_large")
                    Using MStream As New MemoryStream(tmpImgByte)
                        picImageLG.Image = New Bitmap(Image.FromStream(MStream))
                        picImageLG.Invalidate()
                    End Using
                End If

                'clean the buffered visual image
                picImageSM.Image = Nothing

                'get the database image into the pictureBox
                If Not IsDBNull(rs("Image_small")) Then
                    tmpImgByte = rs("Image_small")
                    Using MStream As New MemoryStream(tmpImgByte)
                        picImageSM.Image = New Bitmap(Image.FromStream(MStream))
                        picImageSM.Invalidate()
                    End Using
                End If

            End If

            rs.Close()
            cmd.Dispose()

        Catch ex As Exception
            ' Load errors go to the console and to frmMain.LogMessage only; the user sees no
            ' message box, and the fields may be partly filled.
            System.Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)

        Finally
            If Not rs Is Nothing AndAlso Not rs.IsClosed Then
                rs.Close()
            End If
            If Not cmd Is Nothing Then
                cmd.Dispose()
            End If
            If Not cnt Is Nothing Then
                ' cnt was created at its declaration, so it is never Nothing here; it is closed
                ' only if Open succeeded and it is still open, then disposed.
                If Not cnt.State = ConnectionState.Closed Then
                    cnt.Close()
                End If
                cnt.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' PanData holds the edit controls; disabling a container disables every control inside it, so
    ''' this one flag locks or unlocks the whole edit area.
    ''' </summary>
    Private Sub EnableFields(ByVal State As Boolean)

        PanData.Enabled = State

    End Sub

    ''' <summary>
    ''' Inserts a new NVCustomers row from the form, stores the new ID in intCustomerID, then resets
    ''' the form and reloads the list; nothing is written if the name is empty.
    ''' </summary>
    Private Sub AddCustomer()

        If Not IsValidForm() Then
            Return
        End If

        Dim picStream As New MemoryStream
        Dim picStream2 As New MemoryStream

        Dim pictureBuffer As Byte() = Nothing
        Dim pictureBuffer2 As Byte() = Nothing
        Dim cnt As SqlConnection = Nothing
        Dim cmd As SqlCommand = Nothing

        Dim strSQL As String

        Try
            picImageLG.Invalidate()
            If Not picImageLG.Image Is Nothing Then
                ' Images are always re-encoded as PNG, whatever format the file had, so the
                ' database holds PNG bytes that PopulateForm reads back through Image.FromStream.
                picImageLG.Image.Save(picStream, System.Drawing.Imaging.ImageFormat.Png)
                pictureBuffer = picStream.ToArray()
            End If

            picImageSM.Invalidate()
            If Not picImageSM.Image Is Nothing Then
                picImageSM.Image.Save(picStream2, System.Drawing.Imaging.ImageFormat.Png)
                pictureBuffer2 = picStream2.ToArray()
            End If

            strSQL = "insert "
            strSQL += "NVCustomers("
            strSQL += "Name, PublicDisplay, Image_large, Image_small, "
            strSQL += "Address, City, ZIP, State, Country, URL,  "
            strSQL += "Contact, Department, Phone, Fax, Email "
            strSQL += ") "
            strSQL += "values("
            strSQL += "@Name, @PublicDisplay, @Image_large, @Image_small, "
            strSQL += "@Address, @City, @ZIP, @State, @Country, @URL,  "
            strSQL += "@Contact, @Department, @Phone, @Fax, @Email "
            strSQL += "); "
            ' The batch returns one value: the ID of the row matching @@IDENTITY, the last
            ' identity value generated in this connection's session, which is the row just
            ' inserted.
            strSQL += "select ID from NVCustomers where ID = @@IDENTITY"

            cnt = New SqlConnection(strDBConnection)
            cnt.Open()
            cmd = New SqlCommand(strSQL, cnt)
            With cmd
                ' Text boxes are sent untrimmed, and an empty box is stored as an empty string,
                ' not as NULL.
                .Parameters.Add(New SqlParameter("@Name", SqlDbType.NVarChar)).Value = txtName.Text
                .Parameters.Add(New SqlParameter("@PublicDisplay", SqlDbType.NVarChar)).Value = txtPublicDisplay.Text
                .Parameters.Add(New SqlParameter("@Address", SqlDbType.NVarChar)).Value = txtAddress.Text
                .Parameters.Add(New SqlParameter("@City", SqlDbType.NVarChar)).Value = txtCity.Text
                .Parameters.Add(New SqlParameter("@ZIP", SqlDbType.NVarChar)).Value = txtZIP.Text
                .Parameters.Add(New SqlParameter("@State", SqlDbType.NVarChar)).Value = txtState.Text
                .Parameters.Add(New SqlParameter("@Country", SqlDbType.NVarChar)).Value = txtCountry.Text
                .Parameters.Add(New SqlParameter("@URL", SqlDbType.NVarChar)).Value = txtURL.Text
                .Parameters.Add(New SqlParameter("@Contact", SqlDbType.NVarChar)).Value = txtContact.Text
                .Parameters.Add(New SqlParameter("@Department", SqlDbType.NVarChar)).Value = txtDepartment.Text
                .Parameters.Add(New SqlParameter("@Phone", SqlDbType.NVarChar)).Value = txtPhone.Text
                .Parameters.Add(New SqlParameter("@FAX", SqlDbType.NVarChar)).Value = txtFax.Text
                .Parameters.Add(New SqlParameter("@Email", SqlDbType.NVarChar)).Value = txtEmail.Text

                ' An empty picture box leaves the buffer Nothing, and SqlBinary.Null then stores
                ' NULL in the column; a filled box sends the PNG bytes, with the parameter size
                ' set to their length.
                If Not pictureBuffer Is Nothing Then
                    .Parameters.Add(New SqlParameter("@Image_large", SqlDbType.Image, pictureBuffer.Length)).Value = pictureBuffer
                Else
                    .Parameters.Add(New SqlParameter("@Image_large", SqlDbType.Image)).Value = SqlTypes.SqlBinary.Null
                End If

                If Not pictureBuffer2 Is Nothing Then
                    .Parameters.Add(New SqlParameter("@Image_small", SqlDbType.Image, pictureBuffer2.Length)).Value = pictureBuffer2
                Else
                    .Parameters.Add(New SqlParameter("@Image_small", SqlDbType.Image)).Value = SqlTypes.SqlBinary.Null
                End If

            End With

            ' ExecuteScalar returns the first column of the first result row, which here is the
            ' new ID.
            intCustomerID = CInt(cmd.ExecuteScalar())

            cnt.Close()
            cmd.Dispose()
            cnt.Dispose()

            ' Resetting the form and reloading the list means the new customer appears in the list
            ' but is not selected.
            ClearForm()
            FillCustomerListview()
            picStream.Close()
            picStream = Nothing
            picStream2.Close()
            picStream2 = Nothing

        Catch ex As Exception
            ' ClearForm is skipped on failure, so the entered values stay on the form for another
            ' attempt.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        Finally
            If Not cmd Is Nothing Then
                cmd.Dispose()
            End If
            If Not cnt Is Nothing Then
                cnt.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Writes the form over the row whose ID is in txtID; both image columns are always
    ''' overwritten, so an image removed with a Remove button becomes NULL.
    ''' </summary>
    Private Sub UpdateCustomer()

        If Not IsValidForm() Then
            Return
        End If

        Dim picStream As New MemoryStream
        Dim picStream2 As New MemoryStream

        Dim pictureBuffer As Byte() = Nothing
        Dim pictureBuffer2 As Byte() = Nothing
        Dim cnt As New SqlConnection
        Dim cmd As SqlCommand = Nothing
        Dim intRecs As Integer
        Dim strSQL As String

        Try
            cnt.ConnectionString = strDBConnection
            cnt.Open()

            'get the picturebox image
            picImageLG.Invalidate()
            If Not picImageLG.Image Is Nothing Then
                picImageLG.Image.Save(picStream, System.Drawing.Imaging.ImageFormat.Png)
                pictureBuffer = picStream.ToArray()
            End If

            picImageSM.Invalidate()
            If Not picImageSM.Image Is Nothing Then
                picImageSM.Image.Save(picStream2, System.Drawing.Imaging.ImageFormat.Png)
                pictureBuffer2 = picStream2.ToArray()
            End If

            strSQL = "update "
            strSQL += "NVCustomers set "
            strSQL += "Name = @Name, "
            strSQL += "PublicDisplay = @PublicDisplay, "
            strSQL += "Image_Large = @Image_large, "
            strSQL += "Image_Small = @Image_small,  "
            strSQL += "Address = @Address, "
            strSQL += "City = @City, "
            strSQL += "ZIP = @ZIP, "
            strSQL += "State = @State, "
            strSQL += "Country = @Country, "
            strSQL += "URL = @URL, "
            strSQL += "Contact = @Contact, "
            strSQL += "Department = @Department, "
            strSQL += "Phone = @Phone, "
            strSQL += "Fax = @Fax, "
            strSQL += "Email = @Email "
            ' txtID was filled by PopulateForm from the database; if it is empty, CInt throws and
            ' the Catch block reports the error.
            strSQL += "where ID = " & CInt(txtID.Text)

            cmd = New SqlCommand(strSQL, cnt)
            With cmd
                .Parameters.Add(New SqlParameter("@Name", SqlDbType.NVarChar)).Value = txtName.Text
                .Parameters.Add(New SqlParameter("@PublicDisplay", SqlDbType.NVarChar)).Value = txtPublicDisplay.Text
                .Parameters.Add(New SqlParameter("@Address", SqlDbType.NVarChar)).Value = txtAddress.Text
                .Parameters.Add(New SqlParameter("@City", SqlDbType.NVarChar)).Value = txtCity.Text
                .Parameters.Add(New SqlParameter("@ZIP", SqlDbType.NVarChar)).Value = txtZIP.Text
                .Parameters.Add(New SqlParameter("@State", SqlDbType.NVarChar)).Value = txtState.Text
                .Parameters.Add(New SqlParameter("@Country", SqlDbType.NVarChar)).Value = txtCountry.Text
                .Parameters.Add(New SqlParameter("@URL", SqlDbType.NVarChar)).Value = txtURL.Text
                .Parameters.Add(New SqlParameter("@Contact", SqlDbType.NVarChar)).Value = txtContact.Text
                .Parameters.Add(New SqlParameter("@Department", SqlDbType.NVarChar)).Value = txtDepartment.Text
                .Parameters.Add(New SqlParameter("@Phone", SqlDbType.NVarChar)).Value = txtPhone.Text
                .Parameters.Add(New SqlParameter("@FAX", SqlDbType.NVarChar)).Value = txtFax.Text
                .Parameters.Add(New SqlParameter("@Email", SqlDbType.NVarChar)).Value = txtEmail.Text

                If Not pictureBuffer Is Nothing Then
                    .Parameters.Add(New SqlParameter("@Image_large", SqlDbType.Image, pictureBuffer.Length)).Value = pictureBuffer
                Else
                    .Parameters.Add(New SqlParameter("@Image_large", SqlDbType.Image)).Value = SqlTypes.SqlBinary.Null
                End If

                If Not pictureBuffer2 Is Nothing Then
                    .Parameters.Add(New SqlParameter("@Image_small", SqlDbType.Image, pictureBuffer2.Length)).Value = pictureBuffer2
                Else
                    .Parameters.Add(New SqlParameter("@Image_small", SqlDbType.Image)).Value = SqlTypes.SqlBinary.Null
                End If

            End With

            ' ExecuteNonQuery returns the number of rows changed; any count other than 1, for
            ' example 0 when the row was deleted in the meantime, is reported, and the form is
            ' still cleared and the list reloaded afterwards.
            intRecs = cmd.ExecuteNonQuery()

            If intRecs <> 1 Then
                MsgBox("Update Failed.", MsgBoxStyle.Critical, "Update")
            End If

            cnt.Close()
            cmd.Dispose()
            cnt.Dispose()

            ClearForm()
            FillCustomerListview()
            picStream.Close()
            picStream = Nothing
            picStream2.Close()
            picStream2 = Nothing

        Catch ex As Exception
            System.Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        Finally
            If Not cmd Is Nothing Then
                cmd.Dispose()
            End If
            ' cnt was created at its declaration, so it needs no Nothing check before it is
            ' disposed.
            cnt.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Removes the row whose ID is in txtID and reloads the list; a count other than 1 is reported,
    ''' with the ID in the message.
    ''' </summary>
    Private Sub DeleteCustomer()

        Dim cmd As SqlCommand = Nothing
        Dim cnt As SqlConnection = Nothing
        Dim intRecs As Integer
        Dim strCmd As String

        Try

            strCmd = "delete "
            strCmd += "from NVCustomers "
            strCmd += "where ID = " & CInt(txtID.Text)

            cnt = New SqlConnection(strDBConnection)
            cnt.Open()
            cmd = New SqlCommand(strCmd, cnt)
            intRecs = cmd.ExecuteNonQuery()
            If intRecs <> 1 Then
                MsgBox("Delete Failed. Customer ID " & txtID.Text & " not found.", MsgBoxStyle.Critical, "Delete")
            End If
            cnt.Close()
            cmd.Dispose()
            cnt.Dispose()

            FillCustomerListview()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        Finally
            If Not cmd Is Nothing Then
                cmd.Dispose()
            End If
            If Not cnt Is Nothing Then
                cnt.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Only the name is required: an empty Name stops AddCustomer and UpdateCustomer before any
    ''' stream or connection is made, while a name of spaces passes because it is compared
    ''' untrimmed.
    ''' </summary>
    Private Function IsValidForm() As Boolean

        If txtName.Text = "" Then
            MsgBox("Please enter a valid value for each field.", MsgBoxStyle.Exclamation, Me.Text)
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Turns a value into SQL literal text: blank or whitespace-only input gives the word NULL
    ''' without quotes, and other input is trimmed and wrapped in single quotes, so "  Oslo "
    ''' becomes 'Oslo'.
    ''' </summary>
    Private Function PrepareStr(ByVal strValue As String) As String

        If strValue.Trim = "" Then
            Return "NULL"
        Else
            Return "'" & strValue.Trim & "'"
        End If

    End Function

    ''' <summary>
    ''' The chosen file is copied into a new Bitmap and the loaded image is disposed by Using, so
    ''' the picture box does not keep the file open; the image reaches the database only on Save.
    ''' </summary>
    Private Sub btnSelectImageLG_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectImageLG.Click

        With OpenFileDialog1
            .RestoreDirectory = False
            .Filter = "Image Files (*.bmp;*.jpg;*.gif;*.png)|*.bmp;*.jpg;*.gif;*.png"
            .FilterIndex = 1
        End With

        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            Using img As Image = Image.FromFile(OpenFileDialog1.FileName)
                picImageLG.Image = New Bitmap(img)
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Same steps as btnSelectImageLG_Click, filling the small picture box instead.
    ''' </summary>
    Private Sub btnSelectImageSM_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectImageSM.Click

        With OpenFileDialog1
            .RestoreDirectory = False
            .Filter = "Image Files (*.bmp;*.jpg;*.gif;*.png)|*.bmp;*.jpg;*.gif;*.png"
            .FilterIndex = 1
        End With

        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            Using img As Image = Image.FromFile(OpenFileDialog1.FileName)
                picImageSM.Image = New Bitmap(img)
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Shows the small image in the Preview dialog, then re-runs the selection handler, which
    ''' reloads the selected customer from the database and so replaces any unsaved edits on the
    ''' form; any exception is caught and dropped without a message.
    ''' </summary>
    Private Sub picImageSM_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picImageSM.Click

        Try
            Dim previewImage As New Preview
            previewImage.picPreview.Image = picImageSM.Image
            previewImage.ShowDialog()
            previewImage.Dispose()
            lsvCustomers_SelectedIndexChanged(sender, e)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Same steps as picImageSM_Click, using the large image.
    ''' </summary>
    Private Sub picImageLG_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picImageLG.Click

        Try
            Dim previewImage As New Preview
            previewImage.picPreview.Image = picImageLG.Image
            previewImage.ShowDialog()
            previewImage.Dispose()
            lsvCustomers_SelectedIndexChanged(sender, e)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' With the picture cleared, the next Save stores NULL in Image_large.
    ''' </summary>
    Private Sub btnRemoveImageLG_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemoveImageLG.Click

        picImageLG.Image = Nothing

    End Sub

    ''' <summary>
    ''' With the picture cleared, the next Save stores NULL in Image_small.
    ''' </summary>
    Private Sub btnRemoveImageSM_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemoveImageSM.Click

        picImageSM.Image = Nothing

    End Sub

    ''' <summary>
    ''' Keeps PublicDisplay following Name while the user types, as long as it still equals Name
    ''' without its last character. Example: when Name goes from "Acm" to "Acme", Left("Acme", 3)
    ''' gives "Acm", so a PublicDisplay of "Acm" becomes "Acme". Once PublicDisplay is edited to
    ''' something else, or a character is deleted from Name (Left("Acm", 2) = "Ac" differs from
    ''' "Acme"), copying stops. With an empty PublicDisplay, typing the first letter matches
    ''' Left(..., 0) = "" and starts the copying.
    ''' </summary>
    Private Sub txtName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtName.TextChanged

        If txtName.Text.Length > 0 Then
            If txtPublicDisplay.Text = Strings.Left(txtName.Text, txtName.Text.Length - 1) Then
                txtPublicDisplay.Text = txtName.Text
            End If
        End If

    End Sub

End Class
