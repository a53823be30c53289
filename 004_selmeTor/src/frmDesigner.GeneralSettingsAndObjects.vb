' Lets the user edit a display template in the designer form. Selecting an entry in lstObjects or
' lstPictures loads that element's properties into shared editor controls, and edits in those
' controls are written straight back to the selected element in doaTemplate or dpaTemplate. The
' two list handlers share intSelectedIndex and each clears the other list's selection, so one
' element is edited at a time, and panPosition stays enabled while either list has a selection.
' Settings controls write directly into tepTemplate fields. Numeric text boxes turn coral on text
' that does not convert, and the template keeps its previous value. Closing the form asks for
' confirmation when the change tracker reports changed controls.
Imports talvaTix

Partial Public Class frmDesigner
    Inherits System.Windows.Forms.Form

    '********************************************************************************************************************************
    'This parts contains the code and variables for the general settings.
    '********************************************************************************************************************************

#Region "HDGeneralSettings"
    ''' <summary>
    ''' Label settings held as plain values: text, position, size, colours, font and alignment. The
    ''' constructor copies each argument into the field of the same name.
    ''' </summary>
    Private Structure DesignLabel
        Dim Text As String
        Dim Left As Integer
        Dim Top As Integer
        Dim Width As Integer
        Dim Height As Integer
        Dim ForeColor As Color
        Dim BackColor As Color
        Dim Font As Font
        Dim TextAlign As ContentAlignment
        Sub New(ByVal Text As String, ByVal Left As Integer, ByVal Top As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal ForeColor As Color, ByVal BackColor As Color, ByVal Font As Font, ByVal TextAlign As ContentAlignment)
            Me.Text = Text
            Me.Left = Left
            Me.Top = Top
            Me.Width = Width
            Me.Height = Height
            Me.ForeColor = ForeColor
            Me.BackColor = BackColor
            Me.Font = Font
            Me.TextAlign = TextAlign
        End Sub
    End Structure

    ''' <summary>
    ''' Screen background description with two constructors, one for colour or gradient backgrounds
    ''' and one for raw image bytes. Fields the chosen constructor does not set keep their structure
    ''' defaults: Nothing for Image, an empty Color, and 0 for GradientType.
    ''' </summary>
    Private Structure ScreenBackground
        Dim BackgroundType As Integer
        Dim Image As Byte()
        Dim Color1 As Color
        Dim Color2 As Color
        Dim GradientType As Integer
        Sub New(ByVal Backgroundtype As Integer, ByVal Color1 As Color, ByVal Color2 As Color, ByVal GradientType As Integer)
            Me.BackgroundType = Backgroundtype
            Me.Color1 = Color1
            Me.Color2 = Color2
            Me.GradientType = GradientType
        End Sub
        Sub New(ByVal Backgroundtype As Integer, ByVal Image As Byte())
            Me.BackgroundType = Backgroundtype
            Me.Image = Image
        End Sub
    End Structure

    ''' <summary>
    ''' Carries the same template settings that the handlers below write one by one into
    ''' tepTemplate, such as ScreenSizeID, RowsHeight and the group and low-occupancy values, all
    ''' assigned by a single constructor.
    ''' </summary>
    Private Structure TemplateParameter
        Dim Name As String
        Dim ScreenSizeID As Integer
        Dim BackGroundType As Integer
        Dim HideText_1 As Boolean
        Dim RowsHeight As Integer
        Dim MaxRowsPerScreen As Integer
        Dim ColumnsWidth As Integer
        Dim ColumnsPerRow As Integer
        Dim SortOrder As Integer
        Dim BlendingType As Integer
        Dim BlendingTime As Integer
        Dim StartTemplateID As Integer
        Dim GroupShowAll As Boolean
        Dim GroupAllowSplit As Boolean
        Dim GroupSectionHeight As Integer
        Dim GroupMaxRows As Integer
        Dim GroupSpacing As Integer
        Dim LowOccupancyTemplateID As Integer
        Dim LowOccupancyRowsThreshold As Integer
        Dim NextEventTemplateID As Integer
        Public Sub New(ByVal Name As String, ByVal ScreenSizeID As Integer, ByVal BackGroundType As Integer, ByVal HideText_1 As Boolean, ByVal RowsHeight As Integer, ByVal MaxRowsPerScreen As Integer, ByVal ColumnsWidth As Integer, ByVal ColumnsPerRow As Integer, ByVal SortOrder As Integer, ByVal BlendingType As Integer, ByVal BlendingTime As Integer, ByVal StartTemplateID As Integer, ByVal GroupShowAll As Boolean, ByVal GroupAllowSplit As Boolean, ByVal GroupSectionHeight As Integer, ByVal GroupMaxRows As Integer, ByVal GroupSpacing As Integer, ByVal LowOccupancyTemplateID As Integer, ByVal LowOccupancyRowsThreshold As Integer, ByVal NextEventTemplateID As Integer)
            Me.Name = Name
            Me.ScreenSizeID = ScreenSizeID
            Me.BackGroundType = BackGroundType
            Me.HideText_1 = HideText_1
            Me.RowsHeight = RowsHeight
            Me.MaxRowsPerScreen = MaxRowsPerScreen
            Me.ColumnsWidth = ColumnsWidth
            Me.ColumnsPerRow = ColumnsPerRow
            Me.SortOrder = SortOrder
            Me.BlendingType = BlendingType
            Me.BlendingTime = BlendingTime
            Me.StartTemplateID = StartTemplateID
            Me.GroupShowAll = GroupShowAll
            Me.GroupAllowSplit = GroupAllowSplit
            Me.GroupSectionHeight = GroupSectionHeight
            Me.GroupMaxRows = GroupMaxRows
            Me.GroupSpacing = GroupSpacing
            Me.LowOccupancyTemplateID = LowOccupancyTemplateID
            Me.LowOccupancyRowsThreshold = LowOccupancyRowsThreshold
            Me.NextEventTemplateID = NextEventTemplateID
        End Sub


    End Structure

    'Properties of the template
    ''' <summary>
    ''' These values match the order of the cboSortOrder entries.
    ''' </summary>
    Public Enum eOrder
        ''' <summary>
        ''' cboSortOrder_SelectedIndexChanged stores the combo index itself in
        ''' tepTemplate.SortOrder. Index 1 therefore means vmAlphabetical, and reordering either the
        ''' combo entries or these values changes what is stored.
        ''' </summary>
        vmNone = 0
        vmAlphabetical = 1
        vmTime = 2
        vmSortOrder = 3
    End Enum
#End Region


    ''' <summary>
    ''' Loads the selected text object into the shared editor controls. While an object is selected,
    ''' the style, colour, position and object buttons are enabled.
    ''' </summary>
    Private Sub lstObjects_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstObjects.SelectedIndexChanged
        If lstObjects.SelectedIndex >= 0 Then
            panPosition.Enabled = True
            grpTextStyle.Enabled = True
            grpTextColor.Enabled = True
            btnDeleteObject.Enabled = True
            btnCopyObject.Enabled = True
            btnTextFormula.Enabled = True
            ' intSelectedIndex is shared with the picture list, so picture 2 followed by object 2
            ' would look like no change. The second test forces a reload whenever the user comes
            ' from the picture list.
            If lstObjects.SelectedIndex <> intSelectedIndex OrElse lstPictures.SelectedIndex >= 0 Then
                intSelectedIndex = lstObjects.SelectedIndex
                txtTexEdit.Text = doaTemplate(lstObjects.SelectedIndex).Text
                ' A background colour named "Transparent" or "ffffff" checks the transparent box.
                ' In that case txtBGcolor keeps whatever colour it showed before.
                If doaTemplate(lstObjects.SelectedIndex).BackColor.Name = "Transparent" _
                Or doaTemplate(lstObjects.SelectedIndex).BackColor.Name = "ffffff" Then
                    chkTextBGTransparent.Checked = True
                Else
                    chkTextBGTransparent.Checked = False
                    txtBGcolor.BackColor = doaTemplate(lstObjects.SelectedIndex).BackColor
                End If
                txtFGcolor.BackColor = doaTemplate(lstObjects.SelectedIndex).ForeColor
                labTextFontSet.Font = doaTemplate(lstObjects.SelectedIndex).Font
                txtTextFont.Text = doaTemplate(lstObjects.SelectedIndex).Font.Name.ToString()
                txtTextFontSize.Text = doaTemplate(lstObjects.SelectedIndex).Font.Size.ToString()
                ' The nine ContentAlignment values map to combo indices 0 to 8, e.g. TopLeft gives
                ' 4. The mapping relies on cboTextAlign listing its entries in exactly this order.
                Select Case doaTemplate(lstObjects.SelectedIndex).TextAlign
                    Case ContentAlignment.MiddleCenter
                        cboTextAlign.SelectedIndex = 0
                    Case ContentAlignment.MiddleLeft
                        cboTextAlign.SelectedIndex = 1
                    Case ContentAlignment.MiddleRight
                        cboTextAlign.SelectedIndex = 2
                    Case ContentAlignment.TopCenter
                        cboTextAlign.SelectedIndex = 3
                    Case ContentAlignment.TopLeft
                        cboTextAlign.SelectedIndex = 4
                    Case ContentAlignment.TopRight
                        cboTextAlign.SelectedIndex = 5
                    Case ContentAlignment.BottomCenter
                        cboTextAlign.SelectedIndex = 6
                    Case ContentAlignment.BottomLeft
                        cboTextAlign.SelectedIndex = 7
                    Case ContentAlignment.BottomRight
                        cboTextAlign.SelectedIndex = 8
                End Select
                ' Each assignment raises the matching ValueChanged handler, which writes the value
                ' back to this object while the Objects tab is shown. NumericUpDown.Value throws
                ' ArgumentOutOfRangeException for values outside the box's Minimum and Maximum.
                nudLeft.Value = doaTemplate(lstObjects.SelectedIndex).Left
                nudTop.Value = doaTemplate(lstObjects.SelectedIndex).Top
                nudWidth.Value = doaTemplate(lstObjects.SelectedIndex).Size.Width
                nudHeight.Value = doaTemplate(lstObjects.SelectedIndex).Size.Height
                doaTemplate(lstObjects.SelectedIndex).Focus()
                cseFocus.SelectControl(doaTemplate(lstObjects.SelectedIndex), e)
                ' Clearing a picture selection raises lstPicture_SelectedIndexChanged. Its else
                ' branch sets intSelectedIndex to -1 but leaves panPosition enabled, because an
                ' object is now selected.
                lstPictures.SelectedIndex = -1
            End If
        Else
            ' With no object selected the shared index is reset. The position panel is disabled
            ' only when no picture is selected either, since it serves both lists.
            intSelectedIndex = -1
            btnDeleteObject.Enabled = False
            btnCopyObject.Enabled = False
            btnTextFormula.Enabled = False
            grpTextStyle.Enabled = False
            grpTextColor.Enabled = False
            If lstPictures.SelectedIndex = -1 Then
                panPosition.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes each keystroke into the selected object and rebuilds its list caption as Tag plus ":
    ''' " plus the text. For example, Tag 3 and text "Gate" give "3: Gate". A Tag of Nothing makes
    ''' ToString throw.
    ''' </summary>
    Private Sub txtEditText_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTexEdit.TextChanged
        If lstObjects.SelectedIndex >= 0 Then
            doaTemplate(lstObjects.SelectedIndex).Text = txtTexEdit.Text
            lstObjects.Items(lstObjects.SelectedIndex) = doaTemplate(lstObjects.SelectedIndex).Tag.ToString + ": " + txtTexEdit.Text
        End If
    End Sub

    Private Sub txtTexEdit_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTexEdit.LostFocus
    End Sub

    Public Sub ResizeMe(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Mirror of the object handler for pictures. It loads size mode, position, size and a preview,
    ''' then clears the object list selection.
    ''' </summary>
    Private Sub lstPicture_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstPictures.SelectedIndexChanged
        If lstPictures.SelectedIndex >= 0 Then
            panPosition.Enabled = True
            btnPictureDelete.Enabled = True
            btnPictureSelect.Enabled = True
            If lstPictures.SelectedIndex <> intSelectedIndex OrElse lstObjects.SelectedIndex >= 0 Then
                intSelectedIndex = lstPictures.SelectedIndex
                ' StretchImage maps to index 1 and CenterImage to 2; every other mode, such as
                ' Zoom or AutoSize, shows as 0. Setting the index raises
                ' cboPictureSizeMode_SelectedIndexChanged, which writes back Normal for index 0.
                If dpaTemplate(lstPictures.SelectedIndex).SizeMode = PictureBoxSizeMode.StretchImage Then
                    cboPictureSizeMode.SelectedIndex = 1
                ElseIf dpaTemplate(lstPictures.SelectedIndex).SizeMode = PictureBoxSizeMode.CenterImage Then
                    cboPictureSizeMode.SelectedIndex = 2
                Else
                    cboPictureSizeMode.SelectedIndex = 0
                End If
                nudLeft.Value = dpaTemplate(lstPictures.SelectedIndex).Left
                nudTop.Value = dpaTemplate(lstPictures.SelectedIndex).Top
                nudWidth.Value = dpaTemplate(lstPictures.SelectedIndex).Size.Width
                nudHeight.Value = dpaTemplate(lstPictures.SelectedIndex).Size.Height
                PictureShowSelPic.BackColor = dpaTemplate(lstPictures.SelectedIndex).BackColor
                PictureShowSelPic.Image = dpaTemplate(lstPictures.SelectedIndex).Image
                dpaTemplate(lstPictures.SelectedIndex).Focus()
                cseFocus.SelectControl(dpaTemplate(lstPictures.SelectedIndex), e)
                lstObjects.SelectedIndex = -1
            End If
        Else
            ' Empties the preview and resets the shared index. Position stays enabled only while
            ' an object is still selected.
            PictureShowSelPic.Image = Nothing
            intSelectedIndex = -1
            btnPictureDelete.Enabled = False
            btnPictureSelect.Enabled = False
            If lstObjects.SelectedIndex = -1 Then
                panPosition.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Index 0, 1 and 2 set Normal, StretchImage and CenterImage respectively. Any other index
    ''' leaves the picture's mode unchanged.
    ''' </summary>
    Private Sub cboPictureSizeMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPictureSizeMode.SelectedIndexChanged
        If lstPictures.SelectedIndex >= 0 Then
            If cboPictureSizeMode.SelectedIndex = 0 Then
                dpaTemplate(lstPictures.SelectedIndex).SizeMode = PictureBoxSizeMode.Normal
            ElseIf cboPictureSizeMode.SelectedIndex = 1 Then
                dpaTemplate(lstPictures.SelectedIndex).SizeMode = PictureBoxSizeMode.StretchImage
            ElseIf cboPictureSizeMode.SelectedIndex = 2 Then
                dpaTemplate(lstPictures.SelectedIndex).SizeMode = PictureBoxSizeMode.CenterImage
            End If
        End If
    End Sub

    ''' <summary>
    ''' Picks the target by the tab caption. Only "Objects" and "Pictures" do anything, so renaming
    ''' those tab pages stops position edits from reaching the design surface.
    ''' </summary>
    Private Sub nudTop_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudTop.ValueChanged
        Select Case tabMain.SelectedTab.Text
            Case "Objects"
                If lstObjects.SelectedIndex >= 0 Then
                    doaTemplate(lstObjects.SelectedIndex).Top = nudTop.Value
                End If
            Case "Pictures"
                If lstPictures.SelectedIndex >= 0 Then
                    dpaTemplate(lstPictures.SelectedIndex).Top = nudTop.Value
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Re-applies the current Value to the selected element when the box loses focus, through the
    ''' same path as a value change.
    ''' </summary>
    Private Sub nudTop_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudTop.LostFocus
        nudTop_ValueChanged(sender, e)
    End Sub

    Private Sub nudLeft_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles nudLeft.MouseDown
        Console.WriteLine("mousedown")
    End Sub
    Private Sub nudLeft_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudLeft.ValueChanged
        Select Case tabMain.SelectedTab.Text
            Case "Objects"
                If lstObjects.SelectedIndex >= 0 Then
                    doaTemplate(lstObjects.SelectedIndex).Left = nudLeft.Value
                End If
            Case "Pictures"
                If lstPictures.SelectedIndex >= 0 Then
                    dpaTemplate(lstPictures.SelectedIndex).Left = nudLeft.Value
                End If
        End Select
    End Sub

    Private Sub nudLeft_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudLeft.LostFocus
        nudLeft_ValueChanged(sender, e)
    End Sub

    ''' <summary>
    ''' After the resize, Top is read back into nudTop so the box shows the object's Top as it is
    ''' now. That assignment raises nudTop_ValueChanged, which writes the same Top back.
    ''' </summary>
    Private Sub nudHeight_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudHeight.ValueChanged
        Select Case tabMain.SelectedTab.Text
            Case "Objects"
                If lstObjects.SelectedIndex >= 0 Then
                    doaTemplate(lstObjects.SelectedIndex).Height = nudHeight.Value
                    nudTop.Value = doaTemplate(lstObjects.SelectedIndex).Top
                End If
            Case "Pictures"
                If lstPictures.SelectedIndex >= 0 Then
                    dpaTemplate(lstPictures.SelectedIndex).Height = nudHeight.Value
                End If
        End Select
    End Sub

    Private Sub nudHeight_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudHeight.LostFocus
        nudHeight_ValueChanged(sender, e)
    End Sub

    ''' <summary>
    ''' As with height, Left is read back into nudLeft after the width changes, and this in turn
    ''' raises nudLeft_ValueChanged.
    ''' </summary>
    Private Sub nudWidth_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudWidth.ValueChanged
        Select Case tabMain.SelectedTab.Text
            Case "Objects"
                If lstObjects.SelectedIndex >= 0 Then
                    doaTemplate(lstObjects.SelectedIndex).Width = nudWidth.Value
                    nudLeft.Value = doaTemplate(lstObjects.SelectedIndex).Left
                End If
            Case "Pictures"
                If lstPictures.SelectedIndex >= 0 Then
                    dpaTemplate(lstPictures.SelectedIndex).Width = nudWidth.Value
                End If
        End Select
    End Sub

    Private Sub nudWidth_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudWidth.LostFocus
        nudWidth_ValueChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Falls back to a gradient background type and empties both the screen picture preview and the
    ''' editor surface. The radio buttons are not changed here.
    ''' </summary>
    Private Sub btnRemoveScreenPicture_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveScreenPicture.Click
        tepTemplate.BackGroundType = TemplateBackgroundTypes.Gradient
        picScreenPicture.Image = Nothing
        picEditor.SizeMode = PictureBoxSizeMode.Zoom
        picEditor.Image = Nothing
    End Sub

    ''' <summary>
    ''' Same fallback as removing the screen picture, but clears the texture preview instead.
    ''' </summary>
    Private Sub btnRemoveScreenTexture_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveScreenTexture.Click
        tepTemplate.BackGroundType = TemplateBackgroundTypes.Gradient
        picScreenTexture.Image = Nothing
        picEditor.SizeMode = PictureBoxSizeMode.Zoom
        picEditor.Image = Nothing
    End Sub

    ''' <summary>
    ''' Cancelling the close keeps the form open when DisgardChanges returns False, that is, when
    ''' the user answers No.
    ''' </summary>
    Private Sub frmDesigner_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not DisgardChanges() Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' CheckedChanged fires both when this button becomes checked and when it is cleared, and
    ''' Checked is not tested here. The same holds for the two handlers below.
    ''' </summary>
    Private Sub radScreenGradient_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radScreenGradient.CheckedChanged
        tepTemplate.BackGroundType = TemplateBackgroundTypes.Gradient
        panScreenGradient.Visible = True
        panScreenImage.Visible = False
        panScreenTexture.Visible = False

    End Sub

    Private Sub radScreenImage_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radScreenImage.CheckedChanged
        tepTemplate.BackGroundType = TemplateBackgroundTypes.FullScreenBmp
        panScreenGradient.Visible = False
        panScreenImage.Visible = True
        panScreenTexture.Visible = False

    End Sub

    Private Sub radScreenTexture_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radScreenTexture.CheckedChanged
        tepTemplate.BackGroundType = TemplateBackgroundTypes.TinyTexture
        panScreenGradient.Visible = False
        panScreenImage.Visible = False
        panScreenTexture.Visible = True

    End Sub
    ''' <summary>
    ''' The template name follows every keystroke, including an empty box.
    ''' </summary>
    Private Sub txtName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtName.TextChanged
        tepTemplate.Name = txtName.Text
    End Sub

    ''' <summary>
    ''' Pattern shared by the numeric text boxes. The colour is reset first, then CInt converts the
    ''' text: "12" gives 12, "12.6" rounds to 13, "2.5" gives 2 by banker's rounding, and "" throws.
    ''' On a throw the box turns coral and the template field keeps its old value.
    ''' </summary>
    Private Sub txtLowOccupancyRowsThreshold_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLowOccupancyRowsThreshold.TextChanged
        Try
            txtLowOccupancyRowsThreshold.BackColor = Color.FromKnownColor(KnownColor.Window)
            tepTemplate.LowOccupancyRowsThreshold = CInt(txtLowOccupancyRowsThreshold.Text)
        Catch ex As Exception
            txtLowOccupancyRowsThreshold.BackColor = Color.Coral
        End Try
    End Sub

    ''' <summary>
    ''' Same convert-or-coral pattern, storing into RowsHeight.
    ''' </summary>
    Private Sub txtRowsHeight_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtRowsHeight.TextChanged
        Try
            txtRowsHeight.BackColor = Color.FromKnownColor(KnownColor.Window)
            tepTemplate.RowsHeight = CInt(txtRowsHeight.Text)
        Catch ex As Exception
            txtRowsHeight.BackColor = Color.Coral
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern for MaxRowsPerScreen; the text "0" converts and is stored like any other
    ''' integer.
    ''' </summary>
    Private Sub txtMaxRowsPerScreen_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMaxRowsPerScreen.TextChanged
        Try
            txtMaxRowsPerScreen.BackColor = Color.FromKnownColor(KnownColor.Window)
            tepTemplate.MaxRowsPerScreen = CInt(txtMaxRowsPerScreen.Text)
        Catch ex As Exception
            txtMaxRowsPerScreen.BackColor = Color.Coral
        End Try
    End Sub

    Private Sub txtColumnsWidth_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtColumnsWidth.TextChanged
        Try
            txtColumnsWidth.BackColor = Color.FromKnownColor(KnownColor.Window)
            tepTemplate.ColumnsWidth = CInt(txtColumnsWidth.Text)
        Catch ex As Exception
            txtColumnsWidth.BackColor = Color.Coral
        End Try

    End Sub

    Private Sub txtColumnsPerRow_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtColumnsPerRow.TextChanged
        Try
            txtColumnsPerRow.BackColor = Color.FromKnownColor(KnownColor.Window)
            tepTemplate.ColumnsPerRow = CInt(txtColumnsPerRow.Text)
        Catch ex As Exception
            txtColumnsPerRow.BackColor = Color.Coral
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern for BlendingTime. The text is stored as the converted integer with no range
    ''' check.
    ''' </summary>
    Private Sub txtBlendingTime_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBlendingTime.TextChanged
        Try
            txtBlendingTime.BackColor = Color.FromKnownColor(KnownColor.Window)
            tepTemplate.BlendingTime = CInt(txtBlendingTime.Text)
        Catch ex As Exception
            txtBlendingTime.BackColor = Color.Coral
        End Try
    End Sub

    Private Sub txtGroupSectionHeight_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtGroupSectionHeight.TextChanged
        Try
            txtGroupSectionHeight.BackColor = Color.FromKnownColor(KnownColor.Window)
            tepTemplate.GroupSectionHeight = CInt(txtGroupSectionHeight.Text)
        Catch ex As Exception
            txtGroupSectionHeight.BackColor = Color.Coral
        End Try
    End Sub

    Private Sub txtGroupMaxRows_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtGroupMaxRows.TextChanged
        Try
            txtGroupMaxRows.BackColor = Color.FromKnownColor(KnownColor.Window)
            tepTemplate.GroupMaxRows = CInt(txtGroupMaxRows.Text)
        Catch ex As Exception
            txtGroupMaxRows.BackColor = Color.Coral
        End Try
    End Sub

    Private Sub txtGroupSpacing_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtGroupSpacing.TextChanged
        Try
            txtGroupSpacing.BackColor = Color.FromKnownColor(KnownColor.Window)
            tepTemplate.GroupSpacing = CInt(txtGroupSpacing.Text)
        Catch ex As Exception
            txtGroupSpacing.BackColor = Color.Coral
        End Try
    End Sub

    ''' <summary>
    ''' Check boxes write their state straight through, with no conversion step that could fail.
    ''' </summary>
    Private Sub chkHideText_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHideText.CheckedChanged
        tepTemplate.HideText_1 = chkHideText.Checked
    End Sub

    Private Sub chkGroupShowAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGroupShowAll.CheckedChanged
        tepTemplate.GroupShowAll = chkGroupShowAll.Checked
    End Sub

    Private Sub chkGroupAllowSplit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGroupAllowSplit.CheckedChanged
        tepTemplate.GroupAllowSplit = chkGroupAllowSplit.Checked
    End Sub

    ''' <summary>
    ''' Stores the chosen DisplayItem ID, then has viewMAXDrawing.PictureSize work on objBitmap and
    ''' Rect for that size. picEditor is then sized to Rect and shows the bitmap unscaled. Any
    ''' exception is shown in a message box and skips the later steps, even though ScreenSizeID may
    ''' already have changed.
    ''' </summary>
    Private Sub cboScreenSize_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboScreenSize.SelectedIndexChanged
        Try
            If cboScreenSize.SelectedIndex <> -1 Then
                tepTemplate.ScreenSizeID = CType(cboScreenSize.Items.Item(cboScreenSize.SelectedIndex), DisplayItem).ID
                viewMAXDrawing.PictureSize(strModule, strDBConnection, tepTemplate.ScreenSizeID, objBitmap, Rect)
                Dim g As Graphics = Graphics.FromImage(objBitmap)
                g.Dispose()
                picEditor.SizeMode = PictureBoxSizeMode.Normal
                picEditor.Width = Rect.Width
                picEditor.Height = Rect.Height
                picEditor.Image = objBitmap
                PictureEditor.SizeMode = PictureBoxSizeMode.StretchImage
                ' Runs after the editor surface has its new size and bitmap. It is followed by
                ' refilling the next-event template combo.
                UpdatefromPropertyScreen()
                FillNextEventTemplateCombo()
            End If
        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            MsgBox(ex.ToString(), MsgBoxStyle.Critical, "General Error")

        End Try
    End Sub


    Private Sub cboStartTemplate_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboStartTemplate.SelectedIndexChanged
        If cboStartTemplate.SelectedIndex <> -1 Then
            ' Every item must be a DisplayItem, or CType throws InvalidCastException. This handler
            ' has no Try, so the exception leaves it.
            tepTemplate.StartTemplateID = CType(cboStartTemplate.Items.Item(cboStartTemplate.SelectedIndex), DisplayItem).ID
        End If
    End Sub
    ''' <summary>
    ''' Combo items are cast to DisplayItem to read their ID. With no selection (-1) the stored
    ''' template ID stays as it was.
    ''' </summary>
    Private Sub cboLowOccupancyTemplate_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboLowOccupancyTemplate.SelectedIndexChanged
        If cboLowOccupancyTemplate.SelectedIndex <> -1 Then
            tepTemplate.LowOccupancyTemplateID = CType(cboLowOccupancyTemplate.Items.Item(cboLowOccupancyTemplate.SelectedIndex), DisplayItem).ID
        End If
    End Sub

    Private Sub cboNextEventTemplate_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboNextEventTemplate.SelectedIndexChanged
        If cboNextEventTemplate.SelectedIndex <> -1 Then
            tepTemplate.NextEventTemplateID = CType(cboNextEventTemplate.Items.Item(cboNextEventTemplate.SelectedIndex), DisplayItem).ID
        End If
    End Sub

    ''' <summary>
    ''' The raw combo index is stored as the sort order, matching the eOrder values.
    ''' </summary>
    Private Sub cboSortOrder_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSortOrder.SelectedIndexChanged
        If cboSortOrder.SelectedIndex <> -1 Then
            tepTemplate.SortOrder = cboSortOrder.SelectedIndex
        End If
    End Sub

    ''' <summary>
    ''' The blending type is stored one-based: the first combo entry, index 0, stores 1.
    ''' </summary>
    Private Sub cboBlendingTypes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboBlendingTypes.SelectedIndexChanged
        If cboBlendingTypes.SelectedIndex <> -1 Then
            tepTemplate.BlendingType = cboBlendingTypes.SelectedIndex + 1
        End If
    End Sub

    ''' <summary>
    ''' Collects the names of the controls FormChangedComponent1 reports as changed, but only the
    ''' builder's length is tested. It returns False only when something changed and the user
    ''' answers No, and True when nothing changed or the user answers Yes.
    ''' </summary>
    Private Function DisgardChanges() As Boolean
        Dim sb As New Text.StringBuilder
        For Each ctl As Control In FormChangedComponent1.ControlsThatHaveChanged
            sb.AppendLine(ctl.Name)
        Next
        If sb.Length > 0 Then
            If MessageBox.Show("Do you really want to discard your changes?", "Discard changes?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                Return False
            End If
        End If
        Return True
    End Function

End Class
