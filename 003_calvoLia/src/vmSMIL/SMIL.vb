' Builds SMIL playlist markup as plain strings, one element appended at a time, and returns it to
' the caller without writing any file. General has two shared builders, one for a single image and
' one for a comma-separated list, each looping its images indefinitely and optionally adding a
' parallel status-light loop. IndexSMIL instead takes its screen, image-count and movie settings
' once in the constructor, and Create lays numbered background pictures under a video overlay
' region. The two classes share no state, and neither validates sizes or durations.
#Region "Imports directives"
Imports System.IO                                                        ' Reading/writing in files
#End Region

Namespace vmSMIL
#Region "#A: General"
    Public Class General

        ''' <summary>
        ''' Pairs a comma-separated file list with a presentation duration; its constructor only
        ''' copies both values.
        ''' </summary>
        Public Structure sUploadFileList
            Public ListOfFiles As String                    ' List of files
            Public Duration As Integer                      ' Duration of presentation
            Public Sub New(ByVal FieListOfFiles As String, ByVal Duration As Integer)
                ListOfFiles = FieListOfFiles
                Me.Duration = Duration
            End Sub
        End Structure

        Public Shared Function CreateSingleImageIndex(ByVal intWidth As Integer, _
                                                      ByVal intheight As Integer, _
                                                      ByVal strImageName As String, _
                                                      ByVal intDuration As Integer, _
                                                      ByVal intStatusLEDLevel As Integer, _
                                                      ByVal lngStatusLEDColor As Long) As String
            ' Create one image SMIL file
            Dim strSMIL As String = ""

            ' 1 Definition of smil code
            strSMIL += "<smil> "

            ' 2 Definition of head
            strSMIL += "<head> "

            ' 3 Definition of the dimension of image
            strSMIL += "<layout> "
            ' Width and height are written as given, with no range check.
            strSMIL += "<root-layout width=""" + intWidth.ToString + """ height=""" + intheight.ToString + """ /> "
            strSMIL += "</layout> "
            strSMIL += "</head> "

            ' 4 Definition of body
            strSMIL += "<body> "
            strSMIL += "<par repeatCount=""indefinite""> "

            ' 5 Loop with image reading
            strSMIL += "<seq repeatCount=""indefinite"" begin=""0"">  "
            ' The single image sits in its own indefinitely repeating seq, so it is shown again
            ' every intDuration seconds.
            strSMIL += "<img src=""" + strImageName + """ dur=""" + intDuration.ToString + "s"" />  "
            strSMIL += "</seq> "

            ' 6 Define color for led light 4
            If intStatusLEDLevel > 0 Then
                strSMIL += "<seq repeatCount=""indefinite"" begin=""0"">"
                strSMIL += "<ref src=""adapi:lightControl"" dur=""" + intDuration.ToString + "s"">"
                ' The mask keeps only the low 24 bits and X6 pads to six hex digits, so 255
                ' becomes #0000FF and &H1FF0000 becomes #FF0000.
                strSMIL += "<param name=""frame"" value=""constant;level=" & intStatusLEDLevel & ";color=#" & (&HFFFFFF And lngStatusLEDColor).ToString("X6") & """ /> "
                strSMIL += "</ref>"
                strSMIL += "</seq> "
            End If
            strSMIL += "</par> "
            strSMIL += "</body> "
            strSMIL += "</smil>"
            Return strSMIL
        End Function

        Public Shared Function CreateMultiImageIndex( _
                                ByVal intWidth As Integer, _
                                ByVal intheight As Integer, _
                                ByVal strListOfFiles As String, _
                                ByVal intDuration As Integer, _
                                ByVal intStatusLEDLevel As Integer, _
                                ByVal lngStatusLEDColor As Long) As String

            ' Create multi image SMIL file
            Dim strSMIL As String = ""

            ' 1 Definition of smil code
            strSMIL += "<smil> "

            ' 2 Definition of head
            strSMIL += "<head> "

            ' 3 Definition of the dimension of image
            strSMIL += "<layout> "
            strSMIL += "<root-layout width=""" + intWidth.ToString + """ height=""" + intheight.ToString + """ /> "
            strSMIL += "</layout> "
            strSMIL += "</head> "

            ' 4 Definition of body
            strSMIL += "<body> "
            strSMIL += "<par repeatCount=""indefinite""> "
            strSMIL += "<seq repeatCount=""indefinite"" begin=""0"">  "

            ' 5 Loop with image reading
            Dim aListOfFiles As String()
            ' Split keeps every entry as written, so "a.png, b.png" gives " b.png" with a leading
            ' space, a trailing comma adds an empty src, and an empty list still yields one img
            ' with an empty src.
            aListOfFiles = Split(strListOfFiles, ",")
            Dim strShortFileName As String

            ' Every file gets the same duration, so one cycle lasts count times intDuration: three
            ' files at 10 seconds loop every 30 seconds.
            For Each strShortFileName In aListOfFiles
                strSMIL += "<img src=""" + strShortFileName + """ dur=""" + intDuration.ToString + "s"" />  "
            Next
            strSMIL += "</seq> "

            ' 6 Define color for led light 4
            If intStatusLEDLevel > 0 Then
                strSMIL += "<seq repeatCount=""indefinite"" begin=""0"">"
                ' The light command lasts intDuration rather than the whole image cycle; its seq
                ' repeats indefinitely, so it is reissued every intDuration seconds in parallel
                ' with the images.
                strSMIL += "<ref src=""adapi:lightControl"" dur=""" + intDuration.ToString + "s"">"
                strSMIL += "<param name=""frame"" value=""constant;level=" & intStatusLEDLevel & ";color=#" & (&HFFFFFF And lngStatusLEDColor).ToString("X6") & """ /> "
                strSMIL += "</ref>"
                strSMIL += "</seq> "
            End If
            strSMIL += "</par> "
            strSMIL += "</body> "
            strSMIL += "</smil>"
            Return strSMIL
        End Function
    End Class
#End Region

#Region "#B : Compose in SMIL of image"

    ''' <summary>
    ''' Create only reads the fields set by the constructor, so it can be called repeatedly and
    ''' returns the same markup each time.
    ''' </summary>
    Public Class IndexSMIL
        Private mResolutionX As Integer                         ' Resolution orizontal
        Private mResolutionY As Integer                         ' Resolution vertical
        Private mImageCount As Integer                          ' Number of image
        Private mDuration As Integer                            ' Seconds before pass to next image
        Private mMoviePositionX As Integer                      ' Movie position X
        Private mMoviePositionY As Integer                      ' Movie position Y
        Private mMovieWidth As Integer                          ' Movie width
        Private mMovieHeight As Integer                         ' Movie height
        Private mMovieLocation As String                        ' Movie location
        Public Sub New(ByVal ResolutionX As Integer, ByVal ResolutionY As Integer, _
                       ByVal ImageCount As Integer, ByVal Duration As Integer, _
                       ByVal MoviePositionX As Integer, ByVal MoviePositionY As Integer, _
                       ByVal MovieWidth As Integer, ByVal MovieHeight As Integer, ByVal MovieLocation As String)
            mResolutionX = ResolutionX
            mResolutionY = ResolutionY
            mImageCount = ImageCount
            mDuration = Duration
            mMoviePositionX = MoviePositionX
            mMoviePositionY = MoviePositionY
            mMovieWidth = MovieWidth
            mMovieHeight = MovieHeight
            mMovieLocation = MovieLocation
        End Sub

        ' Create image list SMIL file
        Public Function Create() As String
            Dim strSMIL As String = ""
            Dim i As Integer

            ' 1 Definition of smil language 
            strSMIL += "<smil> "

            ' 2 Definition of header file
            strSMIL += "<head> "

            ' 3 Definition of the image dimension
            strSMIL += "<layout> "
            strSMIL += "<root-layout width=""" & mResolutionX & """ height=""" & mResolutionY & """ /> "
            ' The background region fills the whole root layout at z-index 1, and the overlay
            ' region at z-index 2 is drawn above it.
            strSMIL += "<region regionName=""background"" top=""0"" left=""0"" width=""" & mResolutionX & """ height=""" & mResolutionY & """ z-index=""1"" /> "

            ' 4 Definition of the movie dimension
            strSMIL += "<region regionName=""overlay"" left=""" & mMoviePositionX & """ top=""" & mMoviePositionY & """ width=""" & mMovieWidth & """ height=""" & mMovieHeight & """ z-index=""2"" /> "
            strSMIL += "</layout> "
            strSMIL += "</head> "

            ' 5 Definition of the body
            strSMIL += "<body> "
            ' Only a count of exactly 1 takes this branch. Zero or a negative count goes to the
            ' Else branch, where the loop runs no times and leaves an empty image sequence beside
            ' the video.
            If mImageCount = 1 Then

                ' 5.1 All images is only 1
                strSMIL += "<par repeatCount=""indefinite""> "
                ' In the single-image case the picture has no region or duration and stays up for
                ' the whole indefinitely repeating par.
                strSMIL += "<img src=""picture.jpg"" /> "
                ' Escape turns XML-special characters such as & or quotes into entities, so a
                ' movie location with a query string still forms a valid attribute.
                strSMIL += "<video src=""" + System.Security.SecurityElement.Escape(mMovieLocation) + """ region=""overlay"" /> "
                strSMIL += "</par> "
            Else

                ' 5.2  All images is more than 1
                strSMIL += "<par> "

                ' 5.3 First loop for image position dimention
                strSMIL += "<seq repeatCount=""indefinite""> "
                For i = 1 To mImageCount
                    ' D2 pads the index to two digits: 3 gives picture03.jpg, 12 gives
                    ' picture12.jpg, and 100 gives picture100.jpg.
                    strSMIL += "<img src=""picture" & i.ToString("D2") & ".jpg"" region=""background"" dur=""" & mDuration & "s"" /> "
                Next
                strSMIL += "</seq> "

                ' 5.4 Second loop for movie dimention
                strSMIL += "<par repeatCount=""indefinite""> "
                ' The video sits in its own indefinitely repeating par, so it loops independently
                ' of the image timing set by mDuration.
                strSMIL += "<video src=""" + System.Security.SecurityElement.Escape(mMovieLocation) + """ region=""overlay"" /> "
                strSMIL += "</par> "
                strSMIL += "</par> "
            End If
            strSMIL += "</body> "
            strSMIL += "</smil>"
            ' Assigning to the function name sets the return value.
            Create = strSMIL
        End Function
    End Class
#End Region
End Namespace
