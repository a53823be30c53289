' Draws a dashed grid on the designer surface and writes the template being edited to the
' database, or deletes its child rows. Surface bounds and grid size go through the same steps:
' divide by 100, multiply by 300, then multiply by ZoomIt. Every grid line starts at the panel
' origin, and the paint handler draws only the grid. AddTemplate inserts the NVTemplate row and
' returns its id, which AddAllTemplate stores in intTemplateID for DeleteAll. AddTemplatePic and
' AddTemplateText write the id they receive into NVTemplateID on every child row. Each database
' method catches its own exceptions and shows a message box instead of throwing to the caller.
Partial Public Class frmDesigner
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' Surface size in the units ConvertToPixels divides by 100. The setter invalidates panEditor
    ''' so the next paint reflects the new bounds.
    ''' </summary>
    Public Overridable Property SurfaceBounds() As Rectangle
        Get
            Return mSurfaceBounds
        End Get
        Set(ByVal Value As Rectangle)
            mSurfaceBounds = Value
            Me.panEditor.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Divides each field by 100 and then scales it by 300 with rounding. VB's / yields a Double,
    ''' so 333 / 100 is 3.33, not 3. For example, (50, 0, 1000, 333) becomes (150, 0, 3000, 999). No
    ''' zoom is applied here; DrawGrid calls ZoomRectangle on the result.
    ''' </summary>
    Protected Function ConvertToPixels(ByVal rect As Rectangle) As Rectangle
        Dim returnRect As New Rectangle(ConvertToHPixels(CDbl(rect.X / 100)), ConvertToVPixels(CDbl(rect.Y / 100)), ConvertToHPixels(CDbl(rect.Width / 100)), ConvertToVPixels(CDbl(rect.Height / 100)))
        Return returnRect
    End Function

    ''' <summary>
    ''' CInt rounds the Double product half to even, so 0.5 gives 150 and 1.5 gives 450. A product
    ''' beyond the Integer range raises OverflowException.
    ''' </summary>
    Protected Function ConvertToHPixels(ByVal value As Double) As Integer
        Return CInt(value * 300.0F)
    End Function

    ''' <summary>
    ''' Uses the same factor as the horizontal conversion, so both axes keep the same scale.
    ''' Changing only one factor would give cells of unequal width and height.
    ''' </summary>
    Protected Function ConvertToVPixels(ByVal value As Double) As Integer
        Return CInt(value * 300.0F)
    End Function

    ''' <summary>
    ''' Each field is multiplied by ZoomIt and rounded on its own, half to even. With a zoom of 1.5,
    ''' (150, 0, 3000, 999) becomes (225, 0, 4500, 1498), because 1498.5 rounds to the even 1498.
    ''' </summary>
    Protected Function ZoomRectangle(ByVal originalRect As Rectangle) As Rectangle
        Dim returnRect As New Rectangle(CInt(originalRect.X * ZoomIt), _
                                        CInt(originalRect.Y * ZoomIt), _
                                        CInt(originalRect.Width * ZoomIt), _
                                        CInt(originalRect.Height * ZoomIt))
        Return returnRect
    End Function


    ''' <summary>
    ''' The pen color DrawGrid reads on every paint. Unlike SurfaceBounds, the setter does not
    ''' invalidate, so a new color appears only at the next repaint.
    ''' </summary>
    Public Overridable Property GridColor() As Color
        Get
            Return mGridColor
        End Get
        Set(ByVal Value As Color)
            mGridColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Draws dashed lines one step apart across the zoomed surface size. Lines start one step in
    ''' from the top and left edges, never on them. Every line begins at 0, so the X and Y offset of
    ''' SurfaceBounds does not move the grid.
    ''' </summary>
    Protected Overridable Sub DrawGrid(ByVal g As Graphics)
        Const zero As Integer = 0
        ' The step is rounded twice: to whole pixels before zooming, and again after. GridSize 10
        ' gives 0.1 * 300 = 30 px, and with a zoom of 2 the step is 60 px.
        Dim dblHorizontalStepSize As Integer = CInt(ConvertToHPixels(Me.GridSize / 100) * ZoomIt)
        Dim dblVerticalStepSize As Integer = CInt(ConvertToVPixels(Me.GridSize / 100) * ZoomIt)
        ' Only Width and Height of this rectangle are used below. They set how far the lines
        ' reach.
        Dim gridRect As Rectangle = ConvertToPixels(Me.SurfaceBounds)

        gridRect = ZoomRectangle(gridRect)

        Dim gridPen As New Pen(Me.GridColor, 1)
        gridPen.DashStyle = Drawing2D.DashStyle.Dash
        ' The step must be at least one pixel for the loop to advance. With height 999 and step
        ' 60, lines fall at 60, 120, … 960, which is 16 lines. A step larger than the height draws
        ' no horizontal lines.
        For i As Integer = dblVerticalStepSize To gridRect.Height Step dblVerticalStepSize

            ' Each horizontal line runs from x = 0 to the full zoomed width.
            g.DrawLine(gridPen, zero, i, gridRect.Width, i)
        Next
        ' Vertical lines follow the same rule, using the horizontal step and the zoomed width.
        For i As Integer = dblHorizontalStepSize To gridRect.Width Step dblHorizontalStepSize
            g.DrawLine(gridPen, i, zero, i, gridRect.Height)
        Next
        ' A new pen is created for every paint, so it is disposed here after both loops.
        gridPen.Dispose()
    End Sub

    ''' <summary>
    ''' One handler serves both picEditor and PictureEditor. It uses the Graphics supplied by the
    ''' event, which the caller owns, so nothing is disposed here.
    ''' </summary>
    Private Sub PictureEditor_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picEditor.Paint, PictureEditor.Paint
        Dim g As Graphics = e.Graphics
        Me.DrawGrid(g)
    End Sub

    'Deletes the template's text, icon and picture rows from the db
    Private Sub DeleteAll()
        ' Runs three deletes for intTemplateID, in the order text, icon, picture. Each delete uses
        ' its own newly opened connection and there is no transaction. An exception after the
        ' first delete leaves the rows already removed gone and the later tables untouched.
        Dim objCmd As SqlClient.SqlCommand = Nothing
        Dim connDB As SqlClient.SqlConnection = Nothing

        Try

            Dim strQry As String = _
            "DELETE FROM NVTempText " & _
            "WHERE NVTemplateID = @NVTemplateID"

            ' strDBConnection is opened fresh for every statement in this method.
            connDB = New SqlClient.SqlConnection(strDBConnection)
            connDB.Open()
            objCmd = New SqlClient.SqlCommand(strQry, connDB)
            ' The id is sent as an Int parameter, not pasted into the SQL text.
            objCmd.Parameters.Add(New SqlClient.SqlParameter("@NVTemplateID", SqlDbType.Int)).Value = intTemplateID
            Dim RowsAffected As Integer = objCmd.ExecuteNonQuery()

            strQry = _
            "DELETE FROM NVTempIcon " & _
            "WHERE NVTemplateID = @NVTemplateID"

            ' The previous command and connection are disposed before the variables are
            ' reassigned. The Finally block can dispose only the objects these variables hold
            ' last.
            objCmd.Dispose()
            connDB.Dispose()
            connDB = New SqlClient.SqlConnection(strDBConnection)
            connDB.Open()
            objCmd = New SqlClient.SqlCommand(strQry, connDB)
            objCmd.Parameters.Add(New SqlClient.SqlParameter("@NVTemplateID", SqlDbType.Int)).Value = intTemplateID
            RowsAffected = objCmd.ExecuteNonQuery()

            strQry = _
            "DELETE FROM NVTempPic " & _
            "WHERE NVTemplateID = @NVTemplateID"

            ' Same disposal as before the icon delete, so only one connection is open at a time.
            objCmd.Dispose()
            connDB.Dispose()
            connDB = New SqlClient.SqlConnection(strDBConnection)
            connDB.Open()
            objCmd = New SqlClient.SqlCommand(strQry, connDB)
            objCmd.Parameters.Add(New SqlClient.SqlParameter("@NVTemplateID", SqlDbType.Int)).Value = intTemplateID
            RowsAffected = objCmd.ExecuteNonQuery()

            ' Close followed by Dispose ends the normal path. The Finally block then disposes the
            ' same objects again, which ADO.NET connections and commands allow without error.
            connDB.Close()
            objCmd.Dispose()
            connDB.Dispose()

        Catch ex As Exception
            ' Full details go to the console; the user sees only the message text.
            Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        Finally
            ' If an error stops the sequence partway, these lines release the command and
            ' connection opened last.
            If objCmd IsNot Nothing Then objCmd.Dispose()
            If connDB IsNot Nothing Then connDB.Dispose()
        End Try

    End Sub

    Private Sub AddAllTemplate()
        ' AddTemplate returns 0 when its insert throws, so a failed save leaves the form holding 0
        ' as its template ID, and btnSave_Click stops there.
        intTemplateID = AddTemplate()
    End Sub

    Private Function EditAllTemplate(ByVal TemplateID As Integer) As Boolean

        Return UpdateTemplate(TemplateID)

    End Function

    ''' <summary>
    ''' Inserts one NVTemplate row and returns its new id. Errors are logged and shown, and the
    ''' result then stays 0.
    ''' </summary>
    Private Function AddTemplate() As Integer
        ' Purpose: Insert template information
        Dim result As Integer
        ' Works in three stages. First it builds a ScreenBackground from the background type and
        ' the editor controls. Then it serializes the template to XML bytes and the design objects
        ' to a byte array. Finally it runs one INSERT, whose image or color columns depend on that
        ' same background type, followed by a SELECT that returns the new id.
        Dim strQry As String = ""
        Try
            Using connDB As New SqlClient.SqlConnection(strDBConnection)
                connDB.Open()

                Dim bFullImage As Byte() = Nothing
                ' A default background is used when the type matches none of the cases. No query
                ' text is built then, so ExecuteScalar fails on the empty command and the method
                ' returns 0.
                Dim bmgBackground As New ScreenBackground()
                Select Case tepTemplate.BackGroundType
                    Case TemplateBackgroundTypes.Gradient
                        ' Gradient passes the BackColor of the two color boxes and
                        ' cboGradient.SelectedIndex to ScreenBackground. No image bytes are read
                        ' for this type.
                        bmgBackground = New ScreenBackground(tepTemplate.BackGroundType, txtColor1.BackColor, txtColor2.BackColor, cboGradient.SelectedIndex)
                    Case TemplateBackgroundTypes.FullScreenBmp
                        ' The picture is saved in its own RawFormat, so the stored bytes keep the
                        ' format it was loaded in. With no image, bFullImage stays Nothing.
                        Using tmpFull As New IO.MemoryStream
                            If Not picScreenPicture.Image Is Nothing Then
                                picScreenPicture.Image.Save(tmpFull, picScreenPicture.Image.RawFormat)
                                bFullImage = tmpFull.ToArray()
                            End If
                        End Using
                        bmgBackground = New ScreenBackground(tepTemplate.BackGroundType, bFullImage)

                    ' Handled the same way as the full-screen case, but reads picScreenTexture
                    ' instead of picScreenPicture.
                    Case TemplateBackgroundTypes.TinyTexture
                        Using tmpFull As New IO.MemoryStream
                            If Not picScreenTexture.Image Is Nothing Then
                                picScreenTexture.Image.Save(tmpFull, picScreenTexture.Image.RawFormat)
                                bFullImage = tmpFull.ToArray()
                            End If
                        End Using
                        bmgBackground = New ScreenBackground(tepTemplate.BackGroundType, bFullImage)

                End Select

                ' Both byte arrays are built before the query because they fill @XMLcode and
                ' @TextDetails.
                Dim strXml As Byte() = CreateXML(tepTemplate, bmgBackground, doaTemplate, dpaTemplate)
                Dim Byt_Doa As Byte() = selmeTor.DesignObjectList.DesignObjectDataAccess.SaveObjecty2ByteArrray(doaTemplate)

                ' The three statements share every column except the background data. Gradient
                ' uses color1 and color2, FullScreenBmp uses fullimage, and TinyTexture uses
                ' smallimage. Any column added to one branch must be added to all three and given
                ' a parameter below.
                If tepTemplate.BackGroundType = TemplateBackgroundTypes.Gradient Then
                    strQry = "INSERT "
                    strQry += "NVTemplate( "
                    strQry += "Version, PicSize, Name, TextDetails, "
                    strQry += "HideText_1, RowsHeight, MaxRowsPerScreen, SortOrder, "
                    strQry += "ColumnsPerRow, ColumnsWidth, "
                    strQry += "BlendingType, BlendingTime, NVStartTemplateID, "
                    strQry += "NVLowOccupancyTemplateID, LowOccupancyRowsThreshold, "
                    strQry += "NVNextEventTemplateID, "
                    strQry += "GroupAllowSplit, GroupShowAll, "
                    strQry += "GroupSectionHeight, GroupMaxRows, GroupSpacing, "
                    strQry += "BackGroundType, GradientType, color1, color2, XMLcode, StatusLEDColor, StatusLEDLevel) "
                    strQry += "VALUES ("
                    strQry += "@Version, @PicSize, @Name, @TextDetails, "
                    strQry += "@HideText_1, @RowsHeight, @MaxRowsPerScreen, @SortOrder, "
                    strQry += "@ColumnsPerRow, @ColumnsWidth, "
                    strQry += "@BlendingType, @BlendingTime, @NVStartTemplateID, "
                    strQry += "@NVLowOccupancyTemplateID, @LowOccupancyRowsThreshold, "
                    strQry += "@NVNextEventTemplateID, "
                    strQry += "@GroupAllowSplit, @GroupShowAll, "
                    strQry += "@GroupSectionHeight, @GroupMaxRows, @GroupSpacing, "
                    strQry += "@BackGroundType, @GradientType, @color1, @color2, @XMLcode, @StatusLEDColor, @StatusLEDLevel); "
                    ' The trailing SELECT makes the new row's id the first value of the batch's
                    ' result, which ExecuteScalar returns.
                    strQry += "SELECT id FROM NVTemplate WHERE id = @@IDENTITY"
                ElseIf tepTemplate.BackGroundType = TemplateBackgroundTypes.FullScreenBmp Then
                    strQry = "INSERT "
                    strQry += "NVTemplate( "
                    strQry += "Version, PicSize, Name, TextDetails, "
                    strQry += "HideText_1, RowsHeight, MaxRowsPerScreen, SortOrder, "
                    strQry += "ColumnsPerRow, ColumnsWidth, "
                    strQry += "BlendingType, BlendingTime, NVStartTemplateID, "
                    strQry += "NVLowOccupancyTemplateID, LowOccupancyRowsThreshold, "
                    strQry += "NVNextEventTemplateID, "
                    strQry += "GroupAllowSplit, GroupShowAll, "
                    strQry += "GroupSectionHeight, GroupMaxRows, GroupSpacing, "
                    strQry += "BackGroundType, GradientType, fullimage, XMLcode, StatusLEDColor, StatusLEDLevel) "
                    strQry += "VALUES ("
                    strQry += "@Version, @PicSize, @Name, @TextDetails, "
                    strQry += "@HideText_1, @RowsHeight, @MaxRowsPerScreen, @SortOrder, "
                    strQry += "@ColumnsPerRow, @ColumnsWidth, "
                    strQry += "@BlendingType, @BlendingTime, @NVStartTemplateID, "
                    strQry += "@NVLowOccupancyTemplateID, @LowOccupancyRowsThreshold, "
                    strQry += "@NVNextEventTemplateID, "
                    strQry += "@GroupAllowSplit, @GroupShowAll, "
                    strQry += "@GroupSectionHeight, @GroupMaxRows, @GroupSpacing, "
                    strQry += "@BackGroundType, @GradientType, @fullimage, @XMLcode, @StatusLEDColor, @StatusLEDLevel); "
                    strQry += "SELECT id FROM NVTemplate WHERE id = @@IDENTITY"
                ElseIf tepTemplate.BackGroundType = TemplateBackgroundTypes.TinyTexture Then
                    strQry = "INSERT "
                    strQry += "NVTemplate( "
                    strQry += "Version, PicSize, Name, TextDetails, "
                    strQry += "HideText_1, RowsHeight, MaxRowsPerScreen, SortOrder, "
                    strQry += "ColumnsPerRow, ColumnsWidth, "
                    strQry += "BlendingType, BlendingTime, NVStartTemplateID, "
                    strQry += "NVLowOccupancyTemplateID, LowOccupancyRowsThreshold, "
                    strQry += "NVNextEventTemplateID, "
                    strQry += "GroupAllowSplit, GroupShowAll, "
                    strQry += "GroupSectionHeight, GroupMaxRows, GroupSpacing, "
                    strQry += "BackGroundType, GradientType, smallimage, XMLcode, StatusLEDColor, StatusLEDLevel) "
                    strQry += "VALUES ("
                    strQry += "@Version, @PicSize, @Name, @TextDetails, "
                    strQry += "@HideText_1, @RowsHeight, @MaxRowsPerScreen, @SortOrder, "
                    strQry += "@ColumnsPerRow, @ColumnsWidth, "
                    strQry += "@BlendingType, @BlendingTime, @NVStartTemplateID, "
                    strQry += "@NVLowOccupancyTemplateID, @LowOccupancyRowsThreshold, "
                    strQry += "@NVNextEventTemplateID, "
                    strQry += "@GroupAllowSplit, @GroupShowAll, "
                    strQry += "@GroupSectionHeight, @GroupMaxRows, @GroupSpacing, "
                    strQry += "@BackGroundType, @GradientType, @smallimage, @XMLcode, @StatusLEDColor, @StatusLEDLevel); "
                    strQry += "SELECT id FROM NVTemplate WHERE id = @@IDENTITY"
                End If

                ' Parameters are matched by name, not by position, so the order they are added in
                ' does not have to follow the column list.
                Using objCmd As New SqlClient.SqlCommand(strQry, connDB)
                    With objCmd
                        .Parameters.Add(New SqlClient.SqlParameter("@Version", SqlDbType.Int)).Value = intTemplateVersion
                        .Parameters.Add(New SqlClient.SqlParameter("@PicSize", SqlDbType.Int)).Value = tepTemplate.ScreenSizeID
                        .Parameters.Add(New SqlClient.SqlParameter("@BackGroundType", SqlDbType.Int)).Value = tepTemplate.BackGroundType
                        .Parameters.Add(New SqlClient.SqlParameter("@GradientType", SqlDbType.Int)).Value = bmgBackground.GradientType
                        .Parameters.Add(New SqlClient.SqlParameter("@Name", SqlDbType.NVarChar)).Value = tepTemplate.Name
                        .Parameters.Add(New SqlClient.SqlParameter("@TextDetails", SqlDbType.Image)).Value = Byt_Doa

                        ' The Boolean flag is stored as 1 or 0 in a Bit column. GroupShowAll and
                        ' GroupAllowSplit below are handled the same way.
                        If tepTemplate.HideText_1 = True Then
                            .Parameters.Add(New SqlClient.SqlParameter("@HideText_1", SqlDbType.Bit)).Value = Convert.ToInt16(1)
                        Else
                            .Parameters.Add(New SqlClient.SqlParameter("@HideText_1", SqlDbType.Bit)).Value = Convert.ToInt16(0)
                        End If

                        .Parameters.Add(New SqlClient.SqlParameter("@RowsHeight", SqlDbType.Int)).Value = tepTemplate.RowsHeight
                        .Parameters.Add(New SqlClient.SqlParameter("@MaxRowsPerScreen", SqlDbType.Int)).Value = tepTemplate.MaxRowsPerScreen
                        .Parameters.Add(New SqlClient.SqlParameter("@ColumnsWidth", SqlDbType.Int)).Value = tepTemplate.ColumnsWidth
                        .Parameters.Add(New SqlClient.SqlParameter("@ColumnsPerRow", SqlDbType.Int)).Value = tepTemplate.ColumnsPerRow
                        .Parameters.Add(New SqlClient.SqlParameter("@SortOrder", SqlDbType.Int)).Value = tepTemplate.SortOrder
                        .Parameters.Add(New SqlClient.SqlParameter("@BlendingType", SqlDbType.Int)).Value = tepTemplate.BlendingType
                        .Parameters.Add(New SqlClient.SqlParameter("@BlendingTime", SqlDbType.Int)).Value = tepTemplate.BlendingTime
                        .Parameters.Add(New SqlClient.SqlParameter("@NVStartTemplateID", SqlDbType.Int)).Value = tepTemplate.StartTemplateID

                        ' This branch must pick the same case as the query text above. A parameter
                        ' for a column the statement does not name is unused, and a missing one
                        ' makes the insert fail.
                        If tepTemplate.BackGroundType = TemplateBackgroundTypes.Gradient Then

                            ' Colors are stored as signed 32-bit ARGB values; opaque white, for
                            ' example, is stored as -1.
                            .Parameters.Add(New SqlClient.SqlParameter("@Color1", SqlDbType.Int)).Value = bmgBackground.Color1.ToArgb
                            .Parameters.Add(New SqlClient.SqlParameter("@Color2", SqlDbType.Int)).Value = bmgBackground.Color2.ToArgb

                        ElseIf tepTemplate.BackGroundType = TemplateBackgroundTypes.FullScreenBmp Then

                            ' The size argument is the byte count of the saved image.
                            .Parameters.Add(New SqlClient.SqlParameter("@fullimage", SqlDbType.Image, bFullImage.Length)).Value = bFullImage
                            'Insert into LargeImage section

                        ElseIf tepTemplate.BackGroundType = TemplateBackgroundTypes.TinyTexture Then

                            .Parameters.Add(New SqlClient.SqlParameter("@SmallImage", SqlDbType.Image, bFullImage.Length)).Value = bFullImage
                            'Insert into SmallImage section

                        End If


                        .Parameters.Add(New SqlClient.SqlParameter("@NVLowOccupancyTemplateID", SqlDbType.Int)).Value = tepTemplate.LowOccupancyTemplateID
                        .Parameters.Add(New SqlClient.SqlParameter("@LowOccupancyRowsThreshold", SqlDbType.Int)).Value = tepTemplate.LowOccupancyRowsThreshold
                        .Parameters.Add(New SqlClient.SqlParameter("@NVNextEventTemplateID", SqlDbType.Int)).Value = tepTemplate.NextEventTemplateID

                        If tepTemplate.GroupShowAll = True Then
                            .Parameters.Add(New SqlClient.SqlParameter("@GroupShowAll", SqlDbType.Bit)).Value = Convert.ToInt16(1)
                        Else
                            .Parameters.Add(New SqlClient.SqlParameter("@GroupShowAll", SqlDbType.Bit)).Value = Convert.ToInt16(0)
                        End If

                        If tepTemplate.GroupAllowSplit = True Then
                            .Parameters.Add(New SqlClient.SqlParameter("@GroupAllowSplit", SqlDbType.Bit)).Value = Convert.ToInt16(1)
                        Else
                            .Parameters.Add(New SqlClient.SqlParameter("@GroupAllowSplit", SqlDbType.Bit)).Value = Convert.ToInt16(0)
                        End If
                        .Parameters.Add(New SqlClient.SqlParameter("@GroupSectionHeight", SqlDbType.Int)).Value = tepTemplate.GroupSectionHeight
                        .Parameters.Add(New SqlClient.SqlParameter("@GroupMaxRows", SqlDbType.Int)).Value = tepTemplate.GroupMaxRows
                        .Parameters.Add(New SqlClient.SqlParameter("@GroupSpacing", SqlDbType.Int)).Value = tepTemplate.GroupSpacing
                        ' The XML bytes go into an Image column, in the same way as TextDetails.
                        .Parameters.Add(New SqlClient.SqlParameter("@XMLCode", SqlDbType.Image)).Value = strXml
                        ' The status LED color is stored as ARGB, the same as the gradient colors.
                        .Parameters.Add(New SqlClient.SqlParameter("@StatusLEDColor", SqlDbType.Int)).Value = panStatusLEDColor.BackColor.ToArgb
                        ' The raw text is given to an Int parameter and converted only when the
                        ' command runs. Non-numeric text therefore makes ExecuteScalar throw, and
                        ' the method returns 0.
                        .Parameters.Add(New SqlClient.SqlParameter("@StatusLEDLevel", SqlDbType.Int)).Value = txtStatusLEDLevel.Text

                        ' ExecuteScalar returns the id as an Object, and assigning it to an
                        ' Integer converts it implicitly.
                        result = objCmd.ExecuteScalar()
                    End With
                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            ' Errors are logged through frmMain.LogMessage as well as shown, unlike the other
            ' database methods here.
            frmMain.LogMessage("ERROR > " & ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        End Try

        ' result is still 0 if anything threw before it was assigned.
        Return result

    End Function

    ''' <summary>
    ''' Inserts one NVTempPic row per picture, each on a new connection. The count comes from
    ''' lstPictures but each row reads dpaTemplate at the same index, so both must hold the same
    ''' pictures in the same order. The return value is never assigned, so callers get 0.
    ''' </summary>
    Private Function AddTemplatePic(ByVal TemplateID As Integer) As Integer
        Dim objCmd As SqlClient.SqlCommand = Nothing
        Dim connDB As SqlClient.SqlConnection = Nothing
        Dim strQry As String
        Dim i As Integer

        Try
            For i = 0 To Me.lstPictures.Items.Count - 1 Step 1
                ' The statement text is the same on every pass; only the parameter values change.
                strQry = "INSERT " & _
                     "NVTempPic(" & _
                     "NVTemplateID,Name,XVal,YVal,Height,Width,Image,AutoSize" & _
                     ")" & _
                     "VALUES (" & _
                     "@NVTemplateID,@Name,@XVal,@YVal,@Height,@Width,@Image,@AutoSize" & _
                     ")"

                Dim tmpMemo As New IO.MemoryStream
                Dim bImage As Byte() = Nothing

                ' A picture with no image still gets a row, with NULL in Image, after the user is
                ' warned.
                If Not dpaTemplate.Item(i).Image Is Nothing Then
                    'Checks if user added an image else use null
                    dpaTemplate.Item(i).Image.Save(tmpMemo, dpaTemplate.Item(i).Image.RawFormat)
                    bImage = tmpMemo.ToArray()
                Else
                    MsgBox("No Picture Linked to " & dpaTemplate.Item(i).Name, MsgBoxStyle.Critical, "Picture Error")
                End If

                ' ToArray has already copied the bytes, so closing the stream here loses nothing.
                tmpMemo.Close()

                ' Autosize value = 0 == normal (top left), 1 == stretch image, 2 == center image
                Dim int_autosize As Integer = 0
                ' Size modes other than these three, such as Zoom or AutoSize, keep the default 0
                ' and are stored as normal.
                If dpaTemplate.Item(i).SizeMode = PictureBoxSizeMode.Normal Then
                    int_autosize = 0
                ElseIf dpaTemplate.Item(i).SizeMode = PictureBoxSizeMode.StretchImage Then
                    int_autosize = 1
                ElseIf dpaTemplate.Item(i).SizeMode = PictureBoxSizeMode.CenterImage Then
                    int_autosize = 2
                End If

                connDB = New SqlClient.SqlConnection(strDBConnection)
                connDB.Open()
                objCmd = New SqlClient.SqlCommand(strQry, connDB)
                With objCmd
                    .Parameters.Add(New SqlClient.SqlParameter("@NVTemplateID", SqlDbType.Int)).Value = TemplateID
                    .Parameters.Add(New SqlClient.SqlParameter("@Name", SqlDbType.NVarChar)).Value = dpaTemplate.Item(i).Name
                    .Parameters.Add(New SqlClient.SqlParameter("@XVal", SqlDbType.Int)).Value = dpaTemplate.Item(i).Location.X
                    .Parameters.Add(New SqlClient.SqlParameter("@YVal", SqlDbType.Int)).Value = dpaTemplate.Item(i).Location.Y
                    .Parameters.Add(New SqlClient.SqlParameter("@Height", SqlDbType.Int)).Value = dpaTemplate.Item(i).Height
                    .Parameters.Add(New SqlClient.SqlParameter("@Width", SqlDbType.Int)).Value = dpaTemplate.Item(i).Width
                    ' If sends DBNull when no image was saved. CObj gives both operands the type
                    ' Object so the expression compiles.
                    .Parameters.Add(New SqlClient.SqlParameter("@Image", SqlDbType.Image)).Value = If(bImage, CObj(DBNull.Value))
                    .Parameters.Add(New SqlClient.SqlParameter("@AutoSize", SqlDbType.Int)).Value = int_autosize
                End With

                ' Exactly one row is expected per insert. Any other count is reported, but the
                ' loop goes on to the next picture.
                If objCmd.ExecuteNonQuery() <> 1 Then
                    MsgBox("insert Failed.", MsgBoxStyle.Critical, "insert")
                End If

                connDB.Close()
                objCmd.Dispose()
                connDB.Dispose()
            Next
        Catch ex As Exception
            ' An exception ends the loop. Rows already inserted for earlier pictures stay, because
            ' each one was its own command.
            Console.WriteLine(ex.ToString)
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Error")
        Finally
            If objCmd IsNot Nothing Then objCmd.Dispose()
            If connDB IsNot Nothing Then connDB.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Inserts one NVTempText row per entry in lstObjects. The list item supplies Name, and every
    ''' other field comes from doaTemplate at the same index, so the two lists must stay aligned.
    ''' Each row commits separately and the function returns 0.
    ''' </summary>
    Private Function AddTemplateText(ByVal TemplateID As Integer) As Integer
        ' purpose: to insert the text data into the table
        Dim objCmd As SqlClient.SqlCommand = Nothing
        Dim connDB As SqlClient.SqlConnection = Nothing
        Dim strQry As String
        Dim i As Integer

        Try

            For i = 0 To Me.lstObjects.Items.Count - 1 Step 1

                strQry = "INSERT "
                strQry += "NVTempText ( "
                strQry += "NVTemplateID, Name, DefValue, XVal, YVal, bcolor, fcolor, "
                strQry += "fontsize, fontname, fontstyle, Width, Height, TextAlign "
                strQry += ") "
                strQry += "VALUES ( "
                strQry += "@NVTemplateID, @Name, @DefValue, @XVal, @YVal, @bcolor, @fcolor, "
                strQry += "@fontsize, @fontname, @fontstyle, @Width, @Height, @TextAlign "
                strQry += ") "

                connDB = New SqlClient.SqlConnection(strDBConnection)
                connDB.Open()
                objCmd = New SqlClient.SqlCommand(strQry, connDB)
                With objCmd
                    .Parameters.Add(New SqlClient.SqlParameter("@NVTemplateID", SqlDbType.Int)).Value = TemplateID
                    ' Name comes from the list item itself, not from doaTemplate.
                    .Parameters.Add(New SqlClient.SqlParameter("@Name", SqlDbType.NVarChar)).Value = Me.lstObjects.Items.Item(i)
                    .Parameters.Add(New SqlClient.SqlParameter("@DefValue", SqlDbType.NVarChar)).Value = doaTemplate.Item(i).Text
                    .Parameters.Add(New SqlClient.SqlParameter("@XVal", SqlDbType.Int)).Value = doaTemplate.Item(i).Location.X
                    .Parameters.Add(New SqlClient.SqlParameter("@YVal", SqlDbType.Int)).Value = doaTemplate.Item(i).Location.Y
                    ' Both colors are stored as signed ARGB integers.
                    .Parameters.Add(New SqlClient.SqlParameter("@bcolor", SqlDbType.Int)).Value = doaTemplate.Item(i).BackColor.ToArgb
                    .Parameters.Add(New SqlClient.SqlParameter("@fcolor", SqlDbType.Int)).Value = doaTemplate.Item(i).ForeColor.ToArgb
                    ' Font.Size is a Single sent to an Int column, so fractional sizes such as
                    ' 10.5 are not kept exactly.
                    .Parameters.Add(New SqlClient.SqlParameter("@fontsize", SqlDbType.Int)).Value = doaTemplate.Item(i).Font.Size
                    .Parameters.Add(New SqlClient.SqlParameter("@fontname", SqlDbType.NVarChar)).Value = doaTemplate.Item(i).Font.Name
                    ' FontStyle flags are stored as one combined number; Bold with Italic, for
                    ' example, is 1 + 2 = 3.
                    .Parameters.Add(New SqlClient.SqlParameter("@fontstyle", SqlDbType.Int)).Value = doaTemplate.Item(i).Font.Style
                    .Parameters.Add(New SqlClient.SqlParameter("@Width", SqlDbType.Int)).Value = doaTemplate.Item(i).Width
                    .Parameters.Add(New SqlClient.SqlParameter("@Height", SqlDbType.Int)).Value = doaTemplate.Item(i).Height
                    ' For an enum backed by Int32, GetHashCode returns its numeric value. That
                    ' number is what gets stored.
                    .Parameters.Add(New SqlClient.SqlParameter("@TextAlign", SqlDbType.Int)).Value = doaTemplate.Item(i).TextAlign.GetHashCode()
                End With

                ' As in AddTemplatePic, a row count other than 1 is reported without stopping the
                ' loop.
                If objCmd.ExecuteNonQuery() <> 1 Then
                    MsgBox("insert Failed.", MsgBoxStyle.Critical, "insert")
                End If

                connDB.Close()
                objCmd.Dispose()
                connDB.Dispose()

            Next

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            ' The user sees only a generic message. The exception details go to the console.
            MsgBox("Data Preparation Error", MsgBoxStyle.Critical, "Error")
        Finally
            ' Releases the command and connection from the last pass if an error left them open.
            If objCmd IsNot Nothing Then objCmd.Dispose()
            If connDB IsNot Nothing Then connDB.Dispose()
        End Try

    End Function

End Class
