' Handles the main window's lifecycle and docking-UI events, passing them into shared state in
' gVars and into helpers such as ViewFile, ToolClicked and EnterStandByMode. Load builds the
' status bar and layout. The first Activated, while FirstActivate is True, starts the startup
' timer, shows the splash dialog and installs the key message filter. Closing either cancels the
' close and enters standby or shuts the application down. DotNetBarManager1 handlers record the
' active tab in gVars.ActiveTabName, which the mouse-wheel and Enter-key handlers read, and they
' size or align bars as they dock, undock or close. tmrProcedureDelay runs deferred work named in
' gVars.DelayedProcedure.
Option Strict Off
Option Explicit On 

Imports FL15.ManagedWindowsApi.Win32
Imports windowHandler = IxriVio.API.windowHandler
Imports DevComponents.DotNetBar

Partial Public Class MainForm
    Inherits DevComponents.DotNetBar.Office2007Form

    '***************************************************************
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' A message number of 17 triggers CloseApplication before default processing. Every
        ' message, including that one, still falls through to MyBase.WndProc below.
        If m.Msg = 17 Then
            DebugOutput("MainForm WndProc: " & m.Msg.ToString)
            CloseApplication()
        End If

        ' Must stay outside the If so the form keeps its normal message handling for all other
        ' messages.
        MyBase.WndProc(m)
    End Sub
    '*****************************************************************
    Private Sub MainForm_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        ' Cleared on every deactivation and set again in MainForm_Activated, so AppIsActive
        ' follows window focus.
        AppIsActive = False
    End Sub
    '*****************************************************************
    Private Sub MainForm_HandleDestroyed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.HandleDestroyed
        DebugOutput("MainForm_HandleDestroyed")
    End Sub
    '*****************************************************************
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            ' The document bar is created first, before the status bar and window sizing set up
            ' the rest of the layout.
            BarUtilities.CreateDocumentBar()

            EnableGlass = gVars.UseWindowsGlassForForms

            StatusBar = New StatusBarHandler(StatusBar1)

            ' The StatusBarHandler must exist before its properties are set. Under Option Strict
            ' Off the stored value is converted to Boolean, so 0 hides the bar and any other
            ' value, including the default 1, shows it.
            StatusBar.Visible = FLUser.ReadInt("StatusBarOn", 1)
            StatusBar.DisplayCoordinates = gVars.CoordinatesOn

            ' Sizing runs after the status bar visibility is known, since that bar occupies part
            ' of the client area.
            SizeMainForm()

            FL_Wind_Collection.UseMDITabs = gVars.UseMDITabs

            ' Delays are in milliseconds: a tip appears after 1 second, hides after 2 seconds, and
            ' ShowAlways lets tips show even when the form is inactive.
            ToolTip1.ShowAlways = True
            ToolTip1.ReshowDelay = 3000
            ToolTip1.InitialDelay = 1000
            ToolTip1.AutoPopDelay = 2000

        Catch ex As Exception
            ' Any failure during setup is reported through HandleError and the load continues, so
            ' a partly initialised form can still be shown.
            HandleError(True, ex, "", "MainForm_Load")
        End Try

    End Sub
    '*****************************************************************
    Private Sub MainForm_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated

        Try

            ' Cleared on every activation, not just the first, so any later code that checks
            ' InFormLoad sees loading as finished.
            InFormLoad = False

            DebugOutput("In form Activated: FirstActivate = " & FirstActivate.ToString)

            AppIsActive = True

            ' The startup block runs only while FirstActivate is True.
            If FirstActivate Then
                ' Cleared before ShowDialog below, because closing the modal splash reactivates
                ' this form; without this the startup block would run again and add a second
                ' message filter.
                FirstActivate = False

                ' Starts the startup-delay timer even if the form is about to be hidden or put
                ' into standby.
                tmrStartupDelay.Enabled = True

                ' Stealth mode takes priority over standby; standby is entered only for a network
                ' setup with standby enabled whose login has not succeeded.
                If gVars.InStealthMode Then
                    DebugOutput("form Activated: gVars.InStealthMode = True, hiding form")
                    Hide()
                ElseIf gVars.IsNetwork And gVars.UseStandbyMode And Not gVars.LoginSuccessful Then
                    DebugOutput("form Activated: gVars.IsNetwork = True And gVars.UseStandbyMode = True And gVars.LoginSuccessful = False, going into standby mode")
                    EnterStandByMode()
                End If

                Dim splashForm As New AboutForm
                ' ShowDialog blocks here until the splash is closed, so the message filter is
                ' installed only afterwards.
                splashForm.ShowDialog()

                Dim MFilter As New MessageFilterClass
                ' The filter is registered application-wide, so KeyDown and KeyUp fire for
                ' keyboard messages before they reach any form or control.
                Application.AddMessageFilter(MFilter)

                AddHandler MFilter.KeyDown, AddressOf MessageFilter_KeyDown
                AddHandler MFilter.KeyUp, AddressOf MessageFilter_KeyUp

            End If

        Catch ex As Exception
            HandleError(True, ex, "", "Form1.Form1_Activated")
        End Try

    End Sub
    '******************************************************************
    Private Sub MainForm_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        Try
            'cleanup / close associated resources here.
            DebugOutput("in Form1.Closing")

            ' Once the application has been marked closed, the close proceeds without saving
            ' settings again or re-entering standby.
            If gVars.AppIsClosed Then Exit Sub

            ' Turned off first so that windows closing during shutdown do not cause a new one to
            ' be opened.
            FL_Wind_Collection.OpenWindowWhenLastWindowIsClosed = False

            If Not ThumbNailObj Is Nothing AndAlso ThumbNailObj.IsVisible Then
                ThumbNailObj.Close()
                ' Lets the thumbnail window process its close before settings are saved.
                Application.DoEvents()
            End If

            ' Settings are saved on both paths, whether the form then goes to standby or shuts
            ' down.
            SaveSettingsOnExit()

            ' And and AndAlso share precedence and group left to right, so
            ' AnotherInstanceIsRunning is checked only when standby is enabled and not already
            ' active.
            If gVars.UseStandbyMode And Not gVars.InStandbyMode AndAlso Not MsgWindow.AnotherInstanceIsRunning Then
                ' Cancelling keeps the form alive; the close request becomes a switch into
                ' standby.
                eventArgs.Cancel = True
                DebugOutput("Form1.Closing: EnterStandByMode")
                EnterStandByMode()
                Exit Sub
            Else

                ' The tray icon is hidden before shutdown so it does not stay in the notification
                ' area.
                NotifyIcon1.Visible = False

                If IR_Form IsNot Nothing Then
                    ' IR_Form is created lazily by NotifyIcon1_MouseUp, so it may still be Nothing
                    ' here.
                    IR_Form.Close()
                End If

                CloseApplication()

            End If

            ' Not reached on the standby path, which exits early.
            DebugOutput("finished Form1.Closing")

        Catch ex As Exception
            HandleError(True, ex, "", "Form1_Closing")
        End Try

    End Sub
    '******************************************************************
    Private Sub MainForm_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed
        'should never get here

        DebugOutput("in Form1.Closed")

    End Sub
    '*****************************************************************
    Private Sub MainForm_MouseWheel(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel

        ' The wheel delta, typically plus or minus 120 per notch, is passed on only when the
        ' Preview tab is the tracked active tab; otherwise the event is ignored.
        If gVars.ActiveTabName = "tbPreview" Then
            PreviewObj.Scroll(eventArgs.Delta)
        End If

    End Sub
    '*****************************************************************
    Private Sub MainForm_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' Only Enter is acted on; every other key falls to the empty Case Else.
        Dim KeyCode As System.Windows.Forms.Keys = eventArgs.KeyCode
        Select Case KeyCode

            Case System.Windows.Forms.Keys.Enter
                'to open only the selected item!
                If gVars.ActiveTabName = "tbLastViewed" Then
                    If Not LastViewedObj Is Nothing Then
                        If LastViewedObj.SelectedItems.Count = 1 Then
                            ' One selection uses the single-path overload with the window choice
                            ' left to NW_Decide.
                            ViewFile(LastViewedObj.SelectedItems(0).FullPath, VT.VT_FLD, NEW_WINDOW.NW_Decide, "")
                        ElseIf LastViewedObj.SelectedItems.Count > 1 Then
                            ' The array is declared with upper bound Count, giving Count + 1
                            ' slots; the loop fills indices 1 to Count and leaves index 0 empty.
                            ' With 3 items selected, slots 1, 2 and 3 receive the paths.
                            Dim tFileArray(LastViewedObj.SelectedItems.Count) As String
                            For i As Integer = 0 To LastViewedObj.SelectedItems.Count - 1
                                tFileArray(i + 1) = LastViewedObj.SelectedItems(i).FullPath
                            Next
                            ViewFile(tFileArray, VT.VT_FLD)
                        End If
                        ' Set whenever LastViewedObj exists, even with zero selected items, so
                        ' Enter is consumed on this tab.
                        eventArgs.Handled = True
                    End If
                End If

            Case Else

        End Select

    End Sub
    '*********************************************************************
    Private Sub DotNetBarManager1_ActiveDockContainerChanged(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.ActiveDockContainerChangedEventArgs) Handles DotNetBarManager1.ActiveDockContainerChanged
        ' Events fired while a tool layout definition is loading are ignored, as are events
        ' without a sender or item.
        If sender Is Nothing Then Exit Sub
        If LoadingToolDefinition Then Exit Sub
        If e.Item Is Nothing Then Exit Sub

        DebugOutput("ActiveDockContainerChanged: " & e.Item.Name & ", IsActive = " & e.IsActive.ToString)

        ' Only activations update the tracked tab; deactivations are logged but ignored.
        ' tbOverLook is excluded so that focusing it keeps the previous tab name for the wheel and
        ' Enter-key handlers.
        If e.IsActive And e.Item.Name <> "tbOverLook" Then
            gVars.ActiveTabName = e.Item.Name

        End If

    End Sub
    '*********************************************************************
    Private Sub DotNetBarManager1_BarClosing(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.BarClosingEventArgs) Handles DotNetBarManager1.BarClosing
        Dim tBar As DevComponents.DotNetBar.Bar = sender

        ' Any bar closing refreshes the OverLook button; the close itself is not cancelled.
        SetOverLookButtonStatus()

    End Sub
    '*********************************************************************
    Private Sub DotNetBarManager1_BarDock(ByVal sender As Object, ByVal e As System.EventArgs) Handles DotNetBarManager1.BarDock
        Try
            If sender Is Nothing Then Exit Sub
            If LoadingToolDefinition Then Exit Sub
            Dim tBar As DevComponents.DotNetBar.Bar = sender

            ' Bars whose Tag is set keep their current tab alignment. For the rest, the tab strip
            ' is placed on the same side the bar docked to; other dock sides fall through
            ' unchanged.
            If tBar.Tag Is Nothing Then
                'need to set Tag of tbar to True in DotNetBarManager1_BarUndock
                'this code should over-ride what is set in the xml file

                Select Case tBar.DockSide
                    Case eDockSide.Left
                        tBar.DockTabAlignment = eTabStripAlignment.Left
                    Case eDockSide.Right
                        tBar.DockTabAlignment = eTabStripAlignment.Right
                    Case eDockSide.Top
                        tBar.DockTabAlignment = eTabStripAlignment.Top
                    Case eDockSide.Bottom
                        tBar.DockTabAlignment = eTabStripAlignment.Bottom

                End Select

            End If

            Select Case tBar.Name
                Case "tbGroups"
                    If Not GroupsObj Is Nothing Then
                        ' Docking the Groups bar resets its file-list share to 65 percent.
                        GroupsObj.FileListPercentage = 0.65
                    End If
                Case Else
                    'do nothing


            End Select

        Catch ex As Exception
            HandleError(True, ex, "", "DotNetBarManager1_BarDock")
        End Try

    End Sub
    '**********************************************************************************
    Private Sub DotNetBarManager1_BarTearOff(ByVal sender As Object, ByVal e As System.EventArgs) Handles DotNetBarManager1.BarTearOff
        Try
            Dim tBar As Bar = CType(sender, Bar)

            ' Bars named with a "doc" prefix are counted separately from tool windows in the usage
            ' tracking.
            If tBar.Name.StartsWith("doc") Then
                'should never get here - deadly, used tBar = to replace Docked bar with UnDocked bar
                gVars.FLUseTracking.Doc_TearOff += 1
            Else
                gVars.FLUseTracking.TW_TearOff += 1
                ' Torn-off tool windows are locked against customising and get the shared
                ' bar_MouseUp handler.
                tBar.CanCustomize = False
                AddHandler tBar.MouseUp, AddressOf bar_MouseUp
            End If

        Catch ex As Exception
            HandleError(True, ex, "", "DotNetBarManager1_BarTearOff")
        End Try

    End Sub
    '*********************************************************************
    Private Sub DotNetBarManager1_BarUndock(ByVal sender As Object, ByVal e As System.EventArgs) Handles DotNetBarManager1.BarUndock
        Try
            If sender Is Nothing Then Exit Sub
            If LoadingToolDefinition Then Exit Sub

            Dim tBar As Bar = CType(sender, Bar)

            ' Every floating bar is locked against customising before it is resized.
            tBar.CanCustomize = False

            ' Each known tool window gets a fixed floating size in pixels, then RecalcLayout so
            ' its contents fit. Unnamed bars keep whatever size they had.
            Select Case tBar.Name
                Case "tbGroups"
                    If Not GroupsObj Is Nothing Then
                        ' tbGroups is resized only when GroupsObj exists, and its file-list share
                        ' is reset to the same 65 percent used on docking.
                        tBar.Size = New Size(190, 270)
                        tBar.RecalcLayout()
                        GroupsObj.FileListPercentage = 0.65

                    End If
                Case "tbLayers"
                    tBar.Size = New Size(205, 270)
                    tBar.RecalcLayout()
                Case "tbFiles"
                    tBar.Size = New Size(190, 270)
                    tBar.RecalcLayout()
                Case "tbLastViewed"
                    tBar.Size = New Size(190, 270)
                    tBar.RecalcLayout()
                Case "tbPreview"
                    tBar.Size = New Size(300, 400)
                    tBar.RecalcLayout()
                Case "tbViews"
                    tBar.Size = New Size(190, 250)
                    tBar.RecalcLayout()
                Case "tbRedlineEntities"
                    tBar.Size = New Size(190, 250)
                    tBar.RecalcLayout()
                Case "tbSymbols"
                    tBar.Size = New Size(190, 250)
                    tBar.RecalcLayout()
                Case "tbOverLook"
                    tBar.Size = New Size(250, 400)
                    tBar.RecalcLayout()
                Case Else
                    'do nothing

            End Select

        Catch ex As Exception
            HandleError(True, ex, "", "DotNetBarManager1_BarUndock")
        End Try

    End Sub
    '*********************************************************************
    Private Sub DotNetBarManager1_BeforeDockTabDisplay(ByVal sender As Object, ByVal e As System.EventArgs) Handles DotNetBarManager1.BeforeDockTabDisplay

    End Sub
    '*********************************************************************
    Private Sub DotNetBarManager1_DefinitionLoaded(ByVal sender As Object, ByVal e As System.EventArgs) Handles DotNetBarManager1.DefinitionLoaded
        Dim tDockContainerItem As DockContainerItem
        Dim tComboItem As ComboBoxItem
        Dim tBar As Bar

        Try
            ' Runs after a layout definition loads. Each of the nine named tool windows is made
            ' closeable; the CType of a missing item gives Nothing, so absent items are skipped.
            tDockContainerItem = CType(DotNetBarManager1.GetItem("tbFiles"), DockContainerItem)
            If Not tDockContainerItem Is Nothing Then
                tDockContainerItem.CanClose = eDockContainerClose.Yes
            End If
            tDockContainerItem = CType(DotNetBarManager1.GetItem("tbLastViewed"), DockContainerItem)
            If Not tDockContainerItem Is Nothing Then
                tDockContainerItem.CanClose = eDockContainerClose.Yes
            End If
            tDockContainerItem = CType(DotNetBarManager1.GetItem("tbGroups"), DockContainerItem)
            If Not tDockContainerItem Is Nothing Then
                tDockContainerItem.CanClose = eDockContainerClose.Yes
            End If
            tDockContainerItem = CType(DotNetBarManager1.GetItem("tbPreview"), DockContainerItem)
            If Not tDockContainerItem Is Nothing Then
                tDockContainerItem.CanClose = eDockContainerClose.Yes
            End If
            tDockContainerItem = CType(DotNetBarManager1.GetItem("tbViews"), DockContainerItem)
            If Not tDockContainerItem Is Nothing Then
                tDockContainerItem.CanClose = eDockContainerClose.Yes
            End If
            tDockContainerItem = CType(DotNetBarManager1.GetItem("tbLayers"), DockContainerItem)
            If Not tDockContainerItem Is Nothing Then
                tDockContainerItem.CanClose = eDockContainerClose.Yes
            End If
            tDockContainerItem = CType(DotNetBarManager1.GetItem("tbRedlineEntities"), DockContainerItem)
            If Not tDockContainerItem Is Nothing Then
                tDockContainerItem.CanClose = eDockContainerClose.Yes
            End If
            tDockContainerItem = CType(DotNetBarManager1.GetItem("tbSymbols"), DockContainerItem)
            If Not tDockContainerItem Is Nothing Then
                tDockContainerItem.CanClose = eDockContainerClose.Yes
            End If
            tDockContainerItem = CType(DotNetBarManager1.GetItem("tbOverLook"), DockContainerItem)
            If Not tDockContainerItem Is Nothing Then
                tDockContainerItem.CanClose = eDockContainerClose.Yes
            End If

            ' Combo captions are set in code after the definition loads.
            tComboItem = CType(DotNetBarManager1.GetItem("cboInterfaceStyle"), ComboBoxItem)
            If Not tComboItem Is Nothing Then
                tComboItem.Caption = "Interface Style:"
            End If

            tComboItem = CType(DotNetBarManager1.GetItem("cboThemes"), ComboBoxItem)
            If Not tComboItem Is Nothing Then
                tComboItem.Caption = "Themes:"
            End If

            tBar = DotNetBarManager1.Bars.Item("MainMenu")
            ' Keeps a direct reference to the main menu bar from the loaded definition.
            MainMenu = tBar

        Catch ex As Exception
            HandleError(True, ex, "", "DotNetBarManager1_DefinitionLoaded")
        End Try

    End Sub
    '*********************************************************************
    Private Sub DotNetBarManager1_DockTabChange(ByVal sender As Object, ByVal e As DockTabChangeEventArgs) Handles DotNetBarManager1.DockTabChange
        'found that in NewTabCreated, cannot call into tools at this time ??? else tabs do not show
        'should now be fixed

        If e Is Nothing Then Exit Sub
        ' Tab changes are ignored while a tool definition is loading or when there is no new tab.
        If sender Is Nothing Then Exit Sub
        If LoadingToolDefinition Then Exit Sub
        If e.NewTab Is Nothing Then Exit Sub

        Try

            ' The new tab is shown before OldTab is checked, so the first tab change, which has no
            ' previous tab, still displays its content.
            DockTabShowNewTab(e.NewTab.Name)

            ' Needed for the Preview check below, since e.OldTab.Name would fail on Nothing.
            If e.OldTab Is Nothing Then Exit Sub

            'This snipit of code allows the Group/Files to be displayed in the preview tab
            If e.OldTab.Name = "tbPreview" Then
                If Not PreviewObj Is Nothing AndAlso Not DirPanel Is Nothing Then
                    ' Leaving Preview copies its selection back to DirPanel, so both views show
                    ' the same selected items; it runs only when both objects exist.
                    DirPanel.SelectedIndexes = PreviewObj.SelectedIndexes
                End If
            End If

        Catch ex As Exception
            HandleError(True, ex, "", "DotNetBarManager1_DockTabChange")
        End Try

    End Sub
    '*********************************************************************
    Private Sub DotNetBarManager1_DockTabClosed(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.DockTabClosingEventArgs) Handles DotNetBarManager1.DockTabClosed
        ' Closing a tool tab clears its matching gVars flag. tbRedlineEntities has no flag, and
        ' unknown names do nothing.
        Select Case e.DockContainerItem.Name
            Case "tbOverLook"
                gVars.UseOverLookTab = False
                ' OverLook also refreshes its button so the button reflects that the tab is now
                ' closed.
                SetOverLookButtonStatus()

            Case "tbFiles"
                gVars.UseFilesTab = False

            Case "tbLastViewed"
                gVars.UseLastViewedTab = False

            Case "tbGroups"
                gVars.UseGroupsTab = False

            Case "tbLayers"
                gVars.UseLayersTab = False

            Case "tbPreview"
                gVars.UsePreviewTab = False

            Case "tbViews"
                gVars.UseViewsTab = False

            Case "tbRedlineEntities"

            Case "tbSymbols"
                gVars.UseSymbolsTab = False
            Case Else

        End Select
    End Sub
    '*********************************************************************
    Private Sub DotNetBarManager1_EndUserCustomize(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.EndUserCustomizeEventArgs) Handles DotNetBarManager1.EndUserCustomize
        ' Only counts customisation for usage tracking; the customisation itself is not changed.
        gVars.FLUseTracking.ToolBarCustomize += 1
    End Sub
    '*********************************************************************
    Private Sub DotNetBarManager1_ExpandedChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles DotNetBarManager1.ExpandedChange
        ' The exact runtime type name is compared, so only plain ButtonItem senders match. The
        ' drop-down is prepared only when the item expands, not when it collapses.
        If sender.GetType.ToString = "DevComponents.DotNetBar.ButtonItem" Then
            Dim itmThis As DevComponents.DotNetBar.ButtonItem = CType(sender, DevComponents.DotNetBar.ButtonItem)
            If itmThis.Expanded Then
                ToolDropDown(itmThis)
            End If
        End If
    End Sub
    '*********************************************************************
    Private Sub DotNetBarManager1_ItemClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DotNetBarManager1.ItemClick
        Try
            ' Buttons go to ToolClicked. Combos go to ComboToolValueChanged, except cboBackColor,
            ' which ItemTextChanged handles instead, so one change does not fire twice.
            If sender.GetType.ToString = "DevComponents.DotNetBar.ButtonItem" Then
                Dim itmThis As DevComponents.DotNetBar.ButtonItem = CType(sender, DevComponents.DotNetBar.ButtonItem)
                DebugOutput("Item Click: " & itmThis.GlobalName)
                ToolClicked(itmThis)
            ElseIf sender.GetType.ToString = "DevComponents.DotNetBar.ComboBoxItem" Then
                Dim itmThis As DevComponents.DotNetBar.ComboBoxItem = CType(sender, DevComponents.DotNetBar.ComboBoxItem)
                If itmThis.GlobalName <> "cboBackColor" Then
                    ComboToolValueChanged(itmThis)
                End If
            End If

        Catch ex As Exception
            HandleError(True, ex, "", "DotNetBarManager1_ItemClick")
        End Try

    End Sub
    '*********************************************************************
    Private Sub DotNetBarManager1_ItemTextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DotNetBarManager1.ItemTextChanged
        ' Only cboBackColor reacts to text changes; this pairs with its exclusion in ItemClick.
        Dim itmThis As DevComponents.DotNetBar.BaseItem = CType(sender, DevComponents.DotNetBar.BaseItem)
        Select Case itmThis.GlobalName
            Case "cboBackColor"
                ComboToolValueChanged(CType(itmThis, ComboBoxItem))
            Case Else
                'do nothing
        End Select
    End Sub
    '*********************************************************************
    Private Sub DotNetBarManager1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DotNetBarManager1.LostFocus
        Try
            ' Text box tools commit their value when they lose focus rather than on each
            ' keystroke.
            If sender.GetType.ToString = "DevComponents.DotNetBar.TextBoxItem" Then 'my version of textbox
                TextToolValueChanged(CType(sender, DevComponents.DotNetBar.TextBoxItem))
            ElseIf sender.GetType.ToString = "DevComponents.DotNetBar.ComboBoxItem" Then
                Dim itmThis As DevComponents.DotNetBar.ComboBoxItem = CType(sender, DevComponents.DotNetBar.ComboBoxItem)
                ' The line-width combo also commits on focus loss, so a typed width is applied
                ' without a click.
                If itmThis.GlobalName = "ID_RE_LineWidth" Then
                    ComboToolValueChanged(itmThis)
                End If
            End If

        Catch ex As Exception
            HandleError(True, ex, "", "DotNetBarManager1_LostFocus")
        End Try

    End Sub
    '*********************************************************************
    Private Sub DotNetBarManager1_PopupShowing(ByVal sender As Object, ByVal e As System.EventArgs) Handles DotNetBarManager1.PopupShowing
        Try
            ' While IncmDockBarPopUp is set, popup events are ignored so building that popup does
            ' not re-enter this handler.
            If IncmDockBarPopUp Then Exit Sub       'to prevent recursive loop

            ' MenuExpanded is called before the popup appears, so menu item states are current
            ' when shown.
            If sender.GetType.ToString = "DevComponents.DotNetBar.ButtonItem" Then
                Dim itmThis As DevComponents.DotNetBar.ButtonItem = CType(sender, DevComponents.DotNetBar.ButtonItem)
                'Enable/Disable menu items here
                MenuExpanded(itmThis)
            End If

        Catch ex As Exception
            HandleError(True, ex, "", "DotNetBarManager1_PopupShowing")
        End Try

    End Sub
    '*********************************************************************
    Private Sub DotNetBarManager1_UserCustomize(ByVal sender As Object, ByVal e As System.EventArgs) Handles DotNetBarManager1.UserCustomize
    End Sub
    '*********************************************************************
    Private Sub StatusBar1_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles StatusBar1.Resize
        ' Resizing is skipped until the first activation has run and the StatusBarHandler created
        ' in MainForm_Load exists.
        If Not FirstActivate AndAlso Not StatusBar Is Nothing Then
            StatusBar.ResizeAll()
        End If
    End Sub
    '*********************************************************************
    Private Sub NotifyIcon1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseUp
        Try

            ' Left click restores the window from standby unless a restore is already in progress,
            ' then activates the form.
            If e.Button = Windows.Forms.MouseButtons.Left Then
                'restore FL window if entering standby mode
                If RestoringFromStandby Then Exit Sub

                RestoreFLFromStandby()

                Activate()

            ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
                ' The quick-response form is created on first use and then reused. MainForm_Closing
                ' closes it.
                If IR_Form Is Nothing Then
                    IR_Form = New InstantResponseForm
                End If

                ' Manual start position stops Show from moving the form to a default location.
                IR_Form.StartPosition = FormStartPosition.Manual

                IR_Form.Show()
                ' SetForegroundWindow brings the quick-response form in front of other
                ' applications when it is opened from the tray icon.
                SetForegroundWindow(IR_Form.Handle)
            End If

        Catch ex As Exception
            HandleError(True, ex, "", "NotifyIcon1_MouseUp")
        End Try

    End Sub
    '*********************************************************************
    Private Sub tmrProcedureDelay_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tmrProcedureDelay.Tick
        Try
            ' The timer is disabled first so each tick runs once. Any retry must re-enable it
            ' explicitly.
            tmrProcedureDelay.Enabled = False

            DebugOutput("in tmrProcedureDelay_Tick, gVars.DelayedProcedure = " & gVars.DelayedProcedure)

            'put code here to be run after a delay
            If gVars.DelayedProcedure = "OpenGalriNexWindow" Then
                DebugOutput("in tmrProcedureDelay_Tick: OpenGalriNexWindow")

                ' The form connection is retried on later ticks. With the counter starting at 0,
                ' failures 1 to 3 re-enable the timer, and the fourth raises the count to 4, which
                ' reports an error and leaves the timer off.
                If Not FL_Wind_Collection.ConnectToForm(frmMain, frmMain.DotNetBarManager1, frmMain.DockSite9) Then
                    DebugOutput("tmrProcedureDelay_Tick: FL_Wind_Collection.ConnectToForm = False")
                    mProcedureDelayCount += 1
                    If mProcedureDelayCount > 3 Then
                        HandleError(True, Nothing, "Could not Connect To Form!", "tmrProcedureDelay_Tick")
                        Exit Sub
                    End If

                    tmrProcedureDelay.Enabled = True
                    DebugOutput("tmrProcedureDelay_Tick: reset tmrProcedureDelay")
                    Exit Sub
                End If

                ' Cleared only after a successful connect, so retries keep the same pending
                ' procedure. Clearing it also stops the DocTabStripCreated check below from
                ' matching in this tick.
                gVars.DelayedProcedure = ""

                Dim iID As Integer = OpenGalriNexWindow(False)
                ' A positive ID means the window opened. Command-line files are held in indices 1
                ' to UBound, with index 0 unused, and ReDim to a single slot empties the list
                ' afterwards.
                If iID > 0 Then
                    'when a file is passed in, it will be displayed here
                    If UBound(gListOfFiles) > 0 Then
                        For i As Integer = 1 To UBound(gListOfFiles)
                            ViewFile(gListOfFiles(i), VT.VT_CMDLINE, NEW_WINDOW.NW_Decide, "")
                        Next
                    End If
                    ReDim gListOfFiles(0)

                    ' After the files are shown, tool states, the background colour list and
                    ' window focus are refreshed, and the first window is marked open.
                    UpdateToolStatus(TOOL_GROUP.ALL)

                    CreateBackgroundColorList()

                    BringWindowToFront()

                    FirstFLWindowIsOpen = True

                ElseIf gVars.UseStandbyMode And iID = -10 Then
                    'opening window failed, try to get into standby
                    DebugOutput("tmrProcedureDelay_Tick, failed to open window, entering standby")
                    ' A result of -10 goes to standby only when standby mode is enabled; otherwise
                    ' it falls to CloseApplication.
                    EnterStandByMode()
                Else
                    ' This is reached for any other result of zero or less.
                    CloseApplication()
                End If
            End If

            If gVars.DelayedProcedure = "DocTabStripCreated" Then
                ' A separate deferred request that registers the document tab strip events once
                ' the strip exists.
                FL_Wind_Collection.RegisterDocTabstripEvents()
            End If

        Catch ex As Exception
            HandleError(True, ex, "", "tmrProcedureDelay_Tick")
        End Try

    End Sub
    '*********************************************************************
End Class
