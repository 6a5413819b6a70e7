Imports DevComponents.DotNetBar

Public Class MaintTests
    Private Const SettingsKey As String = "Software\dordevel software\galrinex15"

    ''' <summary>A file list in the program's text form (download site first, then dir,file,date,version[,OIE]),
    ''' padded past the 300 characters below which the program ignores a list.</summary>
    Private Shared Function TextList(ParamArray entries As String()) As String
        Return "downloads.bellanex.example" & vbCrLf & String.Join(vbCrLf, entries) & vbCrLf &
            "note: lists shorter than 300 characters are ignored by the program" & New String("."c, 300) & vbCrLf
    End Function

    ' Started without FLPATH, it copies itself and its libraries to the temp folder, writes the
    ' removal batch, starts the copy with DEBUG|ADMIN|FLPATH=<install> and ends. The copy runs until it stops
    ' at the missing licence record, and is then ended here.
    <Fact>
    Public Sub StartedWithoutFlpath_RelocatesToTempAndStartsTheCopy()
        Using inst As New Install()
            Dim here = AppDomain.CurrentDomain.BaseDirectory
            For Each f In {"fl_maint.exe", "fl_maint.exe.config", "DevComponents.DotNetBar2.dll", "DotNetZip.dll"}
                File.Copy(Path.Combine(here, f), Path.Combine(inst.Dir, f))
            Next
            Dim tmp = Path.Combine(inst.Root, "tmp"), home = Path.Combine(inst.Root, "home")
            Directory.CreateDirectory(tmp)
            Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(inst.Dir, "fl_maint.exe") & """") With {.UseShellExecute = False}
            psi.EnvironmentVariables("TMPDIR") = tmp
            psi.EnvironmentVariables("HOME") = home
            Using p = Process.Start(psi)
                Assert.True(p.WaitForExit(30000))
                Assert.Equal(0, p.ExitCode)
            End Using
            For Each f In {"fl_maint.exe", "fl_maint.exe.config", "DevComponents.DotNetBar2.dll", "DotNetZip.dll"}
                Assert.True(File.Exists(Path.Combine(tmp, f)), f)
            Next
            Dim bat = File.ReadAllText(Path.Combine(tmp, "flmaintremove.bat"))
            For Each f In {"fl_maint.exe", "DevComponents.DotNetBar2.dll", "DotNetZip.dll", "flmaintremove.bat"}
                Assert.Contains(f & """", bat)
            Next
            ' the copy: its debug log names it, and its command line carries the install folder
            Dim log = Path.Combine(home, ".config", "BellaNex", "GalriNex V15", "Logs", "FL_Maint.log")
            Dim copy As Process = Nothing, args = ""
            For i = 1 To 200
                For Each d In Directory.GetDirectories("/proc")
                    Dim pid As Integer
                    If Not Integer.TryParse(Path.GetFileName(d), pid) Then Continue For
                    Try
                        args = File.ReadAllText(Path.Combine(d, "cmdline")).Replace(ChrW(0), " ")
                    Catch ex As IOException
                        Continue For
                    End Try
                    If args.Contains(Path.Combine(tmp, "fl_maint.exe")) Then copy = Process.GetProcessById(pid) : Exit For
                Next
                If copy IsNot Nothing AndAlso File.Exists(log) Then Exit For
                Threading.Thread.Sleep(100)
            Next
            Assert.NotNull(copy)
            Try
                Assert.Contains("DEBUG|ADMIN|FLPATH=" & inst.Dir, args)
                For i = 1 To 100
                    If File.Exists(log) AndAlso File.ReadAllText(log).Contains("After ParseCommandLine") Then Exit For
                    Threading.Thread.Sleep(100)
                Next
                Assert.Contains("EXE: " & Path.Combine(tmp, "fl_maint.exe"), File.ReadAllText(log))
            Finally
                copy.Kill()
                copy.WaitForExit(5000)
            End Try
        End Using
    End Sub

    ' Started with FLPATH, it logs, reads the product type, shows the
    ' main window with the theme and the "replace files" choice from the user settings, and Exit puts the
    ' choice back and ends the program.
    <Fact>
    Public Sub StartedWithFlpath_ShowsMainWindowFromUserSettings()
        Using inst As New Install(), key = Registry.CurrentUser.CreateSubKey(SettingsKey)
            key.SetValue("Theme", CInt(eStyle.Office2010Silver).ToString)
            key.SetValue("FLMaint_ReplaceFiles", "0")
            Dim style As eStyle, leave As Boolean, title = ""
            Dim u = Ui.Run(Sub(ui)
                               Module1.FLPath = inst.Dir & "\"
                               Install.SetPrivate("AlreadyClosed", False)
                               Dim main As MainForm = Nothing
                               ui.OnTick = Sub()
                                               main = Application.OpenForms.OfType(Of MainForm).FirstOrDefault(Function(f) f.Visible)
                                               If main Is Nothing Then Return
                                               ui.OnTick = Nothing
                                               style = main.StyleManager1.ManagerStyle
                                               leave = main.rdoLeaveFiles.Checked
                                               title = main.lblReportProblem.Text
                                               main.rdoReplace.Checked = True
                                               main.btnExit.PerformClick()
                                           End Sub
                               Module1.Main()
                           End Sub)
            Assert.Equal(eStyle.Office2010Silver, style)
            Assert.True(leave)
            Assert.Contains("""Report a Problem""", title)
            Assert.Equal("1", CStr(key.GetValue("FLMaint_ReplaceFiles")))
            Assert.DoesNotContain(u.Shown, Function(s) s.Contains("In sub Main"))
            Dim log = File.ReadAllText(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData),
                                                    "BellaNex", "GalriNex V15", "Logs", "FL_Maint.log"))
            Assert.Contains("ProductType: FLSingle", log)
        End Using
    End Sub

    ' The update site's membership check answers a non-member; the program says so, takes the
    ' site's INFO and GOTO, and gets no file list.
    <Fact>
    Public Sub CheckForUpdates_NonMemberHearsSoAndGetsNoList()
        Using inst As New Install()
            Dim list As String = Nothing
            Dim u = Ui.Run(Sub(ui)
                               inst.Prepare()
                               Dim url = ""
                               Assert.True(Module1.GetUpdateSiteInfo(url))
                               list = Module1.RetrieveListOfDBMSRevisions(url)
                           End Sub)
            Assert.Equal("", list)
            Assert.Equal("Not currently a member of Priority Support.", Module1.StatusMsg)
            Assert.Contains("msgbox: Your serial number is not currently a member of Priority Support.", u.Shown)
            Assert.StartsWith("Priority Support membership", Module1.InfoText)
            Assert.Equal("http://www.bellanex.example/prioritysupport.htm", Module1.GoToLocation)
            Assert.Contains("/maint/update.htm?SN=0&V=&P=DBMSSingle", Site.Log())
            Assert.False(Directory.Exists(Path.Combine(inst.Dir, "updates")))
        End Using
    End Sub

    ' Files missing or older than the list are chosen (not OIE files that are absent, not dgnin.dll
    ' without DGN, not current ones), downloaded as zips from the list's site and unzipped into updates\,
    ' each logged in Maint_update.log; with "leave files" the installed files stay as they are.
    <Fact>
    Public Sub WithFileList_DownloadsAndUnzipsChosenFilesIntoUpdates()
        Using inst As New Install("old.dll", "current.dll")
            inst.AddUpdate("v15", "old", "new old.dll")
            inst.AddUpdate("v15", "missing", "new missing.dll")
            inst.AddUpdate("v15", "current", "new current.dll")
            Site.Member(inst.SiteDir)
            Dim u = Ui.Run(Sub(ui)
                               inst.Prepare()
                               Module1.ReplaceFiles = False
                               Module1.TestMaintPage = inst.ListFile(TextList(
                                   "/v15/,old.dll,2026-12-01,15.1.0.0", ",missing.dll,2026-12-01,15.1.0.0",
                                   ",current.dll,2026-12-01,0.0.0.0", ",optional.dll,2026-12-01,15.1.0.0,OIE",
                                   ",dgnin.dll,2026-12-01,15.1.0.0"))
                               Module1.PerformUpdate()
                           End Sub)
            Assert.Equal({"msgbox: Updated files were found." & vbCrLf & vbCrLf & "Would you like to download them now?"}, u.Shown)
            Assert.Equal("new old.dll", inst.Read("updates/old.dll"))
            Assert.Equal("new missing.dll", inst.Read("updates/missing.dll"))
            Assert.Equal({"Maint_update.log", "missing.dll", "old.dll"},
                         Directory.GetFiles(Path.Combine(inst.Dir, "updates")).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n))
            Dim updateLog = inst.Read("updates/Maint_update.log")
            Assert.Contains("old.dll", updateLog)
            Assert.Contains("missing.dll", updateLog)
            Assert.Equal("installed old.dll", inst.Read("old.dll"))
            Assert.Contains("Update download was completed.", Module1.frmMember.txtStatus.Text)
            Assert.Contains("GET http://downloads.bellanex.example/v15/old.zip", Site.Log())
        End Using
    End Sub

    ' The zips are served to members only: a non-member's download fails, the update is terminated and
    ' Retry is offered.
    <Fact>
    Public Sub DownloadRefused_TerminatesAndEnablesRetry()
        Using inst As New Install("old.dll")
            inst.AddUpdate("v15", "old", "new old.dll")
            Dim u = Ui.Run(Sub(ui)
                               inst.Prepare()
                               Module1.TestMaintPage = inst.ListFile(TextList("/v15/,old.dll,2026-12-01,15.1.0.0"))
                               Module1.PerformUpdate()
                           End Sub)
            Assert.Contains(u.Shown, Function(s) s.StartsWith("msgbox: Error downloading: http://downloads.bellanex.example/v15/old.zip"))
            Assert.Contains("Could not download all files.", Module1.frmMember.txtStatus.Text)
            Assert.Contains("Update was Terminated.", Module1.frmMember.txtStatus.Text)
            Assert.True(Module1.frmMember.btnRetryUpdate.Enabled)
            Assert.Null(inst.Read("updates/old.dll"))
        End Using
    End Sub

    ' With "replace files", the installed files are zipped into backup\Replaced_<date>.zip and the
    ' updates copied over them.
    <Fact>
    Public Sub Replace_BacksUpInstalledFilesThenCopiesUpdatesOver()
        Using inst As New Install("old.dll")
            inst.AddUpdate("v15", "old", "new old.dll")
            inst.AddUpdate("v15", "missing", "new missing.dll")
            Site.Member(inst.SiteDir)
            Dim u = Ui.Run(Sub(ui)
                               inst.Prepare()
                               Module1.ReplaceFiles = True
                               Module1.TestMaintPage = inst.ListFile(TextList("/v15/,old.dll,2026-12-01,15.1.0.0", ",missing.dll,2026-12-01,15.1.0.0"))
                               Module1.PerformUpdate()
                           End Sub)
            Assert.Equal({"msgbox: Updated files were found." & vbCrLf & vbCrLf & "Would you like to update now?"}, u.Shown)
            Assert.Equal("new old.dll", inst.Read("old.dll"))
            Assert.Equal("new missing.dll", inst.Read("missing.dll"))
            Assert.Null(inst.Read("updates/old.dll"))
            Dim backup = Path.Combine(inst.Dir, "backup", "Replaced_" & Today.Month & "-" & Today.Day & "-" & Today.ToString("yy") & ".zip")
            Using z = Ionic.Zip.ZipFile.Read(backup), s As New MemoryStream()
                Assert.Equal({"old.dll"}, z.EntryFileNames)
                z("old.dll").Extract(s)
                Assert.Equal("installed old.dll", Text.Encoding.UTF8.GetString(s.ToArray()))
            End Using
            Assert.Contains("Update was completed.", Module1.frmMember.txtStatus.Text)
            Assert.False(Module1.frmMember.btnRetryUpdate.Enabled)
        End Using
    End Sub

    ' A file that cannot be replaced stays in updates\, the user is told in InformationForm and Retry is
    ' offered (here the file's folder cannot be made: a file stands in its place).
    <Fact>
    Public Sub ReplaceFails_ShowsInformationKeepsUpdateAndEnablesRetry()
        Using inst As New Install("reports")
            inst.AddUpdate("v15", "locked", "new locked.dll")
            Site.Member(inst.SiteDir)
            Dim u = Ui.Run(Sub(ui)
                               inst.Prepare()
                               Module1.ReplaceFiles = True
                               Module1.TestMaintPage = inst.ListFile("<maint><url>http://downloads.bellanex.example</url>" &
                                   "<f os=""dual""><dir>v15</dir><fn>locked.dll</fn><fv>15.1.0.0</fv><oie>false</oie><lf>reports\</lf></f>" &
                                   "</maint>" & New String(" "c, 300))
                               Module1.PerformUpdate()
                           End Sub)
            Assert.True(u.Shown.Count = 3, String.Join(" / ", u.Shown))
            Assert.StartsWith("msgbox: Could not create folder: ", u.Shown(1))
            Assert.StartsWith("info: Could not replace all files", u.Shown(2))
            Assert.Equal("new locked.dll", inst.Read("updates/reports/locked.dll"))
            Assert.True(Module1.frmMember.btnRetryUpdate.Enabled)
            Assert.Contains("Some files could not be replaced - left in the Updates folder.", Module1.frmMember.txtStatus.Text)
        End Using
    End Sub

    ' The site's INFO text shows in InformationForm and its GOTO is opened with the shell (here a
    ' program, which the shell starts, that leaves a mark).
    <Fact>
    Public Sub InfoAndGoto_InformationShownAndGotoOpened()
        Using inst As New Install()
            Dim mark = Path.Combine(inst.Root, "opened")
            Dim opener = Path.Combine(inst.Root, "renew")
            File.WriteAllText(opener, "#!/bin/sh" & vbLf & "touch '" & mark & "'" & vbLf)
            Process.Start("chmod", "+x '" & opener & "'").WaitForExit()
            Dim u = Ui.Run(Sub(ui)
                               inst.Prepare()
                               Module1.TestMaintPage = inst.ListFile("")
                               Module1.InfoText = "Priority Support membership gives you every update."
                               Module1.GoToLocation = opener
                               Module1.PerformUpdate()
                           End Sub)
            Assert.Equal({"info: Priority Support membership gives you every update."}, u.Shown)
            For i = 1 To 50
                If File.Exists(mark) Then Exit For
                Threading.Thread.Sleep(100)
            Next
            Assert.True(File.Exists(mark))
        End Using
    End Sub

    ' Exit saves the settings and ends the program, also when the removal batch (a Windows command
    ' script) cannot be started.
    <Fact>
    Public Sub Exit_SavesSettingsAndEndsEvenWhenBatchCannotStart()
        Using inst As New Install(), key = Registry.CurrentUser.CreateSubKey(SettingsKey)
            key.SetValue("FLMaint_ReplaceFiles", "1")
            File.WriteAllText(Path.Combine(inst.Root, "flmaintremove.bat"), ":Repeat" & vbCrLf)
            Dim ended = False
            Ui.Run(Sub(ui)
                       inst.Prepare()
                       Module1.ReplaceFiles = False
                       ui.OnTick = Sub()
                                       ui.OnTick = Nothing
                                       Module1.CloseAndRemoveMe()
                                   End Sub
                       Application.Run(New InformationForm)
                       ended = True
                   End Sub)
            Assert.True(ended)
            Assert.Equal("0", CStr(key.GetValue("FLMaint_ReplaceFiles")))
        End Using
    End Sub

    ' When the site cannot be reached the user is told once and the check ends there: no request for the
    ' list follows and no second error is shown.
    <Fact>
    Public Sub SiteDown_ToldOnceAndNothingMoreAsked()
        Using inst As New Install()
            Site.Down()
            Dim u = Ui.Run(Sub(ui)
                               inst.Prepare()
                               Module1.PerformUpdate()
                           End Sub)
            Assert.Equal(1, u.Shown.Count)
            Assert.StartsWith("info: Unable to contact the BellaNex server.", u.Shown(0))
            Assert.DoesNotContain("/maint/update.htm", Site.Log())
        End Using
    End Sub

    ' Without a licence record the serial number is 0: the program says it must be run from a valid
    ' installation and asks the site for nothing more.
    <Fact>
    Public Sub ZeroSerialNumber_StopsBeforeTheMembershipCheck()
        Using inst As New Install()
            Dim u = Ui.Run(Sub(ui)
                               inst.Prepare()
                               Module1.PerformUpdate()
                           End Sub)
            Assert.Equal(1, u.Shown.Where(Function(s) s.StartsWith("msgbox:")).Count)
            Assert.Contains("msgbox: This update program must be run from a valid GalriNex installation!", u.Shown)
            Assert.DoesNotContain("/maint/update.htm", Site.Log())
        End Using
    End Sub

    ' A DBMS install merges the product's list with the DBMS list (XML): the first list is kept, and only
    ' files for this install's engine (os 64 with flengine.dll, or dual) are added.
    <Fact>
    Public Sub XmlListAppended_KeepsTheFirstList()
        Using inst As New Install("flengine.dll")
            Dim files(0) As Module1.FILE_LIST
            Dim xml = "<maint><url>http://downloads.bellanex.example</url>" &
                      "<f os=""64""><dir>dbms</dir><fn>hs.dll</fn><fv>13.221.0.0</fv><oie>false</oie><lf></lf></f>" &
                      "<f os=""32""><dir>dbms</dir><fn>hs32.dll</fn><fv>13.221.0.0</fv><oie>false</oie><lf></lf></f>" &
                      "<f os=""dual""><dir>/dbms/</dir><fn>report.rpt</fn><fv>13.221.0.0</fv><oie>true</oie><lf>reports\</lf></f>" &
                      "</maint>"
            Ui.Run(Sub(ui)
                       inst.Prepare()
                       Module1.CreateListOfFilesToCheck(TextList("/v15/,old.dll,2026-12-01,15.1.0.0"), files)
                       Module1.CreateListOfFilesToCheck(xml, files, True)
                   End Sub)
            Assert.Equal({"old.dll", "hs.dll", "report.rpt"}, files.Skip(1).Select(Function(f) f.FileName))
            Assert.Equal("/dbms/", files(2).Webdir)
            Assert.True(files(3).DownloadOnlyIfExistsInFolder)
            Assert.Equal("reports\", files(3).LocalFolder)
        End Using
    End Sub

    ' With UseRegistry=0 in galrinex.ini the user settings live in FLUser.ini in the versioned settings folder.
    <Fact>
    Public Sub IniModeSettings_LiveInFLUserIni()
        Dim exeDir = Path.Combine(Path.GetTempPath(), "FLMaintIni" & Guid.NewGuid().ToString("N"))
        Dim oldArgs = Environment.GetCommandLineArgs()
        Dim folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "dordevel software", "galrinex v15")
        Directory.CreateDirectory(exeDir)
        Directory.CreateDirectory(folder)
        File.WriteAllText(Path.Combine(exeDir, "galrinex.ini"), "[GALRINEX]" & vbCrLf & "UseRegistry=0" & vbCrLf)
        ExePath.PointAt(Path.Combine(exeDir, "fl_maint.exe"))
        Try
            Dim user As New FLUserClass(15)
            user.WriteIntValue("FLMaint_ReplaceFiles", 1)
            Assert.Contains("FLMaint_ReplaceFiles=1", File.ReadAllText(Path.Combine(folder, "FLUser.ini")))
            Assert.Equal(1, New FLUserClass(15).ReadIntValue("FLMaint_ReplaceFiles", 0))
        Finally
            ExePath.Restore(oldArgs)
            Directory.Delete(exeDir, True)
            File.Delete(Path.Combine(folder, "FLUser.ini"))
        End Try
    End Sub

    ' The versioned settings folder need not exist yet: the first setting written makes it.
    <Fact>
    Public Sub IniModeSettings_MakeTheirFolder()
        Dim exeDir = Path.Combine(Path.GetTempPath(), "FLMaintIni" & Guid.NewGuid().ToString("N"))
        Dim oldArgs = Environment.GetCommandLineArgs()
        Dim folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "dordevel software", "galrinex v14")
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Directory.CreateDirectory(exeDir)
        File.WriteAllText(Path.Combine(exeDir, "galrinex.ini"), "[GALRINEX]" & vbCrLf & "UseRegistry=0" & vbCrLf)
        ExePath.PointAt(Path.Combine(exeDir, "fl_maint.exe"))
        Try
            Dim user As New FLUserClass(14)
            user.WriteIntValue("FLMaint_ReplaceFiles", 1)
            Assert.Equal(1, New FLUserClass(14).ReadIntValue("FLMaint_ReplaceFiles", 0))
        Finally
            ExePath.Restore(oldArgs)
            Directory.Delete(exeDir, True)
            If Directory.Exists(folder) Then Directory.Delete(folder, True)
        End Try
    End Sub
End Class
