' Stand-in for DevComponents DotNetBar: DotNetBarManager, the hub of bars, items, popups and dock sites,
' and the event argument classes it raises.
Namespace DevComponents.DotNetBar
    Partial Public Class DotNetBarManager
        Inherits Component

        Private ReadOnly mItems As Items
        Private ReadOnly mBars As Bars
        Private ReadOnly mPopups As New List(Of BaseItem)
        Private ReadOnly mShortcuts As New ShortcutsCollection
        Private mSites(8) As DockSite
        Private mParentForm As Form

        Public Event ItemClick As EventHandler
        Public Event PopupShowing As EventHandler
        Public Event ExpandedChange As EventHandler
        Public Event ItemTextChanged As EventHandler
        Public Event LostFocus As EventHandler
        Public Event DockTabChange As DockTabChangeEventHandler
        Public Event ActiveDockContainerChanged As ActiveDockContainerChangedEventHandler
        Public Event DockTabClosed As DockTabClosingEventHandler
        Public Event DefinitionLoaded As EventHandler
        Public Event BarClosing As BarClosingEventHandler
        Public Event BarDock As EventHandler
        Public Event BarTearOff As EventHandler
        Public Event BarUndock As EventHandler
        Public Event BeforeDockTabDisplay As EventHandler
        Public Event EndUserCustomize As EndUserCustomizeEventHandler
        Public Event UserCustomize As EventHandler

        Public Sub New()
            mItems = New Items(Me)
            mBars = New Bars(Me)
        End Sub

        Public Sub New(container As IContainer)
            Me.New()
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public ReadOnly Property Items As Items
            Get
                Return mItems
            End Get
        End Property

        Public ReadOnly Property Bars As Bars
            Get
                Return mBars
            End Get
        End Property

        Public ReadOnly Property AutoDispatchShortcuts As ShortcutsCollection
            Get
                Return mShortcuts
            End Get
        End Property

        Public Property Style As eDotNetBarStyle = eDotNetBarStyle.Office2007
        Public Property EnableFullSizeDock As Boolean = True
        Public Property LicenseKey As String = ""
        ''' <summary>
        ''' SuspendLayout is only stored in this stub. In DotNetBar, setting it to true holds back
        ''' layout of the bars the manager handles until it is set back to false.
        ''' </summary>
        Public Property SuspendLayout As Boolean
        Public Property Images As ImageList
        Public Property UseGlobalColorScheme As Boolean

        Public Property ParentForm As Form
            Get
                Return mParentForm
            End Get
            Set(value As Form)
                mParentForm = value
            End Set
        End Property

        Private Function SetSite(i As Integer, value As DockSite) As DockSite
            mSites(i) = value
            If value IsNot Nothing Then value.Manager = Me
            Return value
        End Function

        Public Property LeftDockSite As DockSite
            Get
                Return mSites(0)
            End Get
            Set(value As DockSite)
                SetSite(0, value)
            End Set
        End Property
        Public Property RightDockSite As DockSite
            Get
                Return mSites(1)
            End Get
            Set(value As DockSite)
                SetSite(1, value)
            End Set
        End Property
        Public Property TopDockSite As DockSite
            Get
                Return mSites(2)
            End Get
            Set(value As DockSite)
                SetSite(2, value)
            End Set
        End Property
        Public Property BottomDockSite As DockSite
            Get
                Return mSites(3)
            End Get
            Set(value As DockSite)
                SetSite(3, value)
            End Set
        End Property
        Public Property FillDockSite As DockSite
            Get
                Return mSites(4)
            End Get
            Set(value As DockSite)
                SetSite(4, value)
            End Set
        End Property
        Public Property ToolbarLeftDockSite As DockSite
            Get
                Return mSites(5)
            End Get
            Set(value As DockSite)
                SetSite(5, value)
            End Set
        End Property
        Public Property ToolbarRightDockSite As DockSite
            Get
                Return mSites(6)
            End Get
            Set(value As DockSite)
                SetSite(6, value)
            End Set
        End Property
        Public Property ToolbarTopDockSite As DockSite
            Get
                Return mSites(7)
            End Get
            Set(value As DockSite)
                SetSite(7, value)
            End Set
        End Property
        Public Property ToolbarBottomDockSite As DockSite
            Get
                Return mSites(8)
            End Get
            Set(value As DockSite)
                SetSite(8, value)
            End Set
        End Property

        Friend Function Sites() As List(Of DockSite)
            Return mSites.Where(Function(s) s IsNot Nothing).Distinct().ToList()
        End Function

        ''' <summary>Lets a popup item (context menu) raise this manager's events.</summary>
        Public Sub RegisterPopup(item As PopupItem)
            If item Is Nothing Then Return
            item.mManager = Me
            If Not mPopups.Contains(item) Then mPopups.Add(item)
        End Sub

        ''' <summary>Every item the manager reaches: bar items, its own items, registered popups, and their sub items.</summary>
        Friend Function AllItems() As List(Of BaseItem)
            Dim l As New List(Of BaseItem)
            Dim seen As New HashSet(Of BaseItem)
            Dim walk As Action(Of IEnumerable) = Nothing
            walk = Sub(col)
                       For Each it As BaseItem In col
                           If seen.Add(it) Then
                               l.Add(it)
                               walk(it.SubItems)
                           End If
                       Next
                   End Sub
            For Each b As Bar In mBars
                walk(b.Items)
            Next
            walk(mItems)
            walk(mPopups)
            Return l
        End Function

        ''' <summary>The first item of that name (bars first), or Nothing.</summary>
        Public Function GetItem(itemName As String) As BaseItem
            Return AllItems().FirstOrDefault(Function(i) String.Equals(i.Name, itemName, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>All items of that name.</summary>
        Public Function GetItems(itemName As String) As ArrayList
            Return New ArrayList(AllItems().Where(Function(i) String.Equals(i.Name, itemName, StringComparison.OrdinalIgnoreCase)).ToList())
        End Function

        ''' <summary>The bar that holds the item (or its topmost parent).</summary>
        Public Function GetItemBar(item As BaseItem) As Bar
            If item Is Nothing Then Return Nothing
            Return TryCast(item.ContainerControl, Bar)
        End Function

        ' ---- events raised by items and bars ----
        Friend Sub RaiseItemClick(item As BaseItem)
            RaiseEvent ItemClick(item, EventArgs.Empty)
        End Sub
        Friend Sub RaisePopupShowing(item As BaseItem)
            RaiseEvent PopupShowing(item, EventArgs.Empty)
        End Sub
        Friend Sub RaiseExpandedChange(item As BaseItem)
            RaiseEvent ExpandedChange(item, EventArgs.Empty)
        End Sub
        Friend Sub RaiseItemTextChanged(item As BaseItem)
            RaiseEvent ItemTextChanged(item, EventArgs.Empty)
        End Sub
        Friend Sub RaiseLostFocus(item As BaseItem)
            RaiseEvent LostFocus(item, EventArgs.Empty)
        End Sub
        Friend Sub RaiseDockTabChange(bar As Bar, oldTab As DockContainerItem, newTab As DockContainerItem)
            RaiseEvent DockTabChange(bar, New DockTabChangeEventArgs(oldTab, newTab))
        End Sub
        Friend Sub RaiseActiveDockContainerChanged(item As DockContainerItem, isActive As Boolean)
            RaiseEvent ActiveDockContainerChanged(Me, New ActiveDockContainerChangedEventArgs(item, isActive))
        End Sub
        Friend Sub RaiseDockTabClosed(bar As Bar, item As DockContainerItem)
            RaiseEvent DockTabClosed(bar, New DockTabClosingEventArgs(item))
        End Sub
        Friend Sub RaiseDefinitionLoaded()
            RaiseEvent DefinitionLoaded(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Delegate Sub DockTabChangeEventHandler(sender As Object, e As DockTabChangeEventArgs)
    Public Delegate Sub ActiveDockContainerChangedEventHandler(sender As Object, e As ActiveDockContainerChangedEventArgs)
    Public Delegate Sub DockTabClosingEventHandler(sender As Object, e As DockTabClosingEventArgs)
    Public Delegate Sub BarClosingEventHandler(sender As Object, e As BarClosingEventArgs)
    Public Delegate Sub EndUserCustomizeEventHandler(sender As Object, e As EndUserCustomizeEventArgs)

    Public Class DockTabChangeEventArgs
        Inherits EventArgs
        Public ReadOnly Property OldTab As DockContainerItem
        Public ReadOnly Property NewTab As DockContainerItem
        Public Property Cancel As Boolean
        Public Sub New(oldTab As DockContainerItem, newTab As DockContainerItem)
            Me.OldTab = oldTab
            Me.NewTab = newTab
        End Sub
    End Class

    Public Class ActiveDockContainerChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property Item As DockContainerItem
        Public ReadOnly Property IsActive As Boolean
        Public Sub New(item As DockContainerItem, isActive As Boolean)
            Me.Item = item
            Me.IsActive = isActive
        End Sub
    End Class

    Public Class DockTabClosingEventArgs
        Inherits EventArgs
        Public ReadOnly Property DockContainerItem As DockContainerItem
        Public Property Cancel As Boolean
        Public Sub New(item As DockContainerItem)
            DockContainerItem = item
        End Sub
    End Class

    Public Class BarClosingEventArgs
        Inherits EventArgs
        Public Property Cancel As Boolean
    End Class

    Public Class EndUserCustomizeEventArgs
        Inherits EventArgs
    End Class

    Public Class RenderBarEventArgs
        Inherits EventArgs
        Public ReadOnly Property Bar As Bar
        Public ReadOnly Property Graphics As Graphics
        Public ReadOnly Property Bounds As Rectangle
        Public Sub New(bar As Bar, g As Graphics, bounds As Rectangle)
            Me.Bar = bar
            Graphics = g
            Me.Bounds = bounds
        End Sub
    End Class
End Namespace
