' Sends one HTTP request and reads the whole response body as a string into the caller's ByRef
' buffer, returning True only when a response was read. POST writes the data into the request
' body, while GET appends it to the URL as a query string. Both then share a single
' response-reading step. An exception while building a POST returns False at once, and a
' WebException while reading the response also yields False.
Imports System.Net
Imports System.IO
Public Class EasyHttp

    Public Enum HTTPMethod As Short
        HTTP_GET = 0
        HTTP_POST = 1
    End Enum

    Public Shared Function Send(ByVal URL As String, ByRef ResponseBuffer As String, Optional ByVal PostData As String = "", Optional ByVal thisMethod As HTTPMethod = HTTPMethod.HTTP_GET, Optional ByVal ContentType As String = "") As Boolean
        If LCase(Left(URL, 4)) <> "http" Then URL = "http://" & URL

        Dim request As System.Net.HttpWebRequest
        Dim response As System.Net.HttpWebResponse

        Dim writer As StreamWriter = Nothing
        Dim reader As StreamReader = Nothing

        Send = False                    'get ready, there is a challenge coming our way!
        DebugOutput("in Send, URL = " & URL)

        ' Form encoding is the default only for a POST that carries data and has no
        ' caller-supplied type.
        If thisMethod = HTTPMethod.HTTP_POST AndAlso PostData <> "" AndAlso ContentType = "" Then
            ContentType = "application/x-www-form-urlencoded"
        End If

        If thisMethod = HTTPMethod.HTTP_POST Then
            Try
                'create the request
                'write the POST data into the request
                DebugOutput("before WebRequest.Create")
                request = WebRequest.Create(URL)
                request.Method = "POST"
                'append the content type
                If ContentType <> "" Then request.ContentType = ContentType
                ' ContentLength counts UTF-8 bytes rather than characters, matching the
                ' StreamWriter's default UTF-8 output.
                request.ContentLength = System.Text.Encoding.UTF8.GetByteCount(PostData)
                writer = New StreamWriter(request.GetRequestStream)  'this is IDisposable
                writer.Write(PostData)
                DebugOutput("after writing Post data")
            Catch ex As Exception       'couldn't do it- leave
                Send = False
                Exit Function
            Finally
                ' Closing the writer closes the request stream, which has to happen before
                ' GetResponse is called below.
                If Not writer Is Nothing Then writer.Close()
            End Try
        Else                        'get is much easier
            ' Data is appended as given, without escaping, so "a=1&b=2" yields "URL?a=1&b=2".
            If PostData <> "" Then URL = URL & "?" & PostData
            request = WebRequest.Create(URL)
            request.Method = "GET"
            'append the content type
            If ContentType <> "" Then request.ContentType = ContentType
        End If

        Try 'create the reader for the response
            request.Proxy.Credentials = CredentialCache.DefaultCredentials
            DebugOutput("before Request.GetResponse")
            response = request.GetResponse
            reader = New StreamReader(response.GetResponseStream)
            ResponseBuffer = reader.ReadToEnd()
            DebugOutput("success in retrieving ResponseBuffer")
            Send = True
        Catch ex As System.Net.WebException        'couldn't do it- leave
            Send = False
        Finally
            If Not reader Is Nothing Then reader.Close()
        End Try


    End Function


End Class
