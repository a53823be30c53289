Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.IO
Imports talvaTix.viewMAXScreen

''' <summary>
''' Dialog for the room in intRoomID, which must be set before Load runs. It edits five static texts
''' and a static image stored on NVRoom, shows the newest sent image and rebuilds the room's default
''' screens. For combined rooms the detail fields and Initialize are disabled.
''' </summary>
Public Class frmRoomLabeler

    '* D A T A   F I E L D S   ********************************************************************************

    Public intRoomID As Integer = -1 'recent room ID
    ''' <summary>
    ''' Set only by Check4Combi, which Load must call before it decides whether to fill and enable
    ''' the fields.
    ''' </summary>
    Private bolCombiRoom As Boolean = False '* set, if the room is combined with other rooms
    ''' <summary>
    ''' Set only by LoadCurrentPicture from the latest sent image. ResizePreviewImage divides by
    ''' both.
    ''' </summary>
    Private intResHorizontal As Integer 'resolution horizontal of last image streamed to room
    Private intResVertical As Integer 'resolution vertical of last image streamed to room
    Private intRotate As Integer 'rotate value of last image streamed to room
    Private bolSaveFailed As Boolean = False '* set, if the last UpdateRoom did not store the data
    ''' <summary>
    ''' Field initializers run when the form is constructed, so these hold frmMain's values from
    ''' that moment.
    ''' </summary>
    Private strModule As String = frmMain.viewMAXModule
    Private strDBConnection As String = frmMain.strDBConnection

    Public Sub New()
        MyBase.New()
        '* This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Returns False on Cancel or when saving fails. Yes saves first and No discards. Both clear btnSave so a later
    ''' close does not ask again. It does not check btnSave.Enabled itself.
    ''' </summary>
    Public Function SaveDataFirst() As Boolean
        Dim answer As MsgBoxResult

        '* Display message asking if data modifications should be saved.
        answer = MsgBox("Do you want to save the changes?", MsgBoxStyle.YesNoCancel, "belvaRa Director")
        '* Return True if the form should be closed. False if not.
        If answer = MsgBoxResult.Cancel Then
            Return False
        ElseIf answer = MsgBoxResult.Yes Then
            UpdateRoom()
            If bolSaveFailed Then Return False
        End If
        btnSave.Enabled = False
        Return True
    End Function

    Private Sub btnStaticImageRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStaticImageRemove.Click
        picStaticImage.Image = Nothing
        btnSave.Enabled = True
    End Sub
#End Region

    ''' <summary>
    ''' format the value for the query statement
    ''' </summary>
    ''' <remarks></remarks>
    Private Function PrepareStr(ByVal strValue As String) As String
        ' Blank or whitespace-only input gives the SQL literal NULL. Anything else is trimmed and
        ' wrapped in single quotes, e.g. "  Hall 2 " gives 'Hall 2'. strValue must not be Nothing,
        ' since Trim is called on it.
        If strValue.Trim = "" Then
            PrepareStr = "NULL"
        Else
            PrepareStr = "'" & strValue.Trim & "'"
        End If
    End Function

    ''' <summary>
    ''' For each terminal of the room this expires old jobs, builds a new default screen and flags
    ''' it for immediate upload, then reloads the preview.
    ''' </summary>
    Private Sub btnBuild_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBuild.Click
        Try

            Dim strSQL As String
            Dim cmdSQL As SqlCommand
            Dim drSQL As SqlDataReader
            Dim cn As SqlConnection

            cn = New SqlConnection(strDBConnection)
            Using cn
                cn.Open()
                '* get all terminals
                strSQL = "select "
                strSQL &= "NVTerminal.ID TerminalID, Protocol, Rotate "
                strSQL &= "from NVRoom "
                strSQL &= "inner join NVTerminal "
                strSQL &= "on NVRoom.ID = NVTerminal.NVRoomID "
                ' With no terminal rows for intRoomID the loop body never runs and only the
                ' preview is reloaded.
                strSQL &= "where NVRoom.ID = " & Me.intRoomID & " "
                cmdSQL = New SqlCommand(strSQL, cn)
                Using cmdSQL
                    drSQL = cmdSQL.ExecuteReader
                    Using drSQL
                        While drSQL.Read
                            ' Expiring comes first because it removes or expires this terminal's
                            ' jobs whose start is not later than the current second, and the new
                            ' screen below is given Now as its start.
                            ExpireFormerJobs(CInt(drSQL.Item("TerminalID")))
                            Dim objScreen As DefaultScreen = New DefaultScreen(frmMain.bolLicenseValid, CInt(drSQL.Item("TerminalID")), talvaTix.viewMAXDrawing.ImageType.vmManualDefaultScreen, CInt(drSQL.Item("Protocol")), Now, CInt(drSQL.Item("Rotate")),
                                frmMain.intQuality, frmMain.intBrightness, frmMain.dblDefaultStartTime, frmMain.dblDefaultEndTime, strModule, Me.strDBConnection)
                            DefaultScreen.Create(strModule)
                            '* set flag for immediate upload for this terminal
                            SetFlagForImmediateUpload(DefaultScreen.JobID)
                            objScreen = Nothing
                        End While
                        drSQL.Close()
                    End Using
                End Using
            End Using
            ' The flagged jobs carry status 'N ', which the preview query accepts, so the screen
            ' just built can show up.
            LoadCurrentPicture()
        Catch ex As Exception
            ' ExpireFormerJobs and SetFlagForImmediateUpload log their own errors and return. Only
            ' a failure while reading or building a screen ends up here, and the remaining
            ' terminals are then skipped.
            Console.WriteLine(ex.ToString)
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub

    ''' <summary>
    ''' Cancel keeps the dialog open. Yes saves through btnSave_Click before closing.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        If btnSave.Enabled = True Then
            Dim answer As MsgBoxResult

            '* Display message asking if data modifications should be saved.
            answer = MsgBox("Do you want to save the changes?", MsgBoxStyle.YesNoCancel, "belvaRa Director")
            '* Return True if the form should be closed. False if not.
            If answer = MsgBoxResult.Cancel Then
                Exit Sub
            ElseIf answer = MsgBoxResult.Yes Then
                btnSave_Click(sender, e)
                If bolSaveFailed Then Exit Sub
            End If
        End If
        Me.Close()
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        UpdateRoom()
        If Not bolSaveFailed Then btnSave.Enabled = False
    End Sub

    Private Sub btnStaticImageLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStaticImageLoad.Click
        With OpenFileDialog1
            .RestoreDirectory = False
            ' Any of these formats is stored as PNG by UpdateRoom.
            .Filter = "Image Files (*.bmp;*.jpg;*.gif;*.png)|*.bmp;*.jpg;*.gif;*.png"
            .FilterIndex = 1
        End With
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            btnSave.Enabled = True
            Dim imgOld As Image = picStaticImage.Image
            Using imgFile As Image = Image.FromFile(OpenFileDialog1.FileName)
                picStaticImage.Image = New Bitmap(imgFile)
            End Using
            If imgOld IsNot Nothing Then imgOld.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' set a flag at the NVFTP upload record to be ready for immediate Uplaod
    ''' </summary>
    ''' <param name="intJobID">ID of the job</param>
    ''' <remarks></remarks>
    Public Sub SetFlagForImmediateUpload(ByVal intJobID As Integer)
        ' 'N ' keeps the two-character form used by the status checks in LoadCurrentPicture.
        ' Errors are only logged, so the caller carries on.
        Try

            Dim strSQL As String
            Dim cmdSQL As SqlCommand
            Dim cn As SqlConnection
            Dim intRowsAffected As Integer

            cn = New SqlConnection(strDBConnection)
            Using cn
                cn.Open()
                strSQL = "update "
                strSQL &= "NVFTPUpload set "
                strSQL &= "Status = 'N ' "
                strSQL &= "where ID = " & intJobID & " "
                cmdSQL = New SqlCommand(strSQL, cn)
                Using cmdSQL
                    ' Not checked: a JobID without an upload row updates nothing and raises no
                    ' error.
                    intRowsAffected = cmdSQL.ExecuteNonQuery
                End Using
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' expire all former jobs (Default screens and their FTP uploads
    ''' </summary>
    ''' <param name="intTerminalID">ID of the terminal</param>
    ''' <remarks></remarks>
    Public Sub ExpireFormerJobs(ByVal intTerminalID As Integer)
        ' Three statements on one connection without a transaction. An error is only logged, so
        ' steps already run stay done and the caller carries on with the next terminal.
        Try

            Dim strSQL As String
            Dim cmdSQL As SqlCommand
            Dim cn As SqlConnection
            Dim intRowsAffected As Integer

            cn = New SqlConnection(strDBConnection)
            Using cn
                cn.Open()
                '* cancel today's actual default screens with a start time before "now"
                strSQL = "delete NVImages  "
                strSQL &= "from NVImages "
                strSQL &= "inner join NVFTPUpload "
                strSQL &= "on NVImages.ID = NVFTPUpload.NVImageID "
                strSQL &= "where NVFTPUpload.NVTerminalID = " & intTerminalID & " "
                strSQL &= "and NVFTPUpload.Type = " & talvaTix.viewMAXDrawing.ImageType.vmDefaultScreen & " "
                ' Style 112 gives yyyymmdd, so only rows starting on today's date match.
                strSQL &= "and convert(varchar,DateTime_From,112) = convert(varchar,GetDate(),112) "
                ' Style 120 gives yyyy-mm-dd hh:mi:ss. The fixed-width fields make string order
                ' match time order to whole seconds, so a row starting in the current second
                ' counts as started.
                strSQL &= "and convert(varchar,DateTime_From,120) <= convert(varchar,GetDate(),120) "
                cmdSQL = New SqlCommand(strSQL, cn)
                Using cmdSQL
                    intRowsAffected = cmdSQL.ExecuteNonQuery
                End Using
                ' Runs after the NVImages delete on purpose: that delete finds its rows through
                ' NVFTPUpload, so removing the upload rows first would leave the images behind.
                strSQL = "delete NVFTPUpload  "
                strSQL &= "from NVFTPUpload "
                strSQL &= "where NVFTPUpload.NVTerminalID = " & intTerminalID & " "
                strSQL &= "and NVFTPUpload.Type = " & talvaTix.viewMAXDrawing.ImageType.vmDefaultScreen & " "
                strSQL &= "and convert(varchar,DateTime_From,112) = convert(varchar,GetDate(),112) "
                strSQL &= "and convert(varchar,DateTime_From,120) <= convert(varchar,GetDate(),120) "
                cmdSQL = New SqlCommand(strSQL, cn)
                Using cmdSQL
                    intRowsAffected = cmdSQL.ExecuteNonQuery
                End Using

                '* Expire all FTP uploads with a start time before "now".
                '* Also, don't forget jobs, that come from today's yesterday
                strSQL = "update "
                strSQL &= "NVFTPUpload set "
                strSQL &= "Status = 'EX' "
                strSQL &= "where NVTerminalID = " & intTerminalID & " "
                ' No type or day filter here. Every started upload of the terminal, including
                ' those from earlier days, becomes 'EX'. Rows deleted above are already gone.
                strSQL &= "and convert(varchar,DateTime_From,120) <= convert(varchar,GetDate(),120) "
                cmdSQL = New SqlCommand(strSQL, cn)
                Using cmdSQL
                    intRowsAffected = cmdSQL.ExecuteNonQuery
                End Using
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' btnSave.Enabled serves as the unsaved-changes flag that btnClose_Click reads.
    ''' </summary>
    Private Sub DataChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
Handles txtStaticField1.TextChanged, txtStaticField2.TextChanged, txtStaticField3.TextChanged, txtStaticField4.TextChanged, txtStaticField5.TextChanged
        btnSave.Enabled = True
    End Sub

    Private Sub EnableFields(ByVal State As Boolean)
        panDetails.Enabled = State
        btnBuild.Enabled = State
    End Sub

    ''' <summary>
    ''' fill fields, if the room is not a combi room
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub frmRoomLabeler_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        '* disable fields, if room is a combi room
        Check4Combi()
        '* fill fields, if the room is not a combi room
        If bolCombiRoom = False Then PopulateForm()

        '* find most resent picture and show it - get resolution information from the image table
        '* get image of actual/preview uploads via sql statement
        LoadCurrentPicture()
        '* Enable fields and buttons for "normal" rooms
        EnableFields(Not bolCombiRoom)
        ' PopulateForm sets the text boxes, which fires DataChanged, so Save is cleared last to
        ' start the dialog unmodified.
        btnSave.Enabled = False
    End Sub

    ''' <summary>
    ''' save the static fields and the static image of the room
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateRoom()
        ' Texts are saved through parameters exactly as entered, so an empty box stores an empty
        ' string, not NULL. PrepareStr is not used here.
        Dim bytArrayImage As Byte() = Nothing
        bolSaveFailed = False
        Try
            Dim strSQL As String

            Using cn As SqlConnection = New SqlConnection(Me.strDBConnection)
                cn.Open()
                strSQL = "update "
                strSQL &= "NVroom set "
                strSQL &= "StaticField1 = @StaticField1, "
                strSQL &= "StaticField2 = @StaticField2, "
                strSQL &= "StaticField3 = @StaticField3, "
                strSQL &= "StaticField4 = @StaticField4, "
                strSQL &= "StaticField5 = @StaticField5, "
                strSQL &= "StaticImage = @StaticImage "
                ' An ID with no NVroom row updates nothing and raises no error.
                strSQL &= "where ID = " & Me.intRoomID

                Using cmdSQL As SqlCommand = New SqlCommand(strSQL, cn)
                    With cmdSQL
                        ' Size 200 matches the MaxLength of the text boxes.
                        .Parameters.Add(New SqlParameter("@StaticField1", SqlDbType.NVarChar, 200)).Value = txtStaticField1.Text
                        .Parameters.Add(New SqlParameter("@StaticField2", SqlDbType.NVarChar, 200)).Value = txtStaticField2.Text
                        .Parameters.Add(New SqlParameter("@StaticField3", SqlDbType.NVarChar, 200)).Value = txtStaticField3.Text
                        .Parameters.Add(New SqlParameter("@StaticField4", SqlDbType.NVarChar, 200)).Value = txtStaticField4.Text
                        .Parameters.Add(New SqlParameter("@StaticField5", SqlDbType.NVarChar, 200)).Value = txtStaticField5.Text
                        '* store static image as png
                        If picStaticImage.Image IsNot Nothing Then
                            Using mstImage As MemoryStream = New MemoryStream
                                picStaticImage.Invalidate()
                                picStaticImage.Image.Save(mstImage, System.Drawing.Imaging.ImageFormat.Png)
                                bytArrayImage = mstImage.ToArray()
                                .Parameters.Add(New SqlParameter("@StaticImage", SqlDbType.Image, bytArrayImage.Length)).Value = bytArrayImage
                            End Using
                        Else
                            ' Without an image the column is set to NULL, which PopulateForm reads
                            ' back as no image.
                            .Parameters.Add(New SqlParameter("@StaticImage", SqlDbType.Image)).Value = System.Data.SqlTypes.SqlBinary.Null
                        End If
                    End With
                    cmdSQL.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As Exception
            bolSaveFailed = True
            Console.WriteLine(ex.ToString)
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub

    ''' <summary>
    ''' set a flag, if it is a combi room and the fields should be disabled
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Check4Combi()
        '* Check for combinated room - if combi then disable action button
        Dim strSQL As String
        Dim cmdSQL As SqlCommand
        Dim drSQL As SqlDataReader
        Dim cn As SqlConnection
        cn = New SqlConnection
        cmdSQL = Nothing
        drSQL = Nothing

        ' A room counts as combined when any of its terminals has SubDisplay = 1. On error the
        ' message only goes to the console and bolCombiRoom keeps its value, False on first load,
        ' so the room is handled as a normal one.
        Try 'Check for combinated room
            cn.ConnectionString = Me.strDBConnection
            cn.Open()

            strSQL = "select "
            strSQL &= "SubDisplay "
            strSQL &= "from NVRoom "
            strSQL &= "inner join NVTerminal "
            strSQL &= "on NVRoom.ID = NVTerminal.NVRoomID "
            strSQL &= "where NVRoom.ID = " & Me.intRoomID & " "
            strSQL &= "and SubDisplay = 1 "
            cmdSQL = New SqlCommand(strSQL, cn)
            drSQL = cmdSQL.ExecuteReader()
            If drSQL.Read Then
                ' CombiRoom
                ' CombiRoom hide image and show Combiroom label
                Me.picImage.Visible = False
                Me.labCombi.Visible = True
                Me.bolCombiRoom = True
            Else
                'NonCombiroom show image
                Me.picImage.Visible = True
                Me.labCombi.Visible = False
                Me.bolCombiRoom = False
            End If
            drSQL.Close()
            cmdSQL.Dispose()
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
        Finally
            If Not drSQL Is Nothing Then
                If Not drSQL.IsClosed Then drSQL.Close()
            End If
            If Not cmdSQL Is Nothing Then
                cmdSQL.Dispose()
            End If
            If Not cn Is Nothing Then
                If cn.State <> ConnectionState.Closed Then
                    cn.Close()
                End If
                cn.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' populate fields with data
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PopulateForm()
        Try
            Dim strSQL As String

            Using cn As SqlConnection = New SqlConnection(Me.strDBConnection)
                cn.Open()
                strSQL = "select "
                strSQL &= "ID, Name, Description, "
                strSQL &= "StaticField1, StaticField2, StaticField3, StaticField4, StaticField5, StaticImage, Size "
                strSQL &= "from NVRoom "
                strSQL &= "where ID = " & Me.intRoomID

                Using cmdSQL As SqlCommand = New SqlCommand(strSQL, cn)
                    Using drSQL As SqlDataReader = cmdSQL.ExecuteReader
                        ' With no row the fields keep their designer values and the header stays
                        ' "Label a room".
                        If drSQL.Read Then
                            labHeader.Text = " " & drSQL("Name").ToString()
                            ' A NULL description converts to an empty string and is dropped,
                            ' giving " Room A / Floor 1" or just " Room A".
                            If drSQL("Description").ToString <> "" Then
                                labHeader.Text &= " / " & drSQL("Description").ToString()
                            End If

                            txtStaticField1.Text = drSQL("StaticField1").ToString()
                            txtStaticField2.Text = drSQL("StaticField2").ToString()
                            txtStaticField3.Text = drSQL("StaticField3").ToString()
                            txtStaticField4.Text = drSQL("StaticField4").ToString()
                            txtStaticField5.Text = drSQL("StaticField5").ToString()

                            '* show static image
                            picStaticImage.Image = Nothing
                            If Not IsDBNull(drSQL("StaticImage")) Then
                                Dim bytArrayImage As Byte() = CType(drSQL("StaticImage"), Byte())
                                Using mstImage As MemoryStream = New MemoryStream(bytArrayImage)
                                    ' The copy detaches the bitmap from mstImage, which is
                                    ' disposed at End Using. An image made by FromStream needs its
                                    ' stream kept open.
                                    picStaticImage.Image = New Bitmap(Bitmap.FromStream(mstImage))
                                    picStaticImage.Invalidate()
                                End Using
                            End If
                        End If
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub

    ''' <summary>
    ''' Shows the newest started upload with status N or S across all terminals of the room. Only
    ''' the first row is read.
    ''' </summary>
    Private Sub LoadCurrentPicture()
        '* Find most resent picture and show it - get resolution information from the image table
        Dim strSQL As String
        Dim cmdSQL As SqlCommand
        Dim drSQL As SqlDataReader
        Dim cn As SqlConnection
        Dim intRotate As Integer

        cn = New SqlConnection
        cmdSQL = Nothing
        drSQL = Nothing

        Try 'Try to populate the image data if available

            cn.ConnectionString = Me.strDBConnection
            cn.Open()

            ' Sql Statement to get the whole image-data
            ' Only the most resent are shown
            ' Only one entry of a room is used to get the infos

            strSQL = "select "
            strSQL = strSQL & "Image, Rotate, Res_Horizontal, Res_Vertical, "
            strSQL = strSQL & "DateTime_From, NVFTPUpload.Type ImageType "
            strSQL = strSQL & "from NVRoom "
            strSQL = strSQL & "inner join NVTerminal "
            strSQL = strSQL & "on NVRoom.ID = NVTerminal.NVRoomID "
            strSQL = strSQL & "inner join NVFTPUpload "
            strSQL = strSQL & "on NVTerminal.ID = NVFTPUpload.NVTerminalID "
            strSQL = strSQL & "inner join NVImages "
            strSQL = strSQL & "on NVFTPUpload.NVImageID = NVImages.ID "
            ' On an inner join this filter in the ON clause acts like a where clause.
            strSQL = strSQL & "and NVRoom.ID = " & Me.intRoomID & " "
            strSQL = strSQL & "and (NVFTPUpload.STATUS = 'N ' "
            strSQL = strSQL & "or NVFTPUpload.STATUS = 'S ') "
            strSQL = strSQL & "and convert(varchar,Datetime_From,120) <= Convert(varchar, getdate(), 120) "
            strSQL = strSQL & "order by DateTime_From desc "
            cmdSQL = New SqlCommand(strSQL, cn)

            drSQL = cmdSQL.ExecuteReader()

            ' With no row the preview label, the picture and the resolution fields keep their
            ' previous values.
            If drSQL.Read Then
                '* fill preview label
                labPreview.Text = "last scheduled " & drSQL("DateTime_From").ToString()
                '* read image
                Dim bytArrayImage As Byte() = CType(drSQL("Image"), Byte())
                ' Not disposed here because the image that PreviewImage builds from it with
                ' Bitmap.FromStream needs the stream for as long as it is shown.
                Dim mstImage = New MemoryStream(bytArrayImage)
                '* get rotate property from type sql field is string while property is integer
                intRotate = CInt(drSQL("Rotate"))
                Me.intRotate = intRotate
                '* get resolution values 
                Me.intResHorizontal = CInt(drSQL("Res_Horizontal"))
                Me.intResVertical = CInt(drSQL("Res_Vertical"))
                '* show image in preview
                PreviewImage(mstImage, CInt(drSQL("ImageType")), intRotate)
                ' Must follow PreviewImage, because the size set there is replaced here and the
                ' box is re-centred.
                ResizePreviewImage()
            End If
            drSQL.Close()
            cmdSQL.Dispose()
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "General Error")
        Finally
            If Not drSQL Is Nothing Then
                If Not drSQL.IsClosed Then drSQL.Close()
            End If
            If Not cmdSQL Is Nothing Then
                cmdSQL.Dispose()
            End If
            If Not cn Is Nothing Then
                If cn.State <> ConnectionState.Closed Then
                    cn.Close()
                End If
                cn.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' resize preview image
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ResizePreviewImage()
        Try
            'Fit image to preview
            Dim intHeight As Integer
            Dim intWidth As Integer
            ' Example for a 445x240 panel and a 1920x1080 image: box 425x220. Since 220/1080 <
            ' 425/1920, height is 220 and width is Int(1920 / (1080/220)) = 391. Top is Int(120 -
            ' 110) - 2 = 8 and Left is Int(222.5 - 195.5) - 2 = 25. "/" is floating division, so
            ' the ratios are not truncated.
            intWidth = Me.panShowImage.Width - 20
            intHeight = Me.panShowImage.Height - 20

            '* calculate the right size for the preview image
            If intHeight / Me.intResVertical < intWidth / Me.intResHorizontal Then
                '* use height
                Me.picImage.Height = intHeight
                Me.picImage.Width = Int(Me.intResHorizontal / (Me.intResVertical / intHeight))
            Else
                '* use width
                Me.picImage.Width = intWidth
                Me.picImage.Height = Int(Me.intResVertical / (Me.intResHorizontal / intWidth))
            End If
            Me.picImage.Top = Int((Me.panShowImage.Height / 2) - Me.picImage.Height / 2) - 2
            Me.picImage.Left = Int((Me.panShowImage.Width / 2) - Me.picImage.Width / 2) - 2

            '* rotate image
            If Me.picImage.Image Is Nothing Then Exit Sub
            ' Values outside 0 to 3 leave the image as it is.
            Select Case Me.intRotate
                Case 0  '   normal
                    'no action
                Case 1  '   90 deggree left
                    Me.picImage.Image.RotateFlip(RotateFlipType.Rotate270FlipNone)
                Case 2  '   180 deggree  - upside down
                    Me.picImage.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
                Case 3  '   90 degree right
                    Me.picImage.Image.RotateFlip(RotateFlipType.Rotate90FlipNone)
            End Select
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub

    ''' <summary>
    ''' show stream as image
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PreviewImage(ByVal ms As MemoryStream, ByVal intImageType As Integer, ByVal intRotate As Integer)
        '* produce preview images
        Dim imgPreview As System.Windows.Forms.PictureBox

        imgPreview = Me.picImage
        imgPreview.Visible = False
        ' StretchImage makes the bitmap fill whatever size ResizePreviewImage gives the box, so
        ' the shown proportions come from Res_Horizontal and Res_Vertical.
        imgPreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        imgPreview.Image = Bitmap.FromStream(ms)
        imgPreview.BorderStyle = BorderStyle.Fixed3D
        imgPreview.Left = Int((Me.panShowImage.Size.Width - imgPreview.Size.Width) / 2)
        imgPreview.Top = Int((Me.panShowImage.Size.Height - imgPreview.Size.Height) / 2)
        imgPreview.Visible = True

        imgPreview = Nothing
    End Sub

End Class
