' Copies a task's sequence images out of SQL Server into a folder as numbered JPEG files. A caller
' builds the object with the task ID, connection string and export path. ClearRemoteDirectory
' prepares that folder by creating it, or by emptying it if it already exists. UploadSequence then
' reads the task's images in order and passes each one to UploadImage, which writes it under the
' export path. Failures are caught and returned as False instead of being thrown; UploadSequence
' also writes them to the main form's log and the database log.
Imports System.Net
Imports System.Data.SqlClient
Imports System.IO

Namespace vmFile
Public Class UNC
    Private mDBConnectString As String
    Private mTaskID As Integer
    Private mConnectorName As String
    Private mCredential As NetworkCredential
    Private mDeviceID As Integer
    Private mDeviceName As String
    Private mExportPath As String
    Private mDebugMode As Boolean
    Dim vmlWrite As New vmLog

    ''' <summary>
    ''' TaskID is passed ByRef, but it is only read here, so the instance keeps its own copy.
    ''' </summary>
    Public Sub New(ByVal ConnectorName As String, ByRef TaskID As Integer, ByVal Credendial As NetworkCredential, ByVal DeviceID As Integer, ByVal DeviceName As String, ByVal ExportPath As String, ByVal DebugMode As Boolean, ByVal DBConnectString As String)
        mConnectorName = ConnectorName
        mTaskID = TaskID
        mCredential = Credendial
        mDeviceID = DeviceID
        mDeviceName = DeviceName
        mExportPath = ExportPath
        mDebugMode = DebugMode
        mDBConnectString = DBConnectString
        vmlWrite.ConnectString = mDBConnectString
    End Sub

    ''' <summary>
    ''' Returns True once the folder exists and holds no top-level files. Subfolders are not
    ''' touched, because GetFiles lists only files at the top level. If a delete fails, the method
    ''' returns False, and files removed before the failure stay deleted.
    ''' </summary>
    Public Function ClearRemoteDirectory() As Boolean
        ' Delete all the directory's files.
        Dim fileName As String
        Try

            If Not IO.Directory.Exists(mExportPath) Then
                Directory.CreateDirectory(mExportPath)

            Else
                Try
                    For Each fileName In Directory.GetFiles(mExportPath, "*")
                        File.Delete(fileName)
                    Next fileName
                Catch ex As Exception
                    Console.WriteLine(ex.ToString())
                    Return False
                End Try
            End If
        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Runs two queries on one connection. The first query reads the terminal name and interval,
    ''' using only its first row. If no row comes back, they keep their defaults of an empty name
    ''' and a duration of 0. The second query lists the task's images in SequenceOrder and writes
    ''' each one as a numbered file. The loop stops at the first failed write or NULL image, and the
    ''' method then returns False.
    ''' </summary>
    Public Function UploadSequence() As Boolean
        Dim Result As Boolean = True
        Dim imageCount As Integer = 0
        Dim duration As Integer
        Dim imageName As String
        Dim jpegStream As MemoryStream
        Dim terminalName As String = ""
        Dim imageList As String = ""
        imageName = ""
        Dim strSQL As String
        Dim ImageData() As Byte
        Try
            Using MainConnection As New SqlConnection(mDBConnectString)
                MainConnection.Open()
                strSQL = "select "
                strSQL &= "NVTerminal.Name TerminalName,  "
                strSQL &= "NVSequences.Interval Duration "
                strSQL &= "from NVFTPUpload "
                strSQL &= "inner join NVterminal "
                strSQL &= "on NVFTPUpload.NVTerminalID = NVTerminal.ID "
                strSQL &= "inner join NVSequences "
                strSQL &= "on NVTerminal.ID = NVSequences.NVTerminalID "

                strSQL &= "where NVFTPUpload.ID = @TaskID "

                Using MainCommand As New SqlCommand(strSQL, MainConnection)
                    MainCommand.Parameters.AddWithValue("@TaskID", mTaskID)
                    Using MainReader As SqlDataReader = MainCommand.ExecuteReader
                        If MainReader.Read Then
                            terminalName = MainReader.Item("TerminalName").ToString
                            duration = MainReader.Item("Duration")
                        End If
                    End Using
                End Using

                strSQL = "select "
                strSQL &= "NVFTPUpload.ID, NVFTPUpload.Counter, "

                strSQL &= "NVImages.Image, NVImages.Name ImageName, "
                strSQL &= "NVSequences.ImageCount "
                strSQL &= "from NVSequences, NVImages, NVFTPUpload "
                strSQL &= "where NVFTPUpload.NVSequenceID = NVSequences.ID "
                strSQL &= "and NVImages.NVSequenceID = NVSequences.ID "
                strSQL &= "and NVFTPUpload.ID = @TaskID "

                strSQL &= "order by NVImages.SequenceOrder "

                Using MainCommand As New SqlCommand(strSQL, MainConnection)
                    MainCommand.Parameters.AddWithValue("@TaskID", mTaskID)
                    Using MainReader As SqlDataReader = MainCommand.ExecuteReader
                        imageCount = 0
                        imageList = ""
                        ' "And" does not short-circuit, so Read runs once more even after Result
                        ' turns False; the loop still ends because Result is False.
                        Do While MainReader.Read And Result
                            If Not IsDBNull(MainReader.Item("Image")) Then
                                ImageData = MainReader.Item("Image")
                                jpegStream = vmMedia.WriteJpegToStream(ImageData, mDeviceID.ToString & ".jpg", mTaskID, mConnectorName)
                                imageCount += 1
                                ' The format "D2" pads the number to two digits, so the third
                                ' image becomes picture03.jpg and the hundredth becomes
                                ' picture100.jpg.
                                imageName = "picture" & imageCount.ToString("D2") & ".jpg"
                                ' The raw bytes from the database are written, not the stream
                                ' built on the line above.
                                Result = UploadImage(imageName, ImageData)
                                ' The name is added before Result is checked, so a file whose
                                ' write failed still appears in the list.
                                imageList &= imageName & ","
                                ImageData = Nothing
                                jpegStream = Nothing
                            Else
                                Result = False
                            End If
                        Loop
                        ' Removes the trailing comma, for example "picture01.jpg,picture02.jpg,"
                        ' becomes "picture01.jpg,picture02.jpg".
                        imageList = imageList.TrimEnd(",")
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            ' Messages are prefixed with "Task #C", the task ID and the connector name in
            ' brackets, so log entries can be traced back to the task.
            frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
            vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
            Result = False
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Returns the result of vmMedia.ExportImageToFile, or False if it throws.
    ''' </summary>
    Public Function UploadImage(ByVal strFileName As String, ByVal bytBuffer As Byte()) As Boolean
        Dim UploadOK As Boolean = True
        Try
            ' Adds a trailing backslash to the stored path itself, so later calls find it already
            ' present. For example, "D:\out" plus picture01.jpg gives "D:\out\picture01.jpg".
            If Right(mExportPath, 1) <> "\" Then mExportPath &= "\"
            UploadOK = vmMedia.ExportImageToFile(bytBuffer, mExportPath & strFileName)
        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            UploadOK = False
        End Try
        Return UploadOK
    End Function
End Class
End Namespace
