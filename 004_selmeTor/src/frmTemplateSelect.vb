' Lists sign templates from the database in a list view and opens the designer form to add, edit
' or copy a template, or deletes a template along with its dependent rows. FillTemplateListview
' runs on load and again after each designer dialog closes or a delete finishes, so the list
' reflects any changes. Each list item's Text holds the template ID, which the update, copy and
' delete handlers read to identify the selected template. The connection string is taken from
' frmMain.
Imports System.Drawing.Imaging
Imports System.Data.SqlClient

Public Class frmTemplateSelect
    Dim HasConnected As Boolean = False

    ''' <summary>
    ''' Read once when this form is created, so a later change to frmMain's value is not seen by
    ''' this instance.
    ''' </summary>
    Dim strDBConnection As String = frmMain.strDBConnection

    Private Sub RoomSelect_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FillTemplateListview()
    End Sub

    Private Sub FillTemplateListview()
        Try
            ' Clearing first keeps repeated refreshes from duplicating rows.
            lsvTemplates.Items.Clear()
            Dim strSQL As String
            Using conn As New SqlConnection(strDBConnection)
                conn.Open()
                strSQL = "select "
                strSQL += "NVTemplate.Version TemplateVersion, NVTemplate.ID TemplateID, NVTemplate.Name TemplateName, PicSize, "
                strSQL += "NVScreenSizes.Name as SizeName "
                strSQL += "from NVTemplate, NVScreenSizes "
                ' The comma join with this condition acts as an inner join, so a template whose
                ' PicSize has no matching NVScreenSizes row is not listed.
                strSQL += "where NVTemplate.PicSize = NVScreenSizes.ID "
                strSQL += "order by TemplateName "
                Using cmd As New SqlCommand(strSQL, conn)
                    Using reader As SqlDataReader = cmd.ExecuteReader
                        While reader.Read
                            Dim itmListItem As New ListViewItem
                            ' Templates below version 3 are shaded coral and the rest light green;
                            ' for example, version 2 shows coral and version 3 shows green.
                            If CInt(reader.Item("TemplateVersion")) < 3 Then
                                itmListItem.BackColor = System.Drawing.Color.FromKnownColor(KnownColor.Coral)
                            Else
                                itmListItem.BackColor = System.Drawing.Color.FromKnownColor(KnownColor.LightGreen)
                            End If
                            itmListItem.Text = reader("TemplateID").ToString 'Hidden
                            ' SubItems(0) is the item itself, so each Add appends a blank cell
                            ' while the following assignment fills the cell before it. The columns
                            ' end up as ID, name, version and size, plus one trailing empty cell.
                            ' The update and copy handlers read the name from SubItems(1).
                            itmListItem.SubItems.Add("") 'ID
                            itmListItem.SubItems(0).Text = reader("TemplateID").ToString
                            itmListItem.SubItems.Add("") 'Name
                            itmListItem.SubItems(1).Text = reader("TemplateName").ToString
                            itmListItem.SubItems.Add("") 'Version
                            itmListItem.SubItems(2).Text = reader("TemplateVersion").ToString
                            itmListItem.SubItems.Add("") 'Size
                            itmListItem.SubItems(3).Text = reader("SizeName").ToString
                            lsvTemplates.Items.Add(itmListItem)
                        End While
                        ' The list is enabled and focused only when rows exist; an empty result
                        ' leaves its Enabled state unchanged.
                        If lsvTemplates.Items.Count > 0 Then
                            lsvTemplates.Enabled = True
                            lsvTemplates.Select()
                        End If
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' On failure the list keeps whatever rows were added before the error, and the error
            ' is logged through frmMain.
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)
        End Try
    End Sub

    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        Try
            Dim DesignTemplate As New frmDesigner
            ' With nothing selected, SelectedItems(0) throws; the Catch only writes to the
            ' console, so no designer opens.
            DesignTemplate.intTemplateID = CType(lsvTemplates.SelectedItems(0).Text, Integer)
            DesignTemplate.Mode = "Update"
            DesignTemplate.Text = lsvTemplates.SelectedItems(0).SubItems(1).Text ' Template Name
            DesignTemplate.ShowDialog()
            DesignTemplate.Dispose()
            ' The list is reloaded after the modal designer closes so edits show up.
            FillTemplateListview()
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
        End Try
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Try
            Dim DesignTemplate As New frmDesigner
            ' Add mode passes ID 0, since no existing template is loaded.
            DesignTemplate.intTemplateID = 0
            DesignTemplate.Mode = "Add"
            DesignTemplate.Text = "Create new Template"
            DesignTemplate.ShowDialog()
            DesignTemplate.Dispose()
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
        End Try
        ' This runs outside the Try, so the list is refreshed even if the designer failed.
        FillTemplateListview()
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        ' Nothing is deleted or prompted for when no row is selected.
        If lsvTemplates.SelectedItems.Count = 0 Then Exit Sub
        Dim intTemplateID As Integer = CInt(lsvTemplates.SelectedItems(0).Text)
        Dim strSQL As String
        Dim DialogBoxResult As MsgBoxResult = MsgBox("Deleting a template may cause problems with your room signage. Do you really want to continue?", MsgBoxStyle.OkCancel, "Delete Template")
        If DialogBoxResult = MsgBoxResult.Ok Then
            Try
                'Delete all associated icons & text from template first
                Using conn As New SqlConnection(strDBConnection)
                    ' The text, icon and picture rows are removed before the NVTemplate row. Each
                    ' delete is a separate command with no transaction, so a failure partway
                    ' leaves the earlier deletes applied.
                    conn.Open()
                    'text
                    strSQL = "DELETE FROM NVTempText WHERE NVTemplateID = " & intTemplateID.ToString
                    Using cmd As New SqlCommand(strSQL, conn)
                        cmd.ExecuteNonQuery()
                    End Using
                    'icon
                    strSQL = "DELETE FROM NVTempIcon WHERE NVTemplateID = " & intTemplateID.ToString
                    Using cmd As New SqlCommand(strSQL, conn)
                        cmd.ExecuteNonQuery()
                    End Using
                    'pics
                    strSQL = "DELETE FROM NVTempPic WHERE NVTemplateID = " & intTemplateID.ToString
                    Using cmd As New SqlCommand(strSQL, conn)
                        cmd.ExecuteNonQuery()
                    End Using
                    'template
                    strSQL = "DELETE FROM NVTemplate WHERE ID = " & intTemplateID.ToString
                    Using cmd As New SqlCommand(strSQL, conn)
                        cmd.ExecuteNonQuery()
                    End Using
                End Using
            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                frmMain.LogMessage("ERROR > " & ex.ToString)
            End Try
            ' The list is refreshed after a confirmed delete whether or not it succeeded.
            FillTemplateListview()
        End If
    End Sub

    Private Sub ButExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButExit.Click
        Me.Close()
    End Sub

    Private Sub btnCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopy.Click
        Try
            Dim DesignTemplate As New frmDesigner
            DesignTemplate.intTemplateID = CType(lsvTemplates.SelectedItems(0).Text, Integer)
            ' Copy mode passes the source template's ID, and the window title is prefixed with
            ' "Copy of".
            DesignTemplate.Mode = "COPY"
            DesignTemplate.Text = "Copy of " & lsvTemplates.SelectedItems(0).SubItems(1).Text ' Template Name
            DesignTemplate.ShowDialog()
            DesignTemplate.Dispose()
            FillTemplateListview()
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
        End Try
    End Sub

    Private Sub lsvTemplates_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lsvTemplates.DoubleClick
        ' Double-clicking a row behaves exactly like the update button.
        btnUpdate_Click(sender, e)
    End Sub
End Class
