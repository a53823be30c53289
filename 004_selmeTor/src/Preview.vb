' Shows an image that turns a quarter turn counterclockwise on each click, resizing the box to
' fit, and closes on request.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Bitmap
Imports System.Drawing.Graphics
Imports System.Drawing.Text

Public Class Preview

    Private Sub btnRotate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRotate.Click
        Dim temp As Integer
        Dim temp2 As Integer
        ' The size is saved before rotating, so width and height can be swapped to fit the turned
        ' image.
        temp = picPreview.Size.Height
        temp2 = picPreview.Size.Width
        picPreview.Image.RotateFlip(RotateFlipType.Rotate270FlipNone)
        picPreview.Width = temp
        picPreview.Height = temp2
        picPreview.Refresh()
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub
End Class
