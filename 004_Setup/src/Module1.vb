Option Compare Text

Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

''' <summary>
''' Values the wizard and the helper classes share, the start that fills them, and the install itself.
''' Setup installs from the folder holding this exe: appsetup.inf, the licence text and the files to copy
''' sit there. The install record (the uninstall entry) is written through InstallLogClass: under
''' HKLM (else HKCU) ...\Uninstall\&lt;inisection&gt; when the INF says adduninstalltoregistry=1, else in
''' uninstall.ini [SETTINGS] in the install folder. Uninstall.exe finds it from its command line (the key
''' name) or, with none, from uninstall.ini beside itself.
''' </summary>
Public Module Module1
    Public Const UninstallRoot As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\"

    Public IsDebug As Boolean
    Public LogFolder As String
    Public AppPath As String
    Public AppTitle As String
    Public INF As New AppInfClass
    Public FLData As New FLDataClass
    Public IsDistributedNetwork As Boolean
    Public MustInstallFramework As Boolean
    Public ProgramGroup As String = ""
    Public ProgramGroupFolder As String
    Public InstallFromPath As String
    Public InstallToPath As String
    Public ExeToRun As String = ""
    Public RuntimeInstallEXE_Pro As String
    Public RuntimeInstallEXE_INSO As String
    Public PathForNETFramework As String
    Public VCRuntimeInstalled_Pro As Boolean
    Public VCRuntimeInstalled_INSO As Boolean
    Public FrameworkInstalled As Boolean
    Public NeedToReboot As Boolean
    Public ExistingSettingsLoc As String = ""

    Private Declare Function WNetGetConnection Lib "mpr.dll" (ByVal lpLocalName As String, ByVal lpRemoteName As System.Text.StringBuilder, ByRef lpnLength As Integer) As Integer
    <DllImport("kernel32.dll", EntryPoint:="GetPrivateProfileString", CharSet:=CharSet.Ansi)>
    Private Function GetPrivateProfileString(ByVal Section As String, ByVal Key As String, ByVal DefaultStr As String, ByVal Answer As System.Text.StringBuilder, ByVal Size As Integer, ByVal IniFile As String) As Integer
    End Function
    <DllImport("fltools.dll", CharSet:=CharSet.Ansi)>
    Private Function CreateShortCut(ByVal pszLaunchPath As String, ByVal pszArguments As String, ByVal pszShortcutFile As String, ByVal pszDesc As String) As Integer
    End Function

    ''' <summary>
    ''' Sets what frmSetup reads before it is shown: the INF beside the exe, the licence record when there
    ''' is one (a missing record leaves the defaults), the runtimes and framework to install, and the
    ''' proposed install folder.
    ''' </summary>
    Public Sub StartSetup()
        AppPath = Path.GetDirectoryName(Application.ExecutablePath)
        LogFolder = Path.GetTempPath()
        InstallFromPath = AppPath & "\"
        INF.OpenFile(AppPath & "\appsetup.inf")
        AppTitle = INF.DialogCaption
        If File.Exists(AppPath & "\fldata.dll") Then FLData.ReadFLData(AppPath & "\fldata.dll")
        IsDistributedNetwork = FLData.IsDistributedNetwork
        INF.IsDistributedNetwork = IsDistributedNetwork
        INF.IsProfessional = FLData.IsProfessional

        RuntimeInstallEXE_Pro = INF.VcRuntimePath
        RuntimeInstallEXE_INSO = INF.VcRuntimePath_INSO
        VCRuntimeInstalled_Pro = (RuntimeInstallEXE_Pro = "")
        VCRuntimeInstalled_INSO = (RuntimeInstallEXE_INSO = "")
        PathForNETFramework = (INF.PathAndFileNameForNETFramework & "").TrimStart("\"c)
        Dim NetKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Full")
        MustInstallFramework = INF.ProductType = "flnetuser" AndAlso (NetKey Is Nothing OrElse CStr(NetKey.GetValue("Install", "")) <> "1")
        FrameworkInstalled = Not MustInstallFramework

        ' Mono has no Start Menu folder; the per-user one sits under the roaming application data.
        ProgramGroupFolder = Environment.GetFolderPath(Environment.SpecialFolder.Programs)
        If ProgramGroupFolder = "" Then ProgramGroupFolder = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Microsoft\Windows\Start Menu\Programs"
        Directory.CreateDirectory(ProgramGroupFolder)

        frmSetup.txtInstallDir.Text = INF.DefaultDirectory
    End Sub

    Public Function ReadLicenseFile() As String
        If File.Exists(InstallFromPath & "license.txt") Then Return File.ReadAllText(InstallFromPath & "license.txt")
        Return ""
    End Function

    ''' <summary>A path on a mapped network drive becomes its UNC path; others stay as given.</summary>
    Public Function ActualPathFromInstallFromPath(ByVal ThisPath As String) As String
        If Mid(ThisPath, 2, 1) = ":" Then
            Dim Remote As New System.Text.StringBuilder(260)
            If WNetGetConnection(Left(ThisPath, 2), Remote, Remote.Capacity) = 0 Then Return Remote.ToString & Mid(ThisPath, 3)
        End If
        Return ThisPath
    End Function

    ''' <summary>The group a previous install into InstallPath (ending in "\") recorded, or "".</summary>
    Public Function GetProgramGroupFromPrevInstall(ByVal InstallPath As String) As String
        Dim Log As InstallLogClass = OpenInstallLog(InstallPath, False)
        If Log Is Nothing Then Return ""
        Return Log.ReadString("ProgramGroup") & ""
    End Function

    ''' <summary>Keeps where a previous install in InstallDir kept its user settings (galrinex.ini IniLocation).</summary>
    Public Sub GetExistingSettingsLoc(ByVal InstallDir As String)
        Dim Loc As New System.Text.StringBuilder(256)
        GetPrivateProfileString("GALRINEX", "IniLocation", "", Loc, 256, InstallDir.TrimEnd("\"c) & "\galrinex.ini")
        ExistingSettingsLoc = Loc.ToString
    End Sub

    ''' <summary>
    ''' The install record for InstallPath: the registry entry or uninstall.ini that the INF's [Uninstall]
    ''' names. With Create the entry is made (HKLM, else HKCU); without, Nothing when there is none.
    ''' </summary>
    Public Function OpenInstallLog(ByVal InstallPath As String, ByVal Create As Boolean) As InstallLogClass
        Dim AddToRegistry As Boolean, Title As String = AppTitle, Key As String = ""
        INF.GetUninstallInfo(AddToRegistry, Title, Key)
        Dim Log As New InstallLogClass
        If AddToRegistry Then
            If Key = "" Then Key = Title
            If Create Then
                Try
                    Registry.LocalMachine.CreateSubKey(UninstallRoot & Key).Close()
                Catch ex As Exception
                    Registry.CurrentUser.CreateSubKey(UninstallRoot & Key).Close()
                End Try
            ElseIf Registry.LocalMachine.OpenSubKey(UninstallRoot & Key) Is Nothing AndAlso Registry.CurrentUser.OpenSubKey(UninstallRoot & Key) Is Nothing Then
                Return Nothing
            End If
            Log.UninstallKey = Key
        Else
            If Not Create AndAlso Not File.Exists(InstallPath & "uninstall.ini") Then Return Nothing
            Log.FileName = InstallPath & "uninstall.ini"
        End If
        Return Log
    End Function

    ''' <summary>A path from the INF: "*x" and relative "x" lie in the install folder, rooted ones stay.</summary>
    Private Function InstallPathOf(ByVal ThisPath As String) As String
        If Left(ThisPath, 1) = "*" Then ThisPath = Mid(ThisPath, 2)
        If ThisPath.StartsWith("\") OrElse Mid(ThisPath, 2, 1) = ":" OrElse ThisPath.StartsWith("/") Then Return ThisPath
        Return InstallToPath & ThisPath
    End Function

    ''' <summary>
    ''' Installs what the INF lists into the chosen folder, recording each thing made in the install
    ''' record (File/Dir/Shortcut/Setting n, counted by Files/Dirs/Shortcuts/Settings) for Uninstall.
    ''' </summary>
    Public Sub FinishInstall()
        Try
            Dim Log As InstallLogClass
            Dim Counts As New Dictionary(Of String, Integer)
            Dim Record = Sub(Kind As String, Item As String)
                             Counts(Kind) = If(Counts.ContainsKey(Kind), Counts(Kind), 0) + 1
                             Log.WriteString(Kind & Counts(Kind), Item)
                         End Sub

            InstallToPath = frmSetup.txtInstallDir.Text.Trim
            If Not InstallToPath.EndsWith("\") Then InstallToPath &= "\"
            INF.InstallDirectory = InstallToPath
            Progress("Creating folders", 0)
            Dim NewDirs As New List(Of String)
            For Each NewDir As String In New String() {InstallToPath}.Concat(INF.GetDirectoriesToCreate())
                If Not Directory.Exists(NewDir) Then NewDirs.Add(NewDir)
                Directory.CreateDirectory(NewDir)
            Next

            Log = OpenInstallLog(InstallToPath, True)
            Log.WriteString("DisplayName", AppTitle)
            Log.WriteString("InstallLocation", InstallToPath)
            Log.WriteString("ProductType", INF.ProductType)
            Log.WriteString("ProgramGroup", ProgramGroup)
            For Each NewDir In NewDirs : Record("Dir", NewDir) : Next

            Dim Files() As AppInfClass.FILE_STRUCT = Nothing
            If INF.GetFileList(Files, False) Then
                For i As Integer = 0 To UBound(Files)
                    Dim Source As String = InstallFromPath & If(Files(i).FromPath = "", "", Files(i).FromPath.TrimEnd("\"c) & "\") & Files(i).FileName
                    Dim Target As String = InstallPathOf(Files(i).InstallToPath)
                    If Not Target.EndsWith("\") Then Target &= "\"
                    Progress("Copying " & Files(i).FileName, CInt(80 * (i + 1) / (UBound(Files) + 1)))
                    If Not Directory.Exists(Target) Then Directory.CreateDirectory(Target) : Record("Dir", Target)
                    Target &= Files(i).FileName
                    If File.Exists(Target) Then File.SetAttributes(Target, FileAttributes.Normal)
                    File.Copy(Source, Target, True)
                    Record("File", Target)
                    If Files(i).ActionAfterCopy = "run" Then Process.Start(Target).WaitForExit()
                Next
            End If

            Progress("Writing settings", 85)
            Dim IniFile As String = "", Section As String = "", ValueName As String = "", Value As String = "", DoNotOverwrite As Boolean
            Dim Settings As New AppSettings(True)
            Dim More As Integer = INF.GetFirstIniEntry(IniFile, Section, ValueName, Value, DoNotOverwrite)
            While More > 0
                Settings.FileName = InstallPathOf(IniFile)
                If Not DoNotOverwrite OrElse Settings.ReadStringInSection(Section, ValueName) = "" Then
                    Settings.WriteStringToSection(Section, ValueName, Value)
                    Record("Setting", InstallPathOf(IniFile) & "|" & Section & "|" & ValueName)
                End If
                More = INF.GetNextIniEntry(IniFile, Section, ValueName, Value, DoNotOverwrite)
            End While
            If ExistingSettingsLoc <> "" Then
                Settings.FileName = InstallToPath & "galrinex.ini"
                Settings.WriteStringToSection("GALRINEX", "IniLocation", ExistingSettingsLoc)
            End If

            ' [update_ini]: the entries listed are moved from the old section to the new one.
            Dim FromSection As String = "", ToSection As String = "", Entries() As String = Nothing
            If INF.GetINIUpdateList(IniFile, FromSection, ToSection, Entries) > 0 Then
                Settings.FileName = InstallPathOf(IniFile)
                For i As Integer = 1 To UBound(Entries)
                    Value = Settings.ReadStringInSection(FromSection, Entries(i))
                    If Value <> "" AndAlso Settings.ReadStringInSection(ToSection, Entries(i)) = "" Then
                        Settings.WriteStringToSection(ToSection, Entries(i), Value)
                        Record("Setting", InstallPathOf(IniFile) & "|" & ToSection & "|" & Entries(i))
                    End If
                Next
            End If

            ' Default imports and file-type filters become the next free importN keys of their section.
            Dim ImportList As New List(Of String())
            More = INF.GetFirstDefaultImport(IniFile, Section, Value)
            While More > 0
                ImportList.Add({IniFile, Section, Value})
                More = INF.GetNextDefaultImport(IniFile, Section, Value)
            End While
            Dim Filters() As AppInfClass.FILTER_STRUCT = INF.GetFilterList()
            If Filters IsNot Nothing Then
                For i As Integer = 1 To UBound(Filters)
                    ImportList.Add({Filters(i).INIFile, Filters(i).Section, Filters(i).IniEntry})
                Next
            End If
            For Each Entry In ImportList
                Settings.FileName = InstallPathOf(Entry(0))
                Dim n As Integer = 1
                While Settings.ReadStringInSection(Entry(1), "import" & n) <> "" AndAlso Settings.ReadStringInSection(Entry(1), "import" & n) <> Entry(2)
                    n += 1
                End While
                If Settings.ReadStringInSection(Entry(1), "import" & n) = "" Then
                    Settings.WriteStringToSection(Entry(1), "import" & n, Entry(2))
                    Record("Setting", InstallPathOf(Entry(0)) & "|" & Entry(1) & "|import" & n)
                End If
            Next

            Progress("Creating shortcuts", 90)
            Dim DisplayName As String = "", FileToRun As String = "", Argument As String = ""
            More = INF.GetFirstShortcut(DisplayName, FileToRun, Argument)
            If More > 0 Then
                ExeToRun = FileToRun.TrimStart("*"c)
                If Not Directory.Exists(ProgramGroupFolder & "\" & ProgramGroup) Then Record("Dir", ProgramGroupFolder & "\" & ProgramGroup)
                Directory.CreateDirectory(ProgramGroupFolder & "\" & ProgramGroup)
            End If
            While More > 0
                Dim Link As String = ProgramGroupFolder & "\" & ProgramGroup & "\" & DisplayName & ".lnk"
                CreateShortCut(InstallPathOf(FileToRun), Argument, Link, DisplayName)
                Record("Shortcut", Link)
                More = INF.GetNextShortcut(DisplayName, FileToRun, Argument)
            End While

            For Each Kind In New String() {"File", "Dir", "Shortcut", "Setting"}
                Log.WriteString(Kind & "s", If(Counts.ContainsKey(Kind), Counts(Kind), 0).ToString)
            Next
            Log.WriteString("UninstallString", """" & InstallToPath & "Uninstall.exe""" & UninstallArgument())
            Progress("Done", 100)
        Catch ex As Exception
            HandleError(True, ex, "", "FinishInstall")
        End Try
    End Sub

    ''' <summary>The key name Uninstall.exe is given when the record is in the registry; "" for uninstall.ini.</summary>
    Private Function UninstallArgument() As String
        Dim AddToRegistry As Boolean, Title As String = AppTitle, Key As String = ""
        INF.GetUninstallInfo(AddToRegistry, Title, Key)
        If Not AddToRegistry Then Return ""
        Return " """ & If(Key = "", Title, Key) & """"
    End Function

    Private Sub Progress(ByVal Status As String, ByVal Percent As Integer)
        frmSetup.lblProgressStatus.Text = Status
        frmSetup.ProgressBar1.Value = Math.Min(100, Percent)
        Application.DoEvents()
    End Sub

End Module

''' <summary>Runs a Visual C runtime installer silently and waits for it; exit code 3010 asks for a reboot.</summary>
Public Class InstallCRuntime
    Public RuntimeInstallEXE As String
    Public NeedToReboot As Boolean

    Public Sub InstallVCRuntime()
        Dim p As Process = Process.Start(RuntimeInstallEXE, "/install /quiet /norestart")
        p.WaitForExit()
        NeedToReboot = (p.ExitCode = 3010)
    End Sub
End Class

''' <summary>Runs the .NET Framework installer silently and waits for it.</summary>
Public Class InstallFrameworkClass
    Public FrameworkInstallEXE As String

    Public Sub InstallFramework()
        Process.Start(FrameworkInstallEXE, "/q /norestart").WaitForExit()
    End Sub
End Class
