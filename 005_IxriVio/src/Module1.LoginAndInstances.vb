' Handles application-level chores around the GalriNex windows: comparing two open files, printing
' from the command line, checking whether a demo install may run, building the user's permission
' set, logging in, and single-instance/standby handling. Login and ReLogin call FLLogin; ReLogin
' then calls GetFLPermissions, which merges per-user rights with global INI settings into the
' shared flPerm. EnterStandByMode and RestoreFLFromStandby are a pair: the first closes all
' windows, saves the main form's state and hides it, and the second re-checks IsOKToRun, logs in
' again on a network install, restores that state and reopens a window. FL_Wind_Collection, gVars
' and frmMain are shared by all of them.
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Rendering
Partial Module Module1
#If False Then ' also declared in Module1.vb, whose copy is built
    Public StatusBar As StatusBarHandler
    Public flPerm As FL_PERMISSIONS
    Public RestoringFromStandby As Boolean
#End If

    Public Sub CompareFilesProc()
        Try
            ' Comparing needs two source windows plus the new one opened below, so it stops before
            ' opening a compare channel when fewer than two exist.
            If FL_Wind_Collection.NumWindows < 2 Then
                MsgboxA("You must first view at least 2 files in separate " & Chr(13) & Chr(10) & "Windows before trying to compare!.", Nothing, MsgBoxStyle.OkOnly)
                Exit Sub
            End If

            Dim Channel As Integer
            ' A positive return is the new window's channel. Zero or less means no window opened,
            ' and the reason is then read from WindowOpenError.
            Channel = OpenGalriNexWindow(True)
            If Channel > 0 Then
                Dim CompareResult As Integer
                ' The result codes are handled below. 1 keeps the window and makes it the current
                ' channel. 4 closes it without a message. 3, 5, 2 and any other value close it and
                ' show a message naming the cause or the number.
                CompareResult = CompareFiles(Channel, 0, 0, 0, 0, 1)
                Select Case CompareResult
                    Case 1
                        gChannel = Channel
                    Case 4
                        FL_Wind_Collection.CloseWindow(Channel, True)
                    Case 3
                        FL_Wind_Collection.CloseWindow(Channel, True)
                        MsgboxA("You must first view at least 2 files in separate " & Chr(13) & Chr(10) & _
                                "Windows before trying to compare!.", Nothing, MsgBoxStyle.OkOnly)
                    Case 5
                        FL_Wind_Collection.CloseWindow(Channel, True)
                        MsgboxA("The extents of the files selected for comparison do not match!" & Chr(13) & Chr(10) & _
                                "Comparison canceled.", Nothing, MsgBoxStyle.OkOnly)
                    Case 2
                        FL_Wind_Collection.CloseWindow(Channel, True)
                        MsgboxA("Could not open Compare Window, error 2!", Nothing, MsgBoxStyle.OkOnly)
                    Case Else
                        FL_Wind_Collection.CloseWindow(Channel, True)
                        MsgboxA("Could not perform Compare Function, error " & CompareResult & "!", Nothing, MsgBoxStyle.OkOnly)
                End Select
            Else
                Dim WindowOpenError As Integer
                WindowOpenError = FL_Wind_Collection.WindowOpenError
                MsgboxA("Could not open a Compare channel, error: " & WindowOpenError & "!", Nothing, MsgBoxStyle.OkOnly)
            End If

        Catch ex As Exception

            HandleError(True, ex, "", "CompareFilesProc")

        End Try
    End Sub

    Private Sub PrintCommandLine()
        Try
            ' Builds a fresh window collection bound only to the startup form, with no bar manager
            ' or dock site, so drawings can be printed without the main UI.
            FL_Wind_Collection = New GalriNexWindowCollection
            FL_Wind_Collection.ConnectToForm(frmStartup, Nothing, Nothing)
            PrintListOfDrawings(0, Nothing)
        Catch ex As Exception
            HandleError(True, ex, "", "PrintCommandLine")
            End
        End Try
    End Sub

    ''' <summary>
    ''' Case-insensitive prefix test: "FTP.server" and "ftp/x" give True. A string of three
    ''' characters or fewer skips the branch and returns the function's default False, so "ftp"
    ''' alone is False.
    ''' </summary>
    Public Function IsFTPSite(ByVal Folder As String) As Boolean
        If Folder.Length > 3 Then
            If LCase(Left(Folder, 3)) = "ftp" Then
                IsFTPSite = True
            Else
                IsFTPSite = False
            End If
        End If
    End Function

    Private Function IsOKToRun() As Boolean
        Try
            DebugOutput("in IsOKToRun")

            DebugOutput("is Demo")
            Dim SetupInfo As String
            Dim FLNotes As String
            SetupInfo = gVars.AppPath & "\appsetup.inf"
            FLNotes = gVars.AppPath & "\flnotes.dll"
            ' Both files must exist. If either is missing, the method shows a message and falls
            ' through to return False.
            If System.IO.File.Exists(SetupInfo) = True Then
                If System.IO.File.Exists(FLNotes) = True Then
                    Dim asDemoWarningInfo As New AppSettings(False)
                    Dim DaysLeft As Integer
                    Dim MonthsInstalled As Integer
                    With asDemoWarningInfo
                        .FileName = SetupInfo
                        ' Both INI values are month counts and are added with AddMonths to the
                        ' last-write time of the second file. With major 3 and minor 2, a run more
                        ' than 2 months after that time gets the warning, and more than 3 months
                        ' after it is refused.
                        MonthsInstalled = .ReadIntInSection("version", "major", 0)
                        DaysLeft = .ReadIntInSection("version", "minor", 0)
                    End With
                    ' The expiry test comes first, so the warning branch is only reached while the
                    ' install is still within the longer period.
                    If Today > System.IO.File.GetLastWriteTime(FLNotes).AddMonths(MonthsInstalled) Then
                        MsgBox("The evaluation period for this demo has expired." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & _
                                "You may purchase this product from:" & Chr(13) & Chr(10) & _
                                "Sample Vendor Corp." & Chr(13) & Chr(10) & _
                                "Phone: 555-0100" & Chr(13) & Chr(10) & _
                                "Email: sales@samplevendor.example", MsgBoxStyle.Critical, "GalriNex Demo Expiration")
                        IsOKToRun = False
                        Exit Function
                    ElseIf Today > System.IO.File.GetLastWriteTime(FLNotes).AddMonths(DaysLeft) Then
                        MsgBox("Warning!  The evaluation period for this demo is nearing completion." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & _
                                "You may purchase this product from:" & Chr(13) & Chr(10) & _
                                "Sample Vendor Corp." & Chr(13) & Chr(10) & _
                                "Phone: 555-0100" & Chr(13) & Chr(10) & _
                                "Email: sales@samplevendor.example", MsgBoxStyle.Exclamation, "GalriNex Demo Expiration")
                        IsOKToRun = True
                        Exit Function
                    End If
                    IsOKToRun = True
                    Exit Function
                Else
                    MsgboxA("Invalid Demo installation!", Nothing, MsgBoxStyle.OkOnly)
                End If
            Else
                MsgboxA("Invalid Demo installation!", Nothing, MsgBoxStyle.OkOnly)
            End If
            ' Reached only when one of the two files is missing.
            IsOKToRun = False
        Catch ex As Exception
            HandleError(True, ex, "", "IsOKToRun")
            IsOKToRun = False
        End Try
    End Function

    Public Sub GetFLPermissions()
        Try
            Dim GlobalPermissions As FL_PERMISSIONS
            ' Global INI settings are read first because most per-user rights below are multiplied
            ' by them.
            Call GetGlobalPermissions(GlobalPermissions)

            If gVars.IsNetwork Then
                Dim permVal As Integer
                Dim cnt As Integer
                Dim LicCount As Integer
                LicCount = 1
                ' Rights 1 to 24 are queried in turn. Numbers 19 to 21 are still passed to
                ' HasRight, but no Case handles them, so they affect neither a permission nor
                ' LicCount.
                For cnt = 1 To 24
                    permVal = HasRight(cnt)
                    Select Case cnt
                        Case 1
                            ' Multiplying gives 1 only when both the user right and the global
                            ' setting are 1. A 0 in either turns the feature off.
                            flPerm.ConfigOK = permVal * GlobalPermissions.ConfigOK
                            ' LicCount is the product of every handled right. It stays 1 only if
                            ' all of them are 1, and any 0 drives it to 0.
                            LicCount = LicCount * permVal
                        Case 2
                            flPerm.RedPrefOK = permVal * GlobalPermissions.RedPrefOK
                            LicCount = LicCount * permVal
                        Case 3
                            flPerm.PrintOK = permVal * GlobalPermissions.PrintOK
                            LicCount = LicCount * permVal
                        Case 4
                            flPerm.ExportOK = permVal * GlobalPermissions.ExportOK
                            LicCount = LicCount * permVal
                        Case 5
                            flPerm.LaunchOK = permVal * GlobalPermissions.LaunchOK
                            LicCount = LicCount * permVal
                        Case 6
                            flPerm.DeleteFileOK = permVal * GlobalPermissions.DeleteFileOK
                            LicCount = LicCount * permVal
                        Case 7
                            flPerm.RenameFileOK = permVal * GlobalPermissions.RenameFileOK
                            LicCount = LicCount * permVal
                        Case 8
                            flPerm.CopyFileOK = permVal * GlobalPermissions.CopyFileOK
                            LicCount = LicCount * permVal
                        Case 9
                            ' This right and several others below have no global counterpart, so
                            ' the user right is used as it stands.
                            flPerm.DeleteLinkOK = permVal
                            LicCount = LicCount * permVal
                        Case 10
                            flPerm.DeleteRedOK = permVal
                            LicCount = LicCount * permVal
                        Case 11
                            flPerm.MakeLinkOK = permVal * GlobalPermissions.MakeLinkOK
                            LicCount = LicCount * permVal
                        Case 12
                            flPerm.MakeRedOK = permVal * GlobalPermissions.MakeRedOK
                            LicCount = LicCount * permVal
                        Case 13
                            flPerm.ViewLinkOK = permVal
                            LicCount = LicCount * permVal
                        Case 14
                            flPerm.ViewRedOK = permVal
                            LicCount = LicCount * permVal
                        Case 15
                            flPerm.LayerConfigOK = permVal
                            LicCount = LicCount * permVal
                        Case 16
                            flPerm.CopyClipOK = permVal
                            LicCount = LicCount * permVal
                        Case 17
                            flPerm.RedGlobalPrefOK = permVal
                            LicCount = LicCount * permVal
                        Case 18
                            flPerm.LayerManipulateOK = permVal
                            LicCount = LicCount * permVal
                        Case 22
                            flPerm.GroupsOK = permVal
                            LicCount = LicCount * permVal
                        Case 23
                            flPerm.EmailOK = permVal * GlobalPermissions.EmailOK
                            LicCount = LicCount * permVal
                        Case 24
                            flPerm.CreateCatalogOK = permVal
                            LicCount = LicCount * permVal

                    End Select
                Next
                ' The product of all handled rights decides admin status: every right granted
                ' gives 1, and any right withheld gives 0.
                flPerm.IsAdmin = LicCount
                flPerm.FileOpenOK = GlobalPermissions.FileOpenOK
            Else
                ' A non-network install has no per-user rights. Global settings are copied
                ' directly, and features without a global setting are always granted.
                flPerm.ConfigOK = GlobalPermissions.ConfigOK
                flPerm.RedPrefOK = GlobalPermissions.RedPrefOK
                flPerm.PrintOK = GlobalPermissions.PrintOK
                flPerm.ExportOK = GlobalPermissions.ExportOK
                flPerm.LaunchOK = GlobalPermissions.LaunchOK
                flPerm.DeleteFileOK = GlobalPermissions.DeleteFileOK
                flPerm.RenameFileOK = GlobalPermissions.RenameFileOK
                flPerm.CopyFileOK = GlobalPermissions.CopyFileOK
                flPerm.DeleteLinkOK = 1
                flPerm.DeleteRedOK = 1
                flPerm.MakeLinkOK = GlobalPermissions.MakeLinkOK
                flPerm.MakeRedOK = GlobalPermissions.MakeRedOK
                flPerm.ViewLinkOK = 1
                flPerm.ViewRedOK = 1
                flPerm.LayerConfigOK = 1
                flPerm.CopyClipOK = 1
                flPerm.RedGlobalPrefOK = 1
                flPerm.LayerManipulateOK = 1
                flPerm.FileOpenOK = GlobalPermissions.FileOpenOK
                flPerm.GroupsOK = 1
                flPerm.EmailOK = GlobalPermissions.EmailOK
                flPerm.CreateCatalogOK = 1
                flPerm.IsAdmin = True

            End If
            ' Set in both branches from the global INI alone.
            flPerm.ShowGlobalOptionsCopyButton = GlobalPermissions.ShowGlobalOptionsCopyButton
        Catch ex As Exception
            HandleError(True, ex, "", "GetFLPermissions")
        End Try


    End Sub

    Private Sub GetGlobalPermissions(ByRef gPerm As FL_PERMISSIONS)
        Try
            Dim sb As System.Text.StringBuilder
            Dim bytesRead As Integer
            Dim ChangePassword As Integer
            Dim LoginAlways As Integer

            ' One 256-character buffer is reused for every read. Each entry is converted with
            ' CByte, so text that is not a number from 0 to 255 throws and lands in the Catch
            ' below.
            sb = New System.Text.StringBuilder(256)
            ' Every global entry is read with "1" as the third argument. A read returning zero
            ' bytes reports an error and exits at once, so the fields after it in this sequence
            ' are never assigned.
            bytesRead = GetGalriNexINIEntry("Copy", sb, "1", "", "", 0)

            If bytesRead > 0 Then
                gPerm.CopyFileOK = CByte(sb.ToString)
            Else
                HandleError(True, Nothing, "Could not read global permissions!", "GetGlobalPermissions")
                Exit Sub
            End If
            bytesRead = GetGalriNexINIEntry("Rename", sb, "1", "", "", 0)

            If bytesRead > 0 Then
                gPerm.RenameFileOK = CByte(sb.ToString)
            Else
                HandleError(True, Nothing, "Could not read global permissions!", "GetGlobalPermissions")
                Exit Sub
            End If

            bytesRead = GetGalriNexINIEntry("Delete", sb, "1", "", "", 0)

            If bytesRead > 0 Then
                gPerm.DeleteFileOK = CByte(sb.ToString)
            Else
                HandleError(True, Nothing, "Could not read global permissions!", "GetGlobalPermissions")
                Exit Sub
            End If

            bytesRead = GetGalriNexINIEntry("View", sb, "1", "", "", 0)

            If bytesRead > 0 Then
                gPerm.FileOpenOK = CByte(sb.ToString)
            Else
                HandleError(True, Nothing, "Could not read global permissions!", "GetGlobalPermissions")
                Exit Sub
            End If

            bytesRead = GetGalriNexINIEntry("Acad", sb, "1", "", "", 0)

            If bytesRead > 0 Then
                gPerm.LaunchOK = CByte(sb.ToString)
            Else
                HandleError(True, Nothing, "Could not read global permissions!", "GetGlobalPermissions")
                Exit Sub
            End If
            bytesRead = GetGalriNexINIEntry("Export", sb, "1", "", "", 0)

            If bytesRead > 0 Then
                gPerm.ExportOK = CByte(sb.ToString)
            Else
                HandleError(True, Nothing, "Could not read global permissions!", "GetGlobalPermissions")
                Exit Sub
            End If
            bytesRead = GetGalriNexINIEntry("Print", sb, "1", "", "", 0)

            If bytesRead > 0 Then
                gPerm.PrintOK = CByte(sb.ToString)
            Else
                HandleError(True, Nothing, "Could not read global permissions!", "GetGlobalPermissions")
                Exit Sub
            End If

            bytesRead = GetGalriNexINIEntry("Email", sb, "1", "", "", 0)

            If bytesRead > 0 Then
                gPerm.EmailOK = CByte(sb.ToString)
            Else
                HandleError(True, Nothing, "Could not read global permissions!", "GetGlobalPermissions")
                Exit Sub
            End If

            bytesRead = GetGalriNexINIEntry("Redline", sb, "1", "", "", 0)

            If bytesRead > 0 Then
                gPerm.MakeRedOK = CByte(sb.ToString)
            Else
                HandleError(True, Nothing, "Could not read global permissions!", "GetGlobalPermissions")
                Exit Sub
            End If

            bytesRead = GetGalriNexINIEntry("Link", sb, "1", "", "", 0)

            If bytesRead > 0 Then
                gPerm.MakeLinkOK = CByte(sb.ToString)
            Else
                HandleError(True, Nothing, "Could not read global permissions!", "GetGlobalPermissions")
                Exit Sub
            End If

            bytesRead = GetGalriNexINIEntry("RedlinePref", sb, "1", "", "", 0)

            If bytesRead > 0 Then
                gPerm.RedPrefOK = CByte(sb.ToString)
            Else
                HandleError(True, Nothing, "Could not read global permissions!", "GetGlobalPermissions")
                Exit Sub
            End If

            bytesRead = GetGalriNexINIEntry("Configuration", sb, "1", "", "", 0)

            If bytesRead > 0 Then
                gPerm.ConfigOK = CByte(sb.ToString)
            Else
                HandleError(True, Nothing, "Could not read global permissions!", "GetGlobalPermissions")
                Exit Sub
            End If

            bytesRead = GetGalriNexINIEntry("ShowGlobalOptionsCopyButton", sb, "1", "", "", 0)

            If bytesRead > 0 Then
                gPerm.ShowGlobalOptionsCopyButton = CByte(sb.ToString)
            Else
                HandleError(True, Nothing, "Could not read global permissions!", "GetGlobalPermissions")
                Exit Sub
            End If
            ' These two entries use "0" and "NetworkINI" as arguments, unlike the entries above,
            ' and are converted to Integer rather than Byte.
            bytesRead = GetGalriNexINIEntry("ChangePassword", sb, "0", "NetworkINI", "", 0)

            If bytesRead > 0 Then
                ChangePassword = CType(sb.ToString, Integer)
            Else
                HandleError(True, Nothing, "Could not read global permissions!", "GetGlobalPermissions")
                Exit Sub
            End If

            bytesRead = GetGalriNexINIEntry("LoginAlways", sb, "0", "NetworkINI", "", 0)

            If bytesRead > 0 Then
                LoginAlways = CType(sb.ToString, Integer)
            Else
                HandleError(True, Nothing, "Could not read global permissions!", "GetGlobalPermissions")
                Exit Sub
            End If
            ' Written to the module-level flPerm rather than gPerm. It is True only when both INI
            ' values are 1 and the current user name is not "guest" in any letter case.
            flPerm.ChangePassword = (ChangePassword = 1 And LoginAlways = 1 And LCase(gVars.UserName) <> "guest")

        Catch ex As Exception
            HandleError(True, ex, "", "GetGlobalPermissions")
        End Try
    End Sub

    Public Sub RefreshFileList()
        ' Does nothing unless the files tab is enabled and its panel exists. Folders are refreshed
        ' before files.
        If gVars.UseFilesTab Then
            If DirPanel IsNot Nothing Then
                DirPanel.RefreshFolderList()
                DirPanel.RefreshFileList()
            End If
        End If


    End Sub

    Public Sub ReLogin()
        Try
            DebugOutput("in ReLogin")
            Dim UserName As System.Text.StringBuilder
            Dim userpassword As System.Text.StringBuilder
            Dim MaxAttempts As Integer
            Dim RetVal As Integer

            MaxAttempts = 3

            UserName = New System.Text.StringBuilder(256)
            userpassword = New System.Text.StringBuilder(256)
            ' Starts from empty 256-character buffers and allows three attempts. A non-zero result
            ' leaves the session, windows and permissions unchanged.
            RetVal = FLLogin(UserName, userpassword, MaxAttempts)
            DebugOutput("Login return value: " & RetVal)
            If RetVal = 0 Then
                ' The name and password from the new login are stored in gVars and then used to
                ' rebuild flPerm before any window reopens.
                GetUser(UserName, userpassword)
                gVars.UserName = UserName.ToString
                gVars.UserPassword = userpassword.ToString
                Call GetFLPermissions()
                DebugOutput("ReLogin: CloseAllWindows")
                ' Automatic reopening is switched off before closing every window, so closing the
                ' last one does not open a new one under the old login.
                FL_Wind_Collection.OpenWindowWhenLastWindowIsClosed = False
                FL_Wind_Collection.CloseAllWindows()
                ' If no window can be opened for the new user, the main form is closed. Otherwise
                ' saved tabs are restored and automatic reopening is turned back on.
                If OpenGalriNexWindow(False) > 0 Then
                    If gVars.UseMDITabs Then
                        FL_Wind_Collection.RestoreTabs()
                    End If
                    FL_Wind_Collection.OpenWindowWhenLastWindowIsClosed = True
                Else
                    frmMain.Close()
                End If


            End If

        Catch ex As Exception
            HandleError(True, ex, "", "ReLogin")
        End Try

    End Sub

    Public Function Login(Optional ByVal UserName As String = "", Optional ByVal Password As String = "") As Boolean
        Try
            DebugOutput("in Login")
            ' The buffers start with any supplied name and password and have a capacity of 100
            ' characters.
            Dim lUserName As System.Text.StringBuilder = New System.Text.StringBuilder(UserName, 100)
            Dim lUserPassword As System.Text.StringBuilder = New System.Text.StringBuilder(Password, 100)
            Dim RetVal As Integer
            Dim MaxAttempts As Integer
            DebugOutput("in Login")
            MaxAttempts = 2

            If gVars.InStealthMode Then
                ' In stealth mode zero attempts are passed to FLLogin instead of two.
                MaxAttempts = 0
            End If


            RetVal = FLLogin(lUserName, lUserPassword, MaxAttempts)
            DebugOutput("FLLogin retVal = " & RetVal)
            ' -99 is handled before the general test and reports a network copy run against a
            ' single-user GalriNex. Only 0 counts as success.
            If RetVal = -99 Then
                MsgBox("You are trying to run a Network copy of this application with a Single-user version of GalriNex!" & Chr(13) & Chr(10) & _
                        "Run a Network version of GalriNex, close it and then try this application again.", MsgBoxStyle.OkOnly, gVars.AppTitle)
                DebugOutput("Login: running network with single GalriNex")
                Return False
            End If

            DebugOutput("Login return value: " & RetVal)
            If RetVal = 0 Then
                Return True
            Else
                DebugOutput("** Login was unsuccessful ***")
                Return False
            End If

        Catch ex As Exception
            HandleError(True, ex, "", "Login")
            Return False
        End Try
    End Function

    Public Function CheckForAnotherFLInstance(ByVal ClassName As String) As IntPtr
        Try
            Dim PrevInstHandle As IntPtr

            ' Looks for a top-level window of the given class. IntPtr.Zero means no other instance
            ' was found.
            PrevInstHandle = FindWindow(ClassName, Nothing)

            ' Check if app in StandByMode
            If (PrevInstHandle <> IntPtr.Zero) Then
                ' Asks the other instance whether it is in standby. A reply of 1 records that here
                ' in gVars.InStandbyMode.
                If (SendMessage(PrevInstHandle, MessageWindowClass.MSG_TYPE.IsFLInStandbyMode, IntPtr.Zero, IntPtr.Zero) = 1) Then
                    gVars.InStandbyMode = True
                End If
            End If
            Return PrevInstHandle
        Catch ex As Exception
            ' Any exception is reported as "no other instance" rather than raised to the caller.
            Return IntPtr.Zero
        End Try

    End Function

    Public Sub EnterStandByMode()
        Try

            gVars.InStandbyMode = True
            gVars.CurrentFile = ""
            frmMain.NotifyIcon1.Visible = True
            ' Automatic reopening must be off before CloseAllWindows, or closing the last window
            ' would open a new one while going into standby.
            FL_Wind_Collection.OpenWindowWhenLastWindowIsClosed = False
            DebugOutput("EnterStandByMode: CloseAllWindows")
            FL_Wind_Collection.CloseAllWindows()
            ' The state is saved before the form is minimized, because RestoreFLFromStandby puts
            ' this saved value back.
            gVars.LastFormWindowState = frmMain.WindowState
            frmMain.WindowState = System.Windows.Forms.FormWindowState.Minimized
            frmMain.Hide()
        Catch ex As Exception
            HandleError(True, ex, "", "EnterStandByMode")
        End Try

    End Sub

    Public Sub RestoreFLFromStandby()
        ' The flag stays set while restoring. It is cleared on the connect-failure exit, at the
        ' normal end and in the Catch.
        RestoringFromStandby = True
        Try
            ' If the run check fails, the process ends outright rather than staying in standby.
            If IsOKToRun() = False Then
                End
            End If
            DebugOutput("RestoreFLFromStandby: gVars.LoginSuccessful = " & gVars.LoginSuccessful.ToString)


            ' On a network install without a successful login, the stored credentials are tried
            ' again. If that fails, the method returns while the form is still hidden.
            If gVars.IsNetwork And gVars.LoginSuccessful = False Then
                DebugOutput("RestoreFLFromStandby: gVars.UserName = " + gVars.UserName)
                gVars.LoginSuccessful = Login(gVars.UserName, gVars.UserPassword)
                If gVars.LoginSuccessful = True Then
                Else
                    Exit Sub
                End If
            End If

            frmMain.Show()
            frmMain.WindowState = gVars.LastFormWindowState
            frmMain.BringToFront()
            gVars.InStandbyMode = False
            ' The window collection is connected to the main form only the first time. If that
            ' fails, the app returns to standby when standby is enabled.
            If frmMain.FirstFLWindowIsOpen = False Then
                If FL_Wind_Collection.ConnectToForm(frmMain, frmMain.DotNetBarManager1, frmMain.DockSite9) = False Then
                    DebugOutput("RestoreFLFromStandby: FL_Wind_Collection.ConnectToForm = False")
                    HandleError(True, Nothing, "Could not connect to form!", "RestoreFLFromStandby")
                    If gVars.UseStandbyMode Then
                        EnterStandByMode()
                    End If
                    RestoringFromStandby = False
                    Exit Sub
                End If

                StatusBar.ResizeAll()
                gVars.FormColors.ChangeGalriNexColors()
            End If

            ' On success, the tray icon is hidden and automatic reopening is switched back on. If
            ' no window opens, the app goes back to standby when that option is set.
            If OpenGalriNexWindow(False) > 0 Then
                If gVars.UseMDITabs Then
                    FL_Wind_Collection.RestoreTabs()
                End If

                frmMain.NotifyIcon1.Visible = False
                FL_Wind_Collection.OpenWindowWhenLastWindowIsClosed = True
                If gVars.UseFilesTab And DirPanel IsNot Nothing Then
                    DirPanel.RefreshFileList()
                End If
                Call UpdateToolStatus(TOOL_GROUP.All)
                BringWindowToFront()
            Else
                If gVars.UseStandbyMode Then
                    EnterStandByMode()
                End If
            End If
            ' Runs on both branches. After a successful open, the file list is therefore refreshed
            ' twice when the files tab is in use.
            RefreshFileList()
            RestoringFromStandby = False


        Catch ex As Exception
            RestoringFromStandby = False
            HandleError(True, ex, "", "RestoreFLFromStandby")
        End Try

    End Sub

    Public Sub SwitchToPrevInstance(ByVal PrevInstHandle As System.IntPtr)
        Try
            DebugOutput("in SwitchToPrevInstance")

            Dim CmdLine As String
            Dim ATOM As Int32

            ' Only the arguments after the program path are forwarded. They go through a global
            ' atom whose number travels in wParam, and a zero wParam means there were no
            ' arguments.
            CmdLine = RemoveAppPathFromCommandLine()
            If CmdLine <> "" Then
                ATOM = GlobalAddAtom(CmdLine)
                DebugOutput("PostMessage to " & PrevInstHandle.ToString)
                ' PostMessage does not wait for the other instance, so this instance closes right
                ' after queuing the message.
                PostMessage(PrevInstHandle, MessageWindowClass.MSG_TYPE.NEW_COMMANDLINE, New System.IntPtr(ATOM), IntPtr.Zero)
            Else
                PostMessage(PrevInstHandle, MessageWindowClass.MSG_TYPE.NEW_COMMANDLINE, IntPtr.Zero, IntPtr.Zero)
            End If

            CloseApplication()

        Catch ex As Exception
            HandleError(True, ex, "", "SwitchToPrevInstance")
        End Try
    End Sub

    Private Function RemoveAppPathFromCommandLine() As String
        Try
            Dim OneChar As String
            Dim Cnt As Integer
            Dim IsQuoted As Boolean

            ' Scans for the first space outside quotes. A quote counts as opening only at index 0.
            ' For "App Dir\prog.exe" file.dwg, the space inside the quoted path is skipped and
            ' "file.dwg" is returned.
            For Cnt = 0 To System.Environment.CommandLine.Length - 1
                OneChar = System.Environment.CommandLine.Substring(Cnt, 1)
                Select Case OneChar
                    Case ControlChars.Quote
                        If Cnt = 0 Then
                            IsQuoted = True
                        ElseIf IsQuoted Then
                            IsQuoted = False
                        End If
                    Case " "
                        If Not IsQuoted Then
                            If System.Environment.CommandLine.Length > Cnt Then
                                ' A space as the last character returns an empty string. A command
                                ' line with no unquoted space returns "" after the loop.
                                Return System.Environment.CommandLine.Substring(Cnt + 1, System.Environment.CommandLine.Length - Cnt - 1)
                            End If
                        End If
                End Select
            Next
            Return ""
        Catch ex As Exception
            HandleError(True, ex, "", "RemoveAppPathFromCommandLine")
            Return ""
        End Try
    End Function

    Public Function ReadFLData(Optional ByVal TryCount As Integer = 0) As Boolean
        Dim infl As System.IO.FileStream
        Dim inData As System.IO.BinaryReader
        Dim filePos As Integer
        Dim FLDataFilePath As String
        Dim cnt As Integer

        ' If the file is missing, the method shows a message and returns False without retrying.
        ' Read failures on an existing file are retried.
        FLDataFilePath = gVars.AppPath & "\FLData.dll"
        If System.IO.File.Exists(FLDataFilePath) Then
            Try
                TryCount += 1
                infl = System.IO.File.Open(FLDataFilePath, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
                inData = New System.IO.BinaryReader(infl)
                ' The data is a 156-byte trailer at the end of the file: 4+4+8+24+4+4+88+16+4
                ' bytes for the fields read below. A file shorter than that gives a negative
                ' position, which throws and leads to a retry.
                filePos = CType(infl.Length - 156, Integer)
                infl.Position = filePos
                FLData.NetworkCountType = inData.ReadInt32
                FLData.DemoSignature = inData.ReadInt32
                FLData.DemoExpireDate.Yr = inData.ReadInt16
                FLData.DemoExpireDate.Mon = inData.ReadInt16
                FLData.DemoExpireDate.Day = inData.ReadInt16
                FLData.DemoExpireDate.unused = inData.ReadInt16
                FLData.Signature = inData.ReadChars(24)
                ' The 24 characters are cut at the first NUL. Without one, InStr returns 0 and
                ' Left receives -1, which throws and leads to a retry.
                FLData.Signature = Left(FLData.Signature, InStr(FLData.Signature, Chr(0)) - 1)
                FLData.SerialNumber = inData.ReadInt32

                FLData.NetUserCount = inData.ReadInt32
                ' The array is sized for 23 slots, but only indexes 0 to 21 are filled from the
                ' file, so slot 22 keeps its default.
                ReDim FLData.PermissionKeys(22)
                For cnt = 0 To 21
                    FLData.PermissionKeys(cnt) = inData.ReadInt32
                Next
                FLData.IsFLProfessional = inData.ReadInt32
                FLData.AllowME10 = inData.ReadInt32
                FLData.AllowINSO = inData.ReadInt32
                FLData.AllowDGN = inData.ReadInt32

                FLData.RedPermission = inData.ReadInt16
                FLData.LinkPermission = inData.ReadInt16

                inData.Close()
                infl.Close()
                Return True

            Catch ex As Exception
                Dim RetryResult As Boolean
                ' The count rises before each open, so the file is opened at most 10 times, with a
                ' one-second sleep before each retry. The streams from the failed attempt are
                ' closed only after the nested call returns.
                If TryCount < 10 Then
                    System.Threading.Thread.Sleep(1000)
                    RetryResult = ReadFLData(TryCount)
                End If
                If inData IsNot Nothing Then
                    inData.Close()
                End If
                If infl IsNot Nothing Then
                    infl.Close()
                End If
                Return RetryResult

            End Try
        Else
            MsgBox(FLDataFilePath & " does not exist!")
            Return False
        End If

    End Function
End Module
