''' <summary>
''' Checks the association tool two ways: in this process, through Module1.frmMain and the
''' FLAssociation class, reading the real user or machine registry; and as a separate fl_assoc.exe
''' run with its own home folder and a pipe-separated command line, whose registry is read back
''' under that home. In-process tests begin with ClearRegistry, while process tests take a fresh
''' folder from NewFolder instead. Command lines combine SI or SU with EXT, VERSION, DEMO and PATH
''' parts. Demo installs use the class GalriNex.Demo.N and full ones GalriNex.Application.N, while
''' GalriNex.Application's CurVer names the one in force.
''' </summary>
Public Class AssociationTests

    ''' <summary>
    ''' Associations are written under this prefix in whichever hive is checked: the user's, or the
    ''' machine's with machine:=True.
    ''' </summary>
    Private Const Cls As String = "Software\Classes\"

    ' "/" alone shows the usage box and ends, touching no registry.
    <Fact>
    Public Sub UsageBoxThenEnds()
        Dim home As String = NewFolder()
        Using p As Process = StartAssoc(home, "/")
            ' The usage box must appear within 30 seconds while the process still runs, and the
            ' process is killed if it has not ended after the box is closed; the asserts come only
            ' after that cleanup, so a failure leaves no process behind.
            Dim box As IntPtr = X11.WaitForWindow("fl_assoc", 30000)
            Dim shown As Boolean = box <> IntPtr.Zero AndAlso Not p.HasExited
            If shown Then X11.Close(box)
            Dim ended As Boolean = p.WaitForExit(30000)
            If Not ended Then p.Kill()
            Assert.True(shown, "no usage box")
            Assert.True(ended, "fl_assoc.exe did not end")
        End Using
        ' Mono keeps its registry under the home folder's .mono/registry, so its absence shows the
        ' usage path wrote nothing.
        Assert.False(Directory.Exists(Path.Combine(home, ".mono", "registry")))
    End Sub

    ' The window lists the import types, pre-checks the associated ones, keeps the extra ones
    ' in the text box; OK writes what is checked and takes back what was unchecked.
    <Fact>
    Public Sub WindowAssociatesCheckedTypes()
        ClearRegistry()
        Dim viewer As String = NewFolder("fl15.exe", "abc.dll")
        Dim exe As String = Path.Combine(viewer, "fl15.exe")
        ' Sets up an earlier state through the library itself: .dxf and .gtx already point at the
        ' viewer and are listed under the demo class.
        Dim before As New Global.FL_Association.FLAssociation With {.IsDemo = True}
        before.AddGalriNexAssossiation(".dxf", exe)
        before.AddGalriNexAssossiation(".gtx", exe)
        before.WriteGalriNexFileAssociationList({"dxf", "gtx"}, "GalriNex.Demo.15")

        ' Each import value reads "Group - Description,dll,.ext". .DWG comes back as the key .dwg,
        ' so extensions are lowercased, and .gtx, which no import entry names, ends up in the
        ' extra-formats text box.
        OpenWindow(viewer, True, "import1", "Drawing - AutoCAD drawings,abc,.DWG", "import2", "Drawing - DXF,abc,.dxf", "import3", "")
        Dim listed As Dictionary(Of String, Boolean) = ListedExtensions()
        Assert.Equal(2, listed.Count)
        Assert.False(listed(".dwg"))
        Assert.True(listed(".dxf"))
        Assert.Equal(".gtx", Module1.frmMain.txtExtraFormats.Text)

        SetChecked(".dwg", True)
        SetChecked(".dxf", False)
        Assert.Null(ClickClosingBox(Module1.frmMain.btnOK))

        Assert.True(Module1.frmMain.IsDisposed)
        Dim command As String = """" & exe & """ ""%1"""
        Assert.Equal(".dwg_auto_file", UserValue(Cls & ".dwg", ""))
        Assert.Equal(command, UserValue(Cls & ".dwg_auto_file\shell\open\command", ""))
        ' Unchecking .dxf takes its open command away, while .gtx survives because it was kept in
        ' the text box; AssocList holds the extensions without dots, the checked one before the
        ' extra one.
        Assert.Null(UserValue(Cls & ".dxf_auto_file\shell\open\command", ""))
        Assert.Equal(command, UserValue(Cls & ".gtx_auto_file\shell\open\command", ""))
        Assert.Equal("GalriNex V15", UserValue(Cls & "GalriNex.Demo.15", ""))
        Assert.Equal("dwg,gtx", UserValue(Cls & "GalriNex.Demo.15", "AssocList"))
        Assert.Equal(command, UserValue(Cls & "GalriNex.Demo.15\shell\open\command", ""))
        ' The icon is the viewer's resource at index 1, written as the quoted path followed by
        ' ",1".
        Assert.Equal("""" & exe & """,1", UserValue(Cls & "GalriNex.Demo.15\DefaultIcon", ""))
        Assert.Equal("GalriNex.Demo.15", UserValue(Cls & "GalriNex.Application", "CurVer"))
    End Sub

    ' Extra extensions typed with a space after the comma are associated without it.
    <Fact>
    Public Sub ExtraExtensionsTypedWithSpacesAreAssociated()
        ClearRegistry()
        OpenWindow(NewFolder("fl15.exe", "abc.dll"), True, "import1", "Drawing - AutoCAD drawings,abc,.dwg", "import2", "")
        ' The text box accepts a space after the comma, and .dwg, left unchecked, stays out of the
        ' list.
        Module1.frmMain.txtExtraFormats.Text = "gtx, abc"
        Assert.Null(ClickClosingBox(Module1.frmMain.btnOK))
        Assert.Equal(".abc_auto_file", UserValue(Cls & ".abc", ""))
        Assert.Equal("gtx,abc", UserValue(Cls & "GalriNex.Demo.15", "AssocList"))
    End Sub

    <Fact>
    Public Sub CancelClosesWritingNothing()
        ClearRegistry()
        OpenWindow(NewFolder("fl15.exe", "abc.dll"), True, "import1", "Drawing - AutoCAD drawings,abc,.dwg", "import2", "")
        ' A checked type that Cancel discards must leave neither the extension key nor the class
        ' list.
        SetChecked(".dwg", True)
        Module1.frmMain.btnCancel.PerformClick()
        Assert.True(Module1.frmMain.IsDisposed)
        Assert.Null(UserValue(Cls & ".dwg", ""))
        Assert.Null(UserValue(Cls & "GalriNex.Demo.15", "AssocList"))
    End Sub

    <Fact>
    Public Sub ThemeComesFromUserSettings()
        ClearRegistry()
        ' Theme 3 is cast straight to eStyle, ThemeTint is read as red, green and blue, and
        ' UseWindowsGlassForForms 1 turns glass on; no button is pressed, so the window is closed
        ' directly.
        OpenWindow(NewFolder("fl15.exe"), True, "import1", "", "Theme", "3", "ThemeTint", "10,20,30", "UseWindowsGlassForForms", "1")
        Assert.Equal(CType(3, DevComponents.DotNetBar.eStyle), Module1.frmMain.StyleManager1.ManagerStyle)
        Assert.Equal(Drawing.Color.FromArgb(10, 20, 30), Module1.frmMain.StyleManager1.ManagerColorTint)
        Assert.True(Module1.frmMain.EnableGlass)
        Module1.frmMain.Close()
    End Sub

    ' Import entries: a missing DLL, the flfmt filter, .bak and a malformed entry are left out; the
    ' scan goes on past them; the description keeps what follows the first "-".
    <Fact>
    Public Sub ImportListKeepsTypesTheViewerCanOpen()
        ClearRegistry()
        OpenWindow(NewFolder("fl15.exe", "abc.dll", "flfmt.dll"), True,
                   "import1", "Drawing - AutoCAD drawings,abc,.dwg",
                   "import2", "Plot - HPGL,missing,.plt",
                   "import3", "Office - Word,flfmt,.doc",
                   "import4", "Backup - Backup,abc,.bak",
                   "import5", "no commas here",
                   "import6", "Drawing - DXF,abc,.dxf",
                   "import7", "")
        ' Keys are sorted so the asserted set does not depend on listing order, and the
        ' description drops the "Drawing - " part.
        Assert.Equal({".dwg", ".dxf"}, ListedExtensions().Keys.OrderBy(Function(k) k).ToArray())
        Assert.Equal("AutoCAD drawings", Module1.MainExtList(0).Desc)
        Module1.frmMain.Close()
    End Sub

    ' "All users" writes the machine hive, and only with administrator rights.
    <Fact>
    Public Sub AllUsersNeedsAdministrator()
        ClearRegistry()
        OpenWindow(NewFolder("fl15.exe", "abc.dll"), True, "import1", "Drawing - AutoCAD drawings,abc,.dwg", "import2", "")
        SetChecked(".dwg", True)
        Module1.frmMain.chkAllUsers.Checked = True

        Dim caption As String
        ' Only the click runs as a non-administrator; the box's caption comes back, the window
        ' stays open, and neither hive gets the extension.
        Using New NotAdministrator()
            caption = ClickClosingBox(Module1.frmMain.btnOK)
        End Using
        Assert.Equal("GalriNex Association Tool", caption)
        Assert.False(Module1.frmMain.IsDisposed)
        Assert.Null(UserValue(Cls & ".dwg", "", machine:=True))
        Assert.Null(UserValue(Cls & ".dwg", ""))

        ' When the test itself has administrator rights, OK on the same still-open window writes
        ' the machine hive and leaves the user hive untouched.
        If AdminCheckClass.IsRunningAsAdmin() Then
            Assert.Null(ClickClosingBox(Module1.frmMain.btnOK))
            Assert.Equal(".dwg_auto_file", UserValue(Cls & ".dwg", "", machine:=True))
            Assert.Equal("dwg", UserValue(Cls & "GalriNex.Demo.15", "AssocList", machine:=True))
            Assert.Null(UserValue(Cls & ".dwg", ""))
        End If
    End Sub

    ' SI with EXT associates each extension, creates the class, writes its list, makes it current.
    <Fact>
    Public Sub SilentInstallAssociatesExtensions()
        Dim home As String = NewFolder()
        Dim exe As String = Path.Combine(NewFolder("fl15.exe"), "fl15.exe")
        ' EXT gives .dwg with its dot and dxf without, and both become .ext_auto_file keys, so the
        ' dot is optional; without DEMO the class is GalriNex.Application.15.
        RunAssoc(home, "SI|EXT=.dwg,dxf|VERSION=15|PATH=" & exe)

        Dim command As String = """" & exe & """ ""%1"""
        Assert.Equal(".dwg_auto_file", RegValue(home, Cls & ".dwg", ""))
        Assert.Equal(".dxf_auto_file", RegValue(home, Cls & ".dxf", ""))
        Assert.Equal(command, RegValue(home, Cls & ".dxf_auto_file\shell\open\command", ""))
        Assert.Equal("GalriNex V15", RegValue(home, Cls & "GalriNex.Application.15", ""))
        Assert.Equal(command, RegValue(home, Cls & "GalriNex.Application.15\shell\open\command", ""))
        Assert.Equal("dwg,dxf", RegValue(home, Cls & "GalriNex.Application.15", "AssocList"))
        Assert.Equal("GalriNex.Application.15", RegValue(home, Cls & "GalriNex.Application", "CurVer"))
    End Sub

    ' SU of a demo installed over version 14 gives 14 its associations back and makes it current.
    <Fact>
    Public Sub SilentUninstallBringsBackOlderVersion()
        Dim home As String = NewFolder()
        Dim exe14 As String = Path.Combine(NewFolder("fl14.exe"), "fl14.exe")
        Dim exe15 As String = Path.Combine(NewFolder("fl15.exe"), "fl15.exe")
        RunAssoc(home, "SI|EXT=.dwg|VERSION=14|PATH=" & exe14)
        RunAssoc(home, "SI|EXT=.dwg,.dxf|VERSION=15|DEMO|PATH=" & exe15)
        ' Installing demo 15 over version 14 records 14's class in OldVersion, which the uninstall
        ' below relies on.
        Assert.Equal("GalriNex.Application.14", RegValue(home, Cls & "GalriNex.Application", "OldVersion"))

        RunAssoc(home, "SU|VERSION=15|DEMO|PATH=" & exe15)
        Assert.False(RegKeyExists(home, Cls & "GalriNex.Demo.15"))
        ' The .dwg command goes back to the version 14 viewer, while .dxf, which 14 never had,
        ' loses its command entirely.
        Assert.Equal("""" & exe14 & """ ""%1""", RegValue(home, Cls & ".dwg_auto_file\shell\open\command", ""))
        Assert.Null(RegValue(home, Cls & ".dxf_auto_file\shell\open\command", ""))
        Assert.Equal("GalriNex.Application.14", RegValue(home, Cls & "GalriNex.Application", "CurVer"))
        Assert.Null(RegValue(home, Cls & "GalriNex.Application", "OldVersion"))
    End Sub

    ' SI without EXT still makes the class current; SU with no older version, or one whose exe is gone,
    ' removes CurVer.
    <Fact>
    Public Sub SilentUninstallWithoutOlderVersionDropsCurVer()
        Dim home As String = NewFolder()
        Dim exe As String = Path.Combine(NewFolder("fl15.exe"), "fl15.exe")
        RunAssoc(home, "SI|VERSION=15|DEMO|PATH=" & exe)
        Assert.Equal("GalriNex.Demo.15", RegValue(home, Cls & "GalriNex.Application", "CurVer"))
        Assert.Equal("", RegValue(home, Cls & "GalriNex.Demo.15", "AssocList"))

        RunAssoc(home, "SU|VERSION=15|DEMO|PATH=" & exe)
        Assert.False(RegKeyExists(home, Cls & "GalriNex.Demo.15"))
        Assert.Null(RegValue(home, Cls & "GalriNex.Application", "CurVer"))

        ' An older version whose exe is gone does not become current either.
        Dim exe14 As String = Path.Combine(NewFolder("fl14.exe"), "fl14.exe")
        RunAssoc(home, "SI|EXT=.dwg|VERSION=14|PATH=" & exe14)
        RunAssoc(home, "SI|EXT=.dwg|VERSION=15|DEMO|PATH=" & exe)
        ' Removing fl14.exe before the uninstall means the recorded older version has no viewer
        ' left, so CurVer is left unset.
        File.Delete(exe14)
        RunAssoc(home, "SU|VERSION=15|DEMO|PATH=" & exe)
        Assert.Null(RegValue(home, Cls & "GalriNex.Application", "CurVer"))
    End Sub

    ' With "All users" the class is written to the machine hive, while Explorer keeps a user's own
    ' choice for the extension per user: that choice is removed, else it goes on opening the file.
    <Fact>
    Public Sub AllUsersAssociationRemovesTheUsersExplorerChoice()
        ClearRegistry()
        Const Choice As String = "Software\Microsoft\Windows\CurrentVersion\Explorer\FileExts\.dwg\UserChoice"
        Registry.CurrentUser.CreateSubKey(Choice).Close()
        ' LOCAL_MACHINE selects the machine hive; the UserChoice key made just before under the
        ' current user must be gone after one association.
        Dim assoc As New Global.FL_Association.FLAssociation With {.RegistryLocation = "LOCAL_MACHINE"}
        assoc.AddGalriNexAssossiation(".dwg", Path.Combine(NewFolder("fl15.exe"), "fl15.exe"))
        Assert.Null(Registry.CurrentUser.OpenSubKey(Choice))
    End Sub

End Class
