' Downloads files over FTP or HTTP to a local path, and sends HTTP GET or POST requests that
' return the response body as a string. Each shared function adds a scheme prefix if one is
' missing, builds a WebRequest, sets credentials, reads the response, and releases its streams in
' a Finally block. Every function reports its outcome as a Boolean. The functions share no state,
' so each call is independent. Base64_Encode is used only by SendHTTPRequest to build its Basic
' authorization header.
Imports System.Net
Imports System.IO
Imports System.Text

Public Class EasyHttp

    ''' <summary>
    ''' Decides whether Send and SendHTTPRequest write PostData as a request body or append it to
    ''' the URL; any value other than HTTP_POST takes the GET path.
    ''' </summary>
    Public Enum HTTPMethod As Short
        HTTP_GET = 0
        HTTP_POST = 1
    End Enum

    ''' <summary>
    ''' Returns True only after the whole remote stream has been written to LocalFileName, which is
    ''' overwritten if it exists.
    ''' </summary>
    Public Shared Function FTPDownload(ByVal FileURL As String, ByVal LocalFileName As String, _
        Optional ByVal UserName As String = "", _
        Optional ByVal PassWord As String = "") As Boolean

        'makes sure the url starts with ftp:
        If LCase(Left(FileURL, 4)) <> "ftp:" Then
            FileURL = "ftp://" & FileURL
        End If

        Dim Request As FtpWebRequest
        Dim Response As FtpWebResponse = Nothing
        Dim sourceStream As Stream
        Dim targetStream As FileStream = Nothing

        Try

            'send request
            DebugOutput("in FTPDownload")

            ' WebRequest.Create picks the request class from the URL scheme, and the result is
            ' implicitly converted to FtpWebRequest, so the URL must be an ftp one.
            Request = WebRequest.Create(FileURL)

            If (Request Is Nothing) Then
                DebugOutput("*** FTPDownload: failed to get an FtpWebRequest object")
                Return False
            End If

            'setup the transfer
            If UserName <> "" Then
                Request.Credentials = New NetworkCredential(UserName, PassWord)
            Else
                DebugOutput("setting creditials")
                ' With no user name, the proxy gets the process's default credentials and the FTP
                ' login is given an empty name and password pair.
                Request.Proxy.Credentials = CredentialCache.DefaultCredentials
                Request.Credentials = New System.Net.NetworkCredential("", "") 'user name, password
            End If
            ' KeepAlive False closes the FTP control connection once the transfer ends instead of
            ' leaving it open for reuse.
            Request.KeepAlive = False
            Request.Method = WebRequestMethods.Ftp.DownloadFile

            Response = CType(Request.GetResponse(), FtpWebResponse)

            sourceStream = Response.GetResponseStream()
            ' The local file is created only after GetResponse succeeds, so a rejected request
            ' leaves any existing file untouched.
            targetStream = New FileStream(LocalFileName, FileMode.Create)

            'read from the sourceStream and write to the targetStream until sourceStream closes the connection (file is written)
            Dim readCount As Integer = 0
            ' Read returns 0 only at end of stream, and the final zero-length Write adds nothing.
            ' For example, a 5000-byte file is read as 2048, 2048, 904 and then 0 bytes.
            Dim buffer As Byte() = New Byte(2047) {}
            Do
                readCount = sourceStream.Read(buffer, 0, buffer.Length)
                targetStream.Write(buffer, 0, readCount)
            Loop While (readCount <> 0)

            sourceStream.Close()
            Response.Close()

            DebugOutput("finished FTPDownload")

            FTPDownload = True

        Catch Exp As WebException

            ' Response is set only once GetResponse has returned, so the server's status
            ' description is used when the failure comes during the read, and the exception's
            ' status and message are used otherwise.
            If Not Response Is Nothing Then
                HandleError(True, Nothing, "Error downloading: " & FileURL & ", " & Response.StatusDescription, "FTPDownload")
            Else
                HandleError(True, Nothing, "Error downloading: " & FileURL & ", " & Exp.Status.ToString & ": " & Exp.Message, "FTPDownload")
            End If
            FTPDownload = False

        Catch Exp As Exception
            ' This branch does not assign the result, so the function returns the Boolean default,
            ' False.
            HandleError(True, Nothing, "Error downloading: " & FileURL & ", " & Exp.Message, "FTPDownload")
        Finally
            If Not Response Is Nothing Then
                Response.Close()
            End If
            ' Runs on every path, so the target file is closed even after a failure; bytes already
            ' written stay on disk.
            If Not targetStream Is Nothing Then
                targetStream.Flush()
                targetStream.Close()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Follows the same flow as FTPDownload, but over HTTP. No Method is set, so the request uses
    ''' the HttpWebRequest default of GET.
    ''' </summary>
    Public Shared Function HTTPDownload(ByVal FileURL As String, ByVal LocalFileName As String, _
        Optional ByVal UserName As String = "", _
        Optional ByVal PassWord As String = "") As Boolean

        'makes sure the url starts with http
        If LCase$(Left$(FileURL, 4)) <> "http" Then
            FileURL = "http://" & FileURL
        End If

        Dim Request As HttpWebRequest
        Dim Response As HttpWebResponse = Nothing
        Dim sourceStream As Stream
        Dim targetStream As FileStream = Nothing

        Try
            'send request
            DebugOutput("in HTTPDownload")
            Request = WebRequest.Create(FileURL)

            If UserName <> "" Then
                Request.Credentials = New System.Net.NetworkCredential(UserName, PassWord)
            Else
                DebugOutput("setting creditials")
                Request.Proxy.Credentials = CredentialCache.DefaultCredentials
            End If

            Request.KeepAlive = False
            Response = CType(Request.GetResponse(), HttpWebResponse)

            sourceStream = Response.GetResponseStream()
            targetStream = New FileStream(LocalFileName, FileMode.Create)

            'read from the sourceStream and write to the targetStream until sourceStream closes the connection (file is written)
            Dim readCount As Integer = 0
            ' A VB array bound is the upper index, so this buffer holds 4098 bytes.
            Dim buffer As Byte() = New Byte(4097) {}
            Do
                readCount = sourceStream.Read(buffer, 0, buffer.Length)
                targetStream.Write(buffer, 0, readCount)
            Loop While (readCount <> 0)

            sourceStream.Close()
            Response.Close()

            DebugOutput("finished HTTPDownload")

            HTTPDownload = True
        Catch Exp As WebException

            If Not Response Is Nothing Then
                HandleError(True, Nothing, "Error downloading: " & FileURL & ", " & Response.StatusDescription, "HTTPDownload")
            Else
                HandleError(True, Nothing, "Error downloading: " & FileURL & ", " & Exp.Status.ToString & ": " & Exp.Message, "HTTPDownload")
            End If
            HTTPDownload = False
            ' For HTTP error statuses, the WebException carries the server's response, and closing
            ' it releases the underlying connection.
            If Not Exp.Response Is Nothing Then
                Exp.Response.Close()
            End If

        Catch Exp As Exception
            HandleError(True, Nothing, "Error downloading: " & FileURL & ", " & Exp.Message, "HTTPDownload")
        Finally
            If Not Response Is Nothing Then
                Response.Close()
            End If
            If Not targetStream Is Nothing Then
                targetStream.Flush()
                targetStream.Close()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Returns True only for status 200, with the body in ResponseBuffer; on every other outcome,
    ''' ResponseBuffer is left as the caller passed it.
    ''' </summary>
    Public Shared Function Send(ByVal URL As String _
            , ByRef ResponseBuffer As String _
            , Optional ByVal PostData As String = "" _
            , Optional ByVal thisMethod As HTTPMethod = HTTPMethod.HTTP_GET _
            , Optional ByVal ContentType As String = "" _
            ) As Boolean

        If LCase(Left$(URL, 4)) <> "http" Then
            URL = "http://" & URL
        End If

        Dim HttpReq As HttpWebRequest = Nothing
        Dim HttpResp As HttpWebResponse = Nothing
        Dim OutStream As System.IO.StreamWriter = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Dim CreateOK As Boolean
        Dim GetRequestOK As Boolean

        ' A default form content type is applied only for a POST with a non-empty body.
        If thisMethod = HTTPMethod.HTTP_POST Then
            If PostData <> "" Then
                If ContentType = "" Then
                    ContentType = "application/x-www-form-urlencoded"
                End If
            End If
        End If

        If thisMethod = HTTPMethod.HTTP_POST Then
            'Begin POST
            Try
                HttpReq = WebRequest.Create(URL)
                CreateOK = True
                HttpReq.Method = "POST"
                ' ContentLength counts the UTF-8 bytes that the writer sends; for example, "a=1&b=2"
                ' is 7 bytes.
                HttpReq.ContentLength = Encoding.UTF8.GetByteCount(PostData)
                If ContentType <> "" Then
                    HttpReq.ContentType = ContentType
                End If
                ' A StreamWriter built on a stream writes UTF-8 without a byte order mark, so the
                ' bytes sent match the ContentLength computed just above.
                OutStream = New System.IO.StreamWriter(HttpReq.GetRequestStream)
                ' CreateOK and GetRequestOK record how far the POST setup got, so the error text
                ' shows whether Create or opening the request stream failed.
                GetRequestOK = True
                OutStream.Write(PostData)
            Catch ex As Exception
                HandleError(False, ex, "", "HTTP Send: create Post request, CreateOk=" & CreateOK.ToString & ", GetRequestOK=" & GetRequestOK)
                Return False
            Finally
                If Not OutStream Is Nothing Then
                    ' Closing the writer flushes the body and closes the request stream, which has
                    ' to happen before GetResponse is called further down.
                    OutStream.Close()
                End If
            End Try
        Else
            If PostData <> "" Then
                URL = URL & "?" & PostData
            End If
            ' This Create is outside any Try, so an exception here reaches the caller rather than
            ' returning False.
            HttpReq = WebRequest.Create(URL)
            HttpReq.Method = "GET"
        End If
        'End POST

        If HttpReq Is Nothing Then
            Return False
        End If

        If ContentType <> "" AndAlso thisMethod <> HTTPMethod.HTTP_POST Then
            HttpReq.ContentType = ContentType
        End If

        Try
            DebugOutput("setting creditials")
            HttpReq.Proxy.Credentials = CredentialCache.DefaultCredentials
            ' GetResponse throws a WebException for error statuses such as 404, so the non-OK
            ' branch below sees only other success codes, such as 204.
            HttpResp = CType(HttpReq.GetResponse, HttpWebResponse)


            If HttpResp.StatusCode = HttpStatusCode.OK Then
                sr = New System.IO.StreamReader(HttpResp.GetResponseStream)
                ResponseBuffer = sr.ReadToEnd

                DebugOutput("Send is successful")
                Return True
            Else
                DebugOutput("Send failed: " & HttpResp.StatusCode.ToString)
                Return False
            End If

        Catch Exp As WebException
            ' Only a WebException is caught here; other exception types propagate to the caller.
            HandleError(False, Exp, "", "GetResponse Failed: " & Exp.Status.ToString)
            Return False
        Finally
            ' Runs on every path, including the early Return statements, closing the reader before
            ' the response.
            If Not sr Is Nothing Then
                sr.Close()
            End If
            If Not HttpResp Is Nothing Then
                HttpResp.Close()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Works like Send, but adds a Basic authorization header when a UserName is given, accepts any
    ''' response that does not throw, and returns False without reporting failures.
    ''' </summary>
    Public Shared Function SendHTTPRequest(ByVal URL As String _
            , ByRef ResponseBuffer As String _
            , Optional ByVal PostData As String = "" _
            , Optional ByVal thisMethod As HTTPMethod = HTTPMethod.HTTP_GET _
            , Optional ByVal UserName As String = "" _
            , Optional ByVal PassWord As String = "" _
            , Optional ByVal ContentType As String = "" _
            ) As Boolean

        If LCase$(Left$(URL, 4)) <> "http" Then
            URL = "http://" & URL
        End If

        Dim HttpReq As HttpWebRequest
        Dim HttpResp As HttpWebResponse
        Dim outStream As System.IO.StreamWriter = Nothing
        Dim sr As StreamReader = Nothing
        Dim boolState As Boolean = False
        Dim BasicAuth As String


        If thisMethod = HTTPMethod.HTTP_POST Then
            If PostData <> "" Then
                If ContentType = "" Then
                    ContentType = "application/x-www-form-urlencoded"
                End If
            End If
        End If

        If thisMethod = HTTPMethod.HTTP_POST Then
            'Begin POST
            Try
                HttpReq = WebRequest.Create(URL)
                HttpReq.Method = "POST"
                HttpReq.ContentLength = Encoding.UTF8.GetByteCount(PostData)
                If UserName <> "" Then
                    ' The credentials are joined as name and password with a colon, then encoded;
                    ' "user:pass" becomes "dXNlcjpwYXNz".
                    BasicAuth = UserName & ":" & PassWord
                    HttpReq.Headers.Add("Authorization: Basic " & Base64_Encode(BasicAuth))
                End If
                If ContentType <> "" Then
                    HttpReq.ContentType = ContentType
                End If
                outStream = New System.IO.StreamWriter(HttpReq.GetRequestStream)
                outStream.Write(PostData)
            Catch ex As Exception
                ' Any failure while building or writing the POST request returns False without
                ' reporting the error.
                Return False
            Finally
                If Not outStream Is Nothing Then
                    outStream.Close()
                End If
            End Try
        Else
            If PostData <> "" Then
                URL = URL & "?" & PostData
            End If
            HttpReq = WebRequest.Create(URL)
            HttpReq.Method = "GET"
        End If
        'End POST

        If UserName <> "" AndAlso thisMethod <> HTTPMethod.HTTP_POST Then
            BasicAuth = UserName & ":" & PassWord
            HttpReq.Headers.Add("Authorization: Basic " & Base64_Encode(BasicAuth))
        End If

        If ContentType <> "" AndAlso thisMethod <> HTTPMethod.HTTP_POST Then
            HttpReq.ContentType = ContentType
        End If

        Try
            DebugOutput("setting creditials")
            HttpReq.Proxy.Credentials = CredentialCache.DefaultCredentials
            HttpResp = CType(HttpReq.GetResponse, HttpWebResponse)

            HttpResp.GetResponseHeader("")
            sr = New StreamReader(HttpResp.GetResponseStream)
            ResponseBuffer = sr.ReadToEnd

            ' boolState becomes True only after the whole body has been read, and it is the
            ' function's result.
            boolState = True
        Catch Exp As WebException
            ' Only a WebException is caught; other exception types propagate to the caller.
            Return False
        Finally
            If Not sr Is Nothing Then
                sr.Close()
            End If
        End Try

        SendHTTPRequest = boolState

    End Function

    ''' <summary>
    ''' Encodes the text's UTF-8 bytes as Base64, the form the Basic authorization header carries.
    ''' </summary>
    Private Shared Function Base64_Encode(ByVal InputText As String) As String
        Return Convert.ToBase64String(Encoding.UTF8.GetBytes(InputText))
    End Function

End Class
