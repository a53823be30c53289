' Converts image bytes into JPEG streams or files, deletes a movie file from disk once no other
' upload uses the same file hash, and reads task, sequence and last-image details from the
' NVFTPUpload, NVImages, NVSequences, NVMovies and NVTerminal tables. Each database method opens
' its own connection from the connection string it is given and binds caller values as SQL
' parameters. On error each method writes to the console and does not throw: lookups return
' Nothing or an ID of -1, and the other methods stop early. The JPEG methods find their codec
' through GetEncoderInfo, and WriteJpegToStream can also save a copy through WriteImageToDisk.
Imports System.Data.SqlClient

Public Class vmMedia

#Region "Types"
    ''' <summary>
    ''' Result of GetSequenceDetails; note that the constructor takes ID, ImageCount, Duration in
    ''' that order, which is not the order the fields are declared in.
    ''' </summary>
    Public Structure sSequence
        Public ID As Integer
        Public Duration As Integer
        Public ImageCount As Integer

        Public Sub New(ByVal ID As Integer, ByVal ImageCount As Integer, ByVal Duration As Integer)

            Me.ID = ID
            Me.ImageCount = ImageCount
            Me.Duration = Duration

        End Sub
    End Structure

    ''' <summary>
    ''' Result of GetCurrentTaskID, where an ID of -1 means no matching task was found and Type then
    ''' keeps its default of 0.
    ''' </summary>
    Public Structure sTask
        Public ID As Integer
        Public Type As Integer

        Public Sub New(ByVal ID As Integer, ByVal Type As Integer)

            Me.ID = ID
            Me.Type = Type

        End Sub
    End Structure

    Public Structure sMovie
        Public ID As Integer
        Public Name As String
        Public PositionX As Integer
        Public PositionY As Integer
        Public Width As Integer
        Public Height As Integer

        Public Sub New(ByVal ID As Integer, ByVal Name As String, ByVal PositionX As Integer, ByVal PositionY As Integer, _
                       ByVal Width As Integer, ByVal Height As Integer)

            Me.Name = Name
            Me.ID = ID
            Me.PositionX = PositionX
            Me.PositionY = PositionY
            Me.Width = Width
            Me.Height = Height

        End Sub
    End Structure
#End Region
#Region "Image Transformations"
    ''' <summary>
    ''' Decodes bytImage, saves an optional disk copy, then encodes the image as JPEG at quality 100
    ''' into a new stream; Save leaves the stream's position at its end, so a reader must rewind it
    ''' first. On any failure, including bytes that are not a decodable image, the error goes to the
    ''' console, the main form log and the database log with a "Task #C&lt;id&gt; [connector]"
    ''' prefix, and Nothing is returned.
    ''' </summary>
    Public Shared Function WriteJpegToStream(ByVal bytImage As Byte(), ByRef strFileName As String, ByVal intTaskID As Integer, ByVal strConnectorName As String) As IO.MemoryStream
        Dim msReturn As IO.MemoryStream = New IO.MemoryStream
        Try
            Dim bmpImage As New Bitmap(New IO.MemoryStream(bytImage))
            Dim eparJpegQuality As Imaging.EncoderParameter
            Dim eprGeneral_Parameter As Imaging.EncoderParameters = New Imaging.EncoderParameters(1)

            eparJpegQuality = New Imaging.EncoderParameter(Imaging.Encoder.Quality, 100L)
            eprGeneral_Parameter.Param(0) = eparJpegQuality
            Dim iciByte As Imaging.ImageCodecInfo = GetEncoderInfo("image/jpeg")
            ' An empty file name skips the disk copy; WriteImageToDisk catches its own errors, so
            ' a failed copy still lets the stream be produced.
            If strFileName <> "" Then
                WriteImageToDisk(bmpImage, strFileName)
            End If
            bmpImage.Save(msReturn, iciByte, eprGeneral_Parameter)
            bmpImage.Dispose()
        Catch exError As Exception
            Console.WriteLine(exError.ToString)
            frmMain.UpdateLog("Task #C" & intTaskID.ToString & " [" & strConnectorName & "] : " & exError.ToString)
            vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & intTaskID.ToString & " [" & strConnectorName & "] " & exError.ToString)
            msReturn = Nothing
        End Try
        Return msReturn
    End Function
    ''' <summary>
    ''' The folder comes from CommonAppDataPath by replacing "\&lt;ProductVersion&gt;" with
    ''' "\images\", so "...\Product\&lt;version&gt;" becomes the sibling "...\Product\images\".
    ''' Unlike the stream copy, this save uses ImageFormat.Jpeg with the encoder's default settings.
    ''' Errors only reach the console.
    ''' </summary>
    Public Shared Sub WriteImageToDisk(ByVal bmpImage As Bitmap, ByVal strFileName As String)
        Try
            If Not IO.Directory.Exists(Replace(Application.CommonAppDataPath, "\" & Application.ProductVersion, "\images\")) Then
                IO.Directory.CreateDirectory(Replace(Application.CommonAppDataPath, "\" & Application.ProductVersion, "\images\"))
            End If
            bmpImage.Save(Replace(Application.CommonAppDataPath, "\" & Application.ProductVersion, "\images\") & strFileName, Imaging.ImageFormat.Jpeg)
        Catch exError As Exception
            Console.WriteLine(exError.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True unless any step throws, in which case it returns False after writing to the
    ''' console; an undecodable byte array or an unwritable target path both give False.
    ''' </summary>
    Public Shared Function ExportImageToFile(ByVal bytImage As Byte(), ByVal strTarget As String) As Boolean
        ExportImageToFile = True
        Try
            Dim iciByte As Imaging.ImageCodecInfo
            Dim eparJpegCompression As Imaging.EncoderParameter

            Dim bmpImage As New Bitmap(New IO.MemoryStream(bytImage))
            Dim eprGeneral_Parameter As Imaging.EncoderParameters = New Imaging.EncoderParameters(2)

            Dim eparJpegQuality As New Imaging.EncoderParameter(Imaging.Encoder.Quality, 100L)
            eparJpegCompression = New Imaging.EncoderParameter(Imaging.Encoder.Compression, 0L)
            eprGeneral_Parameter.Param(0) = eparJpegQuality
            eprGeneral_Parameter.Param(1) = eparJpegCompression

            iciByte = GetEncoderInfo("image/jpeg")

            ' Saved through a FileStream, so the path is opened by the runtime (which maps "\" under Mono) and not by GDI+.
            Using fsTarget As New IO.FileStream(strTarget, IO.FileMode.Create)
                bmpImage.Save(fsTarget, iciByte, eprGeneral_Parameter)
            End Using
            bmpImage.Dispose()
        Catch exError As Exception
            Console.WriteLine(exError.ToString)
            ExportImageToFile = False
        End Try
    End Function

    ''' <summary>
    ''' Returns the image of the latest upload for the terminal that started strictly before
    ''' StartDateTime. It returns Nothing when there is no such row, when its Image column is NULL,
    ''' or when the query fails.
    ''' </summary>
    Public Shared Function GetLastImage(ByVal intTerminalID As Integer, ByVal StartDateTime As Date, ByVal ConnectString As String) As Byte()
        Dim strSQL As String
        Dim bytLastImage As Byte() = Nothing

        Try
            Using dbconConnection As SqlConnection = New SqlConnection(ConnectString)
                dbconConnection.Open()
                strSQL = "select "
                strSQL = strSQL & "NVImages.Image "
                strSQL = strSQL & "from NVImages "
                strSQL = strSQL & "inner join NVFTPUpload "
                strSQL = strSQL & "on NVImages.ID = NVFTPUpload.NVImageID "
                strSQL = strSQL & "inner join NVTerminal "
                strSQL = strSQL & "on NVTerminal.ID = NVFTPUpload.NVTerminalID "
                strSQL = strSQL & "where NVTerminal.ID = @TerminalID "
                ' Both sides are compared as text in the "yyyy-MM-dd HH:mm:ss" shape of style 120.
                ' The fields are fixed-width and zero-padded with the largest unit first, so
                ' string order equals time order. Fractional seconds are dropped, so an upload
                ' starting in the same second as StartDateTime does not count as earlier.
                strSQL = strSQL & "and CONVERT(varchar,NVFTPUpload.DateTime_From,120 ) < @StartDateTime "
                strSQL = strSQL & "order by DateTime_From desc "
                Using cmdReader As SqlCommand = New SqlCommand(strSQL, dbconConnection)
                    cmdReader.Parameters.AddWithValue("@TerminalID", intTerminalID)
                    ' HH gives 24-hour time to match style 120; "hh" would make afternoon times
                    ' sort before morning ones.
                    cmdReader.Parameters.AddWithValue("@StartDateTime", Format(StartDateTime, "yyyy-MM-dd HH:mm:ss"))
                    Using dtrReader As SqlDataReader = cmdReader.ExecuteReader
                        ' Only the first row is read, which the descending order makes the most
                        ' recent one.
                        If dtrReader.Read Then
                            If Not IsDBNull(dtrReader.Item("Image")) Then
                                bytLastImage = dtrReader.Item("Image")
                            End If
                        End If
                    End Using
                End Using
            End Using
        Catch exError As Exception
            Console.WriteLine(exError.ToString)
        End Try
        Return bytLastImage
    End Function

#End Region
    ''' <summary>
    ''' Deletes PhysicalPath only when no other movie ID with the same FileHash is still referenced
    ''' by an upload row whose Type is not 11. If any such row exists, the file is kept.
    ''' </summary>
    Public Shared Sub RemoveMovieFile(ByVal IsLocal As Boolean, ByVal MovieID As Integer, ByVal FileHash As String, ByVal PhysicalPath As String, _
                                      ByVal DBConnectString As String)
        Dim strSQL As String
        Try
            Using dbconConnection As SqlConnection = New SqlConnection(DBConnectString)
                dbconConnection.Open()
                strSQL = "select NVMovies.ID MovieID "
                strSQL = strSQL & "from NVMovies "
                strSQL = strSQL & "inner join NVFTPUpload "
                strSQL = strSQL & "on NVMovies.ID = NVFTPUpload.NVMovieID "
                strSQL = strSQL & "where NVMovies.ID <> @MovieID "
                strSQL = strSQL & "and NVFTPUpload.Type <> 11 "
                strSQL = strSQL & "and NVMovies.FileHash = @FileHash "

                Using cmdReader As SqlCommand = New SqlCommand(strSQL, dbconConnection)
                    cmdReader.Parameters.AddWithValue("@MovieID", MovieID)
                    ' A Nothing hash is bound as an empty string so the parameter always carries a
                    ' value; it then matches only movies whose stored hash is empty.
                    cmdReader.Parameters.AddWithValue("@FileHash", If(FileHash, ""))
                    Using dtrReader As SqlDataReader = cmdReader.ExecuteReader
                        If Not dtrReader.Read Then
                            If IO.File.Exists(PhysicalPath) Then
                                Dim blnError As Boolean = True
                                Dim intCount As Integer = 0
                                ' Makes up to six delete attempts, resetting blnError before each
                                ' one. Only an IOException leads to another attempt, but every
                                ' failure waits 5 seconds. For a file locked for 12 seconds,
                                ' attempts at about 0, 5 and 10 s fail and the one at about 15 s
                                ' succeeds. Six failures block for about 30 s and leave the file
                                ' in place, all while the reader and connection stay open.
                                While blnError = True And intCount < 6
                                    Try
                                        blnError = False
                                        IO.File.Delete(PhysicalPath)
                                    Catch exError As Exception
                                        If TypeOf (exError) Is IO.IOException Then
                                            blnError = True
                                        End If
                                        Threading.Thread.Sleep(5000)
                                    End Try
                                    intCount = intCount + 1
                                End While
                            End If
                        End If
                    End Using
                End Using
            End Using
        Catch exError As Exception
            Console.WriteLine(exError.ToString)
        End Try
    End Sub

#Region "Media Information"
    ''' <summary>
    ''' Scans the installed encoders for an exact, case-sensitive MIME match and returns the first
    ''' one found, or Nothing if none matches.
    ''' </summary>
    Public Shared Function GetEncoderInfo(ByVal mineType As String) As Imaging.ImageCodecInfo
        Dim iciReturn As Imaging.ImageCodecInfo
        Dim iciImageEncoders As Imaging.ImageCodecInfo()
        iciImageEncoders = Imaging.ImageCodecInfo.GetImageEncoders()

        For Each iciReturn In iciImageEncoders
            If iciReturn.MimeType = mineType Then
                Return (iciReturn)
            End If
        Next iciReturn
        Return Nothing
    End Function

    ''' <summary>
    ''' The defaults of ID -1, ImageCount 1 and Duration 0 are returned when the task has no linked
    ''' sequence or the query fails.
    ''' </summary>
    Public Shared Function GetSequenceDetails(ByVal TaskID As Integer, ByVal DBConnectString As String) As sSequence
        Dim strSQL As String
        Dim sequReturn As sSequence

        sequReturn.ID = -1
        sequReturn.ImageCount = 1
        Try
            Using dbconConnection As SqlConnection = New SqlConnection(DBConnectString)
                dbconConnection.Open()
                strSQL = "select "
                strSQL = strSQL & "NVSequences.ID SequenceID, ImageCount, Interval "
                strSQL = strSQL & "from NVSequences "
                strSQL = strSQL & "inner join NVFTPUpload "
                strSQL = strSQL & "on NVSequences.ID = NVFTPUpload.NVSequenceID "
                strSQL = strSQL & "where NVFTPUpload.ID = @TaskID "

                Using cmdReader As SqlCommand = New SqlCommand(strSQL, dbconConnection)
                    cmdReader.Parameters.AddWithValue("@TaskID", TaskID)
                    Using dtrReader As SqlDataReader = cmdReader.ExecuteReader
                        If dtrReader.Read Then
                            ' Item returns Object and is converted implicitly. A NULL in any of
                            ' the three columns throws, and the catch then returns whatever fields
                            ' were already set.
                            sequReturn.ID = dtrReader.Item("SequenceID")
                            sequReturn.ImageCount = dtrReader.Item("ImageCount")
                            ' Duration is filled from the Interval column.
                            sequReturn.Duration = dtrReader.Item("Interval")
                        End If
                    End Using
                End Using
            End Using
        Catch exError As Exception
            Console.WriteLine(exError.ToString)
        End Try
        Return sequReturn
    End Function

    ''' <summary>
    ''' Finds the most recently started task for the terminal whose start is at or before the
    ''' server's current time (GetDate), skipping intNotThisTaskID and keeping only the screen task
    ''' types listed below. The comparison is at second precision, so a task starting in the current
    ''' second is included.
    ''' </summary>
    Public Shared Function GetCurrentTaskID(ByVal intTerminalID As Integer, ByVal intNotThisTaskID As Integer, ByVal strDBConnectString As String) As sTask
        Dim strSQL As String
        Dim taskReturn As sTask
        taskReturn.ID = -1

        Try
            Using dbconConnection As SqlConnection = New SqlConnection(strDBConnectString)
                dbconConnection.Open()
                ' Top 1 combined with the descending order on DateTime_From picks the latest
                ' start.
                strSQL = "select Top 1 "
                strSQL = strSQL & "NVFTPUpload.ID TaskID, NVFTPUpload.Type TaskType "
                strSQL = strSQL & "from NVFTPUpload "
                strSQL = strSQL & "inner join NVTerminal "
                strSQL = strSQL & "on NVTerminal.ID = NVFTPUpload.NVTerminalID "
                strSQL = strSQL & "where NVTerminal.ID = @TerminalID "
                strSQL = strSQL & "and NVFTPUpload.ID <> @NotThisTaskID "
                strSQL = strSQL & "and CONVERT(varchar,NVFTPUpload.DateTime_From,120) <= CONVERT(varchar,GetDate(),120) "
                strSQL = strSQL & "and ("
                ' The picture and sequence task types are joined into the SQL text as numbers, so adding a type
                ' means adding a line here.
                strSQL = strSQL & "NVFTPUpload.Type = " & ComChannel.TaskType.vmDefaultScreen & " "
                strSQL = strSQL & "or NVFTPUpload.Type = " & ComChannel.TaskType.vmScreen & " "
                strSQL = strSQL & "or NVFTPUpload.Type = " & ComChannel.TaskType.vmPublicScreen & " "
                strSQL = strSQL & "or NVFTPUpload.Type = " & ComChannel.TaskType.vmManualScreen & " "
                strSQL = strSQL & "or NVFTPUpload.Type = " & ComChannel.TaskType.vmManualDefaultScreen & " "
                strSQL = strSQL & "or NVFTPUpload.Type = " & ComChannel.TaskType.vmPublicMultiScreen & " "
                strSQL = strSQL & "or NVFTPUpload.Type = " & ComChannel.TaskType.vmMultiScreen & " "
                strSQL = strSQL & "or NVFTPUpload.Type = " & ComChannel.TaskType.vmPublicDefaultScreen & " "
                strSQL = strSQL & "or NVFTPUpload.Type = " & ComChannel.TaskType.vmManualMultiScreen & " "
                strSQL = strSQL & ") "
                strSQL = strSQL & "order by DateTime_From desc "

                Using cmdReader As SqlCommand = New SqlCommand(strSQL, dbconConnection)
                    cmdReader.Parameters.AddWithValue("@TerminalID", intTerminalID)
                    cmdReader.Parameters.AddWithValue("@NotThisTaskID", intNotThisTaskID)
                    Using dtrReader As SqlDataReader = cmdReader.ExecuteReader
                        If dtrReader.Read Then
                            taskReturn.ID = dtrReader.Item("TaskID")
                            taskReturn.Type = dtrReader.Item("TaskType")
                        End If
                    End Using
                End Using
            End Using
        Catch exError As Exception
            Console.WriteLine(exError.ToString)
        End Try
        Return taskReturn
    End Function
#End Region
End Class
