' Loads, edits and saves one display template in the designer form: the template's design objects
' (a serialized object list) and its pictures are read from the database, and the background,
' pictures, text objects, colours and fonts are edited through button and list handlers. Loading
' and saving go through SQL Server, with serialized data converted from older property names
' before it is deserialized. The background is drawn into the shared objBitmap over the area Rect
' and shown through picEditor. lstObjects and lstPictures are kept in the same order as
' doaTemplate and dpaTemplate, so a list index is used directly as an index into those
' collections.
Imports System.Data.SqlClient
Imports System.IO
Imports talvaTix

Partial Public Class frmDesigner
    Inherits System.Windows.Forms.Form


#Region "Get Objects / Pictures to Template Properties for Updating / Deleting"

    ''' <summary>
    ''' Reads the TextDetails blob of one NVTemplate row, converts it to the current tag names and
    ''' deserializes it into doaTemplate. Then it wires every control currently on picEditor to
    ''' cseFocus. If no row matches, nothing is loaded but the wiring loop still runs over the
    ''' controls already present. Errors are logged, not rethrown.
    ''' </summary>
    Private Sub GetTemplateText(ByVal TemplateID As Integer)

        ' Emptied first because doaTemplate.RefreshList is expected to refill the object list from
        ' the loaded data.
        lstObjects.Items.Clear()

        Dim strSQL As String = ""

        Dim strTextDetails As String = ""

        Try
            Using conn As SqlConnection = New SqlConnection(strDBConnection)
                conn.Open()

                strSQL = "select "
                strSQL = strSQL & "ID, TextDetails "
                strSQL = strSQL & "from NVTemplate "
                strSQL = strSQL & "where ID = @ID"


                Using cmdDBa As SqlCommand = New SqlCommand(strSQL, conn)
                    ' The ID is passed as a parameter, not concatenated into the SQL text.
                    cmdDBa.Parameters.AddWithValue("@ID", TemplateID)
                    Using myReader As SqlDataReader = cmdDBa.ExecuteReader()

                        If myReader.Read Then

                            ' TextDetails is stored as varbinary, so the column value is cast
                            ' straight to a byte array; a NULL value would fail this cast and end
                            ' up in the Catch.
                            Dim memTextDetails As Byte() = DirectCast(myReader("TextDetails"), Byte())

                            Dim memObjects As New MemoryStream(memTextDetails)

                            ' legacy check for property name changes V2 --> V3
                            memObjects = ConvertObjectsToV3(memObjects)
                            ' ConvertObjectsToV3 can return a freshly written stream whose
                            ' position is at its end, so it is rewound before deserializing.
                            memObjects.Position = 0

                            ' read into the object list
                            DesignObjectList.DesignObjectDataAccess.LoadObjects2MemStream(doaTemplate, memObjects)

                            memObjects.Close()
                            doaTemplate.RefreshList()

                        End If

                        ' create wiring system for objects
                        Dim ctrl As System.Windows.Forms.Control
                        ' Wiring runs after loading so that the controls just created for the
                        ' objects also get the focus handling.
                        For Each ctrl In picEditor.Controls
                            cseFocus.WireControl(ctrl)
                        Next

                    End Using
                End Using

            End Using

        Catch ex As Exception
            ' Failures are only logged; the form stays open with whatever was loaded before the
            ' error.
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)
        End Try

    End Sub

    ' history for DesignObject list property names if < V3 (property names of design object list have been changed)
    Public Shared Function ConvertObjectsToV3(ByVal memObjects As MemoryStream) As MemoryStream

        ' Stays empty unless old tag names are found; in the other branches the input stream is
        ' returned instead.
        Dim memObjectV3 As New MemoryStream

        Try

            ' Rewound so ReadToEnd sees the whole content even if the caller already read from the
            ' stream.
            memObjects.Position = 0

            ' The reader is not disposed: disposing it would also close memObjects, which is
            ' returned unchanged in the no-change branch.
            Dim srObjectV2 As New StreamReader(memObjects)
            Dim strObjectV3 As String

            strObjectV3 = srObjectV2.ReadToEnd

            ' InStr is 1-based and returns 0 when not found, so any occurrence of the old root
            ' name marks the data as version 2 or older.
            If InStr(strObjectV3, "MyLabelListData") > 0 Then

                ' this is version 2 or less

                strObjectV3 = Replace(strObjectV3, "<MyLabelListData", "<DesignObjectList")

                ' Old element names are renamed one by one. The opening root tag is matched
                ' without its closing bracket so that attributes on it are kept, for example
                ' "<MyLabelListData xmlns=..." becomes "<DesignObjectList xmlns=...".
                strObjectV3 = Replace(strObjectV3, "<LabelData>", "<ObjectDates>")

                strObjectV3 = Replace(strObjectV3, "<MyLabelData>", "<DesignObjectData>")
                strObjectV3 = Replace(strObjectV3, "</MyLabelData>", "</DesignObjectData>")

                strObjectV3 = Replace(strObjectV3, "</LabelData>", "</ObjectDates>")

                strObjectV3 = Replace(strObjectV3, "</MyLabelListData>", "</DesignObjectList>")

                Dim swObjectV3 As New StreamWriter(memObjectV3)

                ' WriteLine adds a trailing line break after the document. The writer is flushed
                ' but not closed, because closing it would close memObjectV3 before it is
                ' returned.
                swObjectV3.WriteLine(strObjectV3)

                swObjectV3.Flush()

            Else

                ' Returns the same stream object, so the caller's later Close also closes the
                ' original.
                memObjectV3 = memObjects    ' no changes

            End If

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            ' On any failure the original data is returned rewound, so loading still tries the
            ' unconverted content.
            memObjects.Position = 0
            memObjectV3 = memObjects  ' assign unchanged data
        End Try

        Return memObjectV3

    End Function

    ''' <summary>
    ''' Creates one picture control in dpaTemplate per NVTempPic row of the template, wires it to
    ''' cseFocus, and copies name, bounds, size mode and image from the row. Each name is added to
    ''' lstPictures, so list index i matches dpaTemplate index i.
    ''' </summary>
    Private Sub GetTemplatePicture(ByVal TemplateID As Integer)

        lstPictures.Items.Clear()

        Dim strSQL As String = ""

        Try
            Using conn As SqlConnection = New SqlConnection(strDBConnection)
                conn.Open()
                strSQL = "select "
                strSQL = strSQL & "ID, Name, Xval, YVal, Height, Width, Image, AutoSize "
                strSQL = strSQL & "from NVTempPic "
                strSQL = strSQL & "WHERE NVTemplateID = @NVTemplateID"

                Using cmdDb As SqlCommand = New SqlCommand(strSQL, conn)
                    cmdDb.Parameters.AddWithValue("@NVTemplateID", TemplateID)
                    Using myReader As SqlDataReader = cmdDb.ExecuteReader()

                        Do While myReader.Read
                            ' Every property below is written to index ItemCount - 1, the last
                            ' entry, which the loop treats as the picture AddPicture just created.
                            Dim ctrl As Control = dpaTemplate.AddPicture()
                            cseFocus.WireControl(ctrl)

                            dpaTemplate(dpaTemplate.ItemCount - 1).Name = myReader("Name").ToString
                            dpaTemplate(dpaTemplate.ItemCount - 1).Left = CInt(myReader("Xval"))
                            dpaTemplate(dpaTemplate.ItemCount - 1).Top = CInt(myReader("Yval"))
                            dpaTemplate(dpaTemplate.ItemCount - 1).Height = CInt(myReader("Height"))
                            dpaTemplate(dpaTemplate.ItemCount - 1).Width = CInt(myReader("Width"))
                            ' AutoSize is stored as a code: 1 maps to StretchImage, 2 to
                            ' CenterImage, and any other value to Normal. cboPictureSizeMode is
                            ' set on every row, so after the loop it shows the mode of the last
                            ' picture read.
                            If CInt(myReader("AutoSize")) = 1 Then 'AutoSize = True
                                cboPictureSizeMode.SelectedIndex = 1
                                dpaTemplate(dpaTemplate.ItemCount - 1).SizeMode = PictureBoxSizeMode.StretchImage
                            ElseIf CInt(myReader("AutoSize")) = 2 Then
                                cboPictureSizeMode.SelectedIndex = 2
                                dpaTemplate(dpaTemplate.ItemCount - 1).SizeMode = PictureBoxSizeMode.CenterImage
                            Else
                                cboPictureSizeMode.SelectedIndex = 0
                                dpaTemplate(dpaTemplate.ItemCount - 1).SizeMode = PictureBoxSizeMode.Normal
                            End If

                            ' The image column is read as a byte array; assigning the Object to
                            ' Byte() relies on VB's implicit conversion.
                            Dim picture() As Byte = myReader("Image")
                            ' The stream is left open because GDI+ needs the source stream to stay
                            ' alive for as long as an image created by Image.FromStream is used.
                            Dim ms As New MemoryStream(picture)
                            dpaTemplate(dpaTemplate.ItemCount - 1).Image = Image.FromStream(ms)

                            lstPictures.Items.Add(dpaTemplate(dpaTemplate.ItemCount - 1).Name)
                        Loop
                    End Using
                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)
        End Try

    End Sub

#End Region

#Region "Functions"

    ''' <summary>
    ''' Redraws picEditor from the background type stored in tepTemplate, using the current values
    ''' of the property controls. For Gradient, the combo index is shifted by one to match
    ''' ChangeColor's SelectType numbering. Other background types leave the editor unchanged.
    ''' </summary>
    Private Sub UpdatefromPropertyScreen()

        If tepTemplate.BackGroundType = TemplateBackgroundTypes.Gradient Then ' selected color
            ChangeColor(picEditor, Rect, txtColor1.BackColor, txtColor2.BackColor, cboGradient.SelectedIndex + 1)
        ElseIf tepTemplate.BackGroundType = TemplateBackgroundTypes.FullScreenBmp Then ' selected picture
            picEditor.Image = picScreenPicture.Image
            picEditor.Invalidate()
        ElseIf tepTemplate.BackGroundType = TemplateBackgroundTypes.TinyTexture Then ' selected texture
            ' The texture is tiled into objBitmap rather than assigned to picEditor, so this
            ' branch only shows on screen if picEditor is already displaying objBitmap.
            Dim graph As Graphics = Graphics.FromImage(objBitmap)
            Dim tBrush As New TextureBrush(picScreenTexture.Image)
            graph.FillRectangle(tBrush, Rect)
            picEditor.SizeMode = PictureBoxSizeMode.Normal
            picEditor.Invalidate()
        End If

    End Sub

#End Region

#Region "Picture Code"

    ''' <summary>
    ''' Adds an empty picture, wires it for focus handling and appends its name, keeping lstPictures
    ''' aligned with dpaTemplate.
    ''' </summary>
    Private Sub btnPictureAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPictureAdd.Click
        Dim ctrl As Control = dpaTemplate.AddNewPicture()
        cseFocus.WireControl(ctrl)

        lstPictures.Items.Add(dpaTemplate(dpaTemplate.ItemCount - 1).Name)
        ' The preview is cleared because the new picture has no image chosen yet.
        PictureShowSelPic.Image = Nothing
    End Sub

    ''' <summary>
    ''' Replaces the image of the picture selected in lstPictures with a file chosen by the user;
    ''' the list index is used directly as the dpaTemplate index.
    ''' </summary>
    Private Sub btnPictureSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPictureSelect.Click
        If lstPictures.SelectedIndex >= 0 Then
            With OpenFileDialog1
                .RestoreDirectory = False
                .Filter = "Image Files (*.bmp;*.jpg;*.gif;*.png)|*.bmp;*.jpg;*.gif;*.png"
                ' FilterIndex is 1-based, so 3 selects the third filter entry; the filter string
                ' here has only one entry.
                .FilterIndex = 3
            End With

            If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
                Dim oldImage As Image = dpaTemplate(lstPictures.SelectedIndex).Image
                ' The file is read fully into memory first, so the image does not keep the file
                ' open or locked after loading.
                PictureShowSelPic.Image = Image.FromStream(New MemoryStream(File.ReadAllBytes(OpenFileDialog1.FileName)))
                dpaTemplate(lstPictures.SelectedIndex).Image = PictureShowSelPic.Image
                ' The previous image is disposed to free GDI resources, except when it is the
                ' shared placeholder image from frmMain, which other pictures may still display.
                If oldImage IsNot Nothing AndAlso oldImage IsNot frmMain.picPlaceholder.Image Then oldImage.Dispose()
                ' Clearing the selection forces the user to pick a picture again before the next
                ' image change.
                lstPictures.SelectedIndex = -1
            End If

        Else
            MsgBox("Select Picture from the list on right top", MsgBoxStyle.Information, "Information")
        End If
    End Sub

    ''' <summary>
    ''' Deletes the selected picture from dpaTemplate and removes the list entry at the same index,
    ''' so both collections stay aligned.
    ''' </summary>
    Private Sub btnPictureDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPictureDelete.Click
        If lstPictures.SelectedIndex >= 0 Then
            dpaTemplate.Remove(lstPictures.SelectedIndex)

            If lstPictures.Items.Count > 0 Then
                lstPictures.Items.RemoveAt(lstPictures.SelectedIndex)
            End If

            ' The focus wiring is dropped after the control is gone.
            cseFocus.Remove() 'remove wiring
            PictureShowSelPic.Image = Nothing
        Else
            MsgBox("Select Picture from the below list to Delete", MsgBoxStyle.Information, "Information")
        End If
    End Sub

#End Region


#Region "Background Footer"

    ''' <summary>
    ''' Makes the background a tiled texture. The chosen file is loaded into picScreenTexture, and a
    ''' TextureBrush repeats it across Rect inside objBitmap, which picEditor then shows unscaled.
    ''' </summary>
    Private Sub btnSelectTexture_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectTexture.Click
        Dim graph As Graphics
        Dim Pic As Image
        Dim tBrush As TextureBrush

        With OpenFileDialog1
            .RestoreDirectory = False
            .Filter = "Image Files (*.bmp;*.jpg;*.gif;*.png)|*.bmp;*.jpg;*.gif;*.png"
            .FilterIndex = 3
        End With

        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            ' Clears the other background settings before the new type is recorded, so only one
            ' background kind stays active.
            ClearBackGroundTab()

            tepTemplate.BackGroundType = TemplateBackgroundTypes.TinyTexture

            picScreenTexture.Image = Image.FromStream(New MemoryStream(File.ReadAllBytes(OpenFileDialog1.FileName)))
            ' picEditor is pointed at objBitmap before drawing, so the Invalidate below repaints
            ' the newly filled bitmap.
            picEditor.Image = objBitmap
            Pic = picScreenTexture.Image
            graph = Graphics.FromImage(objBitmap)
            tBrush = New TextureBrush(Pic)
            graph.FillRectangle(tBrush, Rect)
            tBrush.Dispose()
            graph.Dispose()
            ' Normal size mode shows the bitmap at 1:1, so the texture tiles at its native size
            ' instead of being stretched.
            picEditor.SizeMode = PictureBoxSizeMode.Normal
            picEditor.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Picks the first colour and redraws the gradient at once. When the two-colour option is off,
    ''' White is passed as the second colour; SelectType 1 uses only the first colour anyway.
    ''' </summary>
    Private Sub btnFirstColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFirstColor.Click
        PickColor(txtColor1)

        If radColor2.Checked Then
            ChangeColor(picEditor, Rect, txtColor1.BackColor, txtColor2.BackColor, cboGradient.SelectedIndex + 1)
        Else
            ChangeColor(picEditor, Rect, txtColor1.BackColor, Color.White, cboGradient.SelectedIndex + 1)
        End If
    End Sub

    ''' <summary>
    ''' Redraws the gradient with both colours regardless of which colour option is set.
    ''' </summary>
    Private Sub btnSecondColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSecondColor.Click
        PickColor(txtColor2)
        ChangeColor(picEditor, Rect, txtColor1.BackColor, txtColor2.BackColor, cboGradient.SelectedIndex + 1)
    End Sub

    Private Sub btnStatusLEDColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStatusLEDColor.Click
        PickColor(panStatusLEDColor)
    End Sub

#End Region

#Region "Object Properties"

    ''' <summary>
    ''' Makes the background a full-screen picture: the chosen image is stored in picScreenPicture
    ''' and shown stretched over the whole editor area.
    ''' </summary>
    Private Sub btnSelectBGPicture_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectBGPicture.Click
        With OpenFileDialog1
            .RestoreDirectory = False
            .Filter = "Image Files (*.bmp;*.jpg;*.gif;*.png)|*.bmp;*.jpg;*.gif;*.png"
            .FilterIndex = 3
        End With

        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            ClearBackGroundTab()

            tepTemplate.BackGroundType = TemplateBackgroundTypes.FullScreenBmp

            picScreenPicture.Image = Image.FromStream(New MemoryStream(File.ReadAllBytes(OpenFileDialog1.FileName)))

            picEditor.SizeMode = PictureBoxSizeMode.StretchImage
            picEditor.Image = picScreenPicture.Image
        End If
    End Sub

    ''' <summary>
    ''' The colour swatch is always updated; the chosen colour goes to the design object only when
    ''' one is selected in lstObjects.
    ''' </summary>
    Private Sub btnTextBGColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTextBGColor.Click
        PickColor(txtBGcolor)

        'Only if from List
        If lstObjects.SelectedIndex >= 0 Then
            doaTemplate(lstObjects.SelectedIndex).BackColor = txtBGcolor.BackColor
        End If
    End Sub

    Private Sub btnTextFGColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTextFGColor.Click
        PickColor(txtFGcolor)

        'Only if from List
        If lstObjects.SelectedIndex >= 0 Then
            doaTemplate(lstObjects.SelectedIndex).ForeColor = txtFGcolor.BackColor
        End If
    End Sub

    ''' <summary>
    ''' Opens the formula editor, offering the fixed list of placeholder names, and writes the
    ''' accepted formula back into txtTexEdit. The names starting with "&gt;" are offered as
    ''' variants of the plain ones.
    ''' </summary>
    Private Sub btnTextFormula_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTextFormula.Click
        Dim temptemp As New frmTemplateFormula

        Dim Variables() As String = New String() {"$Today", "$Today(long)", "$TimeStamp", "$Clock", "$PageNumber", _
                                                "$LastPage", "$Sequence", "$Error", "$InfoText1", "$InfoText2", _
                                                "$InfoText3", "$InfoText4", "$InfoText5", "$Movie", "$Movie(STOP)", "$Movie(FILENAME)", _
                                                 "$Next2EventHeadline(NEXT EVENT)", "$Next1EventOfDay", "$QRCode", "$QRCode(URL)", "$QRCode[Data]", _
                                                 "$RoomDisplayText1", "$RoomDisplayText2", _
                                                 "$RoomDisplayText3", "$ListOfDailyEvents", "$Timeline", _
                                                "DateFrom", "DateTo", "RoomName", "RoomText", "RoomSymbol", "TimeFrom", _
                                                "TimeTo", "BigDisplayText1", "BigDisplayText2", "BigDisplayText3", _
                                                 "GroupDisplayName", "GroupDefaultText", "GroupAllEvents", "GroupDisplayText1", "GroupDisplayText2", "GroupDisplayText3", _
                                                 "Logo", "Marker", "Direction1", "Direction2", "Direction3", _
                                                 "StaticRoomText1", "StaticRoomText2", "StaticRoomText3", "StaticRoomText4", "StaticRoomText5", "StaticImage", _
                                                 ">$RoomDisplayText1", ">$RoomDisplayText2", ">$RoomDisplayText3", ">DateFrom", ">DateTo", _
                                                 ">RoomName", ">RoomText", ">TimeFrom", ">TimeTo"}
        temptemp.cboVariables.Items.Clear()
        temptemp.cboVariables.Items.AddRange(Variables)

        'Print the formula text
        If lstObjects.SelectedIndex >= 0 Then
            ' Text starting with "Text " is taken as the default caption of a new object, so the
            ' editor starts with "#" instead of that caption. With no object selected, the editor
            ' starts empty.
            If txtTexEdit.Text.StartsWith("Text ") Then
                temptemp.txtFormula.Text = "#" 'Text that is in default format
            Else
                temptemp.txtFormula.Text = txtTexEdit.Text
            End If
        End If

        temptemp.ShowDialog()

        ' Only OK copies the formula back; the dialog is disposed explicitly because ShowDialog
        ' forms are not disposed when they close.
        If temptemp.DialogResult = DialogResult.OK Then
            txtTexEdit.Text = temptemp.txtFormula.Text
        End If

        temptemp.Dispose()

    End Sub

    Private Sub btnTextFont_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTextFont.Click
        If lstObjects.SelectedIndex >= 0 Then
            FontDialog1.ShowColor = False

            FontDialog1.AllowVectorFonts = True

            FontDialog1.Font = labTextFontSet.Font

            ' Anything other than Cancel is accepted. The preview label, font name, size text and
            ' the selected design object all get the same font, so the preview matches the object.
            If FontDialog1.ShowDialog <> DialogResult.Cancel Then
                labTextFontSet.Font = FontDialog1.Font
                txtTextFont.Text = FontDialog1.Font.Name.ToString
                txtTextFontSize.Text = FontDialog1.Font.Size.ToString
                doaTemplate(lstObjects.SelectedIndex).Font = FontDialog1.Font
            End If
        Else
            MsgBox("Select Text to Change", MsgBoxStyle.Information, "Information")
        End If
    End Sub

#End Region

#Region "Objects"

    ''' <summary>
    ''' Adds a new design object, lists its name and attaches ResizeMe so that resizing the label
    ''' runs the form's resize logic.
    ''' </summary>
    Private Sub btnAddObject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddObject.Click
        Dim lblNewObject As Label = doaTemplate.AddNewObject()

        lstObjects.Items.Add(lblNewObject.Name)

        AddHandler lblNewObject.Resize, AddressOf ResizeMe

        doaTemplate.RefreshList()

    End Sub

    ''' <summary>
    ''' Duplicates the selected design object. Its appearance is taken as a DesignLabel snapshot and
    ''' applied to a new object appended to doaTemplate. The copy is placed at the same position as
    ''' the source and gets a name built from its Tag.
    ''' </summary>
    Private Sub btnCopyObject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyObject.Click

        Dim LabelNew As New Label

        Dim tempLabel As DesignLabel

        If lstObjects.SelectedIndex < 0 Then Exit Sub

        Dim LabelCopy As Label = doaTemplate(lstObjects.SelectedIndex)

        tempLabel = New DesignLabel(LabelCopy.Text, LabelCopy.Left, LabelCopy.Top, _
                   LabelCopy.Width, LabelCopy.Height, LabelCopy.ForeColor, _
                   LabelCopy.BackColor, LabelCopy.Font, LabelCopy.TextAlign)

        LabelNew = doaTemplate.AddObject()  ' new design label added to the end of the list

        LabelNew.Text = tempLabel.Text
        LabelNew.Left = tempLabel.Left
        LabelNew.Top = tempLabel.Top
        LabelNew.Width = tempLabel.Width
        LabelNew.Height = tempLabel.Height
        LabelNew.ForeColor = tempLabel.ForeColor
        LabelNew.BackColor = tempLabel.BackColor
        LabelNew.Font = tempLabel.Font
        LabelNew.TextAlign = tempLabel.TextAlign
        LabelNew.BorderStyle = BorderStyle.FixedSingle

        LabelCopy = Nothing

        ' give it a unique name
        LabelNew.Name = "Object (" & LabelNew.Tag.ToString & ")"

        ' add it to the list
        lstObjects.Items.Add(LabelNew.Name)

        AddHandler LabelNew.Resize, AddressOf ResizeMe

        doaTemplate.RefreshList()

        lstObjects.SelectedIndex = lstObjects.FindString(LabelNew.Tag.ToString & ": " & LabelNew.Text)


    End Sub

    ''' <summary>
    ''' Asks for confirmation first; the selection is checked only after OK, so with nothing
    ''' selected, confirming does nothing.
    ''' </summary>
    Private Sub btnDeleteObject_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDeleteObject.Click

        If MsgBox("Do you want to delete the selected object?", MsgBoxStyle.OkCancel, "Object delete") = MsgBoxResult.Ok Then
            If lstObjects.SelectedIndex >= 0 Then
                doaTemplate.Remove(lstObjects.SelectedIndex)

                If lstObjects.Items.Count > 0 Then
                    lstObjects.Items.RemoveAt(lstObjects.Items.Count - 1)
                End If

                doaTemplate.RefreshList()

                ' Drops the focus wiring after the object is removed.
                cseFocus.Remove()   ' remove wiring

            End If

        End If

    End Sub

#End Region

#Region "Template Loading, Saving and Exiting"

    ''' <summary>
    ''' Resets the designer to an empty template and drops any focus wiring still attached to
    ''' removed controls.
    ''' </summary>
    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        ClearAll()
        cseFocus.Remove()
    End Sub

    ''' <summary>
    ''' Saves the template in a fixed order: custom colours; then, when updating, DeleteAll before
    ''' the template row is rewritten; then pictures, then text objects, all under intTemplateID.
    ''' For a new template, AddAllTemplate must set intTemplateID; if it stays 0, the save stops
    ''' there. Otherwise Mode becomes "Update", so the next save takes the update path.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim p As New frmPleaseWait
        p.StartPosition = FormStartPosition.CenterParent
        p.Show("Saving Template")         ' show wait form
        Try
            ' Exit Sub inside the Try still runs the Finally, so the wait form is closed on this
            ' path as well.
            If Not IsValidForm() Then Exit Sub

            Try
                Dim bolSaved As Boolean = True
                SaveCustomColors()

                p.Show("Updating ....")
                ' VB's And evaluates both sides; both must hold for the existing rows to be
                ' removed before they are rewritten.
                If intTemplateID > 0 And Mode = "Update" Then
                    DeleteAll()
                End If

                p.Show("Design Save")           ' show wait form
                If intTemplateID > 0 And Mode = "Update" Then
                    bolSaved = EditAllTemplate(intTemplateID)
                Else
                    AddAllTemplate()
                    If intTemplateID = 0 Then Exit Sub
                    Mode = "Update"
                End If

                p.Show("Picture Save")              ' show wait form
                AddTemplatePic(intTemplateID)
                p.Show("Text Save")                 ' show wait form
                AddTemplateText(intTemplateID)

                ' reset changes flags, unless the template row failed to update: the form then
                ' keeps its edits marked as unsaved
                If bolSaved Then FormChangedComponent1.ResetDirtyFlags()
            Catch ex As Exception
                ' Errors from any save step end here with a generic message, and the remaining
                ' steps are skipped.
                MsgBox("Save Fail", MsgBoxStyle.Information, "Error")
            End Try
        Finally
            ' Runs on every path (success, early exit or caught error), so the wait form never
            ' stays open and the designer is shown again.
            p.Close()
            Me.Show()

        End Try
    End Sub

    Private Sub btnExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

#End Region

#Region "Common Script to Picture Formats and Colors"

    ''' <summary>
    ''' Lets the user pick a colour for any control, starting from its current BackColor. sender
    ''' must be a Control, or the CType fails. Custom colours are kept in intCustomColors between
    ''' dialogs, so colours defined once stay offered in later pickers.
    ''' </summary>
    Private Sub PickColor(ByVal sender As Object)
        Dim cdColor As New ColorDialog
        With cdColor
            .AllowFullOpen = True
            .FullOpen = True 'ShowCompleteColor
            .ShowHelp = False
            .CustomColors = intCustomColors 'Store my Custom color
            .Color = CType(sender, Control).BackColor
            If .ShowDialog = DialogResult.OK Then
                CType(sender, Control).BackColor = .Color
                intCustomColors = .CustomColors 'Custom Color
                ' Writes the chosen colour as a Win32 COLORREF integer to the console only.
                Console.WriteLine(ColorTranslator.ToWin32(.Color))
            End If
        End With
    End Sub

    ''' <summary>
    ''' Draws the background into objBitmap over Rec, using SelectType 1 to 9, and marks the
    ''' template as Gradient. Type 1 is a solid fill with color1. Types 2 to 7 are linear gradients:
    ''' vertical, horizontal and diagonal, with the colour order swapped in 3 and 5. Types 8 and 9
    ''' are rectangular path gradients that blend from a centre colour to the edges. Callers pass
    ''' cboGradient.SelectedIndex + 1, so combo index 3 gives type 4: color1 at the left fading to
    ''' color2 at the right. Any other value leaves the bitmap as it was, but still sets the type
    ''' and clears the picture and texture.
    ''' </summary>
    Private Sub ChangeColor(ByVal sender As Object, ByVal Rec As Rectangle, ByVal color1 As Color, ByVal color2 As Color, ByVal SelectType As Integer)
        ' 2 matching color to give full background defined by viewMAX designer
        Dim graph As Graphics = Graphics.FromImage(objBitmap)
        tepTemplate.BackGroundType = TemplateBackgroundTypes.Gradient
        CType(sender, PictureBox).Image = CType(objBitmap, Image)

        'Clear Transparent if exist
        picScreenPicture.Image = Nothing
        picScreenTexture.Image = Nothing

        If SelectType = 1 Then
            Dim solidBrush As New SolidBrush(color1)
            graph.FillRectangle(solidBrush, Rec)
            solidBrush.Dispose()
        ElseIf SelectType = 2 Then ' colors left-right switched to 1-2 as from top-bottom
            Dim lgBrush As New Drawing2D.LinearGradientBrush(Rec, color1, color2, Drawing2D.LinearGradientMode.Vertical)
            graph.FillRectangle(lgBrush, Rec)
            lgBrush.Dispose()
        ElseIf SelectType = 3 Then ' colors left-right switched to 2-1 as from top-bottom
            Dim lgBrush As New Drawing2D.LinearGradientBrush(Rec, color2, color1, Drawing2D.LinearGradientMode.Vertical)
            graph.FillRectangle(lgBrush, Rec)
            lgBrush.Dispose()
        ElseIf SelectType = 4 Then 'ends swapped compared to original viewMAX
            Dim lgBrush As New Drawing2D.LinearGradientBrush(Rec, color1, color2, Drawing2D.LinearGradientMode.Horizontal)
            graph.FillRectangle(lgBrush, Rec)
            lgBrush.Dispose()
        ElseIf SelectType = 5 Then 'ends swapped compared to original viewMAX
            Dim lgBrush As New Drawing2D.LinearGradientBrush(Rec, color2, color1, Drawing2D.LinearGradientMode.Horizontal)
            graph.FillRectangle(lgBrush, Rec)
            lgBrush.Dispose()
        ElseIf SelectType = 6 Then
            Dim lgBrush As New Drawing2D.LinearGradientBrush(Rec, color1, color2, Drawing2D.LinearGradientMode.ForwardDiagonal)
            graph.FillRectangle(lgBrush, Rec)
            lgBrush.Dispose()
        ElseIf SelectType = 7 Then
            Dim lgBrush As New Drawing2D.LinearGradientBrush(Rec, color1, color2, Drawing2D.LinearGradientMode.BackwardDiagonal)
            graph.FillRectangle(lgBrush, Rec)
            lgBrush.Dispose()
        ElseIf SelectType = 8 Then
            Dim myBrush As Drawing2D.PathGradientBrush
            Dim colors As Color()
            Dim myPath As Drawing2D.GraphicsPath

            myPath = New Drawing2D.GraphicsPath
            myPath.AddRectangle(Rec)
            myBrush = New Drawing2D.PathGradientBrush(myPath)

            ' set brush values to color
            myBrush.CenterColor = color1 'c_centerRGB
            ' SurroundColors holds a single colour, which is applied to every point on the
            ' rectangle's edge, giving an even fade from the centre outward.
            colors = New Color(0) {}
            colors(0) = color2 'c_surroundRGB
            myBrush.SurroundColors = colors
            graph.FillRectangle(myBrush, Rec)
            myBrush.Dispose()
            myPath.Dispose()
        ElseIf SelectType = 9 Then
            Dim myBrush As Drawing2D.PathGradientBrush
            Dim colors As Color()
            Dim myPath As Drawing2D.GraphicsPath

            myPath = New Drawing2D.GraphicsPath
            myPath.AddRectangle(Rec)
            myBrush = New Drawing2D.PathGradientBrush(myPath)

            ' set brush values to color
            myBrush.CenterColor = color2 'c_centerRGB
            colors = New Color(0) {}
            colors(0) = color1 'c_surroundRGB
            myBrush.SurroundColors = colors
            graph.FillRectangle(myBrush, Rec)
            myBrush.Dispose()
            myPath.Dispose()
        End If

        graph.Dispose()
        picEditor.Invalidate()
    End Sub

    ''' <summary>
    ''' Index 0 switches to the transparent background. The CheckedChanged handler is called
    ''' directly as well, because setting Checked to True raises no event when it is already
    ''' checked.
    ''' </summary>
    Private Sub cboGradient_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboGradient.SelectedIndexChanged
        Try
            If cboGradient.SelectedIndex = 0 Then
                radScreenTransparent.Checked = True
                radScreenTransparent_CheckedChanged(sender, e)
            End If
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            MsgBox(ex.ToString, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "General Error")
        End Try
    End Sub

    ''' <summary>
    ''' Single-colour mode copies colour 1 into colour 2 and disables the second colour panel. It
    ''' resets the gradient combo to index 0 unless no entry was selected; that change, through
    ''' cboGradient_SelectedIndexChanged, selects the transparent background.
    ''' </summary>
    Private Sub radColor1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radColor1.CheckedChanged
        If radColor1.Checked = True Then
            txtColor2.BackColor = txtColor1.BackColor
            panGradient1.Enabled = True
            panGradient2.Enabled = False
            If Not cboGradient.SelectedIndex = -1 Then cboGradient.SelectedIndex = 0
        End If
    End Sub

    Private Sub radColor2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radColor2.CheckedChanged
        If radColor2.Checked = True Then
            panGradient1.Enabled = True
            panGradient2.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Shows the transparency pattern as picEditor's BackgroundImage and disables both colour
    ''' panels.
    ''' </summary>
    Private Sub radScreenTransparent_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radScreenTransparent.CheckedChanged
        If radScreenTransparent.Checked = True Then
            picEditor.BackgroundImage = picTransparent.Image
            panGradient1.Enabled = False
            panGradient2.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Resets the designer: it resizes objBitmap and Rect for the selected screen size, fills the
    ''' bitmap with the transparency pattern, removes all text objects and pictures together with
    ''' their list entries, and restores the default option values. Errors are only written to the
    ''' console, so a failure leaves the rest of the reset undone.
    ''' </summary>
    Private Sub ClearAll()
        Try
            '1. Add the sizes
            viewMAXDrawing.PictureSize(strModule, strDBConnection, cboScreenSize.SelectedIndex, objBitmap, Rect)

            ' Runs after PictureSize, which fills objBitmap and Rect by reference, so the pattern
            ' covers the new screen size.
            Dim tBrush As New TextureBrush(picTransparent.Image)
            Dim graph As Graphics = Graphics.FromImage(objBitmap)
            graph.FillRectangle(tBrush, Rect)
            picEditor.SizeMode = PictureBoxSizeMode.Normal
            picEditor.Invalidate()
            picEditor.Image = objBitmap 'Just Refresh the screen

            'Clear Texts
            For i As Integer = 0 To lstObjects.Items.Count - 1
                ' The For bound is evaluated once, so with 3 items the body runs three times; each
                ' pass removes the last list entry while the list shrinks.
                doaTemplate.Remove()
                lstObjects.Items.RemoveAt(lstObjects.Items.Count - 1)
            Next

            txtColor1.BackColor = Color.White
            txtColor2.BackColor = Color.White

            'Clear Pictures
            For i As Integer = 0 To lstPictures.Items.Count - 1
                dpaTemplate.Remove()
                lstPictures.Items.RemoveAt(lstPictures.Items.Count - 1)
            Next

            'Set as default
            tepTemplate.HideText_1 = False
            tepTemplate.GroupAllowSplit = True
            tepTemplate.GroupShowAll = True
            ' The check boxes are given Integers, which VB converts to Boolean (0 is False,
            ' nonzero is True).
            chkHideText.Checked = 0
            chkGroupAllowSplit.Checked = 1
            chkGroupShowAll.Checked = 1
            txtRowsHeight.Text = "0"
            txtMaxRowsPerScreen.Text = "99"
            txtColumnsWidth.Text = "0"
            txtColumnsPerRow.Text = "1"
            txtBlendingTime.Text = "10"
            txtLowOccupancyRowsThreshold.Text = "0"
            cboBlendingTypes.SelectedIndex = 0
            cboSortOrder.SelectedIndex = 0
            cboStartTemplate.SelectedIndex = -1
            cboLowOccupancyTemplate.SelectedIndex = -1
            cboNextEventTemplate.SelectedIndex = -1

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
        End Try
    End Sub

#End Region

    ' when setting this zoom factor, the initial value (0.05) is the lowest possible value
    Public Property ZoomIt() As Double
        Get
            ' Backing field for the editor zoom; the setter never stores a value below 0.05.
            Return mZoom
        End Get
        Set(ByVal Value As Double)
            ' Values at or below 0.05 are clamped: 0.03 and 0.05 both store 0.05, while 0.06 is
            ' stored as given.
            If Value > 0.05 Then
                mZoom = Value
            Else
                mZoom = 0.05
            End If
        End Set
    End Property

    Public Overridable Property GridSize() As Single
        Get
            Return mGridSize
        End Get
        Set(ByVal Value As Single)
            ' The comparison is strict, so a value equal to MinimumGridSize is rejected with
            ' ArgumentOutOfRangeException and mGridSize keeps its previous value.
            If Value > MinimumGridSize Then
                mGridSize = Value
            Else
                Throw New System.ArgumentOutOfRangeException("GridSize", _
                  String.Format("Grid Size must be greater than {0}", MinimumGridSize))
            End If
        End Set
    End Property

End Class
