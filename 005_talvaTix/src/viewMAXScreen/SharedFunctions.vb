' Renders a text as a QR code and draws it onto a caller-supplied Graphics surface. The barcode
' control gets low error correction and a fixed symbol size, and its image is taken. That image is
' centered in the box or placed at its top-left, then drawn at its own size. The image and control
' are disposed in Finally, and errors are printed rather than raised.
Option Strict Off
Option Explicit On 

Imports C1.Win.C1BarCode
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Data.SqlClient

Namespace viewMAXScreen
<Serializable()> Public _
Class SharedFunctions
    Public Shared Sub CreateQRCode(ByRef objgraphic As Graphics, ByVal intRoomID As Integer, ByVal strText As String, _
    ByVal stfAlignment As StringAlignment, ByVal intX As Integer, ByVal intY As Integer, _
    ByVal intWidth As Integer, ByVal intHeight As Integer, ByVal colFG As Color, ByVal colBG As Color)
        Dim bcLocal As C1QRCode = Nothing
        Dim imgCode As Image = Nothing
        Try
            bcLocal = New C1QRCode


            With bcLocal
                .Encoding = Encoding.Automatic
                .ForeColor = colFG
                .BackColor = colBG
                .ErrorCorrectionLevel = ErrorCorrectionLevel.Low
                .SizeMode = PictureBoxSizeMode.Normal
                .SymbolSize = 3
                If strText <> "" Then .Text = strText

                ' The encoding check only writes to the console, and drawing continues either way.
                If IsNothing(.EncodingException) Then
                    Console.WriteLine("No Problem")
                Else
                    Console.WriteLine("There is a length Problem")
                End If
            End With
            imgCode = bcLocal.Image

            If stfAlignment = Drawing.StringAlignment.Center Then
                ' Center puts the image in the middle of the box:
                ' x 10, width 100, image 40 draws at x 40.
                intX = intX + (intWidth - imgCode.Width) \ 2
                intY = intY + (intHeight - imgCode.Height) \ 2
            End If

            Dim pntF As New PointF(intX, intY)
            ' The rectangle takes the image's own size, so intWidth and intHeight change only the
            ' centered position, never the drawn size.
            Dim rctF As New RectangleF(pntF, imgCode.Size)

            objgraphic.DrawImage(imgCode, rctF)
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
        Finally
            If imgCode IsNot Nothing Then imgCode.Dispose()
            If bcLocal IsNot Nothing Then bcLocal.Dispose()
        End Try
    End Sub


End Class
End Namespace
