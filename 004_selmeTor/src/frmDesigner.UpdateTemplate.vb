' Saves and checks the template designer's state and handles a few editor interactions.
' UpdateTemplate first captures the chosen background in a ScreenBackground. It then has CreateXML
' build a UTF-8 XML description of the parameters, background, pictures and text labels, and
' serializes the text objects separately. Finally it writes all of this, with the template
' settings, into one NVTemplate row. IsValidForm checks the name and the numeric text boxes,
' clamping negative entries. The remaining handlers work on the form-level tepTemplate and
' doaTemplate: mouse-wheel zoom, clearing the selection on a click in the editor, and changing the
' alignment or transparency of the label selected in lstObjects.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Xml
Imports System.IO
Imports selmeTor.DesignObjectList


Partial Public Class frmDesigner
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves the current designer state over the existing NVTemplate row with this ID. It writes
    ''' the background, the serialized text objects, the row and group settings, and the XML
    ''' description in one UPDATE. Returns False, after showing the error, when the update failed.
    ''' </summary>
    Private Function UpdateTemplate(ByVal TemplateID As Integer) As Boolean
        ' The background bytes, the XML and the text-object bytes are all built before the
        ' connection opens, so an exception thrown while building them skips the database
        ' entirely. Any exception ends in the Catch below, after which the function falls through
        ' and returns the Boolean default.
        Try
            Dim sqlString As String
            Dim arrImage As Byte()
            Dim arrImage1 As Byte()
            Dim images As Byte()
            Dim sbgTemplate As ScreenBackground
            images = Nothing
            ' Starts as a default ScreenBackground, so a BackGroundType that matches none of the
            ' three cases below still hands an object to CreateXML and to the parameter code.
            sbgTemplate = New ScreenBackground

            ' Only the branch for the current type fills images, so this one array serves
            ' whichever of the fullimage and smallimage columns that type uses. Each picture is
            ' saved in its own RawFormat, so the stored bytes keep the format the image was loaded
            ' in.
            Select Case tepTemplate.BackGroundType
                Case TemplateBackgroundTypes.Gradient
                    ' A gradient keeps the two swatch colors and the style index chosen in
                    ' cboGradient, and produces no image bytes.
                    sbgTemplate = New ScreenBackground(tepTemplate.BackGroundType, txtColor1.BackColor, txtColor2.BackColor, cboGradient.SelectedIndex)
                Case TemplateBackgroundTypes.FullScreenBmp
                    Using ms = New MemoryStream
                        If Not picScreenPicture.Image Is Nothing Then
                            picScreenPicture.Image.Save(ms, picScreenPicture.Image.RawFormat)
                            images = ms.ToArray()
                        End If
                    End Using
                    sbgTemplate = New ScreenBackground(tepTemplate.BackGroundType, images)
                Case TemplateBackgroundTypes.TinyTexture
                    Using ms = New MemoryStream
                        If Not picScreenTexture.Image Is Nothing Then
                            picScreenTexture.Image.Save(ms, picScreenTexture.Image.RawFormat)
                            images = ms.ToArray()
                        End If
                    End Using
                    sbgTemplate = New ScreenBackground(tepTemplate.BackGroundType, images)
            End Select
            ' CreateXML receives the same sbgTemplate, so the Screen section of the XML describes
            ' exactly the background stored in the columns below. It returns Nothing if writing
            ' fails.
            arrImage = CreateXML(tepTemplate, sbgTemplate, doaTemplate, dpaTemplate)
            ' The text objects also go into their own byte array for the TextDetails column,
            ' separate from their description inside the XML.
            arrImage1 = DesignObjectDataAccess.SaveObjecty2ByteArrray(doaTemplate)
            Using DBConn As New SqlConnection(strDBConnection)   ' crea la connessione al DB
                DBConn.Open()    ' apre la connessione al db
                sqlString = "UPDATE "    ' inizializza sqlString
                sqlString = sqlString & "NVTemplate SET "
                sqlString = sqlString & "Version = @Version, "
                sqlString = sqlString & "PicSize = @PicSize, "
                sqlString = sqlString & "BackGroundType = @BackGroundType, "
                sqlString = sqlString & "color1 = @color1, "
                sqlString = sqlString & "color2 = @color2, "
                sqlString = sqlString & "GradientType = @GradientType, "
                sqlString = sqlString & "Name = @Name, "
                sqlString = sqlString & "fullimage = @fullimage, "
                sqlString = sqlString & "smallimage = @smallimage, "
                sqlString = sqlString & "TextDetails = @TextDetails, "
                sqlString = sqlString & "HideText_1 = @HideText_1, "
                sqlString = sqlString & "RowsHeight = @RowsHeight, "
                sqlString = sqlString & "MaxRowsPerScreen = @MaxRowsPerScreen, "
                sqlString = sqlString & "ColumnsWidth = @ColumnsWidth, "
                sqlString = sqlString & "ColumnsPerRow = @ColumnsPerRow, "
                sqlString = sqlString & "SortOrder = @SortOrder, "
                sqlString = sqlString & "BlendingType = @BlendingType, "
                sqlString = sqlString & "BlendingTime = @BlendingTime, "
                sqlString = sqlString & "GroupShowAll = @GroupShowAll, "
                sqlString = sqlString & "GroupAllowSplit = @GroupAllowSplit, "
                sqlString = sqlString & "GroupSectionHeight = @GroupSectionHeight, "
                sqlString = sqlString & "GroupMaxRows = @GroupMaxRows, "
                sqlString = sqlString & "GroupSpacing = @GroupSpacing, "
                sqlString = sqlString & "NVStartTemplateID = @NVStartTemplateID, "
                sqlString = sqlString & "NVLowOccupancyTemplateID = @NVLowOccupancyTemplateID, "
                sqlString = sqlString & "LowOccupancyRowsThreshold = @LowOccupancyRowsThreshold, "
                sqlString = sqlString & "NVNextEventTemplateID = @NVNextEventTemplateID, "
                sqlString = sqlString & "XMLCode = @XMLCode, "
                sqlString = sqlString & "StatusLEDLevel = @StatusLEDLevel, "
                sqlString = sqlString & "StatusLEDColor = @StatusLEDColor "
                ' The row is chosen by TemplateID appended as text. The affected row count is
                ' never read, so an ID with no matching row still leads to True.
                sqlString = sqlString & "WHERE ID = " & TemplateID
                Using objSQLCommand As New SqlCommand(sqlString, DBConn)       ' crea il comando
                    With objSQLCommand
                        ' SqlClient binds parameters by name, so the order of these Add calls need
                        ' not follow the SET list. StatusLEDColor, for instance, is added before
                        ' StatusLEDLevel.
                        .Parameters.Add(New SqlParameter("@Version", SqlDbType.Int)).Value = intTemplateVersion
                        .Parameters.Add(New SqlParameter("@PicSize", SqlDbType.Int)).Value = tepTemplate.ScreenSizeID
                        .Parameters.Add(New SqlParameter("@BackGroundType", SqlDbType.Int)).Value = tepTemplate.BackGroundType
                        ' Colors are stored as signed ARGB integers, so opaque white is stored as
                        ' -1. For the image background types, the three gradient columns are set
                        ' to database null instead.
                        If tepTemplate.BackGroundType = TemplateBackgroundTypes.Gradient Then
                            .Parameters.Add(New SqlParameter("@Color1", SqlDbType.Int)).Value = sbgTemplate.Color1.ToArgb
                            .Parameters.Add(New SqlParameter("@Color2", SqlDbType.Int)).Value = sbgTemplate.Color2.ToArgb
                            .Parameters.Add(New SqlParameter("@GradientType", SqlDbType.Int)).Value = sbgTemplate.GradientType
                        Else
                            .Parameters.Add(New SqlParameter("@Color1", SqlDbType.Int)).Value = SqlTypes.SqlInt16.Null
                            .Parameters.Add(New SqlParameter("@Color2", SqlDbType.Int)).Value = SqlTypes.SqlInt16.Null
                            .Parameters.Add(New SqlParameter("@GradientType", SqlDbType.Int)).Value = SqlTypes.SqlInt16.Null
                        End If
                        .Parameters.Add(New SqlParameter("@Name", SqlDbType.NVarChar)).Value = tepTemplate.Name
                        ' Only the column that matches the background type gets the bytes, and the
                        ' other is set to null. A gradient sets both image columns to null.
                        If tepTemplate.BackGroundType = TemplateBackgroundTypes.TinyTexture Then
                            .Parameters.Add(New SqlParameter("@SmallImage", SqlDbType.Image, images.Length)).Value = images
                        Else
                            .Parameters.Add(New SqlParameter("@SmallImage", SqlDbType.Image)).Value = SqlTypes.SqlBinary.Null
                        End If
                        If tepTemplate.BackGroundType = TemplateBackgroundTypes.FullScreenBmp Then
                            .Parameters.Add(New SqlParameter("@fullimage", SqlDbType.Image, images.Length)).Value = images
                        Else
                            .Parameters.Add(New SqlParameter("@fullimage", SqlDbType.Image)).Value = SqlTypes.SqlBinary.Null
                        End If
                        .Parameters.Add(New SqlParameter("@TextDetails", SqlDbType.Image)).Value = arrImage1

                        ' Booleans are written as an explicit 1 or 0 for the bit columns. The same
                        ' pattern repeats for the two group flags below.
                        If tepTemplate.HideText_1 Then
                            .Parameters.Add(New SqlParameter("@HideText_1", SqlDbType.Bit)).Value = 1
                        Else
                            .Parameters.Add(New SqlParameter("@HideText_1", SqlDbType.Bit)).Value = 0
                        End If

                        .Parameters.Add(New SqlParameter("@RowsHeight", SqlDbType.Int)).Value = tepTemplate.RowsHeight
                        .Parameters.Add(New SqlParameter("@MaxRowsPerScreen", SqlDbType.Int)).Value = tepTemplate.MaxRowsPerScreen
                        .Parameters.Add(New SqlParameter("@ColumnsWidth", SqlDbType.Int)).Value = tepTemplate.ColumnsWidth
                        .Parameters.Add(New SqlParameter("@ColumnsPerRow", SqlDbType.Int)).Value = tepTemplate.ColumnsPerRow
                        .Parameters.Add(New SqlParameter("@SortOrder", SqlDbType.Int)).Value = tepTemplate.SortOrder
                        .Parameters.Add(New SqlParameter("@BlendingType", SqlDbType.Int)).Value = tepTemplate.BlendingType
                        .Parameters.Add(New SqlParameter("@BlendingTime", SqlDbType.Int)).Value = tepTemplate.BlendingTime
                        .Parameters.Add(New SqlParameter("@NVStartTemplateID", SqlDbType.Int)).Value = tepTemplate.StartTemplateID

                        If tepTemplate.GroupShowAll Then
                            .Parameters.Add(New SqlParameter("@GroupShowAll", SqlDbType.Bit)).Value = 1
                        Else
                            .Parameters.Add(New SqlParameter("@GroupShowAll", SqlDbType.Bit)).Value = 0
                        End If

                        If tepTemplate.GroupAllowSplit Then
                            .Parameters.Add(New SqlParameter("@GroupAllowSplit", SqlDbType.Bit)).Value = 1
                        Else
                            .Parameters.Add(New SqlParameter("@GroupAllowSplit", SqlDbType.Bit)).Value = 0
                        End If

                        .Parameters.Add(New SqlParameter("@GroupSectionHeight", SqlDbType.Int)).Value = tepTemplate.GroupSectionHeight
                        .Parameters.Add(New SqlParameter("@GroupMaxRows", SqlDbType.Int)).Value = tepTemplate.GroupMaxRows
                        .Parameters.Add(New SqlParameter("@GroupSpacing", SqlDbType.Int)).Value = tepTemplate.GroupSpacing

                        .Parameters.Add(New SqlParameter("@NVLowOccupancyTemplateID", SqlDbType.Int)).Value = tepTemplate.LowOccupancyTemplateID
                        .Parameters.Add(New SqlParameter("@LowOccupancyRowsThreshold", SqlDbType.Int)).Value = tepTemplate.LowOccupancyRowsThreshold
                        .Parameters.Add(New SqlParameter("@NVNextEventTemplateID", SqlDbType.Int)).Value = tepTemplate.NextEventTemplateID

                        .Parameters.Add(New SqlParameter("@XMLCode", SqlDbType.Image)).Value = arrImage


                        ' The LED color comes straight from the panel swatch as ARGB. The level
                        ' comes from the text box text, which IsValidForm checks as numeric and
                        ' clamps to the range 0 to 100.
                        .Parameters.Add(New SqlParameter("@StatusLEDColor", SqlDbType.Int)).Value = Me.panStatusLEDColor.BackColor.ToArgb
                        .Parameters.Add(New SqlParameter("@StatusLEDLevel", SqlDbType.Int)).Value = Me.txtStatusLEDLevel.Text

                        ' Runs the single UPDATE. The Using blocks dispose the command and the
                        ' connection whether it succeeds or throws.
                        .ExecuteNonQuery()    ' esegue il comando SQL
                    End With
                End Using
            End Using
            Return True
        Catch ex As Exception
            ' The error goes to the console, to the main form's log and to the user. No value is
            ' returned in this branch, so the caller receives False.
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        End Try
    End Function
    ''' <summary>
    ''' Builds the template description as XML in a memory stream and returns its bytes. The root
    ''' Template element holds Parameters, Screen, an optional Pictures element and Objects, in that
    ''' order. If anything throws, it writes the exception to the console and returns Nothing.
    ''' </summary>
    Private Function CreateXML(ByVal tepTemplate As TemplateParameter, ByVal sbgTemplate As ScreenBackground, ByVal doaLabels As DesignObjectArray, ByVal dpaPictures As DesignPictureArray) As Byte()
        Try
            Dim MyStream As New MemoryStream
            Dim MyXmlWriterSettings As New System.Xml.XmlWriterSettings
            MyXmlWriterSettings.Encoding = System.Text.Encoding.UTF8
            Dim MyXmlWriter As XmlWriter = System.Xml.XmlWriter.Create(MyStream, MyXmlWriterSettings)
            With MyXmlWriter
                Dim myFieldInfo As System.Reflection.FieldInfo
                ' The document declaration is written first, so it carries the UTF-8 encoding set
                ' in the writer settings.
                .WriteStartDocument()

                .WriteStartElement("Template")

                .WriteStartElement("Parameters")

                ' Each public field of the TemplateParameter becomes one child element named after
                ' the field and holding the field's ToString text. A public field added to that
                ' type therefore shows up here with no change to this method. Each value is also
                ' echoed to the console as name=value.
                Dim myFields() As System.Reflection.FieldInfo = tepTemplate.GetType().GetFields()
                For Each myFieldInfo In myFields
                    Console.WriteLine(myFieldInfo.Name & "=" & myFieldInfo.GetValue(tepTemplate).ToString)
                    .WriteStartElement(myFieldInfo.Name)
                    .WriteString(myFieldInfo.GetValue(tepTemplate).ToString)
                    .WriteEndElement()
                Next

                .WriteEndElement()

                .WriteStartElement("Screen")

                ' Value 0 writes a Gradient element with the style and both colors as attributes.
                ' Values 1 and 2 write the image bytes as Base64, or nothing when no image is set,
                ' and other values leave Screen empty. Colors here use Color.ToString, a text form
                ' such as Color [White], unlike the ARGB integers used for the labels further
                ' down.
                Select Case sbgTemplate.BackgroundType
                    Case 0

                        .WriteStartElement("Gradient")
                        .WriteStartAttribute("Type")
                        .WriteString(sbgTemplate.GradientType.ToString)
                        .WriteEndAttribute()

                        .WriteStartAttribute("Color1")
                        .WriteString(sbgTemplate.Color1.ToString)
                        .WriteEndAttribute()

                        .WriteStartAttribute("Color2")
                        .WriteString(sbgTemplate.Color2.ToString)
                        .WriteEndAttribute()

                        .WriteEndElement()

                    Case 1, 2
                        If Not sbgTemplate.Image Is Nothing Then
                            .WriteStartElement("Image")
                            .WriteBase64(sbgTemplate.Image, 0, sbgTemplate.Image.Length)
                            .WriteEndElement()
                        End If

                End Select

                .WriteEndElement()

                ' The following block defines all other contents of the screen.

                If dpaPictures.ItemCount > 0 Then
                    ' Reached only when dpaPictures has items. Each Picture records its position
                    ' and size as attributes and its image, saved in its own format, as Base64 in
                    ' a nested Image element.
                    .WriteStartElement("Pictures")
                    For Each dpcItem As PictureBox In dpaPictures
                        .WriteStartElement("Picture")

                        .WriteStartAttribute("X")
                        .WriteString(dpcItem.Location.X.ToString)
                        .WriteEndAttribute()

                        .WriteStartAttribute("Y")
                        .WriteString(dpcItem.Location.Y.ToString)
                        .WriteEndAttribute()

                        .WriteStartAttribute("Width")
                        .WriteString(dpcItem.Width.ToString)
                        .WriteEndAttribute()

                        .WriteStartAttribute("Height")
                        .WriteString(dpcItem.Height.ToString)
                        .WriteEndAttribute()
                        Using ms = New MemoryStream
                            Dim arrImage As Byte() = Nothing
                            If Not dpcItem.Image Is Nothing Then
                                dpcItem.Image.Save(ms, dpcItem.Image.RawFormat)
                                arrImage = ms.ToArray()
                            End If
                            .WriteStartElement("Image")
                            .WriteBase64(arrImage, 0, arrImage.Length)
                            .WriteEndElement()
                        End Using

                    Next
                    .WriteEndElement()
                End If

                ' Objects is written even when there are no labels. Each Label records its text,
                ' position and size, both colors as signed ARGB integers, the Font's ToString
                ' text, and the TextAlign name such as MiddleLeft.
                .WriteStartElement("Objects")
                For Each lblItem As Label In doaLabels
                    .WriteStartElement("Object")

                    .WriteStartAttribute("Value")
                    .WriteString(lblItem.Text)
                    .WriteEndAttribute()

                    .WriteStartAttribute("X")
                    .WriteString(lblItem.Location.X.ToString)
                    .WriteEndAttribute()

                    .WriteStartAttribute("Y")
                    .WriteString(lblItem.Location.Y.ToString)
                    .WriteEndAttribute()

                    .WriteStartAttribute("Width")
                    .WriteString(lblItem.Width.ToString)
                    .WriteEndAttribute()

                    .WriteStartAttribute("Height")
                    .WriteString(lblItem.Height.ToString)
                    .WriteEndAttribute()

                    .WriteStartAttribute("ForeColor")
                    .WriteString(lblItem.ForeColor.ToArgb.ToString)
                    .WriteEndAttribute()

                    .WriteStartAttribute("BackColor")
                    .WriteString(lblItem.BackColor.ToArgb.ToString)
                    .WriteEndAttribute()

                    .WriteStartAttribute("Font")
                    .WriteString(lblItem.Font.ToString)
                    .WriteEndAttribute()

                    .WriteStartAttribute("Align")
                    .WriteString(lblItem.TextAlign.ToString)
                    .WriteEndAttribute()

                    .WriteEndElement()
                Next
                .WriteEndElement()

                ' Need to close the outer element
                ' Calling WriteEndDocument will do this for us
                .WriteEndElement()
                .WriteEndDocument()

                ' The writer buffers its output. Flush and Close must run before the stream is
                ' read, or the closing tags may be missing from the returned bytes.
                .Flush()
                .Close()

                ' MemoryStream.ToArray still returns the full content after the writer is closed,
                ' so the bytes include the end of the document.
                Return MyStream.ToArray()

            End With
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Resets the background controls to their defaults: the transparent option is checked, both
    ''' gradient swatches are white, the gradient style index is 1, and neither the full-screen nor
    ''' the texture picture is set.
    ''' </summary>
    Private Sub ClearBackGroundTab()
        Me.radScreenTransparent.Checked = True
        txtColor1.BackColor = Color.White
        txtColor2.BackColor = Color.White
        Me.cboGradient.SelectedIndex = 1
        Me.picScreenPicture.Image = Nothing
        Me.picScreenTexture.Image = Nothing
    End Sub
    ''' <summary>
    ''' Checks the template name and then each numeric setting in turn, stopping at the first
    ''' problem with a message and False. A value that is numeric but negative is not rejected: the
    ''' text box is rewritten to 0, or to 1 for blending time. The LED brightness is clamped at both
    ''' ends, so 150 becomes 100 and -5 becomes 0.
    ''' </summary>
    Private Function IsValidForm() As Boolean
        If Trim$(tepTemplate.Name) = "" Then
            MsgBox("Please enter a 'Name' for this template", MsgBoxStyle.Exclamation, Me.Text)
            Return False
        End If
        ' IsNumeric accepts decimals such as 2.6. CInt rounds that to 3 only for the sign test,
        ' and the text box keeps the decimal text.
        If Not IsNumeric(Me.txtRowsHeight.Text) Then
            MsgBox("Please enter a number => 0 for 'Rows height'", MsgBoxStyle.Exclamation, Me.Text)
            Return False
        Else
            If CInt(Me.txtRowsHeight.Text) < 0 Then Me.txtRowsHeight.Text = "0"
        End If
        If Not IsNumeric(Me.txtMaxRowsPerScreen.Text) Then
            MsgBox("Please enter a number > 0 for 'Number of rows per screen'", MsgBoxStyle.Exclamation, Me.Text)
            Return False
        Else
            If CInt(Me.txtMaxRowsPerScreen.Text) < 0 Then Me.txtMaxRowsPerScreen.Text = "0"
        End If
        If Not IsNumeric(Me.txtColumnsWidth.Text) Then
            MsgBox("Please enter a number > 0 for 'Number of columns width'", MsgBoxStyle.Exclamation, Me.Text)
            Return False
        Else
            If CInt(Me.txtColumnsWidth.Text) < 0 Then Me.txtColumnsWidth.Text = "0"
        End If
        If Not IsNumeric(Me.txtColumnsPerRow.Text) Then
            MsgBox("Please enter a number > 0 for 'Number of columns per row'", MsgBoxStyle.Exclamation, Me.Text)
            Return False
        Else
            If CInt(Me.txtColumnsPerRow.Text) < 0 Then Me.txtColumnsPerRow.Text = "0"
        End If
        If Not IsNumeric(Me.txtBlendingTime.Text) Then
            MsgBox("Please enter a number > 0 for 'Blendig Time'", MsgBoxStyle.Exclamation, Me.Text)
            Return False
        Else
            If CInt(Me.txtBlendingTime.Text) < 0 Then Me.txtBlendingTime.Text = "1"
        End If
        If Not IsNumeric(Me.txtMaxRowsPerScreen.Text) Then
            MsgBox("Please enter a number > 0 for 'Number of rows per screen'", MsgBoxStyle.Exclamation, Me.Text)
            Return False
        Else
            If CInt(Me.txtMaxRowsPerScreen.Text) < 0 Then Me.txtMaxRowsPerScreen.Text = "0"
        End If
        If Not IsNumeric(Me.txtGroupSectionHeight.Text) Then
            MsgBox("Please enter a number > 0 for 'Group display section height'", MsgBoxStyle.Exclamation, Me.Text)
            Return False
        Else
            If CInt(Me.txtGroupSectionHeight.Text) < 0 Then Me.txtGroupSectionHeight.Text = "0"
        End If
        If Not IsNumeric(Me.txtGroupMaxRows.Text) Then
            MsgBox("Please enter a number > 0 for 'Number of rows per group'", MsgBoxStyle.Exclamation, Me.Text)
            Return False
        Else
            If CInt(Me.txtGroupMaxRows.Text) < 0 Then Me.txtGroupMaxRows.Text = "0"
        End If
        If Not IsNumeric(Me.txtGroupSpacing.Text) Then
            MsgBox("Please enter a number > 0 for 'Group display section height'", MsgBoxStyle.Exclamation, Me.Text)
            Return False
        Else
            If CInt(Me.txtGroupSpacing.Text) < 0 Then Me.txtGroupSpacing.Text = "0"
        End If
        If Not IsNumeric(Me.txtLowOccupancyRowsThreshold.Text) Then
            MsgBox("Please enter a number > 0 for 'Low occupancy rows threshold'", MsgBoxStyle.Exclamation, Me.Text)
            Return False
        Else
            If CInt(Me.txtLowOccupancyRowsThreshold.Text) < 0 Then Me.txtLowOccupancyRowsThreshold.Text = "0"
        End If


        If Not IsNumeric(txtStatusLEDLevel.Text) Then
            MsgBox("Please enter a number between 0 and 100 for'Status LED brightness'", MsgBoxStyle.Exclamation, Me.Text)
            Return False
        Else
            If CInt(Me.txtStatusLEDLevel.Text) < 0 Then Me.txtStatusLEDLevel.Text = "0"
            If CInt(Me.txtStatusLEDLevel.Text) > 100 Then Me.txtStatusLEDLevel.Text = "100"

        End If

        Return True
    End Function

    ''' <summary>
    ''' Turns each whole wheel notch of 120 delta units into one zoom step. A partial delta under
    ''' 120 from a fine-grained wheel therefore gives zero steps and leaves the zoom unchanged. The
    ''' zoom is handled as an integer percentage, and the wheel direction decides whether each step
    ''' enlarges or reduces it.
    ''' </summary>
    Private Sub PictureEditor_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureEditor.MouseWheel, picEditor.MouseWheel

        If e.Delta <> 0 Then
            Dim i, numTicks As Integer
            Dim zoomOut As Boolean
            numTicks = Math.Abs(e.Delta \ 120)
            zoomOut = e.Delta < 0
            Dim z As Integer = CInt(ZoomIt * 100)

            For i = 1 To numTicks

                ' At or below 100, each step doubles or halves the percentage; above 100, each
                ' step adds or removes 50. For example, starting from 100, two notches in give 200
                ' and then 250, and four notches out from 250 give 200, 150, 100 and then 50.
                ' Halving uses integer division, so 25 becomes 12.
                If z <= 100 Then
                    'Dobbiamo effettuare uno zoom unidirezionale per gestire la prima
                    'percentuale (da 50% a 100%)
                    If zoomOut Then
                        z \= 2
                    Else
                        z *= 2
                    End If
                Else
                    If zoomOut Then
                        z -= 50
                    Else
                        ' Growth is refused only once the value is above 600, so 600 can still
                        ' step up to 650, which is the largest value reachable.
                        If z > 600 Then
                            ' do nothing
                        Else
                            z += 50
                        End If
                    End If
                End If
            Next
            ' Dividing by 100 gives a fractional factor, so 250 becomes 2.5 and 50 becomes 0.5.
            Me.ZoomIt = z / 100
        End If

    End Sub

    ''' <summary>
    ''' A click on the editor clears any selection. Both lists lose their selection, the position
    ''' and size fields go to zero, and the first tab is shown. The background option that matches
    ''' tepTemplate.BackGroundType is then checked again, and any other type leaves the options as
    ''' they are.
    ''' </summary>
    Private Sub PictureEditor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureEditor.Click, picEditor.Click
        Me.PictureEditor.Focus()
        Me.lstObjects.SelectedIndex = -1
        Me.lstPictures.SelectedIndex = -1
        Me.nudLeft.Value = 0
        Me.nudTop.Value = 0
        Me.nudHeight.Value = 0
        Me.nudWidth.Value = 0
        Me.tabMain.SelectedIndex = 0
        If tepTemplate.BackGroundType = TemplateBackgroundTypes.Gradient Then
            Me.radScreenGradient.Checked = True
        ElseIf tepTemplate.BackGroundType = TemplateBackgroundTypes.FullScreenBmp Then
            Me.radScreenImage.Checked = True
        ElseIf tepTemplate.BackGroundType = TemplateBackgroundTypes.TinyTexture Then
            Me.radScreenTexture.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Maps the combo position to a ContentAlignment: center, left and right for the middle row,
    ''' then the top row, then the bottom row. Positions outside 0 to 8 change nothing. The
    ''' lstObjects index is used directly as the index into doaTemplate, so the two must list the
    ''' objects in the same order.
    ''' </summary>
    Private Sub cboTextAlign_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTextAlign.SelectedIndexChanged
        If Me.lstObjects.SelectedIndex >= 0 Then
            Select Case cboTextAlign.SelectedIndex
                Case 0
                    doaTemplate.Item(Me.lstObjects.SelectedIndex).TextAlign = ContentAlignment.MiddleCenter
                Case 1
                    doaTemplate.Item(Me.lstObjects.SelectedIndex).TextAlign = ContentAlignment.MiddleLeft
                Case 2
                    doaTemplate.Item(Me.lstObjects.SelectedIndex).TextAlign = ContentAlignment.MiddleRight
                Case 3
                    doaTemplate.Item(Me.lstObjects.SelectedIndex).TextAlign = ContentAlignment.TopCenter
                Case 4
                    doaTemplate.Item(Me.lstObjects.SelectedIndex).TextAlign = ContentAlignment.TopLeft
                Case 5
                    doaTemplate.Item(Me.lstObjects.SelectedIndex).TextAlign = ContentAlignment.TopRight
                Case 6
                    doaTemplate.Item(Me.lstObjects.SelectedIndex).TextAlign = ContentAlignment.BottomCenter
                Case 7
                    doaTemplate.Item(Me.lstObjects.SelectedIndex).TextAlign = ContentAlignment.BottomLeft
                Case 8
                    doaTemplate.Item(Me.lstObjects.SelectedIndex).TextAlign = ContentAlignment.BottomRight
            End Select

        End If
    End Sub

    ''' <summary>
    ''' Checking the box makes the selected label's background Transparent, shows white in the color
    ''' swatch and disables the color controls. Unchecking only re-enables those controls; this
    ''' method does not give the label a color back. With nothing selected, only the information
    ''' message is shown.
    ''' </summary>
    Private Sub chkTextBGTransparent_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTextBGTransparent.CheckedChanged
        If Me.lstObjects.SelectedIndex >= 0 Then
            If Me.chkTextBGTransparent.Checked = True Then
                txtBGcolor.BackColor = Color.White
                doaTemplate.Item(Me.lstObjects.SelectedIndex).BackColor = Color.Transparent
                Me.txtBGcolor.Enabled = False
                Me.labTextBGColor.Enabled = False
                Me.btnTextBGColor.Enabled = False
            Else
                Me.txtBGcolor.Enabled = True
                Me.labTextBGColor.Enabled = True
                Me.btnTextBGColor.Enabled = True
            End If
        Else
            MsgBox("Select Text to Change", MsgBoxStyle.Information, "Information")
        End If
    End Sub

End Class
