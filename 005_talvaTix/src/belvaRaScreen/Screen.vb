' Renders the screen image for one display terminal from template definitions stored in SQL
' Server, then queues the encoded image, and any movie the template requests, as upload jobs. The
' constructor copies every setting into Shared fields, so Create and all helpers read one
' class-wide state, and the constructor must run before Create; a second construction replaces the
' first one's settings. Create loads the icon flag, static image and info texts, builds a bitmap
' from the room's template or from an explicit template ID, and hands it to AddImageToDB, which
' records the upload job ID behind JobID. Template building draws background, pictures and text
' fields in that order, then applies demo text, rotation and protocol conversion. Every database
' helper opens its own connection, and logs and swallows its exceptions.
Option Explicit On 

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.IO
Imports System.Runtime.InteropServices
Imports talvaTix.viewMAXEvent

Namespace belvaRaScreen
    Public Class Screen

        ''' <summary>
        ''' When False, both template builders stamp the demo-license text over the finished picture
        ''' before it is rotated.
        ''' </summary>
        Private Shared mLicenseValid As Boolean

        'Terminal
        Private Shared mTerminalID As Integer
        ''' <summary>
        ''' Zero selects GetTemplate, which finds the template through the event's room; any other
        ''' value is used directly by GetTemplateByID.
        ''' </summary>
        Private Shared mTemplateID As Integer
        ''' <summary>
        ''' ID of the NVFTPUpload row written by the last successful AddImageToDB; if that insert
        ''' fails, the previous value stays.
        ''' </summary>
        Private Shared mJobID As Integer
        ''' <summary>
        ''' Copied from the event item's ID in the constructor; used to look up the icon in
        ''' NVInfoBoard and written as NVInfoBoardID on every inserted job. Setting EventItem later
        ''' does not change it.
        ''' </summary>
        Private Shared mInfoID As Integer
        ''' <summary>
        ''' Reference time of the render: it selects the active info text schedule, fills {$Today},
        ''' bounds the next-event queries, marks the current quarter hour on the timeline and
        ''' becomes DateTime_From of queued jobs.
        ''' </summary>
        Private Shared mStartDate As DateTime
        ''' <summary>
        ''' Protocols 3 and 5 get single-bit text rendering in GetTemplateText and a final
        ''' ConvertToBitmap pass; other values keep anti-aliased output.
        ''' </summary>
        Private Shared mProtocol As Integer
        ''' <summary>
        ''' Values 0 to 3 rotate the finished picture by that many quarter turns clockwise; other
        ''' values leave it unrotated. The same value is stored with queued movies and steers their
        ''' placement.
        ''' </summary>
        Private Shared mRotate As Integer
        ''' <summary>
        ''' JPEG quality handed to the encoder in AddImageToDB.
        ''' </summary>
        Private Shared mQuality As Integer
        ''' <summary>
        ''' Read only as the brightness argument of ConvertToBitmap.
        ''' </summary>
        Private Shared mBrightness As Integer

        ''' <summary>
        ''' Whole hours bounding the daily timeline; for example 8 and 18 give ten hourly slots.
        ''' </summary>
        Private Shared mDefaultStartTime As Double
        Private Shared mDefaultEndTime As Double

        ''' <summary>
        ''' Combined with the terminal ID into the Name and Note of queued image jobs, as "ID:7 - "
        ''' followed by this text.
        ''' </summary>
        Private Shared mTerminalName As String

        Private Shared mDoNotShow As String

        'User
        Private Shared mEventItem As talvaTix.viewMAXEvent.EventItem

        ''' <summary>
        ''' The constructor value is replaced by the template row's StatusLEDColor whenever a
        ''' template is built, and AddImageToDB writes whatever is held at that point.
        ''' </summary>
        Private Shared mStatusLEDColor As Long
        ''' <summary>
        ''' Follows the same rule as mStatusLEDColor: the template's StatusLEDLevel replaces it
        ''' before the job is written.
        ''' </summary>
        Private Shared mStatusLEDLevel As Integer

        ''' <summary>
        ''' Module name attached to every log entry written from the Catch blocks.
        ''' </summary>
        Private Shared mModule As String
        ''' <summary>
        ''' Connection string opened afresh by every query in this class.
        ''' </summary>
        Private Shared mDBConnection As String

        ''' <summary>
        ''' Stores every argument in the Shared fields, so the instance itself carries no state and
        ''' each new construction overwrites the settings used by the next Create. eviEventItem must
        ''' not be Nothing because its ID is read here; mJobID is not reset.
        ''' </summary>
        Public Sub New(ByVal bolLicenseValid As Boolean, ByVal intTerminalID As Integer, ByVal intProtocol As Integer, ByVal intRotate As Integer, ByVal strTerminalName As String, ByVal intTemplateID As Integer, _
                       ByVal datStartDate As DateTime, ByVal intQuality As Integer, ByVal intBrightness As Integer, ByVal eviEventItem As EventItem, ByVal strDoNotShow As String, ByVal DefaultStartTime As Double, ByVal DefaultEndTime As Double, ByVal StatusLEDColor As Long, ByVal StatusLEDLevel As Integer, ByVal vmModule As String, ByVal DBConnection As String)

            mLicenseValid = bolLicenseValid
            mTerminalID = intTerminalID
            mProtocol = intProtocol
            mTerminalName = strTerminalName

            mTemplateID = intTemplateID
            mInfoID = eviEventItem.ID

            mStartDate = datStartDate
            mRotate = intRotate
            mQuality = intQuality
            mBrightness = intBrightness

            mEventItem = eviEventItem
            mDoNotShow = strDoNotShow

            mDefaultStartTime = DefaultStartTime
            mDefaultEndTime = DefaultEndTime

            mStatusLEDColor = StatusLEDColor
            mStatusLEDLevel = StatusLEDLevel

            mModule = vmModule
            mDBConnection = DBConnection

        End Sub

        ''' <summary>
        ''' Reports the upload job written by the most recent Create, read from the shared mJobID.
        ''' </summary>
        Public Shared ReadOnly Property JobID() As Integer
            Get
                Return mJobID
            End Get
        End Property


        ''' <summary>
        ''' The Shared setter changes the JPEG quality for every later Create, not just for one
        ''' instance.
        ''' </summary>
        Public Shared Property Quality() As Integer
            Get
                Return mQuality
            End Get
            Set(ByVal Value As Integer)
                mQuality = Value
            End Set
        End Property

        ''' <summary>
        ''' Changing this before Create moves the info text window, the date tokens, the next-event
        ''' filter and the job start time together.
        ''' </summary>
        Public Shared Property StartDate() As Date
            Get
                Return mStartDate
            End Get
            Set(ByVal Value As Date)
                mStartDate = Value
            End Set
        End Property

        Public Shared Property DoNotShow() As String
            Get
                Return mDoNotShow
            End Get
            Set(ByVal Value As String)
                mDoNotShow = Value
            End Set
        End Property

        ''' <summary>
        ''' Replacing the event item changes the tokens and the room lookup but not mInfoID, which
        ''' keeps the constructor's event ID.
        ''' </summary>
        Public Shared Property EventItem() As viewMAXEvent.EventItem
            Get
                Return mEventItem
            End Get
            Set(ByVal Value As viewMAXEvent.EventItem)
                mEventItem = Value
            End Set
        End Property

        ''' <summary>
        ''' Set by LoadLogo; a template's HideText_1 is honoured only while this is True. A missing
        ''' row or a failed query keeps the value from the previous render.
        ''' </summary>
        Private Shared bolIconAvailable As Boolean = False
        Private Shared bolStandAlone As Boolean = False
        ''' <summary>
        ''' Receives the text between "{$StatusLED(#" and ")" of the last template field that
        ''' carried that token.
        ''' </summary>
        Private Shared strStatusLED As String = ""
        ''' <summary>
        ''' Slots 1 to 5 hold InfoText1 to InfoText5 for the {$InfoTextN} tokens; GetInfoText
        ''' empties them on each render.
        ''' </summary>
        Private Shared strInfoText(5) As String

        ''' <summary>
        ''' Terminal resolution in pixels, loaded by GetTerminalDetails just before a movie job is
        ''' built and used to place the movie on rotated screens.
        ''' </summary>
        Private Shared intResHorizontal As Integer
        Private Shared intResVertical As Integer

        ''' <summary>
        ''' Number of lines GetDailyEventList produced, used to shrink the list font; both event
        ''' queries reset it to zero.
        ''' </summary>
        Private Shared intDailyEvents As Integer

        ''' <summary>
        ''' LoadLogo stores the Icon column here; rendering in this class tests only
        ''' bolIconAvailable.
        ''' </summary>
        Private Shared bytIcon() As Byte
        ''' <summary>
        ''' Image for the {StaticImage} token, reloaded per terminal by LoadStaticImage.
        ''' </summary>
        Private Shared bytStaticImage() As Byte

        ''' <summary>
        ''' Order matters: the icon flag, static image and info texts must be in the shared fields
        ''' before the template is drawn, because GetTemplateText and the HideText_1 check read
        ''' them. TerminalID is used only for the static image query; the other queries use the
        ''' constructor's terminal ID. A failed template build yields Nothing, and AddImageToDB then
        ''' fails inside its own Try, logging and inserting no rows.
        ''' </summary>
        Public Shared Sub Create(ByVal TerminalID As Integer)

            LoadLogo(mInfoID)
            LoadStaticImage(TerminalID)
            GetInfoText()

            Dim objImage As Bitmap

            ' A terminal constructed with template ID 0 renders the template assigned to its
            ' event's room.
            If mTemplateID = 0 Then
                objImage = GetTemplate()
                AddImageToDB(objImage)
            Else
                objImage = GetTemplateByID()
                AddImageToDB(objImage)
            End If

            ' The bitmap is needed only until its JPEG bytes are stored, so it is released here.
            If Not objImage Is Nothing Then
                objImage.Dispose()
            End If

        End Sub

        ''' <summary>
        ''' Resetting first means a query error, a missing row or a NULL column all leave no static
        ''' image, rather than the previous terminal's.
        ''' </summary>
        Private Shared Sub LoadStaticImage(ByVal intTerminalID As Integer)

            bytStaticImage = Nothing

            Try

                Dim strSQL As String

                Dim sql As SqlConnection = New SqlConnection(mDBConnection)

                Using sql

                    sql.Open()

                    'Load Customer Details
                    strSQL = "select "
                    strSQL += "StaticImage "
                    strSQL += "from NVRoom "
                    strSQL += "inner join NVTerminal "
                    strSQL += "on NVRoom.ID = NVTerminal.NVRoomID "
                    ' The static image belongs to the room the terminal is assigned to, reached
                    ' through NVTerminal.NVRoomID.
                    strSQL += "where NVterminal.ID = " & CStr(intTerminalID) & " "

                    Using cmdDetail As New SqlCommand(strSQL, sql)

                        Using dtr As SqlDataReader = cmdDetail.ExecuteReader()

                            'Write Data
                            If dtr.Read Then

                                ' A NULL or missing row leaves bytStaticImage as Nothing, so no
                                ' static image is carried over from a previous render.
                                If Not IsDBNull(dtr("StaticImage")) Then
                                    bytStaticImage = CType(dtr("StaticImage"), Byte())
                                End If

                            End If

                        End Using

                    End Using

                End Using

            Catch f As Exception

                ' The error goes to the console and the module log; the render goes on without a
                ' static image.
                Console.WriteLine(f.ToString)
                viewMAXLog.WriteToLog(mModule, mDBConnection, "ERROR > " & f.ToString)

            End Try

        End Sub


        ''' <summary>
        ''' Draws the template named by mTemplateID into a new bitmap. Returns Nothing when no
        ''' template row exists or when any step throws; the Catch logs the error. On success the
        ''' template's status LED color and level also replace the shared values that AddImageToDB
        ''' writes.
        ''' </summary>
        Private Shared Function GetTemplateByID() As Bitmap

            Dim objBitmap As Bitmap = Nothing
            Dim objRectangle As Rectangle
            Dim isRoomTemplate As Boolean = False
            Dim strSQL As String

            Dim sql As SqlConnection
            Dim cmdDetail As SqlCommand

            Try

                sql = New SqlConnection(mDBConnection)

                Using sql

                    sql.Open()

                    strSQL = "select "
                    strSQL += "NVTemplate.ID, NVTemplate.name, PicSize, BackGroundType, "
                    strSQL += "color1, color2, GradientType, smallimage, fullimage, HideText_1, "
                    strSQL += "StatusLEDLEvel, StatusLEDColor "
                    strSQL += "from NVTemplate "
                    strSQL += "where NVTemplate.ID = " & CStr(mTemplateID) & " "

                    cmdDetail = New SqlCommand(strSQL, sql)

                    Using cmdDetail

                        Using dtr As SqlDataReader = cmdDetail.ExecuteReader()


                            If dtr.Read = True Then

                                ' The code below draws on objBitmap and clips to objRectangle
                                ' after this call, so it relies on PictureSize to supply both from
                                ' the template's PicSize value.
                                Call viewMAXDrawing.PictureSize(mModule, mDBConnection, CInt(dtr("PicSize")), objBitmap, objRectangle)

                                Dim objGraphic As Graphics
                                objGraphic = Graphics.FromImage(objBitmap)

                                ' Settings for the background pass; GetTemplatePic and
                                ' GetTemplateText set their own modes on the same Graphics.
                                objGraphic.InterpolationMode = InterpolationMode.HighQualityBicubic
                                objGraphic.SmoothingMode = SmoothingMode.HighQuality
                                objGraphic.TextRenderingHint = TextRenderingHint.AntiAliasGridFit

                                ' BackGroundType 0 paints a two-color fill, 1 stretches one stored
                                ' image over the canvas rectangle and 2 tiles a small image; any
                                ' other value leaves the canvas as PictureSize created it.
                                If CInt(dtr("BackGroundType")) = 0 Then

                                    'Color pattern
                                    Dim objColor1, objColor2 As Color

                                    ' Colors are stored as packed ARGB integers; NULL falls back
                                    ' to white, so a template with only color1 set shades from
                                    ' that color to white.
                                    If Not IsDBNull(dtr("color1")) Then
                                        objColor1 = System.Drawing.Color.FromArgb(CInt(dtr("color1")))
                                    Else
                                        objColor1 = Color.White
                                    End If

                                    If Not IsDBNull(dtr("color2")) Then
                                        objColor2 = System.Drawing.Color.FromArgb(CInt(dtr("color2")))
                                    Else
                                        objColor2 = Color.White
                                    End If

                                    ' The stored GradientType is passed on incremented by one.
                                    Call viewMAXDrawing.ChangeColor(objGraphic, objRectangle, objColor1, objColor2, CInt(dtr("GradientType")) + 1)

                                ElseIf CInt(dtr("BackGroundType")) = 1 Then

                                    'Full Image Pattern
                                    Dim arrImage() As Byte = CType(dtr("fullimage"), Byte())
                                    ' DrawImage with a destination rectangle scales the full image
                                    ' to the canvas whatever its aspect ratio.
                                    Dim objBitmap1 As New Bitmap(New MemoryStream(arrImage))

                                    objGraphic.DrawImage(objBitmap1, objRectangle)
                                    objBitmap1.Dispose()

                                ElseIf CInt(dtr("BackGroundType")) = 2 Then

                                    'Small Image Pattern
                                    Dim arrImage() As Byte = CType(dtr("smallimage"), Byte())
                                    Dim objMemoryStream As MemoryStream
                                    Dim objTextureBrush As TextureBrush

                                    objMemoryStream = New MemoryStream(arrImage)
                                    ' A TextureBrush repeats the decoded image from the origin
                                    ' across the filled rectangle.
                                    objTextureBrush = New System.Drawing.TextureBrush(Image.FromStream(objMemoryStream))

                                    objGraphic.FillRectangle(objTextureBrush, objRectangle)
                                    objMemoryStream.Close()

                                End If

                                ' Pictures go on after the background and before the text, so text
                                ' fields are drawn over them.
                                Call GetTemplatePic(mTemplateID, objGraphic)

                                ' Only with an icon present does HideText_1 take effect, and then
                                ' {$RoomDisplayText1} is replaced with empty text.
                                If bolIconAvailable = True Then

                                    If Not IsDBNull(dtr("HideText_1")) Then
                                        If CBool(dtr("HideText_1")) = True Then
                                            isRoomTemplate = True
                                        End If
                                    End If

                                End If

                                ' GetTemplateText returns the same Graphics it receives, so
                                ' objGraphic keeps drawing to objBitmap.
                                objGraphic = GetTemplateText(objGraphic, mTemplateID, isRoomTemplate)

                                'Copy layer for demo license
                                If mLicenseValid = False Then
                                    ' Applied after the text so the demo layer lies on top, and
                                    ' before rotation so it turns with the picture.
                                    objGraphic = viewMAXDrawing.WriteDemoText(mModule, mDBConnection, objGraphic, New Rectangle(0, 0, objBitmap.Width, objBitmap.Height))
                                End If

                                'Graphics Roatate
                                If mRotate = 0 Then
                                    objBitmap.RotateFlip(RotateFlipType.RotateNoneFlipNone)
                                ElseIf mRotate = 1 Then
                                    objBitmap.RotateFlip(RotateFlipType.Rotate90FlipNone)
                                ElseIf mRotate = 2 Then
                                    objBitmap.RotateFlip(RotateFlipType.Rotate180FlipNone)
                                ElseIf mRotate = 3 Then
                                    objBitmap.RotateFlip(RotateFlipType.Rotate270FlipNone)
                                End If

                                'Convert to Bitmap
                                If mProtocol = 3 Or mProtocol = 5 Then
                                    ' For protocols 3 and 5, objBitmap is replaced by the result
                                    ' of ConvertToBitmap, which also receives the terminal
                                    ' brightness.
                                    objBitmap = viewMAXDrawing.ConvertToBitmap(objBitmap, mBrightness)
                                End If

                                ' A NULL in either LED column makes the conversion throw, and the
                                ' Catch then returns Nothing instead of the drawn bitmap.
                                mStatusLEDColor = CLng(dtr("StatusLEDColor"))
                                mStatusLEDLevel = CInt(dtr("StatusLEDLevel"))

                                objGraphic.Dispose()

                            End If

                        End Using

                    End Using

                End Using

            Catch f As Exception

                ' Any database, decoding or drawing error ends the render with no image.
                Console.WriteLine(f.ToString)
                viewMAXLog.WriteToLog(mModule, mDBConnection, "ERROR > " & f.ToString)
                Return Nothing

            End Try

            ' Still Nothing when the template query returned no row.
            Return objBitmap

        End Function

        ''' <summary>
        ''' Same drawing sequence as GetTemplateByID, but the template is the one assigned to the
        ''' event item's room, and the ID read from that row drives the picture and text lookups.
        ''' Returns Nothing when the query finds no row or the build throws.
        ''' </summary>
        Private Shared Function GetTemplate() As Bitmap

            Dim objBitmap As Bitmap = Nothing
            Dim objRectangle As Rectangle
            Dim isRoomTemplate As Boolean = False
            Dim intTemplateID As Integer
            Dim strSQL As String

            Dim sql As SqlConnection
            Dim cmdDetail As SqlCommand

            Try

                sql = New SqlConnection(mDBConnection)

                Using sql

                    sql.Open()

                    strSQL = "select "
                    strSQL += "NVTemplate.ID, NVTemplate.name, PicSize, BackGroundType, "
                    strSQL += "color1, color2, GradientType, smallimage, fullimage, HideText_1, "
                    strSQL += "NVRoom.Name as RoomName, NVTerminal.Name as TerminalName, "
                    strSQL += "StatusLEDLEvel, StatusLEDColor "
                    ' Joining NVTerminal gives one row per terminal in the room, each carrying the
                    ' same template; only the first row is read.
                    strSQL += "from NVTemplate, NVRoom, NVTerminal "
                    strSQL += "where NVTemplate.ID = NVRoom.NVTemplateID "
                    strSQL += "and NVRoom.ID = NVTerminal.NVroomID "
                    ' The room comes from mEventItem, so this path needs the event item set in the
                    ' constructor or through EventItem.
                    strSQL += "and NVRoom.ID = " & mEventItem.RoomID

                    cmdDetail = New SqlCommand(strSQL, sql)

                    Using cmdDetail

                        Using dtr As SqlDataReader = cmdDetail.ExecuteReader()

                            If dtr.Read = True Then

                                Call viewMAXDrawing.PictureSize(mModule, mDBConnection, CInt(dtr("PicSize")), objBitmap, objRectangle)

                                Dim objGraphic As Graphics

                                objGraphic = Graphics.FromImage(objBitmap)
                                objGraphic.InterpolationMode = InterpolationMode.HighQualityBicubic
                                objGraphic.SmoothingMode = SmoothingMode.HighQuality
                                objGraphic.TextRenderingHint = TextRenderingHint.AntiAliasGridFit

                                ' Background choice as in GetTemplateByID: 0 two-color fill, 1
                                ' stretched image, 2 tiled image.
                                If CInt(dtr("BackGroundType")) = 0 Then

                                    'Color pattern
                                    Dim objColor1, objColor2 As Color

                                    ' NULL colors default to white, as in the other builder.
                                    If Not IsDBNull(dtr("color1")) Then
                                        objColor1 = System.Drawing.Color.FromArgb(CInt(dtr("color1")))
                                    Else
                                        objColor1 = Color.White
                                    End If

                                    If Not IsDBNull(dtr("color2")) Then
                                        objColor2 = System.Drawing.Color.FromArgb(CInt(dtr("color2")))
                                    Else
                                        objColor2 = Color.White
                                    End If

                                    Call viewMAXDrawing.ChangeColor(objGraphic, objRectangle, objColor1, objColor2, CInt(dtr("GradientType")) + 1)

                                ElseIf CInt(dtr("BackGroundType")) = 1 Then

                                    'Full Image Pattern
                                    Dim arrImage() As Byte = CType(dtr("fullimage"), Byte())
                                    ' The full image is stretched to the canvas rectangle.
                                    Dim objBitmap1 As New Bitmap(New MemoryStream(arrImage))

                                    objGraphic.DrawImage(objBitmap1, objRectangle)
                                    objBitmap1.Dispose()

                                ElseIf CInt(dtr("BackGroundType")) = 2 Then

                                    'Small Image Pattern
                                    Dim arrImage() As Byte = CType(dtr("smallimage"), Byte())
                                    Dim objMemoryStream As MemoryStream
                                    Dim objTextureBrush As TextureBrush

                                    objMemoryStream = New MemoryStream(arrImage)
                                    ' The small image is tiled over the canvas rectangle.
                                    objTextureBrush = New System.Drawing.TextureBrush(Image.FromStream(objMemoryStream))

                                    objGraphic.FillRectangle(objTextureBrush, objRectangle)
                                    objMemoryStream.Close()

                                End If

                                ' The template ID exists only in this row, since mTemplateID is
                                ' zero on this path; it must be read before the picture and text
                                ' passes.
                                intTemplateID = CInt(dtr("ID"))

                                Call GetTemplatePic(intTemplateID, objGraphic)

                                ' As in GetTemplateByID, HideText_1 counts only when LoadLogo
                                ' found an icon.
                                If bolIconAvailable = True Then

                                    If Not IsDBNull(dtr("HideText_1")) Then

                                        If CBool(dtr("HideText_1")) = True Then
                                            isRoomTemplate = True
                                        End If

                                    End If

                                End If

                                objGraphic = GetTemplateText(objGraphic, intTemplateID, isRoomTemplate)

                                'Copy layer for demo license
                                If mLicenseValid = False Then
                                    ' The demo layer is drawn above the text and before rotation.
                                    objGraphic = viewMAXDrawing.WriteDemoText(mModule, mDBConnection, objGraphic, New Rectangle(0, 0, objBitmap.Width, objBitmap.Height))
                                End If

                                'Graphics Rotate
                                If mRotate = 0 Then
                                    ' Quarter-turn rotation of the finished picture, with the same
                                    ' value mapping as GetTemplateByID.
                                    objBitmap.RotateFlip(RotateFlipType.RotateNoneFlipNone)
                                ElseIf mRotate = 1 Then
                                    objBitmap.RotateFlip(RotateFlipType.Rotate90FlipNone)
                                ElseIf mRotate = 2 Then
                                    objBitmap.RotateFlip(RotateFlipType.Rotate180FlipNone)
                                ElseIf mRotate = 3 Then
                                    objBitmap.RotateFlip(RotateFlipType.Rotate270FlipNone)
                                End If

                                'Convert to Bitmap
                                If mProtocol = 3 Or mProtocol = 5 Then
                                    ' Protocol 3 and 5 conversion replaces the bitmap object.
                                    objBitmap = viewMAXDrawing.ConvertToBitmap(objBitmap, mBrightness)
                                End If

                                ' The template's LED values override the constructor's before
                                ' AddImageToDB stores them.
                                mStatusLEDColor = CLng(dtr("StatusLEDColor"))
                                mStatusLEDLevel = CInt(dtr("StatusLEDLevel"))

                                objGraphic.Dispose()

                            End If
                        End Using

                    End Using

                End Using

            Catch f As Exception

                Console.WriteLine(f.ToString)
                viewMAXLog.WriteToLog(mModule, mDBConnection, "ERROR > " & f.ToString)
                ' Errors are logged and yield no image.
                Return Nothing

            End Try

            Return objBitmap

        End Function

        ''' <summary>
        ''' Loads the five info texts of the earliest-starting schedule entry that is published,
        ''' allows info text, belongs to this terminal and covers mStartDate. ReDim first empties
        ''' every slot, so a render with no active schedule or a failed query shows empty
        ''' {$InfoTextN} tokens rather than older text.
        ''' </summary>
        Private Shared Sub GetInfoText()

            ReDim strInfoText(5)

            Try

                Dim strSQL As String

                Dim sql As SqlConnection = New SqlConnection(mDBConnection)

                Using sql

                    sql.Open()

                    strSQL = "select "
                    strSQL += "InfoText1, InfoText2, InfoText3, InfoText4, InfoText5, Published "
                    strSQL += "from NVInfoText, NVInfoTextSchedule, NVTerminal "
                    strSQL += "where NVInfoTextSchedule.NVTerminalID = NVTerminal.ID "
                    strSQL += "and NVInfoTextSchedule.NVInfoTextID = NVInfoText.ID "
                    strSQL += "and NVInfoTextSchedule.NVTerminalID = " & CStr(mTerminalID) & " "
                    ' Both bounds compare text: CONVERT style 120 yields "yyyy-mm-dd hh:mi:ss",
                    ' the same layout as the formatted mStartDate, so string order equals time
                    ' order. An entry from 09:00:00 to 12:00:00 on one day matches a start at
                    ' 10:30:00 but not one at exactly 12:00:00, because the end bound is
                    ' exclusive.
                    strSQL += "and (CONVERT(varchar,Datetime_From,120) <= '" & Format(mStartDate, "yyyy-MM-dd HH:mm:ss") & "') "
                    strSQL += "and (CONVERT(varchar,Datetime_To,120) > '" & Format(mStartDate, "yyyy-MM-dd HH:mm:ss") & "') "
                    strSQL += "and Published = 1 "
                    strSQL += "and AllowInfoText = 1 "
                    ' Ordering by start time means overlapping schedules resolve to the one that
                    ' started first.
                    strSQL += "order by DateTime_From "

                    Using cmdDetail As New SqlCommand(strSQL, sql)

                        Using dtr As SqlDataReader = cmdDetail.ExecuteReader()


                            'Write Data
                            If dtr.Read Then

                                ' ToString turns NULL columns into empty strings.
                                strInfoText(1) = dtr("InfoText1").ToString
                                strInfoText(2) = dtr("InfoText2").ToString
                                strInfoText(3) = dtr("InfoText3").ToString
                                strInfoText(4) = dtr("InfoText4").ToString
                                strInfoText(5) = dtr("InfoText5").ToString

                            End If

                        End Using

                    End Using

                End Using

            Catch f As Exception

                Console.WriteLine(f.ToString)
                viewMAXLog.WriteToLog(mModule, mDBConnection, "ERROR > " & f.ToString)

            End Try

        End Sub

        ''' <summary>
        ''' Draws every NVTempText field of the template in ID order onto objGraphic and returns the
        ''' same object. A DefValue beginning with "#" is expanded: each recognised token first
        ''' paints the field rectangle with the back color, then is replaced. Other values are drawn
        ''' verbatim without a background. Tokens may also queue movie jobs or draw images, a
        ''' timeline or a QR code directly. An exception stops at the field that raised it, keeping
        ''' the fields already drawn.
        ''' </summary>
        Private Shared Function GetTemplateText(ByVal objGraphic As Graphics, ByVal intTemplateID As Integer, ByVal bolHideText1 As Boolean) As Graphics

            Dim template As String = ""
            Dim strMovieLocation As String = ""
            ' strHeadline lives outside the loop, so a next event found by {$Next1EventOfDay} in
            ' one field still controls {$Next2EventHeadline(...)} in later fields.
            Dim strHeadline As String = ""

            Dim strSQL As String

            Try

                Dim sql As SqlConnection = New SqlConnection(mDBConnection)

                Using sql

                    sql.Open()

                    strSQL = "select "
                    strSQL += "ID, name, DefValue, "
                    strSQL += "Xval, YVal, bcolor, fcolor, Width, Height,  "
                    strSQL += "fontsize, fontname, fontstyle, TextAlign "
                    strSQL += "from NVTempText "
                    strSQL += "where NVTemplateID = " & CStr(intTemplateID)
                    strSQL += "order by ID "

                    Using cmdDetail As New SqlCommand(strSQL, sql)

                        Using dtr As SqlDataReader = cmdDetail.ExecuteReader()

                            While dtr.Read

                                Dim strTerminalID As String = mTerminalID.ToString

                                Dim objForeColor, objBackColor As Color
                                Dim objBrush1, objBrush2 As SolidBrush
                                Dim objStringFormat As StringFormat
                                Dim font_style_ As FontStyle

                                'DefValue
                                'Backcolor
                                'Forcolor
                                'fonts
                                Dim font_name_ As String
                                Dim font_size_ As Integer
                                Dim nHeight, nWidth, nXval, nYval As Integer

                                ' fcolor is the text color and bcolor the token background, both
                                ' packed ARGB integers.
                                objForeColor = Color.FromArgb(CInt(dtr("fcolor")))
                                objBackColor = Color.FromArgb(CInt(dtr("bcolor")))

                                objBrush1 = New SolidBrush(objForeColor)
                                objBrush2 = New SolidBrush(objBackColor)

                                font_name_ = dtr("fontname").ToString
                                font_size_ = CInt(dtr("fontsize"))
                                ' The style is stored by name; Enum.Parse accepts a comma list
                                ' such as "Bold, Italic", which combines both flags. An unknown
                                ' name throws and ends the loop through the Catch.
                                font_style_ = CType([Enum].Parse(GetType(FontStyle), CStr(dtr("fontstyle"))), FontStyle)

                                ' This font may be replaced by smaller ones when the field holds
                                ' the daily event list.
                                Dim objFont As New System.Drawing.Font(font_name_, font_size_, font_style_)

                                objGraphic.InterpolationMode = InterpolationMode.HighQualityBicubic

                                ' Protocols 3 and 5 get hard-edged single-bit glyphs, matching the
                                ' ConvertToBitmap pass those protocols receive after drawing.
                                If mProtocol = 3 Or mProtocol = 5 Then
                                    objGraphic.SmoothingMode = SmoothingMode.None
                                    objGraphic.TextRenderingHint = TextRenderingHint.SingleBitPerPixelGridFit
                                Else
                                    objGraphic.SmoothingMode = SmoothingMode.HighQuality
                                    objGraphic.TextRenderingHint = TextRenderingHint.AntiAliasGridFit
                                End If

                                ' Option Strict is off, so these column values convert implicitly;
                                ' a NULL throws.
                                nHeight = dtr("Height")
                                nWidth = dtr("Width")
                                nXval = dtr("xval")
                                nYval = dtr("yval")

                                ' The field box in unrotated canvas pixels; the image tokens below
                                ' may shrink it before the text is drawn.
                                Dim objRectangle As New RectangleF(nXval, nYval, nWidth, nHeight)

                                objStringFormat = New StringFormat

                                ' TextAlign uses the System.Drawing.ContentAlignment numbers: 1, 2
                                ' and 4 are the top row, 16, 32 and 64 the middle, 256, 512 and
                                ' 1024 the bottom, each left, center and right. This Select picks
                                ' the column and the next picks the row, so 512 gives Center
                                ' horizontally and Far vertically. Unknown values keep Near in
                                ' both directions.
                                Select Case CInt(dtr("TextAlign"))

                                    Case 1, 16, 256
                                        objStringFormat.Alignment = StringAlignment.Near

                                    Case 2, 32, 512
                                        objStringFormat.Alignment = StringAlignment.Center

                                    Case 4, 64, 1024
                                        objStringFormat.Alignment = StringAlignment.Far

                                End Select

                                Select Case CInt(dtr("TextAlign"))

                                    Case 1, 2, 4
                                        objStringFormat.LineAlignment = StringAlignment.Near

                                    Case 16, 32, 64
                                        objStringFormat.LineAlignment = StringAlignment.Center

                                    Case 256, 512, 1024
                                        objStringFormat.LineAlignment = StringAlignment.Far

                                End Select

                                ' FitBlackBox lets glyph overhangs extend past the layout
                                ' rectangle instead of being clipped.
                                objStringFormat.FormatFlags = StringFormatFlags.FitBlackBox


                                template = dtr("DefValue").ToString

                                ' Without the "#" prefix the DefValue is drawn as literal text.
                                If template.StartsWith("#") = True Then

                                    ' TrimStart removes every leading "#", so "##Room" becomes
                                    ' "Room".
                                    template = template.TrimStart("#"c)

                                    ' Each token below follows one pattern: test for it, fill the
                                    ' field box with the back brush to cover what lies beneath,
                                    ' then replace every occurrence. A field holding several
                                    ' tokens fills the same box once per token kind.
                                    If InStr(template, "{RoomName}") > 0 Then

                                        objGraphic.FillRectangle(objBrush2, objRectangle)
                                        template = template.Replace("{RoomName}", mEventItem.RoomName)

                                    End If

                                    If InStr(template, "{RoomText}") > 0 Then

                                        objGraphic.FillRectangle(objBrush2, objRectangle)
                                        template = template.Replace("{RoomText}", mEventItem.RoomText)

                                    End If

                                    If InStr(template, "{RoomSymbol}") > 0 Then

                                        objGraphic.FillRectangle(objBrush2, objRectangle)
                                        template = template.Replace("{RoomSymbol}", mEventItem.RoomSymbol)

                                    End If

                                    If InStr(template, "{DateFrom}") > 0 Then

                                        objGraphic.FillRectangle(objBrush2, objRectangle)
                                        ' Short and long date forms follow the current culture,
                                        ' while times use the fixed 24-hour "HH:mm" pattern, so
                                        ' 14:05 stays "14:05".
                                        template = template.Replace("{DateFrom}", mEventItem.DateTimeFrom.ToShortDateString)

                                    End If

                                    If InStr(template, "{TimeFrom}") > 0 Then

                                        objGraphic.FillRectangle(objBrush2, objRectangle)
                                        template = template.Replace("{TimeFrom}", mEventItem.DateTimeFrom.ToString("HH:mm"))

                                    End If


                                    If InStr(template, "{DateTo}") > 0 Then

                                        objGraphic.FillRectangle(objBrush2, objRectangle)
                                        template = template.Replace("{DateTo}", mEventItem.DateTimeTo.ToShortDateString)

                                    End If

                                    If InStr(template, "{TimeTo}") > 0 Then

                                        objGraphic.FillRectangle(objBrush2, objRectangle)
                                        template = template.Replace("{TimeTo}", mEventItem.DateTimeTo.ToString("HH:mm"))

                                    End If

                                    ' When bolHideText1 is True the token becomes empty text,
                                    ' though the background is still painted.
                                    If InStr(template, "{$RoomDisplayText1}") > 0 Then

                                        objGraphic.FillRectangle(objBrush2, objRectangle)

                                        If bolHideText1 = False Then
                                            template = template.Replace("{$RoomDisplayText1}", mEventItem.DisplayText1)
                                        Else
                                            template = template.Replace("{$RoomDisplayText1}", "")
                                        End If

                                    End If

                                    If InStr(template, "{$RoomDisplayText2}") > 0 Then

                                        objGraphic.FillRectangle(objBrush2, objRectangle)
                                        template = template.Replace("{$RoomDisplayText2}", mEventItem.DisplayText2)

                                    End If

                                    If InStr(template, "{$RoomDisplayText3}") > 0 Then

                                        objGraphic.FillRectangle(objBrush2, objRectangle)
                                        template = template.Replace("{$RoomDisplayText3}", mEventItem.DisplayText3)

                                    End If

                                    If InStr(template, "{$Today}") > 0 Then

                                        objGraphic.FillRectangle(objBrush2, objRectangle)
                                        ' {$Today} uses the render time mStartDate, whereas
                                        ' {$TimeStamp} below uses the machine clock at drawing
                                        ' time.
                                        template = template.Replace("{$Today}", mStartDate.ToShortDateString)

                                    End If

                                    ' "{$Today}" is not a substring of "{$Today(long)}", so the
                                    ' two checks never consume each other's tokens.
                                    If InStr(template, "{$Today(long)}") > 0 Then

                                        objGraphic.FillRectangle(objBrush2, objRectangle)
                                        template = template.Replace("{$Today(long)}", mStartDate.ToLongDateString)

                                    End If

                                    If InStr(template, "{$TimeStamp}") > 0 Then

                                        objGraphic.FillRectangle(objBrush2, objRectangle)
                                        template = template.Replace("{$TimeStamp}", Now.ToString)

                                    End If

                                    If InStr(template, "{$InfoText1}") > 0 Then

                                        objGraphic.FillRectangle(objBrush2, objRectangle)
                                        ' Filled from strInfoText; empty when GetInfoText found no
                                        ' active schedule.
                                        template = template.Replace("{$InfoText1}", strInfoText(1))

                                    End If

                                    If InStr(template, "{$InfoText2}") > 0 Then

                                        objGraphic.FillRectangle(objBrush2, objRectangle)
                                        template = template.Replace("{$InfoText2}", strInfoText(2))

                                    End If

                                    If InStr(template, "{$InfoText3}") > 0 Then

                                        objGraphic.FillRectangle(objBrush2, objRectangle)
                                        template = template.Replace("{$InfoText3}", strInfoText(3))

                                    End If

                                    If InStr(template, "{$InfoText4}") > 0 Then

                                        objGraphic.FillRectangle(objBrush2, objRectangle)
                                        template = template.Replace("{$InfoText4}", strInfoText(4))

                                    End If

                                    If InStr(template, "{$InfoText5}") > 0 Then

                                        objGraphic.FillRectangle(objBrush2, objRectangle)
                                        template = template.Replace("{$InfoText5}", strInfoText(5))

                                    End If

                                    If InStr(template, "{StaticField1}") > 0 Then

                                        objGraphic.FillRectangle(objBrush2, objRectangle)
                                        ' Static fields, page tokens, sequence and error tokens
                                        ' all render as empty text, leaving just the painted
                                        ' background.
                                        template = template.Replace("{StaticField1}", "")

                                    End If

                                    If InStr(template, "{StaticField2}") > 0 Then

                                        objGraphic.FillRectangle(objBrush2, objRectangle)
                                        template = template.Replace("{StaticField2}", "")

                                    End If

                                    If InStr(template, "{StaticField3}") > 0 Then

                                        objGraphic.FillRectangle(objBrush2, objRectangle)
                                        template = template.Replace("{StaticField3}", "")

                                    End If

                                    If InStr(template, "{StaticField4}") > 0 Then

                                        objGraphic.FillRectangle(objBrush2, objRectangle)
                                        template = template.Replace("{StaticField4}", "")

                                    End If

                                    If InStr(template, "{StaticField5}") > 0 Then

                                        objGraphic.FillRectangle(objBrush2, objRectangle)
                                        template = template.Replace("{StaticField5}", "")

                                    End If


                                    If InStr(template, "{$PageNumber}") > 0 Then

                                        objGraphic.FillRectangle(objBrush2, objRectangle)
                                        template = template.Replace("{$PageNumber}", "")

                                    End If

                                    If InStr(template, "{$LastPage}") > 0 Then

                                        objGraphic.FillRectangle(objBrush2, objRectangle)
                                        template = template.Replace("{$LastPage}", "")

                                    End If

                                    If InStr(template, "{$Sequence}") > 0 Then

                                        objGraphic.FillRectangle(objBrush2, objRectangle)
                                        template = template.Replace("{$Sequence}", "")

                                    End If

                                    If InStr(template, "{$Movie}") > 0 Then

                                        ' Unlike the others, {$Movie} is removed without painting
                                        ' the background, so what lies beneath stays visible.
                                        template = template.Replace("{$Movie}", "")

                                    End If

                                    If InStr(template, "{$Error}") > 0 Then

                                        objGraphic.FillRectangle(objBrush2, objRectangle)
                                        template = template.Replace("{$Error}", "")

                                    End If

                                    'Second Event

                                    If InStr(template, "{>DateFrom}") > 0 Then

                                        ' All four next-event time tokens test NextDateTimeTo;
                                        ' comparing a Date with Nothing compares it with the
                                        ' default date value. When no next event is set, the
                                        ' entire field text is cleared, not just the token, and
                                        ' every later check in this field finds nothing.
                                        objGraphic.FillRectangle(objBrush2, objRectangle)

                                        If mEventItem.NextDateTimeTo <> Nothing Then
                                            template = template.Replace("{>DateFrom}", mEventItem.NextDateTimeFrom.ToShortDateString)
                                        Else
                                            template = ""
                                        End If

                                    End If

                                    If InStr(template, "{>TimeFrom}") > 0 Then

                                        objGraphic.FillRectangle(objBrush2, objRectangle)

                                        If mEventItem.NextDateTimeTo <> Nothing Then
                                            template = template.Replace("{>TimeFrom}", mEventItem.NextDateTimeFrom.ToString("HH:mm"))
                                        Else
                                            template = ""
                                        End If

                                    End If

                                    If InStr(template, "{>DateTo}") > 0 Then

                                        objGraphic.FillRectangle(objBrush2, objRectangle)

                                        If mEventItem.NextDateTimeTo <> Nothing Then
                                            template = template.Replace("{>DateTo}", mEventItem.NextDateTimeTo.ToShortDateString)
                                        Else
                                            template = ""
                                        End If

                                    End If

                                    If InStr(template, "{>TimeTo}") > 0 Then

                                        objGraphic.FillRectangle(objBrush2, objRectangle)

                                        If mEventItem.NextDateTimeTo <> Nothing Then
                                            template = template.Replace("{>TimeTo}", mEventItem.NextDateTimeTo.ToString("HH:mm"))
                                        Else
                                            template = ""
                                        End If

                                    End If

                                    If InStr(template, "{>$RoomDisplayText1}") > 0 Then

                                        objGraphic.FillRectangle(objBrush2, objRectangle)
                                        ' These texts are not guarded by NextDateTimeTo, so they
                                        ' show the event item's next display texts as they stand.
                                        template = template.Replace("{>$RoomDisplayText1}", mEventItem.NextDisplayText1)

                                    End If

                                    If InStr(template, "{>$RoomDisplayText2}") > 0 Then

                                        objGraphic.FillRectangle(objBrush2, objRectangle)
                                        template = template.Replace("{>$RoomDisplayText2}", mEventItem.NextDisplayText2)

                                    End If

                                    If InStr(template, "{>$RoomDisplayText3}") > 0 Then

                                        objGraphic.FillRectangle(objBrush2, objRectangle)
                                        template = template.Replace("{>$RoomDisplayText3}", mEventItem.NextDisplayText3)

                                    End If

                                    If InStr(template, "{$StatusLED(#") > 0 Then

                                        ' Takes the text between "{$StatusLED(#" (13 characters)
                                        ' and the first ")" after it. With "{$StatusLED(#ABC)}" at
                                        ' position 1 the value starts at 14, ")" is at 17 and the
                                        ' length is 17 - 1 - 13 = 3, giving "ABC"; the whole token
                                        ' is then removed from the field.
                                        strStatusLED = Mid(template, InStr(template, "{$StatusLED(#") + 13, InStr(InStr(template, "{$StatusLED(#"), template, ")", CompareMethod.Binary) - InStr(template, "{$StatusLED(#") - 13)
                                        template = template.Replace("{$StatusLED(#" & strStatusLED & ")}", "")

                                    End If

                                    If InStr(template, "{$Movie(") > 0 Then

                                        ' Same extraction with the 8-character "{$Movie(" prefix:
                                        ' "{$Movie(clip)}" at position 1 has ")" at 13, so the
                                        ' length is 13 - 1 - 8 = 4 and the location is "clip". The
                                        ' location may contain no ")" of its own, since the first
                                        ' one ends it.
                                        strMovieLocation = Mid(template, InStr(template, "{$Movie(") + 8, InStr(InStr(template, "{$Movie("), template, ")", CompareMethod.Binary) - InStr(template, "{$Movie(") - 8)

                                        ' "STOP" queues a movie job with an empty location and
                                        ' zero geometry; any other location queues one sized and
                                        ' placed on this field's box.
                                        If strMovieLocation = "STOP" Then

                                            Call AddMovieToDB(mTerminalID, "", 0, 0, 0, 0)

                                        Else

                                            ' Arguments follow AddMovieToDB's order of height,
                                            ' width, left and top.
                                            Call AddMovieToDB(mTerminalID, strMovieLocation, nHeight, nWidth, nXval, nYval)

                                        End If

                                        template = template.Replace("{$Movie(" & strMovieLocation & ")}", "")

                                    End If

                                    ' Scales the event's logo to fit the field box while keeping
                                    ' its aspect ratio, centred along the axis with spare room.
                                    ' For a 400x100 image in a 200x200 box the width ratio 2
                                    ' exceeds the height ratio 0.5, so the height becomes 100 / 2
                                    ' = 50 and Y moves down (200 - 50) / 2 = 75. Smaller images
                                    ' are enlarged the same way. The box stays shrunk for the
                                    ' DrawString at the end of this field.
                                    If InStr(template, "{Logo}") > 0 Then

                                        If Not mEventItem.Logo Is Nothing Then

                                            objGraphic.FillRectangle(objBrush2, objRectangle)

                                            Dim objBitmap1 As New Bitmap(New MemoryStream(mEventItem.Logo))

                                            Dim dblImageHeight As Double
                                            Dim dblImageWidth As Double

                                            dblImageWidth = objBitmap1.Width / objRectangle.Width
                                            dblImageHeight = objBitmap1.Height / objRectangle.Height

                                            If dblImageWidth > dblImageHeight Then

                                                objRectangle.Y = objRectangle.Y + ((objRectangle.Height - CInt(objBitmap1.Height / dblImageWidth)) / 2)
                                                objRectangle.Height = CInt(objBitmap1.Height / dblImageWidth)

                                            Else

                                                objRectangle.X = objRectangle.X + ((objRectangle.Width - CInt(objBitmap1.Width / dblImageHeight)) / 2)
                                                objRectangle.Width = CInt(objBitmap1.Width / dblImageHeight)

                                            End If

                                            objGraphic.DrawImage(objBitmap1, objRectangle)
                                            objBitmap1.Dispose()

                                        End If

                                        template = template.Replace("{Logo}", "")

                                    End If

                                    If InStr(template, "{StaticImage}") > 0 Then

                                        ' Same aspect-preserving fit as {Logo}, using the room's
                                        ' static image from LoadStaticImage; with none loaded only
                                        ' the token is removed.
                                        If Not bytStaticImage Is Nothing Then

                                            objGraphic.FillRectangle(objBrush2, objRectangle)

                                            Dim objBitmap1 As New Bitmap(New MemoryStream(bytStaticImage))

                                            Dim dblImageHeight As Double
                                            Dim dblImageWidth As Double

                                            dblImageWidth = objBitmap1.Width / objRectangle.Width
                                            dblImageHeight = objBitmap1.Height / objRectangle.Height

                                            If dblImageWidth > dblImageHeight Then

                                                objRectangle.Y = objRectangle.Y + ((objRectangle.Height - CInt(objBitmap1.Height / dblImageWidth)) / 2)
                                                objRectangle.Height = CInt(objBitmap1.Height / dblImageWidth)

                                            Else

                                                objRectangle.X = objRectangle.X + ((objRectangle.Width - CInt(objBitmap1.Width / dblImageHeight)) / 2)
                                                objRectangle.Width = CInt(objBitmap1.Width / dblImageHeight)

                                            End If

                                            objGraphic.DrawImage(objBitmap1, objRectangle)
                                            objBitmap1.Dispose()

                                        End If

                                        template = template.Replace("{StaticImage}", "")

                                    End If

                                    'Second Event

                                    If InStr(template, "{$Next1EventOfDay}") > 0 Then

                                        objGraphic.FillRectangle(objBrush2, objRectangle)

                                        ' Inserts the first event later today as one tabbed line,
                                        ' or empty text when none is found.
                                        strHeadline = GetNextEventOfDay()
                                        template = template.Replace("{$Next1EventOfDay}", strHeadline)

                                    End If

                                    ' A non-empty headline keeps the text inside
                                    ' {$Next2EventHeadline(...)}; otherwise the whole token
                                    ' disappears. The prefix is 21 characters, so
                                    ' "{$Next2EventHeadline(Next)}" at position 1 has ")" at 26
                                    ' and yields 26 - 1 - 21 = 4 characters, "Next".
                                    If strHeadline <> "" Then

                                        If InStr(template, "{$Next2EventHeadline(") > 0 Then

                                            objGraphic.FillRectangle(objBrush2, objRectangle)

                                            Dim strText As String = Mid(template, InStr(template, "{$Next2EventHeadline(") + 21, InStr(InStr(template, "{$Next2EventHeadline("), template, ")", CompareMethod.Binary) - InStr(template, "{$Next2EventHeadline(") - 21)
                                            template = template.Replace("{$Next2EventHeadline(" & strText & ")}", strText)

                                        End If

                                    Else

                                        If InStr(template, "{$Next2EventHeadline(") > 0 Then

                                            objGraphic.FillRectangle(objBrush2, objRectangle)

                                            Dim strText As String = Mid(template, InStr(template, "{$Next2EventHeadline(") + 21, InStr(InStr(template, "{$Next2EventHeadline("), template, ")", CompareMethod.Binary) - InStr(template, "{$Next2EventHeadline(") - 21)
                                            template = template.Replace("{$Next2EventHeadline(" & strText & ")}", "")

                                        End If

                                    End If

                                    If InStr(template, "{$ListOfDailyEvents}") > 0 Then

                                        objGraphic.FillRectangle(objBrush2, objRectangle)
                                        ' GetDailyEventList also sets intDailyEvents to the number
                                        ' of lines it produced.
                                        template = template.Replace("{$ListOfDailyEvents}", GetDailyEventList())

                                        'Reformat font
                                        Do Until objFont.GetHeight * intDailyEvents <= objRectangle.Height
                                            ' Shrinks the font one point at a time until all list
                                            ' lines fit the box: with a 200-pixel box, 8 events
                                            ' and a 30-pixel line height, 240 exceeds 200, so the
                                            ' size drops until the line height is at most 25. With
                                            ' no events the loop does not run.
                                            font_size_ = font_size_ - 1
                                            ' Each discarded font is released before its smaller
                                            ' replacement is created.
                                            objFont.Dispose()
                                            objFont = New System.Drawing.Font(font_name_, font_size_, font_style_)
                                        Loop

                                        ' Bottom alignment anchors the list's last line at the
                                        ' lower edge of the box.
                                        objStringFormat.LineAlignment = StringAlignment.Far

                                    End If

                                    If InStr(template, "{$Timeline}") > 0 Then

                                        template = template.Replace("{$Timeline}", "")

                                        ' The timeline draws itself inside the field box with the
                                        ' default hours; the token is removed without painting the
                                        ' background first.
                                        Call CreateDailyTimeLine(objGraphic, nXval, nYval, nWidth, nHeight, objForeColor, objBackColor, objBrush1, objBrush2, _
                                                                 font_name_, font_style_, mDefaultStartTime, mDefaultEndTime)

                                    End If

                                    If InStr(template, "{$QRCode}") > 0 Then

                                        objGraphic.FillRectangle(objBrush2, objRectangle)
                                        template = template.Replace("{$QRCode}", "")

                                        ' The QR code for the plain token is built from the
                                        ' event's room ID and drawn in the field box by
                                        ' SharedFunctions.CreateQRCode.
                                        viewMAXScreen.SharedFunctions.CreateQRCode(objGraphic, mEventItem.RoomID, "", StringAlignment.Center, nXval, nYval, nWidth, nHeight, objForeColor, objBackColor)

                                    End If

                                    If InStr(template, "{$QRCode(") > 0 Then

                                        ' The bracketed form needs a closing ")" after its
                                        ' 9-character prefix; without one the whole field text
                                        ' becomes the syntax message. With the bracket present,
                                        ' the token and its text are removed and only the
                                        ' background is painted.
                                        If InStr(InStr(template, "{$QRCode("), template, ")", CompareMethod.Binary) > 0 Then

                                            objGraphic.FillRectangle(objBrush2, objRectangle)

                                            Dim strText As String = Mid(template, InStr(template, "{$QRCode(") + 9, InStr(InStr(template, "{$QRCode("), template, ")", CompareMethod.Binary) - InStr(template, "{$QRCode(") - 9)
                                            template = template.Replace("{$QRCode(" & strText & ")}", "")


                                        Else
                                            template = "Wrong QRCode syntax"

                                        End If

                                    End If

                                    If InStr(template, "{$QRCode[") > 0 Then

                                        ' The square-bracket form follows the same rules, with "]"
                                        ' as terminator.
                                        If InStr(InStr(template, "{$QRCode["), template, "]", CompareMethod.Binary) > 0 Then

                                            objGraphic.FillRectangle(objBrush2, objRectangle)

                                            Dim strText As String = Mid(template, InStr(template, "{$QRCode[") + 9, InStr(InStr(template, "{$QRCode["), template, "]", CompareMethod.Binary) - InStr(template, "{$QRCode[") - 9)
                                            template = template.Replace("{$QRCode[" & strText & "]}", "")

                                        Else
                                            template = "Wrong QRCode syntax"

                                        End If

                                    End If

                                    ' "<br>" is honoured only in expanded "#" fields, becoming a
                                    ' line break for DrawString.
                                    template = template.Replace("<br>", vbLf)

                                End If

                                ' Every field, literal or expanded, is drawn here inside
                                ' objRectangle with the alignment chosen above.
                                objGraphic.DrawString(template, objFont, objBrush1, objRectangle, objStringFormat)

                                ' Brushes, font and format are created per field and released per
                                ' field.
                                objBrush1.Dispose()
                                objBrush2.Dispose()
                                objFont.Dispose()
                                objStringFormat.Dispose()

                            End While

                        End Using

                    End Using

                End Using

            Catch f As Exception

                Console.WriteLine(f.ToString)
                viewMAXLog.WriteToLog(mModule, mDBConnection, "ERROR > " & f.ToString)

            End Try

            ' Returns the caller's Graphics, also after an error, holding whatever was drawn so
            ' far.
            Return objGraphic

        End Function

        ''' <summary>
        ''' Draws each NVTempPic image of the template into its box. AutoSize NULL or 1 stretches
        ''' the image to the box; 0 shrinks it to fit without enlarging and anchors it top-left; any
        ''' other value shrinks the same way and centres it. The query has no ORDER BY, so where
        ''' pictures overlap their stacking order is up to the database.
        ''' </summary>
        Private Shared Sub GetTemplatePic(ByVal intTemplateID As Integer, ByVal objGraphic As Graphics)

            Dim strSQL As String

            Try

                Dim sql As SqlConnection = New SqlConnection(mDBConnection)

                Using sql

                    sql.Open()

                    strSQL = "select "
                    strSQL += "name, xval, yval, Width, Height, AutoSize, image "
                    strSQL += "from NVTempPic "
                    strSQL += "where NVTemplateID = " & CStr(intTemplateID)

                    Using cmdDetail As New SqlCommand(strSQL, sql)

                        Using dtr As SqlDataReader = cmdDetail.ExecuteReader()

                            While dtr.Read

                                Dim arrImage() As Byte = CType(dtr("image"), Byte())
                                Dim objBitmap As New Bitmap(New MemoryStream(arrImage))

                                Dim nHeight, nWidth, nXval, nYval As Integer

                                nXval = dtr("Xval")
                                nYval = dtr("yval")
                                nWidth = dtr("Width")
                                nHeight = dtr("Height")

                                objGraphic.InterpolationMode = InterpolationMode.HighQualityBicubic
                                objGraphic.SmoothingMode = SmoothingMode.HighQuality
                                objGraphic.TextRenderingHint = TextRenderingHint.AntiAliasGridFit

                                ' NULL is tested first because CInt cannot convert a NULL value.
                                If IsDBNull(dtr("AutoSize")) Then

                                    objGraphic.DrawImage(objBitmap, nXval, nYval, nWidth, nHeight)

                                ElseIf CInt(dtr("AutoSize")) = 1 Then

                                    objGraphic.DrawImage(objBitmap, nXval, nYval, nWidth, nHeight)

                                ElseIf CInt(dtr("AutoSize")) = 0 Then

                                    With objBitmap

                                        Dim intTempHeight, intTempWidth As Integer

                                        ' Fitting limits height first, then width. A 300x150 image
                                        ' in a 100x100 box: height 150 > 100 gives 100 high and
                                        ' CInt(100 / 150 * 300) = 200 wide; 200 > 100 then gives
                                        ' CInt(100 / 200 * 100) = 50 high and 100 wide. Images
                                        ' already inside the box keep their size.
                                        If .Height > nHeight Then

                                            intTempHeight = nHeight
                                            intTempWidth = CInt((nHeight / .Height) * .Width)

                                        Else

                                            intTempHeight = .Height
                                            intTempWidth = .Width

                                        End If

                                        If intTempWidth > nWidth Then
                                            intTempHeight = CInt(nWidth / intTempWidth * intTempHeight)
                                            intTempWidth = nWidth
                                        End If

                                        objGraphic.DrawImage(objBitmap, nXval, nYval, intTempWidth, intTempHeight)

                                    End With

                                Else

                                    With objBitmap

                                        Dim intTempHeight, intTempWidth As Integer

                                        If .Height > nHeight Then

                                            intTempHeight = nHeight
                                            intTempWidth = CInt((nHeight / .Height) * .Width)

                                        Else

                                            intTempHeight = .Height
                                            intTempWidth = .Width

                                        End If

                                        If intTempWidth > nWidth Then
                                            intTempHeight = CInt(nWidth / intTempWidth * intTempHeight)
                                            intTempWidth = nWidth
                                        End If

                                        Dim rctImage As Rectangle
                                        ' Centring adds half the spare space with integer
                                        ' division; the 100x50 image above lands 25 pixels below
                                        ' the box top.
                                        rctImage = New Rectangle(nXval + (nWidth - intTempWidth) \ 2, nYval + (nHeight - intTempHeight) \ 2, intTempWidth, intTempHeight)

                                        objGraphic.DrawImage(objBitmap, rctImage)

                                    End With

                                End If

                                objBitmap.Dispose()

                            End While

                        End Using

                    End Using

                End Using

            Catch f As Exception

                Console.WriteLine(f.ToString)
                viewMAXLog.WriteToLog(mModule, mDBConnection, "ERROR > " & f.ToString)

            End Try

        End Sub

        ''' <summary>
        ''' Sets the icon flag from the NVInfoBoard row of the current event. Only a found row
        ''' changes the flag; no row or an error keeps the previous render's value.
        ''' </summary>
        Private Shared Sub LoadLogo(ByVal intInfoID As Integer)

            Dim strSQL As String

            Try

                Dim sql As SqlConnection = New SqlConnection(mDBConnection)

                Using sql

                    sql.Open()

                    'Load Customer Details
                    strSQL = "select "
                    strSQL += "Icon "
                    strSQL += "from NVInfoBoard "
                    strSQL += "where ID = " & CStr(intInfoID) & " "

                    Using cmdDetail As New SqlCommand(strSQL, sql)

                        Using dtr As SqlDataReader = cmdDetail.ExecuteReader()

                            'Write Data
                            If dtr.Read Then

                                If Not IsDBNull(dtr("Icon")) Then
                                    bytIcon = CType(dtr("Icon"), Byte())
                                    bolIconAvailable = True
                                Else
                                    bolIconAvailable = False
                                End If


                            End If

                        End Using

                    End Using

                End Using

            Catch f As Exception

                Console.WriteLine(f.ToString)
                viewMAXLog.WriteToLog(mModule, mDBConnection, "ERROR > " & f.ToString)

            End Try

        End Sub

        ''' <summary>
        ''' Linear search of the installed GDI+ encoders by MIME type; returns Nothing when none
        ''' matches or enumeration fails.
        ''' </summary>
        Private Shared Function GetEncoderInfo(ByVal mineType As String) As ImageCodecInfo

            Try
                Dim encoders As ImageCodecInfo()
                encoders = ImageCodecInfo.GetImageEncoders()
                For Each objec As ImageCodecInfo In encoders
                    If objec.MimeType = mineType Then
                        Return objec
                    End If
                Next

            Catch f As Exception

                Console.WriteLine(f.ToString)

            End Try

            Return Nothing

        End Function

        ''' <summary>
        ''' Encodes the bitmap as JPEG, stores it in NVImages and queues an NVFTPUpload job pointing
        ''' to the new image row, so the second insert depends on the ID returned by the first. Both
        ''' inserts share one connection. Any error is logged and swallowed, and mJobID then keeps
        ''' its old value.
        ''' </summary>
        Private Shared Sub AddImageToDB(ByVal TmpBitmap As Bitmap)

            Dim intImageID As Integer

            Dim tempStream As New MemoryStream
            Dim strSQL As String

            Try

                Dim sql As SqlConnection = New SqlConnection(mDBConnection)

                Using sql

                    sql.Open()

                    Dim myEncoderParameters As EncoderParameters = New EncoderParameters(1)
                    ' The Quality encoder parameter takes a Long, which GDI+ reads as JPEG quality
                    ' from 0 to 100.
                    Dim myEncoderParameter As EncoderParameter = New EncoderParameter(Encoder.Quality, CLng(mQuality))
                    myEncoderParameters.Param(0) = myEncoderParameter


                    Dim ici As ImageCodecInfo
                    ici = GetEncoderInfo("image/jpeg")

                    ' The bitmap is only read here; disposing it remains with Create.
                    TmpBitmap.Save(tempStream, ici, myEncoderParameters)
                    Dim imgBits() As Byte = tempStream.ToArray
                    tempStream.Close()

                    strSQL = "insert "
                    strSQL += "into NVImages "
                    strSQL += "(NVTerminalID, NVInfoBoardID, Type, Image, Name) "
                    strSQL += "values "
                    strSQL += "(@NVTerminalID, @NVInfoBoardID, @Type, @Image, @Name); "
                    ' The trailing SELECT returns the identity just generated in this session,
                    ' which ExecuteScalar reads as the new image ID.
                    strSQL += "SELECT id FROM NVImages WHERE id = @@IDENTITY"

                    Using cmd As SqlCommand = New SqlCommand(strSQL, sql)
                        With cmd
                            .Parameters.Add(New SqlParameter("@NVTerminalID", SqlDbType.BigInt)).Value = mTerminalID
                            .Parameters.Add(New SqlParameter("@NVInfoBoardID", SqlDbType.BigInt)).Value = mInfoID
                            .Parameters.Add(New SqlParameter("@Type", SqlDbType.Int)).Value = viewMAXDrawing.ImageType.vmScreen
                            .Parameters.Add(New SqlParameter("@Image", SqlDbType.Image)).Value = imgBits
                            ' The same "ID:" label with terminal ID and name also goes into the
                            ' job's Note.
                            .Parameters.Add(New SqlParameter("@Name", SqlDbType.NVarChar, 255)).Value = "ID:" & mTerminalID.ToString & " - " & mTerminalName

                        End With

                        intImageID = CInt(cmd.ExecuteScalar())
                        cmd.Dispose()

                    End Using


                    Dim strStatus As String

                    ' The job status comes from CheckForExpiration for this terminal and start
                    ' time, whereas movie jobs use a fixed value.
                    strStatus = viewMAXEvent.EventDBTask.CheckForExpiration(mModule, mDBConnection, mTerminalID, mStartDate)

                    strSQL = "insert "
                    strSQL += "into NVFTPUpload "
                    strSQL += "(DateTime_From, NVTerminalID, Type, "
                    strSQL += "NVImageID, NVInfoBoardID, Status, Note, StatusLEDColor, StatusLEDLevel, Counter) "
                    strSQL += "values "
                    strSQL += "(@DateTime_From, @NVTerminalID, @Type, "
                    strSQL += "@NVImageID, @NVInfoBoardID, @Status, @Note, @StatusLEDColor, @StatusLEDLevel, @Counter); "
                    strSQL += "SELECT id FROM NVFTPUpload WHERE id = @@IDENTITY"

                    Using cmdInsert As New SqlCommand(strSQL, sql)

                        With cmdInsert
                            .Parameters.Add(New SqlParameter("@DateTime_From", SqlDbType.DateTime, 8)).Value = mStartDate
                            .Parameters.Add(New SqlParameter("@NVTerminalID", SqlDbType.Int)).Value = mTerminalID
                            .Parameters.Add(New SqlParameter("@Type", SqlDbType.Int)).Value = viewMAXDrawing.ImageType.vmScreen
                            .Parameters.Add(New SqlParameter("@NVImageID", SqlDbType.Int)).Value = intImageID
                            .Parameters.Add(New SqlParameter("@NVInfoBoardID", SqlDbType.Int)).Value = mInfoID
                            .Parameters.Add(New SqlParameter("@Status", SqlDbType.Char)).Value = strStatus
                            .Parameters.Add(New SqlParameter("@Note", SqlDbType.VarChar, 100)).Value = "ID:" & mTerminalID.ToString & " - " & mTerminalName
                            ' These LED values are the ones the template builder read last.
                            .Parameters.Add(New SqlParameter("@StatusLEDColor", SqlDbType.Int)).Value = mStatusLEDColor
                            .Parameters.Add(New SqlParameter("@StatusLEDLevel", SqlDbType.Int)).Value = mStatusLEDLevel
                            ' Counter starts at zero for a new job.
                            .Parameters.Add(New SqlParameter("@Counter", SqlDbType.Int)).Value = 0
                        End With

                        ' This NVFTPUpload ID is what JobID reports.
                        mJobID = CInt(cmdInsert.ExecuteScalar())

                    End Using

                End Using

            Catch f As Exception

                Console.WriteLine(f.ToString)
                viewMAXLog.WriteToLog(mModule, mDBConnection, "ERROR > " & f.ToString)

            End Try

        End Sub

        ''' <summary>
        ''' Queues a movie for the terminal: stores the movie row, builds an XML parameter file
        ''' whose resolution and position depend on rotation, and inserts an upload job of movie
        ''' type with status "N" that references both. Errors are logged and swallowed, and the
        ''' image render continues.
        ''' </summary>
        Private Shared Sub AddMovieToDB(ByVal intTerminalID As Integer, ByVal strMovieLocation As String, ByVal intMovieHeight As Integer, ByVal intMovieWidth As Integer, ByVal intMovieLeft As Integer, ByVal intMovieTop As Integer)

            ' Buffer and FPS are fixed here and written both to NVMovies and to the parameter
            ' file.
            Dim intBuffer As Integer = 4096
            Dim intFPS As Integer = 0
            Dim intMovieID As Integer
            Dim intJobID As Integer

            Dim strParameterXML As String = ""

            Dim strSQL As String

            Dim objFTPParameterFile As New talvaTix.xmlMovie.FTPParameterFile()

            Try

                ' Must run before the positions are computed, since they read the resolution
                ' fields it sets.
                Call GetTerminalDetails(intTerminalID)

                Dim sql As SqlConnection = New SqlConnection(mDBConnection)

                Using sql

                    sql.Open()

                    strSQL = "insert "
                    strSQL += "into NVMovies "
                    strSQL += "(Name, PhysicalPath, Local, URL, Rotate, X, Y, Width, Height, Loop, Sound, Buffer) "
                    strSQL += "values "
                    strSQL += "(@Name, @PhysicalPath, @Local, @URL, @Rotate, @X, @Y, @Width, @Height, @Loop, @Sound, @Buffer) "
                    ' The SELECT after the INSERT returns the new movie's identity for the upload
                    ' job.
                    strSQL += "select ID from NVMovies where ID = @@IDENTITY"

                    Using cmd As SqlCommand = New SqlCommand(strSQL, sql)

                        With cmd

                            .Parameters.Add(New SqlParameter("@Name", SqlDbType.VarChar)).Value = strMovieLocation
                            .Parameters.Add(New SqlParameter("@PhysicalPath", SqlDbType.VarChar)).Value = ""
                            .Parameters.Add(New SqlParameter("@Local", SqlDbType.Bit)).Value = False
                            .Parameters.Add(New SqlParameter("@URL", SqlDbType.VarChar)).Value = strMovieLocation
                            .Parameters.Add(New SqlParameter("@Rotate", SqlDbType.Int)).Value = mRotate
                            .Parameters.Add(New SqlParameter("@X", SqlDbType.Int)).Value = intMovieLeft
                            .Parameters.Add(New SqlParameter("@Y", SqlDbType.Int)).Value = intMovieTop
                            .Parameters.Add(New SqlParameter("@Width", SqlDbType.Int)).Value = intMovieWidth
                            .Parameters.Add(New SqlParameter("@Height", SqlDbType.Int)).Value = intMovieHeight
                            .Parameters.Add(New SqlParameter("@Loop", SqlDbType.Bit)).Value = True
                            .Parameters.Add(New SqlParameter("@Sound", SqlDbType.Bit)).Value = True
                            .Parameters.Add(New SqlParameter("@Buffer", SqlDbType.Int)).Value = intBuffer

                        End With

                        intMovieID = CInt(cmd.ExecuteScalar())

                    End Using

                    With objFTPParameterFile
                        .Location = strMovieLocation
                        .Looping = True
                        .Sound = True
                        .FPS = intFPS
                        .Buffer = intBuffer

                        .Rotate = mRotate

                        ' For mRotate 2 the resolution is swapped and the box is remapped: on a
                        ' 1920x1080 terminal, a movie at left 100, top 50 and 640 wide gets X = 50
                        ' and Y = 1920 - 640 - 100 = 1180. For mRotate 3 the same movie gets X =
                        ' 1080 - 640 - 50 = 390 and Y = 100. Other values keep the canvas
                        ' coordinates.
                        If mRotate = 2 Then
                            .ResolutionX = intResVertical
                            .ResolutionY = intResHorizontal

                            .PositionX = intMovieTop
                            .PositionY = intResHorizontal - intMovieWidth - intMovieLeft

                        ElseIf mRotate = 3 Then
                            .ResolutionX = intResVertical
                            .ResolutionY = intResHorizontal

                            .PositionX = intResVertical - intMovieWidth - intMovieTop
                            .PositionY = intMovieLeft

                        Else

                            .ResolutionX = intResHorizontal
                            .ResolutionY = intResVertical

                            .PositionX = intMovieLeft
                            .PositionY = intMovieTop

                        End If

                        ' Width and height are passed unchanged for every rotation.
                        .Width = intMovieWidth
                        .Height = intMovieHeight

                        ' The XML text from Create is stored as the job's ParameterXML.
                        strParameterXML = .Create()

                    End With

                    strSQL = "insert "
                    strSQL += "into NVFTPUpload "
                    strSQL += "(DateTime_From, NVTerminalID, NVInfoBoardID, NVMovieID, "
                    strSQL += "Type, Status, Note, Counter, RecurrentDay, ParameterXML) "
                    strSQL += "values "
                    strSQL += "(@DateTime_From, @NVTerminalID, @NVInfoBoardID, @NVMovieID, "
                    strSQL += "@Type, @Status, @Note, @Counter, @RecurrentDay, @ParameterXML); "
                    strSQL += "select ID from NVFTPUpload where ID = @@IDENTITY "

                    Using cmdInsert As New SqlCommand(strSQL, sql)

                        With cmdInsert
                            .Parameters.Add(New SqlParameter("@DateTime_From", SqlDbType.DateTime, 8)).Value = mStartDate
                            .Parameters.Add(New SqlParameter("@NVTerminalID", SqlDbType.Int)).Value = intTerminalID
                            .Parameters.Add(New SqlParameter("@NVInfoBoardID", SqlDbType.Int)).Value = mInfoID
                            .Parameters.Add(New SqlParameter("@NVMovieID", SqlDbType.Int)).Value = intMovieID
                            .Parameters.Add(New SqlParameter("@Type", SqlDbType.Int)).Value = viewMAXDrawing.ImageType.vmMovieSys
                            ' Movie jobs always start with status "N", counter zero and an empty
                            ' RecurrentDay.
                            .Parameters.Add(New SqlParameter("@Status", SqlDbType.Char)).Value = "N"
                            .Parameters.Add(New SqlParameter("@Note", SqlDbType.NVarChar)).Value = "ID:" & intTerminalID & " - Movie " & strMovieLocation
                            .Parameters.Add(New SqlParameter("@Counter", SqlDbType.Int)).Value = 0
                            .Parameters.Add(New SqlParameter("@RecurrentDay", SqlDbType.VarChar)).Value = ""
                            .Parameters.Add(New SqlParameter("@ParameterXML", SqlDbType.VarChar)).Value = strParameterXML
                        End With

                        intJobID = CInt(cmdInsert.ExecuteScalar())

                    End Using

                End Using

            Catch f As Exception

                Console.WriteLine(f.ToString)
                viewMAXLog.WriteToLog(mModule, mDBConnection, "ERROR > " & f.ToString)

            End Try

        End Sub

        ''' <summary>
        ''' Loads Res_Horizontal and Res_Vertical of one terminal into shared fields; no row or an
        ''' error keeps the previous values.
        ''' </summary>
        Private Shared Sub GetTerminalDetails(ByVal intTerminalID As Integer)

            Dim strSQL As String

            Try

                Dim sql As SqlConnection = New SqlConnection(mDBConnection)

                Using sql

                    sql.Open()

                    strSQL = "select "
                    strSQL += "Res_Horizontal, Res_Vertical "
                    strSQL += "from NVTerminal "
                    strSQL += "where ID = " & CStr(intTerminalID) & " "

                    Using cmdDetail As New SqlCommand(strSQL, sql)

                        Using dtr As SqlDataReader = cmdDetail.ExecuteReader()


                            'Write Data
                            If dtr.Read Then

                                intResHorizontal = CInt(dtr("Res_Horizontal"))
                                intResVertical = CInt(dtr("Res_Vertical"))

                            End If

                        End Using

                    End Using

                End Using

            Catch f As Exception

                Console.WriteLine(f.ToString)
                viewMAXLog.WriteToLog(mModule, mDBConnection, "ERROR > " & f.ToString)

            End Try

        End Sub

        ''' <summary>
        ''' Returns the first of today's events after mStartDate for this terminal or any terminal
        ''' whose parent it is, formatted as "from - to h", a tab, the display text and a tab.
        ''' Returns empty text when there is none or the query fails. It resets intDailyEvents
        ''' without counting.
        ''' </summary>
        Private Shared Function GetNextEventOfDay() As String

            Dim strHeadline As String = ""

            intDailyEvents = 0

            Dim strSQL As String

            Try

                Dim sql As SqlConnection = New SqlConnection(mDBConnection)

                Using sql

                    sql.Open()

                    'SelectStatement
                    strSQL = "select "
                    strSQL += "NVRoom.ID RoomID, NVRoom.Name RoomName, NVRoom.Description RoomText, "
                    strSQL += "NVInfoBoard.ID InfoBoardID, NVInfoBoard.NVTemplateID TemplateID, "
                    strSQL += "RoomDisplayText, RoomDisplayText2, RoomDisplayText3, "
                    strSQL += "DateTime_From, EventDtTime_From, EventDtTime_To "
                    strSQL += "from NVInfoBoard "
                    strSQL += "inner join NVRoom "
                    strSQL += "on NVInfoBoard.NVRoomID = NVRoom.ID "
                    strSQL += "inner join NVTerminal "
                    strSQL += "on NVRoom.ID = NVTerminal.NVRoomID "

                    strSQL += "where (NVTerminal.ID = " & mTerminalID & " "
                    strSQL += "or NVTerminal.NVParentTerminalID = " & mTerminalID & ") "

                    ' The day comes from the database server's current date compared in style 112
                    ' (yyyymmdd), while the lower time bound is mStartDate compared as style-120
                    ' text.
                    strSQL += "and convert(varchar,Datetime_From,112) = Convert(varchar, getdate(), 112) "
                    strSQL += "and convert(varchar,Datetime_From,120) > '" & Format(mStartDate, "yyyy-MM-dd HH:mm:ss") & "' "
                    strSQL += "order by DateTime_From asc"

                    Using cmdDetail As New SqlCommand(strSQL, sql)

                        Using dtr As SqlDataReader = cmdDetail.ExecuteReader()

                            If dtr.Read Then

                                ' TimeValue keeps only the time and Format "t" prints it in the
                                ' culture's short time form; an event from 09:00 to 10:30 with
                                ' text "Board" gives "09:00 - 10:30 h", three spaces and a tab,
                                ' then "Board", three spaces and a tab, on a 24-hour culture.
                                strHeadline = strHeadline & Format(TimeValue(dtr("EventDtTime_From").ToString), "t") & " - "
                                strHeadline = strHeadline & Format(TimeValue(dtr("EventDtTime_To").ToString), "t") & " h   " & vbTab
                                strHeadline = strHeadline & dtr("RoomDisplayText").ToString & "   " & vbTab

                            End If

                        End Using

                    End Using

                End Using

            Catch f As Exception

                Console.WriteLine(f.ToString)
                viewMAXLog.WriteToLog(mModule, mDBConnection, "ERROR > " & f.ToString)

            End Try

            Return strHeadline

        End Function

        ''' <summary>
        ''' Same query as GetNextEventOfDay but reads every row, counting them in intDailyEvents and
        ''' ending each line with a line feed; each line also carries RoomDisplayText2. The count
        ''' drives the font shrinking for {$ListOfDailyEvents}.
        ''' </summary>
        Private Shared Function GetDailyEventList() As String

            Dim strHeadline As String = ""

            intDailyEvents = 0

            Dim strSQL As String

            Try

                Dim sql As SqlConnection = New SqlConnection(mDBConnection)

                Using sql

                    sql.Open()

                    'SelectStatement
                    strSQL = "select "
                    strSQL += "NVRoom.ID RoomID, NVRoom.Name RoomName, NVRoom.Description RoomText, "
                    strSQL += "NVInfoBoard.ID InfoBoardID, NVInfoBoard.NVTemplateID TemplateID, "
                    strSQL += "RoomDisplayText, RoomDisplayText2, RoomDisplayText3, "
                    strSQL += "DateTime_From, EventDtTime_From, EventDtTime_To "
                    strSQL += "from NVInfoBoard "
                    strSQL += "inner join NVRoom "
                    strSQL += "on NVInfoBoard.NVRoomID = NVRoom.ID "
                    strSQL += "inner join NVTerminal "
                    strSQL += "on NVRoom.ID = NVTerminal.NVRoomID "

                    strSQL += "where (NVTerminal.ID = " & mTerminalID & " "
                    strSQL += "or NVTerminal.NVParentTerminalID = " & mTerminalID & ") "

                    strSQL += "and convert(varchar,Datetime_From,112) = Convert(varchar, getdate(), 112) "
                    strSQL += "and convert(varchar,Datetime_From,120) > '" & Format(mStartDate, "yyyy-MM-dd HH:mm:ss") & "' "
                    strSQL += "order by DateTime_From asc"

                    Using cmdDetail As New SqlCommand(strSQL, sql)

                        Using dtr As SqlDataReader = cmdDetail.ExecuteReader()

                            While dtr.Read

                                intDailyEvents = intDailyEvents + 1

                                strHeadline = strHeadline & Format(TimeValue(dtr("EventDtTime_From").ToString), "t") & " - "
                                strHeadline = strHeadline & Format(TimeValue(dtr("EventDtTime_To").ToString), "t") & " h   " & vbTab
                                strHeadline = strHeadline & dtr("RoomDisplayText").ToString & "   " & vbTab
                                strHeadline = strHeadline & dtr("RoomDisplayText2").ToString & vbLf

                            End While

                        End Using

                    End Using

                End Using

            Catch f As Exception

                Console.WriteLine(f.ToString)
                viewMAXLog.WriteToLog(mModule, mDBConnection, "ERROR > " & f.ToString)

            End Try

            Return strHeadline

        End Function

        ''' <summary>
        ''' Draws a one-day bar chart of today's events into the given box: a faint frame band, one
        ''' translucent block per event at quarter-hour resolution, hour labels above, hour lines
        ''' and quarter-hour ticks. Events are not limited to those after mStartDate; the block
        ''' covering the current quarter hour gets the back color, all others the fore color.
        ''' </summary>
        Private Shared Sub CreateDailyTimeLine(ByRef objgraphic As Graphics, ByVal intX As Integer, ByVal intY As Integer, _
                                               ByVal intWidth As Integer, ByVal intHeight As Integer, ByVal colFG As Color, _
                                               ByVal colBG As Color, ByVal bruFGColor As Brush, ByVal bruBGColor As Brush, _
                                               ByVal strFontName As String, ByVal fsyGrid As FontStyle, _
                                               ByVal dblDefaultStartTime As Double, ByVal dblDefaultEndTime As Double)

            Dim intRectY As Integer
            Dim strSQL As String = ""
            Dim objRectangle As Rectangle
            Dim objBackBrush As Brush
            Dim objForeColor As Color

            Dim dtmStartTime As Date
            Dim dtmStarting As Date
            Dim dtmEnding As Date

            Dim dblStartPosition As Double
            Dim dblTopPosition As Double

            Dim objStringFormat As StringFormat
            Dim objTextFont As Font

            Dim intFontHeight, intMaxHeight, intMaxWidth, intFontWidth, intStartPosX, intPosX, intPosY, intTimeSlots As Integer
            Dim i As Integer

            Dim objPen As Pen
            Dim objPointTopLeft, objPointTopRight As PointF
            Dim rctLabel As RectangleF

            Try

                intRectY = 0
                ' The top and bottom bands are each height / 3.6; a 180-pixel box gets 50-pixel
                ' bands and an 80-pixel frame between them.
                dblTopPosition = 3.6

                'Width calculation
                intTimeSlots = dblDefaultEndTime - dblDefaultStartTime

                ' The hour count from the default times is held as an Integer; the usable width is
                ' rounded down to a multiple of four columns per hour and centred, so 500 pixels
                ' over 10 hours gives Int(500 / 40) * 40 = 480 and a start 10 pixels in.
                intFontWidth = Int(intWidth / (4 * intTimeSlots)) * (4 * intTimeSlots)
                intStartPosX = intX + CInt((intWidth - intFontWidth) / 2)

                objRectangle.X = intStartPosX
                objRectangle.Y = intY
                objRectangle.Height = intHeight
                objRectangle.Width = intFontWidth

                ' The first brush fills the whole frame band at alpha 20; it is disposed before
                ' each event block gets its own brush.
                objBackBrush = New SolidBrush(Color.FromArgb(20, colFG))

                'Frame
                objRectangle.X = intStartPosX
                objRectangle.Y = CInt(intHeight / dblTopPosition) + intY
                objRectangle.Height = intHeight - (2 * CInt(intHeight / dblTopPosition))
                objRectangle.Width = intFontWidth

                objgraphic.FillRectangle(objBackBrush, objRectangle)

                'Initiate the Fonts
                intMaxHeight = Int(intHeight / dblTopPosition)
                ' Each hour gets intMaxWidth pixels, 48 in the 480-pixel example, and labels may
                ' be as tall as the top band.
                intMaxWidth = intFontWidth / intTimeSlots
                objStringFormat = New StringFormat
                objStringFormat.Alignment = StringAlignment.Center
                objStringFormat.LineAlignment = StringAlignment.Center
                objStringFormat.FormatFlags = StringFormatFlags.FitBlackBox

                ' The starting font size is a 75th of the timeline width, 6 for 480 pixels after
                ' the Integer conversion; it only ever shrinks below.
                intFontHeight = intFontWidth / 75

                objTextFont = New System.Drawing.Font(strFontName, intFontHeight, fsyGrid)

                intPosY = 0
                intPosX = 0

                ' Description
                ' Step 1
                ' Get events from the EventInformation for the entire day
                ' Step 2
                ' Draw Box in the Daily Timeline

                Dim sql As SqlConnection = New SqlConnection(mDBConnection)

                Using sql

                    sql.Open()

                    'SelectStatement
                    strSQL = "select "
                    strSQL += "RoomDisplayText, "
                    strSQL += "EventDtTime_From, EventDtTime_To "
                    strSQL += "from NVInfoBoard "
                    strSQL += "inner join NVRoom "
                    strSQL += "on NVInfoBoard.NVRoomID = NVRoom.ID "
                    strSQL += "inner join NVTerminal "
                    strSQL += "on NVRoom.ID = NVTerminal.NVRoomID "

                    strSQL += "where (NVTerminal.ID = " & mTerminalID & " "
                    strSQL += "or NVTerminal.NVParentTerminalID = " & mTerminalID & ") "

                    strSQL += "and CONVERT(varchar,Datetime_From,112) = Convert(varchar, getdate(), 112) "
                    strSQL += "order by DateTime_From asc"

                    Using cmdDetail As New SqlCommand(strSQL, sql)

                        Using dtr As SqlDataReader = cmdDetail.ExecuteReader()

                            'Write Data
                            While dtr.Read

                                ' Times are cut down to the quarter hour by rebuilding them from
                                ' the hour and 15 * Int(minute / 15); 10:37 becomes 10:30.
                                dtmStartTime = CDate(Hour(mStartDate) & ":" & 15 * Int(Minute(mStartDate) / 15))

                                dtmStarting = CDate(Hour(CDate(dtr("EventDtTime_From"))) & ":" & 15 * Int(Minute(CDate(dtr("EventDtTime_From"))) / 15))
                                dtmEnding = CDate(Hour(CDate(dtr("EventDtTime_To"))) & ":" & 15 * Int(Minute(CDate(dtr("EventDtTime_To"))) / 15))

                                ' Blocks are clipped to the configured day: an end after the
                                ' default end hour is pulled back to it.
                                If dtmEnding > TimeValue(dblDefaultEndTime & ":00:00") Then
                                    dtmEnding = TimeValue(dblDefaultEndTime & ":00:00")
                                End If

                                ' The start becomes a quarter-hour index from the default start:
                                ' with 8 as start, 09:45 gives 105 / 15 = 7. Starts before the
                                ' default start are clamped to index 0 and the start time itself
                                ' is reset.
                                dblStartPosition = DateDiff(DateInterval.Minute, TimeValue(dblDefaultStartTime & ":00:00"), dtmStarting) / 15

                                If dblStartPosition < 0 Then
                                    dblStartPosition = 0
                                    dtmStarting = TimeValue(dblDefaultStartTime & ":00:00")
                                End If

                                objBackBrush.Dispose()

                                ' The block containing the current quarter hour, start inclusive
                                ' and end exclusive, gets the back color at alpha 80.
                                If dtmStarting <= TimeValue(dtmStartTime.ToShortTimeString) And dtmEnding > TimeValue(dtmStartTime.ToShortTimeString) Then
                                    objBackBrush = New SolidBrush(Color.FromArgb(80, colBG))
                                Else
                                    objBackBrush = New SolidBrush(Color.FromArgb(50, colFG))
                                End If

                                'Set position of the rectangle item
                                objRectangle.X = dblStartPosition * CInt(intFontWidth / (4 * intTimeSlots)) + intStartPosX

                                objRectangle.Y = CInt(intHeight / dblTopPosition) + intY
                                objRectangle.Height = intHeight - (2 * CInt(intHeight / dblTopPosition))
                                objRectangle.Width = (DateDiff(DateInterval.Minute, dtmStarting, dtmEnding) / 15) * CInt(intFontWidth / (4 * intTimeSlots))

                                objgraphic.FillRectangle(objBackBrush, objRectangle)

                            End While

                        End Using

                    End Using

                End Using

                objBackBrush.Dispose()

                'Resize the font if necessary to draw into the box
                Do Until objTextFont.GetHeight <= intMaxHeight
                    intFontHeight = intFontHeight - 1
                    objTextFont = New System.Drawing.Font(strFontName, intFontHeight, fsyGrid)
                Loop

                ' Labels mark the inner hour lines only; for i = 1 with a start of 8 the text is
                ' "09:00", padded to two digits by Right. Each label box is one hour wide and
                ' centred on its line, starting 24 pixels left of it in the example.
                For i = 1 To (intTimeSlots - 1)

                    'Crate Pen for Grid Pattern
                    objPen = New Pen(bruFGColor)

                    intPosX = (i * intMaxWidth) - CInt(intFontWidth / (2 * intTimeSlots)) + intStartPosX
                    intPosY = intY
                    rctLabel = New RectangleF(intPosX, intPosY, intMaxWidth, intMaxHeight)

                    objgraphic.DrawString(Right("0" & (dblDefaultStartTime + i).ToString, 2) & ":00", objTextFont, bruFGColor, rctLabel, objStringFormat)

                    ' Hour lines span the frame band, from the bottom of the top band to the top
                    ' of the bottom band.
                    objPointTopLeft = New PointF(i * CInt(intFontWidth / intTimeSlots) + intStartPosX, CInt(intHeight / dblTopPosition) + intPosY)
                    objPointTopRight = New PointF(i * CInt(intFontWidth / intTimeSlots) + intStartPosX, intHeight - CInt(intHeight / dblTopPosition) + intPosY)

                    objgraphic.DrawLine(objPen, objPointTopLeft, objPointTopRight)
                    objPen.Dispose()

                Next i

                objForeColor = Color.FromArgb(70, colFG)

                objPen = New Pen(objForeColor)

                ' Quarter-hour ticks run from index 0 to 4 * slots, including both frame edges, 41
                ' lines for ten hours, in the fore color at alpha 70.
                For i = 0 To intTimeSlots * 4

                    intPosX = (i * CInt(intFontWidth / (4 * intTimeSlots))) + intStartPosX

                    objPointTopLeft = New PointF(intPosX, CInt(intHeight / dblTopPosition) + intY)
                    objPointTopRight = New PointF(intPosX, intHeight - CInt(intHeight / dblTopPosition) + intY)

                    objgraphic.DrawLine(objPen, objPointTopLeft, objPointTopRight)

                Next i

                objPen.Dispose()

            Catch f As Exception

                ' Errors are logged and swallowed; whatever was drawn before the error stays on
                ' the canvas.
                Console.WriteLine(f.ToString)
                viewMAXLog.WriteToLog(mModule, mDBConnection, "ERROR > " & f.ToString)

            End Try

        End Sub


    End Class

End Namespace
