' Stand-in for DevComponents DotNetBar: the items, containers and controls only the main viewer uses
' (tool-bar combos and text boxes, colour pickers, dock panels, super tabs, expandable panel, slider, ...).
Namespace DevComponents.DotNetBar
    ''' <summary>A combo box on a bar; its list lives in a real ComboBoxEx.</summary>
    Public Class ComboBoxItem
        Inherits BaseItem
        Private mCombo As Controls.ComboBoxEx
        Private mCaption As String = ""

        Public Event SelectedIndexChanged As EventHandler

        Public Sub New()
            MyBase.New()
            Init()
        End Sub
        Public Sub New(sName As String)
            MyBase.New(sName)
            Init()
        End Sub
        Public Sub New(sName As String, itemText As String)
            MyBase.New(sName, "")
            Init()
            mCaption = itemText
        End Sub

        Private Sub Init()
            mCombo = New Controls.ComboBoxEx With {.Width = 100, .DropDownStyle = ComboBoxStyle.DropDownList}
            ' A new selection, the user's or the code's, is also a click on the item (the host's
            ' ItemClick handler applies it; the host guards its own programmatic selections).
            AddHandler mCombo.SelectedIndexChanged, Sub(s, e)
                                                        RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
                                                        DoClick()
                                                    End Sub
            AddHandler mCombo.TextChanged, Sub(s, e)
                                               Dim mgr = GetOwner()
                                               If mgr IsNot Nothing Then mgr.RaiseItemTextChanged(Me)
                                           End Sub
            AddHandler mCombo.LostFocus, Sub(s, e)
                                             Dim mgr = GetOwner()
                                             If mgr IsNot Nothing Then mgr.RaiseLostFocus(Me)
                                         End Sub
        End Sub

        Public ReadOnly Property ComboBoxEx As Controls.ComboBoxEx
            Get
                Return mCombo
            End Get
        End Property

        Public ReadOnly Property Items As ComboBox.ObjectCollection
            Get
                Return mCombo.Items
            End Get
        End Property

        Public Property SelectedIndex As Integer
            Get
                Return mCombo.SelectedIndex
            End Get
            Set(value As Integer)
                mCombo.SelectedIndex = value
            End Set
        End Property

        Public Property SelectedItem As Object
            Get
                Return mCombo.SelectedItem
            End Get
            Set(value As Object)
                mCombo.SelectedItem = value
            End Set
        End Property

        Public Property Caption As String
            Get
                Return mCaption
            End Get
            Set(value As String)
                mCaption = If(value, "")
                SyncViews()
            End Set
        End Property

        Public Property ComboWidth As Integer
            Get
                Return mCombo.Width
            End Get
            Set(value As Integer)
                mCombo.Width = value
                SyncViews()
            End Set
        End Property

        Public Property DropDownHeight As Integer
            Get
                Return mCombo.DropDownHeight
            End Get
            Set(value As Integer)
                mCombo.DropDownHeight = value
            End Set
        End Property

        Public Property DropDownWidth As Integer
            Get
                Return mCombo.DropDownWidth
            End Get
            Set(value As Integer)
                mCombo.DropDownWidth = value
            End Set
        End Property

        Public Property ItemHeight As Integer
            Get
                Return mCombo.ItemHeight
            End Get
            Set(value As Integer)
                mCombo.ItemHeight = value
            End Set
        End Property

        Public Property DropDownStyle As ComboBoxStyle
            Get
                Return mCombo.DropDownStyle
            End Get
            Set(value As ComboBoxStyle)
                mCombo.DropDownStyle = value
            End Set
        End Property

        ''' <summary>Where the combo shows on screen, in its bar's coordinates.</summary>
        Public ReadOnly Property DisplayRectangle As Rectangle
            Get
                For Each v In mViews
                    If Not v.IsDisposed AndAlso v.Owner IsNot Nothing AndAlso TypeOf v Is ToolStripControlHost Then
                        Dim r = v.Bounds
                        Dim bar = TryCast(ContainerControl, Bar)
                        If bar IsNot Nothing Then r = bar.RectangleToClient(v.Owner.RectangleToScreen(r))
                        Return r
                    End If
                Next
                Return Rectangle.Empty
            End Get
        End Property

        Friend Overrides Function CreateViews(inMenu As Boolean) As List(Of ToolStripItem)
            Dim l As New List(Of ToolStripItem)
            If mCaption <> "" Then
                Dim lbl As New ToolStripLabel(mCaption)
                AddView(lbl)
                l.Add(lbl)
            End If
            Dim h As New ToolStripControlHost(mCombo)
            h.AutoSize = False
            h.Size = mCombo.Size
            AddView(h)
            l.Add(h)
            Return l
        End Function

        Friend Overrides Sub SyncView(v As ToolStripItem)
            MyBase.SyncView(v)
            If TypeOf v Is ToolStripLabel Then v.Text = mCaption
            If TypeOf v Is ToolStripControlHost Then v.Size = mCombo.Size
        End Sub

        Public Overrides Function Copy() As BaseItem
            Dim c = DirectCast(MyBase.Copy(), ComboBoxItem)
            c.Init()
            c.mCombo.DropDownStyle = mCombo.DropDownStyle
            c.mCombo.Width = mCombo.Width
            For Each o In mCombo.Items
                c.mCombo.Items.Add(o)
            Next
            Return c
        End Function
    End Class

    ''' <summary>A text box on a bar.</summary>
    Public Class TextBoxItem
        Inherits BaseItem
        Private mBox As Controls.TextBoxX

        Public Sub New()
            MyBase.New()
            Init()
        End Sub
        Public Sub New(sName As String)
            MyBase.New(sName)
            Init()
        End Sub

        Private Sub Init()
            mBox = New Controls.TextBoxX With {.Width = 64}
            AddHandler mBox.LostFocus, Sub(s, e)
                                           Dim mgr = GetOwner()
                                           If mgr IsNot Nothing Then mgr.RaiseLostFocus(Me)
                                       End Sub
            AddHandler mBox.TextChanged, Sub(s, e)
                                             Dim mgr = GetOwner()
                                             If mgr IsNot Nothing Then mgr.RaiseItemTextChanged(Me)
                                         End Sub
        End Sub

        Public ReadOnly Property TextBox As Controls.TextBoxX
            Get
                Return mBox
            End Get
        End Property

        ''' <summary>
        ''' Stored only: this stub draws no watermark, unlike DotNetBar, whose text box shows its
        ''' watermark text in this colour while the box is empty.
        ''' </summary>
        Public Property WatermarkColor As Color = SystemColors.GrayText

        Public Property TextBoxWidth As Integer
            Get
                Return mBox.Width
            End Get
            Set(value As Integer)
                mBox.Width = value
                SyncViews()
            End Set
        End Property

        Public Overrides Property Text As String
            Get
                Return mBox.Text
            End Get
            Set(value As String)
                mBox.Text = value
            End Set
        End Property

        Friend Overrides Function CreateView(inMenu As Boolean) As ToolStripItem
            Dim h As New ToolStripControlHost(mBox)
            h.AutoSize = False
            h.Size = mBox.Size
            Return h
        End Function

        Friend Overrides Sub SyncView(v As ToolStripItem)
            MyBase.SyncView(v)
            v.Size = mBox.Size
        End Sub

        Public Overrides Function Copy() As BaseItem
            Dim c = DirectCast(MyBase.Copy(), TextBoxItem)
            c.Init()
            c.mBox.Width = mBox.Width
            c.mBox.Text = mBox.Text
            Return c
        End Function
    End Class

    ''' <summary>A colour drop-down: swatches preview as the mouse passes (ColorPreview) and pick on click.</summary>
    Public Class ColorPickerDropDown
        Inherits ButtonItem
        Private mColor As Color = Color.Empty

        Public Event SelectedColorChanged As EventHandler
        Public Event ColorPreview As ColorPreviewEventHandler

        ''' <summary>
        ''' The stub offers only these seventeen named colours as a plain menu list, plus the colour
        ''' dialog. DotNetBar's colour picker drop-down instead shows a grid of theme and standard
        ''' colours.
        ''' </summary>
        Private Shared ReadOnly Swatches As Color() = {
            Color.White, Color.Silver, Color.Gray, Color.Black, Color.Red, Color.Maroon, Color.Orange, Color.Yellow,
            Color.Olive, Color.Lime, Color.Green, Color.Cyan, Color.Teal, Color.Blue, Color.Navy, Color.Magenta, Color.Purple}

        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(sName As String)
            MyBase.New(sName)
        End Sub
        Public Sub New(sName As String, itemText As String)
            MyBase.New(sName, itemText)
        End Sub

        Public Property SelectedColor As Color
            Get
                Return mColor
            End Get
            Set(value As Color)
                If value = mColor Then Return
                mColor = value
                RaiseEvent SelectedColorChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Friend Sub Preview(c As Color)
            RaiseEvent ColorPreview(Me, New ColorPreviewEventArgs(c))
        End Sub

        Friend Overrides Function CreateView(inMenu As Boolean) As ToolStripItem
            Dim dd As ToolStripDropDownItem = If(inMenu, CType(New ToolStripMenuItem(), ToolStripDropDownItem), New ToolStripDropDownButton())
            dd.DropDown = New MenuPanel()
            For Each c In Swatches
                Dim col = c
                Dim bmp As New Bitmap(12, 12)
                Using g = Graphics.FromImage(bmp)
                    g.Clear(col)
                    g.DrawRectangle(Pens.Black, 0, 0, 11, 11)
                End Using
                Dim sw As New ToolStripMenuItem(col.Name, bmp)
                AddHandler sw.MouseEnter, Sub(s, e) Preview(col)
                AddHandler sw.Click, Sub(s, e) SelectedColor = col
                dd.DropDownItems.Add(sw)
            Next
            Dim more As New ToolStripMenuItem("More Colors...")
            AddHandler more.Click, Sub(s, e)
                                       Using cd As New ColorDialog With {.Color = mColor}
                                           If cd.ShowDialog() = DialogResult.OK Then
                                               Preview(cd.Color)
                                               SelectedColor = cd.Color
                                           End If
                                       End Using
                                   End Sub
            dd.DropDownItems.Add(New ToolStripSeparator())
            dd.DropDownItems.Add(more)
            AddHandler dd.DropDownOpening, Sub(s, e) RaisePopupShowing()
            AddHandler dd.DropDownOpened, Sub(s, e) RaisePopupOpen()
            AddHandler dd.DropDownClosed, Sub(s, e)
                                              ' Closing is told after a chosen colour has been set.
                                              Dim t As New Timer With {.Interval = 1}
                                              AddHandler t.Tick, Sub(s2, e2)
                                                                     t.Stop()
                                                                     t.Dispose()
                                                                     RaisePopupClose()
                                                                 End Sub
                                              t.Start()
                                          End Sub
            Return dd
        End Function
    End Class

    Public Delegate Sub ColorPreviewEventHandler(sender As Object, e As ColorPreviewEventArgs)

    Public Class ColorPreviewEventArgs
        Inherits EventArgs
        Public ReadOnly Property Color As Color
        Public Sub New(c As Color)
            Color = c
        End Sub
    End Class

    ''' <summary>A button that picks a colour (colour dialog) and shows it as a swatch.</summary>
    Public Class ColorPickerButton
        Inherits ButtonX
        Private mColor As Color = Color.Empty

        Public Event SelectedColorChanged As EventHandler

        Public Property SelectedColorImageRectangle As Rectangle = New Rectangle(2, 2, 12, 12)

        Public Property SelectedColor As Color
            Get
                Return mColor
            End Get
            Set(value As Color)
                If value = mColor Then Return
                mColor = value
                Invalidate()
                RaiseEvent SelectedColorChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Protected Overrides Sub OnClick(e As EventArgs)
            Using cd As New ColorDialog With {.Color = mColor}
                If cd.ShowDialog(FindForm()) = DialogResult.OK Then SelectedColor = cd.Color
            End Using
            MyBase.OnClick(e)
        End Sub

        Protected Overrides Sub OnPaint(pevent As PaintEventArgs)
            MyBase.OnPaint(pevent)
            If Not mColor.IsEmpty Then
                Dim r = SelectedColorImageRectangle
                Dim img = Image
                If img IsNot Nothing Then r.Offset((Width - img.Width) \ 2, (Height - img.Height) \ 2)
                Using b As New SolidBrush(mColor)
                    pevent.Graphics.FillRectangle(b, r)
                End Using
            End If
        End Sub
    End Class

    ''' <summary>The drop-down panel that popup menus show in.</summary>
    Public Class MenuPanel
        Inherits ContextMenuStrip
        Public Sub New()
            ShowCheckMargin = True
        End Sub
    End Class

    ''' <summary>Lists the MDI child windows of the manager's form in a menu, clicking one activates it.</summary>
    Public Class MdiWindowListItem
        Inherits BaseItem
        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(sName As String)
            MyBase.New(sName)
        End Sub

        Public Property ShowWindowIcons As Boolean = True

        Friend Overrides Function CreateViews(inMenu As Boolean) As List(Of ToolStripItem)
            Dim l As New List(Of ToolStripItem)
            Dim mgr = GetOwner()
            Dim f = If(mgr IsNot Nothing, mgr.ParentForm, Nothing)
            If f Is Nothing OrElse Not Visible Then Return l
            For Each child In f.MdiChildren
                Dim c = child
                Dim mi As New ToolStripMenuItem(c.Text) With {.Checked = (c Is f.ActiveMdiChild), .Tag = Me}
                If ShowWindowIcons AndAlso c.Icon IsNot Nothing Then mi.Image = c.Icon.ToBitmap()
                AddHandler mi.Click, Sub(s, e) c.Activate()
                l.Add(mi)
            Next
            Return l
        End Function
    End Class

    Public Class OfficeForm
        Inherits Office2007Form
    End Class


    ''' <summary>
    ''' This is an empty Control with no tabs and no members of its own. DotNetBar's TabStrip, by
    ''' contrast, draws its tabs and manages them.
    ''' </summary>
    Public Class TabStrip
        Inherits Control
    End Class

    Public NotInheritable Class BarUtilities
        Private Sub New()
        End Sub
        ''' <summary>Lets the document (middle) area hold bars; nothing to prepare here.</summary>
        Public Shared Sub CreateDocumentBar()
        End Sub
    End Class

    ''' <summary>The panel a DockContainerItem shows.</summary>
    Public Class PanelDockContainer
        Inherits PanelEx
        Public Property DockContainerItem As DockContainerItem
    End Class

    ' ---- super tabs ----
    Public Class SuperTabItem
        Inherits BaseItem
        Private mControl As SuperTabControlPanel

        Public Sub New()
            MyBase.New()
        End Sub

        Public Property AttachedControl As SuperTabControlPanel
            Get
                Return mControl
            End Get
            Set(value As SuperTabControlPanel)
                mControl = value
                If value IsNot Nothing Then value.TabItem = Me
            End Set
        End Property

        Friend Overrides Sub OnVisibleChanged()
            Dim tc = TryCast(ContainerControl, SuperTabControl)
            If tc IsNot Nothing Then tc.TabsChanged()
        End Sub
    End Class

    Public Class SuperTabControlPanel
        Inherits Panel
        Public Property TabItem As SuperTabItem
        Public Property ColorSchemeStyle As eDotNetBarStyle = eDotNetBarStyle.Office2007
    End Class

    Public Class SuperTabControlBox
        Inherits BaseItem
        Public ReadOnly Property CloseBox As New BaseItem
        Public ReadOnly Property MenuBox As New BaseItem
    End Class

    Public Class SuperTabStripSelectedTabChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property OldValue As BaseItem
        Public ReadOnly Property NewValue As BaseItem
        Public Sub New(oldValue As BaseItem, newValue As BaseItem)
            Me.OldValue = oldValue
            Me.NewValue = newValue
        End Sub
    End Class

    Public Delegate Sub SuperTabStripSelectedTabChangedEventHandler(sender As Object, e As SuperTabStripSelectedTabChangedEventArgs)

    ''' <summary>Tabs (SuperTabItems) along one side; the selected tab's panel fills the rest.</summary>
    Public Class SuperTabControl
        Inherits Control
        Implements ISupportInitialize
        Private ReadOnly mTabs As SubItemsCollection
        Private ReadOnly mStrip As New ToolStrip With {.GripStyle = ToolStripGripStyle.Hidden, .Dock = DockStyle.None, .CanOverflow = False}
        Private mSelected As SuperTabItem
        Private mAlign As eTabStripAlignment = eTabStripAlignment.Top

        Public Event SelectedTabChanged As SuperTabStripSelectedTabChangedEventHandler

        Public Sub New()
            mTabs = New SubItemsCollection(Me)
            Controls.Add(mStrip)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            TabsChanged()
        End Sub

        Public ReadOnly Property Tabs As SubItemsCollection
            Get
                Return mTabs
            End Get
        End Property

        Public ReadOnly Property ControlBox As New SuperTabControlBox
        Public Property CloseButtonOnTabsAlwaysDisplayed As Boolean
        ''' <summary>
        ''' Stored only: the tab buttons here size themselves to their text. DotNetBar gives each
        ''' tab this fixed size when the property is set.
        ''' </summary>
        Public Property FixedTabSize As Size
        ''' <summary>
        ''' Stored only: tabs in this stub can't be reordered by dragging. In DotNetBar, this
        ''' setting lets the user move tabs to a new order.
        ''' </summary>
        Public Property ReorderTabsEnabled As Boolean = True
        Public Property SelectedTabFont As Font
        Public Property TabFont As Font

        Public Property TabAlignment As eTabStripAlignment
            Get
                Return mAlign
            End Get
            Set(value As eTabStripAlignment)
                mAlign = value
                mStrip.LayoutStyle = If(value = eTabStripAlignment.Left OrElse value = eTabStripAlignment.Right, ToolStripLayoutStyle.VerticalStackWithOverflow, ToolStripLayoutStyle.HorizontalStackWithOverflow)
                PerformLayout()
            End Set
        End Property

        Private Function TabList() As List(Of SuperTabItem)
            Return mTabs.ToList().OfType(Of SuperTabItem)().ToList()
        End Function

        Public Property SelectedTab As SuperTabItem
            Get
                If mSelected Is Nothing OrElse Not mTabs.Contains(mSelected) Then mSelected = TabList().FirstOrDefault(Function(t) t.Visible)
                Return mSelected
            End Get
            Set(value As SuperTabItem)
                Dim old = mSelected
                If value Is old Then Return
                mSelected = value
                TabsChanged()
                RaiseEvent SelectedTabChanged(Me, New SuperTabStripSelectedTabChangedEventArgs(old, value))
            End Set
        End Property

        Public Property SelectedTabIndex As Integer
            Get
                Return mTabs.IndexOf(SelectedTab)
            End Get
            Set(value As Integer)
                If value >= 0 AndAlso value < mTabs.Count Then SelectedTab = TryCast(mTabs(value), SuperTabItem)
            End Set
        End Property

        Public ReadOnly Property SelectedPanel As SuperTabControlPanel
            Get
                Dim t = SelectedTab
                Return If(t Is Nothing, Nothing, t.AttachedControl)
            End Get
        End Property

        Friend Sub TabsChanged()
            mStrip.Items.Clear()
            Dim sel = SelectedTab
            For Each t In TabList()
                If Not t.Visible Then Continue For
                Dim tab = t
                Dim b As New ToolStripButton(t.Text) With {.Checked = (t Is sel), .ToolTipText = t.Tooltip}
                If TabFont IsNot Nothing Then b.Font = If(t Is sel AndAlso SelectedTabFont IsNot Nothing, SelectedTabFont, TabFont)
                AddHandler b.Click, Sub(s, e) SelectedTab = tab
                mStrip.Items.Add(b)
            Next
            PerformLayout()
        End Sub

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            PerformLayout()
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            TabsChanged()
        End Sub

        Protected Overrides Sub OnLayout(levent As LayoutEventArgs)
            MyBase.OnLayout(levent)
            If mStrip.Items.Count <> TabList().Where(Function(t) t.Visible).Count() Then
                TabsChanged()
                Return
            End If
            Dim r = ClientRectangle
            Dim ps = mStrip.PreferredSize
            Dim content = r
            Select Case mAlign
                Case eTabStripAlignment.Left
                    mStrip.Bounds = New Rectangle(r.X, r.Y, ps.Width, r.Height)
                    content = New Rectangle(r.X + ps.Width, r.Y, Math.Max(0, r.Width - ps.Width), r.Height)
                Case eTabStripAlignment.Right
                    mStrip.Bounds = New Rectangle(r.Right - ps.Width, r.Y, ps.Width, r.Height)
                    content = New Rectangle(r.X, r.Y, Math.Max(0, r.Width - ps.Width), r.Height)
                Case eTabStripAlignment.Bottom
                    mStrip.Bounds = New Rectangle(r.X, r.Bottom - ps.Height, r.Width, ps.Height)
                    content = New Rectangle(r.X, r.Y, r.Width, Math.Max(0, r.Height - ps.Height))
                Case Else
                    mStrip.Bounds = New Rectangle(r.X, r.Y, r.Width, ps.Height)
                    content = New Rectangle(r.X, r.Y + ps.Height, r.Width, Math.Max(0, r.Height - ps.Height))
            End Select
            Dim selPanel = SelectedPanel
            For Each c As Control In Controls
                Dim p = TryCast(c, SuperTabControlPanel)
                If p Is Nothing Then Continue For
                p.Dock = DockStyle.None
                p.Bounds = content
                p.Visible = (p Is selPanel)
            Next
        End Sub
    End Class

    ' ---- expandable panel and splitter ----
    Public Delegate Sub ExpandChangeEventHandler(sender As Object, e As ExpandedChangeEventArgs)

    Public Class ExpandedChangeEventArgs
        Inherits EventArgs
        Public ReadOnly Property NewExpandedValue As Boolean
        Public Property Cancel As Boolean
        Public Sub New(newValue As Boolean)
            NewExpandedValue = newValue
        End Sub
    End Class

    ''' <summary>Panel with a title bar; collapsing leaves only the title, expanding restores ExpandedBounds.</summary>
    Public Class ExpandablePanel
        Inherits PanelEx
        Private mExpanded As Boolean = True
        Private mExpandedBounds As Rectangle
        Private ReadOnly mTitle As New Label With {.Dock = DockStyle.Top, .Height = 22, .TextAlign = ContentAlignment.MiddleLeft}

        Public Event ExpandedChanging As ExpandChangeEventHandler

        Public Sub New()
            Controls.Add(mTitle)
            AddHandler mTitle.Click, Sub(s, e) Expanded = Not Expanded
        End Sub

        ''' <summary>
        ''' Stored only: the title is a plain Label that takes nothing from this style. DotNetBar
        ''' applies the title style to the panel's title bar.
        ''' </summary>
        Public ReadOnly Property TitleStyle As New ItemStyle

        Public Property TitleText As String
            Get
                Return mTitle.Text
            End Get
            Set(value As String)
                mTitle.Text = value
            End Set
        End Property

        Public Property ExpandedBounds As Rectangle
            Get
                If mExpanded Then Return Bounds
                Return mExpandedBounds
            End Get
            Set(value As Rectangle)
                mExpandedBounds = value
            End Set
        End Property

        Public Property Expanded As Boolean
            Get
                Return mExpanded
            End Get
            Set(value As Boolean)
                If value = mExpanded Then Return
                Dim e As New ExpandedChangeEventArgs(value)
                RaiseEvent ExpandedChanging(Me, e)
                If e.Cancel Then Return
                If value Then
                    mExpanded = True
                    If Not mExpandedBounds.IsEmpty Then Height = mExpandedBounds.Height
                Else
                    mExpandedBounds = Bounds
                    mExpanded = False
                    Height = mTitle.Height
                End If
            End Set
        End Property
    End Class

    Public Class ExpandableSplitter
        Inherits Splitter
        Public Property Style As eSplitterStyle
    End Class
End Namespace

Namespace DevComponents.DotNetBar.Controls
    Public Class ListViewEx
        Inherits ListView
        Public ReadOnly Property Border As New ElementStyle
    End Class

    Public Class ProgressBarX
        Inherits ProgressBar
        Public Shadows Property Style As eDotNetBarStyle = eDotNetBarStyle.Office2007
    End Class

    ''' <summary>Slider: a track bar between Minimum and Maximum; ValueChanged on every change.</summary>
    Public Class Slider
        Inherits Control
        Private ReadOnly mTrack As New TrackBar With {.Dock = DockStyle.Fill, .TickStyle = TickStyle.None, .AutoSize = False}

        Public Event ValueChanged As EventHandler

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            Controls.Add(mTrack)
            AddHandler mTrack.ValueChanged, Sub(s, e) RaiseEvent ValueChanged(Me, EventArgs.Empty)
        End Sub

        Public ReadOnly Property BackgroundStyle As New ElementStyle
        ''' <summary>
        ''' Stored only: this stub shows no text label beside the track. DotNetBar's slider shows or
        ''' hides its label according to this setting.
        ''' </summary>
        Public Property LabelVisible As Boolean = True
        Public Property Style As eDotNetBarStyle = eDotNetBarStyle.Office2007

        Public Property Value As Integer
            Get
                Return mTrack.Value
            End Get
            Set(value As Integer)
                mTrack.Value = Math.Max(mTrack.Minimum, Math.Min(mTrack.Maximum, value))
            End Set
        End Property

        Public Property Minimum As Integer
            Get
                Return mTrack.Minimum
            End Get
            Set(value As Integer)
                mTrack.Minimum = value
            End Set
        End Property

        Public Property Maximum As Integer
            Get
                Return mTrack.Maximum
            End Get
            Set(value As Integer)
                mTrack.Maximum = value
            End Set
        End Property
    End Class
End Namespace
