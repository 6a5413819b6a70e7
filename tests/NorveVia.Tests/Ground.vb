Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Threading
Imports NorveVia
Imports PictureDBLibrary

''' <summary>
''' Starts NorveVia as Main does, behind its licence check (no FLData.dll is made): the test sets
''' what Main holds once the check has passed, then runs the window's message loop on its own
''' thread. Dialogs are answered from a watcher thread; message box texts are kept in Shown.
''' </summary>
Public Class Ground
    Public Shared ReadOnly Root As String = "/tmp/norvevia-tests-" & Process.GetCurrentProcess().Id.ToString & "/"
    Public Shared ReadOnly DBFolder As String = Root & "preview/"
    Const All As BindingFlags = BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public
    Public Shared Shown As New List(Of String)
    ''' <summary>Answers for the next ItemForm dialogs: folder and include sub-folders.</summary>
    Public Shared ItemAnswers As New Queue(Of Tuple(Of String, Boolean))
    Public Shared AppThread As Thread

    Public Shared Sub SetField(ByVal Name As String, ByVal Value As Object)
        GetType(Module1).GetField(Name, All).SetValue(Nothing, Value)
    End Sub
    Public Shared Function GetField(ByVal Name As String) As Object
        Return GetType(Module1).GetField(Name, All).GetValue(Nothing)
    End Function
    Public Shared Function CallPrivate(ByVal Name As String, ByVal ParamArray Args() As Object) As Object
        Return GetType(Module1).GetMethod(Name, All).Invoke(Nothing, Args)
    End Function

    ''' <summary>Runs Action on the window's thread and waits for it.</summary>
    Public Shared Sub OnUI(ByVal Action As Action)
        Module1.frmMain.Invoke(Action)
    End Sub

    ''' <summary>What Main sets up before its licence check, for a new process.</summary>
    Private Shared Sub SetUpAsMain(ByVal CmdLine As String)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Root & "config")
        Module1.IsDebug = True
        Module1.FolderItems = New Module1.LIST_ITEM(0) {}
        SetField("TaskItems", Array.CreateInstance(GetType(Module1).GetNestedType("TASK_ITEM", All), 1))
        SetField("TaskIndex", 0)
        SetField("DeadChannels", New Integer(0) {})
        Module1.bThread = New Thread(0) {}
        StartGalriNex.Channel = 0
        SetField("BackupHasBeenPerformed", False)
        SetField("CatalogIndex", 0)
        Module1.InSilentMode = False
        Module1.NeedToClose = False
        Module1.CatalogInProgress = False
        Module1.GalriNexHwnd = IntPtr.Zero
        Module1.DefaultFolder = "C:\"
        Module1.FLUser = New AppSettings(True)
        Module1.FLUser.IsGalriNex = True
        CallPrivate("GetUserSettings")
        Module1.PictureBackgroundColor = 0
        Directory.CreateDirectory(Root & "logs")
        Module1.LogObj = New LoggingClass With {.ErrorLogFile = Root & "logs/NorveVia_Error.log", .ProgressLogFile = Root & "logs/NorveVia_Progress.log", .IsDebug = True}
        SetField("LogFolder", Root & "logs/")
        SetField("ThreadLogFile", Root & "logs/BM_Thread_Progress.log")
        SetField("CBObj", New PictureClass)
        SetField("gCurDBFolder", DBFolder)
        SetField("gCurDBName", "NorveVia")
        CallPrivate("ParseCommandLine", CmdLine)
        Module1.LogObj.InSilentMode = Module1.InSilentMode
        Module1.frmMain = New CreateBitmapsForm()
        Dim mw As New MessageWindowClass
        GetType(Module1).GetProperty("MsgWindow", All).SetValue(Nothing, mw)
        Dim ev As EventInfo = GetType(MessageWindowClass).GetEvent("MessageReceived")
        ev.AddEventHandler(mw, [Delegate].CreateDelegate(ev.EventHandlerType, GetType(Module1).GetMethod("MsgWindow_MessageReceived", All)))
    End Sub

    ''' <summary>Starts the program with this command line; returns once its window runs.</summary>
    Public Shared Sub Start(Optional ByVal CmdLine As String = "")
        If AppThread IsNot Nothing AndAlso AppThread.IsAlive Then       ' left running by a failed test
            Module1.frmMain.BeginInvoke(Sub() Application.ExitThread())
            WaitForExit(10)
        End If
        Shown.Clear()
        Dim ready As New ManualResetEvent(False)
        AppThread = New Thread(Sub()
                                   SetUpAsMain(CmdLine)
                                   AddHandler Module1.frmMain.Activated, Sub() ready.Set()
                                   Application.Run(Module1.frmMain)
                                   ready.Set()
                               End Sub)
        AppThread.SetApartmentState(ApartmentState.STA)
        AppThread.IsBackground = True
        AppThread.Start()
        Dim watcher As New Thread(AddressOf Watch) With {.IsBackground = True}
        watcher.Start(AppThread)
        ' No window manager runs under Xvfb, so no window gets activated: the test raises the
        ' window's Activated event once it is up, as a window manager would.
        WaitFor(Function() Module1.frmMain IsNot Nothing AndAlso Module1.frmMain.IsHandleCreated, "the window")
        If Not ready.WaitOne(300) Then
            Dim onActivated = GetType(Form).GetMethod("OnActivated", BindingFlags.Instance Or BindingFlags.NonPublic)
            Module1.frmMain.BeginInvoke(Sub() onActivated.Invoke(Module1.frmMain, {EventArgs.Empty}))
        End If
        Assert.True(ready.WaitOne(20000), "the window did not start")
    End Sub

    ''' <summary>Waits for the message loop to end (the program exits or its window closes).</summary>
    Public Shared Sub WaitForExit(Optional ByVal Seconds As Integer = 30)
        Assert.True(AppThread.Join(Seconds * 1000), "NorveVia did not finish")
        ' The process would end here, its window class with it.
        CType(GetType(Module1).GetProperty("MsgWindow", All).GetValue(Nothing), MessageWindowClass).CloseMessageWindow()
    End Sub

    Public Shared Sub CloseWindow()
        OnUI(Sub() Module1.frmMain.Close())
        WaitForExit()
    End Sub

    ''' <summary>Waits until Done is true (polled), failing after Seconds.</summary>
    Public Shared Sub WaitFor(ByVal Done As Func(Of Boolean), ByVal What As String, Optional ByVal Seconds As Integer = 30)
        Dim sw = Stopwatch.StartNew()
        Do Until Done()
            If sw.Elapsed.TotalSeconds > Seconds Then Assert.True(False, "timed out waiting for " & What)
            Thread.Sleep(50)
        Loop
    End Sub

    Private Shared Sub Watch(ByVal app As Object)
        Dim handled As New HashSet(Of Form)
        Do While CType(app, Thread).IsAlive
            Dim forms As Form() = {}
            Try
                forms = Application.OpenForms.Cast(Of Form).ToArray()
            Catch
            End Try
            For Each f In forms
                If handled.Contains(f) OrElse Not f.IsHandleCreated Then Continue For
                If TypeOf f Is ItemForm AndAlso ItemAnswers.Count > 0 AndAlso f.Visible Then
                    handled.Add(f)
                    Dim answer = ItemAnswers.Dequeue()
                    Dim frm = CType(f, ItemForm)
                    frm.BeginInvoke(Sub()
                                        frm.txtFolder.Text = answer.Item1
                                        frm.chkIncludeSubFolders.Checked = answer.Item2
                                        frm.ButtonX2.PerformClick()
                                    End Sub)
                ElseIf f.GetType().Name = "MessageBoxForm" Then
                    handled.Add(f)
                    Dim fld = f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
                    SyncLock Shown
                        Shown.Add(CStr(fld.GetValue(f)))
                    End SyncLock
                    f.BeginInvoke(Sub() f.Close())
                End If
            Next
            Thread.Sleep(50)
        Loop
    End Sub

    ''' <summary>Writes an ASCII DXF holding these TEXT entities and, when given, one INSERT with one attribute.</summary>
    Public Shared Sub WriteDxf(ByVal FileName As String, ByVal Texts() As String, Optional ByVal AttrValue As String = "")
        Dim sb As New System.Text.StringBuilder("0" & vbLf & "SECTION" & vbLf & "2" & vbLf & "ENTITIES" & vbLf)
        For Each t In Texts
            sb.Append("0" & vbLf & "TEXT" & vbLf & "8" & vbLf & "0" & vbLf & "10" & vbLf & "1.0" & vbLf & "20" & vbLf & "1.0" & vbLf & "1" & vbLf & t & vbLf)
        Next
        If AttrValue <> "" Then
            sb.Append("0" & vbLf & "INSERT" & vbLf & "2" & vbLf & "TITLE" & vbLf & "66" & vbLf & "1" & vbLf)
            sb.Append("0" & vbLf & "ATTRIB" & vbLf & "2" & vbLf & "DWGNO" & vbLf & "1" & vbLf & AttrValue & vbLf & "0" & vbLf & "SEQEND" & vbLf)
        End If
        sb.Append("0" & vbLf & "ENDSEC" & vbLf & "0" & vbLf & "EOF" & vbLf)
        Directory.CreateDirectory(Path.GetDirectoryName(FileName))
        File.WriteAllText(FileName, sb.ToString)
    End Sub

    ''' <summary>A new empty folder under the test root (lower case, as the program keeps folders).</summary>
    Public Shared Function NewFolder(ByVal Name As String) As String
        Dim f = Root & Name.ToLower()
        If Directory.Exists(f) Then Directory.Delete(f, True)
        Directory.CreateDirectory(f)
        Return f
    End Function

    ''' <summary>Removes the catalogue, so a test starts with none.</summary>
    Public Shared Sub NoCatalog()
        If Directory.Exists(DBFolder) Then Directory.Delete(DBFolder, True)
    End Sub

    ''' <summary>The catalogue's folder records: folder -> settings.</summary>
    Public Shared Function FolderRecords() As Dictionary(Of String, PictureClass.FolderInfo)
        Dim result As New Dictionary(Of String, PictureClass.FolderInfo)
        Dim db As New PictureClass
        Assert.True(db.OpenPictureDatabase(DBFolder, "NorveVia", PictureClass.Access.None))
        Dim f = db.GetFirstFolderRecord()
        Do Until f.Folder Is Nothing
            If f.Folder <> "" Then result(f.Folder) = f
            f = db.GetNextFolderRecord()
        Loop
        db.CloseDatabase()
        Return result
    End Function

    ''' <summary>The stored thumbnail of a drawing (Nothing when it has none) and its search text.</summary>
    Public Shared Function Thumbnail(ByVal FileName As String, ByRef SearchText As String) As Bitmap
        Dim db As New PictureClass
        Assert.True(db.OpenPictureDatabase(DBFolder, "NorveVia", PictureClass.Access.None))
        Dim d = File.GetLastWriteTime(FileName).ToShortDateString
        Dim bmp = db.GetBitmapForThisFile(Path.GetDirectoryName(FileName).ToLower(), Path.GetFileName(FileName).ToLower(), d)
        SearchText = db.GetSearchTextForThisFile(Path.GetDirectoryName(FileName).ToLower(), Path.GetFileName(FileName).ToLower(), d)
        db.CloseDatabase()
        Return bmp
    End Function

    Public Shared Function ErrorLog() As String
        Dim f = Root & "logs/NorveVia_Error.log"
        Return If(File.Exists(f), File.ReadAllText(f), "")
    End Function
End Class
