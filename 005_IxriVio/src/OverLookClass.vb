' Hosts an externally drawn overlook view inside a parent control and adds a strip of buttons for
' zooming, restoring and setting reticle options. A fill panel's window handle and bounds go to
' OpenEmbeddedOverLookWindow. The reticle style and two colors are kept in fields, and each
' property setter calls ApplyReticle. ApplyReticle sends the style and the colors, as "R,G,B"
' text, to EmbeddedOverlookSetReticleStyle unless refresh is suspended. The flag inPopUpOrNew
' blocks the option controls' change events while code is filling those controls, so their values
' are not written back through the setters. Close and Dispose close the embedded window at most
' once, guarded by mOverLookIsOpen.
Imports System.Windows.Forms
Imports System.Drawing

Public Class OverLookClass : Implements IDisposable

    ''' <summary>
    ''' Set from the constructor's Object argument through implicit conversion, so anything that is
    ''' not a Control throws there and goes to HandleError.
    ''' </summary>
    Private mParent As Control
    Private mFLChannel As Integer
    Private mpnlContainer As Panel
    Private mpnlOverLook As Panel
    Private mpnlButtons As DevComponents.DotNetBar.PanelEx
    Private btnZoom As DevComponents.DotNetBar.ButtonX
    Private btnRestore As DevComponents.DotNetBar.ButtonX
    Private btnOptions As DevComponents.DotNetBar.ButtonX
    Private btnHelp As DevComponents.DotNetBar.ButtonX
    Private cboReticleStyle As DevComponents.DotNetBar.ComboBoxItem
    Private cpHighlightColor As DevComponents.DotNetBar.ColorPickerDropDown
    Private cpBorderColor As DevComponents.DotNetBar.ColorPickerDropDown
    Private mReticleStyle As Reticle_Style
    Private mHighlightColor As Color
    Private mBorderColor As Color
    ''' <summary>
    ''' True while the constructor or the Options popup is filling the option controls; the change
    ''' handlers ignore events while it is set.
    ''' </summary>
    Private inPopUpOrNew As Boolean = False
    Private liHelp As DevComponents.DotNetBar.LabelItem
    ''' <summary>
    ''' While True, ApplyReticle returns without calling out, so property setters only store their
    ''' values.
    ''' </summary>
    Private mSuspendRefresh As Boolean = False
    ''' <summary>
    ''' True only after OpenEmbeddedOverLookWindow returned nonzero; Close and Dispose check it so
    ''' the embedded window is closed once at most.
    ''' </summary>
    Private mOverLookIsOpen As Boolean = False


    ''' <summary>
    ''' The numeric values match the order of the combo box items, so a SelectedIndex and a style
    ''' convert directly in both directions.
    ''' </summary>
    Public Enum Reticle_Style
        Standard = 0
        Highlight = 1
        Highlight_Border = 2
    End Enum

    Public Sub New(ByVal Parent As Object, ByVal FLChannel As Integer)

        Try
            Dim ZoomFont As Font

            inPopUpOrNew = True
            mHighlightColor = Color.FromArgb(254, 255, 90)
            mBorderColor = Color.FromArgb(254, 255, 90)
            mReticleStyle = Reticle_Style.Highlight

            mParent = Parent
            mFLChannel = FLChannel
            mpnlContainer = New Panel
            mpnlContainer.Dock = DockStyle.Fill
            ' The container fills the parent, and its Resize event keeps the embedded window's
            ' size in step with it.
            mParent.Controls.Add(mpnlContainer)
            AddHandler mpnlContainer.Resize, AddressOf mpnlContainer_Resize
            mpnlButtons = New DevComponents.DotNetBar.PanelEx
            With mpnlButtons
                ' The strip is 20 pixels tall and each button is 18 tall at Top 1, leaving a
                ' one-pixel margin above and below.
                .Height = 20
                .Dock = DockStyle.Bottom
                .Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
                .Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
                .Style.Border = DevComponents.DotNetBar.eBorderType.None
                .Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
                .Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
                .Style.GradientAngle = 90
                .ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
            End With

            mpnlOverLook = New Panel
            mpnlOverLook.Dock = DockStyle.Fill
            ' The fill panel is added before the button strip, so docking gives the strip the
            ' bottom 20 pixels and the overlook panel gets the rest.
            mpnlContainer.Controls.Add(mpnlOverLook)
            mpnlContainer.Controls.Add(mpnlButtons)

            ''create a new button and add it to the toolbar
            btnZoom = New DevComponents.DotNetBar.ButtonX
            With btnZoom
                ' Keeps the button's default font before any changes so the help label can use a
                ' regular-weight font; the help button itself later switches to bold.
                ZoomFont = .Font
                .Height = 18
                .Width = 38
                .Top = 1
                .Left = 2
                .Text = "Zoom"
                .ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
                .Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
            End With
            AddHandler btnZoom.Click, AddressOf btnZoom_Click
            mpnlButtons.Controls.Add(btnZoom)

            btnRestore = New DevComponents.DotNetBar.ButtonX
            With btnRestore
                .Height = 18
                .Width = 48
                .Top = 1
                ' Buttons are placed left to right with 2-pixel gaps: Zoom at 2 (width 38),
                ' Restore at 42 (width 48), Options at 92 (width 53) and Help at 147.
                .Left = btnZoom.Left + btnZoom.Width + 2
                .Text = "Restore"
                .ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
                .Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
                ' Restore stays disabled until a zoom has been done.
                .Enabled = False
                AddHandler btnRestore.Click, AddressOf btnRestore_Click
            End With
            mpnlButtons.Controls.Add(btnRestore)

            btnOptions = New DevComponents.DotNetBar.ButtonX
            With btnOptions
                .Height = 18
                .Width = 53
                .Top = 1
                .Left = btnRestore.Left + btnRestore.Width + 2
                .Text = "Options"
                .ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
                .Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
                .AutoExpandOnClick = True

                cboReticleStyle = New DevComponents.DotNetBar.ComboBoxItem
                With cboReticleStyle
                    .ComboWidth = 140
                    .DropDownHeight = 106
                    .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
                    .DropDownWidth = 150
                    .Items.AddRange(New Object() {"Standard Reticle", "Highlight Reticle", "Highlight-wBorder Reticle"})
                    .Tooltip = "Set Reticle Style"
                End With
                btnOptions.SubItems.Add(cboReticleStyle)

                AddHandler cboReticleStyle.SelectedIndexChanged, AddressOf cboReticleStyle_SelectedIndexChanged

                cpHighlightColor = New DevComponents.DotNetBar.ColorPickerDropDown
                With cpHighlightColor
                    .Text = "Highlight Color"
                    .SelectedColor = mHighlightColor
                    .Tooltip = "Set Highlight Color for Reticle"
                End With
                btnOptions.SubItems.Add(cpHighlightColor)
                AddHandler cpHighlightColor.SelectedColorChanged, AddressOf cpHighlightColor_SelectedColorChanged

                cpBorderColor = New DevComponents.DotNetBar.ColorPickerDropDown
                With cpBorderColor
                    .Text = "Border Color"
                    .SelectedColor = Me.BorderColor
                    .Tooltip = "Set Border Color for Reticle"
                End With
                btnOptions.SubItems.Add(cpBorderColor)
                AddHandler cpBorderColor.SelectedColorChanged, AddressOf cpBorderColor_SelectedColorChanged

                ' Each time the Options drop-down opens, the pickers and the combo box are
                ' reloaded from the current fields.
                AddHandler .PopupOpen, AddressOf btnOptions_PopupOpen
            End With

            mpnlButtons.Controls.Add(btnOptions)

            btnHelp = New DevComponents.DotNetBar.ButtonX
            With btnHelp
                .Height = 18
                .Width = 18
                .Top = 1
                .Left = btnOptions.Left + btnOptions.Width + 2
                .ForeColor = Color.Blue
                Dim aFont As Font
                aFont = New Font(.Font, FontStyle.Bold)
                .Font = aFont
                .Text = "?"
                .ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
                .Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
                .AutoExpandOnClick = True
                ' The help text is shown only when the drop-down expands on click, not as visible
                ' sub-items.
                .ShowSubItems = False
                liHelp = New DevComponents.DotNetBar.LabelItem
                With liHelp
                    .WordWrap = True
                    .Stretch = True
                    .Width = 200
                    .Font = ZoomFont
                    .BackColor = Color.LightYellow
                    .Text = "Right-mouse down on reticle and drag to move the bird's eye view.  Left-mouse down, draw a zoom rectange and release to zoom in the main window."
                End With
                btnHelp.SubItems.Add(liHelp)
            End With
            mpnlButtons.Controls.Add(btnHelp)

            ' A zero return leaves mOverLookIsOpen False, so the buttons and properties still work
            ' but Close and Dispose skip the close call.
            If OpenEmbeddedOverLookWindow(mpnlOverLook.Handle, mFLChannel, mpnlOverLook.Left, mpnlOverLook.Top, mpnlOverLook.Width, mpnlOverLook.Height) <> 0 Then
                mOverLookIsOpen = True
            End If
            ' Suspending first means the three setters below only store values and set which
            ' pickers are enabled, and Refresh then sends all three in one call.
            SuspendRefresh()
            ReticleStyle = Reticle_Style.Highlight
            BorderColor = mBorderColor
            HighlightColor = mHighlightColor
            Refresh()
            inPopUpOrNew = False
        Catch ex As System.Exception
            HandleError(True, ex, "", "OverLookClass.New")
        End Try

    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Only the disposing path does work; with False nothing is released.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                ' Dispose managed resources
                If mOverLookIsOpen Then
                    CloseEmbeddedOverLookWindow()
                    mOverLookIsOpen = False
                End If
                ' Disposing the container also disposes its child panels and buttons, so the
                ' instance cannot be used afterwards.
                mpnlContainer.Dispose()
            End If
        Catch ex As System.Exception
            HandleError(True, ex, "", "OverLookClass.Dispose")
        End Try
    End Sub

    ''' <summary>
    ''' Unlike Dispose, this leaves the panels in place; a later Dispose will not close the embedded
    ''' window again because the flag is cleared.
    ''' </summary>
    Public Sub Close()
        If mOverLookIsOpen Then
            CloseEmbeddedOverLookWindow()
            mOverLookIsOpen = False
        End If
    End Sub

    Public Property BorderColor() As Color
        Get
            Return mBorderColor
        End Get
        Set(ByVal value As Color)
            mBorderColor = value
            ApplyReticle()
        End Set
    End Property

    Public Property HighlightColor() As Color
        Get
            Return mHighlightColor
        End Get
        Set(ByVal value As Color)
            mHighlightColor = value
            ApplyReticle()
        End Set
    End Property

    Public Property ReticleStyle() As Reticle_Style
        Get
            Return mReticleStyle
        End Get
        Set(ByVal value As Reticle_Style)
            ' The value is applied before the pickers are toggled, so while refresh is suspended
            ' only the enabled states change.
            mReticleStyle = value
            ApplyReticle()
            ' Standard enables only the border color, Highlight only the highlight color, and
            ' Highlight_Border both; any other value leaves them unchanged.
            Select Case mReticleStyle
                Case Reticle_Style.Highlight
                    cpHighlightColor.Enabled = True
                    cpBorderColor.Enabled = False
                Case Reticle_Style.Highlight_Border
                    cpHighlightColor.Enabled = True
                    cpBorderColor.Enabled = True
                Case Reticle_Style.Standard
                    cpHighlightColor.Enabled = False
                    cpBorderColor.Enabled = True
            End Select
        End Set
    End Property

    Public Property FLChannel() As Integer
        Get
            Return mFLChannel
        End Get
        Set(ByVal value As Integer)
            mFLChannel = value
            ' The new channel is forwarded at once, whether or not the embedded window opened.
            EmbeddedOverLookChangeChannel(mFLChannel)
        End Set
    End Property
    ''' <summary>
    ''' Suspension does not nest: one Refresh cancels any number of earlier SuspendRefresh calls and
    ''' applies the current values.
    ''' </summary>
    Public Sub Refresh()

        mSuspendRefresh = False
        ApplyReticle()

    End Sub

    Public Sub SuspendRefresh()

        mSuspendRefresh = True

    End Sub
    Private Sub ApplyReticle()

        Dim HighlightRgb As String, BorderRgb As String

        If mSuspendRefresh = True Then
            Exit Sub
        End If

        Try
            ' Alpha is dropped; the default color 254,255,90 becomes the text "254,255,90".
            HighlightRgb = mHighlightColor.R.ToString & "," & mHighlightColor.G.ToString & "," & mHighlightColor.B.ToString
            BorderRgb = mBorderColor.R.ToString & "," & mBorderColor.G.ToString & "," & mBorderColor.B.ToString

            EmbeddedOverlookSetReticleStyle(mReticleStyle, HighlightRgb, BorderRgb)
        Catch ex As System.Exception
            HandleError(True, ex, "", "OverLookClass.mRefresh")
        End Try

    End Sub

    Private Sub mpnlContainer_Resize(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            ' Sends the overlook panel's bounds relative to the container, the same four values
            ' used when opening.
            EmbeddedOverLookWindowSize(mpnlOverLook.Left, mpnlOverLook.Top, mpnlOverLook.Width, mpnlOverLook.Height)
        Catch ex As System.Exception
            HandleError(True, ex, "", "OverLookClass.mpnlContainer_Resize")
        End Try

    End Sub

    Private Sub btnZoom_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            EmbeddedOverLookZoomToReticle()
            ' Enables a single step back; the button is disabled again after one restore, so
            ' repeated zooms can only be undone once through it.
            btnRestore.Enabled = True
        Catch ex As System.Exception
            HandleError(True, ex, "", "OverLookClass.btnZoom_Click")
        End Try
    End Sub

    Private Sub btnRestore_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            EmbeddedOverLookZoomPrevious()
            btnRestore.Enabled = False
        Catch ex As System.Exception
            HandleError(True, ex, "", "OverLookClass.btnRestore_Click")
        End Try

    End Sub

    Private Sub btnOptions_PopupOpen(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            ' Setting SelectedIndex and SelectedColor below raises the change events, and the flag
            ' stops them from calling the setters and ApplyReticle again.
            inPopUpOrNew = True
            cboReticleStyle.SelectedIndex = CInt(mReticleStyle)
            cpBorderColor.SelectedColor = mBorderColor
            cpHighlightColor.SelectedColor = mHighlightColor
            inPopUpOrNew = False
        Catch ex As System.Exception
            HandleError(True, ex, "", "OverLookClass.btnOptions_PopupOpen")
        End Try

    End Sub

    Private Sub cpBorderColor_SelectedColorChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        If Not inPopUpOrNew Then
            ' A color chosen by the user is applied immediately through the property setter.
            BorderColor = cpBorderColor.SelectedColor
        End If
    End Sub

    Private Sub cpHighlightColor_SelectedColorChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        If Not inPopUpOrNew Then
            HighlightColor = cpHighlightColor.SelectedColor
        End If
    End Sub

    Private Sub cboReticleStyle_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        If Not inPopUpOrNew Then
            Try
                ' The index converts directly to the enum because the combo items are listed in
                ' enum order.
                Me.ReticleStyle = CType(cboReticleStyle.SelectedIndex, Reticle_Style)
            Catch ex As System.Exception
                HandleError(True, ex, "", "OverLookClass.cboReticleStyle_SelectedIndexChanged")
            End Try
        End If

    End Sub
End Class
