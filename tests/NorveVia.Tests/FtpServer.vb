Imports System.Net.Sockets

''' <summary>
''' A local FTP server for a test (Debian's python3-pyftpdlib) on 127.0.0.1, port 21 (the port
''' NorveVia's FTP calls use), serving one folder to one user.
''' </summary>
Public Class FtpServer
    Implements IDisposable
    Private mProcess As Process

    Public Sub New(ByVal Folder As String, ByVal User As String, ByVal Password As String)
        ' Uses /usr/bin/python3 when that file exists, otherwise looks up python3 on the PATH.
        mProcess = Process.Start(New ProcessStartInfo(If(File.Exists("/usr/bin/python3"), "/usr/bin/python3", "python3"), "-m pyftpdlib -i 127.0.0.1 -p 21 -d " & Folder & " -u " & User & " -P " & Password) With {.UseShellExecute = False, .RedirectStandardError = True, .RedirectStandardOutput = True})
        ' Both redirected streams are read asynchronously, so a child that writes a lot cannot
        ' block on a full pipe.
        mProcess.BeginErrorReadLine()
        mProcess.BeginOutputReadLine()
        Ground.WaitFor(Function()
                           Try
                               Using c As New TcpClient("127.0.0.1", 21)
                                   Return True
                               End Using
                           Catch
                               ' If the process has already exited, the test fails at once instead
                               ' of polling until the 15 seconds run out.
                               Assert.False(mProcess.HasExited, "the FTP server did not start (python3-pyftpdlib)")
                               Return False
                           End Try
                       End Function, "the FTP server", 15)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Kill runs only if the process is still alive; WaitForExit then ensures it is gone before
        ' Dispose returns.
        If Not mProcess.HasExited Then mProcess.Kill()
        mProcess.WaitForExit()
    End Sub
End Class
