' Sets up the template designer when the form opens and fills it from the database. The Load
' handler builds the design helpers, loads the saved custom colour palette and fills the
' screen-size, blending and template combos. Only then does it either write default values for a
' new template or call PopulateForm. The order matters because GetTemplate selects combo entries
' by ID, so those lists must already be filled. Loading errors are logged or shown and then
' swallowed, so the form can open with some lists empty or some fields left at their defaults.
#Region " Option Statements "

Option Strict Off
Option Explicit On 

#End Region

#Region " Imports "

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports talvaTix
Imports C1.Win.C1FlexGrid

#End Region

Partial Public Class frmDesigner
    Inherits System.Windows.Forms.Form

#Region " Events "

    ''' <summary>
    ''' Sets up the form's shared state before any data is read. The object and picture arrays share
    ''' the editor picture box, its lists and the position and size spinners. Zoom starts at 1 and
    ''' the grid at 50 in light gray. Any exception escaping a step below is printed and shown in a
    ''' message box, and the remaining steps are skipped.
    ''' </summary>
    Private Sub frmDesigner_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            doaTemplate = New DesignObjectArray(picEditor, lstObjects, tabMain, nudTop, nudLeft, nudHeight, nudWidth)
            dpaTemplate = New DesignPictureArray(picEditor, lstPictures, tabMain, nudTop, nudLeft, nudHeight, nudWidth)
            cseFocus = New PicBoxSelecter.ControlSelect
            strModule = frmMain.viewMAXModule
            ZoomIt = 1
            GridSize = 50
            GridColor = Color.LightGray

            ' The form always opens at a fixed 940 by 620 size, whatever size was last used.
            Me.Width = 940
            Me.Height = 620

            ' With AutoSize the picture box takes the size of its image instead of scaling it.
            ' GetTemplate later changes this mode for full-screen and texture backgrounds.
            picEditor.SizeMode = PictureBoxSizeMode.AutoSize

            ' Runs before the combos are filled. If it fails, the error is only logged and loading
            ' continues with whatever palette intCustomColors already held.
            GetCustomColors()

            ' All four lists must be filled before ClearAll and PopulateForm, because
            ' InitializeForm and GetTemplate pick their entries by index or ID.
            ' FillBlendingTypesCombo selects index 0 outside its own error handler. If that table
            ' returns no rows, the exception reaches the Catch below and the rest of loading is
            ' skipped.
            FillBlendingTypesCombo()
            FillScreenSizeCombo()
            FillStartTemplateCombo()
            FillLowOccupancyTemplateCombo()
            cboGradient.SelectedIndex = 0

            ' Both text groups start disabled.
            grpTextStyle.Enabled = False
            grpTextColor.Enabled = False

            ClearAll()

            ' Only the exact text "Add" takes the defaults path. Any other mode, including "Copy",
            ' loads the template numbered intTemplateID.
            If Mode = "Add" Then
                InitializeForm()
            Else
                PopulateForm(sender, e, intTemplateID)
            End If

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "General Error")
        End Try

    End Sub

    ''' <summary>
    ''' Fills every control for an existing template, then marks the form as unchanged. GetTemplate
    ''' returns the ID it actually read, or 0 when no row matched or reading failed. In that case
    ''' the text and picture objects are not loaded. A TemplateID of 0 or less skips the database
    ''' and goes through the add-object button handler instead.
    ''' </summary>
    Private Sub PopulateForm(ByVal sender As System.Object, ByVal e As System.EventArgs, ByVal TemplateID As Integer)

        'dirty flag resets set by inidividual control classes - neccessary for simultaneous population of all controls

        If TemplateID > 0 Then
            TemplateID = GetTemplate(TemplateID)
            If TemplateID > 0 Then
                GetTemplateText(TemplateID)
                GetTemplatePicture(TemplateID)
            End If
        Else

            ' The original sender and event arguments are passed on so the button handler runs as
            ' though it had been clicked.
            btnAddObject_Click(sender, e)

        End If

        ' important - call only once when completely finished populating
        FormChangedComponent1.ResetDirtyFlags()

    End Sub

    ''' <summary>
    ''' Default values for a new template. They match the fallbacks GetTemplate uses when a column
    ''' is NULL: rows height 0, max rows 99, columns per row 1, blending time 10, group max rows 99
    ''' and low-occupancy threshold 99.
    ''' </summary>
    Private Sub InitializeForm()

        tepTemplate.HideText_1 = False
        tepTemplate.GroupAllowSplit = True
        tepTemplate.GroupShowAll = True

        radScreenTransparent.Checked = True
        chkHideText.Checked = False
        chkGroupAllowSplit.Checked = True
        chkGroupShowAll.Checked = True

        txtName.Text = ""

        txtBlendingTime.Text = "10"

        txtRowsHeight.Text = "0"
        txtMaxRowsPerScreen.Text = "99"
        txtColumnsWidth.Text = "0"
        txtColumnsPerRow.Text = "1"
        txtLowOccupancyRowsThreshold.Text = "99"
        txtGroupSectionHeight.Text = "0"
        txtGroupMaxRows.Text = "99"
        txtGroupSpacing.Text = "0"

        ' Each combo is checked for items first, because setting SelectedIndex to 0 on an empty
        ' ComboBox throws. An empty list is simply left without a selection.
        If cboScreenSize.Items.Count > 0 Then
            cboScreenSize.SelectedIndex = 0
        End If

        If cboBlendingTypes.Items.Count > 0 Then
            cboBlendingTypes.SelectedIndex = 0
        End If

        If cboStartTemplate.Items.Count > 0 Then
            cboStartTemplate.SelectedIndex = 0
        End If

        If cboLowOccupancyTemplate.Items.Count > 0 Then
            cboLowOccupancyTemplate.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' Reads the saved palette from the first NVConfig row. The column holds the XML form of an
    ''' Integer array, which is deserialized back into intCustomColors. When there is no row or the
    ''' value is NULL, the current array is kept. intCustomColors must already be an array before
    ''' this runs, because its runtime type tells the serializer what to read.
    ''' </summary>
    Private Sub GetCustomColors()
        Try

            Dim strMyConnection As String
            strMyConnection = strDBConnection
            Using myConnection As New SqlClient.SqlConnection(strMyConnection)
                myConnection.Open()

                Dim strSQL As String

                strSQL = "select "
                strSQL += "CustomColors "
                strSQL += "from NVConfig "

                Using myCommand As New SqlClient.SqlCommand(strSQL, myConnection)
                    Using myReader As SqlClient.SqlDataReader = myCommand.ExecuteReader
                        If myReader.Read AndAlso Not IsDBNull(myReader("CustomColors")) Then

                            ' The binary column is read as raw bytes, and the XML inside it is
                            ' parsed from a memory stream.
                            Dim rawBytes() As Byte = CType(myReader("CustomColors"), Byte())

                            Dim VMAXMemoryStream As New MemoryStream(rawBytes)
                            Dim X As New XmlSerializer(intCustomColors.GetType)
                            Dim reader As XmlTextReader = New XmlTextReader(VMAXMemoryStream)
                            ' With DTD processing prohibited, a stored document that contains a
                            ' DTD fails to parse. That failure is logged instead of loading the
                            ' palette.
                            reader.DtdProcessing = DtdProcessing.Prohibit
                            intCustomColors = CType(X.Deserialize(reader), Integer())
                            reader.Close()
                            VMAXMemoryStream.Close()

                        End If
                    End Using
                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " + ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' The counterpart of GetCustomColors. It serializes intCustomColors to XML bytes and writes
    ''' them to NVConfig.CustomColors. The UPDATE has no WHERE clause, so every NVConfig row gets
    ''' the same palette, and GetCustomColors reads it back from the first row. Failures are logged
    ''' and not passed to the caller.
    ''' </summary>
    Private Sub SaveCustomColors()
        Try
            Dim strMyConnection As String
            Dim strSQL As String

            Dim rawBytes() As Byte = Nothing
            Dim stream As New MemoryStream
            ' The serializer is built from the array's runtime type, matching the one
            ' GetCustomColors uses, so the two stay readable by each other.
            Dim X As New XmlSerializer(intCustomColors.GetType)
            X.Serialize(stream, intCustomColors)
            rawBytes = stream.ToArray
            stream.Close()

            strMyConnection = strDBConnection
            Using myConnection As New SqlClient.SqlConnection(strMyConnection)
                myConnection.Open()

                strSQL = "UPDATE "
                strSQL += "NVConfig SET "
                strSQL += "CustomColors = @CustomColors "

                Using myCommand As New SqlClient.SqlCommand(strSQL, myConnection)
                    ' The bytes are sent as an Image-typed parameter, the same binary form that
                    ' GetCustomColors casts back to Byte().
                    myCommand.Parameters.Add(New SqlClient.SqlParameter("@CustomColors", SqlDbType.Image)).Value = rawBytes
                    myCommand.ExecuteNonQuery()
                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " + ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Lists screen sizes with their IDs, smallest area first. Area is Height times Width, so
    ''' 800x600 (480000 pixels) comes before 1920x1080 (2073600 pixels). The selection is left unset
    ''' here; InitializeForm or GetTemplate choose it afterwards.
    ''' </summary>
    Private Sub FillScreenSizeCombo()

        Dim myConnection As New SqlConnection
        Dim myCommand As SqlCommand = Nothing
        Dim myReader As SqlDataReader = Nothing

        Try

            myConnection.ConnectionString = strDBConnection
            myConnection.Open()
            Dim strSQL As String

            strSQL = "Select "
            strSQL += "ID, Name, Height * Width as Pixels "
            strSQL += "from NVScreenSizes "
            strSQL += "order by Pixels "

            myCommand = New SqlClient.SqlCommand(strSQL, myConnection)

            myReader = myCommand.ExecuteReader()

            ' The list is cleared only after the query succeeds. If Open or ExecuteReader throws,
            ' the earlier items stay in place.
            cboScreenSize.Text = ""
            cboScreenSize.Items.Clear()

            While myReader.Read()

                Dim Item As New DisplayItem(myReader("Name").ToString, myReader("ID"))
                cboScreenSize.Items.Add(Item)

            End While

            myReader.Close()
            myCommand.Dispose()

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " + ex.ToString)
        Finally
            ' The Finally repeats the cleanup so the reader, command and connection are released
            ' even when Open or the query throws. In that case the explicit Close and Dispose in
            ' the Try were never reached.
            If Not myReader Is Nothing Then
                If Not myReader.IsClosed Then
                    myReader.Close()
                End If
            End If
            If Not myCommand Is Nothing Then
                myCommand.Dispose()
            End If
            If Not myConnection Is Nothing Then
                If myConnection.State <> ConnectionState.Closed Then
                    myConnection.Close()
                End If
                myConnection.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Builds the start-template list. The first entry is "None" with ID 0, then every template by
    ''' name except the one being edited. That exclusion means the current template cannot be picked
    ''' as its own start template. GetTemplate relies on index 0 being "None" when the stored ID is
    ''' 0 or NULL.
    ''' </summary>
    Private Sub FillStartTemplateCombo()

        Dim myConnection As New SqlConnection
        Dim myCommand As SqlCommand = Nothing
        Dim myReader As SqlDataReader = Nothing

        Try

            myConnection.ConnectionString = strDBConnection
            myConnection.Open()
            Dim strSQL As String

            strSQL = "select "
            strSQL += "ID, name "
            strSQL += "from NVTemplate "
            strSQL += "order by name "

            myCommand = New SqlClient.SqlCommand(strSQL, myConnection)

            myReader = myCommand.ExecuteReader()

            cboStartTemplate.Text = ""
            cboStartTemplate.Items.Clear()

            Dim Item As New DisplayItem("None", 0)
            cboStartTemplate.Items.Add(Item)

            While myReader.Read()

                ' intTemplateID is compared as an Integer, so the template being edited is
                ' skipped. For a new template, only a row whose ID equals intTemplateID would be
                ' left out.
                If intTemplateID <> CInt(myReader("ID")) Then

                    Item = New DisplayItem(myReader("Name").ToString, myReader("ID"))
                    cboStartTemplate.Items.Add(Item)

                End If

            End While

            myReader.Close()
            myCommand.Dispose()

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " + ex.ToString)
        Finally
            If Not myReader Is Nothing Then
                If Not myReader.IsClosed Then
                    myReader.Close()
                End If
            End If
            If Not myCommand Is Nothing Then
                myCommand.Dispose()
            End If
            If Not myConnection Is Nothing Then
                If myConnection.State <> ConnectionState.Closed Then
                    myConnection.Close()
                End If
                myConnection.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Same list as the start-template combo, built separately: "None" with ID 0, then every
    ''' template except the one being edited, sorted by name. GetTemplate selects index 0 here when
    ''' NVLowOccupancyTemplateID is 0 or NULL.
    ''' </summary>
    Private Sub FillLowOccupancyTemplateCombo()

        Dim myConnection As New SqlConnection
        Dim myCommand As SqlCommand = Nothing
        Dim myReader As SqlDataReader = Nothing

        Try

            myConnection.ConnectionString = strDBConnection
            myConnection.Open()
            Dim strSQL As String

            strSQL = "select "
            strSQL += "ID, name "
            strSQL += "from NVTemplate "
            strSQL += "order by name "

            myCommand = New SqlClient.SqlCommand(strSQL, myConnection)

            myReader = myCommand.ExecuteReader()

            cboLowOccupancyTemplate.Text = ""
            cboLowOccupancyTemplate.Items.Clear()

            Dim Item As New DisplayItem("None", 0)
            cboLowOccupancyTemplate.Items.Add(Item)

            While myReader.Read()

                If intTemplateID <> CInt(myReader("ID")) Then

                    Item = New DisplayItem(myReader("Name").ToString, myReader("ID"))
                    cboLowOccupancyTemplate.Items.Add(Item)

                End If

            End While

            myReader.Close()
            myCommand.Dispose()

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " + ex.ToString)
        Finally
            If Not myReader Is Nothing Then
                If Not myReader.IsClosed Then
                    myReader.Close()
                End If
            End If
            If Not myCommand Is Nothing Then
                myCommand.Dispose()
            End If
            If Not myConnection Is Nothing Then
                If myConnection.State <> ConnectionState.Closed Then
                    myConnection.Close()
                End If
                myConnection.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Lists possible next-event templates. These are only templates with the same screen size as
    ''' tepTemplate.ScreenSizeID, excluding the current one, after a "None" entry whose ID is -1
    ''' rather than 0. The screen size has to be set on tepTemplate before this runs, or the filter
    ''' uses whatever value it already held.
    ''' </summary>
    Private Sub FillNextEventTemplateCombo()
        Try

            Dim strMyConnection As String
            strMyConnection = strDBConnection
            Using myConnection As New SqlClient.SqlConnection(strMyConnection)
                myConnection.Open()
                Dim strSQL As String

                cboNextEventTemplate.Items.Clear()
                cboNextEventTemplate.Text = ""

                Dim Item As New DisplayItem("None", -1)
                cboNextEventTemplate.Items.Add(Item)

                strSQL = "select "
                strSQL += "ID, name "
                strSQL += "from NVTemplate "
                strSQL += "where PicSize = @PicSize "
                strSQL += "and ID <> @ID "
                strSQL += "order by name "

                Using myCommand As New SqlClient.SqlCommand(strSQL, myConnection)
                    myCommand.Parameters.Add(New SqlClient.SqlParameter("@PicSize", SqlDbType.Int)).Value = tepTemplate.ScreenSizeID
                    myCommand.Parameters.Add(New SqlClient.SqlParameter("@ID", SqlDbType.Int)).Value = intTemplateID
                    Using myReader As SqlClient.SqlDataReader = myCommand.ExecuteReader
                        While myReader.Read()

                            Item = New DisplayItem(myReader("Name").ToString, myReader("ID"))
                            cboNextEventTemplate.Items.Add(Item)

                        End While
                    End Using
                End Using

                ' "None" is always present, so index 0 exists even when the query returns no rows.
                cboNextEventTemplate.SelectedIndex = 0

            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " + ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the blending-type list from NVBlendigTypes in the order the database returns it, since
    ''' there is no ORDER BY. The first entry is then selected as the default.
    ''' </summary>
    Private Sub FillBlendingTypesCombo()

        Dim myConnection As New SqlConnection
        Dim myCommand As SqlCommand = Nothing
        Dim myReader As SqlDataReader = Nothing

        Try

            myConnection.ConnectionString = strDBConnection
            myConnection.Open()
            Dim strSQL As String

            strSQL = "Select "
            strSQL += "ID, Name "
            strSQL += "from NVBlendigTypes "

            myCommand = New SqlClient.SqlCommand(strSQL, myConnection)

            myReader = myCommand.ExecuteReader()

            cboBlendingTypes.Items.Clear()

            While myReader.Read()

                Dim Item As New DisplayItem(myReader("Name").ToString, myReader("ID"))
                cboBlendingTypes.Items.Add(Item)

            End While

            myReader.Close()
            myCommand.Dispose()

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " + ex.ToString)
        Finally
            If Not myReader Is Nothing Then
                If Not myReader.IsClosed Then
                    myReader.Close()
                End If
            End If
            If Not myCommand Is Nothing Then
                myCommand.Dispose()
            End If
            If Not myConnection Is Nothing Then
                If myConnection.State <> ConnectionState.Closed Then
                    myConnection.Close()
                End If
                myConnection.Dispose()
            End If
        End Try

        ' This line is outside the Try, so an empty list makes it throw to the caller instead of
        ' being logged here.
        cboBlendingTypes.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Despite its name, this only empties the screen-size combo's text and items. It leaves the
    ''' gradient combo untouched.
    ''' </summary>
    Private Sub FillGradient()
        Try
            cboScreenSize.Text = ""
            cboScreenSize.Items.Clear()
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " + ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Selects the first item whose DisplayItem.ID equals intID, or clears the selection when none
    ''' does. With items None(0), A(5), B(7), ID 7 selects index 2 and ID 9 gives -1. Every item
    ''' must be a DisplayItem or the cast throws.
    ''' </summary>
    Private Sub FindItemByID(ByVal cboCombo As ComboBox, ByVal intID As Integer)

        Dim i As Integer
        Dim blnFound As Boolean
        Dim Item As New DisplayItem

        cboCombo.Refresh()

        i = 0
        ' blnFound stops the loop at the next check after a match, so with duplicate IDs the
        ' earliest entry wins.
        While Not blnFound And i <= cboCombo.Items.Count - 1
            Item = CType(cboCombo.Items.Item(i), DisplayItem)
            If Item.ID = intID Then
                cboCombo.SelectedIndex = i
                blnFound = True
            End If
            i = i + 1
        End While

        If Not blnFound Then
            'Set to default "Not Selected" value
            cboCombo.SelectedIndex = -1
        End If

    End Sub

    ''' <summary>
    ''' Loads one NVTemplate row into tepTemplate and the form controls, and returns that row's ID.
    ''' When no row matches, or any step throws before the last assignment, the function keeps its
    ''' default return value of 0. PopulateForm reads that 0 as "nothing loaded". NULL columns fall
    ''' back to the same defaults InitializeForm uses.
    ''' </summary>
    Private Function GetTemplate(ByVal TemplateID As Integer) As Integer

        Try

            If True Then

                Dim strMyConnection As String
                strMyConnection = strDBConnection
                Using myConnection As New SqlClient.SqlConnection(strMyConnection)
                    myConnection.Open()
                    Dim strSQL As String

                    strSQL = "select "
                    strSQL += "ID, NVRoomID, name, PicSize, BackGroundType, "
                    strSQL += "color1, color2, GradientType, smallimage, fullimage, "
                    strSQL += "HideText_1, RowsHeight, MaxRowsPerScreen, SortOrder, "
                    strSQL += "ColumnsPerRow, ColumnsWidth, "
                    strSQL += "GroupAllowSplit, GroupShowAll, "
                    strSQL += "GroupSectionHeight, GroupMaxRows, GroupSpacing, "
                    strSQL += "BlendingType, BlendingTime, NVStartTemplateID, "
                    strSQL += "NVLowOccupancyTemplateID, LowOccupancyRowsThreshold, NVNextEventTemplateID, "
                    strSQL += "StatusLEDColor, StatusLEDLevel "
                    strSQL += "from NVTemplate "
                    strSQL += "where ID = @ID"

                    Using myCommand As New SqlClient.SqlCommand(strSQL, myConnection)
                        myCommand.Parameters.Add(New SqlClient.SqlParameter("@ID", SqlDbType.Int)).Value = TemplateID
                        Using myReader As SqlClient.SqlDataReader = myCommand.ExecuteReader
                            If myReader.Read() Then

                                '************* screen *************************************************

                                Dim Color1, Color2 As Color
                                Dim intCurrentGrading As Integer
                                Dim rawBytes() As Byte
                                Dim VMAXMemoryStream As MemoryStream
                                Dim VMAXGraphicsContainer As Graphics
                                Dim VMAXRawBytes() As Byte
                                Dim VMAXMemoryStream1 As MemoryStream
                                Dim VMAXBrush As TextureBrush

                                ' The screen size is stored on tepTemplate before the combo
                                ' lookup. FillNextEventTemplateCombo filters by this value.
                                tepTemplate.ScreenSizeID = myReader("PicSize")
                                FindItemByID(cboScreenSize, tepTemplate.ScreenSizeID)

                                tepTemplate.SortOrder = myReader("SortOrder")
                                ' The stored SortOrder is used directly as a list index, so 2
                                ' selects the third entry. A value outside the list's range throws
                                ' and ends loading through the Catch below.
                                cboSortOrder.SelectedIndex = tepTemplate.SortOrder

                                ' Copy mode loads the source template but changes the name, so
                                ' "Lobby" becomes "Copy of Lobby". It then switches Mode to "Add"
                                ' for the rest of the form's life.
                                If Mode.ToLower = "copy" Then
                                    txtName.Text = "Copy of " & myReader("Name").ToString
                                    Mode = "Add"
                                Else
                                    txtName.Text = myReader("Name").ToString
                                End If

                                ' Only three background types are handled. For any other stored
                                ' value, the editor keeps whatever background it already had.
                                If CInt(myReader("BackGroundType")) = TemplateBackgroundTypes.Gradient Then 'Back Color
                                    tepTemplate.BackGroundType = TemplateBackgroundTypes.Gradient
                                    If Not IsDBNull(myReader("color1")) Then
                                        ' A stored 0 becomes white. Color.FromArgb(0) would
                                        ' otherwise be fully transparent black, and NULL is
                                        ' treated the same way.
                                        If CInt(myReader("color1")) = 0 Then
                                            Color1 = Color.White
                                        Else
                                            Color1 = Color.FromArgb(myReader("color1"))
                                        End If
                                    Else
                                        Color1 = Color.White
                                    End If
                                    If Not IsDBNull(myReader("color2")) Then
                                        If CInt(myReader("color2")) = 0 Then
                                            Color2 = Color.White
                                        Else
                                            Color2 = Color.FromArgb(myReader("color2"))
                                        End If
                                    Else
                                        Color2 = Color.White
                                    End If
                                    ' The second-colour option is turned on when the colours
                                    ' differ or the gradient type is above 0. For example, two
                                    ' white colours with type 0 leave it off.
                                    If Not (Color1 = Color2) Then
                                        radColor2.Checked = True
                                    Else
                                        radColor2.Checked = False
                                    End If
                                    txtColor1.BackColor = Color1
                                    txtColor2.BackColor = Color2
                                    intCurrentGrading = myReader("GradientType")
                                    cboGradient.SelectedIndex = intCurrentGrading
                                    If intCurrentGrading > 0 Then
                                        radColor2.Checked = True
                                    End If
                                    ' The combo index is passed one higher, so gradient index 0
                                    ' reaches ChangeColor as 1.
                                    ChangeColor(picEditor, Rect, Color1, Color2, intCurrentGrading + 1)
                                    radScreenGradient.Checked = True
                                ElseIf CInt(myReader("BackGroundType")) = TemplateBackgroundTypes.FullScreenBmp Then 'Picture 
                                    ' Both the stretched editor background and the screen-picture
                                    ' preview are built from the fullimage bytes through one
                                    ' memory stream.
                                    rawBytes = DirectCast(myReader("fullimage"), Byte())
                                    VMAXMemoryStream = New MemoryStream(rawBytes)
                                    tepTemplate.BackGroundType = TemplateBackgroundTypes.FullScreenBmp
                                    picEditor.Image = objBitmap
                                    With picEditor
                                        .SizeMode = PictureBoxSizeMode.StretchImage
                                        .Image = Image.FromStream(VMAXMemoryStream)
                                    End With
                                    picScreenPicture.Image = Image.FromStream(VMAXMemoryStream)
                                    picEditor.Invalidate()
                                    radScreenImage.Checked = True
                                ElseIf CInt(myReader("BackGroundType")) = TemplateBackgroundTypes.TinyTexture Then 'Pattern 
                                    ' The small texture image is tiled over Rect on objBitmap with
                                    ' a TextureBrush. The editor is then switched to Normal mode
                                    ' so the tiled bitmap is shown at its real size instead of
                                    ' stretched.
                                    VMAXRawBytes = DirectCast(myReader("smallimage"), Byte())
                                    VMAXMemoryStream1 = New MemoryStream(VMAXRawBytes)
                                    tepTemplate.BackGroundType = TemplateBackgroundTypes.TinyTexture
                                    With picScreenTexture
                                        .Image = Image.FromStream(VMAXMemoryStream1)
                                    End With
                                    picScreenTexture.Image = Image.FromStream(VMAXMemoryStream1)
                                    picEditor.Image = objBitmap
                                    VMAXGraphicsContainer = Graphics.FromImage(objBitmap)
                                    VMAXBrush = New TextureBrush(Image.FromStream(VMAXMemoryStream1))
                                    VMAXGraphicsContainer.FillRectangle(VMAXBrush, Rect)
                                    VMAXBrush.Dispose()
                                    VMAXGraphicsContainer.Dispose()
                                    picEditor.SizeMode = PictureBoxSizeMode.Normal
                                    radScreenTexture.Checked = True
                                End If

                                'Set General Templates Properties

                                If Not IsDBNull(myReader("HideText_1")) Then
                                    ' This first check only sets the flag when it is true. The
                                    ' block further down also clears the checkbox when the stored
                                    ' value is false.
                                    If CBool(myReader("HideText_1")) Then
                                        tepTemplate.HideText_1 = True
                                        chkHideText.Checked = True
                                    End If
                                End If

                                ' Each numeric field copies the stored value as text. It falls
                                ' back to the InitializeForm default when the column is NULL.
                                If Not IsDBNull(myReader("RowsHeight")) Then
                                    txtRowsHeight.Text = myReader("RowsHeight").ToString
                                Else
                                    txtRowsHeight.Text = "0"
                                End If

                                If Not IsDBNull(myReader("MaxRowsPerScreen")) Then
                                    txtMaxRowsPerScreen.Text = myReader("MaxRowsPerScreen").ToString
                                Else
                                    txtMaxRowsPerScreen.Text = "99"
                                End If

                                If Not IsDBNull(myReader("ColumnsWidth")) Then
                                    txtColumnsWidth.Text = myReader("ColumnsWidth").ToString
                                Else
                                    txtColumnsWidth.Text = "0"
                                End If

                                If Not IsDBNull(myReader("ColumnsPerRow")) Then
                                    txtColumnsPerRow.Text = myReader("ColumnsPerRow").ToString
                                Else
                                    txtColumnsPerRow.Text = "1"
                                End If

                                If Not IsDBNull(myReader("HideText_1")) Then
                                    If CBool(myReader("HideText_1")) Then
                                        chkHideText.Checked = True
                                    Else
                                        chkHideText.Checked = False
                                    End If
                                End If

                                ' A NULL blending type leaves the default that
                                ' FillBlendingTypesCombo selected. An ID not in the list clears
                                ' the selection.
                                If Not IsDBNull(myReader("BlendingType")) Then
                                    FindItemByID(cboBlendingTypes, CInt(myReader("BlendingType")))
                                End If

                                If Not IsDBNull(myReader("BlendingTime")) Then
                                    txtBlendingTime.Text = myReader("BlendingTime").ToString
                                Else
                                    txtBlendingTime.Text = "10"
                                End If

                                If Not IsDBNull(myReader("GroupShowAll")) Then
                                    If CBool(myReader("GroupShowAll")) Then
                                        chkGroupShowAll.Checked = True
                                    Else
                                        chkGroupShowAll.Checked = False
                                    End If
                                End If

                                If Not IsDBNull(myReader("GroupAllowSplit")) Then
                                    If CBool(myReader("GroupAllowSplit")) Then
                                        chkGroupAllowSplit.Checked = True
                                    Else
                                        chkGroupAllowSplit.Checked = False
                                    End If
                                End If

                                If Not IsDBNull(myReader("GroupSectionHeight")) Then
                                    txtGroupSectionHeight.Text = myReader("GroupSectionHeight").ToString
                                Else
                                    txtGroupSectionHeight.Text = "0"
                                End If

                                If Not IsDBNull(myReader("GroupMaxRows")) Then
                                    txtGroupMaxRows.Text = myReader("GroupMaxRows").ToString
                                Else
                                    txtGroupMaxRows.Text = "99"
                                End If

                                If Not IsDBNull(myReader("GroupSpacing")) Then
                                    txtGroupSpacing.Text = myReader("GroupSpacing").ToString
                                Else
                                    txtGroupSpacing.Text = "0"
                                End If

                                ' The selection is cleared before the lookup. A stored 0 or NULL
                                ' then selects index 0, the "None" entry, while a non-zero ID is
                                ' looked up and clears the selection if it is no longer listed,
                                ' for example a deleted template.
                                cboStartTemplate.SelectedIndex = -1
                                If Not IsDBNull(myReader("NVStartTemplateID")) Then
                                    If CInt(myReader("NVStartTemplateID")) <> 0 Then
                                        tepTemplate.StartTemplateID = CInt(myReader("NVStartTemplateID"))
                                        FindItemByID(cboStartTemplate, tepTemplate.StartTemplateID)
                                    Else
                                        cboStartTemplate.SelectedIndex = 0
                                    End If
                                Else
                                    cboStartTemplate.SelectedIndex = 0
                                End If

                                cboLowOccupancyTemplate.SelectedIndex = -1
                                If Not IsDBNull(myReader("NVLowOccupancyTemplateID")) Then
                                    If CInt(myReader("NVLowOccupancyTemplateID")) <> 0 Then
                                        tepTemplate.LowOccupancyTemplateID = CInt(myReader("NVLowOccupancyTemplateID"))
                                        FindItemByID(cboLowOccupancyTemplate, tepTemplate.LowOccupancyTemplateID)
                                    Else
                                        cboLowOccupancyTemplate.SelectedIndex = 0
                                    End If
                                Else
                                    cboLowOccupancyTemplate.SelectedIndex = 0
                                End If

                                If Not IsDBNull(myReader("LowOccupancyRowsThreshold")) Then
                                    txtLowOccupancyRowsThreshold.Text = myReader("LowOccupancyRowsThreshold").ToString
                                Else
                                    txtLowOccupancyRowsThreshold.Text = "99"
                                End If

                                ' The next-event combo's "None" entry has ID -1, not 0, but a
                                ' stored 0 or NULL still maps to index 0. This combo is not filled
                                ' during Load. If it is still empty, selecting index 0 throws and
                                ' the error is logged.
                                cboNextEventTemplate.SelectedIndex = -1
                                If Not IsDBNull(myReader("NVNextEventTemplateID")) Then
                                    If CInt(myReader("NVNextEventTemplateID")) <> 0 Then
                                        tepTemplate.NextEventTemplateID = CInt(myReader("NVNextEventTemplateID"))
                                        FindItemByID(cboNextEventTemplate, tepTemplate.NextEventTemplateID)
                                    Else
                                        cboNextEventTemplate.SelectedIndex = 0
                                    End If
                                Else
                                    cboNextEventTemplate.SelectedIndex = 0
                                End If

                                If Not IsDBNull(myReader("StatusLEDColor")) Then
                                    ' The LED colour follows the same rule as the gradient
                                    ' colours: 0 or NULL becomes white, and anything else is read
                                    ' as an ARGB value.
                                    If CInt(myReader("StatusLEDColor")) = 0 Then
                                        panStatusLEDColor.BackColor = Color.White
                                    Else
                                        panStatusLEDColor.BackColor = Color.FromArgb(myReader("StatusLEDColor"))
                                    End If
                                Else
                                    panStatusLEDColor.BackColor = Color.White
                                End If

                                If Not IsDBNull(myReader("StatusLEDLevel")) Then
                                    txtStatusLEDLevel.Text = myReader("StatusLEDLevel").ToString
                                Else
                                    txtStatusLEDLevel.Text = "0"
                                End If

                                ' This is set last, so the function returns the ID only after
                                ' every control above was filled without an exception.
                                GetTemplate = CInt(myReader("ID").ToString)

                            End If
                        End Using
                    End Using
                End Using
            End If

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " + ex.ToString)
        End Try

    End Function

#End Region

End Class
