Imports System.IO
Imports Setup

''' <summary>Setup's jobs on a package each test writes, through frmSetup as the program starts it.</summary>
Public Class SetupTests
    ''' <summary>
    ''' Reads the form's private Frames array by reflection and drops the three-letter "pnl" prefix
    ''' from each panel's name, so pnlWelcome gives "Welcome". Names are joined with single spaces
    ''' in array order, which is the order the wizard walks its pages.
    ''' </summary>
    Private Shared Function FrameNames(f As frmSetup) As String
        Dim frames = CType(GetType(frmSetup).GetField("Frames", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), Panel())
        Return String.Join(" ", frames.Select(Function(p) p.Name.Substring(3)))
    End Function

    ''' <summary>
    ''' Each row gives a product for [version] software= and the frames expected for it. The second
    ''' word is the page Next should open, and Back should return to Welcome.
    ''' </summary>
    <Theory>
    <InlineData("fldemo", "Welcome InstFolder VCRuntime_INSO Progress Finish")>
    <InlineData("flnetwork", "Welcome License InstFolder ProgGroup VCRuntime_INSO Progress Finish")>
    <InlineData("flnetuser", "Welcome ProgGroup Framework VCRuntime_INSO Progress Finish")>
    Public Sub WizardShowsThePagesOfTheProductMovesAndDrags(product As String, pages As String)
        Using p As New Pkg(Pkg.Inf(product)), d As New Dialogs()
            Dim f = p.Start()
            Assert.Equal(pages, FrameNames(f))
            Assert.Equal("pnlWelcome", Pkg.Shown(f))
            Assert.Equal("Test Viewer", f.lblProduct.Text)
            Pkg.Click(f, f.lblNextButton)
            ' Split(" ")(1) is the second expected page, e.g. "InstFolder" for fldemo, which has
            ' no licence page, and "License" for flnetwork.
            Assert.Equal("pnl" & pages.Split(" "c)(1), Pkg.Shown(f))
            Pkg.Click(f, f.lblBackButton)
            Assert.Equal("pnlWelcome", Pkg.Shown(f))
            Dim left = f.Left
            ' The protected OnMouseDown and OnMouseMove are invoked by reflection so the form's
            ' own drag handling runs. The press is at x=50 and the move with the left button held
            ' is at x=80, so the form should move right by 80-50=30 pixels.
            GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {New MouseEventArgs(MouseButtons.Left, 1, 50, 10, 0)})
            GetType(Control).GetMethod("OnMouseMove", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {New MouseEventArgs(MouseButtons.Left, 0, 80, 12, 0)})
            Assert.Equal(left + 30, f.Left)
            ' The Dialogs timer ran during the whole walk, and no message box opened.
            Assert.Empty(d.Shown)
        End Using
    End Sub

    <Fact>
    Public Sub LicencePageShowsTextAndNextOnlyWhileAgreed()
        ' Next stays disabled on the licence page until "accept" is chosen. Choosing "decline"
        ' again disables it.
        Using p As New Pkg()
            Dim f = p.Start()
            Pkg.Click(f, f.lblNextButton)
            Assert.Equal("pnlLicense", Pkg.Shown(f))
            Assert.Equal("You may test this.", f.txtLicense.Text)
            Assert.False(f.lblNextButton.Enabled)
            f.rdoAccept.Checked = True
            Assert.True(f.lblNextButton.Enabled)
            f.rdoDecline.Checked = True
            Assert.False(f.lblNextButton.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub FolderIsBrowsedAndGroupPageProposesThePreviousInstallsGroup()
        Using p As New Pkg()
            ' The "Accessories" folder under the Start Menu programs folder should appear among
            ' the group choices. The uninstall.ini in the target gives the group name that an
            ' earlier install used.
            Directory.CreateDirectory(Path.Combine(p.Groups, "Accessories"))
            Directory.CreateDirectory(p.Target)
            File.WriteAllText(Path.Combine(p.Target, "uninstall.ini"), "[SETTINGS]" & vbCrLf & "ProgramGroup=Old Group" & vbCrLf)
            Dim f = p.Start()
            f.rdoAccept.Checked = True
            ' Two clicks from Welcome go through License to InstFolder. The licence was accepted
            ' first so the second click is allowed.
            Pkg.Click(f, f.lblNextButton) : Pkg.Click(f, f.lblNextButton)
            Assert.Equal("pnlInstFolder", Pkg.Shown(f))
            ' The folder box is emptied first, so the check after Browse shows that the path came
            ' from the FolderBrowserDialog answered with p.Target.
            f.txtInstallDir.Text = ""
            Using d As New Dialogs(p.Target)
                Pkg.Click(f, f.lblBrowse)
            End Using
            Assert.Equal(p.Target, f.txtInstallDir.Text)
            Pkg.Click(f, f.lblNextButton)
            Assert.Equal("pnlProgGroup", Pkg.Shown(f))
            Assert.Contains("Accessories", f.cboProgGroup.Items.Cast(Of String))
            Assert.Equal("Old Group", f.cboProgGroup.Text)
        End Using
        ' With no earlier uninstall.ini in the target, the group page offers "Test Viewer" instead
        ' of a previous group.
        Using p As New Pkg()
            Dim f = p.Start()
            f.rdoAccept.Checked = True
            For i = 1 To 3 : Pkg.Click(f, f.lblNextButton) : Next
            Assert.Equal("Test Viewer", f.cboProgGroup.Text)
        End Using
    End Sub

    <Fact>
    Public Sub RuntimeAndFrameworkPagesRunTheirInstallersAndMoveOn()
        ' For flnetuser, two clicks go from Welcome through ProgGroup to Framework. Its installer
        ' and the runtime one then run without further clicks until Finish is shown.
        Using p As New Pkg(Pkg.Inf("flnetuser"))
            Dim f = p.Start()
            Pkg.Click(f, f.lblNextButton) : Pkg.Click(f, f.lblNextButton)
            Assert.Equal("pnlFramework", Pkg.Shown(f))
            Assert.Equal(2, f.pbFramework.Value)
            Pkg.Pump(Function() Pkg.Shown(f) = "pnlFinish")
            Assert.Equal("pnlFinish", Pkg.Shown(f))
            ' The ran.log lines show order and arguments: ndp.exe with /q /norestart first, then
            ' vcredist.exe with /install /quiet /norestart. "net.ndp" lets either path separator
            ' match.
            Assert.Matches("net.ndp\.exe /q /norestart\n.*vcredist\.exe /install /quiet /norestart\n", p.Ran())
        End Using
    End Sub

    <Fact>
    Public Sub InstallPutsFilesFoldersSettingsShortcutsAndRecordWhereTheInfSays()
        Using p As New Pkg()
            Dim f = p.Start()
            f.rdoAccept.Checked = True
            ' The licence is accepted, then four clicks from Welcome start the install. Pump
            ' waits, up to 20 s, for the Finish page.
            For i = 1 To 4 : Pkg.Click(f, f.lblNextButton) : Next
            Pkg.Pump(Function() Pkg.Shown(f) = "pnlFinish")
            Dim t = p.Target
            Assert.True(File.Exists(Path.Combine(t, "viewer.exe")))
            Assert.Equal("read me", File.ReadAllText(Path.Combine(t, "docs", "readme.txt")))
            Assert.True(Directory.Exists(Path.Combine(t, "Data", "Logs")))
            Dim ini = File.ReadAllText(Path.Combine(t, "galrinex.ini"))
            Assert.Contains("IniLocation=CSIDL_APPDATA", ini)
            ' "*Data" in [ini_entries] becomes the install folder joined to "Data" with a
            ' backslash.
            Assert.Contains("DataPath=" & t & "\Data", ini)
            ' Entries from [default_imports] and [filters] are numbered together in that order, as
            ' import1 and then import2.
            Assert.Contains("import1=AutoCAD Drawing,dwgin,.dwg", ini)
            Assert.Contains("import2=DXF Drawing,dwgin,.dxf", ini)
            Assert.True(File.Exists(Path.Combine(p.Groups, "Test Viewer", "Test Viewer.lnk")))
            Assert.True(File.Exists(Path.Combine(p.Groups, "Test Viewer", "Read Me.lnk")))
            Dim log = File.ReadAllText(Path.Combine(t, "uninstall.ini"))
            Assert.Contains("ProductType=flsingle", log)
            ' The count is 3 because [files.main] lists two files and [files.docs] lists one.
            Assert.Contains("Files=3", log)
            Assert.Contains("UninstallString=""" & t & "\Uninstall.exe""", log)
            Assert.Equal(100, f.ProgressBar1.Value)
            Assert.Equal("viewer.exe", Module1.ExeToRun)
        End Using
    End Sub

    ' The INF's [Uninstall] asking for a registry entry: the key is made and named on Uninstall.exe's command line.
    <Fact>
    Public Sub UninstallEntryInTheRegistryNamesItsKey()
        ' The key name is random, so runs never share a registry entry. The Finally block removes
        ' the key from both hives even when an assertion fails.
        Dim key = "SetupTest" & Guid.NewGuid().ToString("N")
        Dim entry = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & key
        Using p As New Pkg(Pkg.Inf("fldemo", "inisection=" & key).Replace("adduninstalltoregistry=0", "adduninstalltoregistry=1"))
            Try
                Dim f = p.Start()
                ' For fldemo, two clicks from Welcome go through InstFolder and start the install.
                Pkg.Click(f, f.lblNextButton) : Pkg.Click(f, f.lblNextButton)
                Pkg.Pump(Function() Pkg.Shown(f) = "pnlFinish")
                ' The entry is looked for under LocalMachine first, then under CurrentUser.
                Dim k = If(Microsoft.Win32.Registry.LocalMachine.OpenSubKey(entry), Microsoft.Win32.Registry.CurrentUser.OpenSubKey(entry))
                Assert.Equal("fldemo", k.GetValue("ProductType"))
                Assert.Equal("""" & p.Target & "\Uninstall.exe"" """ & key & """", k.GetValue("UninstallString"))
                ' When the record goes to the registry, no uninstall.ini is written in the install
                ' folder.
                Assert.False(File.Exists(Path.Combine(p.Target, "uninstall.ini")))
            Finally
                For Each root In {Microsoft.Win32.Registry.LocalMachine, Microsoft.Win32.Registry.CurrentUser}
                    If root.OpenSubKey(entry) IsNot Nothing Then root.DeleteSubKey(entry)
                Next
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub FinishWithRunNowStartsTheInstalledProgram()
        Using p As New Pkg(Pkg.Inf("fldemo"))
            Dim f = p.Start()
            Pkg.Click(f, f.lblNextButton) : Pkg.Click(f, f.lblNextButton)
            Pkg.Pump(Function() Pkg.Shown(f) = "pnlFinish")
            ' On the Finish page the Cancel label reads "OK". Pressing it with Run now checked
            ' starts the installed viewer and closes the form.
            Assert.Equal("OK", f.lblCancelButton.Text)
            f.chkRunNow.Checked = True
            Pkg.Click(f, f.lblCancelButton)
            Pkg.Pump(Function() p.Ran().Contains("viewer.exe"))
            ' "inst.viewer" matches the program's path inside the Target folder with either
            ' separator.
            Assert.Matches("inst.viewer\.exe", p.Ran())
            Assert.True(f.IsDisposed)
        End Using
    End Sub

    ' The example package (bin/ and 004_Setup/example with its appsetup.inf, as run-example.sh assembles it): the viewer it
    ' installs and runs starts and stops at its licence check with a message box of its own.
    <Fact>
    Public Sub ExamplePackagesViewerRunsUpToItsLicenceCheck()
        ' The repository root is four folders above the test binaries. Files from its bin and
        ' example folders overwrite the package's own files of the same names.
        Dim root = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".."))
        Dim example = Path.Combine(root, "004_Setup", "example")
        Using p As New Pkg()
            For Each src In Directory.GetFiles(Path.Combine(root, "bin")).Concat(Directory.GetFiles(example))
                File.Copy(src, Path.Combine(p.Src, Path.GetFileName(src)), True)
            Next
            Dim f = p.Start()
            f.rdoAccept.Checked = True
            For i = 1 To 4 : Pkg.Click(f, f.lblNextButton) : Next
            Pkg.Pump(Function() Pkg.Shown(f) = "pnlFinish")
            f.chkRunNow.Checked = True
            Pkg.Click(f, f.lblCancelButton)
            ' The first "fl15" window may take up to 30 s to appear. Later windows are closed one
            ' at a time until none appears within 3 s.
            Dim box = X11.WaitForWindow("fl15", 30000)
            Assert.NotEqual(IntPtr.Zero, box)
            While box <> IntPtr.Zero
                X11.Close(box)
                box = X11.WaitForWindow("fl15", 3000)
            End While
        End Using
    End Sub

    <Fact>
    Public Sub CancelEndsSetupInstallingNothing()
        Using p As New Pkg()
            ' The test binary runs itself under mono with "cancel SRC", so Child.Main drives the
            ' wizard in a separate process and the ending of Setup cannot end the test run.
            Dim testExe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Setup.Tests.exe")
            Using c = Process.Start(New ProcessStartInfo("mono", """" & testExe & """ cancel """ & p.Src & """") With {.UseShellExecute = False})
                Assert.True(c.WaitForExit(30000))
                ' Child.Main returns 3, so exit code 0 means Cancel ended the process before Main
                ' could return.
                Assert.Equal(0, c.ExitCode)
            End Using
            ' Cancelling leaves no install folder and starts no program.
            Assert.False(Directory.Exists(p.Target))
            Assert.Equal("", p.Ran())
        End Using
    End Sub

    ' AppInfClass's reading rules, and the slips mended on the install's path.
    <Fact>
    Public Sub InfSectionsCommentsAndStarPaths()
        ' The extra text adds an indented comment line, an inisection value and an [autorun.exe]
        ' section after [Uninstall]. Each must be read by its own rule.
        Using p As New Pkg(Pkg.Inf(extra:="  ; a comment" & vbLf & "inisection=TV" & vbLf & "[autorun.exe]" & vbLf & "exe=go.exe"))
            Dim inf As New AppInfClass
            Assert.True(inf.OpenFile(Path.Combine(p.Src, "appsetup.inf")))
            inf.InstallDirectory = "C:\App"
            ' A leading "*" stands for InstallDirectory, so "*Data\Logs" becomes
            ' "C:\App\Data\Logs".
            Assert.Equal({"C:\App\Data", "C:\App\Data\Logs"}, inf.GetDirectoriesToCreate())
            Dim add As Boolean, title = "", key = ""
            inf.GetUninstallInfo(add, title, key)
            Assert.Equal({"Test Viewer", "TV"}, {title, key})
            Assert.Equal("go.exe", inf.AutoRunEXE)
            Dim file = "", section = "", name = "", value = "", once As Boolean
            ' The result counts the two [ini_entries] lines. The first entry's name,
            ' "*IniLocation", comes back without its star and with once set to True.
            Assert.Equal(2, inf.GetFirstIniEntry(file, section, name, value, once))
            Assert.Equal({"IniLocation", "True"}, {name, once.ToString})
            inf.GetNextIniEntry(file, section, name, value, once)
            Assert.Equal("C:\App\Data", value)
            ' The count is the single [default_imports] line, and its quoted value comes back
            ' without the quotes.
            Assert.Equal(1, inf.GetFirstDefaultImport(file, section, value))
            Assert.Equal({"galrinex.ini", "GALRINEX15", "AutoCAD Drawing,dwgin,.dwg"}, {file, section, value})
        End Using
    End Sub

    <Fact>
    Public Sub FileListAnswersWhetherAnyFileAndMissingSectionsEndReading()
        ' The INF has a single file section and no group or ini sections. The file list is found,
        ' ProgramGroup is empty, and the ini entry count is 0.
        Dim one = "[version]" & vbLf & "software=fldemo" & vbLf & "[app.copy.appstuff]" & vbLf & "f, 0:" & vbLf & "[f]" & vbLf & "a.exe, A, 1, 1, a" & vbLf
        Using p As New Pkg(one)
            Dim inf As New AppInfClass
            inf.OpenFile(Path.Combine(p.Src, "appsetup.inf"))
            Dim files() As AppInfClass.FILE_STRUCT = Nothing
            Assert.True(inf.GetFileList(files, False))
            Assert.Equal("a.exe", files(0).FileName)
            Assert.Equal("", inf.ProgramGroup)
            Dim file = "", section = "", name = "", value = "", once As Boolean
            Assert.Equal(0, inf.GetFirstIniEntry(file, section, name, value, once))
        End Using
        ' This INF has no [app.copy.appstuff] section, so GetFileList reports that there are no
        ' files.
        Using p As New Pkg("[version]" & vbLf & "software=fldemo" & vbLf & "[filters.professional]" & vbLf & "dxf, DXF, 1, a.ini, S, x" & vbLf)
            Dim inf As New AppInfClass
            inf.OpenFile(Path.Combine(p.Src, "appsetup.inf"))
            Dim files() As AppInfClass.FILE_STRUCT = Nothing
            Assert.False(inf.GetFileList(files, False))
            ' A professional setup with no [filters] section still lists [filters.professional].
            inf.IsProfessional = True
            ' Index 1 holds the only filter line, and its sixth field "x" is its IniEntry.
            Assert.Equal("x", inf.GetFilterList()(1).IniEntry)
        End Using
    End Sub
End Class
