' Exports one task's media into a local export folder and builds the HTML pages that display it.
' UploadMovie is the entry path: it reads the task's terminal and movie row from SQL Server, and
' for a local movie clears the folder and copies the movie file in. It then exports either a
' numbered image sequence through UploadSequence or a single picture through UploadSingle, and
' both write through SendImage. The Generate methods fill text templates from the working
' directory with resolution, colours, interval and tags that point at the same pictureNN.jpg
' names, and write h5media.html or index.html into that folder. Failures are caught, written to
' the console, the form log and the database log, and returned as False or a movie ID of -1.
Imports System.Net
Imports System.Text
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Data.SqlClient

Namespace vmHTML
    Public Class General

    End Class

    Public Class Files

#Region "Common"
        ''' <summary>
        ''' Each Upload method opens its own connection from this string, and the constructor hands
        ''' the same string to vmLog.
        ''' </summary>
        Private mDBConnectString As String
        ''' <summary>
        ''' Appears in every log line here, and UploadMovie uses it to select the NVFTPUpload row;
        ''' UploadSingle and UploadSequence select rows by their own TaskID parameter instead.
        ''' </summary>
        Private mTaskID As Integer
        Private mConnectorName As String
        Private mHost As String
        Private mCredential As NetworkCredential
        Private mDeviceID As Integer
        Private mDeviceName As String
        Private mReload As Integer
        Private mResolutionX, mResolutionY As Integer
        ''' <summary>
        ''' This is the destination of every exported file. SendImage may append a trailing
        ''' backslash to this field, which changes the value that every later call in this instance
        ''' sees.
        ''' </summary>
        Private mExportPath As String
        Private mDebugMode As Boolean
        ''' <summary>
        ''' ConnectString writes a Shared field, so setting it through this instance also sets the
        ''' connection string for every WriteToDBLog call, including calls made from other
        ''' instances.
        ''' </summary>
        Private vmlWrite As vmLog = New vmLog()

        ''' <summary>
        ''' Only stores settings and does no file or database work. TaskID is passed ByRef but is
        ''' only read.
        ''' </summary>
        Sub New(ByVal ConnectorName As String, ByRef TaskID As Integer, ByVal Credendial As System.Net.NetworkCredential, ByVal DeviceID As Integer, ByVal DeviceName As String, ByVal Reload As Integer, ByVal ResolutionX As Integer, ByVal ResolutionY As Integer, ByVal ExportPath As String, ByVal DebugMode As Boolean, ByVal DBConnectString As String)
            mConnectorName = ConnectorName
            mTaskID = TaskID
            mCredential = Credendial
            mDeviceID = DeviceID
            mDeviceName = DeviceName
            ' Reload is scaled by 1000, so 30 becomes 30000, and GenerateIndexHTML writes that
            ' number into [@reload].
            mReload = Reload * 1000
            mResolutionX = ResolutionX
            mResolutionY = ResolutionY
            mExportPath = ExportPath
            mDebugMode = DebugMode
            mDBConnectString = DBConnectString
            vmlWrite.ConnectString = mDBConnectString
        End Sub

        ''' <summary>
        ''' Leaves the export folder existing and free of top-level files, and returns False after
        ''' logging if either step throws. Subfolders and their contents stay, because GetFiles is
        ''' not recursive.
        ''' </summary>
        Public Function ClearRemoteDirectory() As Boolean
            Dim bolStatus As Boolean = True
            ' Clear currently stored files
            Try
                ' Check if export folder exists; create if it doesn't
                If Not System.IO.Directory.Exists(mExportPath) Then
                    ' A newly created folder is already empty, so the delete pass runs only for a
                    ' folder that existed before.
                    System.IO.Directory.CreateDirectory(mExportPath)
                Else
                    ' Clear previously exported files
                    Try
                        Dim strFiles() As String, strFile As String
                        strFiles = System.IO.Directory.GetFiles(mExportPath, "*")
                        ' A failure on one file ends the loop. Files deleted before it stay
                        ' deleted, later ones remain, and the method returns False.
                        For Each strFile In strFiles
                            System.IO.File.Delete(strFile)
                        Next
                    Catch exFile As Exception
                        Console.WriteLine(exFile.ToString)
                        frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & exFile.ToString)
                        vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & exFile.ToString)
                        bolStatus = False
                    End Try
                End If
            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                bolStatus = False
            End Try
            Return bolStatus
        End Function

        ''' <summary>
        ''' Exports the image of one NVFTPUpload row. It returns True when the row is missing or its
        ''' Image is null, because only an exception makes it return False.
        ''' </summary>
        Public Function UploadSingle(ByVal TaskID As Integer) As Boolean
            Dim bolStatus As Boolean = True
            Try
                ' Get full file path image file
                Dim cnString As SqlConnection = New SqlConnection(mDBConnectString)
                Using cnString
                    cnString.Open()
                    Dim strQuery As String = ""
                    strQuery = "select "
                    strQuery &= "NVFTPUpload.ID, "
                    strQuery &= "NVImages.Image, NVImages.Name ImageName "
                    strQuery &= "from NVFTPUpload "
                    strQuery &= "inner join NVImages "
                    strQuery &= "on NVFTPUpload.NVImageID = NVImages.ID "
                    ' The ID is joined into the SQL text as a number. An ID with no matching row
                    ' exports nothing.
                    strQuery &= "where NVFTPUpload.ID = " & TaskID & " "
                    Using sqlCmd As New SqlCommand(strQuery, cnString)
                        Using reader As SqlDataReader = sqlCmd.ExecuteReader()
                            If reader.Read() Then
                                If Not IsDBNull(reader("Image")) Then
                                    Dim bytImageBuffer As Byte() = reader("Image")
                                    Dim imgStream As System.IO.MemoryStream
                                    imgStream = vmMedia.WriteJpegToStream(bytImageBuffer, mDeviceID.ToString() & ".jpg", TaskID, mConnectorName)
                                    ' The raw database bytes are written under the fixed name
                                    ' picture01.jpg whatever the image's Name column holds. This
                                    ' matches the first tag the display pages build, so an
                                    ' ImageCount of 1 finds this file.
                                    Call SendImage("picture01.jpg", bytImageBuffer)
                                End If
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                bolStatus = False
            End Try
            Return bolStatus
        End Function

        ''' <summary>
        ''' Runs two queries on one connection. The first reads the terminal name and interval. The
        ''' second streams the sequence's images in SequenceOrder and writes picture01.jpg,
        ''' picture02.jpg and so on. It returns False on the first null image, failed write or
        ''' exception, and files already written stay on disk.
        ''' </summary>
        Public Function UploadSequence(ByVal TaskID As Integer) As Boolean
            Dim bolStatus As Boolean = True
            Dim intImageCount As Integer = 0

            Dim strTerminalName As String = ""
            Dim strImageTag As String = ""
            Dim strImageTags As String = ""
            Dim intDuration As Integer

            Try
                Dim cnString As SqlConnection = New SqlConnection(mDBConnectString)
                Using cnString
                    cnString.Open()
                    ' Get timing information
                    Dim strQuery As String = ""
                    strQuery = "select "
                    strQuery &= "NVTerminal.Name TerminalName,  "
                    strQuery &= "NVSequences.Interval Duration "
                    strQuery &= "from NVFTPUpload "
                    strQuery &= "inner join NVterminal "
                    strQuery &= "on NVFTPUpload.NVTerminalID = NVTerminal.ID "
                    strQuery &= "inner join NVSequences "
                    strQuery &= "on NVTerminal.ID = NVSequences.NVTerminalID "
                    strQuery &= "where NVFTPUpload.ID = " & TaskID & " "
                    Using sqlCmd As New SqlCommand(strQuery, cnString)
                        Using reader As SqlDataReader = sqlCmd.ExecuteReader()
                            ' Only the first row is read, so with several NVSequences rows for the
                            ' terminal the rest are ignored. With no row the values stay "" and 0,
                            ' and a DBNull Duration throws during conversion into the Catch.
                            If reader.Read() Then
                                strTerminalName = reader("TerminalName").ToString()
                                intDuration = reader("Duration")
                            End If
                        End Using
                    End Using
                    ' Get sequence images
                    strQuery = "select "
                    strQuery &= "NVFTPUpload.ID, NVFTPUpload.Counter, "
                    strQuery &= "NVImages.Image, NVImages.Name ImageName, "
                    strQuery &= "NVSequences.ImageCount ImageCount "
                    strQuery &= "from NVSequences, NVImages, NVFTPUpload "
                    strQuery &= "where NVFTPUpload.NVSequenceID = NVSequences.ID "
                    strQuery &= "and NVImages.NVSequenceID = NVSequences.ID "
                    strQuery &= "and NVFTPUpload.ID = " & TaskID & " "
                    strQuery &= "order by NVImages.SequenceOrder "
                    Using sqlCmd As New SqlCommand(strQuery, cnString)
                        Using reader As SqlDataReader = sqlCmd.ExecuteReader()
                            Dim bytImageBuffer As Byte()
                            Dim strImageName As String
                            intImageCount = 0
                            Dim imgStream As System.IO.MemoryStream
                            ' VB's And evaluates both operands, so Read still runs once more after
                            ' bolStatus turns False. The loop ends either way, and the extra call
                            ' only advances the reader.
                            While reader.Read() And bolStatus
                                If Not IsDBNull(reader("Image")) Then
                                    bytImageBuffer = reader("Image")
                                    imgStream = vmMedia.WriteJpegToStream(bytImageBuffer, mDeviceID.ToString & ".jpg", TaskID, mConnectorName)
                                    intImageCount += 1
                                    ' intImageCount counts only written images. D2 pads to two
                                    ' digits: 1 gives picture01.jpg, 12 gives picture12.jpg and
                                    ' 100 gives picture100.jpg. These names must match the tags
                                    ' the Generate methods build for the same ImageCount.
                                    strImageName = "picture" & intImageCount.ToString("D2") & ".jpg"
                                    bolStatus = SendImage(strImageName, bytImageBuffer)
                                    strImageTags &= strImageName & ","
                                    bytImageBuffer = Nothing
                                    imgStream = Nothing
                                Else
                                    ' A null Image ends the sequence, and the images exported
                                    ' before it remain in the folder.
                                    bolStatus = False
                                End If
                            End While
                            ' For two images the list grows to "picture01.jpg,picture02.jpg," and
                            ' the trailing comma is stripped here. A name is appended even when
                            ' its SendImage call returned False.
                            strImageTags = strImageTags.TrimEnd(",")
                        End Using
                    End Using
                End Using
            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & TaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                bolStatus = False
            End Try
            Return bolStatus
        End Function

        ''' <summary>
        ''' Selects the movie row by mTaskID, while the image export below uses TaskDetails.ID. It
        ''' returns the sMovie built from that row, and ID stays -1 when no row matches.
        ''' </summary>
        Public Function UploadMovie(ByVal TaskDetails As vmMedia.sTask) As vmMedia.sMovie
            Dim MediaDetails As New vmMedia.sMovie
            MediaDetails.ID = -1
            Dim bolMediaExists As Boolean = False
            Dim bolLocal As Boolean = True

            Dim strTerminalName As String = ""
            Dim strMoviePath As String = ""
            Dim bytData As Byte() = Nothing
            Dim strImageTag As String = ""
            Dim objReader As System.IO.BinaryReader
            Dim bytBuffer(), bytMedia() As Byte

            Try
                Dim cnString As SqlConnection = New SqlConnection(mDBConnectString)
                Using cnString
                    cnString.Open()
                    Dim strQuery As String = ""
                    strQuery = "select "
                    strQuery &= "NVTerminal.ID TerminalID, NVTerminal.IP_Add, NVTerminal.Login, NVTerminal.Password,   "
                    strQuery &= "NVTerminal.Name TerminalName, NVTerminal.Rotate, NVTerminal.Res_Horizontal ResolutionX, NVTerminal.Res_Vertical ResolutionY, "
                    strQuery &= "NVMovies.ID MovieID, NVMovies.Name MovieName, URL MovieURL, ParameterXML, "
                    strQuery &= "NVMovies.X MoviePositionX, NVMovies.Y MoviePositionY, NVMovies.Width MovieWidth, NVMovies.Height MovieHeight,"
                    strQuery &= "NVMovies.Local, NVMovies.PhysicalPath, NVMovies.PlayerType Player, "
                    strQuery &= "NVFTPUpload.DateTime_From StartDate, NVFTPUpload.NVSequenceID SequenceID "
                    strQuery &= "from NVTerminal, NVFTPUpload, NVMovies "
                    strQuery &= "where NVFTPUpload.NVTerminalID = NVTerminal.ID "
                    strQuery &= "and NVFTPUpload.NVMovieID = NVMovies.ID "
                    strQuery &= "and NVFTPUpload.ID = " & mTaskID & " "
                    Using sqlCmd As New SqlCommand(strQuery, cnString)
                        Using reader As SqlDataReader = sqlCmd.ExecuteReader()
                            If reader.Read() Then
                                ' The Local column decides whether the folder is cleared and the
                                ' movie file copied. A non-local movie skips both steps, and
                                ' images are still exported.
                                bolLocal = reader("Local")
                                strTerminalName = reader("TerminalName").ToString()
                                MediaDetails = New vmMedia.sMovie(reader("MovieID"), _
                                                                   reader("MovieName").ToString(), _
                                                                   reader("MoviePositionX"), _
                                                                   reader("MoviePositionY"), _
                                                                   reader("MovieWidth"), _
                                                                   reader("MovieHeight") _
                                                                   )
                                strMoviePath = reader("PhysicalPath").ToString()
                                If bolLocal Then
                                    ' Delete existing files in remote folder
                                    Call ClearRemoteDirectory()
                                    ' Upload movie to remote folder
                                    If System.IO.File.Exists(strMoviePath) Then
                                        frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : Movie " & MediaDetails.Name & " upload started - " & strTerminalName & ": ")
                                        vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : Movie " & MediaDetails.Name & " upload started - " & strTerminalName & ": ")
                                        ' The whole file is read into memory. BaseStream.Length is
                                        ' a Long that is narrowed to Integer for ReadBytes, so a
                                        ' file larger than Integer.MaxValue bytes throws
                                        ' OverflowException into the Catch, and the method returns
                                        ' ID -1.
                                        objReader = New System.IO.BinaryReader(System.IO.File.OpenRead(strMoviePath))
                                        Using objReader
                                            bytMedia = objReader.ReadBytes(objReader.BaseStream.Length())
                                        End Using
                                        ' The copy is named MediaDetails.Name, the same name
                                        ' GenerateMediaDisplayHTML puts in the video source, so
                                        ' both must agree.
                                        System.IO.File.WriteAllBytes(mExportPath & "\" & MediaDetails.Name, bytMedia)
                                    Else
                                        ' This is set only when the local movie file is missing.
                                        ' Its only effect is to skip the image export below, and
                                        ' MediaDetails is still returned with the row's values.
                                        bolMediaExists = True
                                    End If
                                End If
                                ' The Boolean results of UploadSequence and UploadSingle do not
                                ' change MediaDetails, so a failed image export shows only in the
                                ' logs.
                                If Not bolMediaExists Then
                                    ' upload images
                                    Select Case TaskDetails.Type
                                        ' The multi-screen task types export a numbered sequence; all
                                        ' other types export a single picture01.jpg.
                                        Case ComChannel.TaskType.vmPublicMultiScreen, ComChannel.TaskType.vmMultiScreen, ComChannel.TaskType.vmManualMultiScreen
                                            Call UploadSequence(TaskDetails.ID)
                                        Case Else
                                            Call UploadSingle(TaskDetails.ID)
                                    End Select
                                End If
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Exception
                ' The ID is reset so that the caller sees a failure even if MediaDetails had
                ' already been filled from the row before the exception.
                MediaDetails.ID = -1
                Console.WriteLine(ex.ToString)
                frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
            End Try
            Return MediaDetails
        End Function

#End Region

#Region "HTML"
        ''' <summary>
        ''' Makes sure the folder path ends in a backslash, then hands the bytes and full path to
        ''' vmMedia.ExportImageToFile and returns its result. An exception becomes False.
        ''' </summary>
        Private Function SendImage(strFileName As String, bytBuffer As Byte()) As Boolean
            Dim bolStatus As Boolean = True

            Try
                ' The change persists in the field: "C:\out" becomes "C:\out\" for every later use
                ' in this instance, including the paths the Generate methods build.
                If Right(mExportPath, 1) <> "\" Then
                    mExportPath = mExportPath & "\"
                End If
                bolStatus = vmMedia.ExportImageToFile(bytBuffer, mExportPath & strFileName)
            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                bolStatus = False
            End Try
            Return bolStatus
        End Function

        ''' <summary>
        ''' Fills the image-display template with the interval, one img tag per image, the
        ''' resolution and fixed colours, and writes the result to h5media.html. It returns False
        ''' when reading, filling or writing throws.
        ''' </summary>
        Public Function GenerateImageDisplayHTML(seqDetails As vmMedia.sSequence) As Boolean
            Dim bolStatus As Boolean = True
            Dim objFileReader As System.IO.StreamReader
            Dim strHTMLOpen, strHTMLClose, strImageTag As String
            Dim i As Integer
            Try
                objFileReader = Nothing
                ' The relative name resolves against the process's current directory. A missing
                ' template throws into the Catch, so the method returns False and writes no file.
                objFileReader = New System.IO.StreamReader("template.imagedisplay.txt")

                Using objFileReader
                    strHTMLOpen = objFileReader.ReadToEnd()
                End Using
                ' A Duration of 5 becomes "5000".
                strHTMLOpen = strHTMLOpen.Replace("[@interval]", (seqDetails.Duration * 1000).ToString)
                strHTMLClose = ""
                ' An ImageCount of 3 yields three tags, picture01 to picture03. An ImageCount of 0
                ' runs no iterations, so [@images] is replaced by an empty string.
                For i = 1 To seqDetails.ImageCount
                    strImageTag = "picture" & i.ToString("D2")
                    strHTMLClose &= "<img id=""" & strImageTag & """ src=""" & strImageTag & ".jpg"" />"
                Next
                strHTMLOpen = strHTMLOpen.Replace("[@images]", strHTMLClose)

                strHTMLOpen = strHTMLOpen.Replace("[@width]", mResolutionX.ToString)
                strHTMLOpen = strHTMLOpen.Replace("[@height]", mResolutionY.ToString)
                ' Both colours are bare hex digits with no leading #. A placeholder that the
                ' template lacks makes Replace return the text unchanged.
                strHTMLOpen = strHTMLOpen.Replace("[@color]", "000000")
                strHTMLOpen = strHTMLOpen.Replace("[@background-color]", "222222")
                ' The file is overwritten (append is False) in UTF-8. GenerateMediaDisplayHTML
                ' writes the same file, so whichever of the two runs last decides its content.
                Using objWriter As System.IO.StreamWriter = New System.IO.StreamWriter(mExportPath & "\h5media.html", False, System.Text.Encoding.UTF8)
                    objWriter.Write(strHTMLOpen.ToString)
                End Using

            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                bolStatus = False
            End Try
            Return bolStatus
        End Function

        ''' <summary>
        ''' Builds h5media.html the same way as GenerateImageDisplayHTML, but puts a video element
        ''' before the image tags and also fills the movie's position.
        ''' </summary>
        Public Function GenerateMediaDisplayHTML(SequenceDetails As vmMedia.sSequence, MediaDetails As vmMedia.sMovie) As Boolean
            Dim bolStatus As Boolean = True
            Dim objFileReader As System.IO.StreamReader
            Dim strHTMLOpen, strHTMLClose, strImageTag, strMediaTag As String
            Dim i As Integer
            Try
                objFileReader = Nothing
                objFileReader = New System.IO.StreamReader("template.mediadisplay.txt")

                Using objFileReader
                    strHTMLOpen = objFileReader.ReadToEnd
                End Using
                strHTMLOpen = strHTMLOpen.Replace("[@interval]", (SequenceDetails.Duration * 1000).ToString)
                ' Width and Height are inserted as they are. The video autoplays, loops and is
                ' muted.
                strMediaTag = "<video id=""media"" width=""" & MediaDetails.Width & """ height=""" & MediaDetails.Height & """ autoplay loop muted>"
                ' The type attribute comes from GetMediaType, so "promo.mp4" gives
                ' type="video/mp4; charset=UTF-8".
                strMediaTag &= "<source src=""" & MediaDetails.Name & """ type=""" & GetMediaType(MediaDetails.Name) & """>"
                strMediaTag &= "</video>"
                ' The image tags are appended to the same string after the video, so [@media]
                ' receives both and the template has no separate [@images] step.
                For i = 1 To SequenceDetails.ImageCount
                    strImageTag = "picture" & i.ToString("D2")
                    strMediaTag &= "<img id=""" & strImageTag & """ src=""" & strImageTag & ".jpg"" />"
                Next
                strHTMLOpen = strHTMLOpen.Replace("[@media]", strMediaTag)
                ' PositionX and PositionY come from the NVMovies X and Y columns that UploadMovie
                ' read.
                strHTMLOpen = strHTMLOpen.Replace("[@mediapositionx]", MediaDetails.PositionX.ToString)
                strHTMLOpen = strHTMLOpen.Replace("[@mediapositiony]", MediaDetails.PositionY.ToString)

                strHTMLOpen = strHTMLOpen.Replace("[@width]", mResolutionX.ToString)
                strHTMLOpen = strHTMLOpen.Replace("[@height]", mResolutionY.ToString)
                strHTMLOpen = strHTMLOpen.Replace("[@color]", "000000")
                strHTMLOpen = strHTMLOpen.Replace("[@background-color]", "222222")
                Using objWriter As System.IO.StreamWriter = New System.IO.StreamWriter(mExportPath & "\h5media.html", False, System.Text.Encoding.UTF8)
                    objWriter.Write(strHTMLOpen.ToString)
                End Using

            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                bolStatus = False
            End Try
            Return bolStatus
        End Function

        ''' <summary>
        ''' Fills the index template with the reload value, the resolution and fixed colours, and
        ''' writes index.html to the export folder. It returns False when reading or writing throws.
        ''' </summary>
        Public Function GenerateIndexHTML() As Boolean
            Dim bolStatus As Boolean = True
            Dim objFileReader As System.IO.StreamReader
            Try
                objFileReader = Nothing
                objFileReader = New System.IO.StreamReader("template.index.txt")
                Dim strHTML As String
                Using objFileReader
                    strHTML = objFileReader.ReadToEnd()
                End Using
                ' mReload is already multiplied by 1000, so a constructor Reload of 30 puts
                ' "30000" here.
                strHTML = strHTML.Replace("[@reload]", mReload.ToString)
                strHTML = strHTML.Replace("[@width]", mResolutionX.ToString)
                strHTML = strHTML.Replace("[@height]", mResolutionY.ToString)
                strHTML = strHTML.Replace("[@color]", "000000")
                strHTML = strHTML.Replace("[@background-color]", "222222")

                ' Overwrites any earlier index.html in UTF-8.
                Using objWriter As System.IO.StreamWriter = New System.IO.StreamWriter(mExportPath & "\index.html", False, System.Text.Encoding.UTF8)
                    objWriter.Write(strHTML.ToString)
                End Using
            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
                bolStatus = False
            End Try
            Return bolStatus
        End Function

        ''' <summary>
        ''' Maps a file name's extension to a MIME type string for the video source tag. An empty or
        ''' invalid name makes the FileInfo constructor throw, and when called from
        ''' GenerateMediaDisplayHTML that exception lands in its Catch.
        ''' </summary>
        Public Function GetMediaType(FileName As String) As String
            Dim chkFile As New System.IO.FileInfo(FileName)
            Dim strReturn As String
            ' Extension includes the leading dot, and lowering it lets "Clip.MP4" match ".mp4".
            Select Case chkFile.Extension.ToLower
                Case ".gif"
                    strReturn = "image/gif"
                Case ".jpg", ".jpeg"
                    strReturn = "image/jpeg"
                Case ".png"
                    strReturn = "image/png"
                Case ".html"
                    strReturn = "text/html"
                Case ".avi"
                    strReturn = "video/x-msvideo"
                Case ".mp4"
                    strReturn = "video/mp4"
                Case ".wmv"
                    strReturn = "video/x-ms-wmv"
                Case ".swf"
                    strReturn = "application/x-shockwave-flash"
                Case Else
                    ' An unknown extension, or a name with none, falls back to this generic type.
                    strReturn = "application/octet-stream"
            End Select
            ' The charset suffix is appended to every result, video types included, so ".avi"
            ' gives "video/x-msvideo; charset=UTF-8".
            Return strReturn & "; charset=UTF-8"
        End Function
#End Region

    End Class

End Namespace
