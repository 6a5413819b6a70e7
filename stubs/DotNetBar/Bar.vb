' Stand-in for DevComponents DotNetBar: Bar, DockSite, the document dock containers and DotNetBarManager.
' A Bar shows its items through a WinForms ToolStrip (MenuStrip / StatusStrip by bar type); a dock
' container bar shows tabs for its DockContainerItems and the selected item's control.
Namespace DevComponents.DotNetBar
    ''' <summary>
    ''' Imitates the DotNetBar bar and docking classes with plain WinForms controls. A Bar turns its
    ''' items into a ToolStrip, MenuStrip or StatusStrip. When it holds DockContainerItems or uses
    ''' the dock container layout, it shows a tab strip above or below the selected item's control
    ''' instead. Changes to the items, bar type or layout mark the bar dirty and rebuild it once
    ''' through BeginInvoke after its handle exists, and stay deferred while BeginInit calls
    ''' outnumber EndInit calls. A DockSite docks its visible bars in DockLine and adding order, or
    ''' in its DocumentDockContainer's order, and sizes itself to hold them. Tab selection and
    ''' closing are reported through the owning DotNetBarManager.
    ''' </summary>
    Public Delegate Sub RenderBarEventHandler(sender As Object, e As RenderBarEventArgs)

    Public Class Bar
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly mItems As SubItemsCollection
        Private mStrip As ToolStrip
        Private mTabs As ToolStrip
        Private mInit As Integer
        Private mDirty As Boolean = True
        Private mPending As Boolean
        Private mBarType As eBarType = eBarType.Toolbar
        Private mMenuBar As Boolean
        Private mLayoutType As eLayoutType = eLayoutType.Toolbar
        Private mSelected As DockContainerItem
        Private mTabAlign As eTabStripAlignment = eTabStripAlignment.Bottom
        Private mHiddenByItems As Boolean
        Friend mOwner As DotNetBarManager

        Public Event ItemClick As EventHandler
        Public Event PostRender As RenderBarEventHandler

        Public Sub New()
            mItems = New SubItemsCollection(Me)
            Size = New Size(100, 25)
        End Sub

        Public ReadOnly Property Items As SubItemsCollection
            Get
                Return mItems
            End Get
        End Property

        ''' <summary>
        ''' Style only stores its value in this stub and changes nothing about how the strip is
        ''' drawn, unlike DotNetBar, where the style selects the bar's rendering.
        ''' </summary>
        Public Property Style As eDotNetBarStyle = eDotNetBarStyle.Office2007
        Public Property DockSide As eDockSide = eDockSide.None
        Public Property Stretch As Boolean
        Public Property GrabHandleStyle As eGrabHandleStyle
        Public Property CanCustomize As Boolean = True
        Public Property CanHide As Boolean
        Public Property CloseSingleTab As Boolean
        Public Property DockLine As Integer
        Public Property DockOffset As Integer
        ''' <summary>
        ''' AutoHide only stores its value in this stub, unlike DotNetBar, where setting it on a
        ''' docked bar collapses the bar to an auto-hide tab at the edge of its dock site.
        ''' </summary>
        Public Property AutoHide As Boolean
        Public Property HideFloatingInactive As Boolean = True
        Public Property AutoSyncBarCaption As Boolean
        Public Property AcceptDropItems As Boolean = True
        Public Property CanUndock As Boolean = True
        Public Property PaddingBottom As Integer
        Public Property PaddingLeft As Integer
        Public Property PaddingTop As Integer
        Public Property PaddingRight As Integer
        Public Property TabNavigation As Boolean
        Public Property CanMove As Boolean = True
        Public Property SaveLayoutChanges As Boolean = True
        Public Property AntiAlias As Boolean
        Public Property CanAutoHide As Boolean = True
        Public Property CanDockBottom As Boolean = True
        Public Property CanDockLeft As Boolean = True
        Public Property CanDockRight As Boolean = True
        Public Property CanDockTab As Boolean = True
        Public Property CanDockTop As Boolean = True
        Public Property CanReorderTabs As Boolean = True
        Public Property WrapItemsFloat As Boolean = True
        Public Property Images As ImageList

        ''' <summary>
        ''' Fixed at Docked in this stub whatever the bar is doing, unlike DotNetBar, where the
        ''' state follows whether the bar is docked, floating or auto-hidden.
        ''' </summary>
        Public ReadOnly Property BarState As eBarState
            Get
                Return eBarState.Docked
            End Get
        End Property

        Public ReadOnly Property Owner As DotNetBarManager
            Get
                If mOwner IsNot Nothing Then Return mOwner
                Dim site = TryCast(Parent, DockSite)
                If site IsNot Nothing Then Return site.Manager
                Return Nothing
            End Get
        End Property

        Public Property BarType As eBarType
            Get
                Return mBarType
            End Get
            Set(value As eBarType)
                mBarType = value
                ScheduleRebuild()
            End Set
        End Property

        Public Property MenuBar As Boolean
            Get
                Return mMenuBar
            End Get
            Set(value As Boolean)
                mMenuBar = value
                ScheduleRebuild()
            End Set
        End Property

        Public Property LayoutType As eLayoutType
            Get
                Return mLayoutType
            End Get
            Set(value As eLayoutType)
                mLayoutType = value
                ScheduleRebuild()
            End Set
        End Property

        Public Property DockTabAlignment As eTabStripAlignment
            Get
                Return mTabAlign
            End Get
            Set(value As eTabStripAlignment)
                mTabAlign = value
                PerformLayout()
            End Set
        End Property

        Public ReadOnly Property VisibleItemCount As Integer
            Get
                Dim n = 0
                For Each it As BaseItem In mItems
                    If it.Visible Then n += 1
                Next
                Return n
            End Get
        End Property

        Private ReadOnly Property IsDockContainer As Boolean
            Get
                If mLayoutType = eLayoutType.DockContainer Then Return True
                For Each it As BaseItem In mItems
                    If TypeOf it Is DockContainerItem Then Return True
                Next
                Return False
            End Get
        End Property

        Private Function DockItems() As List(Of DockContainerItem)
            Return mItems.ToList().OfType(Of DockContainerItem)().ToList()
        End Function

        ''' <summary>The dock tab shown; setting it shows its control and raises the manager's DockTabChange.</summary>
        Public Property SelectedDockContainerItem As DockContainerItem
            Get
                If mSelected Is Nothing OrElse Not mItems.Contains(mSelected) OrElse Not mSelected.Visible Then
                    mSelected = DockItems().FirstOrDefault(Function(d) d.Visible)
                End If
                Return mSelected
            End Get
            Set(value As DockContainerItem)
                SelectDockItem(value, False)
            End Set
        End Property

        Public Property SelectedDockTab As Integer
            Get
                Dim d = SelectedDockContainerItem
                Return If(d Is Nothing, -1, mItems.IndexOf(d))
            End Get
            Set(value As Integer)
                If mInit > 0 OrElse value < 0 OrElse value >= mItems.Count Then Return
                SelectDockItem(TryCast(mItems(value), DockContainerItem), False)
            End Set
        End Property

        Friend Sub SelectDockItem(value As DockContainerItem, byUser As Boolean)
            Dim old = SelectedDockContainerItem
            If value Is Nothing OrElse value Is old Then
                If value IsNot Nothing Then PerformLayout()
                Return
            End If
            mSelected = value
            If mTabs IsNot Nothing Then SyncTabs()
            PerformLayout()
            Dim mgr = Owner
            If mgr IsNot Nothing Then
                mgr.RaiseDockTabChange(Me, old, value)
                If old IsNot Nothing Then mgr.RaiseActiveDockContainerChanged(old, False)
                mgr.RaiseActiveDockContainerChanged(value, True)
            End If
        End Sub

        Public Sub RecalcLayout()
            Rebuild()
            PerformLayout()
            Invalidate(True)
        End Sub

        Public Sub RecalcSize()
            RecalcLayout()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            mInit += 1
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            mInit -= 1
            If mInit <= 0 Then
                mInit = 0
                Rebuild()
            End If
        End Sub

        Friend Sub RaiseItemClick(item As BaseItem)
            RaiseEvent ItemClick(item, EventArgs.Empty)
        End Sub

        Friend Sub ItemsChanged()
            ScheduleRebuild()
        End Sub

        Friend Sub ItemVisibilityChanged(item As BaseItem)
            If TypeOf item Is DockContainerItem Then
                Dim anyVisible = DockItems().Any(Function(d) d.Visible)
                If Not anyVisible AndAlso WantsVisible Then
                    mHiddenByItems = True
                    Visible = False
                ElseIf anyVisible AndAlso Not WantsVisible AndAlso (mHiddenByItems OrElse item.Visible) Then
                    mHiddenByItems = False
                    Visible = True
                End If
                If mTabs IsNot Nothing Then SyncTabs()
                PerformLayout()
            End If
        End Sub

        Private Sub ScheduleRebuild()
            mDirty = True
            If mInit > 0 Then Return
            If IsHandleCreated AndAlso Not mPending Then
                mPending = True
                BeginInvoke(New MethodInvoker(Sub()
                                                  mPending = False
                                                  If mDirty Then Rebuild()
                                              End Sub))
            End If
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            If mDirty Then Rebuild()
        End Sub

        ''' <summary>Whether the bar itself is set visible (Visible reads False until its form shows).</summary>
        Friend WantsVisible As Boolean = True
        Friend SiteSeq As Integer

        Protected Overrides Sub SetVisibleCore(value As Boolean)
            WantsVisible = value
            MyBase.SetVisibleCore(value)
        End Sub

        ''' <summary>Builds the ToolStrip views of the items (or the dock tabs).</summary>
        Private Sub Rebuild()
            mDirty = False
            SuspendLayout()
            If mStrip IsNot Nothing Then
                BaseItem.ClearViews(mStrip.Items)
                Controls.Remove(mStrip)
                mStrip.Dispose()
                mStrip = Nothing
            End If
            If mTabs IsNot Nothing Then
                Controls.Remove(mTabs)
                mTabs.Dispose()
                mTabs = Nothing
            End If
            If IsDockContainer Then
                mTabs = New ToolStrip With {.GripStyle = ToolStripGripStyle.Hidden, .Dock = DockStyle.None, .CanOverflow = False}
                Controls.Add(mTabs)
                SyncTabs()
            Else
                If mMenuBar OrElse mBarType = eBarType.MenuBar Then
                    mStrip = New MenuStrip()
                ElseIf mBarType = eBarType.StatusBar Then
                    mStrip = New StatusStrip With {.SizingGrip = False}
                Else
                    mStrip = New ToolStrip With {.GripStyle = ToolStripGripStyle.Hidden}
                End If
                mStrip.Dock = DockStyle.None
                mStrip.Stretch = True
                If Font IsNot Nothing Then mStrip.Font = Font
                If Images IsNot Nothing Then mStrip.ImageList = Images
                AddHandler mStrip.Paint, Sub(s, e) RaiseEvent PostRender(Me, New RenderBarEventArgs(Me, e.Graphics, mStrip.ClientRectangle))
                BaseItem.BuildViews(mItems, mStrip.Items, TypeOf mStrip Is MenuStrip)
                Controls.Add(mStrip)
            End If
            ResumeLayout(False)
            PerformLayout()
        End Sub

        Private Sub SyncTabs()
            mTabs.Items.Clear()
            Dim sel = SelectedDockContainerItem
            For Each d In DockItems()
                If Not d.Visible Then Continue For
                Dim item = d
                Dim b As New ToolStripButton(d.Text) With {.Checked = (d Is sel), .Tag = d}
                AddHandler b.Click, Sub(s, e)
                                        SelectDockItem(item, True)
                                        item.RaiseClickFromTab()
                                    End Sub
                mTabs.Items.Add(b)
            Next
            If sel IsNot Nothing AndAlso sel.CanClose <> eDockContainerClose.No Then
                Dim closeButton As New ToolStripButton("x") With {.Alignment = ToolStripItemAlignment.Right, .ToolTipText = "Close"}
                AddHandler closeButton.Click, Sub(s, e) CloseDockTab(sel)
                mTabs.Items.Add(closeButton)
            End If
        End Sub

        ''' <summary>The user closes a dock tab: it hides, and the manager raises DockTabClosed.</summary>
        Friend Sub CloseDockTab(item As DockContainerItem)
            item.Visible = False
            Dim mgr = Owner
            If mgr IsNot Nothing Then mgr.RaiseDockTabClosed(Me, item)
        End Sub

        Protected Overrides Sub OnLayout(levent As LayoutEventArgs)
            MyBase.OnLayout(levent)
            Dim r = ClientRectangle
            If mStrip IsNot Nothing Then
                mStrip.Bounds = r
            ElseIf mTabs IsNot Nothing Then
                Dim visibleCount = DockItems().Where(Function(d) d.Visible).Count()
                Dim showTabs = visibleCount > 0
                mTabs.Visible = showTabs
                Dim content = r
                If showTabs Then
                    Dim h = mTabs.PreferredSize.Height
                    Select Case mTabAlign
                        Case eTabStripAlignment.Top
                            mTabs.Bounds = New Rectangle(r.X, r.Y, r.Width, h)
                            content = New Rectangle(r.X, r.Y + h, r.Width, Math.Max(0, r.Height - h))
                        Case Else
                            mTabs.Bounds = New Rectangle(r.X, r.Bottom - h, r.Width, h)
                            content = New Rectangle(r.X, r.Y, r.Width, Math.Max(0, r.Height - h))
                    End Select
                End If
                Dim sel = SelectedDockContainerItem
                For Each d In DockItems()
                    If d.Control Is Nothing Then Continue For
                    If d.Control.Parent IsNot Me Then Controls.Add(d.Control)
                    d.Control.Dock = DockStyle.None
                    d.Control.Bounds = content
                    d.Control.Visible = (d Is sel AndAlso d.Visible)
                Next
            End If
        End Sub

        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            If mStrip IsNot Nothing Then mStrip.Font = Font
        End Sub
    End Class

    ''' <summary>An edge (or the middle) of the form where bars are laid.</summary>
    Public Class DockSite
        Inherits Control
        Friend Manager As DotNetBarManager
        Private mDoc As DocumentDockContainer
        Private mFitting As Boolean
        Private mSeq As Integer

        Public Property DocumentDockContainer As DocumentDockContainer
            Get
                Return mDoc
            End Get
            Set(value As DocumentDockContainer)
                mDoc = value
                Fit()
            End Set
        End Property

        Friend Function Bars() As List(Of Bar)
            Return Controls.OfType(Of Bar)().OrderBy(Function(b) b.SiteSeq).ToList()
        End Function

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            Dim b = TryCast(e.Control, Bar)
            If b IsNot Nothing Then
                mSeq += 1
                b.SiteSeq = mSeq
                AddHandler b.VisibleChanged, AddressOf ChildChanged
                AddHandler b.Resize, AddressOf ChildChanged
            End If
            Fit()
        End Sub

        Protected Overrides Sub OnControlRemoved(e As ControlEventArgs)
            MyBase.OnControlRemoved(e)
            Dim b = TryCast(e.Control, Bar)
            If b IsNot Nothing Then
                RemoveHandler b.VisibleChanged, AddressOf ChildChanged
                RemoveHandler b.Resize, AddressOf ChildChanged
            End If
            Fit()
        End Sub

        Private Sub ChildChanged(sender As Object, e As EventArgs)
            Fit()
        End Sub

        Private Function DocIndex(b As Bar) As Integer
            For i = 0 To mDoc.Documents.Count - 1
                Dim bc = TryCast(mDoc.Documents(i), DocumentBarContainer)
                If bc IsNot Nothing AndAlso bc.Bar Is b Then Return i
            Next
            Return Integer.MaxValue
        End Function

        Private Function DocSize(b As Bar) As Size
            If mDoc IsNot Nothing Then
                For Each c In mDoc.Documents
                    Dim bc = TryCast(c, DocumentBarContainer)
                    If bc IsNot Nothing AndAlso bc.Bar Is b Then Return New Size(bc.Width, bc.Height)
                Next
            End If
            Return b.Size
        End Function

        ''' <summary>Stacks the visible bars along the site and sizes the site to hold them.</summary>
        Friend Sub Fit()
            If mFitting Then Return
            mFitting = True
            Try
                Dim vis = Bars().Where(Function(b) b.WantsVisible).ToList()
                Dim horizontalSite = (Dock = DockStyle.Top OrElse Dock = DockStyle.Bottom)
                Dim verticalSite = (Dock = DockStyle.Left OrElse Dock = DockStyle.Right)
                Dim docLayout = mDoc IsNot Nothing AndAlso mDoc.Documents.Count > 0
                If docLayout Then vis = vis.OrderBy(Function(b) DocIndex(b)).ThenBy(Function(b) b.SiteSeq).ToList()
                For i = 0 To vis.Count - 1
                    Dim b = vis(i)
                    Dim sz = DocSize(b)
                    If Dock = DockStyle.Fill Then
                        b.Dock = DockStyle.Fill
                    ElseIf docLayout Then
                        Dim last = (i = vis.Count - 1)
                        If mDoc.Orientation = eOrientation.Vertical Then
                            b.Dock = If(last, DockStyle.Fill, DockStyle.Top)
                            If Not last Then b.Height = sz.Height
                        Else
                            b.Dock = If(last, DockStyle.Fill, DockStyle.Left)
                            If Not last Then b.Width = sz.Width
                        End If
                    ElseIf b.Dock = DockStyle.None Then
                        b.Dock = If(verticalSite, DockStyle.Left, If(Dock = DockStyle.Bottom, DockStyle.Bottom, DockStyle.Top))
                    End If
                Next
                If horizontalSite OrElse verticalSite Then
                    ' Docking goes from the last child to the first: the first bar (lower DockLine, then
                    ' earlier added; or first in the document container) lies nearest the form's edge.
                    Dim order = If(docLayout, vis, vis.OrderBy(Function(b) b.DockLine).ThenBy(Function(b) b.SiteSeq).ToList())
                    For i = 0 To order.Count - 1
                        Controls.SetChildIndex(order(i), Controls.Count - 1 - i)
                    Next
                End If
                If horizontalSite Then
                    Dim h = 0
                    For Each b In vis
                        Dim sh = DocSize(b).Height
                        h = If(docLayout AndAlso mDoc.Orientation = eOrientation.Horizontal, Math.Max(h, sh), h + sh)
                    Next
                    Height = h
                ElseIf verticalSite Then
                    Dim w = 0
                    For Each b In vis
                        Dim sw = DocSize(b).Width
                        w = If(docLayout AndAlso mDoc.Orientation = eOrientation.Vertical, Math.Max(w, sw), w + sw)
                    Next
                    Width = w
                End If
            Finally
                mFitting = False
            End Try
        End Sub
    End Class

    Public Class DocumentBaseContainer
    End Class

    Public Class DocumentBarContainer
        Inherits DocumentBaseContainer
        Public ReadOnly Property Bar As Bar
        Public Property Width As Integer
        Public Property Height As Integer
        Public Sub New(bar As Bar, width As Integer, height As Integer)
            Me.Bar = bar
            Me.Width = width
            Me.Height = height
        End Sub
    End Class

    Public Class DocumentDockContainer
        Inherits DocumentBaseContainer
        Public ReadOnly Property Documents As New List(Of DocumentBaseContainer)
        Public Property Orientation As eOrientation
        Public Sub New()
        End Sub
        Public Sub New(documents As DocumentBaseContainer(), orientation As eOrientation)
            If documents IsNot Nothing Then Me.Documents.AddRange(documents)
            Me.Orientation = orientation
        End Sub
    End Class

    ''' <summary>A dock tab: its Control (a PanelDockContainer) shows in the bar when the tab is selected.</summary>
    Public Class DockContainerItem
        Inherits BaseItem
        Private mControl As Control

        Public Event GotFocus As EventHandler

        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(sName As String)
            MyBase.New(sName)
        End Sub
        Public Sub New(sName As String, itemText As String)
            MyBase.New(sName, itemText)
        End Sub

        Public Property CanClose As eDockContainerClose = eDockContainerClose.Inherit

        Public Property Control As Control
            Get
                Return mControl
            End Get
            Set(value As Control)
                mControl = value
                Dim bar = TryCast(ContainerControl, Bar)
                If bar IsNot Nothing Then bar.PerformLayout()
            End Set
        End Property

        Public Overrides Sub Focus()
            Dim bar = TryCast(ContainerControl, Bar)
            If bar IsNot Nothing Then bar.SelectDockItem(Me, False)
            If mControl IsNot Nothing Then mControl.Focus()
            RaiseEvent GotFocus(Me, EventArgs.Empty)
        End Sub

        Friend Sub RaiseClickFromTab()
            DoClick()
        End Sub

        Friend Overrides Function CreateView(inMenu As Boolean) As ToolStripItem
            Return Nothing
        End Function
    End Class

    ''' <summary>Items the manager holds, by name.</summary>
    Public Class Items
        Inherits ItemList
        Private ReadOnly mOwner As DotNetBarManager

        Friend Sub New(owner As DotNetBarManager)
            mOwner = owner
        End Sub

        Public Function Add(item As BaseItem) As Integer
            mList.Add(item)
            item.mManager = mOwner
            Return mList.Count - 1
        End Function
    End Class

    ''' <summary>The manager's bars (those in its dock sites and those added), by name or index.</summary>
    Public Class Bars
        Implements IEnumerable
        Private ReadOnly mOwner As DotNetBarManager
        Friend ReadOnly Extra As New List(Of Bar)

        Friend Sub New(owner As DotNetBarManager)
            mOwner = owner
        End Sub

        Private Function All() As List(Of Bar)
            Dim l As New List(Of Bar)
            For Each s In mOwner.Sites()
                For Each b In s.Bars()
                    If Not l.Contains(b) Then l.Add(b)
                Next
            Next
            For Each b In Extra
                If Not l.Contains(b) Then l.Add(b)
            Next
            Return l
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return All().Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As Bar
            Get
                Return All()(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(name As String) As Bar
            Get
                Return All().FirstOrDefault(Function(b) String.Equals(b.Name, name, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property

        Public Function Add(bar As Bar) As Integer
            If Not Extra.Contains(bar) Then Extra.Add(bar)
            bar.mOwner = mOwner
            Return Count - 1
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return All().GetEnumerator()
        End Function
    End Class

    Public Class ShortcutsCollection
        Inherits System.Collections.ObjectModel.Collection(Of eShortcut)
    End Class
End Namespace
