' Stand-in for DevComponents DotNetBar: the plain controls, each derived from its WinForms counterpart.
Namespace DevComponents.DotNetBar
    Friend Module TooltipHelper
        Private sTip As ToolTip
        Friend Sub SetTip(c As Control, text As String)
            If sTip Is Nothing Then sTip = New ToolTip()
            sTip.SetToolTip(c, text)
        End Sub
    End Module

    Public Class ButtonX
        Inherits Button
        Private mTooltip As String = ""
        Private ReadOnly mSubItems As SubItemsCollection

        Public Event PopupOpen As EventHandler

        Public Sub New()
            mSubItems = New SubItemsCollection(Me)
        End Sub

        ''' <summary>
        ''' ColorTable and Style are only stored in this stub, and OnPaint always draws a classic
        ''' system button face. DotNetBar's ButtonX renders its face from the colour table and
        ''' style.
        ''' </summary>
        Public Property ColorTable As eButtonColor = eButtonColor.Office2007WithBackground
        Public Property Style As eDotNetBarStyle = eDotNetBarStyle.Office2007
        Public Property FocusOnLeftMouseButtonDown As Boolean
        Public Property AutoExpandOnClick As Boolean
        ''' <summary>
        ''' ShowSubItems is stored but never read here, so no expand part is drawn for sub items,
        ''' unlike DotNetBar's ButtonX.
        ''' </summary>
        Public Property ShowSubItems As Boolean = True

        Public Property Tooltip As String
            Get
                Return mTooltip
            End Get
            Set(value As String)
                mTooltip = If(value, "")
                SetTip(Me, mTooltip)
            End Set
        End Property

        Public ReadOnly Property SubItems As SubItemsCollection
            Get
                Return mSubItems
            End Get
        End Property

        ''' <summary>Shows the sub items as a popup menu below the button.</summary>
        Public Sub Expand()
            Dim cms As New MenuPanel()
            BaseItem.BuildViews(mSubItems, cms.Items, True)
            AddHandler cms.Closed, Sub(s, e)
                                       Dim t As New Timer With {.Interval = 1}
                                       AddHandler t.Tick, Sub(s2, e2)
                                                              t.Stop()
                                                              t.Dispose()
                                                              BaseItem.ClearViews(cms.Items)
                                                              cms.Dispose()
                                                          End Sub
                                       t.Start()
                                   End Sub
            RaiseEvent PopupOpen(Me, EventArgs.Empty)
            cms.Show(Me, New Point(0, Height))
        End Sub

        Protected Overrides Sub OnClick(e As EventArgs)
            MyBase.OnClick(e)
            If AutoExpandOnClick AndAlso mSubItems.Count > 0 Then Expand()
        End Sub

        Private mPressed As Boolean

        Protected Overrides Sub OnMouseDown(mevent As MouseEventArgs)
            If FocusOnLeftMouseButtonDown AndAlso mevent.Button = MouseButtons.Left Then Focus()
            If mevent.Button = MouseButtons.Left Then mPressed = True : Invalidate()
            MyBase.OnMouseDown(mevent)
        End Sub

        Protected Overrides Sub OnMouseUp(mevent As MouseEventArgs)
            mPressed = False
            Invalidate()
            MyBase.OnMouseUp(mevent)
        End Sub

        ''' <summary>Draws itself (face, image, text centred without padding) so text fits low buttons.</summary>
        Protected Overrides Sub OnPaint(pevent As PaintEventArgs)
            Dim g = pevent.Graphics
            ControlPaint.DrawButton(g, ClientRectangle, If(Not Enabled, ButtonState.Inactive, If(mPressed, ButtonState.Pushed, ButtonState.Normal)))
            Dim r = ClientRectangle
            r.Inflate(-3, -2)
            Dim img = Image
            If img IsNot Nothing Then
                If String.IsNullOrEmpty(Text) Then
                    g.DrawImage(img, r.X + (r.Width - img.Width) \ 2, r.Y + (r.Height - img.Height) \ 2, img.Width, img.Height)
                Else
                    g.DrawImage(img, r.X, r.Y + (r.Height - img.Height) \ 2, img.Width, img.Height)
                    r = New Rectangle(r.X + img.Width + 2, r.Y, Math.Max(0, r.Width - img.Width - 2), r.Height)
                End If
            End If
            TextRenderer.DrawText(g, Text, Font, r, If(Enabled, ForeColor, SystemColors.GrayText),
                                  TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.NoPadding Or TextFormatFlags.SingleLine Or TextFormatFlags.EndEllipsis)
            If Focused AndAlso ShowFocusCues Then
                Dim fr = ClientRectangle
                fr.Inflate(-3, -3)
                ControlPaint.DrawFocusRectangle(g, fr)
            End If
        End Sub
    End Class
End Namespace

Namespace DevComponents.DotNetBar.Controls
    ''' <summary>Check box; with CheckBoxStyle RadioButton it acts as a radio button among its siblings.</summary>
    Public Class CheckBoxX
        Inherits CheckBox
        Private mStyle As eCheckBoxStyle = eCheckBoxStyle.CheckBox

        Public ReadOnly Property BackgroundStyle As New ElementStyle
        Public Property Style As eDotNetBarStyle = eDotNetBarStyle.Office2007
        ''' <summary>
        ''' "Y" and "N" are fixed constants in this stub, and any other value counts as unchecked.
        ''' DotNetBar exposes settable CheckValueChecked, CheckValueUnchecked and
        ''' CheckValueIndeterminate properties.
        ''' </summary>
        Private Const CheckValueChecked As String = "Y"
        Private Const CheckValueUnchecked As String = "N"

        Public Property CheckBoxStyle As eCheckBoxStyle
            Get
                Return mStyle
            End Get
            Set(value As eCheckBoxStyle)
                mStyle = value
                AutoCheck = (value = eCheckBoxStyle.CheckBox)
                If value = eCheckBoxStyle.RadioButton AndAlso Checked Then ClearSiblings()
            End Set
        End Property

        Public Property CheckValue As Object
            Get
                Return If(Checked, CheckValueChecked, CheckValueUnchecked)
            End Get
            Set(value As Object)
                Checked = Object.Equals(value, CheckValueChecked) OrElse (value IsNot Nothing AndAlso String.Equals(value.ToString(), CheckValueChecked, StringComparison.OrdinalIgnoreCase))
            End Set
        End Property

        Protected Overrides Sub OnClick(e As EventArgs)
            If mStyle = eCheckBoxStyle.RadioButton AndAlso Not Checked Then Checked = True
            MyBase.OnClick(e)
        End Sub

        Protected Overrides Sub OnCheckedChanged(e As EventArgs)
            If mStyle = eCheckBoxStyle.RadioButton AndAlso Checked Then ClearSiblings()
            MyBase.OnCheckedChanged(e)
        End Sub

        Protected Overrides Sub OnParentChanged(e As EventArgs)
            MyBase.OnParentChanged(e)
            If mStyle = eCheckBoxStyle.RadioButton AndAlso Checked Then ClearSiblings()
        End Sub

        Private Sub ClearSiblings()
            If Parent Is Nothing Then Return
            For Each c As Control In Parent.Controls
                Dim cb = TryCast(c, CheckBoxX)
                If cb IsNot Nothing AndAlso cb IsNot Me AndAlso cb.mStyle = eCheckBoxStyle.RadioButton AndAlso cb.Checked Then cb.Checked = False
            Next
        End Sub
    End Class

    Public Class TextBoxX
        Inherits TextBox
        Public ReadOnly Property Border As New ElementStyle

        ''' <summary>
        ''' Only the client area is invalidated here, and the Border style is never painted.
        ''' DotNetBar's TextBoxX repaints its non-client border.
        ''' </summary>
        Public Sub InvalidateNonClient()
            Invalidate()
        End Sub
    End Class

    Public Class ComboBoxEx
        Inherits ComboBox
        Public Property Style As eDotNetBarStyle = eDotNetBarStyle.Office2007
        Public Property DisableInternalDrawing As Boolean

        ''' <summary>Owner-drawn items get their text drawn here, unless DisableInternalDrawing leaves them to the code's DrawItem handler.</summary>
        Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
            If Not DisableInternalDrawing AndAlso e.Index >= 0 Then
                e.DrawBackground()
                TextRenderer.DrawText(e.Graphics, GetItemText(Items(e.Index)), e.Font, e.Bounds, e.ForeColor, TextFormatFlags.SingleLine Or TextFormatFlags.VerticalCenter)
                e.DrawFocusRectangle()
            End If
            MyBase.OnDrawItem(e)
        End Sub
    End Class

    ''' <summary>Panel with a caption (Text) in a title strip above its client area, and a thin frame.</summary>
    Public Class GroupPanel
        Inherits Panel
        ''' <summary>
        ''' Style, StyleMouseDown and StyleMouseOver are never read in this stub, and the frame is
        ''' always a plain ControlDark line. DotNetBar's GroupPanel paints its frame and title from
        ''' these styles.
        ''' </summary>
        Public ReadOnly Property Style As New ElementStyle
        Public ReadOnly Property StyleMouseDown As New ElementStyle
        Public ReadOnly Property StyleMouseOver As New ElementStyle
        Public Property ColorSchemeStyle As eDotNetBarStyle = eDotNetBarStyle.Office2007
        Public Property CanvasColor As Color = SystemColors.Control
        Public Property DrawTitleBox As Boolean = True
        Public Property DisabledBackColor As Color = Color.Empty

        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(value As String)
                Dim hadTitle = TitleHeight() > 0
                MyBase.Text = value
                If IsHandleCreated AndAlso hadTitle <> (TitleHeight() > 0) Then RecreateHandle()
            End Set
        End Property

        Private Function TitleHeight() As Integer
            Return If(String.IsNullOrEmpty(MyBase.Text), 0, Font.Height + 4)
        End Function

        <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential)>
        Private Structure RECT
            Public Left, Top, Right, Bottom As Integer
        End Structure

        ''' <summary>The title and frame lie outside the client area (WM_NCCALCSIZE), drawn on WM_NCPAINT.</summary>
        Protected Overrides Sub WndProc(ByRef m As Message)
            MyBase.WndProc(m)
            If m.Msg = &H83 AndAlso m.WParam <> IntPtr.Zero AndAlso m.LParam <> IntPtr.Zero Then
                Dim r = CType(Runtime.InteropServices.Marshal.PtrToStructure(m.LParam, GetType(RECT)), RECT)
                r.Left += 1 : r.Right -= 1 : r.Bottom -= 1
                r.Top += Math.Max(1, TitleHeight())
                Runtime.InteropServices.Marshal.StructureToPtr(r, m.LParam, False)
            ElseIf m.Msg = &H85 Then
                PaintFrame(m)
            End If
        End Sub

        ''' <summary>
        ''' XplatUI exists only in Mono's WinForms. On Microsoft's WinForms the lookup gives
        ''' Nothing, so the title and frame are not painted, although WndProc still takes their
        ''' space out of the client area.
        ''' </summary>
        Private Sub PaintFrame(ByRef m As Message)
            ' Mono gives a whole-window Graphics through its platform layer.
            Dim xp = GetType(Control).Assembly.GetType("System.Windows.Forms.XplatUI")
            If xp Is Nothing Then Return
            Dim flags = Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public
            Dim st = xp.GetMethod("PaintEventStart", flags)
            Dim en = xp.GetMethod("PaintEventEnd", flags)
            If st Is Nothing OrElse en Is Nothing Then Return
            Dim args As Object() = {m, Handle, False}
            Dim pe = TryCast(st.Invoke(Nothing, args), PaintEventArgs)
            If pe Is Nothing Then Return
            Try
                Dim g = pe.Graphics
                Dim th = TitleHeight()
                Dim back As Control = Me
                While back.BackColor.A < 255 AndAlso back.Parent IsNot Nothing
                    back = back.Parent
                End While
                Using bg As New SolidBrush(If(back.BackColor.A < 255, SystemColors.Control, back.BackColor))
                    g.FillRectangle(bg, 0, 0, Width, Math.Max(1, th))
                End Using
                g.DrawRectangle(SystemPens.ControlDark, 0, 0, Width - 1, Height - 1)
                If th > 0 Then TextRenderer.DrawText(g, Text, Font, New Rectangle(3, 1, Width - 6, th - 2), ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.EndEllipsis)
            Finally
                Dim endArgs As Object() = If(en.GetParameters().Length = 4, New Object() {args(0), Handle, False, pe}, New Object() {args(0), Handle, False})
                en.Invoke(Nothing, endArgs)
            End Try
        End Sub
    End Class
End Namespace

Namespace DevComponents.DotNetBar
    ''' <summary>Panel that shows its Text, aligned by Style.Alignment.</summary>
    Public Class PanelEx
        Inherits Panel
        Public ReadOnly Property Style As New ItemStyle
        Public Property ColorSchemeStyle As eDotNetBarStyle = eDotNetBarStyle.Office2007
        ''' <summary>
        ''' ColorScheme, CanvasColor and DisabledBackColor are only stored here. Painting uses only
        ''' Style.Border and Style.Alignment.
        ''' </summary>
        Public Property ColorScheme As New ColorScheme
        Public Property CanvasColor As Color = SystemColors.Control
        Public Property DisabledBackColor As Color = Color.Empty
        Public Property TextDockConstrained As Boolean = True

        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw, True)
        End Sub

        <Browsable(True), EditorBrowsable(EditorBrowsableState.Always)>
        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(value As String)
                MyBase.Text = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If Style.Border <> eBorderType.None Then ControlPaint.DrawBorder(e.Graphics, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid)
            If String.IsNullOrEmpty(Text) Then Return
            Using sf As New StringFormat()
                sf.Alignment = Style.Alignment
                sf.LineAlignment = StringAlignment.Center
                Using b As New SolidBrush(ForeColor)
                    e.Graphics.DrawString(Text, Font, b, New RectangleF(2, 2, Math.Max(0, Width - 4), Math.Max(0, Height - 4)), sf)
                End Using
            End Using
        End Sub
    End Class

    Public Class LabelX
        Inherits Label
        Public ReadOnly Property BackgroundStyle As New ElementStyle
        Public Property Style As eDotNetBarStyle = eDotNetBarStyle.Office2007
        ''' <summary>
        ''' WordWrap is stored but unused, so wrapping follows the Label base. A LabelX in DotNetBar
        ''' keeps its text on one line while WordWrap is False.
        ''' </summary>
        Public Property WordWrap As Boolean

        Public Property TextAlignment As StringAlignment
            Get
                Select Case TextAlign
                    Case ContentAlignment.TopCenter, ContentAlignment.MiddleCenter, ContentAlignment.BottomCenter : Return StringAlignment.Center
                    Case ContentAlignment.TopRight, ContentAlignment.MiddleRight, ContentAlignment.BottomRight : Return StringAlignment.Far
                End Select
                Return StringAlignment.Near
            End Get
            Set(value As StringAlignment)
                SetAlign(value, TextLineAlignment)
            End Set
        End Property

        Public Property TextLineAlignment As StringAlignment
            Get
                Select Case TextAlign
                    Case ContentAlignment.TopLeft, ContentAlignment.TopCenter, ContentAlignment.TopRight : Return StringAlignment.Near
                    Case ContentAlignment.BottomLeft, ContentAlignment.BottomCenter, ContentAlignment.BottomRight : Return StringAlignment.Far
                End Select
                Return StringAlignment.Center
            End Get
            Set(value As StringAlignment)
                SetAlign(TextAlignment, value)
            End Set
        End Property

        Private Sub SetAlign(h As StringAlignment, v As StringAlignment)
            Dim a() As ContentAlignment
            Select Case v
                Case StringAlignment.Near : a = {ContentAlignment.TopLeft, ContentAlignment.TopCenter, ContentAlignment.TopRight}
                Case StringAlignment.Far : a = {ContentAlignment.BottomLeft, ContentAlignment.BottomCenter, ContentAlignment.BottomRight}
                Case Else : a = {ContentAlignment.MiddleLeft, ContentAlignment.MiddleCenter, ContentAlignment.MiddleRight}
            End Select
            TextAlign = a(CInt(h))
        End Sub
    End Class

    ''' <summary>Base of the styled forms: holds whether glass is enabled.</summary>
    Public Class RibbonForm
        Inherits Form
        Public Property EnableGlass As Boolean = True
    End Class

    ''' <summary>Form of the suite's windows.</summary>
    Public Class Office2007Form
        Inherits RibbonForm

        Public Sub UpdateFormText()
            Invalidate()
        End Sub
    End Class

    Public Class SuperTooltipInfo
        Public Property HeaderText As String = ""
        Public Property BodyText As String = ""
        Public Property HeaderVisible As Boolean = True
        Public Property CustomSize As Size = Size.Empty
    End Class

    ''' <summary>Help balloons: the text set for a control, shown at a point on request.</summary>
    Public Class SuperTooltip
        Inherits Component
        Private ReadOnly mInfos As New Dictionary(Of Object, SuperTooltipInfo)
        Private mTip As ToolTip
        Private mShownOn As Control

        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public Property PositionBelowControl As Boolean = True
        Public Property LicenseKey As String = ""
        ''' <summary>
        ''' HoverDelayMultiplier and LicenseKey are never read in this stub. A tooltip appears only
        ''' when ShowTooltip is called, unlike DotNetBar's SuperTooltip, which also pops up when the
        ''' mouse rests over a registered control.
        ''' </summary>
        Public Property HoverDelayMultiplier As Integer = 1
        Public Property TooltipDuration As Integer = 20

        Public Sub SetSuperTooltip(c As Object, info As SuperTooltipInfo)
            If info Is Nothing Then mInfos.Remove(c) Else mInfos(c) = info
        End Sub

        Private Function GetSuperTooltip(c As Object) As SuperTooltipInfo
            Dim i As SuperTooltipInfo = Nothing
            mInfos.TryGetValue(c, i)
            Return i
        End Function

        Public ReadOnly Property IsTooltipVisible As Boolean
            Get
                Return mShownOn IsNot Nothing
            End Get
        End Property

        ''' <summary>Shows the control's tooltip text at a screen point.</summary>
        Public Sub ShowTooltip(c As Object, screenPosition As Point)
            Dim ctl = TryCast(c, Control)
            Dim info = GetSuperTooltip(c)
            If ctl Is Nothing OrElse info Is Nothing Then Return
            HideTooltip()
            If mTip Is Nothing Then mTip = New ToolTip()
            mTip.ToolTipTitle = If(info.HeaderVisible, info.HeaderText, "")
            Dim p = ctl.PointToClient(screenPosition)
            mTip.Show(info.BodyText, ctl, p, Math.Max(1, TooltipDuration) * 1000)
            mShownOn = ctl
        End Sub

        Public Sub ShowTooltip(c As Object)
            Dim ctl = TryCast(c, Control)
            If ctl IsNot Nothing Then ShowTooltip(c, ctl.PointToScreen(New Point(0, If(PositionBelowControl, ctl.Height, 0))))
        End Sub

        Public Sub HideTooltip()
            If mTip IsNot Nothing AndAlso mShownOn IsNot Nothing AndAlso Not mShownOn.IsDisposed Then mTip.Hide(mShownOn)
            mShownOn = Nothing
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing AndAlso mTip IsNot Nothing Then mTip.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class
End Namespace

Namespace DevComponents.Editors
    ''' <summary>Entry of a ComboBoxEx / ComboBoxItem list; shows its Text.</summary>
    Public Class ComboItem
        Public Property Text As String = ""
        Public Property Tag As Object
        Public Property Image As Image
        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class
End Namespace
