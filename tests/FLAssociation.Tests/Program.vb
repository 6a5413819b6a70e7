' What the tests share: fl_assoc.exe started in its own process (with its own HOME and machine hive),
' or, for the association window, its Main run in this process from where the command line left it.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module Program

    Friend ReadOnly Bin As String = Path.GetDirectoryName(GetType(Program).Assembly.Location)
    Friend ReadOnly Work As String = Path.Combine(Path.GetTempPath(), "FLAssociation.Tests")

    ''' <summary>A new folder holding the viewer's fl15.exe / fl14.exe and the named import DLLs.</summary>
    Friend Function NewFolder(ParamArray files() As String) As String
        Dim dir As String = Path.Combine(Work, Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        For Each f As String In files
            File.WriteAllText(Path.Combine(dir, f), "")
        Next
        Return dir
    End Function

    ''' <summary>Starts bin's fl_assoc.exe with the arguments, HOME = home, and waits for its clean end.</summary>
    Friend Sub RunAssoc(home As String, args As String)
        Using p As Process = StartAssoc(home, args)
            If Not p.WaitForExit(30000) Then p.Kill()
            Assert.True(p.HasExited AndAlso p.ExitCode = 0, "fl_assoc.exe failed or did not end")
        End Using
    End Sub

    Friend Function StartAssoc(home As String, args As String) As Process
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(Bin, "fl_assoc.exe") & """ " & args)
        psi.UseShellExecute = False
        psi.EnvironmentVariables("HOME") = home
        psi.EnvironmentVariables("MONO_REGISTRY_PATH") = Path.Combine(home, "machine")
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Return Process.Start(psi)
    End Function

    ''' <summary>A string value that a fl_assoc.exe process left in the Mono registry files of home
    ''' (HKCU unless machine), or Nothing when the key or value is missing.</summary>
    Friend Function RegValue(home As String, key As String, name As String, Optional machine As Boolean = False) As String
        Dim store As String = If(machine, Path.Combine(home, "machine", "LocalMachine"), Path.Combine(home, ".mono", "registry", "CurrentUser"))
        Dim values As String = Path.Combine(store, key.ToLowerInvariant().Replace("\", "/"), "values.xml")
        If Not File.Exists(values) Then Return Nothing
        For Each v As XElement In XDocument.Load(values).Root.Elements("value")
            If String.Equals(CStr(v.Attribute("name")), name, StringComparison.OrdinalIgnoreCase) Then Return v.Value
        Next
        Return Nothing
    End Function

    Friend Function RegKeyExists(home As String, key As String) As Boolean
        Return Directory.Exists(Path.Combine(home, ".mono", "registry", "CurrentUser", key.ToLowerInvariant().Replace("\", "/")))
    End Function

    ''' <summary>
    ''' Where Main stands once GetCommandLineVars has read VERSION=15[|DEMO]|PATH=viewer/fl15.exe: the
    ''' user settings hold the given values (written through the program's own settings store), and
    ''' the association window is built and shown as Main builds it.
    ''' </summary>
    Friend Sub OpenWindow(viewer As String, demo As Boolean, ParamArray settings() As String)
        Module1.AppPath = Bin
        Module1.AppTitle = "GalriNex Association Tool"
        Module1.LogFolder = Work & "\"
        Module1.FLVersion = 15
        Module1.IsDemo = demo
        Module1.MyClassName = If(demo, "GalriNex.Demo.15", "GalriNex.Application.15")
        Module1.MyEXEPath = Path.Combine(viewer, "fl15.exe")
        Module1.FLPath = viewer & "\"
        Module1.RegistryLocation = ""

        Module1.FLUser = New AppSettings(False)
        Module1.FLUser.IsGalriNex = True
        For i As Integer = 0 To settings.Length - 1 Step 2
            Module1.FLUser.WriteString(settings(i), settings(i + 1))
        Next

        Module1.FLReg = New Global.FL_Association.FLAssociation
        Module1.RegistryLocation = Module1.FLReg.FindLastAssociationRegistryEntry(Module1.MyClassName)
        Module1.FLReg.RegistryLocation = Module1.RegistryLocation
        Module1.FLReg.IsDemo = Module1.IsDemo

        If Module1.frmMain IsNot Nothing Then Module1.frmMain.Dispose()
        Module1.frmMain = New MainForm
        GetType(Module1).GetMethod("GetSavedSettings", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, Nothing)
        Module1.GetGalriNexFileTypes()
        Module1.GetPrevAssocList()
        Module1.FillListBox(Module1.frmMain.List1)
        Module1.frmMain.chkAllUsers.Checked = (Module1.RegistryLocation = "LOCAL_MACHINE")
        Module1.frmMain.Show()
        Application.DoEvents()
    End Sub

    ''' <summary>Both hives' Software\Classes keys deleted, before a window test.</summary>
    Friend Sub ClearRegistry()
        Registry.CurrentUser.DeleteSubKeyTree("Software\Classes", False)
        Registry.LocalMachine.DeleteSubKeyTree("Software\Classes", False)
    End Sub

    Friend Function ListedExtensions() As Dictionary(Of String, Boolean)
        Dim d As New Dictionary(Of String, Boolean)
        Dim list As CheckedListBox = Module1.frmMain.List1
        For i As Integer = 0 To list.Items.Count - 1
            d(CType(list.Items(i), Module1.EXT_INFO).Extension) = list.GetItemChecked(i)
        Next
        Return d
    End Function

    Friend Sub SetChecked(ext As String, value As Boolean)
        Dim list As CheckedListBox = Module1.frmMain.List1
        For i As Integer = 0 To list.Items.Count - 1
            If CType(list.Items(i), Module1.EXT_INFO).Extension = ext Then list.SetItemChecked(i, value)
        Next
    End Sub

    Friend Function UserValue(key As String, name As String, Optional machine As Boolean = False) As String
        Using k As RegistryKey = If(machine, Registry.LocalMachine, Registry.CurrentUser).OpenSubKey(key)
            If k Is Nothing Then Return Nothing
            Return CStr(k.GetValue(name))
        End Using
    End Function

    ''' <summary>Clicks a button whose handler may show a message box; the box is closed from a
    ''' timer and its caption returned (Nothing when none came up).</summary>
    Friend Function ClickClosingBox(button As Button) As String
        Dim caption As String = Nothing
        Dim owner As Form = button.FindForm()
        Using t As New Timer With {.Interval = 200}
            AddHandler t.Tick, Sub()
                                   For Each f As Form In Application.OpenForms
                                       If f IsNot owner AndAlso f.Modal Then
                                           caption = f.Text
                                           f.DialogResult = DialogResult.OK
                                           f.Close()
                                           Exit For
                                       End If
                                   Next
                               End Sub
            t.Start()
            button.PerformClick()
            t.Stop()
        End Using
        Return caption
    End Function

End Module
