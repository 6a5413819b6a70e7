Imports System.Net
Imports System.Reflection
Imports System.Text
Imports System.Threading

''' <summary>
''' What the command tests share: the running program (Running), a command clicked as its menus
''' pass it to ToolClicked, the dialogs it opens answered from a timer on the UI thread, and the
''' engine stand-in read back (status 0 holds the last command it received).
''' </summary>
Friend Module CommandHelp

    ''' <summary>
    ''' One step of Answering. Ready is polled on each timer tick, and Act runs once when it turns
    ''' true. AnswersBoxes marks steps that answer message boxes themselves, so Answering keeps
    ''' Running from closing those boxes first.
    ''' </summary>
    Friend Class DialogStep
        Public Ready As Func(Of Boolean)
        Public Act As Action
        Public AnswersBoxes As Boolean
    End Class

    ''' <summary>The program started behind its checks (Running) with a small drawing of that name open.</summary>
    Function Program(Optional dwg As String = "plan.dxf", Optional settings As String() = Nothing) As String
        ' The settings lines are given to Start, before any drawing opens, so options such as
        ' RedlineEditOn=1 are already in force when the drawing loads.
        Running.Start("", settings)
        Dim file As String = Running.WriteDxf(dwg)
        Assert.True(Running.OpenDrawing(file))
        Return file
    End Function

    ''' <summary>
    ''' Folders go under Running.Folder. CreateDirectory does nothing if the folder already exists,
    ''' so a name can be reused.
    ''' </summary>
    Function SubFolder(name As String) As String
        Dim dir As String = Path.Combine(Running.Folder, name)
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    Function Item(name As String) As ButtonItem
        ' TryCast gives Nothing for anything that is not a ButtonItem. Combo items therefore fail
        ' here, and the tests fetch those with GetItem directly.
        Dim found = TryCast(frmMain.DotNetBarManager1.GetItem(name), ButtonItem)
        Assert.True(found IsNot Nothing, "no menu item " & name)
        Return found
    End Function

    ''' <summary>The command as the menus and toolbars run it.</summary>
    Sub Click(name As String)
        ' The item is passed to Tools.ToolClicked, the dispatcher the menus use. DoEvents then
        ' lets messages posted by the command run before the test checks.
        Tools.ToolClicked(Item(name))
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The W entry points take Unicode strings. These three are declared here because the tests
    ''' call them beside the program's own declarations.
    ''' </summary>
    Private Declare Unicode Function FindFirstTagTypeAndName Lib "flengine.dll" Alias "FindFirstTagTypeAndNameW" (ByVal Channel As Integer, ByVal Tag As StringBuilder, ByVal EntityType As StringBuilder, ByVal EntityName As StringBuilder) As Integer
    Declare Unicode Function SelectRedlineEntitiesByTag Lib "flengine.dll" Alias "SelectRedlineEntitiesByTagW" (ByVal Channel As Integer, ByVal Tags As String, ByVal SelectFlag As Integer) As Integer
    Private Declare Unicode Function CreateRedLayer Lib "flengine.dll" Alias "CreateRedLayerW" (ByVal Channel As Integer, ByVal LayerName As String, ByVal VisibleFlag As Integer, ByVal Color As Integer) As Integer

    ''' <summary>A redline layer added to the open drawing, as the layer tools add one.</summary>
    Sub AddRedLayer(name As String)
        ' The layer is created visible (flag 1) with colour 3 on the main window's channel.
        CreateRedLayer(gChannel, name, 1, 3)
    End Sub

    ''' <summary>A property of the next entity drawn ("") or of the selected ones ("-1").</summary>
    Function RedProperty(handle As String, index As Integer) As String
        Dim sb As New StringBuilder(256)
        GetRedEntityProperties(gChannel, handle, index, sb)
        Return sb.ToString
    End Function

    ''' <summary>How many redline entities the engine holds for the window.</summary>
    Function RedlineCount() As Integer
        ' The return of FindFirstTagTypeAndName is taken as the entity count. The three buffers
        ' are only scratch space.
        Return FindFirstTagTypeAndName(gChannel, New StringBuilder(256), New StringBuilder(256), New StringBuilder(256))
    End Function

    ''' <summary>A control of a dialog by its name (the dialogs keep them private).</summary>
    Function Ctl(Of T As Control)(f As Form, name As String) As T
        ' Find searches all nested children, so controls on tab pages are reached. First throws
        ' when the name is missing, which fails the test.
        Return CType(f.Controls.Find(name, True).First(), T)
    End Function

    Function LastCommand() As Integer
        Return GetFLStatus(gChannel, 0)
    End Function

    ''' <summary>
    ''' The flag comes back ByRef, and the string value is returned. Tests read both, for example
    ''' the 3D mode number.
    ''' </summary>
    Function Config(index As Integer, Optional ByRef flag As Integer = 0) As String
        Dim sb As New StringBuilder(1024)
        GetFLConfig(gChannel, index, flag, sb)
        Return sb.ToString
    End Function

    Function Shown(Of T As Form)() As T
        ' Only visible forms count, so a form that is closed but not yet disposed does not match.
        ' The last one is the most recently opened T.
        Return Application.OpenForms.OfType(Of T)().LastOrDefault(Function(f) f.Visible)
    End Function

    Function Upon(ready As Func(Of Boolean), act As Action) As DialogStep
        Return New DialogStep With {.Ready = ready, .Act = act}
    End Function

    ''' <summary>Once a T is open, act on it.</summary>
    Function Modal(Of T As Form)(act As Action(Of T)) As DialogStep
        ' The form is looked up again when the step acts, so Act works on the same dialog that
        ' Ready found.
        Return Upon(Function() Shown(Of T)() IsNot Nothing, Sub() act(Shown(Of T)()))
    End Function

    ''' <summary>The program's own message box: its text kept in seen, answered with the button named.</summary>
    Function Box(seen As List(Of String), Optional answer As String = "OK") As DialogStep
        ' The message text is kept before the button is pressed. Yes and No are pressed by name,
        ' and any other answer presses OK.
        Return Boxes(Modal(Of MessageBoxForm)(
            Sub(m)
                seen.Add(m.lblMessage.Text)
                Select Case answer
                    Case "Yes" : m.btnYes.PerformClick()
                    Case "No" : m.btnNo.PerformClick()
                    Case Else : m.btnOK.PerformClick()
                End Select
            End Sub))
    End Function

    Private Function Boxes(s As DialogStep) As DialogStep
        s.AnswersBoxes = True
        Return s
    End Function

    ''' <summary>A box or input box of the framework's own (MsgBox, InputBox): its text kept in seen, typed into its field, then OK.</summary>
    Function SystemBox(seen As List(Of String), Optional typed As String = Nothing) As DialogStep
        ' The framework's own MsgBox and InputBox forms are told apart by their namespace. The
        ' program's MessageBoxForm does not match this test.
        Dim find = Function() Application.OpenForms.Cast(Of Form)().LastOrDefault(
            Function(f) f.Visible AndAlso f.GetType().Namespace = "System.Windows.Forms")
        Return Boxes(Upon(Function() find() IsNot Nothing,
            Sub()
                Dim f As Form = find()
                ' The text is taken from the private msgbox_text field if the form has one, then
                ' from the first label, and finally from the caption.
                Dim text = f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
                Dim label = f.Controls.OfType(Of Label)().FirstOrDefault()
                seen.Add(If(text IsNot Nothing, CStr(text.GetValue(f)), If(label IsNot Nothing, label.Text, f.Text)))
                Dim field = f.Controls.OfType(Of TextBox)().FirstOrDefault()
                If field IsNot Nothing AndAlso typed IsNot Nothing Then field.Text = typed
                ' Setting DialogResult on a modal form ends its ShowDialog. Any typed text is
                ' already in the field when that happens.
                f.DialogResult = DialogResult.OK
            End Sub))
    End Function

    ''' <summary>
    ''' Runs start, which opens modal dialogs, while a timer takes the steps in turn on the UI thread
    ''' (a step's act may open the next dialog). Whatever is still open once the steps are done or
    ''' 20 s have passed is closed, so no test can hang. Answers whether every step ran.
    ''' </summary>
    Function Answering(start As Action, ParamArray steps As DialogStep()) As Boolean
        Dim i As Integer = 0
        Dim failure As Exception = Nothing
        Dim watch = Stopwatch.StartNew()
        ' A WinForms timer ticks on the UI thread even inside a modal dialog's message loop. That
        ' is how the steps reach dialogs that start is blocked on.
        Dim t As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler t.Tick,
            Sub()
                ' Once every step has run, or 20 s have passed, each tick closes the open modal
                ' dialogs. It keeps doing so every 100 ms until start returns.
                If i < steps.Length AndAlso watch.ElapsedMilliseconds < 20000 Then
                    Dim s = steps(i)
                    Dim ready As Boolean
                    Try
                        ' Ready may throw while its dialog is not open yet; for example, Shown(Of
                        ' MultiRedlineForm)() is Nothing before .ListView1 is read. Any throw
                        ' counts as not ready.
                        ready = s.Ready()
                    Catch ex As Exception
                        ready = False
                    End Try
                    If ready Then
                        ' i moves on before Act runs. If Act opens a nested modal dialog, the
                        ' ticks inside it go to the next step instead of running this one again.
                        i += 1
                        Try
                            s.Act()
                        Catch ex As Exception
                            failure = ex
                            ' After a failure, i jumps to the end, so the remaining ticks only
                            ' close dialogs and start can return.
                            i = steps.Length
                        End Try
                    End If
                Else
                    CloseDialogs()
                End If
            End Sub
        t.Start()
        ' Message boxes are left to the steps that answer them; otherwise Running's guard closes them.
        Running.CloseMessages = Not steps.Any(Function(x) x.AnswersBoxes)
        Try
            start()
        Finally
            ' The guard is put back on, and the timer stopped, even when start throws. This keeps
            ' later tests safe from a stray closer or a default left off.
            Running.CloseMessages = True
            t.Stop()
            t.Dispose()
        End Try
        If failure IsNot Nothing Then Throw New Exception("dialog step " & i & " failed", failure)
        ' i + 1 names the first step whose Ready never came true. With three steps and i = 1, the
        ' message says step 2 of 3.
        Assert.True(i = steps.Length, "dialog step " & (i + 1) & " of " & steps.Length & " never came")
        Return True
    End Function

    Private Sub CloseDialogs()
        ' ToArray takes a snapshot, because setting DialogResult closes forms and changes
        ' OpenForms while the loop runs. Only visible modal forms are cancelled.
        For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible AndAlso x.Modal).ToArray()
            f.DialogResult = DialogResult.Cancel
        Next
    End Sub

    Function Outbox() As String()
        Dim dir As String = Path.Combine(Running.Folder, "Outbox")
        ' Before anything is mailed the Outbox folder may not exist, and an empty array is
        ' returned. The mail tests compare the files before and after.
        Return If(Directory.Exists(dir), Directory.GetFiles(dir, "*.eml"), New String() {})
    End Function

    ''' <summary>Control and Alt held down, as the X keyboard state Control.ModifierKeys reads.</summary>
    Sub HoldCtrlAlt(down As Boolean)
        ' The framework's X driver is read through its private static field. Control.ModifierKeys
        ' takes its answer from this driver's keyboard state.
        Dim driver = GetType(Form).Assembly.GetType("System.Windows.Forms.XplatUI").GetField("driver", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
        ' Keyboard may be a static or an instance field depending on the driver. It is looked up
        ' with both flags and read with the driver or with Nothing to match.
        Dim kf = driver.GetType().GetField("Keyboard", BindingFlags.Static Or BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
        Dim keyboard = kf.GetValue(If(kf.IsStatic, Nothing, driver))
        Dim table = CType(keyboard.GetType().GetField("key_state_table", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(keyboard), Byte())
        ' &H11 and &H12 are the Control and Alt virtual-key codes. The high bit &H80 marks a key
        ' as down, and 0 clears it.
        table(&H11) = If(down, CByte(&H80), CByte(0))
        table(&H12) = If(down, CByte(&H80), CByte(0))
    End Sub

End Module

''' <summary>The main window's commands (ToolClicked) and the dialogs they open, over the stand-ins.</summary>
Public Class CommandTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        ' xUnit makes a new instance for each test and disposes it afterwards. The running program
        ' is therefore stopped after every test.
        Running.Finish()
    End Sub

    <Fact>
    Public Sub ZoomPreviousFollowsTheChangesOfView()
        Program()
        ' A freshly opened drawing has no earlier view, so Zoom Previous starts disabled.
        Assert.False(Item("ID_ZoomPrevious").Enabled)
        Click("ID_ZoomIn")
        ' The enabled state is polled for up to 5000 ms rather than read once.
        Assert.True(Running.WaitFor(Function() Item("ID_ZoomPrevious").Enabled, 5000))
        Click("ID_ZoomPrevious")
        Assert.True(Running.WaitFor(Function() Not Item("ID_ZoomPrevious").Enabled, 5000))
    End Sub

    <Fact>
    Public Sub ViewCommandsReachTheEngineAndTheirCheckedStatesFollowIt()
        Program()
        Dim x1, y1, x2, y2 As Double
        ' The window's extents are read before and after each command. Only the width is compared,
        ' to three decimals.
        GetWindowCoords(gChannel, x1, y1, x2, y2)
        Dim width As Double = x2 - x1
        Click("ID_ZoomIn")
        GetWindowCoords(gChannel, x1, y1, x2, y2)
        ' Zoom In halves the visible width; for example, 100 wide becomes 50.
        Assert.Equal(width / 2, x2 - x1, 3)
        Click("ID_ZoomPrevious")
        GetWindowCoords(gChannel, x1, y1, x2, y2)
        Assert.Equal(width, x2 - x1, 3)
        Click("ID_Rotate90")
        ' Rotate is checked only through the last command the engine received.
        Assert.Equal(CInt(eFL_Cmd.ROTATE_90), LastCommand)

        Click("ID_GrayScale")
        ' The click changes engine status 78. The menu's Checked state follows only after
        ' UpdateToolStatus reads that status back.
        Assert.Equal(1, GetFLStatus(gChannel, 78))
        UpdateToolStatus()
        Assert.True(Item("ID_GrayScale").Checked)
        Click("ID_GrayScale")
        Assert.Equal(0, GetFLStatus(gChannel, 78))
        UpdateToolStatus()
        Assert.False(Item("ID_GrayScale").Checked)

        ' The 3D display modes are one option group: the mode clicked is checked, the others cleared, the engine told.
        Dim mode As Integer
        ' The 3D modes are clicked through Running.ClickItem, not ToolClicked. The engine's
        ' projection flag is read back through Config's ByRef flag.
        Running.ClickItem("ID_3D_Shade")
        Running.ClickItem("ID_3D_Hide")
        Config(eFL_Config.ID_FL_3D_PROJECTION, mode)
        ' Hide, clicked last, leaves projection flag 2, and only Hide stays checked.
        Assert.Equal(2, mode)
        Assert.True(Item("ID_3D_Hide").Checked)
        Assert.False(Item("ID_3D_Shade").Checked)

        ' Go To Page: the page typed in GoToForm goes to the engine.
        Assert.True(Answering(Sub() Click("ID_GoToPage"),
            Modal(Of GoToForm)(Sub(g)
                                   g.txtPage.Text = "1"
                                   g.btnOK.PerformClick()
                               End Sub)))
        Assert.Equal(CInt(eFL_Cmd.CH_PAGE), LastCommand)

        ' The background steps to the next colour of the list, in the engine as well.
        CreateBackgroundColorList()
        ' Starting from entry 0 makes the next colour known: entry 1.
        gVars.BGColor = gVars.BackgroundColorList(0).Color
        Click("ID_BackgroundColor")
        Dim c As Color = gVars.BackgroundColorList(1).Color
        Assert.Equal(c, gVars.BGColor)
        ' Config 64 holds the engine's background as "R,G,B", built here from the same colour.
        Assert.Equal(c.R & "," & c.G & "," & c.B, Config(64))
    End Sub

    <Fact>
    Public Sub RedlineViewEditAndADrawingToolReachTheEngine()
        Program("red.dxf")
        ' Redlines are shown from the start: the command turns them off (edit with them), then on.
        Assert.True(gVars.RedlineViewIsOn, "redlines shown")
        Click("ID_R_On")
        ' Or on two Booleans checks that view and edit are both off.
        Assert.False(gVars.RedlineViewIsOn Or gVars.RedlineEditIsOn)
        Assert.Equal(0, GetFLStatus(gChannel, 1))
        Click("ID_R_On")
        Assert.True(gVars.RedlineViewIsOn)
        Assert.Equal(1, GetFLStatus(gChannel, 1))
        Click("ID_R_EditMode")
        Assert.True(gVars.RedlineEditIsOn, "edit mode")
        Dim before As Integer = RedlineCount()
        Click("ID_R_Box")
        ' Drawing a box in edit mode adds exactly one redline entity.
        Assert.Equal(before + 1, RedlineCount())
        Click("ID_R_Ortho")
        Assert.Equal(1, GetFLStatus(gChannel, 79))
        Click("ID_R_DeleteFile")
        ' Deleting the redline file clears every redline entity of the window.
        Assert.Equal(0, RedlineCount())
    End Sub

    <Fact>
    Public Sub RedlineEntityToolbarSetsLayerAndColourOfTheNextEntityThenOfTheSelectedOnes()
        ' RedlineEditOn=1 starts edit mode with the program, so the entity toolbar applies to the
        ' next entity drawn.
        Program("bar.dxf", {"RedlineEditOn=1"})
        AddRedLayer("Review")
        ' The toolbar is filled and then refreshed, so its layer list includes Review, which was
        ' just created in the engine.
        FillEntityToobarInfo()
        RefreshRedlineEntityToolBar()
        Dim layer As ComboBoxItem = CType(frmMain.DotNetBarManager1.GetItem("ID_RE_Layer"), ComboBoxItem)
        Dim colour As ComboBoxItem = CType(frmMain.DotNetBarManager1.GetItem("ID_RE_Color"), ComboBoxItem)
        Dim pick = Sub(combo As ComboBoxItem, found As Func(Of DevComponents.Editors.ComboItem, Boolean))
                       ' FindIndex gives -1 when nothing matches. Setting that index clears the
                       ' selection, and the property check below would then fail.
                       combo.SelectedIndex = combo.Items.Cast(Of DevComponents.Editors.ComboItem)().ToList().FindIndex(Function(i) found(i))
                   End Sub
        pick(layer, Function(i) i.Text = "Review")
        pick(colour, Function(i) CInt(i.Tag) = 1)
        ' Handle "" reads the settings for the next entity to be drawn: property 9 holds the layer
        ' and property 2 the colour.
        Assert.Equal("Review", RedProperty("", 9))
        Assert.Equal("1", RedProperty("", 2).Trim())
        ' The line widths' swatches are drawn: the second, 2 pixels thick, fills rows 5 and 6.
        Dim widths As ComboBoxItem = CType(frmMain.DotNetBarManager1.GetItem("ID_RE_LineWidth"), ComboBoxItem)
        Dim swatch = CType(CType(widths.Items(1), DevComponents.Editors.ComboItem).Image, Bitmap)
        ' At (8, 1), above the 2-pixel line, the swatch is white. At (8, 5), inside rows 5 and 6,
        ' it is black.
        Assert.Equal({Color.White.ToArgb(), Color.Black.ToArgb()}, {swatch.GetPixel(8, 1).ToArgb(), swatch.GetPixel(8, 5).ToArgb()})
        ' The swatch drawing routine must leave no entry in the error log.
        Assert.DoesNotContain("GetLineThicknessBitmap", Running.ErrorLog())

        ' In selection mode with an entity selected, the choice goes to that entity.
        Click("ID_R_Box")
        ' Tag "" with flag 1 selects the box just drawn. RL_EDIT_PIC then puts the engine in the
        ' selection edit mode.
        SelectRedlineEntitiesByTag(gChannel, "", 1)
        SendFLCommand(gChannel, eFL_Cmd.RL_EDIT_PIC, 0)
        ' Handle "-1" reads the selected entities. They took Review from the toolbar when the box
        ' was drawn.
        Assert.Equal("Review", RedProperty("-1", 9))
        pick(layer, Function(i) i.Text = "Default")
        ' With a selection present, the new layer goes to the selected box only.
        Assert.Equal("Default", RedProperty("-1", 9))
        ' The next-entity setting keeps Review, so the change did not spread.
        Assert.Equal("Review", RedProperty("", 9))
    End Sub

    <Fact>
    Public Sub CustomColourPickedThatIsListedSelectsItsEntry()
        Program("custom.dxf", {"RedlineEditOn=1"})
        FillEntityToobarInfo()
        Dim colour As ComboBoxItem = CType(frmMain.DotNetBarManager1.GetItem("ID_RE_Color"), ComboBoxItem)
        ' Each colour entry's Tag holds its colour number. -2 marks the custom-colour entry.
        Dim tags = colour.Items.Cast(Of DevComponents.Editors.ComboItem)().Select(Function(i) CInt(i.Tag)).ToList()
        colour.SelectedIndex = tags.IndexOf(1)
        ' The palette comes up on the current colour 1, and that colour is picked.
        colour.SelectedIndex = tags.IndexOf(-2)
        ' Picking the custom entry selects the listed entry for the colour chosen (Tag 1) instead
        ' of staying on the custom entry.
        Assert.Equal(1, CInt(CType(colour.SelectedItem, DevComponents.Editors.ComboItem).Tag))
        ' The item count is unchanged, so no duplicate row was added for a colour that is already
        ' listed.
        Assert.Equal(tags.Count, colour.Items.Count)
        ' Colour 1 is what the next entity will be drawn with.
        Assert.Equal("1", RedProperty("", 2).Trim())
    End Sub

    <Fact>
    Public Sub AdditionalRedlineFilesAreCreatedShownMadeCurrentRemovedAndSaved()
        Dim dwg As String = Program("multi.dxf")
        Dim master As String = Path.ChangeExtension(dwg, ".red"), notes As String = Nothing
        ' Only the given row is selected before the button is pressed, so each button acts on
        ' exactly one file.
        Dim pick = Sub(f As MultiRedlineForm, index As Integer, button As ButtonX)
                       f.ListView1.SelectedItems.Clear()
                       f.ListView1.Items(index).Selected = True
                       button.PerformClick()
                   End Sub
        Dim visible, current As New List(Of Integer)
        Answering(Sub() Click("ID_AdditionalRedlineFiles"),
            Modal(Of MultiRedlineForm)(
                Sub(f)
                    Assert.Equal(1, f.ListView1.Items.Count)
                    ' New opens its own dialog: clicked once this step has returned.
                    f.BeginInvoke(New Action(Sub() f.btnNew.PerformClick()))
                End Sub),
            Modal(Of MultiRedAddForm)(
                Sub(a)
                    ' The add dialog starts in the drawing's own folder.
                    Assert.Equal(Path.GetDirectoryName(dwg), a.txtPath.Text)
                    a.txtFileName.Text = "notes"
                    a.btnOK.PerformClick()
                End Sub),
            Upon(Function() Shown(Of MultiRedlineForm)().ListView1.Items.Count = 2,
                Sub()
                    Dim f = Shown(Of MultiRedlineForm)()
                    ' The new file becomes current, so its full path is read from txtCurrentFile.
                    notes = f.txtCurrentFile.Text
                    pick(f, 1, f.btnInvisible)
                    ' Status 1 of a redline file is its visibility: 0 after Invisible, 1 after
                    ' Visible.
                    visible.Add(GetRedlineFileStatus(gChannel, notes, 1, ""))
                    pick(f, 1, f.btnVisible)
                    visible.Add(GetRedlineFileStatus(gChannel, notes, 1, ""))
                    pick(f, 0, f.btnMakeCurrent)
                    ' Status 2 is the current flag. After Make Current on row 0, the master is 1
                    ' and notes is 0.
                    current.Add(GetRedlineFileStatus(gChannel, master, 2, ""))
                    current.Add(GetRedlineFileStatus(gChannel, notes, 2, ""))
                    pick(f, 1, f.btnRemove)
                    Assert.Equal(1, f.ListView1.Items.Count)
                    f.btnSave.PerformClick()
                End Sub))
        ' Separators are unified to "/" before comparing, because the program may build the path
        ' with "\".
        Assert.Equal(Path.Combine(Path.GetDirectoryName(dwg), "notes.red"), notes.Replace("\", "/"))
        Assert.True(File.Exists(notes.Replace("\", "/")), "the new redline file is created")
        Assert.Equal({0, 1}, visible.ToArray())
        Assert.Equal({1, 0}, current.ToArray())
        ' Saving writes only the master into the .rrf, in the form path|1|1, since notes was
        ' removed.
        Assert.Equal({master & "|1|1"}, File.ReadAllLines(Path.ChangeExtension(dwg, ".rrf")))
    End Sub

    <Fact>
    Public Sub SelectedRedlineFileRowIsFilledToItsOwnHeight()
        Dim dwg As String = Program("rows.dxf")
        ' The second file is added to the engine directly, so the dialog opens with two rows and
        ' row 1 is selected.
        AddRedlineReference(gChannel, Path.Combine(Path.GetDirectoryName(dwg), "notes.red"), 1)
        Dim inRow, belowRow As Color
        Answering(Sub() Click("ID_AdditionalRedlineFiles"),
            Modal(Of MultiRedlineForm)(
                Sub(f)
                    f.ListView1.Items(1).Selected = True
                    Dim row As Rectangle = f.ListView1.GetItemRect(1)
                    ' The rows as the list's item area paints them.
                    Dim items = CType(GetType(ListView).GetField("item_control", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f.ListView1), Control)
                    Using b As New Bitmap(f.ListView1.Width, f.ListView1.Height)
                        items.DrawToBitmap(b, New Rectangle(Point.Empty, b.Size))
                        ' Five pixels in from the row's right edge and one below its top must be
                        ' SteelBlue.
                        inRow = b.GetPixel(row.Right - 5, row.Top + 1)
                        ' Two pixels below the row's bottom must not be SteelBlue: the fill stops
                        ' at the row's own height.
                        belowRow = b.GetPixel(row.Right - 5, row.Bottom + 2)
                    End Using
                    f.Close()
                End Sub))
        Assert.Equal(Color.SteelBlue.ToArgb(), inRow.ToArgb())
        Assert.NotEqual(Color.SteelBlue.ToArgb(), belowRow.ToArgb())
    End Sub

    <Fact>
    Public Sub AddingAnExistingRedlineFileRefreshesTheRedlineToolbarOnClose()
        Dim dwg As String = Program("addref.dxf", {"RedlineEditOn=1"})
        FillEntityToobarInfo()
        Dim notes As String = Path.Combine(Path.GetDirectoryName(dwg), "notes.red")
        ' An empty file is enough for the engine to accept it as a redline reference.
        File.WriteAllText(notes, "")
        ' A layer the engine holds (as an added file's would be) that the toolbar has not listed yet.
        AddRedLayer("Review")
        ' The file chooser is found by its caption, because it is a framework form, not one of the
        ' program's own.
        Dim chooser = Function() Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible AndAlso f.Text = "Add Redline Reference File")
        Dim hidden As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
        Answering(Sub() Click("ID_AdditionalRedlineFiles"),
            Modal(Of MultiRedlineForm)(Sub(f) f.BeginInvoke(New Action(Sub() f.btnAdd.PerformClick()))),
            Upon(Function() chooser() IsNot Nothing,
                Sub()
                    ' The visible form holds its OpenFileDialog in the private owner field. The
                    ' name is typed and Open pressed through the dialog's private controls.
                    Dim dlg = CType(chooser().GetType().GetField("owner", hidden).GetValue(chooser()), OpenFileDialog)
                    CType(GetType(Windows.Forms.FileDialog).GetField("fileNameComboBox", hidden).GetValue(dlg), ComboBox).Text = notes
                    CType(GetType(Windows.Forms.FileDialog).GetField("openSaveButton", hidden).GetValue(dlg), Button).PerformClick()
                End Sub),
            Upon(Function() Shown(Of MultiRedlineForm)().ListView1.Items.Count = 2, Sub() Shown(Of MultiRedlineForm)().btnClose.PerformClick()))
        Dim layer As ComboBoxItem = CType(frmMain.DotNetBarManager1.GetItem("ID_RE_Layer"), ComboBoxItem)
        ' Review shows in the layer combo only if closing the dialog refreshed the redline
        ' toolbar.
        Assert.Contains("Review", layer.Items.Cast(Of DevComponents.Editors.ComboItem)().Select(Function(i) i.Text))
    End Sub

    <Fact>
    Public Sub LinkCommandsTurnLinkingOnDrawALinkAndDeleteTheLinkFile()
        Program("link.dxf")
        ' Links are shown from the start: the command turns them off, then on.
        Assert.True(gVars.LinkViewIsOn)
        Click("ID_L_On")
        Assert.False(gVars.LinkViewIsOn Or gVars.LinkEditIsOn)
        ' Status 2 follows whether links are shown: 0 after the first toggle and 1 after the
        ' second.
        Assert.Equal(0, GetFLStatus(gChannel, 2))
        Click("ID_L_On")
        Assert.True(gVars.LinkViewIsOn)
        Assert.Equal(1, GetFLStatus(gChannel, 2))
        Click("ID_L_EditMode")
        Assert.True(gVars.LinkEditIsOn)
        Click("ID_L_Box")
        ' Status 44 becomes 1 once a link box is drawn, and goes back to 0 after the link file is
        ' deleted.
        Assert.Equal(1, GetFLStatus(gChannel, 44))
        Click("ID_L_ShowHidden")
        Assert.Equal(CInt(eFL_Cmd.LL_SHOW_HIDDEN_ON), LastCommand)
        Click("ID_L_DeleteFile")
        Assert.Equal(0, GetFLStatus(gChannel, 44))
    End Sub

    <Fact>
    Public Sub InfoAndMeasureCommandsReachTheEngine()
        Program("info.dxf")
        ' Each menu name is paired with the command it must send. Each click is checked alone,
        ' through the last command received.
        For Each c In {("mFileInfo", eFL_Cmd.DISPLAY_INFO), ("ID_CalcDist", eFL_Cmd.CALC_DIST), ("ID_CalcPolyArea", eFL_Cmd.CALC_AREA),
                       ("ID_CalibrateMeasure", eFL_Cmd.FI_CALIBRATE), ("ID_AssocFiles", eFL_Cmd.VIEW_DOC_FILE),
                       ("ID_BlockAttr", eFL_Cmd.BLK_ATTR_FI), ("ID_GetExtData", eFL_Cmd.GET_EXT_DATA),
                       ("mObjectData", eFL_Cmd.DLG_LAYER_INFO), ("ID_IdentifyEntity", eFL_Cmd.FI_ENTITIES)}
            Click(c.Item1)
            Assert.Equal(CInt(c.Item2), LastCommand)
        Next
    End Sub

    <Fact>
    Public Sub ADrawingInAFolderWithCapitalsReloads()
        Running.Start()
        SubFolder("Site Plans")
        ' The relative name puts the drawing inside "Site Plans", so the folder name carries
        ' capitals and a space.
        Dim dwg As String = Running.WriteDxf("Site Plans/Plan.dxf")
        Assert.True(Running.OpenDrawing(dwg))
        ' A 3D view mode reloads the current file, which the viewer keeps lower-cased.
        Item("ID_3D_Hide").Checked = True
        Click("ID_3D_Hide")
        Dim name As New StringBuilder(1024)
        GetDwgName(gChannel, name)
        ' The engine's file name equals the lower-cased path. Reloading from that name still finds
        ' the file.
        Assert.Equal(LCase(dwg), name.ToString)
        ' A failed reload would have left a message.
        Assert.Empty(Running.Messages)
    End Sub

    <Fact>
    Public Sub PrintAndExportWorkOncePerRunAsTheDemoHasIt()
        Dim dwg As String = Program("out.dxf")
        ' Each export setting is "name,ToRaster or ToVector,extension". The form lists these
        ' names.
        FLUser.WriteString("export1", "Windows Bitmap,ToRaster,.bmp")
        FLUser.WriteString("export2", "AutoCAD DXF,ToVector,.dxf")
        ' The demo flags are shared by every test in the process, so they are cleared first.
        DemoHasPrinted = False
        DemoHasExported = False
        Dim seen As New List(Of String)

        ' The engine's print event marks the one print of the run; a second print is refused.
        Click("ID_Print")
        ' The flag is set by the engine's print event, which may arrive after Click returns, so it
        ' is polled.
        Assert.True(Running.WaitFor(Function() DemoHasPrinted))
        ' The second print raises a framework MsgBox. SystemBox records its text and closes it.
        Assert.True(Answering(Sub() Click("ID_Print"), SystemBox(seen)))
        Assert.Equal("This demo will only print once per session!", seen.Last)

        ' Export: the formats come from the settings, the file is written where the form says.
        Dim target As String = Path.Combine(SubFolder("exported"), "out.bmp")
        Dim formats As New List(Of String)
        Assert.True(Answering(Sub() Click("ID_Export"),
            Modal(Of ExportForm)(Sub(x)
                                     formats.AddRange(x.lstFormat.Items.Cast(Of Object).Select(Function(o) o.ToString))
                                     x.lstFormat.SelectedIndex = 0
                                     x.txtTo.Text = target
                                     ' The height typed here is the height in pixels of the
                                     ' exported bitmap.
                                     x.txtHeight.Text = "300"
                                     x.btnOK.PerformClick()
                                 End Sub)))
        Assert.Equal({"Windows Bitmap", "AutoCAD DXF"}, formats)
        Assert.True(File.Exists(target))
        Using bmp As New Bitmap(target)
            Assert.Equal(300, bmp.Height)
        End Using
        Assert.True(DemoHasExported)
        Assert.True(Answering(Sub() Click("ID_Export"), SystemBox(seen)))
        Assert.Equal("This demo will only export once per session!", seen.Last)
    End Sub

    <Fact>
    Public Sub ClipboardAndFindCommandsReachTheEngineAndFindDrawingOpensTheNumberedDrawing()
        ' The search root lies under Ground.Home, not the program folder, and is given to the
        ' program as AcornDrawingFolder1.
        Dim root As String = Path.Combine(Ground.Home(), "find")
        Directory.CreateDirectory(root)
        Dim dwg As String = Program("clip.dxf", {"AcornDrawingFolder1=" & root})
        For Each c In {("mCopyBitmap", eFL_Cmd.CLIP_BITMAP), ("mCopyVector", eFL_Cmd.CLIP_VECTOR),
                       ("mCopyBWVector", eFL_Cmd.CLIP_BW_VECTOR), ("mCopyData", eFL_Cmd.CLIP_DATA),
                       ("mFind", eFL_Cmd.FI_INTRP_PICK_MODE)}
            Click(c.Item1)
            Assert.Equal(CInt(c.Item2), LastCommand)
        Next

        ' Find Drawing: the number asked for names a drawing under the special folders.
        Directory.CreateDirectory(Path.Combine(root, "12"))
        ' Number 12-345-678 is expected to name root/12/12345678.dwg: the dashes are dropped and
        ' the first two digits pick the subfolder.
        File.Copy(dwg, Path.Combine(root, "12", "12345678.dwg"), True)
        Dim seen As New List(Of String)
        ' The number is typed into the framework's InputBox, and OK is pressed.
        Assert.True(Answering(Sub() Click("ID_AcornFindDrawing"), SystemBox(seen, "12-345-678")))
        Assert.Equal("Please enter your drawing number:", seen.Single)
        ' The open happens later, so it is polled. Separators are unified before comparing the
        ' file name.
        Assert.True(Running.WaitFor(Function() gVars.CurrentFile.Replace("\", "/").EndsWith("12/12345678.dwg")))
        ' Find Drawing mode is off again once the drawing has opened.
        Assert.False(gVars.AcornFindDrawingMode)
    End Sub

    <Fact>
    Public Sub OptionsAreReadFromTheEngineAndWrittenBackOnSave()
        Program("opt.dxf")
        ' The font path is turned off before the form reads its options. The form must then
        ' disable the DGN font library button.
        SetFLConfig(gChannel, FTI_USEFONTPATH, 0, "")
        SetFLConfig(gChannel, CFGTYPE.CIRCLE_QUALITY, 20, "")
        ' Reading the engine's current scroll bar setting lets the test flip it whichever way it
        ' starts.
        Dim scrollBars As Boolean = GetFLStatus(gChannel, FTS_USESCROLLBAR) = 1
        Dim shown As Boolean, fontLibraryEnabled As Boolean = True
        Dim font As String = ""
        Assert.True(Answering(Sub() Click("mOptionsDlg"),
            Modal(Of OptionsForm)(Sub(o)
                                      shown = Ctl(Of CheckBox)(o, "chkUseScrollBars").Checked
                                      fontLibraryEnabled = Ctl(Of Button)(o, "btnDGNFontLibrary").Enabled
                                      Ctl(Of CheckBox)(o, "chkUseScrollBars").Checked = Not scrollBars
                                      Ctl(Of TextBox)(o, "txtTo").Text = "plans@example.test"
                                      Ctl(Of ComboBox)(o, "cboDefaultfont").SelectedIndex = 1
                                      font = Ctl(Of ComboBox)(o, "cboDefaultfont").Text
                                      Ctl(Of Button)(o, "btnSave").PerformClick()
                                  End Sub)))
        Assert.Equal("", String.Join("|", Running.Messages))
        Assert.Equal(scrollBars, shown)
        Assert.False(fontLibraryEnabled)
        ' Save writes the flipped choice back to the engine: 0 if it was on, 1 if it was off.
        Assert.Equal(If(scrollBars, 0, 1), GetFLStatus(gChannel, FTS_USESCROLLBAR))
        Assert.Equal("plans@example.test", FLUser.ReadString("MailTo", ""))
        Dim flag As Integer
        Assert.Equal(font, Config(CFGTYPE.USE_DGN_DEFAULT_FONT, flag))
        ' The default font is stored with flag 1 and the font name as its string.
        Assert.Equal(1, flag)
        ' Saving also writes the program's background colour to config 64.
        Assert.Equal(gVars.BGColor.R & "," & gVars.BGColor.G & "," & gVars.BGColor.B, Config(64))
    End Sub

    <Fact>
    Public Sub OptionsCancelPutsTheBackgroundAndTabsBack()
        Program("cancel.dxf")
        CreateBackgroundColorList()
        gVars.BGColor = gVars.BackgroundColorList(1).Color
        ' Entry 1 is pushed to the engine, so config 64 starts from a known colour.
        SetFLBackgroundColor()
        Dim tabs As Boolean = gVars.UseMDITabs
        Dim before As String = Config(64)
        Dim during As String = ""
        Assert.True(Answering(Sub() Click("ID_Config"),
            Modal(Of OptionsForm)(Sub(o)
                                      Ctl(Of ComboBox)(o, "cboBackgroundColor").SelectedIndex = 0
                                      ' Choosing a colour in the form already changes the engine's
                                      ' background. This is read before Cancel.
                                      during = Config(64)
                                      Ctl(Of CheckBox)(o, "chkUseMDITabs").Checked = Not tabs
                                      Ctl(Of Button)(o, "btnCancel").PerformClick()
                                  End Sub)))
        Assert.NotEqual(before, during)
        ' Cancel restores the engine's colour and the program's colour, and the tab choice is kept
        ' as well.
        Assert.Equal(before, Config(64))
        Assert.Equal(gVars.BackgroundColorList(1).Color, gVars.BGColor)
        Assert.Equal(tabs, gVars.UseMDITabs)

    End Sub

    <Fact>
    Public Sub BackgroundExceptionEditedThenCancelledKeepsItsColour()
        ' BG_EXT1 holds one background exception as "extension=R,G,B". The form lists it as row 0.
        Program("edit.dxf", {"BG_EXT1=.DXF=10,20,30"})
        Dim colours = Function() Shown(Of BackgroundColorForm)()
        Dim shownAfterEdit As String = Nothing
        ' btnBGExeptions sits on a tab that is not shown. Its OnClick is raised by reflection
        ' after this step returns, so the next dialog opens in its own loop.
        Assert.True(Answering(Sub() Click("mOptionsDlg"),
            Modal(Of OptionsForm)(Sub(o) o.BeginInvoke(New Action(Sub() GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Ctl(Of Button)(o, "btnBGExeptions"), {EventArgs.Empty})))),
            Modal(Of BackgroundColorForm)(
                Sub(b)
                    b.ListBox1.SelectedIndex = 0
                    ' Edit is clicked after this step returns, so its own modal dialog is answered
                    ' by the next step.
                    b.BeginInvoke(New Action(AddressOf b.btnEdit.PerformClick))
                End Sub),
            Modal(Of AddBackgroundExceptionForm)(
                Sub(x)
                    ' The enum value of White is used as the combo index.
                    x.cboBackgroundColor.SelectedIndex = BG_COLOR_ITEM.ColorName.White
                    x.btnOK.PerformClick()
                End Sub),
            Upon(Function() Shown(Of AddBackgroundExceptionForm)() Is Nothing,
                Sub()
                    ' The list already shows White, although the edit has not been saved.
                    shownAfterEdit = colours().ListBox1.Items(0).ToString
                    colours().btnCancel.PerformClick()
                End Sub),
            Upon(Function() colours() Is Nothing, Sub() Ctl(Of Button)(Shown(Of OptionsForm)(), "btnCancel").PerformClick())))
        ' The list showed the edit, but Cancel leaves the stored exception as it was.
        Assert.Equal("White", shownAfterEdit)
        ' The exceptions are numbered from 1. After Cancel, the stored RGB string is still the one
        ' from settings.
        Assert.Equal("10,20,30", FL_BG_Exceptions(1).RGBString)
    End Sub

    <Fact>
    Public Sub OptionsSubDialogsSetABackgroundExceptionStampFontRightClickMenuAndWriteATemplate()
        Program("sub.dxf")
        Dim template As String = SubFolder("template")
        Dim options = Function() Shown(Of OptionsForm)()
        ' The buttons sit on tabs not shown: their clicks are raised, after this step has returned.
        Dim later = Sub(button As String)
                        Dim b As Button = Ctl(Of Button)(options(), button)
                        options().BeginInvoke(New Action(Sub() GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(b, {EventArgs.Empty})))
                    End Sub
        ' With no window manager, Activated never fires, so the dialogs that fill themselves on
        ' activation get it raised here.
        Dim activate = Sub(f As Form) GetType(Form).GetMethod("OnActivated", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, {EventArgs.Empty})
        Dim picked As BG_COLOR_ITEM = Nothing, background As String = Nothing, stampFont As String = Nothing, menu As Integer() = Nothing
        Assert.True(Answering(Sub() Click("mOptionsDlg"),
            Modal(Of OptionsForm)(Sub(o) later("btnBGExeptions")),
            Modal(Of BackgroundColorForm)(Sub(b) b.BeginInvoke(New Action(AddressOf b.btnAdd.PerformClick))),
            Modal(Of AddBackgroundExceptionForm)(
                Sub(x)
                    activate(x)
                    x.txtExtension.Text = "dxf"
                    ' The exception's colour is read from the item picked, so the check below does
                    ' not depend on the list's order.
                    x.cboBackgroundColor.SelectedIndex = 2
                    picked = CType(x.cboBackgroundColor.SelectedItem, BG_COLOR_ITEM)
                    x.btnOK.PerformClick()
                End Sub),
            Upon(Function() Shown(Of BackgroundColorForm)().ListBox1.Items.Count = 1, Sub() Shown(Of BackgroundColorForm)().btnOK.PerformClick()),
            Upon(Function() Shown(Of BackgroundColorForm)() Is Nothing,
                Sub()
                    ' Config 64 is read while Options is still open. The drawing's type takes its
                    ' new background at once.
                    background = Config(64)
                    Ctl(Of ComboBox)(options(), "cboStampPosition").SelectedIndex = 0
                    later("btnStampFont")
                End Sub),
            Modal(Of FontSelectionForm)(
                Sub(f)
                    f.lstFont.SelectedIndex = 0
                    f.btnOK.PerformClick()
                End Sub),
            Upon(Function() Shown(Of FontSelectionForm)() Is Nothing,
                Sub()
                    stampFont = Ctl(Of TextBox)(options(), "txtStampFont").Text
                    Ctl(Of CheckBox)(options(), "chkRightClickMenu").Checked = True
                    later("btnConfigureRightClick")
                End Sub),
            Modal(Of RightClickForm)(
                Sub(r)
                    activate(r)
                    r.btnResoreDefaults.PerformClick()
                    r.lstSelected.SelectedIndex = 0
                    r.btnRemove.PerformClick()
                    menu = r.lstSelected.Items.Cast(Of FLContextMenuItem)().Select(Function(i) i.CommandIndex).ToArray()
                    r.btnOK.PerformClick()
                End Sub),
            Upon(Function() Shown(Of RightClickForm)() Is Nothing, Sub() later("btnCreateUserSettingsTemplate")),
            Modal(Of CreateUserSettingsTemplateForm)(
                Sub(t)
                    t.txtPath.Text = template
                    t.btnCreateFile.PerformClick()
                End Sub),
            Upon(Function() Shown(Of CreateUserSettingsTemplateForm)() Is Nothing, Sub() Ctl(Of Button)(options(), "btnSave").PerformClick())))

        ' The drawing's type had its own background at once, and the exception is kept.
        Dim rgb As String = picked.Color.R & "," & picked.Color.G & "," & picked.Color.B
        Assert.Equal(rgb, background)
        ' The typed "dxf" is stored upper-cased, with a leading dot, as ".DXF=R,G,B".
        Assert.Equal(".DXF=" & rgb, FLUser.ReadString("BG_EXT1", ""))
        ' With nothing chosen in advance, the first font by current-culture order is what the font
        ' form returns.
        Assert.Equal(FontFamily.Families.Select(Function(f) f.Name).OrderBy(Function(n) n, StringComparer.CurrentCulture).First(), stampFont)
        ' Removing entry 0 from the defaults leaves the positive command indices after it. These
        ' must match both the form's list and the saved setting.
        Assert.Equal(RightClickContextObj.DefaultToolsCollection.Where(Function(i) i > 0).Skip(1).ToArray(), menu)
        Assert.Equal(String.Join(",", menu), FLUser.ReadString("RightClickMenu", ""))
        Assert.Contains("Template was created.", Running.Messages)
        Assert.True(File.Exists(Path.Combine(template, "fluser.ini")))
    End Sub

    <Fact>
    Public Sub RightClickMenuLosesNoEntryToADragFromTheFullListAndTakesADragOverItWhenEmpty()
        Program("drag.dxf")
        Dim raise = Sub(c As Control, method As String, e As EventArgs) GetType(Control).GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(c, {e})
        Dim before As Integer = -1, after As Integer = -1
        Assert.True(Answering(Sub() Click("mOptionsDlg"),
            Modal(Of OptionsForm)(Sub(o) o.BeginInvoke(New Action(Sub() raise(Ctl(Of Button)(o, "btnConfigureRightClick"), "OnClick", EventArgs.Empty)))),
            Modal(Of RightClickForm)(
                Sub(r)
                    GetType(Form).GetMethod("OnActivated", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(r, {EventArgs.Empty})
                    r.btnResoreDefaults.PerformClick()
                    before = r.lstSelected.Items.Count
                    ' An entry of the full list dragged over the menu, back, and dropped on the full list;
                    ' the drag runs until its button is let go.
                    r.lstALL.SelectedIndex = 0
                    r.lstSelected.SelectedIndex = 0
                    Cursor.Position = r.lstALL.PointToScreen(New Point(5, 5))
                    ' The drag carries the first full-list entry as text and allows every effect.
                    Dim drag As New DragEventArgs(New DataObject(r.lstALL.Items(0).ToString), 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
                    ' The queued calls run inside the drag loop that OnMouseDown starts below. The
                    ' posted left-button-up (&H202) ends that loop, so the test does not hang.
                    r.BeginInvoke(New Action(
                        Sub()
                            raise(r.lstSelected, "OnDragEnter", drag)
                            raise(r.lstSelected, "OnDragLeave", EventArgs.Empty)
                            raise(r.lstALL, "OnDragEnter", drag)
                            raise(r.lstALL, "OnDragDrop", drag)
                            Dim msg = GetType(Form).Assembly.GetType("System.Windows.Forms.Msg")
                            GetType(Form).Assembly.GetType("System.Windows.Forms.XplatUI").GetMethod("PostMessage", BindingFlags.Static Or BindingFlags.NonPublic, Nothing, {GetType(IntPtr), msg, GetType(IntPtr), GetType(IntPtr)}, Nothing).Invoke(Nothing, {r.lstALL.Handle, [Enum].ToObject(msg, &H202), IntPtr.Zero, IntPtr.Zero})
                        End Sub))
                    raise(r.lstALL, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
                    ' The count is read once the drag has returned. Dropping back on the full list
                    ' must leave the menu's count unchanged.
                    after = r.lstSelected.Items.Count
                    ' A drag over the second entry, then over the menu once it is cleared.
                    Cursor.Position = r.lstSelected.PointToScreen(r.lstSelected.GetItemRectangle(1).Location + New Size(5, 5))
                    raise(r.lstSelected, "OnDragOver", drag)
                    raise(r.lstSelected, "OnDragLeave", EventArgs.Empty)
                    r.btnClear.PerformClick()
                    ' A drag over the empty menu must be handled without an error, which is
                    ' checked in the error log below.
                    raise(r.lstSelected, "OnDragOver", drag)
                    r.btnCancel.PerformClick()
                End Sub),
            Upon(Function() Shown(Of RightClickForm)() Is Nothing, Sub() Ctl(Of Button)(Shown(Of OptionsForm)(), "btnCancel").PerformClick())))
        Assert.Equal(before, after)
        Assert.DoesNotContain("lstSelected_DragOver", Running.ErrorLog())
    End Sub

    <Fact>
    Public Sub ThemeTintAndGlassFollowTheirCommands()
        Program("theme.dxf")
        Dim themes As ComboBoxItem = CType(frmMain.DotNetBarManager1.GetItem("cboThemes"), ComboBoxItem)
        themes.SelectedIndex = 0
        ' Entry 0 of the themes combo is the glass style.
        Assert.Equal(eStyle.Office2007VistaGlass, gVars.Theme)
        ' The Theme command steps to the next entry. Both the setting and the style manager must
        ' follow it.
        Click("ID_Theme")
        Assert.Equal(themes.Items(1).ToString, gVars.Theme.ToString)
        Assert.Equal(gVars.Theme, frmMain.StyleManager1.ManagerStyle)

        CType(frmMain.DotNetBarManager1.GetItem("SetThemeTint"), ColorPickerDropDown).SelectedColor = Color.Teal
        Assert.Equal(Color.Teal, gVars.ThemeTint)
        Assert.Equal(Color.Teal, frmMain.StyleManager1.ManagerColorTint)
        Click("NoThemeTint")
        ' And evaluates both sides, so the tint must be cleared in the setting and in the style
        ' manager.
        Assert.True(gVars.ThemeTint.IsEmpty And frmMain.StyleManager1.ManagerColorTint.IsEmpty)

        Dim glass As Boolean = gVars.UseWindowsGlassForForms
        Click("mUseWin7Glass")
        Assert.Equal(Not glass, gVars.UseWindowsGlassForForms)
        Assert.Equal(Not glass, frmMain.EnableGlass)
        ' A dialog opened now takes it.
        Using g As New GoToForm
            g.Show()
            Assert.Equal(Not glass, g.EnableGlass)
        End Using
    End Sub

    <Fact>
    Public Sub MailSendsTheDrawingWithItsRedlineFileToTheSetRecipients()
        Dim dwg As String = Program("mail.dxf")
        Dim red As String = Path.ChangeExtension(dwg, ".red")
        File.WriteAllText(red, "redline")
        ' A MAPI object is made only if none exists yet, because an earlier test may have created
        ' one.
        If MapiObj Is Nothing Then MapiObj = New MAPI(frmMain.Handle)
        FLUser.WriteString("MailTo", "plans@example.test")
        FLUser.WriteString("MailCc", "")
        FLUser.WriteString("MailSubj", "The plan")
        FLUser.WriteString("MailNote", "See attached")
        FLUser.WriteInt("RedPathSet", 0)
        Dim before = Outbox()
        Assert.True(Answering(Sub() Click("ID_SendMail"), Modal(Of MailDialog)(Sub(m) m.btnOK.PerformClick())))
        ' Only the .eml files that are new since the click are checked, so earlier mail is
        ' ignored.
        Dim sent = Outbox().Except(before).ToArray()
        Assert.Single(sent)
        Dim text As String = File.ReadAllText(sent(0))
        Assert.Contains("To: <plans@example.test>", text)
        Assert.Contains("Subject: The plan", text)
        Assert.Contains("See attached", text)
        Assert.Contains("filename=""mail.dxf""", text)
        ' The drawing and its redline file are both attached, under their own names.
        Assert.Contains("filename=""mail.red""", text)
    End Sub

    <Fact>
    Public Sub HelpMailsAProblemReportAndUpdatesSayThisCopyIsNoMember()
        Site.Reset()
        Program("help.dxf")
        ' Report a Problem: its first dialog, then the report mailed with the drawing zipped and the logs.
        Directory.CreateDirectory(gVars.LogFolder)
        File.WriteAllText(Path.Combine(gVars.LogFolder, "viewer.log"), "started")
        Dim before = Outbox()
        ' The first form is found by its caption. The report button sits in its first container
        ' control.
        Dim first = Function() Application.OpenForms.OfType(Of Office2007Form)().LastOrDefault(Function(f) f.Visible AndAlso f.Text = "Check for Updates")
        Assert.True(Answering(Sub() Click("mReportProblem"),
            Upon(Function() first() IsNot Nothing,
                Sub()
                    Dim report = first().Controls(0).Controls.OfType(Of ButtonX)().First(Function(b) b.Text = "Updates Didn't Help...")
                    ' The button opens the report dialog modally, so it is clicked after this step
                    ' returns.
                    first().BeginInvoke(New Action(AddressOf report.PerformClick))
                End Sub),
            Modal(Of ReportProblemForm)(
                Sub(r)
                    r.txtSubject.Text = "It stops"
                    r.txtDesc.Text = "Opening the plan stops the viewer."
                    r.chkIncludeDWG.Checked = True
                    r.btnEmail.PerformClick()
                End Sub)))
        Dim sent = Outbox().Except(before).ToArray()
        Assert.Single(sent)
        Dim text As String = File.ReadAllText(sent(0))
        Assert.Contains("To: <support@software-vendor.example>", text)
        Assert.Contains("Subject: It stops", text)
        Assert.Contains("filename=""flprob.txt""", text)
        ' The zipped drawing's name is not fixed, so only its .zip ending is matched.
        Assert.Matches("filename=""[^""]+\.zip""", text)
        Assert.Contains("filename=""viewer.log""", text)

        ' Updates: the site answers that this copy is no member, and the program says so.
        Click("mUpdates")
        ' Messages are cleared afterwards, so the help check sees only its own message.
        Assert.Contains("not currently a member of Priority Support", String.Join("|", Running.Messages))
        Running.Messages.Clear()
        Click("mHelpDlg")
        Assert.Equal({"The Help file does not exist!"}, Running.Messages.ToArray())
    End Sub

    <Fact>
    Public Sub HiddenKeysSetASettingToggleDebugLoggingAndDeleteTheLogs()
        Program("keys.dxf")
        ' Ctrl+I: a settings key written and read back.
        Dim current As String = ""
        Assert.True(Answering(Sub() MessageFilter_KeyDown(New KeyEventArgs(Keys.I Or Keys.Control)),
            Modal(Of INISettingsForm)(Sub(f)
                                          f.cboSettings.Text = "CommandTestKey"
                                          f.txtNewValue.Text = "42"
                                          f.btnSetValue.PerformClick()
                                          current = f.txtCurValue.Text
                                          f.btnClose.PerformClick()
                                      End Sub)))
        Assert.Equal("42", current)
        Assert.Equal("42", FLUser.ReadString("CommandTestKey", ""))

        Dim logs As String = SubFolder("keylogs")
        File.WriteAllText(Path.Combine(logs, "a.log"), "log")
        File.WriteAllText(Path.Combine(logs, "keep.txt"), "text")
        Dim keepLogs As String = gVars.LogFolder, keepDebug As String = gVars.DebugLogFile
        gVars.LogFolder = logs
        ' The log folder and debug file are sent to a test folder, so deleting logs cannot touch
        ' the real ones. The Finally block puts both back.
        gVars.DebugLogFile = Path.Combine(logs, "debug.log")
        Dim filter As New MessageFilterClass
        ' Ctrl and Alt held for each chord: the window manager's focus changes between boxes reset the keyboard state.
        Dim keyUp = Function(k As Keys) As Message
                        HoldCtrlAlt(True)
                        ' &H101 is a key-up message to the main window. The message filter reads
                        ' the modifiers from the keyboard state set just before.
                        Return Message.Create(frmMain.Handle, &H101, New IntPtr(k), IntPtr.Zero)
                    End Function
        Dim seen As New List(Of String)
        Try
            ' Ctrl+Alt+D: debug logging on in the program and the engine, then off again.
            Assert.True(Answering(Sub() filter.PreFilterMessage(keyUp(Keys.D)), Box(seen)))
            Assert.True(IsDebug)
            ' The engine's logging mode is checked by setting it to the value the program should
            ' already have given it.
            Assert.Equal(&HFF, FLSetDebugLoggingMode(&HFF))
            Assert.True(File.Exists(gVars.DebugLogFile))
            Assert.True(Answering(Sub() filter.PreFilterMessage(keyUp(Keys.D)), Box(seen)))
            Assert.False(IsDebug)
            Assert.Equal(0, FLSetDebugLoggingMode(0))
            Assert.Equal({"Entering debug mode.", "Exiting debug mode."}, seen)

            ' Ctrl+Alt+L: the logs go once the user says Yes.
            Assert.True(Answering(Sub() filter.PreFilterMessage(keyUp(Keys.L)), Box(seen, "Yes")))
            Assert.Equal("Delete log files?", seen.Last)
            Assert.Empty(Directory.GetFiles(logs, "*.log"))
            ' Only *.log files go. Other files in the folder stay.
            Assert.True(File.Exists(Path.Combine(logs, "keep.txt")))
        Finally
            HoldCtrlAlt(False)
            IsDebug = False
            gVars.LogFolder = keepLogs
            gVars.DebugLogFile = keepDebug
        End Try
    End Sub

    <Fact>
    Public Sub SearchForFilesListsWhatTheSearchThreadFinds()
        Program()
        Dim dir As String = SubFolder("find")
        Directory.CreateDirectory(Path.Combine(dir, "sub"))
        File.WriteAllText(Path.Combine(dir, "a.dxf"), "")
        File.WriteAllText(Path.Combine(dir, "sub", "b.dxf"), "")
        File.WriteAllText(Path.Combine(dir, "c.txt"), "")
        ' The search starts from the directory panel's current path.
        DirPanel.CurrentPath = dir
        Dim status As String = Nothing, names As String() = Nothing
        Dim form = Function() Shown(Of SearchForFilesForm)()
        Answering(Sub() Click("ID_SearchForFile"),
            Modal(Of SearchForFilesForm)(
                Sub(f)
                    ' The window manager's activation, which a display without one never gives.
                    GetType(Form).GetMethod("OnActivated", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, {EventArgs.Empty})
                    f.txtFilePattern.Text = "*.dxf"
                    f.btnSearch.PerformClick()
                End Sub),
            Upon(Function() form().LabelItem1.Text.StartsWith("Found"),
                Sub()
                    status = form().LabelItem1.Text
                    ' The names are sorted, so the order the thread finds them in does not matter.
                    names = form().ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).OrderBy(Function(n) n).ToArray()
                    form().DialogResult = DialogResult.Cancel
                End Sub))
        ' a.dxf and sub/b.dxf match *.dxf while c.txt does not, so the count is 2 and includes the
        ' subfolder.
        Assert.Equal("Found 2 files.", status)
        Assert.Equal(New String() {"a.dxf", "b.dxf"}, names)
    End Sub

End Class

''' <summary>Rules the dialogs apply, met on the commands' paths.</summary>
Public Class DialogRuleTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        Running.Finish()
    End Sub

    ''' <summary>The icon shown for a style: each image given its own colour so the one picked can be told.</summary>
    Private Function IconShown(style As MsgBoxStyle, ByRef visible As Boolean) As Color
        Dim shown As Color
        Using m As New MessageBoxForm
            Dim keys = {"Exclamation", "Critical", "Question", "Information"}
            Dim colours = {Color.Yellow, Color.Red, Color.Blue, Color.Green}
            ' The image list is replaced by solid 32 x 32 images under the style names, so one
            ' pixel tells which image was shown.
            m.ImageList1.Images.Clear()
            For i As Integer = 0 To 3
                Dim b As New Bitmap(32, 32)
                Using g = Graphics.FromImage(b)
                    g.Clear(colours(i))
                End Using
                m.ImageList1.Images.Add(keys(i), b)
            Next
            m.Message = "Message"
            m.Buttons = style
            Dim seenVisible As Boolean
            ' ShowDialog runs under Answering. The step reads the icon panel and closes the box
            ' with OK.
            Answering(Sub() m.ShowDialog(), Modal(Of MessageBoxForm)(Sub(f)
                                                                         seenVisible = f.pnlImage.Visible
                                                                         shown = CType(f.pnlImage.BackgroundImage, Bitmap).GetPixel(5, 5)
                                                                         f.btnOK.PerformClick()
                                                                     End Sub))
            visible = seenVisible
        End Using
        Return shown
    End Function

    <Fact>
    Public Sub MessageBoxShowsTheIconOfItsStyle()
        Dim visible As Boolean
        Assert.Equal(Color.Yellow.ToArgb, IconShown(MsgBoxStyle.Exclamation, visible).ToArgb)
        Assert.True(visible)
        Assert.Equal(Color.Red.ToArgb, IconShown(MsgBoxStyle.Critical, visible).ToArgb)
        ' Adding YesNo changes the buttons, not the icon: Question still shows blue.
        Assert.Equal(Color.Blue.ToArgb, IconShown(MsgBoxStyle.Question Or MsgBoxStyle.YesNo, visible).ToArgb)
        Assert.True(visible)
    End Sub

    <Fact>
    Public Sub AddBackgroundExceptionKeepsOneCustomColourRowOverActivations()
        Running.Start()
        Using f As New AddBackgroundExceptionForm
            ' Index 99 is not a listed colour, so the form has to add a custom row for it.
            f.CurrentColorIndex = 99
            f.CurrentColor = Color.FromArgb(10, 20, 30)
            Dim rows As Integer
            Answering(Sub() f.ShowDialog(), Modal(Of AddBackgroundExceptionForm)(
                Sub(x)
                    ' Activated is raised once more, on top of any activation of its own. Repeated
                    ' activations must not add a second custom row.
                    GetType(Form).GetMethod("OnActivated", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(x, {EventArgs.Empty})
                    rows = x.cboBackgroundColor.Items.Cast(Of BG_COLOR_ITEM).Count(Function(i) i.ColorIndex = 99)
                    x.btnOK.PerformClick()
                End Sub))
            Assert.Equal(1, rows)
            ' OK with the custom row selected keeps the colour given in advance.
            Assert.Equal(Color.FromArgb(10, 20, 30).ToArgb, f.CurrentColor.ToArgb)
        End Using
    End Sub

    <Fact>
    Public Sub FontSelectionShowsThePresetFontAndOKWithoutAChangeGivesTheFontShown()
        Running.Start()
        Dim sample As Font = Nothing, shown As String = Nothing
        Using f As New FontSelectionForm
            ' A preset font must show in the sample at its size and family.
            f.SelectedFont = New Font(FontFamily.GenericSansSerif, 12)
            Answering(Sub() f.ShowDialog(), Modal(Of FontSelectionForm)(Sub(x)
                                                                           sample = x.txtExample.Font
                                                                           x.btnOK.PerformClick()
                                                                       End Sub))
            Assert.Equal(12, sample.Size)
            Assert.Equal(FontFamily.GenericSansSerif.Name, sample.FontFamily.Name)
        End Using
        Using f As New FontSelectionForm
            Answering(Sub() f.ShowDialog(), Modal(Of FontSelectionForm)(Sub(x)
                                                                           ' With no preset, the font name shown in the label
                                                                           ' is what OK returns.
                                                                           shown = x.lblFont.Text
                                                                           x.btnOK.PerformClick()
                                                                       End Sub))
            Assert.NotNull(f.SelectedFont)
            Assert.Equal(shown, f.SelectedFont.FontFamily.Name)
        End Using
    End Sub

    <Fact>
    Public Sub ExportOffersARasterSourceOnlyRasterFormatsUpToTheFirstGap()
        Running.Start()
        FLUser.WriteString("export1", "Windows Bitmap,ToRaster,.bmp")
        FLUser.WriteString("export2", "AutoCAD DXF,ToVector,.dxf")
        FLUser.WriteString("export3", "PNG,ToRaster,.png")
        FLUser.WriteString("export4", "")
        FLUser.WriteString("export5", "TIFF,ToRaster,.tif")
        Dim formats As New List(Of String)
        Using x As New ExportForm(False, SubFolder("rasters"))
            ' A .tif source counts as a raster, so only ToRaster formats are offered.
            x.txtFrom.Text = "/plans/scan.tif"
            Answering(Sub() x.ShowDialog(), Modal(Of ExportForm)(Sub(f)
                                                                     formats.AddRange(f.lstFormat.Items.Cast(Of Object).Select(Function(o) o.ToString))
                                                                     f.btnCancel.PerformClick()
                                                                 End Sub))
        End Using
        ' The empty export4 ends the list, so TIFF in export5 is never reached.
        Assert.Equal({"Windows Bitmap", "PNG"}, formats)
        FLUser.WriteString("export3", "")
    End Sub

End Class
