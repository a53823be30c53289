' Turns colour bitmaps into 1-bit-per-pixel black-and-white bitmaps by writing bits straight into
' locked pixel memory. ConvertToBitmap makes sure the source is 32bpp premultiplied ARGB and
' thresholds each pixel's HSL brightness at 0.5. Dithering instead fills a grey array through
' CalculateGrey and spreads each interior cell's quantisation error to its unvisited neighbours
' through CalculateDithering. It then thresholds the border cells. Both paths set single bits with
' SetIndexedPixel, which needs the target locked as Format1bppIndexed.
Namespace vmMoDi
Public Class General

#Region "Static Calculations"
    ''' <summary>
    ''' If the source is not already 32bpp premultiplied ARGB, the caller's bitmap is disposed and
    ''' replaced by a converted copy, so the caller must not use bmpSource afterwards. The result is
    ''' Nothing only when the failure happens before the target is created.
    ''' </summary>
    Public Shared Function ConvertToBitmap(ByVal bmpSource As Bitmap) As Bitmap
        Dim bmpTarget As Bitmap = Nothing
        Dim recView As Rectangle = New Rectangle(0, 0, bmpSource.Width, bmpSource.Height)
        Try
            ' The conversion guarantees the 4-bytes-per-pixel layout that the byte offsets below
            ' rely on.
            If bmpSource.PixelFormat <> Imaging.PixelFormat.Format32bppPArgb Then
                Dim bmpTemp As Bitmap = New Bitmap(bmpSource.Width, bmpSource.Height, Imaging.PixelFormat.Format32bppPArgb)
                Dim gfxTemp As Graphics = Graphics.FromImage(bmpTemp)
                gfxTemp.DrawImage(bmpSource, recView, 0, 0, bmpSource.Width, bmpSource.Height, GraphicsUnit.Pixel)
                bmpSource.Dispose()
                gfxTemp.Dispose()
                bmpSource = bmpTemp
            End If
            Dim dtaSource As Imaging.BitmapData = bmpSource.LockBits(recView, Imaging.ImageLockMode.ReadOnly, Imaging.PixelFormat.Format32bppPArgb)
            bmpTarget = New Bitmap(bmpSource.Width, bmpSource.Height, Imaging.PixelFormat.Format1bppIndexed)
            Dim dtaTarget As Imaging.BitmapData = bmpTarget.LockBits(recView, Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format1bppIndexed)
            Dim intByteStep As Integer
            Dim intHeightStep As Integer
            Dim intWidthStep As Integer
            For intHeightStep = 0 To bmpSource.Height - 1
                For intWidthStep = 0 To bmpSource.Width - 1
                    ' Rows are addressed by Stride because rows may be padded. Each pixel takes 4
                    ' bytes stored as B, G, R, A, so +2 is red and +0 is blue. For x=3, y=2 and a
                    ' stride of 400, the offset is 800+12=812.
                    intByteStep = intHeightStep * dtaSource.Stride + intWidthStep * 4
                    ' GetBrightness is (max+min)/2 on a 0..1 scale. Pure red (255,0,0) gives
                    ' exactly 0.5 and so stays unset, while white gives 1.0 and sets the bit. With
                    ' premultiplied alpha, a fully transparent pixel reads as RGB 0 and stays
                    ' unset.
                    If Color.FromArgb(System.Runtime.InteropServices.Marshal.ReadByte(dtaSource.Scan0, intByteStep + 2), _
                                                System.Runtime.InteropServices.Marshal.ReadByte(dtaSource.Scan0, intByteStep + 1), _
                                                System.Runtime.InteropServices.Marshal.ReadByte(dtaSource.Scan0, intByteStep + 0)).GetBrightness > 0.5F Then
                        SetIndexedPixel(intWidthStep, intHeightStep, dtaTarget, True)
                    End If

                Next intWidthStep
            Next intHeightStep
            bmpTarget.UnlockBits(dtaTarget)
            bmpSource.UnlockBits(dtaSource)
        Catch exError As Exception
            Console.WriteLine(exError.ToString)
        End Try
        Return bmpTarget
    End Function

    ''' <summary>
    ''' Expects bdaSource to be locked as 4 bytes per pixel and to cover at least recBitmap.
    ''' recBitmap is also the lock rectangle on a new bitmap of its own size, so its X and Y must be
    ''' 0.
    ''' </summary>
    Private Function Dithering(ByVal recBitmap As Rectangle, ByVal bdaSource As Imaging.BitmapData, ByVal intBrightness As Integer) As Bitmap
        Dim bmpTarget As Bitmap
        Dim intColor As Color
        Dim intDitheringArray(,) As Integer
        Dim intSourceGrey As Integer
        Dim intTargetGrey As Integer
        Dim intByteStep As Integer
        Dim intHeightStep As Integer
        Dim intWidthStep As Integer
        Dim Height As Integer
        Dim Width As Integer
        Dim intDate As Integer
        intDate = Now.Millisecond
        intHeightStep = 0
        intWidthStep = 0
        intByteStep = 0
        intTargetGrey = 0
        intSourceGrey = 0
        Height = recBitmap.Height
        Width = recBitmap.Width
        ' The array is indexed (row, column), matching the (y, x) order of CalculateDithering.
        ReDim intDitheringArray(Height - 1, Width - 1)

        bmpTarget = New Bitmap(Width, Height, Imaging.PixelFormat.Format1bppIndexed)
        Dim dtaTarget As Imaging.BitmapData = bmpTarget.LockBits(recBitmap, Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format1bppIndexed)
        Try
            For intHeightStep = 0 To Height - 1
                For intWidthStep = 0 To Width - 1
                    intByteStep = intHeightStep * bdaSource.Stride + intWidthStep * 4
                    intColor = Color.FromArgb(System.Runtime.InteropServices.Marshal.ReadByte(bdaSource.Scan0, intByteStep + 2), _
                                                System.Runtime.InteropServices.Marshal.ReadByte(bdaSource.Scan0, intByteStep + 1), _
                                                System.Runtime.InteropServices.Marshal.ReadByte(bdaSource.Scan0, intByteStep + 0))
                    ' With intBrightness 3 the grey is the channel mean: (90+120+150)\3=120.
                    ' Smaller divisors raise every grey value.
                    intSourceGrey = CalculateGrey(intColor.R, intColor.G, intColor.B, intBrightness)
                    intDitheringArray(intHeightStep, intWidthStep) = intSourceGrey
                Next intWidthStep
            Next intHeightStep

            ' Only interior cells are visited because CalculateDithering writes to x-1, x+1 and
            ' y+1; below 3 rows or 3 columns nothing is dithered. Row-major order means each error
            ' lands on cells that have not been quantised yet.
            For intHeightStep = 1 To Height - 2
                For intWidthStep = 1 To Width - 2
                    CalculateDithering(intHeightStep, intWidthStep, intDitheringArray)
                Next intWidthStep
            Next intHeightStep

            For intHeightStep = 0 To Height - 1
                For intWidthStep = 0 To Width - 1
                    intTargetGrey = intDitheringArray(intHeightStep, intWidthStep)
                    ' Cells that went through dithering hold 0 or 1 at this point, while border
                    ' cells still hold raw grey and are thresholded at 128 first. Any value above 0
                    ' then becomes white.
                    If intHeightStep = 0 OrElse intHeightStep = Height - 1 OrElse intWidthStep = 0 OrElse intWidthStep = Width - 1 Then
                        If intTargetGrey < 128 Then
                            intTargetGrey = 0
                        Else
                            intTargetGrey = 1
                        End If
                    End If
                    If intTargetGrey > 0 Then
                        intTargetGrey = 255
                    Else
                        intTargetGrey = 0
                    End If

                    ' The Integer is converted to the Boolean parameter, so 255 becomes True and
                    ' sets the bit, and 0 clears it.
                    SetIndexedPixel(intWidthStep, intHeightStep, dtaTarget, intTargetGrey)
                Next intWidthStep
            Next intHeightStep
            ' Prints only the millisecond components of the start and end times.
            Console.WriteLine(intDate & " - " & Now.Millisecond)

            bmpTarget.UnlockBits(dtaTarget)
        Catch exError As Exception
            Console.WriteLine(exError.ToString)
        End Try
        Return bmpTarget
    End Function

    ''' <summary>
    ''' Quantises one cell to 0 or 1 and passes its error on in sixteenths: 7 to the right, 3
    ''' below-left, 5 below and 1 below-right. The error is divided by 16 before being multiplied,
    ''' truncating toward zero. A value of 100 gives 6, so the right cell gets +42, below-left +18,
    ''' below +30 and below-right +6. A value of 200 gives (200-255)\16 = -3, so the right cell gets
    ''' -21.
    ''' </summary>
    Public Sub CalculateDithering(ByVal y As Integer, ByVal x As Integer, ByRef DitheringArray(,) As Integer)
        Dim intError As Integer
        intError = 0
        If DitheringArray(y, x) < 128 Then
            intError = (DitheringArray(y, x)) \ 16
            DitheringArray(y, x) = 0
        Else
            intError = (DitheringArray(y, x) - 255) \ 16
            DitheringArray(y, x) = 1
        End If
        DitheringArray(y + 1, x - 1) = DitheringArray(y + 1, x - 1) + (intError * 3)
        DitheringArray(y + 1, x) = DitheringArray(y + 1, x) + (intError * 5)
        DitheringArray(y + 1, x + 1) = DitheringArray(y + 1, x + 1) + intError
        DitheringArray(y, x + 1) = DitheringArray(y, x + 1) + (intError * 7)
    End Sub
    Public Function CalculateGrey(ByVal intRed As Integer, ByVal intGreen As Integer, ByVal intBlau As Integer, ByVal intBrightness As Integer) As Integer
        ' Integer division; an intBrightness of 0 throws DivideByZeroException.
        Return (intRed + intGreen + intBlau) \ intBrightness
    End Function
    ''' <summary>
    ''' Pixel x sits in byte x&gt;&gt;3 of its row, with the leftmost pixel in the high bit; x=10
    ''' gives byte 1 and mask 128&gt;&gt;2=32. The read-modify-write leaves the other seven pixels
    ''' in that byte unchanged.
    ''' </summary>
    Private Shared Sub SetIndexedPixel(ByVal x As Integer, ByVal y As Integer, ByRef bdaBitmap As Imaging.BitmapData, ByVal bolPixel As Boolean)
        Try
            Dim intByteStep As Integer = y * bdaBitmap.Stride + (x >> 3)
            Dim bytByte As Byte = Runtime.InteropServices.Marshal.ReadByte(bdaBitmap.Scan0, intByteStep)
            Dim bytOffset As Byte = CByte(128 >> (x And 7))
            If bolPixel Then
                bytByte = CByte(bytByte Or bytOffset)
            Else
                bytByte = CByte(bytByte And Not bytOffset)
            End If
            Runtime.InteropServices.Marshal.WriteByte(bdaBitmap.Scan0, intByteStep, bytByte)
        Catch exError As Exception
            Console.WriteLine(exError.ToString)
        End Try
    End Sub
#End Region
End Class

End Namespace
