#Region "Imports directives"
Imports System.Data.SqlTypes
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Data.SqlClient
Imports System.IO
Imports calvoLia.vmMoDi
Imports calvoLia.vmMedia
#End Region

Namespace vmMoDi
    ''' <summary>
    ''' Reads one image record from the database as PNG and posts it to the label service on the
    ''' local machine for the label in mTagID.
    ''' </summary>
    Public Class LCTAG

#Region "Private & Inizialization Sub"
        Private mDBConnectString As String                  ' Databased connection string
        Private mTaskID As Integer                          ' Task Identifier
        Private mConnectorName As String                    ' Connector name
        Private mTagID As String                            ' Content in smil:param name=”LCtag”
        Private mDeviceName As String                       ' Device name
        Private mDebugMode As Boolean                       ' Debug mode
        Private vmlWrite As New vmLog                       ' Log writer

        ' #A : Inizialization
        Public Sub New(ByVal ConnectorName As String, ByRef TaskID As Integer, ByRef TagID As String, _
                       ByVal DeviceName As String, ByVal DebugMode As Boolean, ByVal DBConnectString As String)
            mConnectorName = ConnectorName                  ' Write in private variables
            mTaskID = TaskID
            mTagID = TagID
            mDeviceName = DeviceName
            mDebugMode = DebugMode
            mDBConnectString = DBConnectString
            vmlWrite.ConnectString = mDBConnectString       ' Connection string for logs
        End Sub

#End Region

#Region "#1 Sending LC tag alla information to destination crystal"
        ''' <summary>
        ''' Returns True only when the service reply contains the transaction marker; any exception
        ''' is logged and gives False.
        ''' </summary>
        Public Function SendingLCtag(ByVal memImage As MemoryStream) As Boolean
            Dim boolResult As Boolean = False
            Try
                ' Rewind before reading, because ReadPNG hands back its stream positioned at the
                ' end.
                memImage.Position = 0
                Dim recievedCommand As String
                Dim sr As New StreamReader(memImage)
                recievedCommand = sr.ReadToEnd

                Dim strServiceURL As String
                Dim dataBytes() As Byte
                Dim bytes() As Byte
                Dim i As Integer

                ' Dati per l’invio del file
                For i = 1 To 8
                    ' If the decoded text is shorter than eight characters, Mid returns an empty
                    ' string and Asc throws, so the send ends with False.
                    Console.Write(Asc(Mid(recievedCommand, i, 1)) & ":")
                Next
                ' ToArray copies the whole buffer whatever the current position, so the read above
                ' does not shorten the payload.
                bytes = memImage.ToArray
                recievedCommand = Convert.ToBase64String(bytes)

                ' Inserimento del byte array del file che si intende inviare
                ' nella variabile del codice js che lo passa al web server
                strServiceURL = "{"
                strServiceURL += """@title"":""Send image"","
                strServiceURL += """ImageTask"":[{"
                strServiceURL += """@labelId"":""" + mTagID + ""","
                strServiceURL += """@page"":" + "0" + ","
                strServiceURL += """@preload"":" + "false" + ","
                ' Base64 output holds only letters, digits, "+", "/" and "=", so it goes into the
                ' JSON string without escaping.
                strServiceURL += """Image"":""" + recievedCommand + """"
                strServiceURL += "}]"
                strServiceURL += "}"

                ' Creazione della richiesta da inderizzare al web server
                Dim requestDATA As System.Net.WebRequest = System.Net.WebRequest.Create("http://localhost:8001/service/task")
                requestDATA.Method = "POST"

                ' Codifiche della richiesta da inderizzare al web server
                dataBytes = System.Text.Encoding.UTF8.GetBytes(strServiceURL)
                requestDATA.ContentType = "application/json"
                ' The length must be the UTF-8 byte count, not the character count, or the body
                ' written below would not match the header.
                requestDATA.ContentLength = dataBytes.Length

                ' Scrittura nella richiesta da inderizzare al web server
                ' della variabile e il suo contenuto
                Dim requestStream As Stream = requestDATA.GetRequestStream()
                Try
                    requestStream.Write(dataBytes, 0, dataBytes.Length)
                Finally
                    requestStream.Close()
                End Try

                ' Ricezione della risposta del web server
                Using responseRES As System.Net.WebResponse = requestDATA.GetResponse()

                    requestStream = responseRES.GetResponseStream()
                    Using requestReader As StreamReader = New StreamReader(requestStream)
                        Dim responseFromServer As String = requestReader.ReadToEnd
                        ' InStr is 1-based and returns 0 when the text is absent, so a marker found
                        ' at any position, including the first character, counts as success.
                        If InStr(responseFromServer, "<Transaction id=") > 0 Then
                            boolResult = True
                        End If
                        requestReader.Close()
                        requestStream.Close()
                    End Using
                    responseRES.Close()
                End Using
            Catch ex As Exception
                System.Console.WriteLine(ex.ToString)
                frmMain.UpdateLog("Task #C" + mTaskID.ToString + " [" + mConnectorName + "] : " + ex.ToString)
                vmLog.WriteToDBLog("viewMAX Connector", "Task #C" + mTaskID.ToString + " [" + mConnectorName + "] : " + ex.ToString)
            End Try
            Return boolResult
        End Function

#End Region

#Region "#2 Read image from database"
        ''' <summary>
        ''' Only the first matching row is read.
        ''' </summary>
        Public Function ReadPNG(ByVal intImageID As Integer, ByRef strFileName As String) As MemoryStream
            Dim ImageBLOB() As Byte = Nothing
            ReadPNG = Nothing
            Try
                Using dbConnection As New SqlConnection(mDBConnectString)
                    dbConnection.Open()
                    Dim SQLCommand As String

                    ' 2.1 Selection image in blob
                    SQLCommand = "select Image "
                    SQLCommand += "from NVImages "
                    SQLCommand += "where ID = @ID "
                    Console.WriteLine(SQLCommand)
                    Using dbComand As New SqlCommand(SQLCommand, dbConnection)
                        dbComand.Parameters.AddWithValue("@ID", intImageID)
                        Using dbReader As SqlDataReader = dbComand.ExecuteReader
                            If dbReader.Read Then
                                ' A missing row leaves ImageBLOB as Nothing and a NULL column
                                ' fails the conversion; both end in the Catch below and return
                                ' Nothing.
                                ImageBLOB = dbReader("Image")
                            End If
                        End Using
                    End Using
                End Using


                ' 2.2 Read image from blob
                Using imgImageToConvert As New Bitmap(New MemoryStream(ImageBLOB))
                    ' The return value is set only after a complete save, so an exception in the
                    ' save returns Nothing, while one in the disk write still returns this stream.
                    ' The stream is left positioned at its end.
                    Dim memPNG As New MemoryStream()
                    imgImageToConvert.Save(memPNG, ImageFormat.Png)
                    ReadPNG = memPNG

                    ' 2.3 Control for create file under .dll data 
                    WriteImageToDisk(imgImageToConvert, strFileName)
                End Using
            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                frmMain.UpdateLog("[" + mConnectorName + "] : " + ex.ToString)
                vmLog.WriteToDBLog("viewMAX Connector", "[" + mConnectorName + "] : " + ex.ToString)
            End Try
        End Function

#End Region
    End Class
End Namespace
