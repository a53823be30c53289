''' <summary>
''' Upload task and image types (NVImages.Type, NVFTPUpload.Type) of a room terminal, as RoomBoards
''' deletes them before it renders anew.
''' </summary>
Public Class viewMAXResourceList

    Public Enum ScreenType
        DefaultScreen = viewMAXDrawing.ImageType.vmDefaultScreen
        EventScreen = viewMAXDrawing.ImageType.vmScreen
        AdScreen = viewMAXDrawing.ImageType.vmAdPanels
        MovieScreen = viewMAXDrawing.ImageType.vmMovieSys
    End Enum

End Class
