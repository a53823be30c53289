' Renders a terminal's default screen from its database template into a bitmap and queues the
' result as an upload job. The constructors only copy settings into Shared fields. Create then
' loads the room's static image and the current info texts, reads the terminal's default template
' and room, and passes them to GetDefaultScreenTemplate. That method paints the background,
' template pictures and text fields, adds the demo overlay, rotates, optionally converts, and
' stores the JPEG through AddDefaulImageToDB. Text fields may hold tokens that trigger event
' lists, a timeline, a movie job or placeholder replacement, and because every field is Shared
' each step reads what earlier steps left there.
Imports System.Data.SqlClient
Imports System.Drawing.Imaging

Namespace viewMAXScreen
''' <summary>
''' All state and every working method are Shared. An instance only gives a constructor the chance
''' to load the Shared fields before Create is called, and Create uses the settings from the latest
''' constructor call.
''' </summary>
Public Class DefaultScreen

	Private Shared bolIconAvailable As Boolean = False

	''' ************************************************************************************************
	''' <summary>
	''' Default Screen Text from Backend
	''' </summary>
	''' ************************************************************************************************
	Private Shared mDefaultText(2) As String

	''' ************************************************************************************************
	''' <summary>
	''' String for Static thumbnail
	''' </summary>
	''' ************************************************************************************************
	Private Shared bytStaticImage() As Byte

	Private Shared bolStandAlone As Boolean = False

	''' ************************************************************************************************
	''' <summary>
	''' Global variables
	''' </summary>
	''' ************************************************************************************************
	Private Shared mLicenseValid As Boolean
	''' <summary>
	''' Holds the text between "{$StatusLED(#" and ")" from the latest text field that had that
	''' token. The token itself is removed from the drawn text.
	''' </summary>
	Private Shared strStatusLED As String = ""
	''' <summary>
	''' Indexes 1 to 5 hold InfoText1 to InfoText5 from GetInfoText and feed the {$InfoText1} to
	''' {$InfoText5} tokens. GetInfoText reallocates the array at the start of each Create, so
	''' values do not carry over to a later run.
	''' </summary>
	Private Shared strInfoText(5) As String

	Private Shared mParentID As Integer
	''' <summary>
	''' Set by GetDefaultScreenTemplate to the NVFTPUpload ID returned by AddDefaulImageToDB, or -1
	''' if that insert failed. When no terminal or template row is found it keeps its value from the
	''' previous Create.
	''' </summary>
	Private Shared mJobID As Integer
	Private Shared mTerminalID As Integer
	Private Shared mTypeID As Integer
	Private Shared mTemplateID As Integer
	''' <summary>
	''' Protocols 3 and 5 switch text drawing to hard edges and add the ConvertToBitmap step after
	''' rotation.
	''' </summary>
	Private Shared mProtocol As Integer
	''' <summary>
	''' Written into both the NVImages and the NVFTPUpload rows; the second constructor sets it to
	''' 0.
	''' </summary>
	Private Shared mInfoID As Integer
	''' <summary>
	''' Used as the job's DateTime_From, as the reference time for info texts, and as the exclusive
	''' lower bound for the next-event and daily-list queries.
	''' </summary>
	Private Shared mStartDate As Date
	Private Shared mRecurrentDays As String
	''' <summary>
	''' Compared with the viewMAXDrawing.Rotate values for the screen, and also copied into movie
	''' jobs.
	''' </summary>
	Private Shared mRotate As Integer
	''' <summary>
	''' JPEG quality used when the finished bitmap is encoded.
	''' </summary>
	Private Shared mQuality As Integer
	Private Shared mBrightness As Integer
	''' <summary>
	''' Hours of the day that bound the timeline, for example 8 and 18. The timeline treats their
	''' difference as a whole number of hours.
	''' </summary>
	Private Shared mDefaultStartTime As Double
	Private Shared mDefaultEndTime As Double
	''' <summary>
	''' Both LED fields are overwritten from the template row just before the image is stored, so
	''' when a template is found the constructor values do not reach NVFTPUpload.
	''' </summary>
	Private Shared mStatusLEDColor As Long
	Private Shared mStatusLEDLevel As Integer

	Private Shared mModule As String
	Private Shared mDBConnection As String

	''' <summary>
	''' Terminal resolution, filled by GetTerminalDetails just before a movie job is built. If the
	''' terminal row is missing, the values from the previous call remain.
	''' </summary>
	Private Shared intResHorizontal As Integer
	Private Shared intResVertical As Integer
	''' <summary>
	''' Number of rows read by the latest GetDefaultDailyEventList call. GetDefaultTemplateText uses
	''' it to shrink the list font.
	''' </summary>
	Private Shared intDailyEvents As Integer

	''' <summary>
	''' Reset to empty for each screen and stored as the image job's ParameterXML.
	''' AddDefaultMovieToDB builds its XML in a local of the same name, so it does not change this
	''' field.
	''' </summary>
	Private Shared strParameterXML As String

	''' ************************************************************************************************
	''' <summary>
	''' for viewMAXMLabel / viewMAXLabel
	''' </summary>
	''' <param name="bolLicenseValid"></param>
	''' <param name="intParentID"></param>
	''' <param name="intTerminalID"></param>
	''' <param name="intTypeID"></param>
	''' <param name="intProtocol"></param>
	''' <param name="intInfoID"></param>
	''' <param name="datStartDate"></param>
	''' <param name="strRecurrentDays"></param>
	''' <param name="intRotate"></param>
	''' <param name="intQuality"></param>
	''' <param name="intBrightness"></param>
	''' <param name="dblDefaultStartTime"></param>
	''' <param name="dblDefaultEndTime"></param>
	''' <param name="lngStatusLEDColor"></param>
	''' <param name="intStatusLEDLevel"></param>
	''' <param name="vmModule"></param>
	''' <param name="DBConnection"></param>
	''' ************************************************************************************************
	Public Sub New(ByVal bolLicenseValid As Boolean, _
	ByVal intParentID As Integer, _
	ByVal intTerminalID As Integer, _
	ByVal intTypeID As Integer, _
	ByVal intProtocol As Integer, _
	ByVal intInfoID As Integer, _
	ByVal datStartDate As Date, _
	ByVal strRecurrentDays As String, _
	ByVal intRotate As Integer, _
	ByVal intQuality As Integer, _
	ByVal intBrightness As Integer, _
	ByVal dblDefaultStartTime As Double, _
	ByVal dblDefaultEndTime As Double, _
	ByVal lngStatusLEDColor As Long, _
	ByVal intStatusLEDLevel As Integer, _
				 ByVal vmModule As String, _
				 ByVal DBConnection As String)

		' Copies every setting into the Shared fields; nothing is read from the database until
		' Create is called.
		mLicenseValid = bolLicenseValid
		mParentID = intParentID
		mTerminalID = intTerminalID
		mTypeID = intTypeID
		mProtocol = intProtocol
		mInfoID = intInfoID
		mStartDate = datStartDate
		mRecurrentDays = strRecurrentDays
		mRotate = intRotate
		mQuality = intQuality
		mBrightness = intBrightness
		mDefaultStartTime = dblDefaultStartTime
		mDefaultEndTime = dblDefaultEndTime
		mStatusLEDColor = lngStatusLEDColor
		mStatusLEDLevel = intStatusLEDLevel

		mModule = vmModule
		mDBConnection = DBConnection
	End Sub

	''' ************************************************************************************************
	''' <summary>
	''' for viewMAX Software
	''' </summary>
	''' <param name="bolLicenseValid"></param>
	''' <param name="intTerminalID"></param>
	''' <param name="intTypeID"></param>
	''' <param name="intProtocol"></param>
	''' <param name="datStartDate"></param>
	''' <param name="intRotate"></param>
	''' <param name="intQuality"></param>
	''' <param name="intBrightness"></param>
	''' <param name="dblDefaultStartTime"></param>
	''' <param name="dblDefaultEndTime"></param>
	''' <param name="vmModule"></param>
	''' <param name="DBConnection"></param>
	''' ************************************************************************************************
	Public Sub New(ByVal bolLicenseValid As Boolean, _
				 ByVal intTerminalID As Integer, _
				 ByVal intTypeID As Integer, _
				 ByVal intProtocol As Integer, _
				 ByVal datStartDate As Date, _
				 ByVal intRotate As Integer, _
				 ByVal intQuality As Integer, _
				 ByVal intBrightness As Integer, _
				 ByVal dblDefaultStartTime As Double, _
				 ByVal dblDefaultEndTime As Double, _
				 ByVal vmModule As String, _
				 ByVal DBConnection As String)

		' Works like the first constructor, but has no parent, info board, recurrence or LED
		' arguments. The LED fields keep whatever an earlier call stored until the template
		' overwrites them.
		mLicenseValid = bolLicenseValid
		mTerminalID = intTerminalID
		mProtocol = intProtocol
		mTypeID = intTypeID
		mStartDate = datStartDate
		mRotate = intRotate
		mQuality = intQuality
		mBrightness = intBrightness
		mDefaultStartTime = dblDefaultStartTime
		mDefaultEndTime = dblDefaultEndTime

		mModule = vmModule
		mDBConnection = DBConnection

		' Fixed values so that the NVFTPUpload insert still receives parent 0, an empty recurrence
		' and info board 0.
		mParentID = 0
		mRecurrentDays = ""
		mInfoID = 0
	End Sub

	''' ************************************************************************************************
	''' <summary>
	''' Job ID (returns after new DefaultScreen)
	''' </summary>
	''' ************************************************************************************************
	Public Shared ReadOnly Property JobID() As Integer
		Get
			' Meaningful only after Create: it is the ID of the NVFTPUpload row for the rendered
			' image, or -1 after a failed insert.
			Return mJobID
		End Get
	End Property

	''' ************************************************************************************************
	''' <summary>
	''' Create online schedule screen
	''' </summary>
	''' <param name="viewMAXModule"></param>
	''' ************************************************************************************************
	Public Shared Sub Create(ByVal viewMAXModule As String)

		' Runs before the template is read so that a {StaticImage} token can use the room's
		' picture. It handles its own errors, so it sits outside the Try.
		LoadStaticImage(mTerminalID)

		Try
			' Fills strInfoText for mStartDate before any text field is resolved, because
			' UpdateDefaultTextFormulas reads that array.
			GetInfoText(mStartDate, mTerminalID)
			Dim strSQL As String
			Using SQLConnection = New SqlClient.SqlConnection(mDBConnection)
				SQLConnection.Open()

				strSQL = "select "
				strSQL &= "NVDefaultScreenID, NVRoomID "
				strSQL &= "from NVTerminal "
				strSQL &= "where ID = @TerminalID "
				' Only terminals flagged with SendDef = 1 get a default screen. For any other
				' terminal the reader is empty, nothing is drawn and JobID keeps its previous
				' value.
				strSQL &= "and SendDef = 1 "

				Using SqlCmd = New SqlClient.SqlCommand(strSQL, SQLConnection)
					SqlCmd.Parameters.Add(New SqlParameter("@TerminalID", SqlDbType.Int)).Value = mTerminalID
					Using SqlReader = SqlCmd.ExecuteReader
						If SqlReader.Read Then
							' Both values are converted to Integer for the call. A NULL template
							' or room ID throws, which lands in the Catch below and ends the run
							' without a job.
							GetDefaultScreenTemplate(SqlReader("NVDefaultScreenID"), SqlReader("NVRoomID"))
						End If
					End Using
				End Using
			End Using

		Catch ex As Exception
			' Errors go both to the console and to the log for mModule.
			Console.WriteLine(ex.ToString)
			viewMAXLog.WriteToLog(mModule, mDBConnection, "ERROR > " & ex.ToString)
		End Try
	End Sub

	''' ************************************************************************************************
	''' <param name="intTerminalID"></param>
	''' ************************************************************************************************
	Private Shared Sub LoadStaticImage(ByVal intTerminalID As Integer)

		'Load Static Screen Image
		bytStaticImage = Nothing
		' bytStaticImage was cleared just above, so a terminal whose room has no image does not
		' reuse an earlier terminal's image. The same holds when this query fails.
		Try
			Dim strSQL As String
			Using SQLConnection = New SqlClient.SqlConnection(mDBConnection)
				SQLConnection.Open()

				strSQL = "select "
				strSQL &= "StaticImage "
				strSQL &= "from NVRoom "
				strSQL &= "inner join NVTerminal "
				strSQL &= "on NVRoom.ID = NVTerminal.NVRoomID "
				' Joins through the terminal to its room; only the first row is read.
				strSQL &= "where NVterminal.ID = @TerminalID "

				Using SqlCmd = New SqlClient.SqlCommand(strSQL, SQLConnection)
					SqlCmd.Parameters.Add(New SqlParameter("@TerminalID", SqlDbType.Int)).Value = intTerminalID
					Using SqlReader = SqlCmd.ExecuteReader
						If SqlReader.Read Then
							' A NULL StaticImage leaves the field Nothing, which makes
							' GetDefaultTemplateText skip the picture for {StaticImage}.
							If Not IsDBNull(SqlReader("StaticImage")) Then
								bytStaticImage = SqlReader("StaticImage")
							End If
						End If
					End Using
				End Using
			End Using

		Catch ex As Exception
			Console.WriteLine(ex.ToString)
			viewMAXLog.WriteToLog(mModule, mDBConnection, "ERROR > " & ex.ToString)
		End Try

	End Sub

	''' ************************************************************************************************
	''' <summary>
	''' Draw Online Schedule from default template
	''' </summary>
	''' <param name="intTemplateID"></param>
	''' <param name="intRoomID"></param>
	''' ************************************************************************************************
	Private Shared Sub GetDefaultScreenTemplate(ByVal intTemplateID As Integer, ByVal intRoomID As Integer)

		' Declared as Nothing so the Finally block can dispose whatever was created before an
		' exception.
		Dim bmpTemplate As Bitmap = Nothing
		Dim graTemplate As Graphics = Nothing
		Dim rcTemplate As Rectangle
		Dim strSQL As String

		Dim objParameter As New xmlParameter
		' Cleared for each screen and stored unchanged in the image job's ParameterXML.
		strParameterXML = ""

		Try
			Using SQLConnection = New SqlClient.SqlConnection(mDBConnection)
				SQLConnection.Open()

				strSQL = "select "
				strSQL &= "PicSize, BackGroundType, color1, color2, StatusLEDColor, StatusLEDLevel, "
				strSQL &= "GradientType, smallimage, fullimage "
				strSQL &= "from NVTemplate "
				strSQL &= "where NVTemplate.ID = @TemplateID"

				Using SqlCmd = New SqlClient.SqlCommand(strSQL, SQLConnection)
					SqlCmd.Parameters.Add(New SqlParameter("@TemplateID", SqlDbType.Int)).Value = intTemplateID
					Using SqlReader = SqlCmd.ExecuteReader

						If SqlReader.Read Then
							' PictureSize receives the PicSize code together with bmpTemplate and
							' rcTemplate. The code below draws on bmpTemplate within rcTemplate,
							' so this call has to set both.
							viewMAXDrawing.PictureSize(mModule, mDBConnection, CInt(SqlReader("PicSize")), bmpTemplate, rcTemplate)

							' Quality settings for the background and pictures.
							' GetDefaultTemplateText resets the smoothing and text hints for each
							' field.
							graTemplate = Graphics.FromImage(bmpTemplate)
							graTemplate.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
							graTemplate.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
							graTemplate.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit

							' At most one of three background kinds is painted. Any other
							' BackGroundType leaves the bitmap as PictureSize produced it.
							If CInt(SqlReader("BackGroundType")) = viewMAXDrawing.BackGroundColor.vmSolid Then
								Dim colColor, colColor2 As Color
								If Not IsDBNull(SqlReader("color1")) Then
									colColor = Color.FromArgb(CInt(SqlReader("color1")))
								Else
									' A NULL colour falls back to white, so a template with no
									' colours gives a plain white background.
									colColor = Color.White
								End If
								If Not IsDBNull(SqlReader("color2")) Then
									colColor2 = Color.FromArgb(CInt(SqlReader("color2")))
								Else
									colColor2 = Color.White
								End If
								' Both colours are passed along with the stored GradientType plus
								' one. The two branches above ensure that neither colour is left
								' unset.
								viewMAXDrawing.ChangeColor(graTemplate, rcTemplate, colColor, colColor2, CInt(SqlReader("GradientType")) + 1)
							ElseIf CInt(SqlReader("BackGroundType")) = viewMAXDrawing.BackGroundColor.vmImage Then
								Dim imageByte8() As Byte
								Dim oBit As Bitmap
								' fullimage is decoded and stretched over the whole template
								' rectangle, ignoring its aspect ratio.
								imageByte8 = SqlReader("fullimage")
								oBit = New Bitmap(New System.IO.MemoryStream(imageByte8))
								graTemplate.DrawImage(oBit, rcTemplate)
								oBit.Dispose()
							ElseIf CInt(SqlReader("BackGroundType")) = viewMAXDrawing.BackGroundColor.vmTexture Then
								Dim myStream As IO.MemoryStream
								Dim myBrush As System.Drawing.TextureBrush
								Dim TemplateByte() As Byte
								' smallimage becomes a texture brush, so the image is tiled over
								' the rectangle at its own size rather than stretched.
								TemplateByte = SqlReader("smallimage")
								myStream = New IO.MemoryStream(TemplateByte)
								Dim imgTexture As Image = Image.FromStream(myStream)
								myBrush = New TextureBrush(imgTexture)
								imgTexture.Dispose()
								myStream.Close()
								graTemplate.FillRectangle(myBrush, rcTemplate)
								myBrush.Dispose()
							End If

							'ADD SCREEN TEMPLATE PICTURES
							GetDefaultTemplatePic(intTemplateID, graTemplate)

							'ADD SCREEN TEMPLATE TEXT
							Dim strText As String
							' Returns "Default Picture " when the template has at least one text
							' field, otherwise an empty string. The value becomes the stored image
							' name.
							strText = GetDefaultTemplateText(intTemplateID, intRoomID, graTemplate)

							'ADD DEMO TEXT IF UNLICENSED
							If mLicenseValid = False Then
								' The demo overlay is drawn before rotation, so it turns with the
								' rest of the screen.
								graTemplate = viewMAXDrawing.WriteDemoText(mModule, mDBConnection, graTemplate, New Rectangle(0, 0, bmpTemplate.Width, bmpTemplate.Height))
							End If

							'ROTATE SCREEN (set to height x width)
							If mRotate = viewMAXDrawing.Rotate.vmRotate000 Then
								bmpTemplate.RotateFlip(System.Drawing.RotateFlipType.RotateNoneFlipNone)
							ElseIf mRotate = viewMAXDrawing.Rotate.vmRotate090 Then
								bmpTemplate.RotateFlip(System.Drawing.RotateFlipType.Rotate90FlipNone)
							ElseIf mRotate = viewMAXDrawing.Rotate.vmRotate180 Then
								bmpTemplate.RotateFlip(System.Drawing.RotateFlipType.Rotate180FlipNone)
							ElseIf mRotate = viewMAXDrawing.Rotate.vmRotate270 Then
								bmpTemplate.RotateFlip(System.Drawing.RotateFlipType.Rotate270FlipNone)
							End If

							'ADD STATUS LED
							mStatusLEDColor = CLng(SqlReader("StatusLEDColor"))
							mStatusLEDLevel = CInt(SqlReader("StatusLEDLevel"))

							'GET GREYSCALE
							If mProtocol = 3 Or mProtocol = 5 Then
								bmpTemplate = viewMAXDrawing.ConvertToBitmap(bmpTemplate, mBrightness)
							End If

							'ADD IMAGE TO FTPUPLOAD
							mJobID = AddDefaulImageToDB(bmpTemplate, strText)

							bmpTemplate.Dispose()
							graTemplate.Dispose()
						End If
					End Using
				End Using
			End Using

		Catch ex As Exception
			' Any exception while drawing ends this screen without a job; the Finally block still
			' releases the bitmap and the graphics.
			Console.WriteLine(ex.ToString)
			viewMAXLog.WriteToLog(mModule, mDBConnection, "ERROR > " & ex.ToString)
		Finally
			If graTemplate IsNot Nothing Then graTemplate.Dispose()
			If bmpTemplate IsNot Nothing Then bmpTemplate.Dispose()
		End Try

	End Sub

	''' ************************************************************************************************
	''' <summary>
	''' Add Default Template Text
	''' </summary>
	''' <param name="intTemplateID"></param>
	''' <param name="intRoomID"></param>
	''' <param name="objGraphic"></param>
	''' ************************************************************************************************
	Private Shared Function GetDefaultTemplateText(ByVal intTemplateID As Integer, ByVal intRoomID As Integer, ByVal objGraphic As Graphics) As String

		' Stays empty when the template has no text fields, or when the first field fails before
		' this is set. Otherwise each row sets it to the same fixed name.
		Dim strOutput As String = ""

		Dim strMovieLocation As String = ""
		Dim strNextEventsOfDay As String = ""
		Dim strSQL As String

		Try
			Using SQLConnection = New SqlClient.SqlConnection(mDBConnection)
				SQLConnection.Open()

				strSQL = "select "
				strSQL &= "NVTempText.name, DefValue, Xval, YVal, bcolor, "
				strSQL &= "fcolor, Width, Height, fontsize, fontname, fontstyle, TextAlign "
				strSQL &= "from NVTempText "
				strSQL &= "where NVTemplateID = @TemplateID "
				' Fields are drawn in ID order, so a later field that overlaps an earlier one
				' paints over it.
				strSQL &= "order by ID "

				Using SqlCmd = New SqlClient.SqlCommand(strSQL, SQLConnection)
					SqlCmd.Parameters.Add(New SqlParameter("@TemplateID", SqlDbType.Int)).Value = intTemplateID
					Using SqlReader = SqlCmd.ExecuteReader

						' The whole loop sits in one Try, so an exception in any field, such as an
						' unknown font style name, stops all remaining fields.
						While SqlReader.Read
							strOutput = "Default Picture "

							'GET TEMPLATEDATA
							Dim colFG, colBG As Color
							' fcolor and bcolor are ARGB integers; a NULL in either throws on
							' CInt.
							colFG = Color.FromArgb(CInt(SqlReader("fcolor")))
							colBG = Color.FromArgb(CInt(SqlReader("bcolor")))

							Dim bruFG As New SolidBrush(colFG)
							Dim bruBG As New SolidBrush(colBG)

							Dim strFontName As String = CStr(SqlReader("fontname"))
							Dim intFontSize As Integer = CInt(SqlReader("fontsize"))
							' fontstyle holds enum names as text, for example "Bold" or "Bold,
							' Italic", which Enum.Parse turns into the FontStyle flags.
							Dim fsyFontStyle As FontStyle = CType(System.Enum.Parse(GetType(FontStyle), CStr(SqlReader("fontstyle"))), Drawing.FontStyle)

							Dim fnt As New Font(strFontName, intFontSize, fsyFontStyle)

							objGraphic.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic

							' Protocols 3 and 5 get hard-edged, one-bit text, matching the
							' conversion applied to those protocols after drawing.
							If mProtocol = 3 Or mProtocol = 5 Then
								objGraphic.SmoothingMode = Drawing2D.SmoothingMode.None
								objGraphic.TextRenderingHint = System.Drawing.Text.TextRenderingHint.SingleBitPerPixelGridFit
							Else
								objGraphic.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
								objGraphic.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit
							End If

							Dim intDrawHeight As Integer = CInt(SqlReader("Height"))
							Dim intDrawWidth As Integer = CInt(SqlReader("Width"))
							Dim intDrawXval As Integer = CInt(SqlReader("xval"))
							Dim intDrawYval As Integer = CInt(SqlReader("yval"))


							' The field box from the template. Tokens below may set it to empty to
							' suppress text, or shrink it to fit a static image.
							Dim rct As New RectangleF(intDrawXval, intDrawYval, intDrawWidth, intDrawHeight)

							Dim strformat As New System.Drawing.StringFormat

							' The nine TextAlign values are split into a horizontal part here and
							' a vertical part in the second Select. A value outside the nine
							' leaves StringFormat's default Near alignment.
							Select Case CInt(SqlReader("TextAlign"))
								Case viewMAXDrawing.Align.vmTopLeft, _
									viewMAXDrawing.Align.vmMiddleLeft, _
									viewMAXDrawing.Align.vmBottomLeft
									strformat.Alignment = StringAlignment.Near
								Case viewMAXDrawing.Align.vmTopCenter, _
									viewMAXDrawing.Align.vmMiddleCenter, _
									viewMAXDrawing.Align.vmBottomCenter
									strformat.Alignment = StringAlignment.Center
								Case viewMAXDrawing.Align.vmTopRight, _
									viewMAXDrawing.Align.vmMiddleRight, _
									viewMAXDrawing.Align.vmBottomRight
									strformat.Alignment = StringAlignment.Far
							End Select
							Select Case CInt(SqlReader("TextAlign"))
								Case viewMAXDrawing.Align.vmTopLeft, _
									viewMAXDrawing.Align.vmTopCenter, _
									viewMAXDrawing.Align.vmTopRight
									strformat.LineAlignment = StringAlignment.Near
								Case viewMAXDrawing.Align.vmMiddleLeft, _
									viewMAXDrawing.Align.vmMiddleCenter, _
									viewMAXDrawing.Align.vmMiddleRight
									strformat.LineAlignment = StringAlignment.Center
								Case viewMAXDrawing.Align.vmBottomLeft, _
									viewMAXDrawing.Align.vmBottomCenter, _
									viewMAXDrawing.Align.vmBottomRight
									strformat.LineAlignment = StringAlignment.Far
							End Select
							' FitBlackBox lets glyphs overhang the layout rectangle instead of
							' being clipped to it.
							strformat.FormatFlags = StringFormatFlags.FitBlackBox

							'REPLACE VALUE
							Dim strFormula As String = SqlReader("DefValue").ToString

							'CONDITION - NO MOVIES
							If InStr(strFormula, "{$Movie}") > 0 Then
								strFormula = strFormula.Replace("{$Movie}", "")
								rct = Nothing
							End If

							'CONDITION - NO ERROR MSG
							If InStr(strFormula, "{$Error}") > 0 Then
								strFormula = strFormula.Replace("{$Error}", "")
							End If

							'CONDITION - GET STATUSLED VALUE
							If InStr(strFormula, "{$StatusLED(#") > 0 Then
								' Extracts the text after "{$StatusLED(#" up to the next ")". For
								' "X{$StatusLED(#abc)}" the token starts at 2 and the text at 2 +
								' 13 = 15; ")" is at 18, so the length is 18 - 2 - 13 = 3 and the
								' result is "abc". The whole token is then removed.
								strStatusLED = Mid(strFormula, CInt(InStr(strFormula, "{$StatusLED(#") + 13), CInt(InStr(InStr(strFormula, "{$StatusLED(#"), strFormula, ")") - InStr(strFormula, "{$StatusLED(#") - 13))
								strFormula = strFormula.Replace("{$StatusLED(#" & strStatusLED & ")}", "")
							End If

							'CONDITION - GET MOVIE VALUE
							If InStr(strFormula, "{$Movie(") > 0 Then
								' Uses the same extraction with the 8-character "{$Movie(": for
								' "{$Movie(clip)}" the start is 1 + 8 = 9 and the length is 13 - 1
								' - 8 = 4, giving "clip". The field's box becomes the movie's
								' position and size, and "STOP" creates a movie job with an empty
								' location and zero geometry.
								strMovieLocation = Mid(strFormula, CInt(InStr(strFormula, "{$Movie(") + 8), CInt(InStr(InStr(strFormula, "{$Movie("), strFormula, ")") - InStr(strFormula, "{$Movie(") - 8))
								If strMovieLocation = "STOP" Then
									AddDefaultMovieToDB(mTerminalID, "", 0, 0, 0, 0)
								Else
									AddDefaultMovieToDB(mTerminalID, strMovieLocation, intDrawHeight, intDrawWidth, intDrawXval, intDrawYval)
								End If

								strFormula = strFormula.Replace("{$Movie(" & strMovieLocation & ")}", "")
							End If

							'CONDITION - GET NEXT EVENT OF DAY
							If InStr(strFormula, "{$Next1EventOfDay}") > 0 Then
								objGraphic.FillRectangle(bruBG, rct)
								strNextEventsOfDay = GetDefaultNextEventOfDay(mModule)
								strFormula = strFormula.Replace("{$Next1EventOfDay}", strNextEventsOfDay)
							End If

							' strNextEventsOfDay is declared outside the row loop, so a headline
							' token depends on a {$Next1EventOfDay} in the same or an earlier
							' field. If there is an event, the token becomes the text inside its
							' parentheses; if not, the token is removed.
							If strNextEventsOfDay <> "" Then
								'CONDITION - GET NEXT EVENT OF DAY
								If InStr(strFormula, "{$Next2EventHeadline(") > 0 Then
									objGraphic.FillRectangle(bruBG, rct)
									Dim strEventHeadline As String
									' The prefix "{$Next2EventHeadline(" is 21 characters long,
									' hence the 21 in both offsets.
									strEventHeadline = Mid(strFormula, CInt(InStr(strFormula, "{$Next2EventHeadline(") + 21), CInt(InStr(InStr(strFormula, "{$Next2EventHeadline("), strFormula, ")") - InStr(strFormula, "{$Next2EventHeadline(") - 21))
									strFormula = strFormula.Replace("{$Next2EventHeadline(" & strEventHeadline & ")}", strEventHeadline)
								End If
							Else
								'CONDITION - GET NEXT EVENT OF DAY WITHOUT STRING
								If InStr(strFormula, "{$Next2EventHeadline(") > 0 Then
									objGraphic.FillRectangle(bruBG, rct)
									Dim strEventHeadline As String
									strEventHeadline = Mid(strFormula, CInt(InStr(strFormula, "{$Next2EventHeadline(") + 21), CInt(InStr(InStr(strFormula, "{$Next2EventHeadline("), strFormula, ")") - InStr(strFormula, "{$Next2EventHeadline(") - 21))
									strFormula = strFormula.Replace("{$Next2EventHeadline(" & strEventHeadline & ")}", "")
								End If
							End If

							'CONDITION - GET DAILY EVENT LIST
							If InStr(strFormula, "{$ListOfDailyEvents}") > 0 Then
								' The background is cleared first, then the token becomes one line
								' for each remaining event today.
								objGraphic.FillRectangle(bruBG, rct)
								strFormula = strFormula.Replace("{$ListOfDailyEvents}", GetDefaultDailyEventList(mModule))

								'CALCULATE LINES NUMBER
								While fnt.GetHeight * intDailyEvents > rct.Height
									intFontSize -= 1
									fnt.Dispose()
									fnt = New Font(strFontName, intFontSize, fsyFontStyle)
								End While
								' The event list is bottom-aligned whatever TextAlign says.
								strformat.LineAlignment = StringAlignment.Far

							End If

							'ADD STATIC IMAGE
							If InStr(strFormula, "{StaticImage}") > 0 Then
								' The token has no "$". Without a loaded static image, only the
								' token is removed and the field's text is drawn as usual.
								If Not bytStaticImage Is Nothing Then
									'CREATE BRUSH TO ERASE BACKGROUND
									objGraphic.FillRectangle(bruBG, rct)

									'ADD PICTURE
									Dim bmpTempImage As Bitmap, dblImageHeight, dblImageWidth As Double

									' DRAW IMAGE
									bmpTempImage = New Bitmap(New System.IO.MemoryStream(bytStaticImage))

									'RESIZE IMAGE 
									dblImageWidth = bmpTempImage.Width / rct.Width
									dblImageHeight = bmpTempImage.Height / rct.Height
									' Scales the picture to fit the box, keeping its aspect ratio
									' and centring it on the other axis. A 400 x 100 image in a
									' 200 x 200 box gives ratios 2 and 0.5, so the height becomes
									' 100 / 2 = 50 and the top moves down by (200 - 50) / 2 = 75.
									If dblImageWidth > dblImageHeight Then
										rct.Y = rct.Y + (rct.Height - CInt(bmpTempImage.Height / dblImageWidth)) / 2
										rct.Height = CInt(bmpTempImage.Height / dblImageWidth)
									Else
										rct.X = rct.X + (rct.Width - CInt(bmpTempImage.Width / dblImageHeight)) / 2
										rct.Width = CInt(bmpTempImage.Width / dblImageHeight)
									End If

									'DRAW IMAGE
									objGraphic.DrawImage(bmpTempImage, rct)
									' rct now holds the shrunk image box, so the final fill and
									' text draw for this field use that smaller area.
									bmpTempImage.Dispose()
								End If

								strFormula = strFormula.Replace("{StaticImage}", "")
							End If

							'CONDITION - GET DAILY TIMELINE
							If InStr(strFormula, "{$Timeline}") > 0 Then
								strFormula = strFormula.Replace("{$Timeline}", "")
								rct = Nothing
								' The timeline is drawn from the integer field geometry, and rct
								' was cleared so no text is drawn for this field.
								CreateDefaultDailyTimeLine(mModule, mDBConnection, objGraphic, intDrawXval, intDrawYval, intDrawWidth, intDrawHeight, colFG, colBG, bruFG, bruBG, strFontName, fsyFontStyle, mDefaultStartTime, mDefaultEndTime)
							End If

							'CONDITION - NO QRCODE
							If InStr(strFormula, "{$QRCode}") > 0 Then
								' A bare {$QRCode} only clears the field area; the rest of the
								' field's text is still drawn after the token is removed.
								objGraphic.FillRectangle(bruBG, rct)
								strFormula = strFormula.Replace("{$QRCode}", "")
							End If

							'CONDITION - GET QRCODE IMAGE
							If InStr(strFormula, "{$QRCode(") > 0 Then
								' If a closing parenthesis follows, the area is cleared and the
								' whole "{$QRCode(...)}" token, including its 9-character prefix,
								' is removed. Otherwise the field text is replaced by an error
								' message.
								If InStr(InStr(strFormula, "{$QRCode("), strFormula, ")") > 0 Then
									objGraphic.FillRectangle(bruBG, rct)
									Dim strCode As String
									strCode = Mid(strFormula, CInt(InStr(strFormula, "{$QRCode(") + 9), CInt(InStr(InStr(strFormula, "{$QRCode("), strFormula, ")") - InStr(strFormula, "{$QRCode(") - 9))
									strFormula = strFormula.Replace("{$QRCode(" & strCode & ")}", "")
								Else
									strFormula = "Wrong QRCode syntax"
								End If
							End If

							'CLEAN UP FORMULA
							If Not SqlReader("defvalue").ToString.StartsWith("Text") Then
								' Tests the original DefValue, not the edited formula. Fields
								' whose formula starts with "Text" skip substitution, so their
								' "#", "<br>" and room tokens stay as written.
								strFormula = UpdateDefaultTextFormulas(mTerminalID, strFormula)
							End If

							'ADD TEXT
							If Not rct = Nothing Then
								'CREATE BRUSH TO ERASE BACKGROUND
								objGraphic.FillRectangle(bruBG, rct)
								' Reached only when no token emptied the rectangle. The box was
								' just filled with the background colour, so the text always sits
								' on a solid area.
								objGraphic.DrawString(strFormula, fnt, bruFG, rct, strformat)
							End If
							' The field's font, brushes and format are released before the next
							' row.
							fnt.Dispose()
							bruFG.Dispose()
							bruBG.Dispose()
							strformat.Dispose()
						End While
					End Using
				End Using
			End Using

		Catch ex As Exception
			Console.WriteLine(ex.ToString)
			viewMAXLog.WriteToLog(mModule, mDBConnection, "ERROR > " & ex.ToString)
		End Try

		Return strOutput

	End Function

	''' ************************************************************************************************
	''' <summary>
	''' GetDefaultNextEventOfDay
	''' </summary>
	''' <param name="viewMAXModule"></param>
	''' ************************************************************************************************
	Private Shared Function GetDefaultNextEventOfDay(ByVal viewMAXModule As String) As String

		Dim strOutput As String = ""
		' This function leaves the count at 0; only GetDefaultDailyEventList counts rows.
		intDailyEvents = 0

		Try
			Dim strSQL As String
			Using SQLConnection = New SqlClient.SqlConnection(mDBConnection)
				SQLConnection.Open()

				strSQL = "select "
				strSQL &= "NVRoom.ID RoomID, NVRoom.Name RoomName, NVRoom.Description RoomText, "
				strSQL &= "NVInfoBoard.ID InfoBoardID, NVInfoBoard.NVTemplateID TemplateID, "
				strSQL &= "RoomDisplayText, RoomDisplayText2, RoomDisplayText3, "
				strSQL &= "DateTime_From, EventDtTime_From, EventDtTime_To "
				strSQL &= "from NVInfoBoard "
				strSQL &= "inner join NVRoom "
				strSQL &= "on NVInfoBoard.NVRoomID = NVRoom.ID "
				strSQL &= "inner join NVTerminal "
				strSQL &= "on NVRoom.ID = NVTerminal.NVRoomID "
				strSQL &= "where (NVTerminal.ID = @TerminalID "
				' Covers events in the terminal's room and in the rooms of terminals whose parent
				' is this terminal.
				strSQL &= "or NVTerminal.NVParentTerminalID = @TerminalID) "
				' Style 112 keeps only today's events. Style 120 compares as text against
				' @StartDate, which orders the same way as the time because the layout is
				' fixed-width with the largest unit first.
				strSQL &= "and convert(varchar,Datetime_From,112) = Convert(varchar, getdate(), 112) "
				strSQL &= "and convert(varchar,Datetime_From,120) > @StartDate "
				strSQL &= "order by DateTime_From asc"

				Using SqlCmd = New SqlClient.SqlCommand(strSQL, SQLConnection)
					SqlCmd.Parameters.Add(New SqlParameter("@TerminalID", SqlDbType.Int)).Value = mTerminalID
					' The .NET format string produces the same layout as style 120, which the text
					' comparison relies on. The comparison is strict, so an event starting exactly
					' at mStartDate is excluded.
					SqlCmd.Parameters.Add(New SqlParameter("@StartDate", SqlDbType.VarChar, 19)).Value = Format(mStartDate, "yyyy-MM-dd HH:mm:ss")
					Using SqlReader = SqlCmd.ExecuteReader

						' Only the earliest matching event is used: start, " - ", end, " h",
						' spaces, a tab, the display text, spaces and a tab. Times follow the
						' current culture's short time pattern.
						If SqlReader.Read Then
							strOutput &= Format(TimeValue(SqlReader("EventDtTime_From").ToString), "t") & " - "
							strOutput &= Format(TimeValue(SqlReader("EventDtTime_To").ToString), "t") & " h   " & vbTab
							strOutput &= SqlReader("RoomDisplayText").ToString & "   " & vbTab
						End If
					End Using
				End Using
			End Using

		Catch ex As Exception
			Console.WriteLine(ex.ToString)
			viewMAXLog.WriteToLog(mModule, mDBConnection, "ERROR > " & ex.ToString)
		End Try

		Return strOutput

	End Function

	''' ************************************************************************************************
	''' <summary>
	''' GetDefaultDailyEventList
	''' </summary>
	''' <param name="viewMAXModule"></param>
	''' ************************************************************************************************
	Private Shared Function GetDefaultDailyEventList(ByVal viewMAXModule As String) As String

		Dim strOutput As String = ""
		' Counted again below for each row, so it equals the number of lines in the result.
		intDailyEvents = 0

		Try
			Dim strSQL As String
			Using SQLConnection = New SqlClient.SqlConnection(mDBConnection)
				SQLConnection.Open()

				strSQL = "select "
				strSQL &= "NVRoom.ID RoomID, NVRoom.Name RoomName, NVRoom.Description RoomText, "
				strSQL &= "NVInfoBoard.ID InfoBoardID, NVInfoBoard.NVTemplateID TemplateID, "
				strSQL &= "RoomDisplayText, RoomDisplayText2, RoomDisplayText3, "
				strSQL &= "DateTime_From, EventDtTime_From, EventDtTime_To "
				strSQL &= "from NVInfoBoard "
				strSQL &= "inner join NVRoom "
				strSQL &= "on NVInfoBoard.NVRoomID = NVRoom.ID "
				strSQL &= "inner join NVTerminal "
				strSQL &= "on NVRoom.ID = NVTerminal.NVRoomID "
				strSQL &= "where (NVTerminal.ID = @TerminalID "
				strSQL &= "or NVTerminal.NVParentTerminalID = @TerminalID) "
				strSQL &= "and CONVERT(varchar,Datetime_From,112) = Convert(varchar, getdate(), 112) "
				strSQL &= "and convert(varchar,DateTime_From,120) > @StartDate "
				strSQL &= "order by DateTime_From asc"

				Using SqlCmd = New SqlClient.SqlCommand(strSQL, SQLConnection)
					SqlCmd.Parameters.Add(New SqlParameter("@TerminalID", SqlDbType.Int)).Value = mTerminalID
					SqlCmd.Parameters.Add(New SqlParameter("@StartDate", SqlDbType.VarChar, 19)).Value = Format(mStartDate, "yyyy-MM-dd HH:mm:ss")
					Using SqlReader = SqlCmd.ExecuteReader

						' Each event adds one line ending with a line feed, so the count matches
						' the line count that the caller's font-shrinking loop depends on.
						While SqlReader.Read
							intDailyEvents += 1
							strOutput &= Format(TimeValue(SqlReader("EventDtTime_From").ToString), "t") & " - "
							strOutput &= Format(TimeValue(SqlReader("EventDtTime_To").ToString), "t") & " h   " & vbTab
							strOutput &= SqlReader("RoomDisplayText").ToString & "   " & vbTab
							strOutput &= SqlReader("RoomDisplayText2").ToString & vbLf
						End While
						SqlReader.Close()
					End Using
				End Using
			End Using

		Catch ex As Exception
			Console.WriteLine(ex.ToString)
			viewMAXLog.WriteToLog(mModule, mDBConnection, "ERROR > " & ex.ToString)
		End Try

		Return strOutput

	End Function

	''' ************************************************************************************************
	''' <summary>
	''' Create daily time line
	''' </summary>
	''' <param name="viewMAXModule"></param>
	''' <param name="strDBConnection"></param>
	''' <param name="objgraphic"></param>
	''' <param name="intX"></param>
	''' <param name="intY"></param>
	''' <param name="intWidth"></param>
	''' <param name="intHeight"></param>
	''' <param name="colFG"></param>
	''' <param name="colBG"></param>
	''' <param name="bruFGColor"></param>
	''' <param name="bruBGColor"></param>
	''' <param name="strFontName"></param>
	''' <param name="fsyGrid"></param>
	''' <param name="dblDefaultStartTime"></param>
	''' <param name="dblDefaultEndTime"></param>
	''' ************************************************************************************************
	Private Shared Sub CreateDefaultDailyTimeLine(ByVal viewMAXModule As String, _
	 ByVal strDBConnection As String, _
	ByRef objgraphic As Graphics, _
	ByVal intX As Integer, _
	ByVal intY As Integer, _
	ByVal intWidth As Integer, _
	ByVal intHeight As Integer, _
	ByVal colFG As Drawing.Color, _
	ByVal colBG As Drawing.Color, _
	ByVal bruFGColor As Drawing.Brush, _
	ByVal bruBGColor As Drawing.Brush, _
	ByVal strFontName As String, _
	ByVal fsyGrid As Drawing.FontStyle, _
	ByVal dblDefaultStartTime As Double, _
	ByVal dblDefaultEndTime As Double)

		Dim rect As Rectangle
		Dim br As Drawing.Brush
		Dim colBar As Drawing.Color

		Try

			' INITIALIZE
			Dim intIndex As Integer
			' intHeight / 3.6 sets the height of the band above and below the bar and of the
			' hour-label row. For intHeight 72, each band is 20 pixels and the bar is 72 - 40 = 32
			' pixels tall.
			Dim dblPixel As Double = 3.6
			intIndex = 0

			'CALCULATE TIMELINE WIDHT
			Dim intBarWidth As Integer, intLeft As Integer
			' Whole hours shown, for example 18 - 8 = 10; the Double difference is rounded to
			' Integer. Equal start and end hours make the divisions below fail, and the Catch then
			' ends the drawing.
			Dim intDefaultHours As Integer = dblDefaultEndTime - dblDefaultStartTime
			' SET WIDTH USED FOR BARS TO A MULTIPLE OF intDefaultHours and 4
			intBarWidth = Int(intWidth / (intDefaultHours * 4)) * (intDefaultHours * 4)
			' CALCULATE BORDER WIDTH
			intLeft = intX + CInt((intWidth - intBarWidth) / 2)

			' With intWidth 500 and 10 hours there are 40 quarter-hour slots. Int(500 / 40) * 40 =
			' 480 pixels of bar, each slot 12 pixels wide, and intLeft = intX + 10 centres the bar
			' in the field.
			rect.X = intLeft
			rect.Y = intY
			rect.Height = intHeight
			rect.Width = intBarWidth
			' A translucent (alpha 20) version of the foreground colour is used both for the whole
			' bar and for each event. Event spans therefore look darker than the empty bar, and
			' overlapping events darker still.
			br = New SolidBrush(Color.FromArgb(20, colFG))

			rect.X = intLeft
			rect.Y = CInt(intHeight / dblPixel) + intY
			rect.Height = intHeight - (2 * CInt(intHeight / dblPixel))
			rect.Width = intBarWidth
			' Paints the empty bar between the two bands across the full bar width.
			objgraphic.FillRectangle(br, rect)

			' Hour labels must fit within this height, the same band height as above.
			Dim intHeightGrid As Integer = Int(intHeight / dblPixel)
			'CALCULATE GRID WIDHT MAGIC
			Dim intGrid As Integer = CInt(intBarWidth / intDefaultHours)

			'CREATE TIMEPASS LINES
			Dim obFormat As New System.Drawing.StringFormat
			obFormat.Alignment = StringAlignment.Center
			obFormat.LineAlignment = StringAlignment.Center
			obFormat.FormatFlags = StringFormatFlags.FitBlackBox

			' CREATE FONT SIZE AND FONT
			Dim intFontHeight As Integer = CInt(intBarWidth / 75)
			Dim fntGrid As New Font(strFontName, intFontHeight, fsyGrid)

			Dim intXEndTime As Integer = 0, intYEndTime As Integer = 0

			Using SQLConnection = New SqlClient.SqlConnection(mDBConnection)
				SQLConnection.Open()

				Dim strSQL As String
				strSQL = "select "
				strSQL &= "RoomDisplayText, "
				strSQL &= "EventDtTime_From, EventDtTime_To "
				strSQL &= "from NVInfoBoard "
				strSQL &= "inner join NVRoom "
				strSQL &= "on NVInfoBoard.NVRoomID = NVRoom.ID "
				strSQL &= "inner join NVTerminal "
				strSQL &= "on NVRoom.ID = NVTerminal.NVRoomID "
				strSQL &= "where (NVTerminal.ID = @TerminalID "
				strSQL &= "or NVTerminal.NVParentTerminalID = @TerminalID) "
				strSQL &= "and CONVERT(varchar,Datetime_From,112) = Convert(varchar, getdate(), 112) "
				' Unlike the event lists, this query has no start-time limit, so all of today's
				' events appear on the timeline.
				strSQL &= "order by DateTime_From asc"

				Using SqlCmd = New SqlClient.SqlCommand(strSQL, SQLConnection)
					SqlCmd.Parameters.Add(New SqlParameter("@TerminalID", SqlDbType.Int)).Value = mTerminalID
					Using SqlReader = SqlCmd.ExecuteReader

						While SqlReader.Read
							' Start and end are rounded down to the quarter hour, so 9:37 becomes
							' 9:30 and every span begins and ends on a slot line.
							Dim starttime As DateTime = CDate(Hour(CDate(SqlReader("EventDtTime_From"))) & ":" & 15 * Int(Minute(CDate(SqlReader("EventDtTime_From"))) / 15))
							Dim endtime As DateTime = CDate(Hour(CDate(SqlReader("EventDtTime_To"))) & ":" & 15 * Int(Minute(CDate(SqlReader("EventDtTime_To"))) / 15))

							' Events running past the end hour are cut off at that hour.
							If endtime > TimeValue(CStr(dblDefaultEndTime) & ":00:00") Then
								endtime = TimeValue(CStr(dblDefaultEndTime) & ":00:00")
							End If

							' Offset in quarter-hour slots from the start hour. With a start hour
							' of 8, an event at 9:30 is 90 / 15 = 6 slots in, so at 12 pixels per
							' slot it begins 72 pixels right of intLeft. Events starting before
							' the start hour are clipped to slot 0.
							Dim intOffSet As Double = DateDiff(DateInterval.Minute, TimeValue(CStr(dblDefaultStartTime) & ":00:00"), starttime) / 15

							If intOffSet < 0 Then
								intOffSet = 0
								starttime = TimeValue(CStr(dblDefaultStartTime) & ":00:00")
							End If

							rect.X = intOffSet * CInt(intBarWidth / (intDefaultHours * 4)) + intLeft
							rect.Y = CInt(intHeight / dblPixel) + intY
							rect.Height = intHeight - (2 * CInt(intHeight / dblPixel))
							' Width is the number of slots times the slot width: 9:30 to 10:45 is
							' 75 / 15 = 5 slots, or 60 pixels.
							rect.Width = CInt(DateDiff(DateInterval.Minute, starttime, endtime) / 15 * CInt(intBarWidth / (intDefaultHours * 4)))

							objgraphic.FillRectangle(br, rect)
						End While
					End Using
				End Using
			End Using


			'CHECK IF GRID TEXT FITS HEIGHT
			While fntGrid.GetHeight > intHeightGrid
				intFontHeight = intFontHeight - 1
				fntGrid = New Font(strFontName, intFontHeight, fsyGrid)
			End While

			' Labels and hour lines are drawn only for inner hours; the bar's own edges mark the
			' start and end hours.
			For intIndex = 1 To intDefaultHours - 1

				Dim p1 As New Pen(bruFGColor)
				' Each label box is one hour wide and starts half an hour left of its line, so
				' centred text sits over the line. In the example, hour 1's box starts at 48 - 24
				' = 24 and is centred at 48.
				intXEndTime = intIndex * intGrid - CInt(intBarWidth / (intDefaultHours * 2)) + intLeft
				intYEndTime = intY

				Dim rctGrid As New RectangleF(intXEndTime, intYEndTime, intGrid, intHeightGrid)

				' Label text is two digits plus ":00". With start 8, index 1 gives Right("09", 2)
				' = "09", and index 5 gives "13:00".
				objgraphic.DrawString(Right("0" & (dblDefaultStartTime + intIndex).ToString, 2) & ":00", fntGrid, bruFGColor, rctGrid, obFormat)
				' The hour line runs from the bottom of the top band to the top of the bottom
				' band, so it crosses only the bar.
				Dim pS As New PointF(CSng(intIndex * CInt(intBarWidth / intDefaultHours) + intLeft), CInt(intHeight / dblPixel) + intYEndTime)
				Dim pE As New PointF(CSng(intIndex * CInt(intBarWidth / intDefaultHours) + intLeft), intHeight - CInt(intHeight / dblPixel) + intYEndTime)

				objgraphic.DrawLine(p1, pS, pE)
				p1.Dispose()
			Next

			' Quarter-hour lines use a stronger alpha of 70.
			colBar = Color.FromArgb(70, colFG)
			Dim py As New Pen(colBar)

			' Runs from 0 to intDefaultHours * 4 inclusive, so both bar edges get a line: 41 lines
			' for 10 hours.
			For intIndex = 0 To intDefaultHours * 4
				intXEndTime = intIndex * CInt(intBarWidth / (intDefaultHours * 4)) + intLeft
				Dim pbS As New PointF(CSng(intXEndTime), CInt(intHeight / dblPixel) + intY)
				Dim pbE As New PointF(CSng(intXEndTime), intHeight - CInt(intHeight / dblPixel) + intY)

				objgraphic.DrawLine(py, pbS, pbE)
			Next
			py.Dispose()

		Catch ex As Exception
			Console.WriteLine(ex.ToString)
			viewMAXLog.WriteToLog(mModule, mDBConnection, "ERROR > " & ex.ToString)
		End Try

	End Sub

	''' ************************************************************************************************
	''' <summary>
	''' ADD Template Pictures
	''' </summary>
	''' <param name="intTemplateID"></param>
	''' <param name="objGraphic"></param>
	''' ************************************************************************************************
	Private Shared Function GetDefaultTemplatePic(ByVal intTemplateID As Integer, ByVal objGraphic As Graphics) As String
		Dim strMyText As String = ""

		Try
			Using SQLConnection = New SqlClient.SqlConnection(mDBConnection)
				SQLConnection.Open()

				Dim strSQL As String = "select "
				strSQL &= "name,Xval,YVal,Width,Height,AutoSize,image "
				strSQL &= "image from NVTempPic "
				strSQL &= "where NVTemplateID = @TemplateID"

				Using SqlCmd = New SqlClient.SqlCommand(strSQL, SQLConnection)
					SqlCmd.Parameters.Add(New SqlParameter("@TemplateID", SqlDbType.Int)).Value = intTemplateID
					Using SqlReader = SqlCmd.ExecuteReader

						' Every picture of the template is drawn in row order. A NULL image or
						' geometry column throws and ends the remaining pictures.
						While SqlReader.Read
							Dim bmpImage As Bitmap
							Dim intDrawingHeight, intDrawingWidth, intDrawXval, intDrawYval As Integer
							Dim picFileBuffer() As Byte = CType(SqlReader("image"), Byte())
							Dim qMemoryStream As System.IO.MemoryStream = New IO.MemoryStream(picFileBuffer)
							bmpImage = New Bitmap(New System.IO.MemoryStream(picFileBuffer))
							qMemoryStream.Close()

							intDrawXval = CInt(SqlReader("Xval"))
							intDrawYval = CInt(SqlReader("yval"))
							intDrawingWidth = CInt(SqlReader("Width"))
							intDrawingHeight = CInt(SqlReader("Height"))

							' AutoSize NULL or 1 stretches the picture to the stored box, ignoring
							' its aspect ratio.
							If IsDBNull(SqlReader("AutoSize")) Then
								objGraphic.DrawImage(bmpImage, intDrawXval, intDrawYval, intDrawingWidth, intDrawingHeight)

							ElseIf CInt(SqlReader("AutoSize")) = 1 Then
								objGraphic.DrawImage(bmpImage, intDrawXval, intDrawYval, intDrawingWidth, intDrawingHeight)

							ElseIf CInt(SqlReader("AutoSize")) = 0 Then
								' AutoSize 0 scales down to fit the box, keeping the aspect ratio,
								' never enlarges, and anchors the picture at the box's top-left
								' corner.
								Dim intNewW, intNewH As Integer

								With bmpImage
									' Fits the height first, then the width. A 300 x 150 picture
									' in a 200 x 200 box keeps height 150; then width 300 > 200
									' gives height CInt(200 / 300 * 150) = 100 and width 200.
									If .Height > intDrawingHeight Then
										intNewH = intDrawingHeight
										intNewW = CInt((intDrawingHeight / .Height) * .Width)
									Else
										intNewH = .Height
										intNewW = .Width
									End If

									If intNewW > intDrawingWidth Then
										intNewH = CInt((intDrawingWidth / intNewW) * intNewH)
										intNewW = intDrawingWidth
									End If

									objGraphic.DrawImage(bmpImage, intDrawXval, intDrawYval, intNewW, intNewH)

								End With

							Else
								' Any other AutoSize value uses the same fit but centres the
								' result in the box; in the example above the top moves down by
								' (200 - 100) \ 2 = 50.
								Dim rct As Rectangle
								Dim intNewW, intNewH As Integer
								With bmpImage
									If .Height > intDrawingHeight Then
										intNewH = intDrawingHeight
										intNewW = CInt((intDrawingHeight / .Height) * .Width)
									Else
										intNewH = .Height
										intNewW = .Width
									End If

									If intNewW > intDrawingWidth Then
										intNewH = CInt((intDrawingWidth / intNewW) * intNewH)
										intNewW = intDrawingWidth
									End If

									rct = New Rectangle(intDrawXval + (intDrawingWidth - intNewW) \ 2, intDrawYval + (intDrawingHeight - intNewH) \ 2, intNewW, intNewH)

									objGraphic.DrawImage(bmpImage, rct)
								End With
							End If

							' Each picture's bitmap is released before the next row.
							bmpImage.Dispose()

						End While
					End Using
				End Using
			End Using

		Catch ex As Exception
			Console.WriteLine(ex.ToString)
			viewMAXLog.WriteToLog(mModule, mDBConnection, "ERROR > " & ex.ToString)
		End Try

		Return strMyText

	End Function

	''' ************************************************************************************************
	''' <summary>
	''' GetEncoderInfo
	''' </summary>
	''' <param name="mineType"></param>
	''' ************************************************************************************************
	Private Shared Function GetEncoderInfo(ByVal mineType As String) As ImageCodecInfo

		' Looks up an installed image encoder by MIME type and returns Nothing when none matches.
		' Errors go only to the console.
		Try
			Dim encoders As ImageCodecInfo()
			encoders = ImageCodecInfo.GetImageEncoders()
			Dim objImgEnc As ImageCodecInfo
			For Each objImgEnc In encoders
				If objImgEnc.MimeType = mineType Then
					Return objImgEnc
				End If
			Next

		Catch ex As Exception
			Console.WriteLine(ex.ToString)

		End Try

		Return Nothing

	End Function

	''' ************************************************************************************************
	''' <summary>
	''' Update Text Formula
	''' </summary>
	''' <param name="TerminalID"></param>
	''' <param name="DefaultText"></param>
	''' ************************************************************************************************
	Private Shared Function UpdateDefaultTextFormulas(ByVal TerminalID As Integer, ByVal DefaultText As String) As String

		' Returned empty when the terminal has no room row or the query fails, so the field then
		' draws an empty string.
		Dim strReturn As String = ""
		Dim strSQL As String

		Try
			Using SQLConnection = New SqlClient.SqlConnection(mDBConnection)
				SQLConnection.Open()

				strSQL = "select "
				strSQL &= "NVRoom.Name RoomName, NVRoom.Description RoomText, NVRoom.Symbol RoomSymbol, "
				strSQL &= "StaticField1, StaticField2, StaticField3, StaticField4, StaticField5 "
				strSQL &= "from "
				strSQL &= "NVRoom, NVTerminal "
				strSQL &= "where NVRoom.ID = NVTerminal.NVRoomID "
				strSQL &= "and NVTerminal.ID = @TerminalID"

				Using SqlCmd = New SqlClient.SqlCommand(strSQL, SQLConnection)
					SqlCmd.Parameters.Add(New SqlParameter("@TerminalID", SqlDbType.Int)).Value = TerminalID
					Using SqlReader = SqlCmd.ExecuteReader
						If SqlReader.Read Then

							' All "#" characters are stripped before any value is inserted, so a
							' "#" inside room texts or info texts survives.
							strReturn = DefaultText.Replace("#", "")

							' A "<br>" in the formula becomes a line feed for DrawString.
							strReturn = strReturn.Replace("<br>", vbLf)

							strReturn = strReturn.Replace("{RoomName}", SqlReader("RoomName").ToString)
							strReturn = strReturn.Replace("{RoomText}", SqlReader("RoomText").ToString)
							strReturn = strReturn.Replace("{RoomSymbol}", SqlReader("RoomSymbol").ToString)

							strReturn = strReturn.Replace("{StaticRoomText1}", SqlReader("StaticField1").ToString)
							strReturn = strReturn.Replace("{StaticRoomText2}", SqlReader("StaticField2").ToString)
							strReturn = strReturn.Replace("{StaticRoomText3}", SqlReader("StaticField3").ToString)
							strReturn = strReturn.Replace("{StaticRoomText4}", SqlReader("StaticField4").ToString)
							strReturn = strReturn.Replace("{StaticRoomText5}", SqlReader("StaticField5").ToString)

							' Dates use the current culture and the clock at rendering time, not
							' mStartDate.
							strReturn = strReturn.Replace("{$Today}", Now.ToShortDateString)
							strReturn = strReturn.Replace("{$Today(long)}", Now.ToLongDateString)

							' strInfoText was filled by GetInfoText for mStartDate. An entry left
							' as Nothing removes its token.
							strReturn = strReturn.Replace("{$InfoText1}", strInfoText(1))
							strReturn = strReturn.Replace("{$InfoText2}", strInfoText(2))
							strReturn = strReturn.Replace("{$InfoText3}", strInfoText(3))
							strReturn = strReturn.Replace("{$InfoText4}", strInfoText(4))
							strReturn = strReturn.Replace("{$InfoText5}", strInfoText(5))

							' Elements 0 to 2 map to the tokens numbered 1 to 3; a Nothing entry
							' removes the token.
							strReturn = strReturn.Replace("{$RoomDisplayText1}", mDefaultText(0))
							strReturn = strReturn.Replace("{$RoomDisplayText2}", mDefaultText(1))
							strReturn = strReturn.Replace("{$RoomDisplayText3}", mDefaultText(2))

							'SETS VARIABLES TO EMPTY STRING
							strReturn = strReturn.Replace("{$Movie}", "")
							strReturn = strReturn.Replace("{Logo}", "")
							strReturn = strReturn.Replace("{TimeFrom}", "")
							strReturn = strReturn.Replace("{TimeTo}", "")
							strReturn = strReturn.Replace("{DateFrom}", "")
							strReturn = strReturn.Replace("{DateTo}", "")

						End If
					End Using
				End Using
			End Using

		Catch ex As Exception
			Console.WriteLine(ex.ToString)
			viewMAXLog.WriteToLog(mModule, mDBConnection, "ERROR > " & ex.ToString)
		End Try

		Return strReturn

	End Function

	''' ************************************************************************************************
	''' <summary>
	''' Add DefaultImage to DB
	''' </summary>
	''' <param name="bmpTemp"></param>
	''' <param name="strImageName"></param>
	''' ************************************************************************************************
	Private Shared Function AddDefaulImageToDB(ByVal bmpTemp As Bitmap, ByVal strImageName As String) As Integer

		Try
			Dim strSQL As String
			Using qSQLConnection As New SqlClient.SqlConnection(mDBConnection)
				qSQLConnection.Open()

				Dim imageByte() As Byte
				Dim MemBmp As System.IO.MemoryStream
				Dim EncoderParms As EncoderParameters
				Dim Param As EncoderParameter
				Dim Info As ImageCodecInfo
				EncoderParms = New EncoderParameters(1)
				' JPEG quality comes from mQuality, and the encoder is looked up by MIME type.
				Param = New EncoderParameter(Encoder.Quality, mQuality)
				EncoderParms.Param(0) = Param
				Info = GetEncoderInfo("image/jpeg")
				MemBmp = New System.IO.MemoryStream
				' Encodes into memory so the bytes can go into the NVImages row.
				bmpTemp.Save(MemBmp, Info, EncoderParms)
				imageByte = MemBmp.ToArray
				MemBmp.Close()

				'ADD TO NVIMAGES TABLE
				strSQL = "insert "
				strSQL &= "into NVImages "
				strSQL &= "(NVTerminalID, NVInfoBoardID, Type, Image, Name) "
				strSQL &= "values "
				strSQL &= "(@NVTerminalID, @NVInfoBoardID, @Type, @Image, @Name); "
				' @@IDENTITY returns the last identity generated in this session, which gives the
				' new image's ID.
				strSQL &= "SELECT id FROM NVImages WHERE id = @@IDENTITY"

				Dim NVImageID As Integer
				Using qSQLCmd = New SqlClient.SqlCommand(strSQL, qSQLConnection)
					With qSQLCmd
						.Parameters.Add(New SqlParameter("@NVTerminalID", SqlDbType.Int)).Value = mTerminalID
						.Parameters.Add(New SqlParameter("@NVInfoBoardID", SqlDbType.Int)).Value = mInfoID
						.Parameters.Add(New SqlParameter("@Type", SqlDbType.Int)).Value = mTypeID
						.Parameters.Add(New SqlParameter("@Image", SqlDbType.Image)).Value = imageByte
						' The name passed in gets "(default)" appended.
						.Parameters.Add(New SqlParameter("@Name", SqlDbType.NVarChar, 255)).Value = strImageName & "(default)"
					End With
					NVImageID = CInt(qSQLCmd.ExecuteScalar)
				End Using

				'CREATE NEW ENTRY
				Dim strStatus As String
				' The job's status comes from CheckForExpiration for this terminal and mStartDate.
				strStatus = talvaTix.viewMAXEvent.EventDBTask.CheckForExpiration(mModule, mDBConnection, mTerminalID, mStartDate)

				strSQL = "insert "
				strSQL &= "into NVFTPUpload "
				strSQL &= "(DateTime_From, RecurrentDay, ParentID, NVTerminalID, Type, "
				strSQL &= "NVImageID, NVInfoBoardID, Status, Note, StatusLEDColor, StatusLEDLevel, Counter, ParameterXML) "
				strSQL &= "values "
				strSQL &= "(@DateTime_From, @RecurrentDay, @ParentID, @NVTerminalID, @Type, "
				strSQL &= "@NVImageID, @NVInfoBoardID, @Status, @Note, @StatusLEDColor, @StatusLEDLevel, @Counter, @ParameterXML)"
				' The job links the image, the template's LED values and strParameterXML, and its
				' Counter starts at 0.
				strSQL &= "SELECT id FROM NVFTPUpload WHERE id = @@IDENTITY"

				Dim NVFTPID As Integer
				Using qSQLCmd = New SqlClient.SqlCommand(strSQL, qSQLConnection)

					With qSQLCmd
						.Parameters.Add(New SqlParameter("@DateTime_From", SqlDbType.DateTime, 8)).Value = mStartDate
						.Parameters.Add(New SqlParameter("@RecurrentDay", SqlDbType.VarChar, 20)).Value = mRecurrentDays
						.Parameters.Add(New SqlParameter("@ParentID", SqlDbType.Int)).Value = mParentID
						.Parameters.Add(New SqlParameter("@NVTerminalID", SqlDbType.Int)).Value = mTerminalID
						.Parameters.Add(New SqlParameter("@Type", SqlDbType.Int)).Value = mTypeID

						.Parameters.Add(New SqlParameter("@NVImageID", SqlDbType.Int)).Value = NVImageID
						.Parameters.Add(New SqlParameter("@NVInfoBoardID", SqlDbType.Int)).Value = mInfoID
						.Parameters.Add(New SqlParameter("@Status", SqlDbType.Char)).Value = strStatus

						' The note reads "ID:" plus the terminal ID, " - ", then the image name
						' with "(default)".
						.Parameters.Add(New SqlParameter("@Note", SqlDbType.VarChar, 100)).Value = "ID:" & mTerminalID.ToString & " - " & strImageName & "(default)"
						.Parameters.Add(New SqlParameter("@StatusLEDColor", SqlDbType.Int)).Value = mStatusLEDColor
						.Parameters.Add(New SqlParameter("@StatusLEDLevel", SqlDbType.Int)).Value = mStatusLEDLevel
						.Parameters.Add(New SqlParameter("@Counter", SqlDbType.Int)).Value = 0
						.Parameters.Add(New SqlParameter("@ParameterXML", SqlDbType.VarChar)).Value = strParameterXML
					End With
					NVFTPID = CInt(qSQLCmd.ExecuteScalar)

					' The job ID is returned and becomes JobID.
					Return NVFTPID
				End Using
			End Using

		Catch ex As Exception
			Console.WriteLine(ex.ToString)
			viewMAXLog.WriteToLog(mModule, mDBConnection, "ERROR > " & ex.ToString)
			' Any failure returns -1. If the image row was already inserted, it stays in NVImages
			' without a job.
			Return -1
		End Try

	End Function

	''' ************************************************************************************************
	''' <summary>
	''' Default add Movie to DB
	''' </summary>
	''' <param name="intTerminalID"></param>
	''' <param name="strMovieLocation"></param>
	''' <param name="intMovieHeight"></param>
	''' <param name="intMovieWidth"></param>
	''' <param name="intMovieLeft"></param>
	''' <param name="intMovieTop"></param>
	''' ************************************************************************************************
	Private Shared Sub AddDefaultMovieToDB(ByVal intTerminalID As Integer, _
																		ByVal strMovieLocation As String, _
																		ByVal intMovieHeight As Integer, _
																		ByVal intMovieWidth As Integer, _
																		ByVal intMovieLeft As Integer, _
																		ByVal intMovieTop As Integer _
																		)

		' A fixed buffer size and frame rate are written both to the NVMovies row and into the
		' parameter XML.
		Dim intBufferSize As Integer = 4096
		Dim intFPS As Integer = 0

		Dim intMovieID As Integer, intRotate As Integer, intNVFTPUploadID As Integer
		' The movie uses the screen's rotation.
		intRotate = mRotate
		Dim strSQL As String

		' Local XML buffer for this movie job.
		Dim strParameterXML As String = ""
		Dim FTPParameter As New xmlMovie.FTPParameterFile

		Try
			Using SQLConnection = New SqlClient.SqlConnection(mDBConnection)
				SQLConnection.Open()

				' Loads intResHorizontal and intResVertical, which the position mapping below
				' needs.
				GetTerminalDetails(intTerminalID)
				strSQL = "insert "
				strSQL &= "into NVMovies "
				strSQL &= "(Name, PhysicalPath, Local, URL, Rotate, X, Y, Width, Height, Loop, Sound, Buffer) "
				strSQL &= "values "
				strSQL &= "(@Name, @PhysicalPath, @Local, @URL, @Rotate, @X, @Y, @Width, @Height, @Loop, @Sound, @Buffer) "
				' Creates the movie record. The location serves as both name and URL, with looping
				' and sound on and Local off.
				strSQL &= "select ID from NVMovies where ID = @@IDENTITY"

				Using SqlCmd = New SqlClient.SqlCommand(strSQL, SQLConnection)
					With SqlCmd
						.Parameters.Add(New SqlParameter("@Name", SqlDbType.VarChar)).Value = strMovieLocation
						.Parameters.Add(New SqlParameter("@PhysicalPath", SqlDbType.VarChar)).Value = ""
						.Parameters.Add(New SqlParameter("@Local", SqlDbType.Bit)).Value = False
						.Parameters.Add(New SqlParameter("@URL", SqlDbType.VarChar)).Value = strMovieLocation
						.Parameters.Add(New SqlParameter("@Rotate", SqlDbType.Int)).Value = intRotate
						.Parameters.Add(New SqlParameter("@X", SqlDbType.Int)).Value = intMovieLeft
						.Parameters.Add(New SqlParameter("@Y", SqlDbType.Int)).Value = intMovieTop
						.Parameters.Add(New SqlParameter("@Width", SqlDbType.Int)).Value = intMovieWidth
						.Parameters.Add(New SqlParameter("@Height", SqlDbType.Int)).Value = intMovieHeight
						.Parameters.Add(New SqlParameter("@Loop", SqlDbType.Bit)).Value = True
						.Parameters.Add(New SqlParameter("@Sound", SqlDbType.Bit)).Value = True
						.Parameters.Add(New SqlParameter("@Buffer", SqlDbType.Int)).Value = intBufferSize

					End With
					intMovieID = CInt(SqlCmd.ExecuteScalar)
				End Using

				'GET XML PARAMETER
				With FTPParameter
					.Location = strMovieLocation
					.Looping = True
					.Sound = True
					.FPS = intFPS
					.Buffer = intBufferSize
					.Rotate = intRotate

					' Maps the field box, given in unrotated template coordinates, into the
					' player's coordinates. For 180 with horizontal 1920, a box at left 100, top
					' 50 and width 640 gets PositionX 50 and PositionY 1920 - 640 - 100 = 1180.
					' For 270, PositionX is intResVertical minus width minus top. Any other
					' rotation keeps the resolution and coordinates as they are.
					Select Case intRotate
						Case viewMAXDrawing.Rotate.vmRotate180
							.ResolutionX = intResVertical
							.ResolutionY = intResHorizontal
							.PositionX = intMovieTop
							.PositionY = (intResHorizontal - intMovieWidth - intMovieLeft)
						Case viewMAXDrawing.Rotate.vmRotate270
							.ResolutionX = intResVertical
							.ResolutionY = intResHorizontal
							.PositionX = (intResVertical - intMovieWidth - intMovieTop)
							.PositionY = intMovieLeft
						Case Else
							.ResolutionX = intResHorizontal
							.ResolutionY = intResVertical
							.PositionX = intMovieLeft
							.PositionY = intMovieTop
					End Select

					.Width = intMovieWidth
					.Height = intMovieHeight

					' Create serialises the settings into the XML stored with the job.
					strParameterXML = .Create
				End With

				strSQL = "insert "
				strSQL &= "into NVFTPUpload "
				strSQL &= "(DateTime_From, NVTerminalID, NVInfoBoardID, NVMovieID, "
				strSQL &= "Type, Status, Note, Counter, RecurrentDay, ParameterXML) "
				strSQL &= "values "
				strSQL &= "(@DateTime_From, @NVTerminalID, @NVInfoBoardID, @NVMovieID, "
				strSQL &= "@Type, @Status, @Note, @Counter, @RecurrentDay, @ParameterXML); "
				strSQL &= "select ID from NVFTPUpload where ID = @@IDENTITY "

				Using SqlCmd = New SqlClient.SqlCommand(strSQL, SQLConnection)
					With SqlCmd
						.Parameters.Add(New SqlParameter("@DateTime_From", SqlDbType.DateTime, 8)).Value = mStartDate
						.Parameters.Add(New SqlParameter("@NVTerminalID", SqlDbType.Int)).Value = intTerminalID
						.Parameters.Add(New SqlParameter("@NVInfoBoardID", SqlDbType.Int)).Value = mInfoID
						.Parameters.Add(New SqlParameter("@NVMovieID", SqlDbType.Int)).Value = intMovieID
						' A movie job with status "N", no recurrence, and the movie ID from the
						' first insert.
						.Parameters.Add(New SqlParameter("@Type", SqlDbType.Int)).Value = viewMAXDrawing.ImageType.vmMovieSys
						.Parameters.Add(New SqlParameter("@Status", SqlDbType.Char)).Value = "N"
						.Parameters.Add(New SqlParameter("@Note", SqlDbType.NVarChar)).Value = "ID:" & intTerminalID & " - Movie " & strMovieLocation
						.Parameters.Add(New SqlParameter("@Counter", SqlDbType.Int)).Value = 0
						.Parameters.Add(New SqlParameter("@RecurrentDay", SqlDbType.VarChar)).Value = ""
						.Parameters.Add(New SqlParameter("@ParameterXML", SqlDbType.VarChar)).Value = strParameterXML
					End With

					intNVFTPUploadID = CInt(SqlCmd.ExecuteScalar)
				End Using
			End Using


		Catch ex As Exception
			Console.WriteLine(ex.ToString)
			' Errors here are shown in a message box instead of the log; the screen rendering
			' continues afterwards.
			MsgBox(ex.Message, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "General Error")
		End Try

	End Sub

	''' ************************************************************************************************
	''' <param name="datReference"></param>
	''' <param name="intTerminalID"></param>
	''' ************************************************************************************************
	Private Shared Sub GetInfoText(ByVal datReference As Date, ByVal intTerminalID As Integer)

		' Reset the strings (if not used, they are empty and update doesn't use them anyway)
		ReDim strInfoText(5)

		' The array was reallocated just above, so a terminal without a current info text gets
		' Nothing in every slot and its tokens are removed.
		Try
			Dim strSQL As String
			Using SQLConnection = New SqlClient.SqlConnection(mDBConnection)
				SQLConnection.Open()

				strSQL = "select "
				strSQL &= "InfoText1, InfoText2, InfoText3, InfoText4, InfoText5, Published "
				strSQL &= "from NVInfoText, NVInfoTextSchedule, NVTerminal "
				strSQL &= "where NVInfoTextSchedule.NVTerminalID = NVTerminal.ID "
				strSQL &= "and NVInfoTextSchedule.NVInfoTextID = NVInfoText.ID "
				strSQL &= "and NVInfoTextSchedule.NVTerminalID = @TerminalID "
				' A schedule row applies when it starts at or before the reference time and ends
				' after it; both sides compare as style 120 text.
				strSQL &= "and (CONVERT(varchar,Datetime_From,120) <= @Reference) "
				strSQL &= "and (CONVERT(varchar,Datetime_To,120) > @Reference) "
				' Only published texts on terminals that allow info texts count. Because only the
				' first row is read, the match that started earliest wins.
				strSQL &= "and Published = 1 "
				strSQL &= "and AllowInfoText = 1 "
				strSQL &= "order by DateTime_From "

				Using SqlCmd = New SqlClient.SqlCommand(strSQL, SQLConnection)
					SqlCmd.Parameters.Add(New SqlParameter("@TerminalID", SqlDbType.Int)).Value = intTerminalID
					' Uses the same layout as style 120, so the text comparisons order the same
					' way as the times.
					SqlCmd.Parameters.Add(New SqlParameter("@Reference", SqlDbType.VarChar, 19)).Value = Format(datReference, "yyyy-MM-dd HH:mm:ss")
					Using SqlReader = SqlCmd.ExecuteReader

						If SqlReader.Read Then
							strInfoText(1) = SqlReader("InfoText1").ToString
							strInfoText(2) = SqlReader("InfoText2").ToString
							strInfoText(3) = SqlReader("InfoText3").ToString
							strInfoText(4) = SqlReader("InfoText4").ToString
							strInfoText(5) = SqlReader("InfoText5").ToString
						End If
					End Using
				End Using
			End Using

		Catch ex As Exception
			Console.WriteLine(ex.ToString)
			viewMAXLog.WriteToLog(mModule, mDBConnection, "ERROR > " & ex.ToString)
		End Try

	End Sub

	''' ************************************************************************************************
	''' <summary>
	''' GetTerminalDetails
	''' </summary>
	''' <param name="intTerminalID"></param>
	''' ************************************************************************************************
	Private Shared Sub GetTerminalDetails(ByVal intTerminalID As Integer)

		Try
			Dim strSQL As String
			Using SQLConnection = New SqlClient.SqlConnection(mDBConnection)
				SQLConnection.Open()

				strSQL = "select "
				strSQL &= "Res_Horizontal, Res_Vertical "
				strSQL &= "from NVTerminal "
				strSQL &= "where ID = @TerminalID "

				Using SqlCmd = New SqlClient.SqlCommand(strSQL, SQLConnection)
					SqlCmd.Parameters.Add(New SqlParameter("@TerminalID", SqlDbType.Int)).Value = intTerminalID
					Using SqlReader = SqlCmd.ExecuteReader

						' If the terminal row is missing, the previous resolution values stay in
						' place.
						If SqlReader.Read Then
							intResHorizontal = CInt(SqlReader("Res_Horizontal"))
							intResVertical = CInt(SqlReader("Res_Vertical"))
						End If
					End Using
				End Using
			End Using

		Catch ex As Exception
			Console.WriteLine(ex.ToString)
			viewMAXLog.WriteToLog(mModule, mDBConnection, "ERROR > " & ex.ToString)
		End Try

	End Sub

End Class
End Namespace
