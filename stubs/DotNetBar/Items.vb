' Stand-in for DevComponents DotNetBar: items (BaseItem, ButtonItem, LabelItem, ControlContainerItem, ...)
' and their collections. Items are shown through WinForms ToolStrip items ("views") that Bars and popup
' menus build from them; property changes reach every view at once.
Namespace DevComponents.DotNetBar
    ''' <summary>Items found by index or by name: what the manager's collection and a bar's or item's share.</summary>
    Public MustInherit Class ItemList
        Implements IEnumerable
        Friend ReadOnly mList As New List(Of BaseItem)

        Public ReadOnly Property Count As Integer
            Get
                Return mList.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As BaseItem
            Get
                Return mList(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(name As String) As BaseItem
            Get
                For Each it In mList
                    If String.Equals(it.Name, name, StringComparison.OrdinalIgnoreCase) Then Return it
                Next
                Return Nothing
            End Get
        End Property

        Public Function Contains(name As String) As Boolean
            Return Item(name) IsNot Nothing
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mList.ToArray().GetEnumerator()
        End Function
    End Class

    ''' <summary>Items of a Bar, of an item's popup, or of a ButtonX; found by index or by name.</summary>
    Public Class SubItemsCollection
        Inherits ItemList
        Friend ReadOnly Owner As Object

        Friend Sub New(owner As Object)
            Me.Owner = owner
        End Sub

        Public Function Add(item As BaseItem) As Integer
            Insert(mList.Count, item)
            Return mList.Count - 1
        End Function

        Public Sub AddRange(items As BaseItem())
            For Each it In items
                Add(it)
            Next
        End Sub

        Public Sub Insert(index As Integer, item As BaseItem)
            If item Is Nothing Then Throw New ArgumentNullException(NameOf(item))
            mList.Insert(index, item)
            item.SetParent(Owner)
            Changed()
        End Sub

        Public Sub Remove(index As Integer)
            Dim it = mList(index)
            mList.RemoveAt(index)
            it.SetParent(Nothing)
            Changed()
        End Sub

        Public Sub Remove(item As BaseItem)
            If mList.Remove(item) Then
                item.SetParent(Nothing)
                Changed()
            End If
        End Sub

        Public Sub Remove(name As String)
            Dim it = Item(name)
            If it IsNot Nothing Then Remove(it)
        End Sub

        Public Sub Clear()
            For Each it In mList
                it.SetParent(Nothing)
            Next
            mList.Clear()
            Changed()
        End Sub

        Public Overloads Function Contains(item As BaseItem) As Boolean
            Return mList.Contains(item)
        End Function

        Public Function IndexOf(item As BaseItem) As Integer
            Return mList.IndexOf(item)
        End Function

        Friend Function ToList() As List(Of BaseItem)
            Return New List(Of BaseItem)(mList)
        End Function

        Private Sub Changed()
            Dim bar = TryCast(Owner, Bar)
            If bar IsNot Nothing Then bar.ItemsChanged()
        End Sub
    End Class

    ''' <summary>Base of every item.</summary>
    <ToolboxItem(False), DesignTimeVisible(False)>
    Public Class BaseItem
        Inherits Component

        Private mName As String = ""
        Private mText As String = ""
        Private mVisible As Boolean = True
        Private mEnabled As Boolean = True
        Private mTooltip As String = ""
        Private mParent As BaseItem
        Private mContainer As Object
        Friend mManager As DotNetBarManager
        Friend mViews As New List(Of ToolStripItem)
        Friend mExpanded As Boolean
        Private mSubItems As SubItemsCollection

        Public Event Click As EventHandler

        Public Sub New()
            mSubItems = New SubItemsCollection(Me)
        End Sub

        Public Sub New(sName As String)
            Me.New()
            mName = sName
        End Sub

        Public Sub New(sName As String, itemText As String)
            Me.New()
            mName = sName
            mText = itemText
        End Sub

        Public Property Name As String
            Get
                Return mName
            End Get
            Set(value As String)
                mName = value
            End Set
        End Property

        Public Overridable Property Text As String
            Get
                Return mText
            End Get
            Set(value As String)
                If value Is Nothing Then value = ""
                If value = mText Then Return
                mText = value
                SyncViews()
                Propagate(Sub(o) o.mText = value)
                Dim mgr = GetOwner()
                If mgr IsNot Nothing Then mgr.RaiseItemTextChanged(Me)
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return mVisible
            End Get
            Set(value As Boolean)
                If value = mVisible Then Return
                mVisible = value
                SyncViews()
                Propagate(Sub(o) o.mVisible = value)
                OnVisibleChanged()
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return mEnabled
            End Get
            Set(value As Boolean)
                mEnabled = value
                SyncViews()
                Propagate(Sub(o) o.mEnabled = value)
            End Set
        End Property

        Public Property Tooltip As String
            Get
                Return mTooltip
            End Get
            Set(value As String)
                mTooltip = If(value, "")
                SyncViews()
            End Set
        End Property

        Public Property GlobalName As String = ""
        Public Property GlobalItem As Boolean = True
        Public Property BeginGroup As Boolean
        Public Property Category As String = ""
        Public Property Description As String = ""
        Public Property Tag As Object
        Public Property Style As eDotNetBarStyle = eDotNetBarStyle.StyleManagerControlled
        Public Property Stretch As Boolean
        ''' <summary>
        ''' ItemAlignment is only stored and no view reads it, so an item never moves to the centre
        ''' or far end of its bar, unlike DotNetBar, where Center and Far align the item that way.
        ''' </summary>
        Public Property ItemAlignment As eItemAlignment

        Public ReadOnly Property SubItems As SubItemsCollection
            Get
                Return mSubItems
            End Get
        End Property

        Public ReadOnly Property Parent As BaseItem
            Get
                Return mParent
            End Get
        End Property

        ''' <summary>The control (Bar, ButtonX, ...) holding the top of this item's tree.</summary>
        Public ReadOnly Property ContainerControl As Object
            Get
                Dim root As BaseItem = Me
                While root.mParent IsNot Nothing
                    root = root.mParent
                End While
                Return root.mContainer
            End Get
        End Property

        Public ReadOnly Property Expanded As Boolean
            Get
                Return mExpanded
            End Get
        End Property

        Public Overridable Sub Focus()
            For Each v In mViews
                If Not v.IsDisposed Then v.Select()
            Next
        End Sub

        ''' <summary>A copy of this item and its sub items (name, text, state; not its views).</summary>
        Public Overridable Function Copy() As BaseItem
            Dim c = DirectCast(MemberwiseClone(), BaseItem)
            c.mViews = New List(Of ToolStripItem)
            c.mParent = Nothing
            c.mContainer = Nothing
            c.mExpanded = False
            c.mSubItems = New SubItemsCollection(c)
            For Each s As BaseItem In mSubItems
                c.mSubItems.Add(s.Copy())
            Next
            Return c
        End Function

        Friend Sub SetParent(owner As Object)
            mParent = TryCast(owner, BaseItem)
            mContainer = If(TypeOf owner Is BaseItem, Nothing, owner)
        End Sub

        Friend Overridable Sub OnVisibleChanged()
            Dim bar = TryCast(ContainerControl, Bar)
            If bar IsNot Nothing AndAlso mParent Is Nothing Then bar.ItemVisibilityChanged(Me)
        End Sub

        ''' <summary>The manager this item answers to: its bar's owner, or the manager it was registered with.</summary>
        Friend Function GetOwner() As DotNetBarManager
            Dim root As BaseItem = Me
            While root.mManager Is Nothing AndAlso root.mParent IsNot Nothing
                root = root.mParent
            End While
            If root.mManager IsNot Nothing Then Return root.mManager
            Dim bar = TryCast(root.mContainer, Bar)
            If bar IsNot Nothing Then Return bar.Owner
            Return Nothing
        End Function

        ''' <summary>Applies a change to the other global items of the same GlobalName.</summary>
        Friend Sub Propagate(apply As Action(Of BaseItem))
            If Not GlobalItem OrElse String.IsNullOrEmpty(GlobalName) Then Return
            Dim mgr = GetOwner()
            If mgr Is Nothing Then Return
            For Each o In mgr.AllItems()
                If o IsNot Me AndAlso o.GlobalItem AndAlso String.Equals(o.GlobalName, GlobalName, StringComparison.OrdinalIgnoreCase) Then
                    apply(o)
                    o.SyncViews()
                End If
            Next
        End Sub

        ''' <summary>A click from a view or code: Click, then the bar's and the manager's ItemClick.</summary>
        Friend Overridable Sub DoClick()
            If Not mEnabled Then Return
            RaiseEvent Click(Me, EventArgs.Empty)
            Dim root As BaseItem = Me
            While root.mParent IsNot Nothing
                root = root.mParent
            End While
            Dim bar = TryCast(root.mContainer, Bar)
            If bar IsNot Nothing Then bar.RaiseItemClick(Me)
            Dim mgr = GetOwner()
            If mgr IsNot Nothing Then mgr.RaiseItemClick(Me)
        End Sub

        Friend Function GetImageList() As ImageList
            Dim bar = TryCast(ContainerControl, Bar)
            If bar IsNot Nothing AndAlso bar.Images IsNot Nothing Then Return bar.Images
            Dim mgr = GetOwner()
            If mgr IsNot Nothing Then Return mgr.Images
            Return Nothing
        End Function

        ' ---- views ----
        Friend Overridable Function CreateViews(inMenu As Boolean) As List(Of ToolStripItem)
            Dim l As New List(Of ToolStripItem)
            Dim v = CreateView(inMenu)
            If v IsNot Nothing Then l.Add(v)
            Return l
        End Function

        Friend Overridable Function CreateView(inMenu As Boolean) As ToolStripItem
            Dim v As ToolStripItem = If(inMenu, New ToolStripMenuItem(), CType(New ToolStripButton(), ToolStripItem))
            AddHandler v.Click, Sub(s, e) DoClick()
            Return v
        End Function

        Friend Sub AddView(v As ToolStripItem)
            v.Tag = Me
            mViews.Add(v)
            SyncView(v)
        End Sub

        Friend Sub SyncViews()
            mViews.RemoveAll(Function(v) v.IsDisposed)
            For Each v In mViews.ToArray()
                SyncView(v)
            Next
        End Sub

        Friend Overridable Sub SyncView(v As ToolStripItem)
            If Not TypeOf v Is ToolStripControlHost Then v.Text = mText
            v.Enabled = mEnabled
            v.Available = mVisible
            v.ToolTipText = mTooltip
        End Sub

        ''' <summary>Builds the views of items into a ToolStrip item collection.</summary>
        Friend Shared Sub BuildViews(items As SubItemsCollection, target As ToolStripItemCollection, inMenu As Boolean)
            For Each it As BaseItem In items
                Dim vs = it.CreateViews(inMenu)
                If vs.Count = 0 Then Continue For
                If it.BeginGroup AndAlso target.Count > 0 Then target.Add(New ToolStripSeparator())
                For Each v In vs
                    ' Mono's host disposes its control even from the finalizer: hosts are only disposed explicitly.
                    If TypeOf v Is ToolStripControlHost Then GC.SuppressFinalize(v)
                    If v.Tag Is Nothing Then it.AddView(v)
                    target.Add(v)
                Next
            Next
        End Sub

        ''' <summary>Takes views out of a ToolStrip (hosted controls are kept alive, other views disposed).</summary>
        Friend Shared Sub ClearViews(target As ToolStripItemCollection)
            For Each v As ToolStripItem In target.Cast(Of ToolStripItem).ToList()
                Dim dd = TryCast(v, ToolStripDropDownItem)
                If dd IsNot Nothing Then ClearViews(dd.DropDownItems)
                target.Remove(v)
                Dim it = TryCast(v.Tag, BaseItem)
                If it IsNot Nothing Then it.mViews.Remove(v)
                ' A detached host keeps its control alive: no dispose, and no finalizer to dispose it later.
                If TypeOf v Is ToolStripControlHost Then GC.SuppressFinalize(v) Else v.Dispose()
            Next
        End Sub
    End Class

    ''' <summary>An item that can show its sub items as a popup menu.</summary>
    Public Class PopupItem
        Inherits BaseItem

        Public Event PopupShowing As EventHandler
        Public Event PopupOpen As EventHandler
        Public Event PopupClose As EventHandler
        Public Event ExpandChange As EventHandler

        ''' <summary>
        ''' PopupType is only stored: PopupMenu and WireDropDown always build a MenuPanel, so
        ''' ToolBar and Container show the same menu, whereas DotNetBar lays the popup out as a
        ''' toolbar or container for those values.
        ''' </summary>
        Public Property PopupType As ePopupType = ePopupType.Menu

        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(sName As String)
            MyBase.New(sName)
        End Sub
        Public Sub New(sName As String, itemText As String)
            MyBase.New(sName, itemText)
        End Sub

        Friend Sub RaisePopupShowing()
            RaiseEvent PopupShowing(Me, EventArgs.Empty)
            Dim mgr = GetOwner()
            If mgr IsNot Nothing Then mgr.RaisePopupShowing(Me)
        End Sub

        Friend Sub RaisePopupOpen()
            mExpanded = True
            RaiseEvent PopupOpen(Me, EventArgs.Empty)
            RaiseEvent ExpandChange(Me, EventArgs.Empty)
            Dim mgr = GetOwner()
            If mgr IsNot Nothing Then mgr.RaiseExpandedChange(Me)
        End Sub

        Friend Sub RaisePopupClose()
            mExpanded = False
            RaiseEvent PopupClose(Me, EventArgs.Empty)
            RaiseEvent ExpandChange(Me, EventArgs.Empty)
            Dim mgr = GetOwner()
            If mgr IsNot Nothing Then mgr.RaiseExpandedChange(Me)
        End Sub

        ''' <summary>Shows the sub items as a context menu at a screen point.</summary>
        Public Sub PopupMenu(p As Point)
            RaisePopupShowing()
            Dim cms As New MenuPanel()
            BuildViews(SubItems, cms.Items, True)
            AddHandler cms.Opened, Sub(s, e) RaisePopupOpen()
            AddHandler cms.Closed,
                Sub(s, e)
                    RaisePopupClose()
                    ' Views go after the clicked item's Click has run.
                    Dim t As New Timer With {.Interval = 1}
                    AddHandler t.Tick, Sub(s2, e2)
                                           t.Stop()
                                           t.Dispose()
                                           ClearViews(cms.Items)
                                           cms.Dispose()
                                       End Sub
                    t.Start()
                End Sub
            cms.Show(p)
        End Sub

        ''' <summary>Wires a drop-down view: PopupShowing and a fresh list of sub items as it opens.</summary>
        Friend Sub WireDropDown(dd As ToolStripDropDownItem)
            dd.DropDown = New MenuPanel()
            BuildViews(SubItems, dd.DropDownItems, True)
            AddHandler dd.DropDownOpening, Sub(s, e)
                                               RaisePopupShowing()
                                               ClearViews(dd.DropDownItems)
                                               BuildViews(SubItems, dd.DropDownItems, True)
                                           End Sub
            AddHandler dd.DropDownOpened, Sub(s, e) RaisePopupOpen()
            AddHandler dd.DropDownClosed, Sub(s, e) RaisePopupClose()
        End Sub
    End Class

    ''' <summary>Button, menu entry or popup menu.</summary>
    Public Class ButtonItem
        Inherits PopupItem

        Private mChecked As Boolean
        Private mImage As Image
        Private mImageIndex As Integer = -1
        Private mSourceControl As Control

        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(sName As String)
            MyBase.New(sName)
        End Sub
        Public Sub New(sName As String, itemText As String)
            MyBase.New(sName, itemText)
        End Sub

        Public Property OptionGroup As String = ""
        Public Property AutoCheckOnClick As Boolean
        ''' <summary>
        ''' AutoExpandOnClick and ImagePosition are only stored and no view reads them, unlike
        ''' DotNetBar, where the first makes a click open the sub item popup and the second places
        ''' the image left of, above, right of or below the text.
        ''' </summary>
        Public Property AutoExpandOnClick As Boolean
        Public Property ImagePosition As eImagePosition

        Public Property Checked As Boolean
            Get
                Return mChecked
            End Get
            Set(value As Boolean)
                If value = mChecked Then Return
                mChecked = value
                SyncViews()
                Propagate(Sub(o)
                              Dim b = TryCast(o, ButtonItem)
                              If b IsNot Nothing Then b.mChecked = value
                          End Sub)
                If value AndAlso OptionGroup <> "" Then
                    For Each sib In Siblings()
                        Dim b = TryCast(sib, ButtonItem)
                        If b IsNot Nothing AndAlso b IsNot Me AndAlso b.Checked AndAlso String.Equals(b.OptionGroup, OptionGroup, StringComparison.OrdinalIgnoreCase) Then b.Checked = False
                    Next
                End If
            End Set
        End Property

        Public Property Image As Image
            Get
                Return mImage
            End Get
            Set(value As Image)
                mImage = value
                SyncViews()
            End Set
        End Property

        Public Property ImageIndex As Integer
            Get
                Return mImageIndex
            End Get
            Set(value As Integer)
                mImageIndex = value
                SyncViews()
            End Set
        End Property

        Public ReadOnly Property SourceControl As Control
            Get
                Return mSourceControl
            End Get
        End Property

        Public Sub SetSourceControl(ctrl As Control)
            mSourceControl = ctrl
        End Sub

        Private Function Siblings() As IEnumerable
            If Parent IsNot Nothing Then Return Parent.SubItems
            Dim bar = TryCast(ContainerControl, Bar)
            If bar IsNot Nothing Then Return bar.Items
            Return New BaseItem() {}
        End Function

        Friend Overrides Sub DoClick()
            If Not Enabled Then Return
            If OptionGroup <> "" Then
                Checked = True
            ElseIf AutoCheckOnClick Then
                Checked = Not Checked
            End If
            MyBase.DoClick()
        End Sub

        Friend Function GetImage() As Image
            If mImage IsNot Nothing Then Return mImage
            If mImageIndex >= 0 Then
                Dim il = GetImageList()
                If il IsNot Nothing AndAlso mImageIndex < il.Images.Count Then Return il.Images(mImageIndex)
            End If
            Return Nothing
        End Function

        Friend Overrides Function CreateView(inMenu As Boolean) As ToolStripItem
            Dim v As ToolStripItem
            If inMenu Then
                v = New ToolStripMenuItem()
            ElseIf SubItems.Count > 0 Then
                v = New ToolStripDropDownButton()
            Else
                v = New ToolStripButton()
            End If
            If SubItems.Count > 0 Then
                WireDropDown(DirectCast(v, ToolStripDropDownItem))
            Else
                AddHandler v.Click, Sub(s, e) DoClick()
            End If
            Return v
        End Function

        Friend Overrides Sub SyncView(v As ToolStripItem)
            MyBase.SyncView(v)
            Dim mi = TryCast(v, ToolStripMenuItem)
            If mi IsNot Nothing Then mi.Checked = mChecked
            Dim tb = TryCast(v, ToolStripButton)
            If tb IsNot Nothing Then tb.Checked = mChecked
            Dim img = GetImage()
            If img IsNot Nothing Then v.Image = img
            If TypeOf v Is ToolStripButton OrElse TypeOf v Is ToolStripDropDownButton Then
                v.DisplayStyle = If(img IsNot Nothing AndAlso (v.Owner Is Nothing OrElse Not TypeOf v.Owner Is MenuStrip), ToolStripItemDisplayStyle.Image, ToolStripItemDisplayStyle.Text)
                If String.IsNullOrEmpty(v.ToolTipText) Then v.ToolTipText = Text
            End If
        End Sub
    End Class

    ''' <summary>Text (and image) on a bar, e.g. a status bar field.</summary>
    Public Class LabelItem
        Inherits BaseItem
        Private mWidth As Integer

        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(sName As String)
            MyBase.New(sName)
        End Sub
        Public Sub New(sName As String, itemText As String)
            MyBase.New(sName, itemText)
        End Sub

        Public Property Image As Image
        Public Property ImageIndex As Integer = -1
        ''' <summary>
        ''' WordWrap is only stored: no view reads it, so long label text is not wrapped onto
        ''' further lines as a DotNetBar LabelItem with WordWrap set does.
        ''' </summary>
        Public Property WordWrap As Boolean
        Public Property Font As Font
        Public Property BackColor As Color = Color.Empty
        Public Property PaddingLeft As Integer

        Public Property Width As Integer
            Get
                Return mWidth
            End Get
            Set(value As Integer)
                mWidth = value
                SyncViews()
            End Set
        End Property

        ''' <summary>
        ''' The height here is always 0, and setting Size keeps only its width, while in DotNetBar
        ''' an item's Size reports the size it is displayed at.
        ''' </summary>
        Public Property Size As Size
            Get
                Return New Size(mWidth, 0)
            End Get
            Set(value As Size)
                Width = value.Width
            End Set
        End Property

        Friend Overrides Function CreateView(inMenu As Boolean) As ToolStripItem
            Dim v As New ToolStripStatusLabel()
            v.TextAlign = ContentAlignment.MiddleLeft
            v.Spring = Stretch OrElse (mWidth <= 0 AndAlso TypeOf ContainerControl Is Bar AndAlso DirectCast(ContainerControl, Bar).BarType = eBarType.StatusBar)
            AddHandler v.Click, Sub(s, e) DoClick()
            Return v
        End Function

        Friend Overrides Sub SyncView(v As ToolStripItem)
            MyBase.SyncView(v)
            If mWidth > 0 Then
                v.AutoSize = False
                v.Width = mWidth
            End If
            Dim img = Image
            If img Is Nothing AndAlso ImageIndex >= 0 Then
                Dim il = GetImageList()
                If il IsNot Nothing AndAlso ImageIndex < il.Images.Count Then img = il.Images(ImageIndex)
            End If
            v.Image = img
            If Font IsNot Nothing Then v.Font = Font
            If Not BackColor.IsEmpty Then v.BackColor = BackColor
            v.Padding = New Padding(PaddingLeft, 0, 0, 0)
        End Sub
    End Class

    ''' <summary>Hosts a control inside a bar or a popup menu.</summary>
    Public Class ControlContainerItem
        Inherits BaseItem

        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(sName As String)
            MyBase.New(sName)
        End Sub

        Public Property Control As Control
        Public Property AllowItemResize As Boolean
        ''' <summary>
        ''' MenuVisibility is only stored: a hosted item always shows in its menu, whereas DotNetBar
        ''' hides a VisibleIfRecentlyUsed item until the menu is expanded to show all of its items.
        ''' </summary>
        Public Property MenuVisibility As eMenuVisibility

        Friend Overrides Function CreateView(inMenu As Boolean) As ToolStripItem
            If Control Is Nothing Then Return Nothing
            ' The control keeps its own font, not the menu's (11 pt under Mono, too high for its low check boxes).
            Control.Font = Control.Font
            Dim h As New ToolStripControlHost(Control)
            h.AutoSize = False
            h.Size = Control.Size
            Return h
        End Function
    End Class
End Namespace
