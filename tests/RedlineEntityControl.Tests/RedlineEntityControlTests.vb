''' <summary>The control's jobs, through the control as the viewer creates it, over the engine stand-in.</summary>
Public Class RedlineEntityControlTests
    ''' <summary>
    ''' Short names for the dialog results the tests queue with h.Dialogs.Answer.
    ''' </summary>
    Private Const Yes As DialogResult = DialogResult.Yes, No As DialogResult = DialogResult.No

    ''' <summary>Opens the "Entity Display Settings" submenu of an open popup menu, as hovering it does.</summary>
    Private Shared Function DisplayOptions(h As Host, siblingName As String) As Control
        ' The submenu is found as a sibling of the named item under the same parent, matched by
        ' its text; Single throws if no entry, or more than one, has that text.
        Dim settings = CType(h.Manager.GetItem(siblingName).Parent.SubItems.Cast(Of BaseItem).Single(Function(i) i.Text = "Entity Display Settings"), ButtonItem)
        ' mViews is a non-public BaseItem field, read by reflection, holding the ToolStripItem
        ' views made for the item; the last one not yet disposed is used, as Host.Menu does.
        Dim views = CType(GetType(BaseItem).GetField("mViews", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(settings), List(Of ToolStripItem))
        ' ShowDropDown plays the part of hovering; DoEvents then lets the drop-down lay out and
        ' paint before its controls are read.
        CType(views.Last(Function(v) Not v.IsDisposed), ToolStripMenuItem).ShowDropDown()
        Application.DoEvents()
        ' The first sub-item is cast to a ControlContainerItem whose hosted control holds the
        ' display check boxes; the cast throws if it is anything else.
        Return CType(settings.SubItems(0), ControlContainerItem).Control
    End Function

    ''' <summary>Whether a control, drawn as on screen, shows dark (text) pixels between x0 and its width less cut.</summary>
    Private Shared Function Inked(c As Control, x0 As Integer, cut As Integer) As Boolean
        ' The bitmap covers the whole control, and DrawToBitmap renders it the way it paints, so
        ' no pixel is read from the screen itself.
        Using b As New Bitmap(c.Width, c.Height)
            c.DrawToBitmap(b, New Rectangle(0, 0, c.Width, c.Height))
            ' Columns run from x0 to Width - cut inclusive, so cut trims the right edge: a
            ' 121-pixel-wide combo with x0 = 3 and cut = 20 is scanned at x = 3 to 101, leaving
            ' out its drop-down arrow.
            For x = x0 To c.Width - cut
                ' Rows start at 3 and stop 4 short of the height, so border lines at the top and
                ' bottom are not counted as ink.
                For y = 3 To c.Height - 4
                    ' Brightness runs from 0 (black) to 1 (white); the first pixel below 0.3 ends
                    ' the scan with True.
                    If b.GetPixel(x, y).GetBrightness() < 0.3 Then Return True
                Next
            Next
        End Using
        ' No dark pixel anywhere in the band means the control drew no text there.
        Return False
    End Function

    <Fact>
    Public Sub ListsEntitiesByLayerOrGroupAndEmptiesWithNoFile()
        Using h As New Host()
            ' Under ByLayer the Host's entities sit beneath their layers; Default is listed but
            ' has no entity rows.
            Assert.Equal("+Default +Markup -Line -Box +Review -Circle -Note", h.Outline())
            Dim circle = CType(h.Row(h.Circle).Tag, ListTreeItem)
            ' Review was created with colour 5, and the circle's row carries its colour as an RGB
            ' value, which this assertion expects to be 0,0,255.
            Assert.Equal(Color.FromArgb(0, 0, 255), circle.Color)
            Assert.Equal("Site Notes", circle.CommentName)
            ' User and date are checked against the engine's own property reads, so the test does
            ' not depend on who runs it or when; the date string is parsed in the current culture.
            Assert.Equal(EntityProp(h.Channel, h.Circle, 19), circle.UserName)
            Assert.Equal(Date.Parse(EntityProp(h.Channel, h.Circle, 18)), circle.DateCreated)

            ' Choosing the second Group By entry must switch SortType and regroup the rows; Line
            ' and Box, which have no group, fall under None, listed after Site Notes.
            h.Ctl.cboGroupBy.SelectedIndex = 1
            Assert.Equal(RedlineEntityControl.Sort_Type.ByCommentGroup, h.Ctl.SortType)
            Assert.Equal("+Site Notes -Circle -Note +None -Line -Box", h.Outline())
            ' The group row carries the group's user, "ann", as set up by Host.
            Assert.Equal("ann", h.Rows()(0).UserName)
            ' A cut of 20 leaves out the combo's arrow, so only the chosen entry's text counts as
            ' ink.
            Assert.True(Inked(h.Ctl.cboGroupBy, 3, 20), "Group By shows no text")

            ' The display check-boxes choose what each row shows.
            h.RightClickEmptyArea()
            ' A right click below the rows opens the popup that holds cmAddComment2, and the
            ' settings submenu is opened beside it.
            Dim options = DisplayOptions(h, "cmAddComment2")
            ' x0 = 20 skips the check glyph, so each box must draw its label text.
            Assert.True(options.Controls.Cast(Of Control).All(Function(c) Inked(c, 20, 1)), "a display check box shows no label")
            ' Unchecking a box must reach the matching Display property, while the three boxes
            ' left alone stay on.
            CType(options.Controls("chkDisplayUser"), CheckBox).Checked = False
            CType(options.Controls("chkDisplayTime"), CheckBox).Checked = False
            Assert.False(h.Ctl.DisplayUser)
            Assert.False(h.Ctl.DisplayTime)
            Assert.True(h.Ctl.DisplayID AndAlso h.Ctl.DisplayDate AndAlso h.Ctl.DisplaySymbolName)

            ' Drawing an empty file name leaves the channel with no entities; the refresh must
            ' then empty the list and disable it.
            DrawDwgFile(h.Channel, "")
            h.Ctl.RefreshList()
            Assert.Empty(h.Rows())
            Assert.False(h.List.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ExpandsCollapsesShowsHidesAndRecoloursLayersAndGroups()
        Using h As New Host()
            ' The symbol gets an empty tag, and the tag the engine assigns is read back as the
            ' last one in Tags.
            InsertRedSymbol(h.Channel, "", "Valve", 1, "", 0, 0)
            Dim valve = Tags(h.Channel).Last()
            ' The symbol was added behind the control's back, so the list must be refreshed to
            ' show it.
            h.Ctl.RefreshList()
            ' x = 5 falls in the expand box (2-10): the first click collapses Review.
            h.Click("Review", x:=5)
            Assert.Equal("+Default +Markup -Line -Box +Review", h.Outline())
            ' The second click expands Review again, and the new symbol row comes after the Host's
            ' two entities.
            h.Click("Review", x:=5)
            Assert.Equal("+Default +Markup -Line -Box +Review -Circle -Note -Symbol", h.Outline())
            Assert.Equal("Valve", CType(h.Row(valve).Tag, ListTreeItem).SymbolName)

            ' x = 20 falls on the bulb (11-29), which toggles the layer: the engine's visibility
            ' setting becomes "0" and the entity rows record that their layer is hidden.
            h.Click("Markup", x:=20)
            Assert.Equal("0", LayerProp(h.Channel, "Markup", 1))
            Assert.False(CType(h.Row(h.Line).Tag, ListTreeItem).LayerIsVisible)
            ' Turning off the current layer in edit mode asks first.
            h.Dialogs.Answer(No)
            ' Review is the current layer, since Host made it current last; answering No leaves it
            ' on, and exactly one message was shown.
            h.Click("Review", x:=20)
            Assert.Equal("1", LayerProp(h.Channel, "Review", 1))
            Assert.StartsWith("Turning off the current layer will prevent the drawing of entities!", Assert.Single(h.Dialogs.Shown))

            ' The stand-in's colour picker answers the colour it is given: the layer starts as "01" to see it written back.
            SetRedLayerSettings(h.Channel, "Markup", 2, "01")
            ' The refresh makes the control read the "01" just written.
            h.Ctl.RefreshList()
            ' x = 35 falls on the colour box (29-43); reading "1" afterwards rather than "01"
            ' shows the control wrote the picked colour back to the engine.
            h.Click("Markup", x:=35)
            Assert.Equal("1", LayerProp(h.Channel, "Markup", 2))

            ' Setting SortType in code regroups the list without a separate refresh.
            h.Ctl.SortType = RedlineEntityControl.Sort_Type.ByCommentGroup
            h.Click("Site Notes", x:=5)
            Assert.Equal("+Site Notes +None -Line -Box", h.Outline())
            ' Site Notes is the current group, so hiding it asks first; answering Yes lets the
            ' group's visibility property become "0".
            h.Dialogs.Answer(Yes)
            h.Click("Site Notes", x:=20)
            Assert.Equal("0", GroupProp(h.Channel, "Site Notes", 6))
            Assert.False(h.Rows()(0).GroupIsVisible)
        End Using
    End Sub

    <Fact>
    Public Sub ExpandsALayerWhoseNameBeginsAnEarlierRowUnderItsOwnRow()
        Using h As New Host()
            ' A refresh lists Markup's "Line" row, whose text begins with "L", above layer L.
            CreateRedLayer(h.Channel, "L", 1, 3)
            ' Making L current sends the next drawn entity onto L; it is drawn with the same
            ' command as Box, so its row also reads "Box".
            SetRedLayerSettings(h.Channel, "L", 0, "L")
            h.Draw(95)
            h.Ctl.RefreshList()
            ' Markup is closed, L toggled and Markup reopened; the refresh that follows must keep
            ' those states, leaving L collapsed.
            h.Click("Markup", x:=5)
            h.Click("L", x:=5)
            h.Click("Markup", x:=5)
            h.Ctl.RefreshList()
            Assert.Equal("+Default +Markup -Line -Box +Review -Circle -Note +L", h.Outline())
            ' Expanding L must put its Box row directly under L, not under the earlier row whose
            ' text also begins with "L".
            h.Click("L", x:=5)
            Assert.Equal("+Default +Markup -Line -Box +Review -Circle -Note +L -Box", h.Outline())
        End Using
    End Sub

    <Fact>
    Public Sub SelectsInTheDrawingOrFlashesAndFollowsTheDrawingSelection()
        Using h As New Host()
            Dim modeChanges As New List(Of Boolean)
            AddHandler h.Ctl.FL_SelectionModeChanged, Sub(s, onOff) modeChanges.Add(onOff)
            ' In edit mode a click selects the entity in the drawing, status 89 reads 1 and
            ' FL_SelectionModeChanged fires once with True.
            h.Click(h.Line)
            Assert.Equal({h.Line}, Selected(h.Channel))
            Assert.Equal(1, GetFLStatus(h.Channel, 89))
            Assert.Equal({True}, modeChanges)

            ' The pointer goes on to another row with no button down: no drag starts (one would hold the next
            ' click; a watchdog ends it), so the ctrl- or shift-click is the list's.
            Dim moved As New Threading.ManualResetEvent(False), dragged As Boolean
            ' A worker waits up to ten seconds for moved; if it is never set, it posts to the UI
            ' thread a call that flags dragged and ends that thread's message loop.
            Threading.ThreadPool.QueueUserWorkItem(
                Sub(o)
                    If Not moved.WaitOne(10000) Then h.List.BeginInvoke(New MethodInvoker(Sub()
                                                                                              dragged = True
                                                                                              Application.ExitThread()
                                                                                          End Sub))
                End Sub)
            Dim r = h.Row(h.Box).Bounds
            ' The move has no button down; Raise returns only after OnMouseMove and DoEvents, so
            ' moved is set right after unless a drag holds the call.
            Host.Raise(h.List, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 80, r.Top + r.Height \ 2, 0))
            moved.Set()
            Assert.False(dragged, "a drag started with no button down")

            ' A layer row selected with entity rows drops out; only the entities are selected.
            h.Click(h.Box, alsoSelected:={"Markup", h.Line})
            ' Markup, selected with the two entity rows, must drop out of the list selection,
            ' leaving Line then Box.
            Assert.Equal({h.Line, h.Box}, h.SelectedKeys())
            Assert.Equal({h.Line, h.Box}, Selected(h.Channel))

            ' Flag 0 with an empty tag list clears the drawing's selection; flag 1 selects the
            ' "|"-joined tags, and RefreshEntitySelection copies the result to the list.
            SelectRedlineEntitiesByTag(h.Channel, "", 0)
            SelectRedlineEntitiesByTag(h.Channel, h.Circle & "|" & h.Note, 1)
            h.Ctl.RefreshEntitySelection()
            Assert.Equal({h.Circle, h.Note}, h.SelectedKeys())
            SelectRedlineEntitiesByTag(h.Channel, "", 0)
            h.Ctl.RefreshEntitySelection()
            Assert.Empty(h.SelectedKeys())
        End Using
        ' Outside edit mode a click only selects the row: the drawing's selection and status 89
        ' stay untouched.
        Using h As New Host(editMode:=False)
            h.Click(h.Line)
            Assert.Empty(Selected(h.Channel))
            Assert.Equal(0, GetFLStatus(h.Channel, 89))
            Assert.Equal({h.Line}, h.SelectedKeys())
        End Using
    End Sub

    <Fact>
    Public Sub DeletesEntitiesAndGroupsWithOrWithoutTheirEntities()
        Using h As New Host()
            h.Click(h.Line)
            h.Ctl.btnDelete.PerformClick()
            Assert.Equal({h.Box, h.Circle, h.Note}, Tags(h.Channel))
            Assert.Equal("+Default +Markup -Box +Review -Circle -Note", h.Outline())

            ' Box is moved into a new Punch group through entity property 21, and the refresh
            ' makes the list show it.
            CreateRedlineGroup(h.Channel, "Punch", "bob", "", 0, 0)
            SetRedEntityProperties(h.Channel, h.Box, 21, "Punch", 0)
            h.Ctl.SortType = RedlineEntityControl.Sort_Type.ByCommentGroup
            h.Ctl.RefreshList()
            ' The first answer confirms deleting the group and the second decides whether its
            ' entities go too; here both Circle and Note are deleted.
            h.Dialogs.Answer(Yes, Yes)
            h.Click("Site Notes")
            h.Ctl.btnDelete.PerformClick()
            Assert.Equal({h.Box}, Tags(h.Channel))
            ' GroupProp answers Nothing when the engine call fails, as it does for a group that no
            ' longer exists.
            Assert.Null(GroupProp(h.Channel, "Site Notes", 2))

            h.Dialogs.Answer(Yes, No)
            h.Click("Punch")
            h.Ctl.btnDelete.PerformClick()
            Assert.Equal({h.Box}, Tags(h.Channel))
            ' Answering No keeps Box but clears its group name.
            Assert.Equal("", EntityProp(h.Channel, h.Box, 21))
            ' None had no entities, so it was shown collapsed, and stays so.
            Assert.Equal("+None", h.Outline())
            h.Click("None", x:=5)
            Assert.Equal("+None -Box", h.Outline())
            ' Four prompts in all: two for each group deleted.
            Assert.Equal(4, h.Dialogs.Shown.Count)
        End Using
    End Sub

    <Fact>
    Public Sub ZoomsToAnEntityOrAGroupWithMarginsAndNoneToExtents()
        Using h As New Host()
            ' Property 15 is parsed as four numbers used as min x, min y, max x, max y;
            ' Double.Parse uses the current culture.
            Dim b = EntityProp(h.Channel, h.Circle, 15).Split(","c).Select(AddressOf Double.Parse).ToArray()
            h.Click(h.Circle)
            h.Ctl.btnZoomTo.PerformClick()
            ' Entity zoom adds 3% per side: extents 10,20 to 30,40 give mx = my = 0.6 and a view
            ' of 9.4,19.4,30.6,40.6.
            Dim mx = (b(2) - b(0)) * 0.03, my = (b(3) - b(1)) * 0.03
            Assert.Equal({b(0) - mx, b(1) - my, b(2) + mx, b(3) + my}, View(h.Channel), New Tolerance())

            h.Ctl.SortType = RedlineEntityControl.Sort_Type.ByCommentGroup
            b = GroupProp(h.Channel, "Site Notes", 5).Split(","c).Select(AddressOf Double.Parse).ToArray()
            h.Click("Site Notes")
            h.Ctl.btnZoomTo.PerformClick()
            ' Zooming to a group adds 5% per side instead.
            mx = (b(2) - b(0)) * 0.05 : my = (b(3) - b(1)) * 0.05
            Assert.Equal({b(0) - mx, b(1) - my, b(2) + mx, b(3) + my}, View(h.Channel), New Tolerance())

            h.Click("None")
            h.Ctl.btnZoomTo.PerformClick()
            ' Zooming on None must show the whole drawing, 0,0 to 200,100 as written in Host's
            ' DXF.
            Assert.Equal({0.0, 0.0, 200.0, 100.0}, View(h.Channel), New Tolerance())
        End Using
    End Sub

    <Fact>
    Public Sub SetsCurrentRenamesAddsLayersAndTakesDroppedEntities()
        Using h As New Host()
            Dim current As New List(Of String)
            AddHandler h.Ctl.FL_CurrentLayerChanged, Sub(s, name) current.Add(name)
            ' Double-clicking a layer makes it current: reading setting 0 of layer "" answers the
            ' current name, and the event fires once.
            h.DoubleClick("Markup")
            Assert.Equal("Markup", LayerProp(h.Channel, "", 0))
            Assert.Equal({"Markup"}, current)

            h.Click("Markup", button:=MouseButtons.Right)
            h.Menu("cmRename")
            Assert.Equal("Markup", h.Editor().Text)
            h.Editor().Text = "Walls"
            ' Enter commits the edit, and the layer's entities follow the rename through property
            ' 9.
            Host.Raise(h.Editor(), "OnKeyUp", New KeyEventArgs(Keys.Enter))
            Assert.Equal("Walls", EntityProp(h.Channel, h.Line, 9))
            Assert.Equal("+Default +Walls -Line -Box +Review -Circle -Note", h.Outline())

            h.Click("Walls", button:=MouseButtons.Right)
            h.Menu("cmAddLayer")
            ' Adding a layer creates a visible "New Layer" straight away, which the editor then
            ' renames.
            Assert.Equal("1", LayerProp(h.Channel, "New Layer", 1))
            h.Editor().Text = "Notes"
            Host.Raise(h.Editor(), "OnKeyUp", New KeyEventArgs(Keys.Enter))
            Assert.Equal("1", LayerProp(h.Channel, "Notes", 2))

            h.Click(h.Line)
            h.DropOn("Review")
            Assert.Equal("Review", EntityProp(h.Channel, h.Line, 9))
            ' The dropped Line moves under Review, ahead of Circle and Note.
            Assert.Equal("+Default +Walls -Box +Review -Line -Circle -Note +Notes", h.Outline())
        End Using
    End Sub

    <Fact>
    Public Sub CreatesEditsRenamesGroupsAndMovesEntitiesIntoThem()
        Using h As New Host(sort:=RedlineEntityControl.Sort_Type.ByCommentGroup)
            Dim current As New List(Of String)
            AddHandler h.Ctl.FL_CurrentGroupChanged, Sub(s, name) current.Add(name)
            ' The action fills in the next form shown, and first checks it offers the Windows user
            ' name.
            h.Dialogs.Answer(New Action(Of Form)(
                Sub(f)
                    Dim c = CType(f, CommentForm)
                    Assert.Equal(Environment.UserName, c.txtUserName.Text)
                    c.txtCommentName.Text = "Punch List"
                    c.txtUserName.Text = "bob"
                    c.txtNotes.Text = "Fix it"
                    c.btnOK.PerformClick()
                End Sub))
            h.Click("Site Notes", button:=MouseButtons.Right)
            h.Menu("cmAddComment")
            Assert.Equal("bob", GroupProp(h.Channel, "Punch List", 2))
            Assert.Equal("Fix it", GroupProp(h.Channel, "Punch List", 3))
            h.DoubleClick("Punch List")
            Assert.Equal("Punch List", GroupProp(h.Channel, "", 0))
            Assert.Equal({"Punch List"}, current)

            ' The GroupsForm picks the target group, and every selected entity row is moved into
            ' it.
            h.Dialogs.Answer(New Action(Of Form)(
                Sub(f)
                    Dim g = CType(f, GroupsForm)
                    g.ListView1.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "Punch List").Selected = True
                    g.btnOK.PerformClick()
                End Sub))
            h.Click(h.Line, button:=MouseButtons.Right, alsoSelected:={h.Box})
            h.Menu("cmAddToComment")
            Assert.Equal("Punch List", EntityProp(h.Channel, h.Line, 21))
            Assert.Equal("Punch List", EntityProp(h.Channel, h.Box, 21))

            ' Editing the group's properties renames it, and its entities' group names follow.
            h.Dialogs.Answer(New Action(Of Form)(
                Sub(f)
                    Dim c = CType(f, CommentForm)
                    c.txtCommentName.Text = "Punch"
                    c.txtNotes.Text = "Done"
                    c.btnOK.PerformClick()
                End Sub))
            h.Click("Punch List", button:=MouseButtons.Right)
            h.Menu("cmCommentProperties")
            Assert.Equal("Done", GroupProp(h.Channel, "Punch", 3))
            Assert.Equal("Punch", EntityProp(h.Channel, h.Box, 21))

            h.Click("Punch", button:=MouseButtons.Right)
            h.Menu("cmRenameComment")
            h.Editor().Text = "Snags"
            Host.Raise(h.Editor(), "OnKeyUp", New KeyEventArgs(Keys.Enter))
            ' An inline rename keeps the group's user.
            Assert.Equal("bob", GroupProp(h.Channel, "Snags", 2))
            Assert.Equal("+Site Notes -Circle -Note +Snags -Line -Box +None", h.Outline())

            h.Click(h.Box)
            h.DropOn("Site Notes")
            Assert.Equal("Site Notes", EntityProp(h.Channel, h.Box, 21))
            Assert.Empty(h.Dialogs.Shown)
        End Using
    End Sub

    <Fact>
    Public Sub PaintsAGroupRowUnderAHijriCalendarCulture()
        Using h As New Host(sort:=RedlineEntityControl.Sort_Type.ByCommentGroup)
            Dim culture = Threading.Thread.CurrentThread.CurrentCulture
            ' An error box raised by the paint puts the culture back, so its own repaints do not raise more.
            h.Dialogs.Answer(New Action(Of Form)(Sub(f)
                                                     ' Restoring the culture before the error box paints
                                                     ' keeps its repaints from failing again; Cancel
                                                     ' closes the box.
                                                     Threading.Thread.CurrentThread.CurrentCulture = culture
                                                     f.DialogResult = DialogResult.Cancel
                                                 End Sub))
            Dim item = h.Row("Site Notes")
            Using b As New Bitmap(h.List.Width, h.List.Height), g = Graphics.FromImage(b)
                Try
                    ' ar-SA uses a Hijri calendar by default, so the group row's date is formatted
                    ' under it; OnDrawItem draws into an off-screen bitmap.
                    Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("ar-SA")
                    Host.Raise(h.List, "OnDrawItem", New DrawListViewItemEventArgs(g, item, item.Bounds, item.Index, 0))
                Finally
                    Threading.Thread.CurrentThread.CurrentCulture = culture
                End Try
            End Using
            ' An empty log shows the paint raised no error the control handled.
            Assert.Equal("", h.Errors)
        End Using
    End Sub

    <Fact>
    Public Sub EntityAndLayerPropertiesCommandsReachTheEngine()
        Using h As New Host()
            h.Click(h.Circle, button:=MouseButtons.Right)
            h.Menu("cmEntityProperties")
            ' Each properties command is checked only through the engine status it leaves behind.
            Assert.Equal(1403, GetFLStatus(h.Channel, 255))
            h.Click("Markup", button:=MouseButtons.Right)
            h.Menu("cmLayerProperties")
            Assert.Equal(102, GetFLStatus(h.Channel, 0))
        End Using
    End Sub

    <Fact>
    Public Sub DisplayEntityIsOfferedForEveryHiddenEntity()
        Using h As New Host()
            ' Markup is hidden in the engine directly, and the refresh picks that up.
            SetRedLayerSettings(h.Channel, "Markup", 1, "0")
            h.Ctl.RefreshList()
            h.Click(h.Circle, button:=MouseButtons.Right)
            ' Circle's layer is visible, so the Display Entity entry is hidden.
            Assert.False(h.Manager.GetItem("cmShowEntity").Visible)
            h.Click(h.Line, button:=MouseButtons.Right)
            ' For an entity on a hidden layer the entry is shown with its reason, and clicking it
            ' turns the layer back on.
            Assert.Equal("Display Entity (Layer is off)", h.Manager.GetItem("cmShowEntity").Text)
            h.Menu("cmShowEntity")
            Assert.Equal("1", LayerProp(h.Channel, "Markup", 1))
            Assert.True(CType(h.Row(h.Line).Tag, ListTreeItem).LayerIsVisible)
        End Using
    End Sub

    ''' <summary>
    ''' Tolerance makes the zoom assertions compare each coordinate within 0.001; GetHashCode
    ''' returns 0 for every value, so values Equals treats as equal never hash differently.
    ''' </summary>
    Private Class Tolerance
        Implements IEqualityComparer(Of Double)
        Public Overloads Function Equals(x As Double, y As Double) As Boolean Implements IEqualityComparer(Of Double).Equals
            Return Math.Abs(x - y) < 0.001
        End Function
        Public Overloads Function GetHashCode(obj As Double) As Integer Implements IEqualityComparer(Of Double).GetHashCode
            Return 0
        End Function
    End Class
End Class
