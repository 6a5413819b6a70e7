Imports System.IO
Imports System.Runtime.InteropServices

''' <summary>
''' The uninstaller's shared values, its start and the removal. Setup's install record names what it made
''' (File/Dir/Shortcut/Setting n, counted by Files/Dirs/Shortcuts/Settings). The record is the registry
''' entry ...\Uninstall\&lt;key&gt; when Setup's uninstall entry passes the key on the command line, else
''' uninstall.ini [SETTINGS] beside this exe.
''' </summary>
Public Module Module1

    Public Structure UNINSTALL_INFO
        Dim ProductType As String
        Dim InstallLocation As String
    End Structure

    Public IsDebug As Boolean
    Public LogFolder As String
    Public AppPath As String
    Public AppTitle As String
    Public UninstallInfo As UNINSTALL_INFO
    Public InstallLog As InstallLogClass
    Private AlreadyClosed As Boolean

    <DllImport("kernel32.dll", EntryPoint:="WritePrivateProfileString", CharSet:=CharSet.Ansi)>
    Private Function WritePrivateProfileString(ByVal Section As String, ByVal Key As String, ByVal Value As String, ByVal IniFile As String) As Integer
    End Function

    ''' <summary>Finds the install record and reads what frmUninstall shows from it.</summary>
    Public Sub StartUninstall()
        AppPath = Path.GetDirectoryName(Application.ExecutablePath)
        LogFolder = Path.GetTempPath()
        AlreadyClosed = False
        InstallLog = New InstallLogClass
        Dim Args() As String = Environment.GetCommandLineArgs()
        If Args.Length > 1 Then InstallLog.UninstallKey = Args(1) Else InstallLog.FileName = AppPath & "\uninstall.ini"
        AppTitle = InstallLog.ReadString("DisplayName")
        UninstallInfo.ProductType = InstallLog.ReadString("ProductType")
        UninstallInfo.InstallLocation = InstallLog.ReadString("InstallLocation")
    End Sub

    Private Function Count(ByVal Kind As String) As Integer
        Return CInt(Val(InstallLog.ReadString(Kind & "s")))
    End Function

    ''' <summary>
    ''' Undoes the install from its record: the settings entries it added, the shortcuts and files it
    ''' copied (this exe stays for CloseAndRemoveMe), the folders it made when they are empty (deepest
    ''' first), then the record itself.
    ''' </summary>
    Public Sub FinishUnInstall()
        Try
            Dim Total As Integer = Count("Setting") + Count("Shortcut") + Count("File") + Count("Dir")
            Dim Done As Integer = 0
            Dim Item As String
            For i As Integer = 1 To Count("Setting")
                Dim Parts() As String = InstallLog.ReadString("Setting" & i).Split("|"c)
                If Parts.Length = 3 AndAlso File.Exists(Parts(0)) Then WritePrivateProfileString(Parts(1), Parts(2), Nothing, Parts(0))
                Done += 1 : Progress("Removing settings", Done, Total)
            Next
            For Each Kind In New String() {"Shortcut", "File"}
                For i As Integer = 1 To Count(Kind)
                    Item = InstallLog.ReadString(Kind & i)
                    If File.Exists(Item) AndAlso Path.GetFullPath(Item) <> Path.GetFullPath(Application.ExecutablePath) Then
                        File.SetAttributes(Item, FileAttributes.Normal)
                        File.Delete(Item)
                    End If
                    Done += 1 : Progress("Removing " & Path.GetFileName(Item), Done, Total)
                Next
            Next
            For i As Integer = Count("Dir") To 1 Step -1
                Item = InstallLog.ReadString("Dir" & i)
                If Directory.Exists(Item) AndAlso Directory.GetFileSystemEntries(Item).Length = 0 Then Directory.Delete(Item)
                Done += 1 : Progress("Removing folders", Done, Total)
            Next
            InstallLog.RemoveLogInfo()
        Catch ex As Exception
            HandleError(True, ex, "", "FinishUnInstall")
        End Try
    End Sub

    Private Sub Progress(ByVal Status As String, ByVal Done As Integer, ByVal Total As Integer)
        frmUninstall.lblProgressStatus.Text = Status
        frmUninstall.ProgressBar1.Value = CInt(100 * Done / Math.Max(Total, 1))
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Closes the program; a shell left behind removes this exe, and its folder when that is then empty,
    ''' once the process has ended.
    ''' </summary>
    Public Sub CloseAndRemoveMe()
        Try
            If AlreadyClosed Then Exit Sub
            AlreadyClosed = True
            Dim Exe As String = Application.ExecutablePath
            Dim Folder As String = Path.GetDirectoryName(Exe)
            DebugOutput("CloseAndRemoveMe: " & Exe)
            If File.Exists(Exe) Then
                If Path.DirectorySeparatorChar = "\"c Then
                    Shell("cmd /c ping -n 3 127.0.0.1 >nul & del """ & Exe & """ & rd """ & Folder & """", AppWinStyle.Hide, False)
                Else
                    Process.Start("/bin/sh", "-c ""while kill -0 " & Process.GetCurrentProcess().Id & " 2>/dev/null; do sleep 0.2; done; rm -f '" & Exe & "'; rmdir '" & Folder & "' 2>/dev/null""")
                End If
            End If
            Application.Exit()
        Catch ex As Exception
            HandleError(False, ex, , "CloseAndRemoveMe")
        End Try
    End Sub

    Public Sub DebugOutput(ByVal OutputStr As String)

        Try
            If IsDebug Then
                Dim LogPath As String, fs As System.IO.FileStream, sw As System.IO.StreamWriter

                LogPath = LogFolder & "Uninstall.log"
                If LCase(OutputStr) = "clear" Then
                    If System.IO.File.Exists(LogPath) Then System.IO.File.Delete(LogPath)
                    OutputStr = Now.ToString
                    OutputStr = OutputStr & vbCrLf & "Version: " & Application.ProductVersion
                    OutputStr = OutputStr & vbCrLf & "EXE: " & Application.ExecutablePath
                    OutputStr = OutputStr & vbCrLf & ".NET Version: " & Environment.Version.ToString()
                    OutputStr = OutputStr & vbCrLf
                End If

                fs = New System.IO.FileStream(LogPath, System.IO.FileMode.OpenOrCreate)
                sw = New System.IO.StreamWriter(fs)
                fs.Seek(0, System.IO.SeekOrigin.End)
                sw.WriteLine(OutputStr)
                sw.Close()
                fs.Close()
            End If

        Catch ex As Security.SecurityException
            IsDebug = False
        Catch ex As Exception

        End Try

    End Sub

    Public Sub HandleError(ByVal DisplayMsg As Boolean, ByVal exObj As Exception, Optional ByVal ErrorStr As String = "", Optional ByVal Procedure As String = "")

        Dim sw As System.IO.StreamWriter, fs As System.IO.FileStream, LogPath As String, LogStr As String, MsgStr As String

        MsgStr = ""
        Try
            If LogFolder = "" Then Exit Sub
            LogPath = LogFolder & "Uninstall_Error.log"
            fs = New System.IO.FileStream(LogPath, System.IO.FileMode.OpenOrCreate)
            If fs.Length > 200000 Then
                Try
                    fs.Close()
                    System.IO.File.Delete(LogPath)
                    fs = New System.IO.FileStream(LogPath, System.IO.FileMode.OpenOrCreate)
                Catch ex As Exception
                End Try
            End If
            LogStr = Now.ToShortDateString & " " & Now.ToShortTimeString
            If Procedure <> "" Then LogStr = LogStr & " Procedure: " & Procedure
            If ErrorStr <> "" Then
                MsgStr = ErrorStr
                LogStr = LogStr & " Error: " & ErrorStr
            ElseIf exObj IsNot Nothing Then
                LogStr = LogStr & " Error: " & exObj.Message
                MsgStr = exObj.Message
            End If
            If exObj IsNot Nothing Then LogStr = LogStr & vbCrLf & " Debug: " & exObj.ToString
            LogStr = LogStr & vbCrLf

            sw = New System.IO.StreamWriter(fs)
            fs.Seek(0, System.IO.SeekOrigin.End)
            sw.WriteLine(LogStr)
            sw.Close()
            fs.Close()

            If IsDebug Then
                If ErrorStr <> "" Then
                    MsgStr = "Error: " & ErrorStr
                ElseIf exObj IsNot Nothing Then
                    MsgStr = "Error: " & exObj.Message
                End If
                Call DebugOutput(MsgStr)
            End If
        Catch ex As Security.SecurityException
            ShowMessage("No permission to write to error log file!")
        Catch ex As Exception
            ShowMessage("No permission to write to error log file!, " & ex.ToString)
        End Try
        Try
            If DisplayMsg Then
                If IsDebug Then
                    If exObj IsNot Nothing Then
                        MsgStr = exObj.ToString
                    Else
                        MsgStr = ErrorStr
                    End If
                Else
                    If ErrorStr <> "" Then
                        MsgStr = ErrorStr
                    ElseIf exObj IsNot Nothing Then
                        MsgStr = exObj.Message
                    End If
                End If
                ShowMessage(MsgStr)
            End If
        Catch

        End Try

    End Sub

    Public Sub ShowMessage(ByVal Msg As String)

        MsgBox(Msg, MsgBoxStyle.OkOnly, AppTitle)

    End Sub

End Module
