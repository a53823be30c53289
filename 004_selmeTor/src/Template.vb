''' <summary>
''' Declares private fields, among them two colour integers and two images, with no members that set
''' or read them.
''' </summary>
Public Class Template

    Private mValue As String
    Private mID As Integer
    Private mRoomID As Integer
    Private mPicSize As Integer
    Private mColor1 As Integer
    Private mColor2 As Integer
    Private mGradientType As Integer

    Private mSmallImage As Image
    Private mFullImage As Image

End Class
