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
    Private Uninstalled As Boolean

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
            Uninstalled = True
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
    ''' Closes the program; once FinishUnInstall has removed the install, a shell left behind removes this
    ''' exe, and its folder when that is then empty, once the process has ended.
    ''' </summary>
    Public Sub CloseAndRemoveMe()
        Try
            If AlreadyClosed Then Exit Sub
            AlreadyClosed = True
            Dim Exe As String = Application.ExecutablePath
            Dim Folder As String = Path.GetDirectoryName(Exe)
            DebugOutput("CloseAndRemoveMe: " & Exe)
            If Uninstalled AndAlso File.Exists(Exe) Then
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

End Module
