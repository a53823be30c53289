''' <summary>
''' Job types of the direct display tasks (NVFTPUpload.Type) as frmDirectDisplayAccess colours
''' them. The values are the task types the rest of the suite writes (talvaTix
''' viewMAXDrawing.ImageType): 3 manual image, 9 movie, 10 system movie, 12 slideshow,
''' 8 remote command; the other commands have no task type of their own and get values of their own.
''' </summary>
Public Class viewMAXJobs

    Public Enum CommandType As Integer
        DirectDisplay_Screen = 1
        DirectDisplay_Image = 3
        Refresh = 8
        DirectDisplay_Movie = 9
        DirectDisplay_MediaMovie = 10
        DirectDisplay_Sequence = 12
        DirectDisplay_Template = 21
        DirectDisplay_MjpegMovie = 22
        DirectDisplay_Announcement = 101
        DirectDisplay_Message = 102
        DirectDisplay_WebPage = 103
        DirectDisplay_Clock = 104
    End Enum

End Class
