''' <summary>
''' The upload task that frmPictureSelect edits: target display, start time, note and image.
''' </summary>
Namespace BelvaRaProgClass

    Public Class FTPClass
        Public ID As String = ""
        Public DisplayID As Integer
        Public DisplayName As String = ""
        Public DateTime_From As Date = Now
        Public Note As String = ""
        Public Image() As Byte
    End Class

End Namespace
