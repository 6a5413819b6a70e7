' Runs the form's deferred startup and handles a few main-menu and window events. A startup timer
' fires once, switches itself off and calls StartupDelayFunctions. That method builds the default
' menus and toolbars only when saved tool settings were not loaded, wires the theme tint picker
' and loads data and interface combos. It then either enters standby mode or schedules the first
' window to open through a second timer. When MDI tabs are on, the main menu draws a 16-pixel icon
' at its right edge, and a left click on that strip toggles a help tooltip. MeasureTextClass
' returns the pixel size of text, using either an off-screen Graphics or an auto-sizing label.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.IO 'to allow file create, etc

Imports System.Drawing.Drawing2D
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Collections
Imports DevComponents.DotNetBar.Events

Partial Public Class MainForm
    Inherits DevComponents.DotNetBar.Office2007Form

#Region " Windows Form Designer generated code "


#End Region


    Private Sub StartupDelayFunctions()
        Try

            ' The five default menus and toolbars are built here only when GetSavedToolSettings
            ' returns False, so a saved layout is never overwritten by the defaults.
            If Not GetSavedToolSettings() Then
                DebugOutput("StartupDelayFunctions: before GetSavedToolSettings")
                CreateToolbarTools()
                DebugOutput("StartupDelayFunctions: before CreateMainMenus")
                CreateMainMenus()
                DebugOutput("StartupDelayFunctions: before CreateFunctionToolbar")
                CreateFunctionToolbar()
                DebugOutput("StartupDelayFunctions: before CreateRedlineToolbar")
                CreateRedlineToolbar()
                DebugOutput("StartupDelayFunctions: before CreateLinkToolbar")
                CreateLinkToolbar()
            End If

            'setup any action toolbar controls
            Dim cpdd As ColorPickerDropDown = CType(DotNetBarManager1.GetItem("SetThemeTint"), ColorPickerDropDown)
            ' GetItem can return Nothing when the saved layout has no SetThemeTint item, so the
            ' preview, selection and expand handlers are attached only when the picker exists.
            If cpdd IsNot Nothing Then
                AddHandler cpdd.ColorPreview, AddressOf ColorPickerDropDown_ColorPreview
                AddHandler cpdd.SelectedColorChanged, AddressOf ColorPickerDropDown_SelectedColorChanged
                AddHandler cpdd.ExpandChange, AddressOf ColorPickerDropDown_ExpandChange
            End If

            DebugOutput("StartupDelayFunctions: before Data_Initialize")
            Data_Initialize()

            DebugOutput("StartupDelayFunctions: before SetToolbarVisibility")

            SetToolbarVisibility()
            DebugOutput("StartupDelayFunctions: before SetDockTabsVisibility")
            SetDockTabsVisibility()

            DockSite9.Visible = False   'hide until a control is docked there.

            DebugOutput("StartupDelayFunctions: before InitializeRedlineEntityToolBar")
            InitializeRedlineEntityToolBar()
            DebugOutput("StartupDelayFunctions: before ResetRedLinkToolStates")
            ResetRedLinkToolStates("DrawTool")
            ' Raised only after the toolbars, redline entity toolbar and tool states above are in
            ' place.
            MenuHasBeenCreated = True

            ' Reading Me.Handle makes WinForms create the window handle if it does not exist yet,
            ' and the MAPI object is bound to that handle.
            MapiObj = New MAPI(Me.Handle)

            DebugOutput("StartupDelayFunctions: before FillThemeCombo")
            FillThemeCombo()

            DebugOutput("StartupDelayFunctions: before FillInterfaceStyleCombo")
            FillInterfaceStyleCombo()

            ' The stealth flag is cleared so it affects only this one startup. The Exit Sub also
            ' skips hiding the splash form, resizing the status bar and applying form colors.
            If gVars.InStealthMode Then  'if we were started in stealth mode
                gVars.InStealthMode = False
                EnterStandByMode()
                Exit Sub
            Else
                If Not FirstFLWindowIsOpen Then 'if the window isn't already open, set a timer to open it.
                    DebugOutput("tmrStartupDelay_Tick: setting DelayedProcedure timer")
                    ' The window is not opened here. The procedure name is stored and the
                    ' procedure delay timer is started at 100 ms, so the open happens after this
                    ' method has returned.
                    gVars.DelayedProcedure = "OpenGalriNexWindow"
                    tmrProcedureDelay.Interval = 100
                    tmrProcedureDelay.Enabled = True
                    DebugOutput("tmrStartupDelay_Tick: after setting DelayedProcedure timer")
                End If
            End If

            If SplashFrm IsNot Nothing Then SplashFrm.Hide()

            StatusBar.ResizeAll()

            DebugOutput("tmrStartupDelay_Tick: before ChangeGalriNexColors")
            gVars.FormColors.ChangeGalriNexColors()
        Catch ex As Exception
            HandleError(True, ex, "", "StartupDelayFunctions")
        End Try


    End Sub

    Private Sub tmrStartupDelay_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrStartupDelay.Tick
        Try
            ' The timer is switched off before any other work, so the startup sequence runs only
            ' once, even if it throws and the error is handled below.
            DirectCast(sender, Timer).Enabled = False
            DebugOutput("in tmrStartupDelay_Tick ")

            StartupDelayFunctions()
        Catch ex As Exception
            HandleError(True, ex, "", "tmrStartupDelay_Tick")
        End Try
    End Sub

    Private Sub DockSite9_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub tbFiles_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbFiles.Click, tbLastViewed.Click

    End Sub

    Private Sub tbFiles_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbFiles.GotFocus

    End Sub

    Private Sub barNavigation_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles barNavigation.GotFocus

    End Sub

    Private Sub barNavigation_ItemClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles barNavigation.ItemClick

    End Sub

    Private Sub MainForm_ResizeBegin(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ResizeBegin
        DebugOutput("MainForm_ResizeBegin")
    End Sub

    Private Sub MainMenu_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MainMenu.MouseDown
        Try
            ' This hit test matches the 16-pixel image drawn in MainMenu_PostRender. For example,
            ' with a menu 600 pixels wide, only clicks with X greater than 584 count, and only
            ' with the left button while MDI tabs are in use.
            If gVars.UseMDITabs AndAlso e.Button = MouseButtons.Left AndAlso e.X > MainMenu.Width - 16 Then
                ' The tooltip is created on the first qualifying click and reused after that.
                If mSuperToolTip Is Nothing Then
                    mSuperToolTip = New DevComponents.DotNetBar.SuperTooltip()
                    With mSuperToolTip
                        .PositionBelowControl = False
                        .LicenseKey = "YOUR-DOTNETBAR-LICENSE-KEY"
                        .HoverDelayMultiplier = 3
                        .TooltipDuration = 20
                    End With
                End If
                ' A second click on the icon hides the visible tooltip instead of showing it
                ' again.
                If mSuperToolTip.IsTooltipVisible Then
                    mSuperToolTip.HideTooltip()
                Else
                    Dim sText As String = "Toolbars may be moved to any side of the interface or floated as separate windows.  "
                    sText &= "Click on the ""grab handle"" on the left side of the tool bar and drag the toolbar to the location desired." & vbCrLf & vbCrLf
                    sText &= "Dockable tab windows may be moved to any side of the interface, combined with any other tabs or floated as separate windows.  "
                    sText &= "Click on the caption bar of the window and drag to move all tabs together.  "
                    sText &= "Click on the individual tab you wish to move and drag to the desired location." & vbCrLf & vbCrLf
                    sText &= "Select the Save Options command under the Options menu to save for future sessions."
                    Dim stInfo As New SuperTooltipInfo()
                    stInfo.HeaderVisible = True
                    stInfo.HeaderText = "Interface Help"
                    stInfo.BodyText = sText
                    stInfo.CustomSize = New Size(250, 250)
                    mSuperToolTip.SetSuperTooltip(Me, stInfo)
                    ' The tooltip is attached to the form and shown at the cursor's screen
                    ' position, with the fixed 250 by 250 size set above.
                    mSuperToolTip.ShowTooltip(Me, Cursor.Position)
                End If
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "MainMenu_MouseDown")
        End Try
    End Sub

    Private Sub MainMenu_PostRender(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.RenderBarEventArgs) Handles MainMenu.PostRender
        DebugOutput("MainMenu_PostRender: gVars.UseMDITabs = " & gVars.UseMDITabs.ToString())
        If gVars.UseMDITabs Then
            ' Image 115 is drawn 16 pixels in from the bar's right edge and 2 pixels below its
            ' top, which is the area MainMenu_MouseDown tests for clicks.
            e.Graphics.DrawImage(Ilist_Buttons.Images(115), e.Bounds.Right - 16, e.Bounds.Top + 2)
        End If
    End Sub

    Private Sub MainForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        DebugOutput("MainForm_FormClosed")
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        DebugOutput("MainForm_FormClosing")
    End Sub

    Private Sub StatusBar1_ItemClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles StatusBar1.ItemClick

    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

    End Sub

End Class

''' <summary>
''' Measures how big a string will be on screen, keeping one Graphics and one label alive for
''' repeated calls.
''' </summary>
Public Class MeasureTextClass
    Private mBitmap As Bitmap
    Private mlabel As Label
    Private gr As Graphics


    Public Sub New()
        ' The bitmap only supplies a Graphics to measure with. Its 20 by 100 size does not limit
        ' how large a measured string can be.
        mBitmap = New Bitmap(20, 100)
        gr = Graphics.FromImage(mBitmap)

        mlabel = New Label
        mlabel.AutoSize = True

    End Sub

    Public Function MeasureString(ByVal ThisString As String, ByVal ThisFont As Font) As Size

        ' In VB, a Nothing string compares equal to "", so both Nothing and an empty string return
        ' 0 by 0 without measuring.
        If ThisString = "" Then
            MeasureString = New Size(0, 0)
        Else
            Dim dimensions As SizeF = gr.MeasureString(ThisString, ThisFont)
            ' Each dimension has 0.5 added before CInt converts it. For example, a width of 12.6
            ' becomes 13.1 and then 13.
            MeasureString = New Size(CInt(dimensions.Width + 0.5), CInt(dimensions.Height + 0.5))
        End If


    End Function

    ''' <summary>
    ''' The caller's font and the text are copied onto the private auto-sizing label, and the
    ''' label's resulting size is returned. That size includes label layout, so it can differ from
    ''' the Graphics overload for the same text.
    ''' </summary>
    Public Function MeasureString(ByVal ThisString As String, ByVal Thislabel As Label) As Size
        mlabel.Font = Thislabel.Font
        mlabel.Text = ThisString

        Return New Size(mlabel.Width, mlabel.Height)

    End Function


End Class
