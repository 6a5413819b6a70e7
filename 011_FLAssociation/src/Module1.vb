' Runs either as a silent command-line step or as a window, registering and removing
' file-extension associations for a viewer application under a registry class name that is built
' from its version. Main first works out the class name, version, viewer folder and executable,
' from the command line or else from files in the viewer folder. It then derives the log folder
' and creates the settings and registry helpers. Silent uninstall and silent install change the
' registry and end the process. Otherwise the shared MainExtList is built from saved import
' settings, merged with existing associations and shown in the main form's checked list.
Option Strict On
Option Explicit On

Module Module1

    ''' <summary>
    ''' Major version of the viewer, set from VERSION on the command line or from the viewer folder;
    ''' it picks the DLL naming rule in DLL_Exists and the subfolder in GetLogFolder.
    ''' </summary>
    Public FLVersion As Integer
    ''' <summary>
    ''' Viewer folder, always stored with a trailing backslash so file names can be appended
    ''' directly.
    ''' </summary>
    Public FLPath As String
    ''' <summary>
    ''' Shared list of extensions that both the import settings and the previous associations add
    ''' to; an empty list is ReDim to -1, so UBound loops over it run zero times.
    ''' </summary>
    Public MainExtList() As EXT_INFO

    Public FLReg As FLAssociation
    ''' <summary>
    ''' Registry class name made of the Demo or Application prefix plus the version; Main ends the
    ''' process when it stays empty.
    ''' </summary>
    Public MyClassName As String
    Public MyEXEPath As String

    Public IsDemo As Boolean
    Public IsSilentUninstall As Boolean, IsSilentInstall As Boolean
    ''' <summary>
    ''' Comma-separated extensions from EXT=; silent uninstall adds a leading dot where one is
    ''' missing, silent install passes them unchanged.
    ''' </summary>
    Public SilentExtList As String

    Public FLUser As AppSettings
    Public IsDebug As Boolean
    Public AppPath As String
    Public LogFolder As String
    Public AppTitle As String
    Public DebugVersion As Integer
    ''' <summary>
    ''' Either "LOCAL_MACHINE" (from REG=ALL) or whatever FindLastAssociationRegistryEntry returns;
    ''' the main form's all-users box is checked only for "LOCAL_MACHINE".
    ''' </summary>
    Public RegistryLocation As String

    ''' <summary>
    ''' Passed as the ExcludeINSO argument of GetFiletypeFromImport; True drops entries whose DLL
    ''' name is flfmt.
    ''' </summary>
    Private Const cnstExcludeInso As Boolean = True, cnstIncludeInso As Boolean = False

#Region "DLL Declarations"
    ''' <summary>
    ''' ANSI INI reader: it fills the caller's preallocated Answer buffer and terminates the text
    ''' with a null character, which is why callers pass a string of Size nulls.
    ''' </summary>
    Public Declare Function GetPrivateProfileString Lib "kernel32.dll" Alias "GetPrivateProfileStringA" (ByVal fieldsection As String, ByVal inifield As String, ByVal DefaultStr As String, ByVal Answer As String, ByVal Size As Integer, ByVal FLUserINI As String) As IntPtr
#End Region

    Public frmMain As FL_Association.MainForm = New MainForm
    Public FormColors As New FormColorsClass
    Public UseWindowsGlassForForms As Boolean = True

    Public Structure EXT_INFO
        Dim Extension As String
        Dim DLLName As String
        Dim Desc As String
        Dim InListBox As Boolean
        Dim PrevAssoc As Boolean
        Dim Selected As Boolean
        ''' <summary>
        ''' Controls the text shown in the checked list box; extensions shorter than 6 characters
        ''' get a second tab so that their descriptions line up with those of longer extensions.
        ''' </summary>
        Public Overrides Function ToString() As String
            If Len(Extension) < 6 Then
                Return Extension & "," & vbTab & vbTab & Desc
            Else
                Return Extension & "," & vbTab & Desc
            End If
        End Function
    End Structure

    Private Structure VS_FIXEDFILEINFO
        Dim dwSignature As Integer
        Dim dwStrucVersionl As Short ' e.g. = &h0000 = 0
        Dim dwStrucVersionh As Short ' e.g. = &h0042 = .42
        Dim dwFileVersionMSl As Short ' e.g. = &h0003 = 3
        Dim dwFileVersionMSh As Short ' e.g. = &h0075 = .75
        Dim dwFileVersionLSl As Short ' e.g. = &h0000 = 0
        Dim dwFileVersionLSh As Short ' e.g. = &h0031 = .31
        Dim dwProductVersionMSl As Short ' e.g. = &h0003 = 3
        Dim dwProductVersionMSh As Short ' e.g. = &h0010 = .1
        Dim dwProductVersionLSl As Short ' e.g. = &h0000 = 0
        Dim dwProductVersionLSh As Short ' e.g. = &h0031 = .31
        Dim dwFileFlagsMask As Integer ' = &h3F for version "0.42"
        Dim dwFileFlags As Integer ' e.g. VFF_DEBUG Or VFF_PRERELEASE
        Dim dwFileOS As Integer ' e.g. VOS_DOS_WINDOWS16
        Dim dwFileType As Integer ' e.g. VFT_DRIVER
        Dim dwFileSubtype As Integer ' e.g. VFT2_DRV_KEYBOARD
        Dim dwFileDateMS As Integer ' e.g. 0
        Dim dwFileDateLS As Integer
    End Structure

    ''' <summary>
    ''' The call order matters: FLVersion has to be known before GetLogFolder, and FLReg needs its
    ''' RegistryLocation and IsDemo before any silent step.
    ''' </summary>
    Sub Main()

        IsDebug = False
        DebugVersion = 2
        AppTitle = "GalriNex Association Tool"
        AppPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)

        ' Command-line values win; the folder scan runs only when no VERSION argument produced a
        ' class name.
        GetCommandLineVars()
        If MyClassName = "" Then
            GetVarsFromDir()
            If MyClassName = "" Then End
        End If
        LogFolder = GetLogFolder()

        FLUser = New AppSettings(False)
        FLUser.IsGalriNex = True

        FLReg = New FLAssociation
        If RegistryLocation = "" Then
            ' With no REG=ALL argument, the hive is taken from whatever the registry helper
            ' reports for this class.
            RegistryLocation = FLReg.FindLastAssociationRegistryEntry(MyClassName)
        End If
        FLReg.RegistryLocation = RegistryLocation
        FLReg.IsDemo = IsDemo

        If IsSilentUninstall Then
            Dim SilentList() As String
            Dim CurClass As String, OldClass As String, OldEXEPath As String
            CurClass = FLReg.GetCurFLAppClassName
            ' When another class is the current one, only this version's class is removed, so the
            ' current version's associations are left alone; returning from Main then ends the
            ' program.
            If LCase(MyClassName) <> LCase(CurClass) Then
                FLReg.DeleteGalriNexAppClass(MyClassName)
                Exit Sub
            End If
            ' An empty array makes the loop below a no-op when no list is found.
            ReDim SilentList(-1)
            If SilentExtList <> "" Then
                SilentList = SilentExtList.Split(CChar(","))
            Else
                FLReg.GetGalriNexFileAssociationList(SilentList, MyClassName)
            End If
            For Each Ext As String In SilentList
                If Ext <> "" Then
                    If Not Ext.StartsWith(".") Then Ext = "." & Ext
                    FLReg.RemoveGalriNexAssociation(Ext, MyEXEPath)
                End If
            Next
            FLReg.DeleteGalriNexAppClass(MyClassName)
            ' After this class is gone, a previously recorded older version regains its
            ' extensions, but only if its executable still exists on disk; otherwise the current
            ' version entry is simply cleared.
            OldClass = FLReg.GetOldFLAppClassName
            If OldClass <> "" Then
                OldEXEPath = FLReg.GetOldFLAppEXEPath
                If Dir(OldEXEPath) <> "" Then
                    ReDim SilentList(-1)
                    FLReg.GetGalriNexFileAssociationList(SilentList, OldClass)
                    For Each Ext As String In SilentList
                        If Ext <> "" Then
                            FLReg.AddGalriNexAssossiation(Ext, OldEXEPath)
                        End If
                    Next
                    FLReg.SetThisFLClassAsCurrent(OldClass, False)
                    FLReg.RemoveOldFLVersionEntry()
                Else
                    FLReg.RemoveCurrentFLVersionEntry()
                End If
            Else
                FLReg.RemoveCurrentFLVersionEntry()
            End If
            FLReg.NotifySystemThatAssociationChanged()
            End
        ElseIf IsSilentInstall Then
            Dim SilentList() As String, OldClass As String, Ext As String
            ReDim SilentList(-1)
            If SilentExtList <> "" Then SilentList = SilentExtList.Split(CChar(","))
            For Each Ext In SilentList
                If Ext <> "" Then
                    FLReg.AddGalriNexAssossiation(Ext, MyEXEPath)
                End If
            Next
            ' This is read before CreateGalriNexAppClass so that the comparison below sees the
            ' class that was current before this install.
            OldClass = FLReg.GetCurFLAppClassName
            FLReg.CreateGalriNexAppClass(MyClassName, MyEXEPath)
            FLReg.WriteGalriNexFileAssociationList(SilentList, MyClassName)
            ' A demo becomes current only when it is not already the current class; a full version
            ' always replaces any older version entry and becomes current.
            If IsDemo Then
                If LCase(OldClass) <> LCase(MyClassName) Then
                    FLReg.SetThisFLClassAsCurrent(MyClassName, True)
                End If
            Else
                FLReg.RemoveOldFLVersionEntry()
                FLReg.SetThisFLClassAsCurrent(MyClassName, False)
            End If
            FLReg.NotifySystemThatAssociationChanged()
            End
        End If

        ' Order matters: GetGalriNexFileTypes resets MainExtList, so GetPrevAssocList must come
        ' after it to merge into the fresh list, and FillListBox must come last.
        GetSavedSettings()
        GetGalriNexFileTypes()
        GetPrevAssocList()
        FillListBox(frmMain.List1)
        frmMain.chkAllUsers.Checked = False
        If RegistryLocation = "LOCAL_MACHINE" Then
            frmMain.chkAllUsers.Checked = True
        End If
        Application.Run(frmMain)

    End Sub

    ''' <summary>
    ''' Arguments are separated by "|" and each takes the form NAME or NAME=value, with names
    ''' matched case-insensitively; for example "SI|EXT=.dwg,.dxf|VERSION=15" sets IsSilentInstall,
    ''' SilentExtList=".dwg,.dxf" and the class name for version 15.
    ''' </summary>
    Public Sub GetCommandLineVars()

        Dim CmdLine() As String
        Dim SplitLine() As String
        Dim Entry As String, Command As String
        Dim NewVersion As String = ""
        Dim NewEXEPath As String

        ReDim CmdLine(0)

        ' A lone "/" shows the usage text and ends the program before any other argument is read.
        If Microsoft.VisualBasic.Command() = "/" Then
            MsgBox("Multiple Comand-line arguments are separated by the pipe (|) character." & vbCrLf & vbCrLf & _
                   "SU    is the command for silent uninstall." & vbCrLf & _
                   "SI    is the command for silent install.  This command must be followed with the command EXT, specifying the list of extensions to associate with GalriNex." & vbCrLf & _
                   "EXT   is the command for setting the extension list.  To asscociate DWG and DXF files, set as EXT=.dwg,.dxf." & vbCrLf & vbCrLf & _
                   "  Example - for a silent installation to associate DWG and DXF files: SI|EXT=.dwg,.dxf")
            End
        End If

        NewEXEPath = ""
        Command = Microsoft.VisualBasic.Command()
        If Command <> "" Then
            CmdLine = Command.Split(CChar("|"))
            For Each Entry In CmdLine
                If Entry <> "" Then
                    SplitLine = Entry.Split(CChar("="))
                    Select Case UCase(SplitLine(0))
                        Case "VERSION"
                            ' Entries with no "=" or with more than one "=" split into a length
                            ' other than 2 and are ignored.
                            If SplitLine.Length = 2 Then
                                NewVersion = SplitLine(1)
                            End If
                        Case "DEMO"
                            IsDemo = True
                        Case "PATH"
                            If SplitLine.Length = 2 Then
                                NewEXEPath = SplitLine(1)
                            End If
                        Case "SU"
                            IsSilentUninstall = True
                        Case "SI"
                            IsSilentInstall = True
                        Case "EXT"
                            If SplitLine.Length = 2 Then
                                If SplitLine(1) <> "" Then
                                    SilentExtList = SplitLine(1)
                                End If
                            End If
                        Case "REG"
                            If SplitLine.Length = 2 Then
                                Select Case UCase(SplitLine(1))
                                    Case "ALL"
                                        RegistryLocation = "LOCAL_MACHINE"
                                    Case Else
                                        'Do nothing.  The current user hive is the default
                                End Select
                            End If
                    End Select
                End If
            Next
            ' The class name is built after the whole loop, so DEMO may come before or after
            ' VERSION. For example VERSION=15 with DEMO gives "GalriNex.Demo.15".
            If NewVersion <> "" Then
                If IsDemo Then
                    MyClassName = "GalriNex.Demo." & Trim(NewVersion)
                Else
                    MyClassName = "GalriNex.Application." & Trim(NewVersion)
                End If
            End If
            If NewEXEPath <> "" Then MyEXEPath = NewEXEPath
            ' The version and viewer folder then come from here, as the folder scan would set them.
            If NewVersion <> "" Then
                ' Val reads the leading number, so "15" gives 15, while a non-numeric value gives
                ' 0, which GetLogFolder then reports as a bad version.
                FLVersion = CInt(Val(NewVersion))
                If MyEXEPath <> "" Then FLPath = System.IO.Path.GetDirectoryName(MyEXEPath) & "\" Else FLPath = AppPath & "\"
            End If
        End If

    End Sub

    ''' <summary>
    ''' Used only when the command line gave no version; it takes the viewer folder from MyEXEPath
    ''' or the tool's own folder, then identifies the version from DLLs found there.
    ''' </summary>
    Private Sub GetVarsFromDir()

        Dim Answer As String, FLDataObj As FLDataClass

        If MyEXEPath <> "" Then
            FLPath = System.IO.Path.GetDirectoryName(MyEXEPath) & "\"
        Else
            FLPath = AppPath & "\"
        End If

        If FLVersion = 0 Then
            'Try to find GalriNex version on disk
            'Use fldata dll first
            If System.IO.File.Exists(FLPath & "fldata.dll") Then
                FLDataObj = New FLDataClass
                FLDataObj.CurFolder = FLPath
                Answer = FLDataObj.Signature
                Select Case Answer
                    Case "GALRINEX12"
                        MyEXEPath = FLPath & "fl32.exe"
                        FLVersion = 12
                    Case "GALRINEX13"
                        MyEXEPath = FLPath & "fl2009.exe"
                        FLVersion = 13
                    Case "GALRINEX14"
                        MyEXEPath = FLPath & "fl14.exe"
                        FLVersion = 14
                        If FLDataObj.SerialNumber = -2 Then IsDemo = True
                    Case "GALRINEX15"
                        MyEXEPath = FLPath & "fl15.exe"
                        FLVersion = 15
                        If FLDataObj.SerialNumber = -2 Then IsDemo = True
                End Select
            ElseIf System.IO.File.Exists(FLPath & "flengine.dll") Then
                FLVersion = FileVersionInfo.GetVersionInfo(FLPath & "flengine.dll").FileMajorPart
                IsDemo = True
            End If
        End If
        ' Only versions 10 and above get a class name, for example "GalriNex.Application.14".
        If FLVersion > 9 Then
            If IsDemo Then
                MyClassName = "GalriNex.Demo." & FLVersion.ToString
            Else
                MyClassName = "GalriNex.Application." & FLVersion.ToString
            End If
        End If

    End Sub

    ''' <summary>
    ''' Case-insensitive linear search over MainExtList; it returns -1 when the extension is absent
    ''' or the list is empty.
    ''' </summary>
    Public Function FindIndexInMainList(ByVal ThisExt As String) As Integer

        Dim I As Integer

        ThisExt = LCase(ThisExt)
        For I = 0 To UBound(MainExtList)
            If LCase(MainExtList(I).Extension) = ThisExt Then
                Return I
            End If
        Next
        Return -1

    End Function

    ''' <summary>
    ''' A demo only reads its own class's list. A full version reads the list for an empty class
    ''' name and then the list of any older recorded class. PrevList starts with one empty element,
    ''' which PostPrevListToMainList skips.
    ''' </summary>
    Public Sub GetPrevAssocList()

        Dim PrevList(0) As String, OldClass As String
        If IsDemo Then
            FLReg.GetGalriNexFileAssociationList(PrevList, MyClassName)
            Call PostPrevListToMainList(PrevList)
        Else
            FLReg.GetGalriNexFileAssociationList(PrevList, "")
            Call PostPrevListToMainList(PrevList)
            OldClass = FLReg.GetOldFLAppClassName
            If OldClass <> "" Then
                ReDim PrevList(0)
                FLReg.GetGalriNexFileAssociationList(PrevList, OldClass)
                Call PostPrevListToMainList(PrevList)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Each extension is first given a leading dot, then it marks a known entry as previously
    ''' associated or is added as a hidden entry.
    ''' </summary>
    Public Sub PostPrevListToMainList(ByVal PrevList() As String)

        Dim I, Index As Integer

        For I = 0 To UBound(PrevList)
            If PrevList(I) <> "" Then
                ' Extension should start with a '.'
                If Left(PrevList(I), 1) <> "." Then
                    PrevList(I) = "." & PrevList(I)
                End If
                Index = FindIndexInMainList(PrevList(I))
                If Index > -1 Then
                    MainExtList(Index).PrevAssoc = True
                Else
                    ' Extension is not in MainExtList.  Add it and flag as a PrevAssoc
                    ReDim Preserve MainExtList(UBound(MainExtList) + 1)
                    MainExtList(UBound(MainExtList)).Extension = PrevList(I)
                    MainExtList(UBound(MainExtList)).InListBox = False
                    MainExtList(UBound(MainExtList)).PrevAssoc = True
                    'This code will add the extension to the textbox as well, so it will be saved when the user clicks the OK button.
                    'This will allow the user to disassociate this extension with GalriNex.
                    If frmMain.txtExtraFormats.Text = "" Then
                        frmMain.txtExtraFormats.Text = frmMain.txtExtraFormats.Text & PrevList(I)
                    Else
                        frmMain.txtExtraFormats.Text = frmMain.txtExtraFormats.Text & "," & PrevList(I)
                    End If
                End If
            End If
        Next

    End Sub

    Public Sub FillListBox(ByVal ThisList As CheckedListBox)

        Dim I As Integer

        For I = 0 To UBound(MainExtList)
            If MainExtList(I).InListBox Then
                ' Items are the EXT_INFO values themselves, so their text comes from ToString, and
                ' extensions that were already associated start checked.
                ThisList.Items.Add(MainExtList(I), MainExtList(I).PrevAssoc)
            End If
        Next

    End Sub

    Private Sub GetSavedSettings()

        Dim MyThemeTint As String, MyThemeStyle As Integer

        ' -1 means no theme was saved, which falls back to the dark Office 2007 style; any saved
        ' value is cast directly to the style enum.
        MyThemeStyle = FLUser.ReadInt("Theme", -1)
        If MyThemeStyle >= 0 Then
            frmMain.StyleManager1.ManagerStyle = CType(MyThemeStyle, DevComponents.DotNetBar.eStyle)
        Else
            frmMain.StyleManager1.ManagerStyle = DevComponents.DotNetBar.eStyle.Office2007Black
        End If
        ' The default tint "69,98,135" is parsed by ColorFromRGBString; a malformed saved value
        ' yields an empty Color.
        MyThemeTint = FLUser.ReadString("ThemeTint", "69,98,135")
        If MyThemeTint <> "" Then frmMain.StyleManager1.ManagerColorTint = ColorFromRGBString(MyThemeTint)

        UseWindowsGlassForForms = False
        ' Glass is on only when the saved value is exactly 1; the default is 0.
        If FLUser.ReadInt("UseWindowsGlassForForms", 0) = 1 Then UseWindowsGlassForForms = True
        frmMain.EnableGlass = UseWindowsGlassForForms

    End Sub

    ''' <summary>
    ''' Expects exactly three comma-separated integers, for example "69,98,135" gives R=69, G=98,
    ''' B=135. Any other count or a parse failure returns Nothing, which for a Color structure is
    ''' Color.Empty.
    ''' </summary>
    Public Function ColorFromRGBString(ByVal RGBString As String) As System.Drawing.Color

        Dim RGB() As String
        Try
            RGB = RGBString.Split(CChar(","))
            If RGB.Length = 3 Then
                Return Color.FromArgb(CInt(RGB(0)), CInt(RGB(1)), CInt(RGB(2)))
            Else
                Return Nothing
            End If
        Catch
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Reads import1, import2, … in sequence and stops at the first empty or missing key, so
    ''' entries after a gap are never read. Only accepted entries are added, each visible and
    ''' unchecked.
    ''' </summary>
    Public Sub GetGalriNexFileTypes()

        Dim ThisExt As EXT_INFO
        Dim SetInfo As String, I As Integer

        ReDim MainExtList(-1)

        I = 1
        SetInfo = FLUser.ReadString("import" & I.ToString, "")
        Do Until SetInfo = ""
            ThisExt = New EXT_INFO
            If GetFiletypeFromImport(SetInfo, ThisExt, cnstExcludeInso) Then
                ReDim Preserve MainExtList(UBound(MainExtList) + 1)
                MainExtList(UBound(MainExtList)) = ThisExt
                MainExtList(UBound(MainExtList)).InListBox = True
                MainExtList(UBound(MainExtList)).PrevAssoc = False
            End If
            I += 1
            SetInfo = FLUser.ReadString("import" & I.ToString, "")
        Loop

    End Sub

    ''' <summary>
    ''' Text before the first comma goes into SplitLine(1), because index 0 is never filled. UBound
    ''' 3 therefore means exactly two commas. For example "Drawing - DWG,fmtdwg,.DWG" gives Desc
    ''' "Drawing - DWG", DLLName "fmtdwg" and Extension ".dwg".
    ''' </summary>
    Public Function GetFiletypeFromImport(ByVal InputStr As String, ByRef ThisExt As EXT_INFO, ByVal ExcludeINSO As Boolean) As Boolean

        Dim SplitLine(1) As String, Index As Integer, Ch As String
        Dim CommaChar As String = ","

        Index = 1
        For I As Integer = 1 To Len(InputStr)
            Ch = Mid(InputStr, I, 1)
            If Ch = CommaChar Then
                Index += 1
                ReDim Preserve SplitLine(UBound(SplitLine) + 1)
            ElseIf Ch = vbNullChar Then
                Exit For
            Else
                SplitLine(UBound(SplitLine)) &= Ch
            End If
        Next
        If UBound(SplitLine) = 3 Then
            ThisExt.Desc = SplitLine(1)
            ThisExt.DLLName = SplitLine(2)
            ThisExt.Extension = LCase(SplitLine(3))
            If ExcludeINSO And LCase(ThisExt.DLLName) = "flfmt" Then
                Return False
            ElseIf ThisExt.Extension = ".bak" Then
                Return False
            ElseIf Not DLL_Exists(FLVersion, ThisExt.DLLName) Then
                Return False
            Else
                ' Keeps what follows the first "-", trimmed, so "Drawing - DWG" becomes "DWG";
                ' with no "-", InStr is 0 and the whole description is kept.
                ThisExt.Desc = Trim$(Right$(ThisExt.Desc, Len(ThisExt.Desc) - InStr(1, ThisExt.Desc, "-")))
                Return True  'Success
            End If
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Version 10 DLLs carry a "32" suffix, for example fmtdwg32.dll, while every other version
    ''' uses the plain name; Dir$ returns an empty string when the file is absent.
    ''' </summary>
    Public Function DLL_Exists(ByVal FLVersion As Integer, ByVal DLLName As String) As Boolean

        Select Case FLVersion
            Case 10
                DLLName = FLPath & DLLName & "32.dll"
            Case 15
                DLLName = FLPath & DLLName & ".dll"
            Case Else
                DLLName = FLPath & DLLName & ".dll"
        End Select

        If Dir$(DLLName) <> vbNullString Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Writes nothing unless IsDebug is set. The text "clear" deletes the log and replaces itself
    ''' with a header that holds the time, product version, executable path, debug revision and
    ''' runtime version.
    ''' </summary>
    Public Sub DebugOutput(ByVal OutputStr As String)

        Try
            If IsDebug Then
                Dim LogPath As String, fs As System.IO.FileStream, sw As System.IO.StreamWriter

                LogPath = LogFolder & "FL_Assoc.log"
                If LCase(OutputStr) = "clear" Then
                    If System.IO.File.Exists(LogPath) Then System.IO.File.Delete(LogPath)
                    OutputStr = Now.ToString
                    OutputStr = OutputStr & vbCrLf & "Version: " & Application.ProductVersion
                    OutputStr = OutputStr & vbCrLf & "EXE: " & Application.ExecutablePath
                    OutputStr = OutputStr & vbCrLf & "DebugRev: " & DebugVersion
                    OutputStr = OutputStr & vbCrLf & ".NET Version: " & Environment.Version.ToString()
                    OutputStr = OutputStr & vbCrLf
                End If

                ' OpenOrCreate followed by seeking to the end appends to an existing log rather
                ' than overwriting it.
                fs = New System.IO.FileStream(LogPath, System.IO.FileMode.OpenOrCreate)
                sw = New System.IO.StreamWriter(fs)
                fs.Seek(0, System.IO.SeekOrigin.End)
                sw.WriteLine(OutputStr)
                sw.Close()
                fs.Close()
            End If

        Catch ex As Security.SecurityException
            ' A permission failure switches debug logging off, so later calls skip the file; all
            ' other errors are ignored.
            IsDebug = False
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Reads the IniLocation key from the INI file in the tool's folder, defaulting to local
    ''' application data. It then appends a per-version subfolder for versions 13 to 15 and finally
    ''' "Logs\".
    ''' </summary>
    Private Function GetLogFolder() As String

        Dim IniPath As String

        Try
            Dim SetVal As String, AppDataPath As String
            IniPath = AppPath & "\galrinex.ini"
            SetVal = New String(CChar(vbNullChar), 256)
            Call GetPrivateProfileString("GALRINEX", "IniLocation", "CSIDL_LOCAL_APPDATA", SetVal, 256, IniPath)
            ' Cuts the 256-character buffer at the first null, which the API writes after the
            ' value.
            SetVal = Microsoft.VisualBasic.Left(SetVal, InStr(SetVal, vbNullChar) - 1)

            Select Case SetVal
                Case "CSIDL_LOCAL_APPDATA"
                    AppDataPath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
                Case "CSIDL_COMMON_APPDATA"
                    AppDataPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
                Case "CSIDL_APPDATA"
                    AppDataPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                Case Else
                    AppDataPath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
            End Select

            Select Case FLVersion
                Case 13
                    AppDataPath &= "\Dordevel Software\GalriNex 2009\"
                Case 14
                    AppDataPath &= "\Dordevel Software\GalriNex V14\"
                Case 15
                    AppDataPath &= "\Dordevel Software\GalriNex V15\"
                Case Else
                    ' Other versions get a message, and the log folder falls back to the base data
                    ' folder plus "Logs\".
                    ShowMessage("GetLogFolder - Bad version: " & FLVersion.ToString)
            End Select
            Return AppDataPath & "Logs\"
        Catch ex As Exception
            ' LogFolder is still empty while this runs, so HandleError returns at once without
            ' logging or showing anything; the caller gets "C:\".
            HandleError(True, ex, "", "GetLogFolder")
            Return "C:\"
        End Try

    End Function

    Public Sub HandleError(ByVal DisplayMsg As Boolean, ByVal exObj As Exception, Optional ByVal ErrorStr As String = "", Optional ByVal Procedure As String = "")

        'ErrorStr - A short description of the error.  It will be displayed in a message box if DisplayMsg = True and if IsDebug = False.
        'exObj - The exception object.  The ex.Message property will be used as the short description if ErrorStr is not specified.
        'exObj.ToString will be used as the long description when IsDebug = True
        'Error messages are appended to FL_Assoc_Error.log

        Dim sw As System.IO.StreamWriter, fs As System.IO.FileStream, LogPath As String, LogStr As String, MsgStr As String

        MsgStr = ""
        Try
            ' An empty LogFolder ends the whole routine here, which also skips the message box
            ' below.
            If LogFolder = "" Then Exit Sub
            LogPath = LogFolder & "FL_Assoc_Error.log"
            fs = New System.IO.FileStream(LogPath, System.IO.FileMode.OpenOrCreate)
            ' A log larger than 200000 bytes is deleted and recreated; if the delete fails, the
            ' code keeps going with a new stream on the same file.
            If fs.Length > 200000 Then
                'Delete the ErrorLog if it is over 200kb
                Try
                    fs.Close()
                    System.IO.File.Delete(LogPath)
                    fs = New System.IO.FileStream(LogPath, System.IO.FileMode.OpenOrCreate)
                Catch ex As Exception
                    'Couldn't delete the file.  Just go on.
                End Try
            End If
            LogStr = Now.ToShortDateString & " " & Now.ToShortTimeString
            If Procedure <> "" Then LogStr = LogStr & " Procedure: " & Procedure
            ' ErrorStr takes priority over the exception message as the short text; the full
            ' exception text is added as a Debug line whenever an exception is given.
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
            'Do not write to log file
            ShowMessage("No permission to write to error log file!")
        Catch ex As Exception
            ShowMessage("No permission to write to error log file!, " & ex.ToString)
        End Try
        Try
            ' Debug mode shows the full exception text; otherwise the short text is shown,
            ' preferring ErrorStr over the exception message.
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

    ''' <summary>
    ''' Every user message goes through this OK-only box titled with AppTitle.
    ''' </summary>
    Public Sub ShowMessage(ByVal Msg As String)

        MsgBox(Msg, MsgBoxStyle.OkOnly, AppTitle)

    End Sub

End Module
