' Shared GDI+ helpers for rendering display images: finding an image encoder by MIME type, filling
' a rectangle with a solid or gradient background, creating a blank bitmap sized from the
' NVScreenSizes table, stamping a translucent "DEMO" watermark, and turning a colour bitmap into a
' 1-bit black-and-white image. The 1-bit conversion runs from ConvertToBitmap to Dithering.
' Dithering fills an integer grey grid through CalculateGrey, spreads rounding error through
' CalculateDithering, then writes each bit with SetIndexedPixel into a locked target bitmap. Every
' method is Shared and keeps no state between calls. The methods that wrap their work in Try log
' or print failures instead of throwing them.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text

Public Class viewMAXDrawing

    ''' <summary>
    ''' Each member carries a fixed number, and the last four reuse existing values. For example,
    ''' Slideshow and vmManualMultiScreen are both 12 and cannot be told apart at run time.
    ''' </summary>
    Public Enum ImageType
        vmDefaultScreen = 0
        vmScreen = 1
        vmPublicScreen = 2
        vmManualScreen = 3
        vmManualDefaultScreen = 4
        vmPublicMultiScreen = 5
        vmMultiScreen = 6
        vmPublicDefaultScreen = 7
        vmRemoteControlCommand = 8
        vmMovie = 9
        vmMovieSys = 10
        vmMovieStop = 11
        vmManualMultiScreen = 12
        vmContentScreens = 21
        vmContentMovie = 22
        vmAlias = 99
        ' Names the callers use for the same task types: the public default screen (ad panel),
        ' a manual image, a manual slide show and a manual movie.
        vmAdPanels = vmPublicDefaultScreen
        FTPUpImage = vmManualScreen
        Slideshow = vmManualMultiScreen
        Movie = vmMovie
    End Enum

    ''' <summary>
    ''' NVTempText.TextAlign values, the same as ContentAlignment.
    ''' </summary>
    Public Enum Align
        ''' <summary>
        ''' Because each member is defined from ContentAlignment, a value can be cast to or from
        ''' ContentAlignment without a mapping table.
        ''' </summary>
        vmTopLeft = ContentAlignment.TopLeft
        vmTopCenter = ContentAlignment.TopCenter
        vmTopRight = ContentAlignment.TopRight
        vmMiddleLeft = ContentAlignment.MiddleLeft
        vmMiddleCenter = ContentAlignment.MiddleCenter
        vmMiddleRight = ContentAlignment.MiddleRight
        vmBottomLeft = ContentAlignment.BottomLeft
        vmBottomCenter = ContentAlignment.BottomCenter
        vmBottomRight = ContentAlignment.BottomRight
    End Enum

    ''' <summary>
    ''' NVTerminal.Rotate values.
    ''' </summary>
    Public Enum Rotate
        vmRotate000 = 0
        vmRotate090 = 1
        vmRotate180 = 2
        vmRotate270 = 3
    End Enum

    ''' <summary>
    ''' NVTemplate.BackGroundType values: colour fill (ChangeColor), full image, tiled small image.
    ''' </summary>
    Public Enum BackGroundColor
        vmSolid = 0
        vmImage = 1
        vmTexture = 2
    End Enum

    ''' <summary>
    ''' PictureSize and WriteDemoText take a parameter with the same name, which hides this field
    ''' inside those two methods.
    ''' </summary>
    Shared strDBConnection As String

    ''' <summary>
    ''' Walks the installed GDI+ encoders in order and returns the first whose MimeType equals the
    ''' argument, e.g. "image/jpeg". An unknown type yields Nothing, so callers must check the
    ''' result before passing it to Image.Save.
    ''' </summary>
    Public Shared Function GetEncoderInfo( _
    ByVal mineType As String) As Imaging.ImageCodecInfo


        Dim j As Integer
        Dim encoders As Imaging.ImageCodecInfo()
        encoders = Imaging.ImageCodecInfo.GetImageEncoders()
        For j = 0 To encoders.Length - 1
            If encoders(j).MimeType = mineType Then Return encoders(j)
        Next j
        Return Nothing
    End Function


    'FARBVERLÄUFE WERDEN ГRER SELECT TYPE  IN VERSCHIEDENE RICHTUNGEN EINGEFARBT
    Public Shared Sub ChangeColor(ByRef sender As Graphics, ByVal Rec As Rectangle, ByVal color1 As Color, ByVal color2 As Color, ByVal SelectType As Integer)

        'nur color1 verwenden
        If SelectType = 1 Then
            ' SelectType picks the fill: 1 is solid color1, 2 to 7 are linear gradients, and 8 and
            ' 9 are rectangular path gradients. Any other value leaves Rec unpainted. Each brush
            ' is disposed right after its single fill.
            Dim mysolidBrush As SolidBrush
            mysolidBrush = New SolidBrush(color1)
            sender.FillRectangle(mysolidBrush, Rec)
            mysolidBrush.Dispose()

        ElseIf SelectType = 2 Then  'von color 2 zu color 1
            ' In Vertical mode the first colour sits at the top edge and the second at the bottom,
            ' so type 2 runs from color1 at the top to color2 at the bottom, and type 3 swaps
            ' them.
            Dim myGradientBrush As LinearGradientBrush = New LinearGradientBrush(Rec, color1, color2, LinearGradientMode.Vertical)
            sender.FillRectangle(myGradientBrush, Rec)
            myGradientBrush.Dispose()

        ElseIf SelectType = 3 Then  'von color 1 zu color 2
            Dim myGradientBrush As LinearGradientBrush = New LinearGradientBrush(Rec, color2, color1, LinearGradientMode.Vertical)
            sender.FillRectangle(myGradientBrush, Rec)
            myGradientBrush.Dispose()

        ElseIf SelectType = 4 Then  'von color 2 zu color 1
            ' Horizontal mode puts the first colour at the left edge: type 4 runs from color1 on
            ' the left to color2 on the right, and type 5 is the reverse.
            Dim myGradientBrush As LinearGradientBrush = New LinearGradientBrush(Rec, color1, color2, LinearGradientMode.Horizontal)
            sender.FillRectangle(myGradientBrush, Rec)
            myGradientBrush.Dispose()

        ElseIf SelectType = 5 Then  'von color 1 zu color 2
            Dim myGradientBrush As LinearGradientBrush = New LinearGradientBrush(Rec, color2, color1, LinearGradientMode.Horizontal)
            sender.FillRectangle(myGradientBrush, Rec)
            myGradientBrush.Dispose()

        ElseIf SelectType = 6 Then  'von color 2 zu color 1
            ' ForwardDiagonal blends from the upper-left corner to the lower-right, and
            ' BackwardDiagonal (type 7) from upper-right to lower-left; both start with color1.
            Dim myGradientBrush As New LinearGradientBrush(Rec, color1, color2, LinearGradientMode.ForwardDiagonal)
            sender.FillRectangle(myGradientBrush, Rec)
            myGradientBrush.Dispose()

        ElseIf SelectType = 7 Then  'von color 1 zu color 2
            Dim myGradientBrush As New LinearGradientBrush(Rec, color1, color2, LinearGradientMode.BackwardDiagonal)
            sender.FillRectangle(myGradientBrush, Rec)
            myGradientBrush.Dispose()

        ElseIf SelectType = 8 Then
            ' The path is the rectangle itself, so the brush blends from CenterColor at its centre
            ' out to the single surround colour, which applies to every edge point. Type 8 puts
            ' color1 in the middle; type 9 swaps the two colours.
            Dim myGraphicsPath As New GraphicsPath()
            myGraphicsPath.AddRectangle(Rec)
            Dim myGradientBrush As New PathGradientBrush(myGraphicsPath)
            myGradientBrush.CenterColor = color1
            Dim surColors As Color() = {color2}
            myGradientBrush.SurroundColors = surColors
            sender.FillRectangle(myGradientBrush, Rec)
            myGradientBrush.Dispose()
            myGraphicsPath.Dispose()

        ElseIf SelectType = 9 Then  'von color 1 zu color 2
            Dim myGraphicsPath As New GraphicsPath()
            myGraphicsPath.AddRectangle(Rec)
            Dim myGradientBrush As New PathGradientBrush(myGraphicsPath)
            myGradientBrush.CenterColor = color2
            Dim surColors As Color() = {color1}
            myGradientBrush.SurroundColors = surColors
            sender.FillRectangle(myGradientBrush, Rec)
            myGradientBrush.Dispose()
            myGraphicsPath.Dispose()
        End If

    End Sub

    ' New bitmap and its rectangle in the size of the NVScreenSizes row intScreenSizeID (NVTemplate.PicSize)
    Public Shared Sub PictureSize(ByVal viewMAXModule As String, ByVal strDBConnection As String, ByVal intScreenSizeID As Integer, ByRef objBitmap As Bitmap, ByRef objRectangle As Rectangle)
        ' Both ByRef outputs are written only when a row with this ID exists. When there is no
        ' match or an error occurs, they keep whatever the caller passed in, so a caller starting
        ' with Nothing must check them. Errors go to viewMAXLog and are not rethrown.
        Try
            Using cn As New SqlClient.SqlConnection(strDBConnection)
                cn.Open()
                Using cm As New SqlClient.SqlCommand("select Width, Height from NVScreenSizes where ID = @ID", cn)
                    cm.Parameters.AddWithValue("@ID", intScreenSizeID)
                    Using dr As SqlClient.SqlDataReader = cm.ExecuteReader
                        If dr.Read Then
                            ' The rectangle starts at 0,0, so it can serve directly as the full
                            ' drawing area of the new bitmap.
                            objRectangle = New Rectangle(0, 0, CInt(dr("Width")), CInt(dr("Height")))
                            objBitmap = New Bitmap(objRectangle.Width, objRectangle.Height)
                        End If
                    End Using
                End Using
            End Using
        Catch myException As Exception
            viewMAXLog.WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & myException.ToString)
        End Try
    End Sub

    ' Write a Demo Text onto the graphic
    Public Shared Function WriteDemoText(ByVal viewMAXModule As String, ByVal strDBConnection As String, ByVal objGraphic As Graphics, ByVal recImage As Rectangle) As Graphics
        Try
            ' These quality settings stay on the caller's Graphics after the call. The same object
            ' is returned even after a logged error, so the call can be chained.
            objGraphic.InterpolationMode = InterpolationMode.HighQualityBicubic
            objGraphic.SmoothingMode = SmoothingMode.HighQuality
            objGraphic.TextRenderingHint = TextRenderingHint.AntiAliasGridFit

            Dim recSize As Rectangle
            Dim sfStringFormat As StringFormat
            ' The text box is 10 pixels smaller than the image in each dimension, and the two
            ' offset passes below centre it.
            recSize.Height = recImage.Height - 10
            recSize.Width = recImage.Width - 10

            sfStringFormat = New Drawing.StringFormat
            sfStringFormat.Alignment = System.Drawing.StringAlignment.Center
            sfStringFormat.LineAlignment = System.Drawing.StringAlignment.Center

            ' The font size is a fifth of the box width in points, truncated: an 800-pixel-wide
            ' image gives a 790-pixel box and a 158-point font.
            Dim fontFont As Font = New Font("Calibri", CSng(Int(recSize.Width / 5)), FontStyle.Bold)

            ' The first pass draws black at alpha 60 shifted up-left. For a 600-pixel-high image
            ' at origin 0, the box is 590 high, so Y = (600 - 590) / 2 - 1 = 4; the white pass
            ' below uses 6. The two offset copies give a faint embossed look.
            recSize.Y = Int((recImage.Bottom - recSize.Height) / 2) - 1
            recSize.X = Int((recImage.Right - recSize.Width) / 2) - 1
            Dim sb As SolidBrush = New SolidBrush(System.Drawing.Color.FromArgb(60, 0, 0, 0))
            objGraphic.DrawString("DEMO", fontFont, sb, recSize, sfStringFormat)

            recSize.Y = Int((recImage.Bottom - recSize.Height) / 2) + 1
            recSize.X = Int((recImage.Right - recSize.Width) / 2) + 1
            Dim sbW As SolidBrush = New SolidBrush(System.Drawing.Color.FromArgb(60, 255, 255, 255))
            objGraphic.DrawString("DEMO", fontFont, sbW, recSize, sfStringFormat)
            sbW.Dispose()
            sb.Dispose()
            fontFont.Dispose()
            sfStringFormat.Dispose()

        Catch myException As Exception
            viewMAXLog.WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & myException.ToString)
        End Try

        Return objGraphic
    End Function

    'ТBERGABE VON BILD 256 
    Public Shared Function ConvertToBitmap(ByVal bmpSource As Bitmap, ByVal intBrightness As Integer) As Bitmap
        Dim bmpTarget As Bitmap = Nothing

        ' Locking as Format32bppPArgb makes GDI+ deliver four bytes per pixel whatever the stored
        ' format, which the byte offsets in Dithering rely on. The source stays locked until
        ' Dithering has finished reading through bdaSource.Scan0. If the lock itself fails,
        ' bmpTarget stays Nothing and that is returned.
        Try
            'DEFINITION DES BILDES ALS RECHTECK
            Dim recBitmap As New Rectangle(0, 0, bmpSource.Width, bmpSource.Height)
            'ВFFNEN DES BILDES
            Dim bdaSource As Imaging.BitmapData = _
                bmpSource.LockBits(recBitmap, _
                                   Imaging.ImageLockMode.ReadOnly, _
                                   Imaging.PixelFormat.Format32bppPArgb) 'PixelFormat--FARBKODIERUNG
            'VERWEIS AUF DAS ERGEBNISBILD
            bmpTarget = Dithering(recBitmap, bdaSource, intBrightness)
            'ЬBERGABE AN DAS ORIGINAL
            bmpSource.UnlockBits(bdaSource)
        Catch myException As Exception
            Console.WriteLine(myException.ToString)
        End Try
        Return bmpTarget
    End Function

    'ЬBERGABE VON BILD 1 BIT
    Private Shared Function Dithering(ByVal recBitmap As Rectangle, ByVal bdaSource As System.Drawing.Imaging.BitmapData, ByVal intBrightness As Integer) As Bitmap
        ' Makes three passes over a grid indexed (row, col): convert each source pixel to grey,
        ' diffuse error across interior cells, then threshold each cell and write its bit.
        Dim bdaTarget As Imaging.BitmapData
        Dim bmpTarget As Bitmap
        Dim clrPixel As Color
        Dim intGray As Integer
        Dim intPosition As Integer
        Dim intDitheringColor As Integer
        Dim intRow As Integer = 0
        Dim intCol As Integer = 0
        Dim intHeight As Integer
        Dim intWidth As Integer
        ' These hold only the millisecond part of the clock (0 to 999), so the printed pair shows
        ' the start and end positions within their seconds, not an elapsed time.
        Dim stpMilli1, stpMilli2 As Integer
        Dim DitheringArray(,) As Integer

        stpMilli1 = Now.Millisecond

        intCol = 0
        intPosition = 0
        intDitheringColor = 0
        intGray = 0

        intHeight = recBitmap.Height
        intWidth = recBitmap.Width

        'DEKLARATION DER ROLLER
        ReDim DitheringArray(intHeight - 1, intWidth - 1)

        ' The target has the source's size, so locking it with recBitmap covers the whole new
        ' bitmap.
        bmpTarget = New Bitmap(intWidth, intHeight, Imaging.PixelFormat.Format1bppIndexed) '--1 Bit
        bdaTarget = bmpTarget.LockBits(recBitmap, _
                                       Imaging.ImageLockMode.ReadWrite, _
                                       Imaging.PixelFormat.Format1bppIndexed)

        Try

            'ERMITTELN DER GRAUHEIT
            For intRow = 0 To intHeight - 1
                For intCol = 0 To intWidth - 1
                    ' Stride is the byte length of one row including padding. With 4 bytes per
                    ' pixel in a 100-pixel-wide image (stride 400), pixel row 2, column 3 starts
                    ' at byte 812.
                    intPosition = (intRow * bdaSource.Stride) + (intCol * 4)
                    ' 32-bit pixels are stored as blue, green, red, alpha, so offsets +2, +1 and
                    ' +0 give red, green and blue, and alpha is ignored. Because the format is
                    ' premultiplied, partly transparent pixels read as darker.
                    clrPixel = Color.FromArgb(Runtime.InteropServices.Marshal.ReadByte(bdaSource.Scan0, intPosition + 2), _
                                Runtime.InteropServices.Marshal.ReadByte(bdaSource.Scan0, intPosition + 1), _
                                Runtime.InteropServices.Marshal.ReadByte(bdaSource.Scan0, intPosition + 0)) 'SCAN VON RECHTS NACH LINKS
                    intGray = CalculateGrey(clrPixel.R, clrPixel.G, clrPixel.B, intBrightness)
                    DitheringArray(intRow, intCol) = intGray
                Next
            Next
            'ЬBERWACHUNG WELCHE FARBBEREICHE EINGEFЬGT WERDEN
            For intRow = 1 To intHeight - 2
                ' Interior pixels only, so the writes to y + 1 and x ± 1 stay in bounds. Border
                ' pixels keep their raw grey value and are thresholded when drawn.
                For intCol = 1 To intWidth - 2
                    ' Cells are visited row by row, left to right, so each call pushes error only
                    ' into cells that have not been visited yet.
                    CalculateDithering(intRow, intCol, DitheringArray)
                Next
            Next
            'DARSTELLEN DER PIXEL
            For intRow = 0 To intHeight - 1
                For intCol = 0 To intWidth - 1
                    intDitheringColor = DitheringArray(intRow, intCol)
                    ' Interior cells now hold 0 or 1 and border cells a grey value, which is
                    ' thresholded at 128 first. Any value above 0 then counts as white.
                    If intRow = 0 OrElse intRow = intHeight - 1 OrElse intCol = 0 OrElse intCol = intWidth - 1 Then
                        If intDitheringColor < 128 Then
                            intDitheringColor = 0
                        Else
                            intDitheringColor = 1
                        End If
                    End If
                    If intDitheringColor > 0 Then
                        ' When passed to SetIndexedPixel's Boolean parameter, 255 becomes True and
                        ' 0 becomes False.
                        intDitheringColor = 255
                    Else
                        intDitheringColor = 0
                    End If
                    ' SetIndexedPixel takes the column as x and the row as y.
                    SetIndexedPixel(intCol, intRow, bdaTarget, intDitheringColor)      'ZEICHEN COL=ZEILE /ROW= SPALTE
                Next
            Next

            stpMilli2 = Now.Millisecond
            Console.WriteLine(stpMilli1 & " - " & stpMilli2)

            bmpTarget.UnlockBits(bdaTarget)
        Catch myException As Exception
            Console.WriteLine(myException.ToString)
        End Try

        Return bmpTarget
    End Function

    ' SetIndexedPixel - пbernimmt die Zuweisung der Pixel - x,y Koordinaten /Bitmap /Pixel SW-Code 1 oder 0
    'welche Farbe kommt an welche Stelle
    Private Shared Sub SetIndexedPixel(ByVal x As Integer, ByVal y As Integer, ByRef bdaBitmap As System.Drawing.Imaging.BitmapData, ByVal bolPixel As Boolean)
        Dim position As Integer
        Dim clrData As Byte
        Dim bytBitmask As Byte

        Try
            ' One bit per pixel, eight pixels per byte, with the leftmost pixel in the highest
            ' bit. For example, x = 10 lands in byte 1 of the row (10 >> 3) with mask 128 >> 2 =
            ' 32.
            position = y * bdaBitmap.Stride + (x >> 3)      'ЬBERGABE AN DIE SCAN FUNKTION
            ' The byte is read, modified and written back so the other seven pixels sharing it
            ' keep their values.
            clrData = Runtime.InteropServices.Marshal.ReadByte(bdaBitmap.Scan0, position)
            bytBitmask = CType(128 >> (x And 7), Byte)

            ' Setting the bit selects palette entry 1 and clearing it selects entry 0. 255 Xor
            ' mask is the mask's complement, so only this pixel's bit changes.
            If bolPixel = True Then
                clrData = clrData Or bytBitmask
            Else
                clrData = clrData And (255 Xor bytBitmask)
            End If

            Runtime.InteropServices.Marshal.WriteByte(bdaBitmap.Scan0, position, clrData)
        Catch myException As Exception
            Console.WriteLine(myException.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Sums the three channels and divides by intBrightness with integer division. A divisor of 3
    ''' gives the plain average (white: 765 \ 3 = 255). A smaller divisor brightens and can exceed
    ''' 255, a larger one darkens, and 0 throws DivideByZeroException.
    ''' </summary>
    Public Shared Function CalculateGrey(ByVal intRed As Integer, ByVal intGreen As Integer, ByVal intBlau As Integer, ByVal intBrightness As Integer) As Integer
        Return ((intRed + intGreen + intBlau) \ intBrightness)
    End Function


    'ЬBERWACHUNG DER HELLIGKEIT FЬR DIE FЬNF PUNKTE pROZENTUALE VERTEILUNG
    Public Shared Sub CalculateDithering(ByVal y As Integer, ByVal x As Integer, ByRef DitheringArray(,) As Integer)
        ' Thresholds the cell at 128 and spreads the error to four unvisited neighbours in the
        ' Floyd–Steinberg pattern: 7/16 to the right, 3/16 below-left, 5/16 below and 1/16
        ' below-right. The cell itself is overwritten with 0 or 1, not a grey value.
        Dim offset As Integer = 0
        If DitheringArray(y, x) < 128 Then
            ' For example, 100 becomes black with offset 100 \ 16 = 6, so the right neighbour
            ' gains 42, below-left 18, below 30 and below-right 6.
            offset = DitheringArray(y, x) \ 16
            DitheringArray(y, x) = 0
        Else
            ' For white the error is negative: 200 gives (200 - 255) \ 16 = -3, since \ truncates
            ' toward zero, so the right neighbour loses 21.
            offset = (DitheringArray(y, x) - 255) \ 16          'SCAN VON RECHTS - hier werden die Abstufungen berechnet / das Weiш wird interpretiert
            DitheringArray(y, x) = 1
        End If

        ' The caller must keep y + 1 and x ± 1 inside the array; Dithering does this by passing
        ' only interior cells.
        DitheringArray(y + 1, x - 1) += offset * 3     'pROZENTUALE VERTEILUNG DER GRAUWERTE WIRD BERECHNET: 
        DitheringArray(y + 1, x) += offset * 5
        DitheringArray(y + 1, x + 1) += offset
        DitheringArray(y, x + 1) += offset * 7
    End Sub


End Class
