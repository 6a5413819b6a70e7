Imports System.Net

''' <summary>
''' The update-site stand-in (stubs/UpdateSite/updatesite.py), one for the whole run. The program reaches it
''' through http_proxy, set here before its first web request (Mono reads the variable once). Nobody is a
''' member until Member is called.
''' </summary>
Friend NotInheritable Class Site
    Private Shared ReadOnly Server As Process = Start()
    Private Shared Port As Integer

    Private Shared Function Start() As Process
        Dim dir = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(dir, "stubs", "UpdateSite", "updatesite.py"))
            dir = Path.GetDirectoryName(dir.TrimEnd("/"c))
        Loop
        Dim psi As New ProcessStartInfo("python3", """" & Path.Combine(dir, "stubs", "UpdateSite", "updatesite.py") & """ --stdin") With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardInput = True}
        Dim p = Process.Start(psi)
        Port = CInt(p.StandardOutput.ReadLine().Split(" "c)(1))
        Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" & Port)
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() If Not p.HasExited Then p.Kill()
        Return p
    End Function

    Private Shared Function Control(verb As String, Optional form As String = "") As String
        Dim req = CType(WebRequest.Create("http://127.0.0.1:" & Port & "/_control/" & verb), HttpWebRequest)
        req.Proxy = Nothing
        If verb <> "log" Then
            req.Method = "POST"
            req.ContentType = "application/x-www-form-urlencoded"
            Dim body = Text.Encoding.UTF8.GetBytes(form)
            req.ContentLength = body.Length
            Using s = req.GetRequestStream() : s.Write(body, 0, body.Length) : End Using
        End If
        Using resp = req.GetResponse(), r As New StreamReader(resp.GetResponseStream())
            Return r.ReadToEnd()
        End Using
    End Function

    ''' <summary>Not a member, site up, request log emptied.</summary>
    Public Shared Sub Reset()
        Control("reset")
    End Sub

    ''' <summary>The test's own call: a member now, served the zips under root.</summary>
    Public Shared Sub Member(root As String)
        Control("member", "root=" & Uri.EscapeDataString(root))
    End Sub

    Public Shared Sub Down()
        Control("down")
    End Sub

    ''' <summary>The requests the site received since Reset, one "GET url" a line.</summary>
    Public Shared Function Log() As String
        Return Control("log")
    End Function
End Class
