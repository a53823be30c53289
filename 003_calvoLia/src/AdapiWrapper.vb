' Wraps three Adapi web-service proxies so they share one server root and one cookie container,
' then uploads content in two steps. CreateObject on the content manager registers the object and
' hands back an object id and an upload path. The bytes are then sent by a plain HTTP PUT to that
' path under the server root. Because the PUT requests use the same cookie container as the
' proxies, cookies any proxy has received are sent with the upload too. PushSmil sends a string
' once, and PushObject streams a payload with retries.
Imports System.IO
Imports System.Net
Imports System.Text

Public Class AdapiWrapper

    Public Session As Adapi.Session
    Public MediaControl As Adapi.MediaControl
    Public Contents As Adapi.ContentManager

    Private m_ServerRootUrl As String
    Private m_SessionCookie As CookieContainer

    Public Sub New(ByVal strServerRootUrl As String, ByVal creConnect As NetworkCredential)
        m_ServerRootUrl = strServerRootUrl

        Session = New Adapi.Session()
        MediaControl = New Adapi.MediaControl()
        Contents = New Adapi.ContentManager()

        Session.Credentials = creConnect

        m_SessionCookie = New CookieContainer()
        Session.CookieContainer = m_SessionCookie
        MediaControl.CookieContainer = m_SessionCookie
        Contents.CookieContainer = m_SessionCookie

        Session.Url = New Uri(New Uri(m_ServerRootUrl), New Uri(Session.Url).PathAndQuery).ToString()
        MediaControl.Url = New Uri(New Uri(m_ServerRootUrl), New Uri(MediaControl.Url).PathAndQuery).ToString()
        Contents.Url = New Uri(New Uri(m_ServerRootUrl), New Uri(Contents.Url).PathAndQuery).ToString()
    End Sub

    Public Function PushSmil(ByVal strTargetURL As String, ByVal strSmil As String) As String
        Dim bSuccess As Boolean
        Dim bytSmil() As Byte
        Dim chunks() As Adapi.ChunkInfo
        Dim intLength As Integer = Encoding.UTF8.GetByteCount(strSmil)
        bytSmil = Encoding.UTF8.GetBytes(strSmil)
        Dim request As HttpWebRequest
        Dim strMimeType As String = "application/smil"
        chunks = Nothing
        Dim strObjectId As String
        Dim strUploadPath As String = ""

        ' The upload path comes back through the last argument; no digest or chunk list is
        ' supplied.
        strObjectId = Contents.CreateObject(strTargetURL, strMimeType, CULng(intLength), DateTime.Now, "", "", Adapi.DigestAlgorithm.NONE, 0UL, chunks, strUploadPath)

        ' Plain concatenation, so the slash between root and path must come from one of the two
        ' strings.
        Dim uriTarget As New Uri(m_ServerRootUrl & strUploadPath)
        request = CType(WebRequest.Create(uriTarget), HttpWebRequest)

        Dim chrResponse() As Char
        Dim response As WebResponse
        Dim intRead As Integer
        Dim stream As Stream
        Dim reader As StreamReader

        With request
            .Method = "PUT"
            .ContentType = strMimeType
            .ContentLength = intLength
            .CookieContainer = m_SessionCookie
            ' Allows 0.8 ms per byte, about 10 kbit/s, with a 100 s floor. For example, 1,000,000
            ' bytes gives 800,000 ms, and anything under 125,000 bytes gets 100,000 ms.
            .Timeout = CInt(Math.Max(100000, intLength * 8 / 10000 * 1000))
        End With

        bSuccess = False
        Try
            stream = request.GetRequestStream()
            stream.Write(bytSmil, 0, bytSmil.Length)
            stream.Close()

            response = request.GetResponse()
            reader = New StreamReader(response.GetResponseStream())
            ' Success is judged by the response body starting with the text "200", not by the HTTP
            ' status. A shorter body leaves null characters, so the comparison fails.
            chrResponse = New Char(2) {}
            intRead = reader.Read(chrResponse, 0, 3)
            ' Frees the connection: two per host are open at a time, so a response left open blocks later calls.
            response.Close()
            If New String(chrResponse) = "200" And intRead = 3 Then
                bSuccess = True
            End If
        Catch ex As Exception
            Console.WriteLine(ex.ToString())
        End Try

        If bSuccess Then
            Return strObjectId
        End If
        ' Any failure, including a logged exception, yields an empty string rather than an id.
        Return ""
    End Function

    Public Function PushObject(ByVal strTargetURL As String, ByVal stePayload As Stream, ByVal strMimeType As String) As String
        Dim bRetry As Boolean = True
        Dim chunks() As Adapi.ChunkInfo
        Dim intAttempts As Integer
        Dim lngLength As Long = stePayload.Length
        chunks = Nothing
        Dim strObjectId As String
        Dim strUploadPath As String = ""

        strObjectId = Contents.CreateObject(strTargetURL, strMimeType, CULng(lngLength), DateTime.Now, "", "", Adapi.DigestAlgorithm.NONE, 0UL, chunks, strUploadPath)

        Dim strResult As String
        Dim uriTarget As New Uri(m_ServerRootUrl & strUploadPath)
        strResult = ""

        Dim bOk As Boolean
        Dim bytBuffer() As Byte
        Dim status As HttpStatusCode
        Dim response As HttpWebResponse
        Dim intRead As Integer
        Dim request As HttpWebRequest
        Dim stream As Stream

        Try
            ' The counter starts at zero, so the loop allows up to four attempts. The result is
            ' reset to the id each time.
            While bRetry And intAttempts <= 3
                intAttempts = intAttempts + 1
                strResult = strObjectId

                request = CType(WebRequest.Create(uriTarget), HttpWebRequest)
                With request
                    .Method = "PUT"
                    .ContentType = strMimeType
                    .ContentLength = lngLength
                    .CookieContainer = m_SessionCookie
                    .Timeout = CInt(Math.Max(100000, lngLength * 8 / 10000 * 1000))
                End With

                stream = request.GetRequestStream()
                bytBuffer = New Byte(32768) {}
                ' Rewinding lets each retry resend the whole payload, so the stream must support
                ' seeking.
                stePayload.Seek(0, SeekOrigin.Begin)
                intRead = stePayload.Read(bytBuffer, 0, bytBuffer.Length)
                While intRead > 0
                    stream.Write(bytBuffer, 0, intRead)
                    intRead = stePayload.Read(bytBuffer, 0, bytBuffer.Length)
                    ' Keeps a Windows Forms UI responsive between 32 KB writes.
                    Application.DoEvents()
                End While

                response = CType(request.GetResponse(), HttpWebResponse)
                status = response.StatusCode
                bOk = (status = HttpStatusCode.OK)
                ' A non-OK status stores error text and loops again; after the last attempt that
                ' text is returned. Error statuses that make GetResponse throw skip the retries
                ' and end in the Catch.
                If Not bOk Then
                    strResult = "ERROR: " & response.StatusDescription & " " & CInt(response.StatusCode)
                    Console.WriteLine("ERROR: " & response.StatusDescription & " " & CInt(response.StatusCode))
                Else
                    bRetry = False
                    stream.Close()
                End If
                response.Close()
            End While
            PushObject = strResult
        Catch ex As Exception
            ' Callers tell failure from an object id by the "ERROR:" prefix.
            strResult = "ERROR:" & ex.ToString()
            PushObject = strResult
        End Try
    End Function

End Class
