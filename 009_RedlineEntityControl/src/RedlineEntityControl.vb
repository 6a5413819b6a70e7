' Lists the redline entities of one viewer channel in an owner-drawn ListView, grouped under layer
' or comment group header rows, and lets the user show or hide, make current, rename, delete, zoom
' to and drag entities between layers and groups. RefreshList drives the data path: it snapshots
' each header's expanded state from the rows on screen, re-reads layers, comment groups and
' entities from the channel into LayerList, CommentList and the EntDT table, then rebuilds the
' rows through AddItemsFromDataTable. Each row's Tag holds a ListTreeItem, which ListBox_DrawItem
' paints and the mouse handlers hit-test by x position. Most edits call a channel setter and then
' RefreshList, so the rows are rebuilt from the channel's data; expanding and collapsing are the
' exception and insert or remove rows in place. Nothing loads until the channel is set to 1 or
' more.
Imports System.Text
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls

Public Class RedlineEntityControl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Raised when Galrinex is in Selection Mode and the selection is changed within Galrinex.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="SelectionOn">True if Selection Mode is ON, False if OFF</param>
    ''' <remarks></remarks>
    Public Event FL_SelectionModeChanged(ByVal sender As Object, ByVal SelectionOn As Boolean)

    ''' <summary>
    ''' Raised when the current layer is changed through this control, through
    ''' the popup menu in Galrinex or via code.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="CurrentLayerName">The name of the new current layer.</param>
    ''' <remarks></remarks>
    Public Event FL_CurrentLayerChanged(ByVal sender As Object, ByVal CurrentLayerName As String)

    ''' <summary>
    ''' Raised when the current Comment Group is changed through this control, 
    ''' through the popup menu in Galrinex or via code.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="CurrentGroupName">The name of the new current Comment Group.</param>
    ''' <remarks></remarks>
    Public Event FL_CurrentGroupChanged(ByVal sender As Object, ByVal CurrentGroupName As String)

    ''' <summary>
    ''' Raised when this control encounters an error.  The sender will return False to the 
    ''' DisplayError parameter if the error was a condition that should produce a MsgBox 
    ''' for the user, True otherwise.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="DisplayError">True if you should display a MsgBox, False otherwise.</param>
    ''' <param name="ex">The exception to be handled.</param>
    ''' <param name="ErrorString">A message describing the error or condition.</param>
    ''' <param name="Procedure">The procedure that failed or raised the error.</param>
    ''' <remarks></remarks>
    Public Event HadError(ByVal sender As Object, _
                          ByVal DisplayError As Boolean, _
                          ByVal ex As System.Exception, _
                          ByVal ErrorString As String, _
                          ByVal Procedure As String)

#Region " Private Variables "

    ''' <summary>
    ''' One row per entity, with columns defined by CreateEntityDT. GetEntitiesFromRedlineFile
    ''' clears and refills it only when RefreshList reads from file; the row builders then pick rows
    ''' out of it with Select filters on Layer or CommentName, so a re-sort or an expand works from
    ''' the table without asking the viewer again.
    ''' </summary>
    Private EntDT As DataTable  'Holds entity data loaded from the redline file.
    ''' <summary>
    ''' Rebuilt from empty by GetCommentsFromRedlineFile, which appends a final None entry after the
    ''' named groups. CommentGroupExists, FillCommentList and EditCommentProperties iterate it
    ''' directly, so they need at least one load to have happened first.
    ''' </summary>
    Private CommentList() As COMMENT_ITEM   'Holds Comment Group information loaded from the redline file.
    ''' <summary>
    ''' Snapshot taken by GetCommentStatusFromList just before a reload; its only use is to carry
    ''' each group's expanded state into the new CommentList, matched by name.
    ''' </summary>
    Private PrevCommentList() As COMMENT_ITEM 'Holds previous Comment Groups information.

    ''' <summary>
    ''' The numeric values are tied to the combo box: SortType sets SelectedIndex to value - 1, so
    ''' ByLayer is index 0 and ByCommentGroup is index 1, in the order New adds the two entries.
    ''' </summary>
    Public Enum Sort_Type As Byte
        ByLayer = 1
        ByCommentGroup = 2
    End Enum
    ''' <summary>
    ''' The initializer is replaced in New, which sets ByLayer before filling the combo box, so a
    ''' new control starts grouped by layer.
    ''' </summary>
    Private mSortType As Sort_Type = Sort_Type.ByCommentGroup
    ''' <summary>
    ''' Compared by ListBox_DrawItem to draw the current group bold and blue, and by
    ''' TurnCommentOnOff to warn before hiding it. It is read from the channel in
    ''' GetCommentsFromRedlineFile and again on every group-view rebuild, and set locally by
    ''' SetCurrentComment after the viewer accepts the change.
    ''' </summary>
    Private mCurrentCommentName As String 'Holds the name of the current Comment Group.
    ''' <summary>
    ''' Compared by ListBox_DrawItem to draw the current layer bold and red, and by TurnLayerOnOff
    ''' to warn before hiding it. It changes only when the viewer read in GetLayersFromRedlineFile
    ''' returns 1, or when SetCurrentLayer succeeds.
    ''' </summary>
    Private mCurrentLayerName As String 'Holds the name of the current layer.
    ''' <summary>
    ''' FinishedPaint and CurrentLayout compare against this value; a difference triggers a full
    ''' RefreshList.
    ''' </summary>
    Private mCurSheet As String 'The current sheet as known to the control.  Changes may require the list to be re-loaded.
    ''' <summary>
    ''' Passed to every viewer call. It starts at 0 and RefreshList does nothing while it is below
    ''' 1, so the list stays empty until the host assigns a channel.
    ''' </summary>
    Private mChannel As Integer
    ''' <summary>
    ''' Rebuilt from empty by GetLayersFromRedlineFile in the viewer's enumeration order; the layer
    ''' view shows headers in this order, and GetColorInfoFromLayer resolves layer colors from it.
    ''' </summary>
    Private LayerList() As LAYER_ITEM   'Holds layer information loaded from the redline file.
    ''' <summary>
    ''' Snapshot taken by GetLayerStatusFromList before a reload, used only to restore each layer's
    ''' expanded state by name.
    ''' </summary>
    Private PrevLayerList() As LAYER_ITEM 'Holds previous layer information.
    ''' <summary>
    ''' Used as a one-shot 400 ms timer: MouseUp enables it right after FlashRedEntByTag, and its
    ''' tick disables it and calls KillRedlineFlash, so each flash lasts about one interval.
    ''' </summary>
    Private mFlashTimer As Timer
    Private mNumFlashes As Integer = 0

    ''' <summary>
    ''' Both bitmaps serve layer rows and comment group rows alike: the lit bulb means the layer or
    ''' group is visible, the dark one that it is hidden.
    ''' </summary>
    Private bmLayerOn As Bitmap 'Bitmap = The layer is on
    Private bmLayerOff As Bitmap 'Bitmap = The layer is off
    ''' <summary>
    ''' True only while ListBox_SelectedIndexChanged runs; RefreshEntitySelection returns at once
    ''' while it is set, so a selection made in the list isn't overwritten by one read back from the
    ''' viewer.
    ''' </summary>
    Private mInListSelectionChanged As Boolean

    ''' <summary>
    ''' Created on first rename by RenameLayerOrComment and added to the ListView's own Controls so
    ''' its coordinates are relative to the list. Its Tag holds the ListTreeItem being renamed,
    ''' which the KeyUp and LostFocus handlers read to choose between a layer rename and a group
    ''' rename.
    ''' </summary>
    Private WithEvents mtxtEdit As TextBox
    ''' <summary>
    ''' Written by ListBox_DrawItem whenever a layer header is painted, so it holds the offset of
    ''' the last layer row drawn and is 0 until one has been painted; RenameLayerOrComment uses it
    ''' as the left edge of the edit box.
    ''' </summary>
    Private mLayerTextX As Integer  'The x position of the text start on a Layer node.
    ''' <summary>
    ''' Same role as mLayerTextX for comment group headers, written whenever DrawItem paints one.
    ''' </summary>
    Private mCommentTextX As Integer 'The x position of the text start on a Comment Group node.

    ''' <summary>
    ''' Built in code in New; every row added anywhere in this class carries a ListTreeItem in its
    ''' Tag, and the handlers cast Tag to ListTreeItem without checking, so any new row must be
    ''' given one.
    ''' </summary>
    Private WithEvents lstEntities As ListView
    Private ToolTipIndex As Integer = -1

    'For drag and drop.
    Private LeftMouseDown As Mouse_Down

    'Tracks items selected before the selection event.
    Private PrevSelectedItems() As ListTreeItem

    'These hold items for the Set New item context menu.
    Private mCommentContextMenu As DevComponents.DotNetBar.ButtonItem
    ''' <summary>
    ''' Each popup is built on its first use by its Show method, registered with the bar manager and
    ''' then reused; its PopupShowing handler recomputes Enabled and Visible from the current
    ''' selection each time it opens.
    ''' </summary>
    Private mLayerContextMenu As DevComponents.DotNetBar.ButtonItem
    Private mBaseLayerContextMenu As DevComponents.DotNetBar.ButtonItem
    Private mBaseCommentContextMenu As DevComponents.DotNetBar.ButtonItem
    Private mEntityContextMenu As DevComponents.DotNetBar.ButtonItem
    ''' <summary>
    ''' Supplied by the host through New; every popup is registered with it before its first
    ''' showing.
    ''' </summary>
    Private mDotNetBarManager As DevComponents.DotNetBar.DotNetBarManager

    ''' <summary>
    ''' Besides the viewer setting, this flag decides whether the layer and comment row menus open
    ''' at all, whether the layer color swatch reacts to clicks, whether Delete is enabled for
    ''' entities and whether an entity click selects it in the viewer or only flashes it.
    ''' </summary>
    Private mInEditMode As Boolean  'EDIT MODE IS ON OR OFF.
    ''' <summary>
    ''' The logon name of the current Windows user, read in New and used only to prefill the user
    ''' field when a comment group is created.
    ''' </summary>
    Private mUserName As String

    'Display Options variables.
    Private mpnlDisplayOptions As PanelEx
    ''' <summary>
    ''' The five display flags decide which parts ListBox_DrawItem appends to each entity row. The
    ''' public properties change them and repaint at once; the popup check boxes change them too,
    ''' and the repaint then comes from PopupClose.
    ''' </summary>
    Private mDisplaySymbolName As Boolean = True
    Private mDisplayID As Boolean = True
    Private mDisplayUser As Boolean = True
    Private mDisplayDate As Boolean = True
    Private mDisplayTime As Boolean = True
    ''' <summary>
    ''' The check boxes live on one panel shared by all popups; CreateDisplayOptionsPanel builds it
    ''' once and moves it into whichever menu asks for it.
    ''' </summary>
    Private mchkDisplayID As CheckBoxX
    Private mchkDisplayUser As CheckBoxX
    Private mchkDisplayDate As CheckBoxX
    Private mchkDisplayTime As CheckBoxX
    Private mchkDisplaySymbolName As CheckBoxX
    Private mIsInPopupShowing As Boolean = False

    ''' <summary>
    ''' Toggled by btnHelp_Click: a click while the tip is visible hides it instead of showing it
    ''' again.
    ''' </summary>
    Private mSuperTooltip As SuperTooltip 'For help tips.
    ''' <summary>
    ''' Only grows: ListBox_DrawItem raises it when a row measures wider, and no code here lowers
    ''' it, so the column keeps the widest width seen since the control was created, across reloads
    ''' and sort changes.
    ''' </summary>
    Private mMaxItemWidth As Integer 'Holds the width of the largest item in the list.

#End Region 'Private Variables

    ''' <summary>
    ''' A value type, so the copies made by For Each loops in GetCommentStatusFromList and
    ''' EditCommentProperties are changed without touching CommentList; only
    ''' GetCommentsFromRedlineFile writes into CommentList itself.
    ''' </summary>
    Private Structure COMMENT_ITEM
        Public CommentName As String
        Public CommentText As String
        Public UserName As String
        Public DateCreated As Date
        Public IsVisible As Boolean
        Public IsCurrentComment As Boolean
        ''' <summary>
        ''' Restored by name from PrevCommentList on each reload; a group not in the snapshot starts
        ''' expanded.
        ''' </summary>
        Public IsExpanded As Boolean
    End Structure 'COMMENT_ITEM
    ''' <summary>
    ''' ColorIndex is the layer's palette index as read from the viewer and Color its display color
    ''' from GetColorForThisFLColor. Entity rows whose own color index is -1 take both values from
    ''' here through GetColorInfoFromLayer.
    ''' </summary>
    Private Structure LAYER_ITEM
        Public LayerName As String
        Public ColorIndex As Integer
        Public Color As Color
        Public IsVisible As Boolean
        ''' <summary>
        ''' Restored by name from PrevLayerList on each reload; a layer not in the snapshot starts
        ''' expanded.
        ''' </summary>
        Public IsExpanded As Boolean
    End Structure 'LAYER_ITEM

    ''' <summary>
    ''' Builds the ListView in code, lays out the header buttons, loads the icons, wires every
    ''' handler and creates the empty entity table; BarManager is kept for registering popups.
    ''' Errors are passed to HandleError instead of being thrown, so construction returns a control
    ''' even when a step fails.
    ''' </summary>
    Public Sub New(ByVal BarManager As DotNetBarManager)
        Try
            InitializeComponent()

            debugRev = 0

            'Check if the operating system is 32-bit or 64-bit.
            If System.IntPtr.Size = 8 Then Is64Bit = True

            mUserName = System.Environment.UserName

            mDotNetBarManager = BarManager

            'Set the listview image list.
            Dim il As New ImageList
            ' No images are ever added to this list; it only carries the 12 x 15 size for the
            ' ListView, and mPanel_Resize sets the same size again on every resize.
            il.ImageSize = New Size(12, 15)

            lstEntities = New ListView
            With lstEntities
                'Set ListView Properties.
                .Dock = DockStyle.Fill
                ' With OwnerDraw on, every row is painted by ListBox_DrawItem. The single column
                ' has no header, and its width is managed by DrawItem and mPanel_Resize rather
                ' than by the user.
                .OwnerDraw = True
                .MultiSelect = True
                .View = View.Details
                .FullRowSelect = True
                .Columns.Add("Items")
                .HeaderStyle = ColumnHeaderStyle.None
                .SmallImageList = il
                ' Drops are accepted only from this same list: DragOver and DragDrop look for the
                ' SourceName marker that MouseMove puts on the drag data.
                .AllowDrop = True
                .HideSelection = False
                .Scrollable = True
            End With

            Me.mSortType = Sort_Type.ByLayer

            'Add controls to the header panel.
            With Me.cboGroupBy
                .Width = 130
                .Left = 3
                .Top = 3
                .Items.Add("By Layer")
                .Items.Add("By Comment Group")
                ' The combo's SelectedIndexChanged handler is attached further down, so setting
                ' the index here does not reach the SortType setter or trigger a refresh.
                If Me.mSortType = RedlineEntityControl.Sort_Type.ByLayer Then
                    .SelectedIndex = 0
                Else
                    .SelectedIndex = 1
                End If
            End With

            'Add a button to allow the user to delete the selected entity.
            With Me.btnDelete
                ' The buttons sit in a row after the combo: Delete at 3 + 130 + 5 = 138, Zoom at
                ' 138 + 20 + 2 = 160 and Help at 160 + 20 + 2 = 182.
                .Left = Me.cboGroupBy.Left + Me.cboGroupBy.Width + 5
                .Top = Me.cboGroupBy.Top
                .Size = New Size(20, 20)
                .Tooltip = "Delete selected entities."
                .Visible = True
                ' Delete and Zoom start disabled; MouseUp enables them according to the row
                ' clicked, and most actions disable them again.
                .Enabled = False
            End With

            'Add a button to allow the user to zoom in to the selected item.
            With Me.btnZoomTo
                .Left = Me.btnDelete.Left + Me.btnDelete.Width + 2
                .Top = Me.btnDelete.Top
                .Size = New Size(20, 20)
                .Tooltip = "Zoom to this entity."
                .Visible = True
                .Enabled = False
            End With

            Dim bm As Bitmap
            bm = My.Resources.help
            ' MakeTransparent without an argument takes the bitmap's lower-left pixel as the
            ' transparent color.
            bm.MakeTransparent()
            With Me.btnHelp
                .Left = Me.btnZoomTo.Left + Me.btnZoomTo.Width + 2
                .Top = Me.btnDelete.Top
                .Size = New Size(20, 20)
                .Tooltip = "Help"
                .Visible = True
                .Image = bm
            End With

            'Set bitmap icons.
            bmLayerOn = My.Resources.LightBulb_On
            bmLayerOff = My.Resources.LightBulb_Off
            bmLayerOn.MakeTransparent()
            bmLayerOff.MakeTransparent()

            'Remove the Header control from the container.
            'Our code must add it after the listview or it will
            'be left out of place.
            pnlContainer.Controls.Remove(pnlHeader)

            'Add the list view to the panel.
            pnlContainer.Controls.Add(lstEntities)

            'Move the header to the top of the control.
            'We could not define a ListView inside a panel
            'at design time, so we're doing it in code.
            'Using a Grid Panel caused increased cpu usage
            'on redraws.
            pnlHeader.Dock = DockStyle.Top

            'Add the header back to the control.
            pnlContainer.Controls.Add(pnlHeader)
            ' Resizing the container recomputes the column width, so the column keeps filling the
            ' list or stays as wide as the widest row.
            AddHandler pnlContainer.Resize, AddressOf mPanel_Resize

            ' Starts in the not-pressed state so MouseMove can't begin a drag before any MouseDown
            ' has recorded a starting point.
            LeftMouseDown = New RedlineEntityControl.Mouse_Down(False)

            'Initialize the highlight timer.
            mFlashTimer = New Timer
            ' The flash length: MouseUp starts a flash and enables this timer, whose tick stops
            ' the flash 400 ms later.
            mFlashTimer.Interval = 400
            mFlashTimer.Enabled = False
            AddHandler mFlashTimer.Tick, AddressOf Me.mFlashTimer_Tick

            mSuperTooltip = New SuperTooltip
            With mSuperTooltip
                .PositionBelowControl = False
                .LicenseKey = "YOUR-DOTNETBAR-LICENSE-KEY"
                ' These settings slow the hover delay and limit how long the help tip stays up;
                ' btnHelp_Click shows it on demand.
                .HoverDelayMultiplier = 3
                .TooltipDuration = 20
            End With

            ' In a new instance EntDT is still Nothing here, so this block runs and the handlers
            ' are attached once per control.
            If EntDT Is Nothing Then
                ' The table must exist before any refresh, because GetEntitiesFromRedlineFile
                ' clears and fills it but never creates it.
                CreateEntityDT()
                AddHandler Me.cboGroupBy.SelectedIndexChanged, AddressOf Me.cboGroupBy_SelectedIndexChanged
                AddHandler Me.btnDelete.Click, AddressOf Me.btnDelete_Click
                AddHandler Me.btnZoomTo.Click, AddressOf Me.btnZoomTo_Click
                AddHandler Me.btnHelp.Click, AddressOf Me.btnHelp_Click

                'Initialize listview event handlers.
                AddHandler lstEntities.MouseDown, AddressOf ListBox_MouseDown
                AddHandler lstEntities.MouseMove, AddressOf ListBox_MouseMove
                AddHandler lstEntities.MouseUp, AddressOf ListBox_MouseUp
                AddHandler lstEntities.DrawItem, AddressOf ListBox_DrawItem
                AddHandler lstEntities.DoubleClick, AddressOf ListBox_DoubleClick
                AddHandler lstEntities.SelectedIndexChanged, AddressOf ListBox_SelectedIndexChanged
                AddHandler lstEntities.DragDrop, AddressOf ListBox_DragDrop
                AddHandler lstEntities.DragOver, AddressOf ListBox_DragOver
            End If

            ' An empty array rather than Nothing, so ListBox_SelectedIndexChanged can read its
            ' Length on the very first selection.
            ReDim PrevSelectedItems(-1)
        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.New")
        End Try
    End Sub

#Region " Public Properties "

    ''' <summary>
    ''' Reads and writes a field of Module1, so every instance of this control shares the same error
    ''' log path.
    ''' </summary>
    Public Property ErrorLogFile() As String
        Get
            Return Module1.mErrorLogFile
        End Get
        Set(ByVal value As String)
            Module1.mErrorLogFile = value
        End Set
    End Property

    ''' <summary>
    ''' Edit mode changes what several handlers do, but nothing is reloaded when it changes; menus
    ''' pick up the new value the next time they open.
    ''' </summary>
    Public Property InEditMode() As Boolean
        Get
            Return mInEditMode
        End Get
        Set(ByVal value As Boolean)
            ' The edit state is pushed to the viewer on every assignment, as 1 or 0.
            ' GalriNexChannel pushes it again whenever the channel changes.
            mInEditMode = value
            If mInEditMode = True Then
                SetFLConfig(mChannel, 70, 1, "")
            Else
                SetFLConfig(mChannel, 70, 0, "")
            End If
        End Set
    End Property  'InEditMode as Boolean

    ''' <summary>
    ''' Shared like ErrorLogFile: the debug log path lives in Module1 and is the same for every
    ''' instance.
    ''' </summary>
    Public Property DebugLogFile() As String
        Get
            Return Module1.mDebugLogFile
        End Get
        Set(ByVal value As String)
            Module1.mDebugLogFile = value
        End Set
    End Property

    ''' <summary>
    ''' A display flag only affects painting, because DrawItem builds each entity's text from its
    ''' ListTreeItem on every paint; no data is reloaded.
    ''' </summary>
    Public Property DisplaySymbolName() As Boolean
        Get
            Return mDisplaySymbolName
        End Get
        Set(ByVal value As Boolean)
            If mDisplaySymbolName <> value Then
                mDisplaySymbolName = value
                ' Refresh repaints every row through ListBox_DrawItem; with no rows there is
                ' nothing to repaint and the call is skipped.
                If lstEntities.Items.Count > 0 Then lstEntities.Refresh()
            End If
        End Set
    End Property

    Public Property DisplayID() As Boolean
        Get
            Return mDisplayID
        End Get
        Set(ByVal value As Boolean)
            If mDisplayID <> value Then
                mDisplayID = value
                If lstEntities.Items.Count > 0 Then lstEntities.Refresh()
            End If
        End Set
    End Property

    Public Property DisplayUser() As Boolean
        Get
            Return mDisplayUser
        End Get
        Set(ByVal value As Boolean)
            If mDisplayUser <> value Then
                mDisplayUser = value
                If lstEntities.Items.Count > 0 Then lstEntities.Refresh()
            End If
        End Set
    End Property

    Public Property DisplayDate() As Boolean
        Get
            Return mDisplayDate
        End Get
        Set(ByVal value As Boolean)
            If mDisplayDate <> value Then
                mDisplayDate = value
                If lstEntities.Items.Count > 0 Then lstEntities.Refresh()
            End If
        End Set
    End Property

    Public Property DisplayTime() As Boolean
        Get
            Return mDisplayTime
        End Get
        Set(ByVal value As Boolean)
            If mDisplayTime <> value Then
                mDisplayTime = value
                If lstEntities.Items.Count > 0 Then lstEntities.Refresh()
            End If
        End Set
    End Property

    Public Property IsDebug() As Boolean
        Get
            Return mIsDebug
        End Get
        Set(ByVal value As Boolean)
            mIsDebug = value
        End Set
    End Property

    Public Property UseWindowsGlassForForms() As Boolean
        Get
            Return mUseWindowsGlassForForms
        End Get
        Set(ByVal value As Boolean)
            mUseWindowsGlassForForms = value
        End Set
    End Property

    ''' <summary>
    ''' Specifies the GalriNex channel this control should attach to.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property GalriNexChannel() As Integer
        Get
            ' The channel every viewer call in this class uses; 0 until the host sets it.
            Return mChannel
        End Get
        Set(ByVal value As Integer)
            Try
                ' Only a real change does anything; assigning the current channel again neither
                ' resends the edit state nor reloads.
                If mChannel <> value Then
                    mChannel = value
                    If mInEditMode = True Then
                        SetFLConfig(mChannel, 70, 1, "")
                    Else
                        SetFLConfig(mChannel, 70, 0, "")
                    End If
                    ' The list is rebuilt before the selection is copied over, because
                    ' RefreshEntitySelection matches the viewer's selected handles against the
                    ' rows RefreshList has just created.
                    Me.RefreshList() 'sets current comment group for new channel
                    Me.RefreshEntitySelection()
                End If
            Catch ex As System.Exception
                HandleError(True, ex, "", "RedlineEntityControl.GalriNexChannel")
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Set SortType to ByLayer or ByCommentGroup to change the 
    ''' listview to reflect this.
    ''' </summary>
    ''' <value>Returns or sets how this control sorts or sorted the display list.</value>
    ''' <returns>Returns or sets how this control sorts or sorted the display list</returns>
    ''' <remarks></remarks>
    Public Property SortType() As Sort_Type
        Get
            ' Reflects the grouping in use; changing it also moves the combo box to the matching
            ' entry.
            Return mSortType
        End Get
        Set(ByVal value As Sort_Type)
            ' The current value and values outside 1 to 2 are ignored without a refresh.
            If mSortType <> value AndAlso (value >= Sort_Type.ByLayer And value <= Sort_Type.ByCommentGroup) Then
                Try
                    ' mSortType must be assigned before the combo index changes: the combo's
                    ' handler calls back into this setter with the same value, and the inequality
                    ' check above then ends that second call at once.
                    mSortType = value
                    'Set the combo box based on this input.
                    Me.cboGroupBy.SelectedIndex = CInt(value) - 1
                    ' RefreshList(False) only rebuilds the rows from the tables already loaded,
                    ' which is enough because grouping does not change the data.
                    Me.RefreshList(False)
                Catch ex As System.Exception
                    HandleError(True, ex, "", "RedlineEntityControl.SortType")
                End Try
            End If
        End Set
    End Property

    ''' <summary>
    ''' Sets or returns the text name of the currently displayed sheet.  
    ''' Checks for a change in the current sheet before displaying messages.
    ''' </summary>
    ''' <value>The text name of the current sheet (eg. layout&lt;1..n&gt;).</value>
    ''' <returns>The text name of the current sheet.</returns>
    ''' <remarks></remarks>
    Public Property CurrentLayout() As String
        Get
            ' The last sheet name this control knows, set here, by FinishedPaint or by any
            ' RefreshList that reads from file.
            Return mCurSheet
        End Get
        Set(ByVal value As String)
            'Redline entities don't change until this property is set.
            If mCurSheet <> value Then

                ' A refresh happens only when the name differs; RefreshList then reads the sheet
                ' from the viewer again and overwrites this value.
                mCurSheet = value
                Me.RefreshList()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Redline entities do not exist in some modes until after the sheet is finished painting.  
    ''' This is a patch for this flaw.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub FinishedPaint()
        ' Reads the sheet from the viewer instead of taking it from the caller; if it differs from
        ' the last known one the list reloads, otherwise nothing happens.
        Dim sheet As String = GetCurrentSheet()

        If sheet <> mCurSheet Then
            mCurSheet = sheet
            Me.RefreshList()
        End If
    End Sub

#End Region ' Public Properties

#Region " List Box Management  "

    ''' <summary>
    ''' Clears the current list and collects data from the redline file.
    ''' </summary>
    Public Sub RefreshList(Optional ByVal FromFile As Boolean = True)
        ' FromFile False skips every viewer read and rebuilds rows from LayerList, CommentList and
        ' EntDT as they are, which is how SortType regroups without reloading.
        Try
            ' A channel below 1 counts as unattached: nothing is read and the current rows are
            ' left as they are.
            If mChannel < 1 Then Exit Sub
            ' When this status check returns 0 the list is emptied and disabled; the next call
            ' that gets a non-zero status enables it again.
            If GetFLStatus(mChannel, 47) = 0 Then
                lstEntities.Items.Clear()
                lstEntities.Enabled = False
                Exit Sub
            Else
                lstEntities.Enabled = True
            End If

            ' Order matters: the expanded states are captured from the rows still on screen before
            ' the reload replaces LayerList and CommentList, and layers and groups are read before
            ' entities because each entity row copies its layer and group visibility from those
            ' two lists.
            If FromFile Then
                PrevCommentList = GetCommentStatusFromList()
                PrevLayerList = GetLayerStatusFromList()
                mCurSheet = GetCurrentSheet()
                Me.GetLayersFromRedlineFile()
                Me.GetCommentsFromRedlineFile()
                Me.GetEntitiesFromRedlineFile()
            End If
            ' Rows are rebuilt from EntDT in the current sort order whether or not the file was
            ' read.
            Me.AddItemsFromDataTable()
            lstEntities.Refresh()
        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.RefreshList")
        End Try
    End Sub

    ''' <summary>
    ''' Returns copies of the CommentList entries that currently have a group header row, each with
    ''' IsExpanded taken from that row. Groups without a header row are left out and so reload
    ''' expanded. Returns an empty array, not Nothing, when CommentList has not been loaded.
    ''' </summary>
    Private Function GetCommentStatusFromList() As COMMENT_ITEM()
        GetCommentStatusFromList = New COMMENT_ITEM() {}
        '
        ' Parse the entire list of entities to update expanded and visible status.
        '
        Try
            If CommentList Is Nothing Then Exit Function
            Dim CItem As COMMENT_ITEM
            Dim LItem As ListViewItem
            Dim nItem As ListTreeItem
            For Each CItem In CommentList
                ' Looks up the first row whose text equals the group name, starting at index 0 and
                ' including subitems; the Tag's type is checked below because a layer header or
                ' entity row can have the same text.
                LItem = lstEntities.FindItemWithText(CItem.CommentName, True, 0, False)
                If LItem IsNot Nothing Then
                    nItem = CType(LItem.Tag, ListTreeItem)
                    If nItem IsNot Nothing Then
                        ' In layer view no group header rows exist, so this test fails for every
                        ' group and the snapshot comes back empty; after the reload every group is
                        ' expanded again.
                        If nItem.ItemType = ListTreeItem.Item_Type.Comment Then
                            '
                            ' Add this item to the current list.
                            '
                            ReDim Preserve GetCommentStatusFromList(UBound(GetCommentStatusFromList) + 1)
                            ' Indexing the function's own name would call it again, so the item is
                            ' stored through SetValue.
                            CItem.IsExpanded = nItem.Expanded
                            GetCommentStatusFromList.SetValue(CItem, UBound(GetCommentStatusFromList))
                        End If
                    End If
                End If
            Next CItem
        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.GetCommentStatusFromList")
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Works like GetCommentStatusFromList, for layers: only layers with a layer header row are
    ''' kept, with their current expanded state, and an empty array is returned before the first
    ''' load.
    ''' </summary>
    Private Function GetLayerStatusFromList() As LAYER_ITEM()
        GetLayerStatusFromList = New LAYER_ITEM() {}
        '
        ' Parse the entire list of entities to update expanded and visible status.
        '
        Try
            If LayerList Is Nothing Then Exit Function
            Dim LItem As LAYER_ITEM
            Dim LViewItem As ListViewItem
            Dim nItem As ListTreeItem
            For Each LItem In LayerList
                LViewItem = lstEntities.FindItemWithText(LItem.LayerName, True, 0, False)
                If LViewItem IsNot Nothing Then
                    nItem = CType(LViewItem.Tag, ListTreeItem)
                    If nItem IsNot Nothing Then
                        ' In group view there are no layer header rows, so the snapshot is empty
                        ' and every layer reloads as expanded.
                        If nItem.ItemType = ListTreeItem.Item_Type.Layer Then
                            '
                            ' Add this item to the current list.
                            '
                            ReDim Preserve GetLayerStatusFromList(UBound(GetLayerStatusFromList) + 1)
                            ' Indexing the function's own name would call it again, so the item is
                            ' stored through SetValue.
                            LItem.IsExpanded = nItem.Expanded
                            GetLayerStatusFromList.SetValue(LItem, UBound(GetLayerStatusFromList))
                        End If
                    End If
                End If
            Next LItem
        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.GetLayerStatusFromList")
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Finds the group in CommentList by name, shows its name, user and notes in CommentForm, and
    ''' sends one SetRedlineGroupProperties call for each field the user changed. Any change ends
    ''' with a full reload, which rebuilds the rows from the viewer.
    ''' </summary>
    Private Sub EditCommentProperties(ByRef ThisItem As ListTreeItem)
        Try
            'Get the comment name.
            Dim sName As String
            Dim cIF As New CommentForm
            Dim bItemChanged As Boolean = False
            Dim CItem As COMMENT_ITEM = Nothing

            ' The loop leaves CItem holding the matching entry, or reset to the structure's
            ' default values when the last entry checked did not match.
            For Each CItem In CommentList
                'Sets the Comment item to be the one to change.
                If CItem.CommentName = ThisItem.CommentName Then
                    Exit For
                Else
                    CItem = Nothing
                End If
            Next CItem

            If CItem.Equals(Nothing) Then
                HandleError(True, Nothing, "Group was not found!", "RedlineEntityControl.EditCommentProperties")
                Exit Sub
            End If

            sName = CItem.CommentName
            mCurSheet = Me.GetCurrentSheet()
            ' Only the dialog title depends on edit mode; the same fields are shown either way.
            If mInEditMode Then
                cIF.Text = "Edit Comment Group"
            Else
                cIF.Text = "Comment Group Properties"
            End If
            cIF.txtCommentName.Text = CItem.CommentName
            cIF.txtUserName.Text = CItem.UserName
            cIF.txtNotes.Text = CItem.CommentText

            cIF.ShowDialog()
            If cIF.DialogResult = DialogResult.OK Then 'editing
                ' User and notes are sent first, addressed by the old name sName.
                If CItem.UserName <> cIF.txtUserName.Text Then
                    SetRedlineGroupProperties(mChannel, sName, 2, cIF.txtUserName.Text, 0)
                    CItem.UserName = cIF.txtUserName.Text
                    bItemChanged = True
                End If
                If CItem.CommentText <> cIF.txtNotes.Text Then
                    SetRedlineGroupProperties(mChannel, sName, 3, cIF.txtNotes.Text, 0)
                    CItem.CommentText = cIF.txtNotes.Text
                    bItemChanged = True
                End If
                ' The rename is sent last, so the two calls above still address the group by the
                ' name it had when the dialog opened.
                If sName <> cIF.txtCommentName.Text Then
                    SetRedlineGroupProperties(mChannel, sName, 1, cIF.txtCommentName.Text, 0)
                    CItem.CommentName = cIF.txtCommentName.Text
                    ThisItem.CommentName = CItem.CommentName
                    bItemChanged = True
                End If
                If bItemChanged Then Me.RefreshList()
            End If

        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.EditCommentProperties")
        End Try
    End Sub

    ''' <summary>
    ''' Asks for a name, user and notes, refuses a name already in CommentList ignoring case, then
    ''' asks the viewer to create the group. RefreshNow lets a caller defer the reload; without it
    ''' the new group does not appear until the next RefreshList. The duplicate check sees only the
    ''' groups known at the last load.
    ''' </summary>
    Public Sub CreateACommentGroup(ByVal RefreshNow As Boolean)
        Try
            Dim cIF As New CommentForm
            Dim CItem As COMMENT_ITEM

            ' InitNewComment
            mCurSheet = GetCurrentSheet()
            cIF.Text = "Create Comment Group"
            cIF.txtCommentName.Text = ""
            cIF.txtUserName.Text = mUserName
            cIF.txtNotes.Text = ""
            cIF.pbColor.Tag = 2

            If cIF.ShowDialog = DialogResult.OK Then
                ' The form's fields are copied before it is closed, because the values are still
                ' needed after Close.
                CItem.CommentName = cIF.txtCommentName.Text
                CItem.UserName = cIF.txtUserName.Text
                CItem.CommentText = cIF.txtNotes.Text
                cIF.Close()

                ' Only duplicates are refused here; an empty name goes on to CreateRedlineGroup,
                ' whose return value decides success.
                If CommentGroupExists(CItem.CommentName) Then
                    MsgboxA("This Comment Group already exists!", Nothing, MessageBoxButtons.OK, MessageBoxIcon.None)
                    Exit Sub
                End If

                '
                ' Create a new Comment Group, check if successful.
                '
                If CreateRedlineGroup(mChannel, CItem.CommentName, CItem.UserName, CItem.CommentText, 0, 0) = 1 Then
                    If RefreshNow Then
                        RefreshList()
                    End If
                Else
                    HandleError(True, Nothing, "Could not create this group!", "RedlineEntityControl.CreateACommentGroup")
                End If
            End If
        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.CreateACommentGroup")
        End Try
    End Sub

    ''' <summary>
    ''' Case-insensitive: with a group named Review, both review and REVIEW return True. The None
    ''' entry appended by each load counts as existing, so no group can be created or renamed to
    ''' None in any casing. There is no Try here, so CommentList must have been loaded at least
    ''' once.
    ''' </summary>
    Public Function CommentGroupExists(ByVal GroupName As String) As Boolean
        For Each Item As COMMENT_ITEM In CommentList
            If LCase(Item.CommentName) = LCase(GroupName) Then Return True
        Next Item
        Return False
    End Function

    ''' <summary>
    ''' Selects any entities currently selected in GalriNex by selecting its items in the control.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RefreshEntitySelection()
        ' Mirrors the viewer's entity selection into the list: selected handles are collected
        ' through the first/next enumeration, then each row whose handle matches one of them is
        ' selected.
        Dim ThisHandle As StringBuilder = New StringBuilder(100)
        Dim SelOption As Integer
        Dim lRet As Integer
        Dim iLoop As Integer
        Dim jLoop As Integer
        Dim nItem As ListTreeItem
        Dim HandleList() As String
        Dim HandleListCount As Integer
        Dim FoundCount As Integer

        Try
            '
            ' This selection event was invoked from the listselectedIndexChanged event.
            '
            If mInListSelectionChanged Then Exit Sub

            '
            ' Don't refresh a single selected Layer, Comment or selection but no items.
            '
            If (lstEntities.SelectedItems.Count = 1 AndAlso _
                CType(lstEntities.SelectedItems(0).Tag, ListTreeItem).ItemType <> ListTreeItem.Item_Type.Entity) Then
                Exit Sub
            ElseIf GetNumSelectedEntities(mChannel) = 0 Then
                ' With nothing selected in the viewer, the list selection is cleared to match and
                ' the control repaints.
                lstEntities.SelectedItems.Clear()
                Me.Refresh()
                Exit Sub
            End If

            lstEntities.SelectedItems.Clear()
            ' HandleList is used from index 1: slot 0 stays empty and HandleListCount is both the
            ' count and the last index, so three handles fill slots 1 to 3.
            ReDim HandleList(0)

            lRet = GetFirstSelEntity(mChannel, ThisHandle, SelOption)
            While lRet >= 1
                ' An empty handle is skipped, but the enumeration goes on while the return is 1 or
                ' more.
                If ThisHandle.Length > 0 Then
                    HandleListCount = HandleListCount + 1
                    ReDim Preserve HandleList(HandleListCount)
                    HandleList(HandleListCount) = ThisHandle.ToString
                End If
                lRet = GetNextSelEntity(mChannel, ThisHandle, SelOption)
            End While

            If HandleListCount > 0 Then
                With lstEntities
                    ' Every row is compared with every collected handle, and the outer loop stops
                    ' once as many rows have been selected as there are handles. A handle with no
                    ' row, for example an entity inside a collapsed header, leaves FoundCount
                    ' short, so then every row is scanned.
                    For iLoop = 0 To .Items.Count - 1
                        nItem = CType(.Items(iLoop).Tag, ListTreeItem)
                        For jLoop = 1 To HandleListCount
                            If nItem.Handle = HandleList(jLoop) Then
                                .Items(iLoop).Selected = True
                                FoundCount = FoundCount + 1
                                Exit For
                            End If
                        Next
                        If FoundCount = HandleListCount Then Exit For
                    Next
                End With
                lstEntities.Refresh()
            End If
        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.RefreshEntitySelection")
        End Try
    End Sub

    ''' <summary>
    ''' Creates a datatable for collecting entity data for the list box contents.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreateEntityDT()
        Try
            ' Column names are the contract with the rest of the class: the Select filters use
            ' Layer and CommentName, and the row builders read Type, Handle, ColorIndex,
            ' SymbolName, UserName, Date, CommentIsOn and LayerIsOn by name.
            EntDT = New DataTable
            Dim c As DataColumn
            c = New DataColumn("Type")
            c.DataType = System.Type.GetType("System.String")
            EntDT.Columns.Add(c)

            c = New DataColumn("Layer")
            c.DataType = System.Type.GetType("System.String")
            EntDT.Columns.Add(c)

            c = New DataColumn("LayerIsOn")
            c.DataType = System.Type.GetType("System.Boolean")
            EntDT.Columns.Add(c)

            c = New DataColumn("Handle")
            c.DataType = System.Type.GetType("System.String")
            EntDT.Columns.Add(c)

            c = New DataColumn("ColorIndex")
            c.DataType = System.Type.GetType("System.Int32")
            EntDT.Columns.Add(c)

            c = New DataColumn("CommentName")
            c.DataType = System.Type.GetType("System.String")
            EntDT.Columns.Add(c)

            c = New DataColumn("CommentIsOn")
            c.DataType = System.Type.GetType("System.Boolean")
            EntDT.Columns.Add(c)

            c = New DataColumn("UserName")
            c.DataType = System.Type.GetType("System.String")
            EntDT.Columns.Add(c)

            c = New DataColumn("SymbolName")
            c.DataType = System.Type.GetType("System.String")
            EntDT.Columns.Add(c)

            ' The date is kept as the raw text the viewer returns; nothing here parses it.
            c = New DataColumn("Date")
            c.DataType = System.Type.GetType("System.String")
            EntDT.Columns.Add(c)

            c = New DataColumn("ID")
            c.DataType = System.Type.GetType("System.Int32")
            c.AutoIncrement = True
            EntDT.Columns.Add(c)
        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.CreateEntityDT")
        End Try
    End Sub

    ''' <summary>
    ''' Gets Layer data from the opened redline file.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetLayersFromRedlineFile()
        ' Enumerates layer names with first/next until the return falls below 1, reading each
        ' layer's color and visibility as text, then reads the current layer name. LayerList is
        ' rebuilt from empty, and each layer's expanded state comes from PrevLayerList.
        Dim y As StringBuilder = New StringBuilder(100)
        Dim Y2 As StringBuilder = New StringBuilder(256)
        Dim LayerStr As String
        Dim ColorNum As Integer
        Dim IsVisible As Integer
        Dim PrevLayer As LAYER_ITEM
        ' ReDim to -1 gives an empty array, so UBound is -1 and the first append grows it to index
        ' 0.
        ReDim LayerList(-1)

        Try
            Dim lRet As Integer

            'Get all layers.
            lRet = GetFirstRedLayerName(mChannel, y)
            Do While (lRet >= 1)
                If y.Length > 0 Then
                    LayerStr = y.ToString
                    ' The same StringBuilder is reused for every settings read, so it is emptied
                    ' before each one.
                    Y2.Length = 0
                    GetRedLayerSettings(mChannel, LayerStr, 2, Y2)
                    ' The color setting has to be numeric text; CInt throws on anything else, and
                    ' the Catch then ends the load with only the layers read so far.
                    ColorNum = CInt(Y2.ToString)

                    ReDim Preserve LayerList(UBound(LayerList) + 1)
                    With LayerList(UBound(LayerList))
                        .LayerName = LayerStr
                        .ColorIndex = ColorNum
                        .Color = GetColorForThisFLColor(ColorNum)
                    End With

                    'Get the visibility status of this Layer.
                    Y2.Length = 0
                    GetRedLayerSettings(mChannel, LayerStr, 1, Y2)
                    IsVisible = CInt(Y2.ToString)
                    ' Only the value 1 counts as visible; 0 or any other number is off.
                    If IsVisible = 1 Then
                        LayerList(UBound(LayerList)).IsVisible = True
                    Else
                        LayerList(UBound(LayerList)).IsVisible = False
                    End If
                    ' A layer starts expanded; a layer of the same name in the snapshot overrides
                    ' this, and with repeated names the last match wins.
                    LayerList(UBound(LayerList)).IsExpanded = True
                    For Each PrevLayer In PrevLayerList
                        If PrevLayer.LayerName = LayerList(UBound(LayerList)).LayerName Then
                            LayerList(UBound(LayerList)).IsExpanded = PrevLayer.IsExpanded
                        End If
                    Next
                End If

                y.Length = 0
                lRet = GetNextRedLayerName(mChannel, y)
            Loop

            '
            ' Check if there is a current layer.
            '
            Y2.Length = 0
            ' With an empty layer name this read returns the current layer; when it doesn't return
            ' 1, mCurrentLayerName keeps its previous value.
            lRet = GetRedLayerSettings(mChannel, "", 0, Y2)
            If lRet = 1 Then mCurrentLayerName = Y2.ToString
        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.GetLayersFromRedlineFile")
        End Try
    End Sub

    ''' <summary>
    ''' Gets entity data from the opened redline file.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetEntitiesFromRedlineFile()
        ' Walks every tagged entity with FindFirst/FindNextTagTypeAndName, reads its layer, color,
        ' date, user and group (and for symbols the symbol name) by handle, and appends one EntDT
        ' row per non-empty handle. The visibility columns are copied from LayerList and
        ' CommentList, so both must already be loaded for this channel.
        Dim Handle As StringBuilder = New StringBuilder(100)
        Dim Y As StringBuilder = New StringBuilder(100)
        Dim Z As StringBuilder = New StringBuilder(100)
        Dim X As StringBuilder = New StringBuilder(100)
        Dim HandleStr As String
        Dim TypeName As String
        Dim LayerName As String
        Dim SymbolName As String
        Dim ColorIndex As Integer
        Dim DateStr As String
        Dim UserName As String
        Dim CommentName As String
        TypeName = ""
        SymbolName = ""

        Try
            Dim lRet As Integer

            lRet = FindFirstTagTypeAndName(mChannel, Handle, Y, Z)

            ' The table is emptied after the first find call, so an enumeration that finds nothing
            ' still leaves an empty table.
            EntDT.Rows.Clear()

            ' lRet is also overwritten by the property reads inside the loop; the FindNext call at
            ' the bottom resets it, and only that result decides whether the loop goes on.
            While lRet >= 1
                HandleStr = Handle.ToString
                ' Only SYMBOL entities set a symbol name, and only known types set a type name,
                ' so both are cleared for each entity.
                SymbolName = ""
                TypeName = ""
                '
                ' Get the layer name and color for this item.
                '
                X.Length = 0
                GetRedEntityProperties(mChannel, HandleStr, 9, X)
                LayerName = X.ToString
                X.Length = 0
                GetRedEntityProperties(mChannel, HandleStr, 2, X)
                ' The color must be numeric text. A value of -1 makes every row builder take the
                ' color from the entity's layer through GetColorInfoFromLayer.
                ColorIndex = CInt(X.ToString)

                '
                ' Translate the type to the appropriate text value.
                '
                Select Case Y.ToString
                    Case "LINE"
                        TypeName = "Line"
                    Case "PLINE"
                        TypeName = "Polyline"
                    Case "CIRCLE"
                        TypeName = "Circle"
                    Case "NOTE"
                        TypeName = "Note"
                    Case "CLOUD"
                        TypeName = "Cloud"
                    Case "BOX"
                        TypeName = "Box"
                    Case "SYMBOL"
                        TypeName = "Symbol"
                        X.Length = 0
                        ' Only symbols have a name to show; DrawItem appends it in quotes when the
                        ' symbol name flag is on.
                        lRet = GetRedEntityProperties(mChannel, HandleStr, 22, X)
                        SymbolName = X.ToString
                    Case "ARC"
                        TypeName = "Arc"
                    Case "LEADER"
                        TypeName = "Leader"
                    Case "STICKY NOTE"
                        TypeName = "Sticky Note"
                    Case "SKETCH"
                        TypeName = "Sketch"
                End Select

                '
                ' Get the entity's additional data.
                '
                X.Length = 0
                lRet = GetRedEntityProperties(mChannel, HandleStr, 18, X)
                DateStr = X.ToString
                X.Length = 0
                lRet = GetRedEntityProperties(mChannel, HandleStr, 19, X)
                UserName = X.ToString
                X.Length = 0
                lRet = GetRedEntityProperties(mChannel, HandleStr, 21, X)
                CommentName = X.ToString

                ' Entities with no group are filed under None, the same name
                ' GetCommentsFromRedlineFile appends as the last group, so the group view lists
                ' them under that header.
                If CommentName = "" Then CommentName = "None"

                '
                ' Add a new row to the datatable.
                '
                If HandleStr <> "" Then
                    Dim NewRow As DataRow = EntDT.NewRow
                    NewRow("CommentName") = CommentName
                    NewRow("Type") = TypeName
                    NewRow("Layer") = LayerName
                    NewRow("Handle") = HandleStr
                    NewRow("ColorIndex") = ColorIndex
                    NewRow("UserName") = UserName
                    NewRow("Date") = DateStr
                    NewRow("SymbolName") = SymbolName
                    ' Starts visible and takes the visibility of the entity's group; an entity
                    ' whose group is missing from CommentList stays visible here.
                    NewRow("CommentIsOn") = True
                    For Each pItem As COMMENT_ITEM In CommentList
                        If pItem.CommentName = CommentName Then
                            NewRow("CommentIsOn") = pItem.IsVisible
                        End If
                    Next pItem
                    ' Same defaulting for the layer: True unless LayerList has the layer and it is
                    ' off.
                    NewRow("LayerIsOn") = True
                    For Each pItem As LAYER_ITEM In LayerList
                        If pItem.LayerName = LayerName Then
                            NewRow("LayerIsOn") = pItem.IsVisible
                        End If
                    Next pItem
                    EntDT.Rows.Add(NewRow)
                End If

                ' All three buffers are emptied before the next find call reuses them.
                Handle.Length = 0
                Y.Length = 0
                Z.Length = 0

                lRet = FindNextTagTypeAndName(mChannel, Handle, Y, Z)
            End While

        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.GetEntitiesFromRedlineFile")
        End Try
    End Sub

    ''' <summary>
    ''' Collects the selected rows, asks once for confirmation if any of them already belongs to a
    ''' real group, lets the user pick a group in GroupsForm and writes that name into each entity's
    ''' group property, then reloads the list.
    ''' </summary>
    Private Sub AddToCommentGroup()
        Dim grF As New GroupsForm
        Dim CItem As ListTreeItem
        Dim CItemArray() As ListTreeItem
        Dim bHasOwner As Boolean = False
        Dim sInfo As String
        Dim sGroup As String

        Try
            If lstEntities.SelectedItems.Count = 0 Then
                Exit Sub
            End If
            ReDim CItemArray(-1)
            For Each Item As System.Windows.Forms.ListViewItem In lstEntities.SelectedItems
                CItem = CType(Item.Tag, ListTreeItem)
                ReDim Preserve CItemArray(UBound(CItemArray) + 1)
                CItemArray(UBound(CItemArray)) = CItem
                ' The prompt appears at most once: bHasOwner is set after the first Yes, and a No
                ' abandons the whole operation before the form opens. Names are compared in lower
                ' case, so None in any casing counts as ungrouped.
                If bHasOwner = False And CItem.CommentName <> "" And LCase(CItem.CommentName) <> "none" Then
                    'Is already part of a comment group.  Continue?
                    If MsgBox("At least one of the selected entities already belongs to a Comment Group!" & vbNewLine & vbNewLine & "Do you wish to move these entities to a new Group?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                        Exit Sub
                    Else
                        bHasOwner = True
                    End If
                End If
            Next Item

            '
            ' Setup text for the groups form.
            '
            sInfo = "Comment Groups are a method of organizing redline entities into "
            sInfo = sInfo & "meaningful groups towards a common purpose."
            sInfo = sInfo & vbNewLine & vbNewLine & "Once associated to Comment Groups, these entities may be displayed, removed from the display or deleted "
            sInfo = sInfo & "by taking this action on the associated Comment Group."

            '
            ' Setup groups form for this action.
            '
            grF.Tag = "RedComment"
            With grF
                .btnNew.Text = "New Group"
                .lblHeader.Text = sInfo
                .Text = "Add Files to Comment Group"
                .MaximizeBox = False
                .MinimizeBox = False
                .FormBorderStyle = FormBorderStyle.FixedDialog
                .StartPosition = FormStartPosition.CenterScreen
                .mRedlineEntityControl = Me
            End With
            grF.ListView1.Sorting = SortOrder.Ascending
            grF.ListView1.View = View.List

            ' Fill the comment list view.
            Call FillCommentList(grF.ListView1)

            '
            ' Display the form.
            '
            If grF.ShowDialog = DialogResult.OK Then
                If (CItemArray.Length > 0) Then
                    ' The chosen group is the text of the first row selected in the form's list.
                    sGroup = grF.ListView1.SelectedItems(0).Text
                    For Each CItem In CItemArray
                        ' A failure is reported for that entity but does not stop the loop, so the
                        ' remaining entities are still moved.
                        If SetRedEntityProperties(mChannel, CItem.Handle, 21, sGroup, 0) <> 1 Then
                            HandleError(True, Nothing, "Could not add entities to this Comment Group!", "RedlineEntityControl.AddToCommentGroup")
                        End If
                    Next CItem
                End If
                Me.RefreshList()
            End If
        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.AddToCommentGroup")
        Finally
            ' Finally closes the form on every path, including the early Exit Sub taken when the
            ' user answers No.
            grF.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Clears the group of every selected row's entity by writing an empty name, which the next
    ''' load files under None, then clears the viewer's selection and repaints the control.
    ''' </summary>
    Private Sub RemoveFromCommentGroup()
        Dim CItem As ListTreeItem

        Try
            If lstEntities.SelectedItems.Count = 0 Then
                Exit Sub
            End If

            For Each Item As System.Windows.Forms.ListViewItem In lstEntities.SelectedItems
                CItem = CType(Item.Tag, ListTreeItem)
                If SetRedEntityProperties(mChannel, CItem.Handle, 21, "", 0) <> 1 Then
                    HandleError(True, Nothing, "Failed to remove an entity from this Comment Group!", "RedlineEntityControl.RemoveFromCommentGroup")
                End If
            Next Item
            SelectRedlineEntitiesByTag(mChannel, "", 0)
            Me.Refresh()

        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.RemoveFromCommentGroup")
        End Try
    End Sub

    Private Sub UpdateThisCommentGroup(ByVal thisComment As COMMENT_ITEM)
    End Sub

    ''' <summary>
    ''' Fills the passed listview with the names of the comment groups.
    ''' </summary>
    ''' <param name="ThisList"></param>
    ''' <remarks></remarks>
    Public Sub FillCommentList(ByVal ThisList As ListView)
        ' Fills a caller's ListView with the group names from CommentList, sorted ascending; only
        ' empty names are skipped, so the None entry is listed too. When no row was added, a
        ' single placeholder row tagged |New is shown instead, which after any successful load
        ' cannot happen because None is present.
        Dim jLoop As Integer
        Dim GroupItem As ListViewItem

        Try
            ThisList.Items.Clear()
            ThisList.Sorting = SortOrder.Ascending

            'Fill in the listview.
            For jLoop = 0 To UBound(CommentList)
                If CommentList(jLoop).CommentName <> "" Then
                    GroupItem = New ListViewItem
                    GroupItem.ImageIndex = 4
                    GroupItem.Text = CommentList(jLoop).CommentName
                    ThisList.Items.Add(GroupItem)
                End If
            Next jLoop
            If ThisList.Items.Count = 0 Then
                GroupItem = New ListViewItem
                GroupItem.Text = "No Comment Groups Found"
                GroupItem.Tag = "|New"
                ThisList.Items.Add(GroupItem)
            End If
        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.FillCommentList")
        End Try
    End Sub

    ''' <summary>
    ''' Gets Comment Group data from the opened redline file.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetCommentsFromRedlineFile()
        ' Rebuilds CommentList from the viewer's groups, reading user, notes, creation date and
        ' visibility for each name, appends a None entry for ungrouped entities, then reads the
        ' current group name. Expanded states come from PrevCommentList by name.
        ReDim CommentList(-1)
        Dim Y As StringBuilder = New StringBuilder(100)
        Dim CommentName As String = ""
        Dim CommentText As String = ""
        Dim User As String = ""
        Dim DateCreatedStr As String = ""
        Dim IsVisible As Boolean
        Dim tDate As Date
        Dim PrevComment As COMMENT_ITEM

        Try
            Dim lRet As Integer
            Dim jLoop As Integer

            'Get all ready comment groups.
            Y.Length = 0
            ' The first name is read before the loop and each following name at its bottom, so the
            ' body always handles the name from the previous call; an empty name is skipped
            ' without ending the loop.
            lRet = GetFirstRedlineGroup(mChannel, Y)
            CommentName = Y.ToString
            Do While (lRet >= 1)
                If CommentName <> "" Then
                    Y.Length = 0
                    ' lRet is overwritten by each property read; the loop test relies on
                    ' GetNextRedlineGroup at the bottom setting it again.
                    lRet = GetRedlineGroupProperties(mChannel, CommentName, 2, Y)
                    User = Y.ToString

                    Y.Length = 0
                    lRet = GetRedlineGroupProperties(mChannel, CommentName, 3, Y)
                    CommentText = Y.ToString

                    Y.Length = 0
                    lRet = GetRedlineGroupProperties(mChannel, CommentName, 4, Y)
                    DateCreatedStr = Y.ToString

                    Y.Length = 0
                    lRet = GetRedlineGroupProperties(mChannel, CommentName, 6, Y)
                    IsVisible = False
                    ' A group is visible only when the text is exactly 1.
                    If Y.ToString = "1" Then IsVisible = True

                    jLoop = UBound(CommentList) + 1
                    ReDim Preserve CommentList(jLoop)
                    CommentList(jLoop).CommentName = CommentName
                    CommentList(jLoop).CommentText = CommentText
                    CommentList(jLoop).UserName = User
                    CommentList(jLoop).IsVisible = IsVisible
                    ' Date.Parse uses the current culture; text it can't read throws, and the
                    ' Catch then ends the load with the groups read so far and without the None
                    ' entry.
                    tDate = Date.Parse(DateCreatedStr)
                    CommentList(jLoop).DateCreated = tDate
                    CommentList(jLoop).IsExpanded = True
                    For Each PrevComment In PrevCommentList
                        If PrevComment.CommentName = CommentList(jLoop).CommentName Then
                            CommentList(jLoop).IsExpanded = PrevComment.IsExpanded
                        End If
                    Next
                End If
                Y.Length = 0
                lRet = GetNextRedlineGroup(mChannel, Y)
                CommentName = Y.ToString
            Loop

            'Add the None Comment Group for entities that do not have a group.
            Y.Length = 0
            ' The None entry is appended whatever the viewer returned, with its visibility read
            ' under the name None; it gets no user, notes or creation date.
            lRet = GetRedlineGroupProperties(mChannel, "None", 6, Y)
            IsVisible = False
            If Y.ToString = "1" Then IsVisible = True
            jLoop = UBound(CommentList) + 1
            ReDim Preserve CommentList(jLoop)
            CommentList(jLoop).CommentName = "None"
            CommentList(jLoop).CommentText = ""
            CommentList(jLoop).UserName = ""
            CommentList(jLoop).IsVisible = IsVisible
            ' None starts expanded unless the snapshot holds it collapsed.
            CommentList(jLoop).IsExpanded = True
            For Each PrevComment In PrevCommentList
                If PrevComment.CommentName = CommentList(jLoop).CommentName Then
                    CommentList(jLoop).IsExpanded = PrevComment.IsExpanded
                End If
            Next

            '
            ' Check if there is a current comment.
            '
            Y.Length = 0
            lRet = GetRedlineGroupProperties(mChannel, "", 0, Y)
            ' mCurrentCommentName changes here only when the read returns 1.
            If lRet = 1 Then mCurrentCommentName = Y.ToString

        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.GetCommentsFromFile")
        End Try
    End Sub

    ''' <summary>
    ''' Adds items collected from the datatable to the list control, with indexes
    ''' resorted for performance reasons.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AddItemsFromDataTable()
        ' Every value other than ByLayer builds the group view.
        If mSortType = Sort_Type.ByLayer Then
            AddItemsFromDataTableByLayer()
        Else
            AddItemsFromDataTableByComment()
        End If
    End Sub

    ''' <summary>
    ''' Adds items collected from the datatable to the list control in order
    ''' of Layer, Group and then Entity.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AddItemsFromDataTableByLayer()
        ' Clears the list and adds, for each named layer in LayerList order, a header row
        ' followed, when the layer is expanded, by one row per EntDT entity on that layer.
        ' Entities whose layer is not in LayerList get no row in this view.
        Dim EntityRow As DataRow
        Dim Item As ListTreeItem
        Dim LayerItem As LAYER_ITEM
        Dim GroupItem As ListViewItem
        Dim RowArr() As DataRow

        lstEntities.Items.Clear()
        Try
            'Add the table items to the listview.
            For Each LayerItem In LayerList
                If LayerItem.LayerName <> "" Then
                    'Create a new parent node for this Layer.
                    RowArr = EntDT.Select("Layer = '" & Replace(LayerItem.LayerName, "'", "''") & "'")
                    Item = New ListTreeItem(ListTreeItem.Item_Type.Layer)
                    Item.Text = LayerItem.LayerName
                    Item.Layer = LayerItem.LayerName
                    If RowArr.Length > 0 Then
                        Item.Expanded = True
                        ' HasEntities decides whether DrawItem draws the plus/minus box and
                        ' whether MouseUp can enable Zoom for the header.
                        Item.HasEntities = True
                    Else
                        Item.Expanded = False
                        Item.HasEntities = False
                    End If
                    Item.Color = LayerItem.Color
                    Item.LayerColorIndex = LayerItem.ColorIndex
                    Item.LayerIsVisible = LayerItem.IsVisible
                    ' The header's expanded flag is the stored layer state, including for layers
                    ' without entities; child rows below follow the same stored state.
                    Item.Expanded = LayerItem.IsExpanded
                    Item.Enabled = True

                    GroupItem = New ListViewItem
                    GroupItem.Tag = Item
                    GroupItem.Text = Item.Text
                    lstEntities.Items.Add(GroupItem)

                    '
                    ' Add children for this layer if the layer is expanded.
                    '
                    If LayerItem.IsExpanded = True Then
                        '
                        ' Create child nodes for this layer.
                        '
                        For Each EntityRow In RowArr
                            Item = New ListTreeItem(ListTreeItem.Item_Type.Entity)
                            Item.Text = EntityRow("Type").ToString
                            Item.Layer = EntityRow("Layer").ToString
                            Item.Handle = EntityRow("Handle").ToString
                            Item.ColorIndex = CInt(EntityRow("ColorIndex"))
                            ' A color index of -1 takes both the display color and LayerColorIndex
                            ' from the entity's layer; any other index is converted directly and
                            ' LayerColorIndex stays unset. MouseUp later flashes such an entity in
                            ' its layer's color index.
                            If Item.ColorIndex = -1 Then
                                GetColorInfoFromLayer(Item.Layer, Item.Color, Item.LayerColorIndex)
                            Else
                                Item.Color = GetColorForThisFLColor(Item.ColorIndex)
                            End If
                            Item.SymbolName = EntityRow("SymbolName").ToString
                            Item.UserName = EntityRow("UserName").ToString
                            Item.DateCreatedStr = EntityRow("Date").ToString
                            Item.CommentName = EntityRow("CommentName").ToString
                            Item.GroupIsVisible = CBool(EntityRow("CommentIsOn"))
                            Item.LayerIsVisible = CBool(EntityRow("LayerIsOn"))
                            GroupItem = New ListViewItem
                            GroupItem.Tag = Item
                            GroupItem.Text = Item.Text
                            lstEntities.Items.Add(GroupItem)
                        Next
                    End If
                End If
            Next LayerItem

        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.AddItemsFromDataTableByLayer")
        End Try
    End Sub

    ''' <summary>
    ''' Adds items collected from the datatable to the list control in order
    ''' of Comment Group, Layer and then Entity.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AddItemsFromDataTableByComment()
        ' Same layout keyed on comment groups: one header per named CommentList entry in load
        ' order, so None comes last, then that group's entities when it is expanded. The current
        ' group name is read from the viewer first so DrawItem highlights the right header.
        Dim EntityRow As DataRow
        Dim Item As ListTreeItem
        Dim GroupItem As ListViewItem
        Dim CItem As COMMENT_ITEM
        Dim RowArr() As DataRow
        Dim Y As StringBuilder = New StringBuilder(100)
        Dim lRet As Integer

        lstEntities.Items.Clear()
        Try
            '
            ' Get the name of the current Comment Group.
            '
            lRet = GetRedlineGroupProperties(mChannel, "", 0, Y)
            ' The name is taken from the buffer whatever the call returned, unlike the read in
            ' GetCommentsFromRedlineFile, which requires a return of 1.
            mCurrentCommentName = Y.ToString

            '
            ' Add the table items to the listview.
            '
            For Each CItem In CommentList
                If CItem.CommentName <> "" Then
                    '
                    ' Create a new parent node for this Comment Group.
                    '
                    RowArr = EntDT.Select("CommentName = '" & Replace(CItem.CommentName, "'", "''") & "'")
                    Item = New ListTreeItem(ListTreeItem.Item_Type.Comment)
                    Item.Text = CItem.CommentName
                    Item.CommentName = CItem.CommentName
                    Item.Enabled = True
                    ' A group without entities is shown collapsed and without a box; a group with
                    ' entities uses its stored state.
                    If RowArr.Length > 0 Then
                        Item.Expanded = CItem.IsExpanded
                        Item.HasEntities = True
                    Else
                        Item.Expanded = False
                        Item.HasEntities = False
                    End If
                    Item.GroupIsVisible = CItem.IsVisible
                    Item.UserName = CItem.UserName
                    ' None has no creation date, so its header keeps the default Date, which
                    ' DrawItem treats as unset and does not display.
                    If CItem.CommentName <> "None" Then Item.DateCreated = CItem.DateCreated

                    GroupItem = New ListViewItem
                    GroupItem.Tag = Item
                    GroupItem.Text = Item.Text
                    lstEntities.Items.Add(GroupItem)

                    '
                    ' Add children for this group if the group is expanded.
                    '
                    If CItem.IsExpanded = True Then
                        ' Children follow the stored state; for a group with entities it equals
                        ' the header's Expanded flag set above.
                        For Each EntityRow In RowArr
                            Item = New ListTreeItem(ListTreeItem.Item_Type.Entity)
                            Item.CommentName = CItem.CommentName
                            Item.Text = EntityRow("Type").ToString
                            Item.Layer = EntityRow("Layer").ToString
                            Item.Handle = EntityRow("Handle").ToString
                            Item.ColorIndex = CInt(EntityRow("ColorIndex"))
                            If Item.ColorIndex = -1 Then
                                GetColorInfoFromLayer(Item.Layer, Item.Color, Item.LayerColorIndex)
                            Else
                                Item.Color = GetColorForThisFLColor(Item.ColorIndex)
                            End If
                            Item.SymbolName = EntityRow("SymbolName").ToString
                            Item.UserName = EntityRow("UserName").ToString
                            Item.DateCreatedStr = EntityRow("Date").ToString
                            Item.Layer = EntityRow("Layer").ToString
                            Item.GroupIsVisible = CBool(EntityRow("CommentIsOn"))
                            Item.LayerIsVisible = CBool(EntityRow("LayerIsOn"))
                            GroupItem = New ListViewItem
                            GroupItem.Tag = Item
                            GroupItem.Text = Item.Text
                            lstEntities.Items.Add(GroupItem)
                        Next EntityRow
                    End If
                End If
            Next CItem

        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.AddItemsFromDataTableByComment")
        End Try
    End Sub

    ''' <summary>
    ''' Scans all of LayerList; with repeated names the last match wins, and with no match both
    ''' ByRef outputs keep the values they came in with.
    ''' </summary>
    Private Sub GetColorInfoFromLayer(ByVal LayerName As String, ByRef ThisColor As Color, ByRef ColorIndex As Integer)
        For Each L As LAYER_ITEM In LayerList
            If L.LayerName = LayerName Then
                ThisColor = L.Color
                ColorIndex = L.ColorIndex
            End If
        Next L
    End Sub

    ''' <summary>
    ''' Expands one layer in place after a click on its box: finds the header by exact text and
    ''' inserts a row for each of that layer's EntDT entities beneath it, without reading the viewer
    ''' again.
    ''' </summary>
    Private Sub InsertNodesForThisLayer(ByVal LayerName As String, _
                                        ByVal ThisList As ListView)
        Dim Item As ListTreeItem
        Dim RowArr() As DataRow
        Dim EntityRow As DataRow
        Dim GroupItem As ListViewItem

        Try
            GroupItem = ThisList.FindItemWithText(LayerName, True, 0, False)
            If GroupItem Is Nothing Then Exit Sub

            Dim InsertAt As Integer
            ' The bracketed column name is the same column the layer view's filter uses without
            ' brackets; the filter syntax accepts both forms.
            RowArr = EntDT.Select("[Layer] = '" & Replace(LayerName, "'", "''") & "'")
            For Each EntityRow In RowArr
                ' GroupItem is reassigned below to the row just inserted, so this position follows
                ' that row and the entities keep table order: A lands at header + 1, then B at
                ' header + 2, C at header + 3.
                InsertAt = GroupItem.Index + 1

                Item = New ListTreeItem(ListTreeItem.Item_Type.Entity)
                Item.CommentName = ""
                Item.Text = EntityRow("Type").ToString
                Item.Layer = EntityRow("Layer").ToString
                Item.Handle = EntityRow("Handle").ToString
                Item.ColorIndex = CInt(EntityRow("ColorIndex"))
                If Item.ColorIndex = -1 Then
                    GetColorInfoFromLayer(Item.Layer, Item.Color, Item.LayerColorIndex)
                Else
                    Item.Color = GetColorForThisFLColor(Item.ColorIndex)
                End If
                Item.ItemType = ListTreeItem.Item_Type.Entity
                Item.SymbolName = EntityRow("SymbolName").ToString
                Item.UserName = EntityRow("UserName").ToString
                Item.DateCreatedStr = EntityRow("Date").ToString
                Item.CommentName = EntityRow("CommentName").ToString
                Item.GroupIsVisible = CBool(EntityRow("CommentIsOn"))
                Item.LayerIsVisible = CBool(EntityRow("LayerIsOn"))

                GroupItem = New ListViewItem
                GroupItem.Tag = Item
                ThisList.Items.Insert(InsertAt, GroupItem)
                InsertAt = InsertAt + 1
            Next EntityRow

        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.InsertNodesForThisLayer")
        End Try
    End Sub

    ''' <summary>
    ''' Collapses one layer in place: starting below its header, it collects rows while their Layer
    ''' equals the name, keeps the entity rows among them and removes those; the first row of
    ''' another layer ends the scan.
    ''' </summary>
    Private Sub RemoveNodesForThisLayer(ByVal LayerName As String, _
                                        ByVal ThisList As ListView)
        Dim TRNode As ListTreeItem
        Dim jLoop As Integer
        Dim ThisEntity As ListViewItem
        Dim DelItems() As ListViewItem
        Dim TotalCount As Integer
        Dim iLoop As Integer

        Try
            ThisEntity = ThisList.FindItemWithText(LayerName, True, 0, False)
            If ThisEntity Is Nothing Then Exit Sub
            ReDim DelItems(-1)
            iLoop = ThisEntity.Index + 1
            TotalCount = ThisList.Items.Count - 1

            'Find the range of Items that need removal and add records for temp removal.
            For jLoop = iLoop To TotalCount
                TRNode = CType(ThisList.Items.Item(jLoop).Tag, ListTreeItem)
                ' A layer's entity rows sit directly after its header, because both the full
                ' rebuild and InsertNodesForThisLayer put them there, so the first row of another
                ' layer marks the end of the block.
                If TRNode.Layer <> LayerName Then Exit For
                If TRNode.ItemType = ListTreeItem.Item_Type.Entity Then
                    ReDim Preserve DelItems(UBound(DelItems) + 1)
                    DelItems(UBound(DelItems)) = ThisList.Items(jLoop)
                End If
            Next jLoop
            '
            ' Now remove all Items temporarily.
            '
            For Each ThisEntity In DelItems
                ' Removal happens in a second pass so the index loop above isn't disturbed by rows
                ' moving up as others are removed.
                ThisList.Items.Remove(ThisEntity)
            Next

        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.RemoveNodesForThisLayer")
        End Try
    End Sub

    ''' <summary>
    ''' Expands one comment group in place, the same way InsertNodesForThisLayer does for layers,
    ''' keyed on CommentName; rows keep table order because the insert position follows the last
    ''' inserted row.
    ''' </summary>
    Private Sub InsertNodesForThisComment(ByVal CommentName As String, _
                                          ByVal ThisList As ListView)
        Dim Item As ListTreeItem
        Dim RowArr() As DataRow
        Dim EntityRow As DataRow
        Dim InsertAt As Integer
        Dim GroupItem As ListViewItem

        Try
            GroupItem = ThisList.FindItemWithText(CommentName, True, 0, False)
            If GroupItem Is Nothing Then Exit Sub
            ' Filters on the group name with quotes doubled, matching the CommentName values
            ' GetEntitiesFromRedlineFile wrote, where None stands for no group.
            RowArr = EntDT.Select("[CommentName] = '" & Replace(CommentName, "'", "''") & "'")
            For Each EntityRow In RowArr
                InsertAt = GroupItem.Index + 1

                Item = New ListTreeItem(ListTreeItem.Item_Type.Entity)
                Item.CommentName = CommentName
                Item.Text = EntityRow("Type").ToString
                Item.Layer = EntityRow("Layer").ToString
                Item.Handle = EntityRow("Handle").ToString
                Item.ColorIndex = CInt(EntityRow("ColorIndex"))
                If Item.ColorIndex = -1 Then
                    GetColorInfoFromLayer(Item.Layer, Item.Color, Item.LayerColorIndex)
                Else
                    Item.Color = GetColorForThisFLColor(Item.ColorIndex)
                End If
                Item.ItemType = ListTreeItem.Item_Type.Entity
                Item.GroupIsVisible = CBool(EntityRow("CommentIsOn"))
                Item.LayerIsVisible = CBool(EntityRow("LayerIsOn"))
                Item.SymbolName = EntityRow("SymbolName").ToString
                Item.UserName = EntityRow("UserName").ToString
                Item.DateCreatedStr = EntityRow("Date").ToString
                Item.CommentName = EntityRow("CommentName").ToString

                GroupItem = New ListViewItem
                GroupItem.Tag = Item
                ThisList.Items.Insert(InsertAt, GroupItem)
                InsertAt = InsertAt + 1
            Next EntityRow

        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.InsertNodesForThisComment")
        End Try
    End Sub

    ''' <summary>
    ''' Collapses one comment group in place, collecting entity rows below its header while their
    ''' CommentName matches and removing them in a second pass.
    ''' </summary>
    Private Sub RemoveNodesForThisComment(ByVal CommentName As String, _
                                          ByVal ThisList As ListView)
        Dim TRNode As ListTreeItem
        Dim iLoop As Integer
        Dim TotalCount As Integer
        Dim ThisEntity As ListViewItem
        Dim DelItems() As ListViewItem
        Try
            ThisEntity = ThisList.FindItemWithText(CommentName, True, 0, False)
            If ThisEntity Is Nothing Then Exit Sub
            ReDim DelItems(-1)
            iLoop = ThisEntity.Index + 1
            TotalCount = ThisList.Items.Count - 1

            'Find the range of Items that need removal.
            For jLoop As Integer = iLoop To TotalCount
                TRNode = CType(ThisList.Items.Item(jLoop).Tag, ListTreeItem)
                ' Entity rows in group view carry their group's name, so the scan ends at the next
                ' group header, whose name differs.
                If TRNode.CommentName <> CommentName Then Exit For
                If TRNode.ItemType = ListTreeItem.Item_Type.Entity Then
                    ReDim Preserve DelItems(UBound(DelItems) + 1)
                    DelItems(UBound(DelItems)) = ThisList.Items(jLoop)
                End If
            Next

            'Now remove all the Items.
            For Each ThisEntity In DelItems
                ThisList.Items.Remove(ThisEntity)
            Next

        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.RemoveNodesForThisComment")
        End Try
    End Sub

    ''' <summary>
    ''' Called from a drop on a group header: writes the target group into the entity of each
    ''' selected row whose group differs, then, only when something changed, sends command 103 once
    ''' and reloads.
    ''' </summary>
    Private Sub MoveEntitiesToNewCommentGroup(ByVal NewCommentName As String)
        Dim CItem As ListTreeItem
        Dim bEntityChanged As Boolean

        bEntityChanged = False

        Try
            If lstEntities.SelectedItems.Count > 0 Then
                For Each Item In lstEntities.SelectedItems
                    CItem = CType(Item.Tag, ListTreeItem)
                    ' Rows already in the target group are skipped, so dropping entities onto
                    ' their own group sends nothing and does not reload.
                    If CItem.CommentName <> NewCommentName Then
                        SetRedEntityProperties(mChannel, CItem.Handle, 21, NewCommentName, 0)
                        bEntityChanged = True
                    End If
                Next Item
                If bEntityChanged Then
                    SendFLCommand(mChannel, 103, 0)
                    Me.RefreshList()
                End If
            End If
        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.MoveEntitiesToNewCommentGroup")
        End Try
    End Sub

    ''' <summary>
    ''' Called from a drop on a layer header: moves the entity of each selected row whose layer
    ''' differs, then sends command 103 once and reloads only if anything moved.
    ''' </summary>
    Private Sub MoveEntitiesToNewLayer(ByVal NewLayerName As String)
        Dim CItem As ListTreeItem
        Dim bEntitiesMoved As Boolean

        bEntitiesMoved = False
        Try
            If lstEntities.SelectedItems.Count > 0 Then
                For Each Item In lstEntities.SelectedItems
                    CItem = CType(Item.Tag, ListTreeItem)
                    ' Rows already on the target layer are skipped, so a drop onto their own layer
                    ' is a no-op.
                    If CItem.Layer <> NewLayerName Then
                        SetRedEntityProperties(mChannel, CItem.Handle, 9, NewLayerName, 0)
                        bEntitiesMoved = True
                    End If
                Next Item
                If bEntitiesMoved Then
                    SendFLCommand(mChannel, 103, 0)
                    Me.RefreshList()
                End If
            End If
        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.MoveEntitiesToNewLayer")
        End Try
    End Sub

    ''' <summary>
    ''' Deletes entities selected in the list.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DeleteSelectedEntities()
        ' Clears the viewer's selection, deletes the entity of each selected row by handle, sends
        ' command 103 once, then reloads and disables both buttons because the deleted rows no
        ' longer exist.
        Dim CItem As ListTreeItem
        Try
            SelectRedlineEntitiesByTag(mChannel, "", 0)
            For Each nItem As System.Windows.Forms.ListViewItem In lstEntities.SelectedItems
                CItem = CType(nItem.Tag, ListTreeItem)
                DeleteRedEntity(mChannel, CItem.Handle, 0)
            Next nItem
            SendFLCommand(mChannel, 103, 0)
            Me.RefreshList()
            btnZoomTo.Enabled = False
            btnDelete.Enabled = False
        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.DeleteSelectedEntities")
        End Try
    End Sub

    ''' <summary>
    ''' Prepares a text editor for a change in the rename process.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RenameLayerOrComment()
        ' Overlays a text box on the first selected row, starting where DrawItem last drew header
        ' text, and fills it with the current name; the rename itself happens in the box's Enter
        ' and LostFocus handlers. The first selected row is read before the Try, so a selection is
        ' required, and entity rows are ignored.
        Dim ThisItem As ListTreeItem = CType(lstEntities.SelectedItems(0).Tag, ListTreeItem)
        Dim ItemBounds As Rectangle = Nothing
        Dim SelItem As System.Windows.Forms.ListViewItem
        Dim CurrentName As String
        Dim TextX As Integer
        Try
            Select Case ThisItem.ItemType
                Case ListTreeItem.Item_Type.Layer
                    TextX = mLayerTextX
                    CurrentName = ThisItem.Layer
                Case ListTreeItem.Item_Type.Comment
                    TextX = mCommentTextX
                    CurrentName = ThisItem.CommentName
                Case Else
                    Exit Sub
            End Select

            'Create the edit box.
            If mtxtEdit Is Nothing Then
                ' Built once and hidden between renames; living inside the ListView's Controls, it
                ' scrolls and positions with the rows.
                mtxtEdit = New TextBox
                With mtxtEdit
                    .Width = 50
                    .Height = 16
                    .Visible = False
                End With
                AddHandler mtxtEdit.LostFocus, AddressOf Me.mtxtEdit_LostFocus
                AddHandler mtxtEdit.KeyUp, AddressOf Me.mtxtEdit_KeyUp
                lstEntities.Controls.Add(mtxtEdit)
            End If

            SelItem = lstEntities.SelectedItems(0)
            ItemBounds = SelItem.GetBounds(ItemBoundsPortion.Entire)
            ' Comparing a Rectangle with Nothing compares it with the empty rectangle, so only a
            ' row with all-zero bounds stops here.
            If ItemBounds = Nothing Then Exit Sub

            'Place the editor and enter the appropriate text.
            With mtxtEdit
                .Left = TextX
                .Top = ItemBounds.Top
                .Height = ItemBounds.Height
                ' The box spans from the text start to the row's right edge: a layer row 300 px
                ' wide with text at 44 (12 + 16 + 16 from DrawItem) gives a 256 px box.
                .Width = ItemBounds.Width - TextX
                .Text = CurrentName
                ' The handlers read the item from Tag to tell a layer rename from a group rename
                ' and to get the old name.
                .Tag = ThisItem
                .Visible = True
                ' Focus has to move into the box so that leaving it later raises LostFocus, which
                ' commits the edit.
                .Focus()
            End With

        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.RenameLayerOrComment")
        End Try
    End Sub

    ''' <summary>
    ''' Searches for the bound extents of Comment entities and sets the GalriNex view to match it with padding.
    ''' </summary>
    ''' <param name="CommentName">The name of the Comment Group to zoom to.</param>
    ''' <remarks></remarks>
    Private Sub ZoomToComment(ByVal CommentName As String)
        ' Zooms the viewer to a group's extents with 5% padding on each side; for None, which has
        ' no stored extents, command 10 is sent instead. Extents arrive as four comma-separated
        ' numbers, optionally with a trailing comma; an empty name or any other shape does
        ' nothing.
        Dim Y As StringBuilder = New StringBuilder(256)
        Dim lRet As Integer

        Dim sExtents As String
        Dim sArray() As String
        Dim X1 As Double
        Dim Y1 As Double
        Dim X2 As Double
        Dim Y2 As Double
        Dim Margin As Double

        Try
            '
            ' Get the Comment Grouop bound rectangle.
            '
            If CommentName <> "" Then
                If CommentName = "None" Then
                    SendFLCommand(mChannel, 10, 0)
                Else
                    lRet = GetRedlineGroupProperties(mChannel, CommentName, 5, Y)
                    If lRet = 1 Then
                        sExtents = Y.ToString

                        ' One trailing comma is cut off so the split below yields exactly four
                        ' parts.
                        If sExtents.EndsWith(",") Then sExtents = sExtents.Substring(0, Y.Length - 1)

                        sArray = sExtents.Split(","c)

                        If sArray.Length = 4 Then
                            ' Val reads the leading number of each part and gives 0 for text it
                            ' can't read.
                            X1 = Val(sArray(0))
                            Y1 = Val(sArray(1))
                            X2 = Val(sArray(2))
                            Y2 = Val(sArray(3))

                            '
                            ' Add some padding to the view.
                            '
                            Margin = Math.Abs(X2 - X1) * 0.05
                            If X1 < X2 Then
                                X1 = X1 - Margin
                                X2 = X2 + Margin
                            Else
                                X1 = X1 + Margin
                                X2 = X2 - Margin
                            End If
                            ' The height is padded separately by 5% of itself, so a box of zero
                            ' height gets no vertical padding.
                            Margin = Math.Abs(Y2 - Y1) * 0.05
                            If Y1 < Y2 Then
                                Y1 = Y1 - Margin
                                Y2 = Y2 + Margin
                            Else
                                Y1 = Y1 + Margin
                                Y2 = Y2 - Margin
                            End If

                            ZoomToRect(mChannel, X1, Y1, X2, Y2)
                        End If
                    End If
                End If
            End If

        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.ZoomToComment")
        End Try
    End Sub

    ''' <summary>
    ''' Zooms to a single entity's bounds the way ZoomToComment does for a group, with 3% padding: a
    ''' box from 0 to 200 wide becomes -6 to 206.
    ''' </summary>
    Private Sub ZoomToEntity(ByVal EntHandle As String)
        Try
            Dim X1 As Double
            Dim Y1 As Double
            Dim X2 As Double
            Dim Y2 As Double
            Dim Margin As Double

            If EntHandle <> "" Then
                ' An entity with no usable bounds leaves the view unchanged.
                If GetRedEntityBoundingRect(EntHandle, X1, Y1, X2, Y2) = False Then
                    'No Bounds.
                    Exit Sub
                End If
                'Use the bound extents.
                Margin = Math.Abs(X2 - X1) * 0.03
                If X1 < X2 Then
                    X1 = X1 - Margin
                    X2 = X2 + Margin
                Else
                    X1 = X1 + Margin
                    X2 = X2 - Margin
                End If
                Margin = Math.Abs(Y2 - Y1) * 0.03
                If Y1 < Y2 Then
                    Y1 = Y1 - Margin
                    Y2 = Y2 + Margin
                Else
                    Y1 = Y1 + Margin
                    Y2 = Y2 - Margin
                End If

                ZoomToRect(mChannel, X1, Y1, X2, Y2)
            End If

        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.ZoomToEntity")
        End Try
    End Sub

    ''' <summary>
    ''' Reads the entity's bounds as comma-separated text and fills the four ByRef values only when
    ''' the text splits into exactly four parts; text ending in a comma splits into five here and
    ''' returns False.
    ''' </summary>
    Private Function GetRedEntityBoundingRect(ByVal EntHandle As String, ByRef X As Double, ByRef Y As Double, ByRef X2 As Double, ByRef Y2 As Double) As Boolean

        Dim Z As StringBuilder
        Dim BoundsStr As String
        Dim TmpArray() As String

        Try
            If EntHandle <> "" Then
                'Get the Redline entity's bound extents information.
                Z = New StringBuilder(256)
                GetRedEntityProperties(mChannel, EntHandle, 15, Z)
                BoundsStr = Z.ToString
                If BoundsStr <> "" Then
                    TmpArray = BoundsStr.Split(","c)
                    If TmpArray.Length = 4 Then
                        X = Val(TmpArray(0))
                        Y = Val(TmpArray(1))
                        X2 = Val(TmpArray(2))
                        Y2 = Val(TmpArray(3))
                        Return True
                    End If
                End If
            End If
            ' An empty handle, empty text or a part count other than four all end here, with the
            ' ByRef values untouched.
            Return False
        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.GetRedEntityBoundingRect")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Names the current sheet for change detection: when the first status check is 1, 28 or 29 it
    ''' returns the layout name; otherwise, when the second check is above 1, the sheet number as
    ''' text, so sheet 3 gives "3"; in every other case, and on error, an empty string.
    ''' </summary>
    Private Function GetCurrentSheet() As String
        Dim Y As StringBuilder
        Dim lRet As Integer
        Dim lx As Integer

        Try
            Y = New StringBuilder(100)
            '
            ' Check layout name first.
            '
            lx = GetFLStatus(mChannel, 98)
            If lx = 1 Or lx = 28 Or lx = 29 Then
                GetCurrentLayoutName(mChannel, Y)
                Return Y.ToString
            End If

            '
            ' Just return the sheet number.
            '
            lRet = GetFLStatus(mChannel, 86)
            If lRet > 1 Then
                lx = GetFLStatus(mChannel, 58)
                Return lx.ToString
            Else
                Return ""
            End If
        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.GetCurrentSheet")
            Return ""
        End Try
    End Function

#End Region 'List Box Management

#Region " Popup Menu Functions "

    ''' <summary>
    ''' Opens the layer row menu at the cursor; outside edit mode it does nothing. The menu is built
    ''' and registered on first use, and its items are enabled each time it opens by
    ''' mLayerContextMenu_PopupShowing.
    ''' </summary>
    Private Sub ShowLayerContextMenu()
        Try
            If Not mInEditMode Then Exit Sub

            If mLayerContextMenu Is Nothing Then
                mLayerContextMenu = New DevComponents.DotNetBar.ButtonItem

                'We need to set these properties for communications with SELVEVODialogs.dll.
                With mLayerContextMenu
                    .Style = eDotNetBarStyle.Office2007
                    .AutoExpandOnClick = True
                End With
                AddHandler mLayerContextMenu.PopupShowing, AddressOf Me.mLayerContextMenu_PopupShowing

                'Set current layer.
                Dim SubItem1 As DevComponents.DotNetBar.ButtonItem
                SubItem1 = New DevComponents.DotNetBar.ButtonItem
                With SubItem1
                    ' The Name values are the keys the PopupShowing handler uses to find items in
                    ' SubItems, so a name changed here must be changed there too.
                    .Name = "cmCurrentLayer"
                    .Text = "Set as current layer"
                End With
                AddHandler SubItem1.Click, AddressOf Me.SetLayerCurrentMenu_Clicked
                mLayerContextMenu.SubItems.Add(SubItem1)

                'Change layer name.
                SubItem1 = New DevComponents.DotNetBar.ButtonItem
                With SubItem1
                    .Name = "cmRename"
                    .BeginGroup = True
                    .Text = "Rename"
                End With
                AddHandler SubItem1.Click, AddressOf Me.LayerRenameMenu_Clicked
                mLayerContextMenu.SubItems.Add(SubItem1)

                'Enter preferences
                SubItem1 = New DevComponents.DotNetBar.ButtonItem
                With SubItem1
                    .Name = "cmLayerProperties"
                    .Text = "Layer Properties"
                End With
                AddHandler SubItem1.Click, AddressOf Me.LayerPropertiesMenu_Clicked
                mLayerContextMenu.SubItems.Add(SubItem1)

                'Add Layers, Comment Groups.
                SubItem1 = New DevComponents.DotNetBar.ButtonItem
                With SubItem1
                    .Name = "cmAddLayer"
                    .BeginGroup = True
                    .Text = "Add Layer"
                End With
                AddHandler SubItem1.Click, AddressOf Me.LayerAddMenu_Clicked
                mLayerContextMenu.SubItems.Add(SubItem1)

                SubItem1 = New DevComponents.DotNetBar.ButtonItem()
                With SubItem1
                    .Name = ""
                    .Text = "Entity Display Settings"
                End With
                ' The Entity Display Settings entry holds a ControlContainerItem whose control is
                ' the shared options panel, attached by CreateDisplayOptionsPanel.
                Dim bExp As New DevComponents.DotNetBar.ControlContainerItem
                With bExp
                    .AllowItemResize = True
                    .MenuVisibility = eMenuVisibility.VisibleAlways
                End With
                SubItem1.SubItems.Add(bExp)
                AddHandler SubItem1.PopupShowing, AddressOf mpnlDisplayOptions_PopupShowing
                AddHandler SubItem1.PopupClose, AddressOf mpnlDisplayOptions_PopupClose
                mLayerContextMenu.SubItems.Add(SubItem1)
                ' Must come after SubItems.Add(bExp), because CreateDisplayOptionsPanel reads
                ' SubItems(0) of this button.
                CreateDisplayOptionsPanel(SubItem1)

                mDotNetBarManager.RegisterPopup(mLayerContextMenu)
            End If

            Dim pt As Point = System.Windows.Forms.Cursor.Position
            mLayerContextMenu.PopupMenu(pt)

        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.ShowLayerContextMenu")
        End Try
    End Sub 'ShowLayerContextMenu

    ''' <summary>
    ''' Set current, Rename and Properties need exactly one selected row; Add Layer stays enabled in
    ''' every case.
    ''' </summary>
    Private Sub mLayerContextMenu_PopupShowing(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            mLayerContextMenu.SubItems("cmCurrentLayer").Enabled = True
            If lstEntities.SelectedItems.Count <> 1 Then mLayerContextMenu.SubItems("cmCurrentLayer").Enabled = False

            mLayerContextMenu.SubItems("cmRename").Enabled = True
            If lstEntities.SelectedItems.Count <> 1 Then mLayerContextMenu.SubItems("cmRename").Enabled = False

            mLayerContextMenu.SubItems("cmLayerProperties").Enabled = True
            If lstEntities.SelectedItems.Count <> 1 Then mLayerContextMenu.SubItems("cmLayerProperties").Enabled = False

            mLayerContextMenu.SubItems("cmAddLayer").Enabled = True

        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.mLayerContextMenu_PopupShowing")
        End Try
    End Sub ' mLayerContextMenu_PopupShowing

    ''' <summary>
    ''' Opens the menu for empty space in layer view; unlike the row menu it opens in any mode, and
    ''' its handler disables the layer items outside edit mode.
    ''' </summary>
    Private Sub ShowBaseLayerContextMenu()
        Try
            If mBaseLayerContextMenu Is Nothing Then
                mBaseLayerContextMenu = New DevComponents.DotNetBar.ButtonItem

                'We need to set these properties for communications with SELVEVODialogs.dll.
                With mBaseLayerContextMenu
                    .Style = eDotNetBarStyle.Office2007
                    .AutoExpandOnClick = True
                End With
                AddHandler mBaseLayerContextMenu.PopupShowing, AddressOf Me.mBaseLayerContextMenu_PopupShowing

                Dim SubItem1 As DevComponents.DotNetBar.ButtonItem

                'Add Layers, Comment Groups.
                SubItem1 = New DevComponents.DotNetBar.ButtonItem
                With SubItem1
                    .Name = "cmAddLayer2"
                    .Text = "Add a Layer"
                End With
                AddHandler SubItem1.Click, AddressOf Me.LayerAddMenu_Clicked
                mBaseLayerContextMenu.SubItems.Add(SubItem1)

                'Enter preferences
                SubItem1 = New DevComponents.DotNetBar.ButtonItem()
                With SubItem1
                    .Name = "cmPreferences"
                    .Text = "Layer Properties"
                End With
                ' This item and Layer Properties on the row menu both send command 102 to the
                ' viewer.
                AddHandler SubItem1.Click, AddressOf Me.PreferencesMenu_Clicked
                mBaseLayerContextMenu.SubItems.Add(SubItem1)

                SubItem1 = New DevComponents.DotNetBar.ButtonItem()
                With SubItem1
                    .Name = ""
                    .Text = "Entity Display Settings"
                End With
                Dim bExp As New DevComponents.DotNetBar.ControlContainerItem
                With bExp
                    .AllowItemResize = True
                    .MenuVisibility = eMenuVisibility.VisibleAlways
                End With
                SubItem1.SubItems.Add(bExp)
                AddHandler SubItem1.PopupShowing, AddressOf mpnlDisplayOptions_PopupShowing
                AddHandler SubItem1.PopupClose, AddressOf mpnlDisplayOptions_PopupClose
                mBaseLayerContextMenu.SubItems.Add(SubItem1)
                CreateDisplayOptionsPanel(SubItem1)

                mDotNetBarManager.RegisterPopup(mBaseLayerContextMenu)
            End If

            Dim pt As Point = System.Windows.Forms.Cursor.Position
            mBaseLayerContextMenu.PopupMenu(pt)
        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.ShowBaseLayerContextMenu")
        End Try
    End Sub 'ShowBaseLayerContextMenu

    ''' <summary>
    ''' Repaints after the options submenu closes, so flags changed with the check boxes show up;
    ''' the check boxes themselves only set fields.
    ''' </summary>
    Private Sub mpnlDisplayOptions_PopupClose(ByVal sender As Object, ByVal e As System.EventArgs)
        lstEntities.Refresh()
    End Sub

    Private Sub mBaseLayerContextMenu_PopupShowing(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Add a Layer and Layer Properties follow edit mode; the display settings entry is
            ' left enabled.
            mBaseLayerContextMenu.SubItems("cmAddLayer2").Enabled = mInEditMode
            mBaseLayerContextMenu.SubItems("cmPreferences").Enabled = mInEditMode
        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.mBaseContextMenu_PopupShowing")
        End Try
    End Sub ' mBaseLayerContextMenu_PopupShowing

    ''' <summary>
    ''' Opens the menu for empty space in group view, built once like the other popups; Add Comment
    ''' Group is enabled only in edit mode by its PopupShowing handler.
    ''' </summary>
    Private Sub ShowBaseCommentContextMenu()
        Try
            If mBaseCommentContextMenu Is Nothing Then
                mBaseCommentContextMenu = New DevComponents.DotNetBar.ButtonItem

                'We need to set these properties for communications with SELVEVODialogs.dll.
                With mBaseCommentContextMenu
                    .Style = eDotNetBarStyle.Office2007
                    .AutoExpandOnClick = True
                End With

                AddHandler mBaseCommentContextMenu.PopupShowing, AddressOf Me.mBaseCommentContextMenu_PopupShowing

                Dim SubItem1 As DevComponents.DotNetBar.ButtonItem

                'Add Comment
                SubItem1 = New DevComponents.DotNetBar.ButtonItem
                With SubItem1
                    .Name = "cmAddComment2"
                    .Text = "Add Comment Group"
                End With
                AddHandler SubItem1.Click, AddressOf Me.CommentAddMenu_Clicked
                mBaseCommentContextMenu.SubItems.Add(SubItem1)

                'Add checkboxes.
                SubItem1 = New DevComponents.DotNetBar.ButtonItem()
                With SubItem1
                    .Name = ""
                    .Text = "Entity Display Settings"
                End With
                Dim bExp As New DevComponents.DotNetBar.ControlContainerItem
                With bExp
                    .AllowItemResize = True
                    .MenuVisibility = eMenuVisibility.VisibleAlways
                End With
                SubItem1.SubItems.Add(bExp)
                AddHandler SubItem1.PopupShowing, AddressOf mpnlDisplayOptions_PopupShowing
                AddHandler SubItem1.PopupClose, AddressOf mpnlDisplayOptions_PopupClose
                mBaseCommentContextMenu.SubItems.Add(SubItem1)
                CreateDisplayOptionsPanel(SubItem1)

                mDotNetBarManager.RegisterPopup(mBaseCommentContextMenu)
            End If

            Dim pt As Point = System.Windows.Forms.Cursor.Position
            mBaseCommentContextMenu.PopupMenu(pt)
        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.ShowBaseCommentContextMenu")
        End Try
    End Sub 'ShowBaseCommentContextMenu

    ''' <summary>
    ''' Copies the current flags into the check boxes each time the options submenu opens, because
    ''' the public properties may have changed them in the meantime. Each assignment can raise
    ''' CheckedChanged, which writes the same value back.
    ''' </summary>
    Private Sub mpnlDisplayOptions_PopupShowing()
        mIsInPopupShowing = True
        mchkDisplaySymbolName.Checked = mDisplaySymbolName
        mchkDisplayID.Checked = mDisplayID
        mchkDisplayUser.Checked = mDisplayUser
        mchkDisplayDate.Checked = mDisplayDate
        mchkDisplayTime.Checked = mDisplayTime
        mIsInPopupShowing = False
    End Sub

    ''' <summary>
    ''' Builds the shared options panel on the first call and afterwards only moves it into the
    ''' given button's container item, so every popup shows the same five check boxes. The button
    ''' must already have a ControlContainerItem as its first subitem.
    ''' </summary>
    Private Sub CreateDisplayOptionsPanel(ByVal ThisButton As DevComponents.DotNetBar.ButtonItem)
        Try
            If Not mpnlDisplayOptions Is Nothing Then
                CType(ThisButton.SubItems(0), ControlContainerItem).Control = mpnlDisplayOptions
            Else
                mpnlDisplayOptions = New PanelEx
                CType(ThisButton.SubItems(0), ControlContainerItem).Control = mpnlDisplayOptions
                Dim mTop As Integer = 0
                Dim mWidth As Integer = 145
                Dim mHeight As Integer = 16
                Dim mSpacing As Integer = 3

                ' Add the display option check boxes to the panel.
                mchkDisplaySymbolName = New CheckBoxX()
                With mchkDisplaySymbolName
                    .Name = "chkDisplaySymbolName"
                    .Text = "Display Symbol Names"
                    .Left = 0
                    .Top = mTop
                    .Height = mHeight
                    .Width = mWidth
                End With
                ' Each box sits 19 px below the previous one, 16 high plus 3 spacing, giving tops
                ' of 0, 19, 38, 57 and 76.
                mTop = mTop + mHeight + mSpacing
                ' All five boxes share one handler, which tells them apart by the Name set above.
                AddHandler mchkDisplaySymbolName.CheckedChanged, AddressOf EntityDisplayCheckBox_CheckedChanged
                mpnlDisplayOptions.Controls.Add(mchkDisplaySymbolName)

                mchkDisplayID = New CheckBoxX()
                With mchkDisplayID
                    .Name = "chkDisplayID"
                    .Text = "Display ID"
                    .Left = 0
                    .Top = mTop
                    .Height = mHeight
                    .Width = mWidth
                End With
                mTop = mTop + mHeight + mSpacing
                AddHandler mchkDisplayID.CheckedChanged, AddressOf EntityDisplayCheckBox_CheckedChanged
                mpnlDisplayOptions.Controls.Add(mchkDisplayID)

                mchkDisplayUser = New CheckBoxX()
                With mchkDisplayUser
                    .Name = "chkDisplayUser"
                    .Text = "Display User"
                    .Left = 0
                    .Top = mTop
                    .Height = mHeight
                    .Width = mWidth
                End With
                mTop = mTop + mHeight + mSpacing
                AddHandler mchkDisplayUser.CheckedChanged, AddressOf EntityDisplayCheckBox_CheckedChanged
                mpnlDisplayOptions.Controls.Add(mchkDisplayUser)

                mchkDisplayDate = New CheckBoxX()
                With mchkDisplayDate
                    .Name = "chkDisplayDate"
                    .Text = "Display Date Modified"
                    .Left = 0
                    .Top = mTop
                    .Height = mHeight
                    .Width = mWidth
                End With
                mTop = mTop + mHeight + mSpacing
                AddHandler mchkDisplayDate.CheckedChanged, AddressOf EntityDisplayCheckBox_CheckedChanged
                mpnlDisplayOptions.Controls.Add(mchkDisplayDate)

                mchkDisplayTime = New CheckBoxX()
                With mchkDisplayTime
                    .Name = "chkDisplayTime"
                    .Text = "Display Time Modified"
                    .Left = 0
                    .Top = mTop
                    .Height = mHeight
                    .Width = mWidth
                End With
                AddHandler mchkDisplayTime.CheckedChanged, AddressOf EntityDisplayCheckBox_CheckedChanged
                mpnlDisplayOptions.Controls.Add(mchkDisplayTime)

                With mpnlDisplayOptions
                    .ColorSchemeStyle = eDotNetBarStyle.Office2007
                    .Width = mWidth + 5
                    ' mTop is 76 after the last box, so the panel is 76 + 16 + 3 = 95 px high and
                    ' 150 px wide.
                    .Height = mTop + mHeight + mSpacing
                End With
            End If 'mpnlDisplayOptions Is Nothing
        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.CreateDisplayOptionsPanel")
        End Try
    End Sub

    Private Sub mBaseCommentContextMenu_PopupShowing(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Only adding a group depends on edit mode; the display settings entry stays
            ' available.
            mBaseCommentContextMenu.SubItems("cmAddComment2").Enabled = mInEditMode
        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.mBaseContextMenu_PopupShowing")
        End Try
    End Sub ' mBaseCommentContextMenu_PopupShowing

    ''' <summary>
    ''' Opens the entity menu for one entity row or for any selection of several rows, in any mode;
    ''' its handler hides Properties, Delete and Add to Comment Group outside edit mode.
    ''' </summary>
    Private Sub ShowEntityContextMenu()
        Try
            If mEntityContextMenu Is Nothing Then
                mEntityContextMenu = New DevComponents.DotNetBar.ButtonItem

                'We need to set these properties for communications with SELVEVODialogs.dll.
                With mEntityContextMenu
                    .Style = eDotNetBarStyle.Office2007
                    .AutoExpandOnClick = True
                End With

                AddHandler mEntityContextMenu.PopupShowing, AddressOf Me.mEntityContextMenu_PopupShowing
                Dim SubItem1 As DevComponents.DotNetBar.ButtonItem

                'Display hidden entities.
                SubItem1 = New DevComponents.DotNetBar.ButtonItem
                With SubItem1
                    .Name = "cmShowEntity"
                    ' This text is replaced each time the menu opens with the reason the selection
                    ' is hidden.
                    .Text = "Display Entity (Layer or Comment is off)"
                End With
                AddHandler SubItem1.Click, AddressOf Me.DisplayEntityMenu_Clicked
                mEntityContextMenu.SubItems.Add(SubItem1)

                'Zoom to entity.
                SubItem1 = New DevComponents.DotNetBar.ButtonItem
                With SubItem1
                    .Name = "cmZoomToEntity"
                    .Text = "Zoom To Entity"
                End With
                AddHandler SubItem1.Click, AddressOf Me.ZoomToEntityMenu_Clicked
                mEntityContextMenu.SubItems.Add(SubItem1)

                'Set preferences.
                SubItem1 = New DevComponents.DotNetBar.ButtonItem
                With SubItem1
                    .Name = "cmEntityProperties"
                    .Text = "Properties"
                End With
                AddHandler SubItem1.Click, AddressOf Me.EntityPropertiesMenu_Clicked
                mEntityContextMenu.SubItems.Add(SubItem1)

                'Delete Entity
                SubItem1 = New DevComponents.DotNetBar.ButtonItem
                With SubItem1
                    .Name = "cmDeleteEntity"
                    .Text = "Delete"
                End With
                AddHandler SubItem1.Click, AddressOf Me.EntityDeleteMenu_Clicked
                mEntityContextMenu.SubItems.Add(SubItem1)

                'Add to comment group.
                SubItem1 = New DevComponents.DotNetBar.ButtonItem
                With SubItem1
                    .BeginGroup = True
                    .Name = "cmAddToComment"
                    .Text = "Add to Comment Group"
                End With
                AddHandler SubItem1.Click, AddressOf Me.EntityAddToCommentMenu_Clicked
                mEntityContextMenu.SubItems.Add(SubItem1)

                'Add entity props.
                SubItem1 = New DevComponents.DotNetBar.ButtonItem()
                With SubItem1
                    .Name = ""
                    .Text = "Entity Display Settings"
                End With
                Dim bExp As New DevComponents.DotNetBar.ControlContainerItem
                With bExp
                    .AllowItemResize = True
                    .MenuVisibility = eMenuVisibility.VisibleAlways
                End With
                SubItem1.SubItems.Add(bExp)
                AddHandler SubItem1.PopupShowing, AddressOf mpnlDisplayOptions_PopupShowing
                AddHandler SubItem1.PopupClose, AddressOf mpnlDisplayOptions_PopupClose
                mEntityContextMenu.SubItems.Add(SubItem1)
                CreateDisplayOptionsPanel(SubItem1)

                mDotNetBarManager.RegisterPopup(mEntityContextMenu)
            End If

            Dim pt As Point = System.Windows.Forms.Cursor.Position
            mEntityContextMenu.PopupMenu(pt)
        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.ShowEntityContextMenu")
        End Try
    End Sub

    ''' <summary>
    ''' Items depend on whether every selected row is visible. When any is hidden, the Display entry
    ''' appears with text naming the cause for the first hidden row, and Zoom, Properties, Delete
    ''' and Add are disabled; Zoom also needs exactly one selected row.
    ''' </summary>
    Private Sub mEntityContextMenu_PopupShowing(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim MenuText As String = ""
            Dim bIsVisible As Boolean = SelectedEntitiesAreVisible(MenuText)
            If lstEntities.SelectedItems.Count = 0 Or bIsVisible Then
                mEntityContextMenu.SubItems("cmShowEntity").Visible = False
            Else
                mEntityContextMenu.SubItems("cmShowEntity").Text = MenuText
                mEntityContextMenu.SubItems("cmShowEntity").Visible = True
            End If
            mEntityContextMenu.SubItems("cmZoomToEntity").Enabled = True
            If lstEntities.SelectedItems.Count <> 1 Or bIsVisible = False Then mEntityContextMenu.SubItems("cmZoomToEntity").Enabled = False
            mEntityContextMenu.SubItems("cmEntityProperties").Enabled = True
            If lstEntities.SelectedItems.Count = 0 Or bIsVisible = False Then mEntityContextMenu.SubItems("cmEntityProperties").Enabled = False
            mEntityContextMenu.SubItems("cmEntityProperties").Visible = mInEditMode
            mEntityContextMenu.SubItems("cmDeleteEntity").Enabled = True
            If lstEntities.SelectedItems.Count = 0 Or bIsVisible = False Then mEntityContextMenu.SubItems("cmDeleteEntity").Enabled = False
            mEntityContextMenu.SubItems("cmDeleteEntity").Visible = mInEditMode
            mEntityContextMenu.SubItems("cmAddToComment").Enabled = True
            If lstEntities.SelectedItems.Count = 0 Or bIsVisible = False Then mEntityContextMenu.SubItems("cmAddToComment").Enabled = False
            mEntityContextMenu.SubItems("cmAddToComment").Visible = mInEditMode
        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.mEntityContextMenu_PopupShowing")
        End Try
    End Sub ' mEntityContextMenu_PopupShowing

    ''' <summary>
    ''' Returns False at the first selected row whose group or layer is off and sets MenuText from
    ''' that row only: group and layer both off gives the Both message, the group alone the Comment
    ''' Group message. An empty selection, or an error, returns True, which hides the Display entry.
    ''' </summary>
    Private Function SelectedEntitiesAreVisible(ByRef MenuText As String) As Boolean
        Try
            If lstEntities.SelectedItems.Count > 0 Then
                Dim Y As ListTreeItem
                For iLoop As Integer = 0 To lstEntities.SelectedItems.Count - 1
                    Y = CType(lstEntities.SelectedItems(iLoop).Tag, ListTreeItem)
                    If Y.GroupIsVisible = False Then
                        If Y.LayerIsVisible = False Then
                            MenuText = "Display Entity (Both Comment Group and Layer are off)"
                        Else
                            MenuText = "Display Entity (Comment Group is off)"
                        End If
                        Return False
                    ElseIf Y.LayerIsVisible = False Then
                        MenuText = "Display Entity (Layer is off)"
                        Return False
                    End If
                Next iLoop
            End If
            Return True
        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.SelectedEntitiesAreVisible")
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Ensures that all entities in the group or with the associated layer are displayed.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowSelectedEntities()
        ' Turns on the group and the layer of each selected row that has them off, then sends
        ' command 103 and reloads once if anything changed. Whole groups and layers are switched
        ' on, so their other entities appear as well.
        Dim Y As ListTreeItem
        Dim bEntitiesChanged As Boolean
        bEntitiesChanged = False
        Try
            If lstEntities.SelectedItems.Count > 0 Then
                For iLoop As Integer = 0 To lstEntities.SelectedItems.Count - 1
                    Y = CType(lstEntities.SelectedItems(iLoop).Tag, ListTreeItem)

                    '
                    ' Turn on the entities if their group is off.
                    '
                    If Y.GroupIsVisible = False Then
                        ' For a row filed under None this sends the name None, the same name
                        ' GetCommentsFromRedlineFile reads None's visibility under.
                        SetRedlineGroupProperties(mChannel, Y.CommentName, 6, "1", 0)
                        bEntitiesChanged = True
                    End If

                    '
                    ' Turn on the entities if their layer is off.
                    '
                    If Y.LayerIsVisible = False Then
                        SetRedLayerSettings(mChannel, Y.Layer, 1, "1")
                        bEntitiesChanged = True
                    End If
                Next iLoop

                If bEntitiesChanged Then
                    SendFLCommand(mChannel, 103, 0)
                    Me.RefreshList()
                End If
            End If

        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.ShowSelectedEntities")
        End Try
    End Sub

    ''' <summary>
    ''' Opens the group row menu only in edit mode; the clicked item goes into the menu's Tag so the
    ''' PopupShowing handler can check its name and whether it has entities.
    ''' </summary>
    Private Sub ShowCommentContextMenu(ByVal ThisListItem As ListTreeItem)
        Try
            If Not mInEditMode Then Exit Sub
            If mCommentContextMenu Is Nothing Then
                mCommentContextMenu = New DevComponents.DotNetBar.ButtonItem
                'We need to set these properties for communications with SELVEVODialogs.dll.
                With mCommentContextMenu
                    .Style = eDotNetBarStyle.Office2007
                    .AutoExpandOnClick = True
                End With
                AddHandler mCommentContextMenu.PopupShowing, AddressOf Me.mCommentContextMenu_PopupShowing
                Dim SubItem1 As DevComponents.DotNetBar.ButtonItem

                'Set to be current comment group.
                SubItem1 = New DevComponents.DotNetBar.ButtonItem
                With SubItem1
                    .Name = "cmCurrentComment"
                    .Text = "Set as current Comment Group"
                End With
                AddHandler SubItem1.Click, AddressOf Me.SetCommentCurrentMenu_Clicked
                mCommentContextMenu.SubItems.Add(SubItem1)

                'Zoom to Comment Group.
                SubItem1 = New DevComponents.DotNetBar.ButtonItem
                With SubItem1
                    .Name = "cmZoomToComment"
                    .Text = "Zoom To Comment Group"
                End With
                AddHandler SubItem1.Click, AddressOf Me.ZoomToCommentMenu_Clicked
                mCommentContextMenu.SubItems.Add(SubItem1)

                'Rename Comment Group
                SubItem1 = New DevComponents.DotNetBar.ButtonItem
                With SubItem1
                    .Name = "cmRenameComment"
                    .BeginGroup = True
                    .Text = "Rename"
                End With
                AddHandler SubItem1.Click, AddressOf Me.CommentRenameMenu_Clicked
                mCommentContextMenu.SubItems.Add(SubItem1)

                'Delete Comment Group
                SubItem1 = New DevComponents.DotNetBar.ButtonItem
                With SubItem1
                    .Name = "cmDeleteComment"
                    .Text = "Delete"
                End With
                AddHandler SubItem1.Click, AddressOf Me.CommentDeleteMenu_Clicked
                mCommentContextMenu.SubItems.Add(SubItem1)

                'Enter preferences
                SubItem1 = New DevComponents.DotNetBar.ButtonItem()
                With SubItem1
                    .Name = "cmCommentProperties"
                    .Text = "Properties"
                End With
                AddHandler SubItem1.Click, AddressOf Me.CommentPropertiesMenu_Clicked
                mCommentContextMenu.SubItems.Add(SubItem1)

                'Add Comments
                SubItem1 = New DevComponents.DotNetBar.ButtonItem()
                With SubItem1
                    .Name = "cmAddComment"
                    .BeginGroup = True
                    .Text = "Add Comment Group"
                End With
                AddHandler SubItem1.Click, AddressOf Me.CommentAddMenu_Clicked
                mCommentContextMenu.SubItems.Add(SubItem1)

                'Add Entity Display Settings
                SubItem1 = New DevComponents.DotNetBar.ButtonItem()
                With SubItem1
                    .Name = ""
                    .Text = "Entity Display Settings"
                End With
                Dim bExp As New DevComponents.DotNetBar.ControlContainerItem
                With bExp
                    .AllowItemResize = True
                    .MenuVisibility = eMenuVisibility.VisibleAlways
                End With
                SubItem1.SubItems.Add(bExp)
                AddHandler SubItem1.PopupShowing, AddressOf mpnlDisplayOptions_PopupShowing
                AddHandler SubItem1.PopupClose, AddressOf mpnlDisplayOptions_PopupClose
                mCommentContextMenu.SubItems.Add(SubItem1)
                CreateDisplayOptionsPanel(SubItem1)

                mDotNetBarManager.RegisterPopup(mCommentContextMenu)
            End If

            Dim pt As Point = System.Windows.Forms.Cursor.Position
            ' Tag must be set before PopupMenu, because PopupShowing reads it while the menu
            ' opens.
            mCommentContextMenu.Tag = ThisListItem
            mCommentContextMenu.PopupMenu(pt)
        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.ShowCommentContextMenu")
        End Try
    End Sub 'ShowCommentContextMenu

    ''' <summary>
    ''' None can't be zoomed to, renamed, edited or deleted from this menu; zoom also needs the
    ''' group to have entities, and every single-group action needs exactly one selected row.
    ''' </summary>
    Private Sub mCommentContextMenu_PopupShowing(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim Y As ListTreeItem
            Y = CType(mCommentContextMenu.Tag, ListTreeItem)

            mCommentContextMenu.SubItems("cmCurrentComment").Enabled = True
            If lstEntities.SelectedItems.Count <> 1 Then mCommentContextMenu.SubItems("cmCurrentComment").Enabled = False

            mCommentContextMenu.SubItems("cmZoomToComment").Enabled = False
            If Y.CommentName <> "None" AndAlso lstEntities.SelectedItems.Count = 1 AndAlso Y.HasEntities = True Then mCommentContextMenu.SubItems("cmZoomToComment").Enabled = True

            mCommentContextMenu.SubItems("cmRenameComment").Enabled = False
            If Y.CommentName <> "None" AndAlso lstEntities.SelectedItems.Count = 1 Then mCommentContextMenu.SubItems("cmRenameComment").Enabled = True

            mCommentContextMenu.SubItems("cmCommentProperties").Enabled = False
            If Y.CommentName <> "None" AndAlso lstEntities.SelectedItems.Count = 1 Then mCommentContextMenu.SubItems("cmCommentProperties").Enabled = True

            mCommentContextMenu.SubItems("cmDeleteComment").Enabled = False
            If Y.CommentName <> "None" AndAlso lstEntities.SelectedItems.Count = 1 Then mCommentContextMenu.SubItems("cmDeleteComment").Enabled = True

            mCommentContextMenu.SubItems("cmAddComment").Enabled = True

        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.mCommentContextMenu_PopupShowing")
        End Try
    End Sub ' mCommentContextMenu_PopupShowing

#End Region 'Popup Menus

#Region " Events "

    ''' <summary>
    ''' Keeps the only column at least as wide as the list, widening it to the widest row drawn plus
    ''' 5 px so a horizontal scroll bar can appear: with rows up to 400 px in a 300 px list the
    ''' column becomes 405.
    ''' </summary>
    Private Sub mPanel_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If lstEntities.Columns.Count > 0 Then
                If mMaxItemWidth > lstEntities.Width Then
                    lstEntities.Columns(0).Width = mMaxItemWidth + 5
                Else
                    lstEntities.Columns(0).Width = lstEntities.Width
                End If
            End If
            lstEntities.SmallImageList.ImageSize = New Size(12, 15)
        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.mPanel_Resize")
        End Try
    End Sub ' mPanel_Resize

    ''' <summary>
    ''' Posts a window message to the viewer's drawing window instead of calling a function;
    ''' &amp;H111 is the Windows WM_COMMAND message.
    ''' </summary>
    Private Sub EntityPropertiesMenu_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        'This is how SELVEVOProps is called.
        PostDrawWndCommand(mChannel, &H111, New IntPtr(1403), IntPtr.Zero)
    End Sub ' EntityPropertiesMenu_Clicked

    ''' <summary>
    ''' Uses the first selected row; the menu enables this item only when exactly one row is
    ''' selected.
    ''' </summary>
    Private Sub ZoomToEntityMenu_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Y As ListTreeItem
        Y = CType(lstEntities.SelectedItems(0).Tag, ListTreeItem)
        ZoomToEntity(Y.Handle)
    End Sub ' ZoomToEntityMenu_Clicked

    Private Sub DisplayEntityMenu_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        ShowSelectedEntities()
    End Sub ' DisplayEntityMenu_Clicked

    Private Sub EntityDeleteMenu_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.DeleteSelectedEntities()
    End Sub ' EntityDeleteMenu_Clicked

    Private Sub EntityAddToCommentMenu_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.AddToCommentGroup()
    End Sub ' EntityAddToCommentMenu_Clicked

    Private Sub EntityRemoveFromCommentMenu_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.RemoveFromCommentGroup()
    End Sub ' EntityRemoveFromCommentMenu_Clicked

    ''' <summary>
    ''' None can't be deleted. After the first confirmation, a group with entities asks whether to
    ''' delete them too: Yes passes 1 to DeleteRedlineGroup and No passes 0, as does a group without
    ''' entities. The list reloads after either.
    ''' </summary>
    Private Sub DeleteThisComment(ByVal thisItem As ListTreeItem)
        Try
            If thisItem.CommentName = "None" Then Exit Sub

            If MsgBox("Are you sure you wish to delete this Comment Group?", MsgBoxStyle.Critical Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                If thisItem.HasEntities = True Then
                    If MsgBox("This Comment Group has associated entities.  Do you " & vbNewLine & "wish to delete these entities as well?", MsgBoxStyle.Critical Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        DeleteRedlineGroup(mChannel, thisItem.CommentName, 1, 0)
                    Else
                        DeleteRedlineGroup(mChannel, thisItem.CommentName, 0, 0)
                    End If
                Else
                    DeleteRedlineGroup(mChannel, thisItem.CommentName, 0, 0)
                End If
                Me.RefreshList()
            End If
        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.DeleteThisComment")
        End Try
    End Sub

    ''' <summary>
    ''' Searches for bound extents and will zoom to selected comment.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ZoomToCommentMenu_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Zooms only if the header had entities when the rows were last built.
        Dim Y As ListTreeItem
        Y = CType(lstEntities.SelectedItems(0).Tag, ListTreeItem)
        If Y.HasEntities = True Then
            ZoomToComment(Y.CommentName)
        End If
    End Sub ' ZoomToCommentMenu_Clicked

    'This event used to clear out the highlight wait tracker.
    Private Sub mFlashTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Disabling first makes the timer fire once per enable, so each flash started in MouseUp
        ' is stopped once.
        mFlashTimer.Enabled = False
        KillRedlineFlash(mChannel)
    End Sub

    ''' <summary>
    ''' Shows a move only over a layer or group header, and only for drags carrying the SourceName
    ''' marker set by this list's MouseMove; over entity rows or empty space no drop is shown, and
    ''' data without the marker leaves Effect untouched.
    ''' </summary>
    Private Sub ListBox_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        Try
            If e.Data.GetDataPresent("SourceName") AndAlso CStr(e.Data.GetData("SourceName")) = "lstEntities" Then
                Dim Pt As Point
                ' Drag coordinates arrive in screen space and must be converted before hit-testing
                ' rows.
                Pt = lstEntities.PointToClient(New Point(e.X, e.Y))
                Dim TargetItem As ListViewItem
                TargetItem = lstEntities.GetItemAt(Pt.X, Pt.Y)
                If TargetItem Is Nothing Then
                    e.Effect = DragDropEffects.None
                Else
                    Select Case CType(TargetItem.Tag, ListTreeItem).ItemType
                        Case ListTreeItem.Item_Type.Layer
                            e.Effect = DragDropEffects.Move
                        Case ListTreeItem.Item_Type.Comment
                            e.Effect = DragDropEffects.Move
                        Case ListTreeItem.Item_Type.Entity
                            e.Effect = DragDropEffects.None
                    End Select
                End If
            End If

        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.ListBox_DragOver")
        End Try
    End Sub

    ''' <summary>
    ''' The header under the drop decides the move: a layer header moves the selected entities to
    ''' that layer, a group header into that group, and each path reloads the list afterwards. Drops
    ''' on entity rows or empty space do nothing.
    ''' </summary>
    Private Sub ListBox_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        Dim Newlayer As String
        Dim NewCommentName As String

        Try

            If e.Data.GetDataPresent("SourceName") AndAlso CStr(e.Data.GetData("SourceName")) = "lstEntities" Then
                Dim Pt As Point
                Pt = lstEntities.PointToClient(New Point(e.X, e.Y))
                Dim TargetItem As ListViewItem
                TargetItem = lstEntities.GetItemAt(Pt.X, Pt.Y)
                If TargetItem Is Nothing Then Exit Sub

                Dim SelectIt As ListTreeItem
                SelectIt = CType(TargetItem.Tag, ListTreeItem)
                Select Case SelectIt.ItemType
                    Case ListTreeItem.Item_Type.Layer
                        Newlayer = SelectIt.Layer
                        If lstEntities.SelectedItems.Count > 0 Then Me.MoveEntitiesToNewLayer(Newlayer)
                    Case ListTreeItem.Item_Type.Comment
                        NewCommentName = SelectIt.CommentName
                        If lstEntities.SelectedItems.Count > 0 Then Me.MoveEntitiesToNewCommentGroup(NewCommentName)
                End Select
            End If

        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.ListBox_DragDrop")
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the ListView selection into the items' Selected flags, which DrawItem uses for the
    ''' highlight: the previous items are cleared, the current ones set and remembered for next
    ''' time. The guard flag blocks RefreshEntitySelection until the Finally clears it.
    ''' </summary>
    Private Sub ListBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim iLoop As Integer
        Dim L As System.Windows.Forms.ListView
        mInListSelectionChanged = True
        L = CType(sender, System.Windows.Forms.ListView)
        Try
            '
            ' Unselect the last selected items.
            '
            If PrevSelectedItems.Length > 0 Then
                For Each TItem As ListTreeItem In PrevSelectedItems
                    TItem.Selected = False
                Next
            End If

            '
            ' Reset the previously selected items array.
            '
            ReDim PrevSelectedItems(L.SelectedItems.Count - 1)
            ' With no selection the ReDim above leaves an empty array, ready for the next change.
            If L.SelectedItems.Count > 0 Then
                For iLoop = 0 To L.SelectedItems.Count - 1
                    PrevSelectedItems(iLoop) = CType(L.SelectedItems(iLoop).Tag, ListTreeItem)
                    PrevSelectedItems(iLoop).Selected = True
                Next
            End If
            ' Exit Sub inside the Try still runs the Finally, so the guard flag is cleared on this
            ' path too.
            Exit Sub

        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.ListBox_SelectedIndexChanged")
        Finally
            mInListSelectionChanged = False
        End Try
    End Sub

    ''' <summary>
    ''' Paints each row from its ListTreeItem: headers get a plus/minus box, a bulb and, for layers,
    ''' a color swatch; entities get a color square or cross and text built from the display flags.
    ''' It also records where header text starts for the rename box and widens the column when a row
    ''' is wider than any seen.
    ''' </summary>
    Private Sub ListBox_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewItemEventArgs)
        Dim L As System.Windows.Forms.ListView
        Dim iXPosition As Integer
        Dim iYPosition As Integer
        Dim ItemWidth As Integer
        Dim Node As ListTreeItem
        Dim NewColor As Color
        Dim NewFont As Font
        Dim TextColor As Color
        Dim DrawString As String
        L = CType(sender, System.Windows.Forms.ListView)

        If e.Item Is Nothing = False Then
            Try
                TextColor = L.ForeColor
                NewFont = L.Font
                Node = CType(e.Item.Tag, ListTreeItem)
                ' The default background is drawn first, then a SteelBlue fill when the item's own
                ' Selected flag is set; the highlight follows that flag, not the ListView's
                ' selection state.
                e.DrawBackground()

                If Node.Selected = True Then
                    e.Graphics.FillRectangle(New SolidBrush(Color.SteelBlue), e.Item.GetBounds(ItemBoundsPortion.Entire))
                End If

                Select Case Node.ItemType

                    Case ListTreeItem.Item_Type.Comment
                        iXPosition = e.Bounds.X
                        ' The box is 9 px square at x + 2 and holds a minus sign, with the
                        ' vertical line that turns it into a plus added when collapsed. MouseUp's
                        ' zone x > 2 and x < 10 covers this box.
                        If Node.HasEntities = True And Node.Enabled = True Then
                            e.Graphics.DrawLine(New Pen(Color.Black, 1), iXPosition + 4, e.Bounds.Y + 8, iXPosition + 8, e.Bounds.Y + 8)
                            If Node.Expanded = False Then
                                e.Graphics.DrawLine(New Pen(Color.Black, 1), iXPosition + 6, e.Bounds.Y + 6, iXPosition + 6, e.Bounds.Y + 10)
                            End If
                            e.Graphics.DrawRectangle(New Pen(Color.Black, 1), iXPosition + 2, e.Bounds.Y + 3, 9, 9)
                        End If
                        ' Header layout from the row's left edge: 12 px for the box, 16 px for the
                        ' bulb, then the text; MouseUp's bulb zone from 11 to 29 covers x + 12 to
                        ' x + 28.
                        iXPosition = iXPosition + 12

                        ' The 16 px bulb is centered vertically: in a 20 px row it is drawn 2 px
                        ' down.
                        iYPosition = CInt((e.Bounds.Height - 16) / 2)
                        If Node.GroupIsVisible = True Then
                            e.Graphics.DrawImage(bmLayerOn, New Point(iXPosition, e.Bounds.Y + iYPosition))
                        Else
                            e.Graphics.DrawImage(bmLayerOff, New Point(iXPosition, e.Bounds.Y + iYPosition))
                        End If
                        iXPosition = iXPosition + 16
                        ' Recorded on every paint, so RenameLayerOrComment uses the offset of the
                        ' last group header drawn, which is 28 for a row starting at 0.
                        mCommentTextX = iXPosition

                        'Look for username and date.
                        If Node.UserName <> "" Then
                            DrawString = Node.CommentName & " (" & Node.UserName & ")"
                        Else
                            DrawString = Node.CommentName
                        End If
                        ' Dates not later than 1/1/2000 are treated as unset and
                        ' are not shown. This covers the default Date of the None group.
                        If Node.DateCreated > #1/1/2000# Then
                            DrawString = DrawString & " " & Node.DateCreated.ToShortDateString
                        End If

                        ' The current group is drawn bold and blue; a disabled header is light
                        ' gray.
                        If Node.CommentName = mCurrentCommentName Then
                            NewColor = Color.Blue
                            NewFont = New Font(NewFont, FontStyle.Bold)
                        ElseIf Node.Enabled = False Then
                            NewColor = Color.LightGray
                        Else
                            NewColor = TextColor
                        End If
                        e.Graphics.DrawString(DrawString, NewFont, New SolidBrush(NewColor), iXPosition, e.Bounds.Y + 2)

                        ' ItemWidth is the text width plus the text offset plus 5 px, so a 120 px
                        ' name at offset 28 gives 153.
                        ItemWidth = MeasureLengthOfString(DrawString, e.Graphics, NewFont) + iXPosition + 5

                    Case ListTreeItem.Item_Type.Layer
                        iXPosition = e.Bounds.X
                        If Node.HasEntities = True And Node.Enabled = True Then
                            e.Graphics.DrawLine(New Pen(Color.Black, 1), iXPosition + 4, e.Bounds.Y + 8, iXPosition + 8, e.Bounds.Y + 8)
                            If Node.Expanded = False Then
                                e.Graphics.DrawLine(New Pen(Color.Black, 1), iXPosition + 6, e.Bounds.Y + 6, iXPosition + 6, e.Bounds.Y + 10)
                            End If
                            e.Graphics.DrawRectangle(New Pen(Color.Black, 1), iXPosition + 2, e.Bounds.Y + 3, 9, 9)
                        End If
                        iXPosition = iXPosition + 12

                        iYPosition = CInt((e.Bounds.Height - 16) / 2)
                        If Node.LayerIsVisible = True Then
                            e.Graphics.DrawImage(bmLayerOn, New Point(iXPosition, e.Bounds.Y + iYPosition))
                        Else
                            e.Graphics.DrawImage(bmLayerOff, New Point(iXPosition, e.Bounds.Y + iYPosition))
                        End If
                        iXPosition = iXPosition + 16

                        ' The 12 px swatch in the layer's color is centered the same way at x + 28
                        ' to x + 40; MouseUp opens the color picker for clicks between 29 and 43.
                        iYPosition = CInt((e.Bounds.Height - 12) / 2)
                        e.Graphics.FillRectangle(New SolidBrush(Node.Color), iXPosition, e.Bounds.Y + iYPosition, 12, 12)
                        e.Graphics.DrawRectangle(New Pen(Color.Black), iXPosition, e.Bounds.Y + iYPosition, 12, 12)
                        iXPosition = iXPosition + 16
                        ' Layer text starts 12 + 16 + 16 = 44 px from the row's left edge.
                        mLayerTextX = iXPosition

                        ' The current layer is drawn bold and red.
                        If Node.Layer = mCurrentLayerName Then
                            NewColor = Color.Red
                            NewFont = New Font(NewFont, FontStyle.Bold)
                        Else
                            NewColor = TextColor
                        End If

                        DrawString = Node.Layer
                        e.Graphics.DrawString(DrawString, NewFont, New SolidBrush(NewColor), iXPosition, e.Bounds.Y + 2)
                        ItemWidth = MeasureLengthOfString(DrawString, e.Graphics, NewFont) + iXPosition + 5

                    Case ListTreeItem.Item_Type.Entity

                        ' Entity rows are indented 40 px in layer view and 30 px in group view.
                        Select Case mSortType
                            Case Sort_Type.ByLayer
                                iXPosition = 40
                            Case Sort_Type.ByCommentGroup
                                iXPosition = 30
                        End Select
                        iYPosition = CInt((e.Bounds.Height - 8) / 2)
                        ' After the item's own text come, in this order and each only when its
                        ' flag is on, the quoted symbol name, the handle in brackets, the user (or
                        ' User N/A), the date (or Date N/A) and the time.
                        DrawString = Node.ToString
                        If mDisplaySymbolName And Node.SymbolName <> "" Then
                            DrawString = DrawString & ": """ & Node.SymbolName & """"
                        End If
                        If mDisplayID Then DrawString = DrawString & " [" & Node.Handle & "]"
                        If mDisplayUser Then
                            If Node.UserName <> "" Then
                                DrawString = DrawString & ", " & Node.UserName
                            Else
                                DrawString = DrawString & ", User N/A"
                            End If
                        End If
                        If mDisplayDate Then
                            ' Without a usable date the row shows Date N/A and no time at all,
                            ' since the time is appended only with a valid date.
                            If Node.DateCreated > #1/1/2000# Then
                                DrawString = DrawString & ", " & Node.DateCreated.ToShortDateString
                            Else
                                DrawString = DrawString & ", Date N/A"
                            End If
                        End If
                        If mDisplayTime And Node.DateCreated > #1/1/2000# Then
                            DrawString = DrawString & ", " & Node.DateCreated.ToShortTimeString
                        End If

                        'Color string display and color assignment.
                        If Node.LayerIsVisible = True And Node.GroupIsVisible = True Then
                            If Node.Selected = True Then
                                NewColor = Color.White
                            Else
                                NewColor = TextColor
                            End If
                            e.Graphics.FillRectangle(New SolidBrush(Node.Color), e.Bounds.X + iXPosition, e.Bounds.Y + iYPosition, 8, 8)
                            e.Graphics.DrawRectangle(New Pen(Color.Black), e.Bounds.X + iXPosition, e.Bounds.Y + iYPosition, 8, 8)
                        Else
                            NewColor = Color.Gray
                            Dim cpen As Pen
                            cpen = New Pen(Node.Color)
                            cpen.Width = 2
                            e.Graphics.DrawLine(cpen, e.Bounds.X + iXPosition, e.Bounds.Y + iYPosition, e.Bounds.X + iXPosition + 8, e.Bounds.Y + iYPosition + 8)
                            e.Graphics.DrawLine(cpen, e.Bounds.X + iXPosition, e.Bounds.Y + iYPosition + 8, e.Bounds.X + iXPosition + 8, e.Bounds.Y + iYPosition)
                        End If
                        ' The text starts 13 px after the indent: 53 in layer view and 43 in group
                        ' view.
                        iXPosition = iXPosition + 13
                        e.Graphics.DrawString(DrawString, NewFont, New SolidBrush(NewColor), e.Bounds.X + iXPosition, e.Bounds.Y + 2)
                        ItemWidth = MeasureLengthOfString(DrawString, e.Graphics, NewFont) + iXPosition + 5

                End Select

                'Determine if the scrollbar needs to be added and offset the control width.
                If mMaxItemWidth < ItemWidth Then
                    ' The column is widened during painting, so the first paint of a wide row
                    ' changes the column width for all rows.
                    mMaxItemWidth = ItemWidth
                    If mMaxItemWidth > lstEntities.Width Then
                        lstEntities.Columns(0).Width = mMaxItemWidth + 5
                    Else
                        lstEntities.Columns(0).Width = lstEntities.Width
                    End If

                End If

            Catch ex As System.Exception
                HandleError(True, ex, "", "RedlineEntityControl.ListBox_DrawItem")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Measures the width of a given string with a given Graphics object, using the given Font.
    ''' </summary>
    ''' <param name="text"></param>
    ''' <param name="g"></param>
    ''' <param name="f"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function MeasureLengthOfString(ByVal text As String, ByVal g As Graphics, ByVal f As Font) As Integer
        ' An empty string measures 0 without calling MeasureString; otherwise the text is measured
        ' as laid out in a 500 px wide area.
        If text = "" Then
            Return 0
        End If
        Return CInt(g.MeasureString(text, f, 500).Width)
    End Function

    ''' <summary>
    ''' A double-click on a single group header makes it current and zooms to it when it has
    ''' entities; on a single layer header it makes the layer current. Entity rows and multiple
    ''' selections do nothing.
    ''' </summary>
    Private Sub ListBox_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim L As System.Windows.Forms.ListView
            L = CType(sender, System.Windows.Forms.ListView)

            If L.SelectedItems.Count = 1 Then
                Dim Node As ListTreeItem
                Node = CType(L.SelectedItems(0).Tag, ListTreeItem)
                If Node.ItemType = ListTreeItem.Item_Type.Comment Then
                    SetCurrentComment()
                    If Node.HasEntities = True Then ZoomToComment(Node.CommentName)
                ElseIf Node.ItemType = ListTreeItem.Item_Type.Layer Then
                    SetCurrentLayer()
                End If
            End If

        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.ListBox_DoubleClick")
        End Try
    End Sub

    ''' <summary>
    ''' Tracks the mouse when clicked.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ListBox_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Central click handler. A left click with one row selected acts on the row under the
        ' pointer by x: 2 to 10 toggles expansion in place, 11 to 29 toggles visibility, 29 to 43
        ' on a layer opens the color picker in edit mode, and an entity is selected in the viewer
        ' or flashed. Several selected rows are reduced to entities and sent as one |-joined
        ' handle list. A right click picks a context menu by row type and sort type.
        Dim ColorIndex, jLoop As Integer
        Dim L As System.Windows.Forms.ListView
        L = CType(sender, System.Windows.Forms.ListView)
        Dim HandleList As String = ""
        Try
            Dim Node As ListTreeItem
            Dim ListItem As System.Windows.Forms.ListViewItem

            If e.Button = Windows.Forms.MouseButtons.Left Then
                If lstEntities.SelectedItems.Count = 1 Then
                    ListItem = L.GetItemAt(e.X, e.Y)
                    If ListItem Is Nothing Then Exit Sub

                    Node = CType(ListItem.Tag, ListTreeItem)

                    Select Case Node.ItemType
                        Case ListTreeItem.Item_Type.Layer
                            ' Any click on a layer header first clears the viewer's selection.
                            SelectRedlineEntitiesByTag(mChannel, "", 0)

                            'Check if click is on "+" only.
                            If e.X > 2 And e.X < 10 Then
                                ' The row is deselected so that a click on the box leaves no
                                ' header selected for Delete or Zoom.
                                ListItem.Selected = False
                                If Node.Expanded = True Then
                                    Node.Expanded = False
                                    RemoveNodesForThisLayer(Node.Layer, L)
                                Else
                                    Node.Expanded = True
                                    InsertNodesForThisLayer(Node.Layer, L)
                                End If
                                '
                                ' Check if on image.
                                '
                            ElseIf e.X > 11 And e.X < 29 Then
                                ListItem.Selected = False
                                ' TurnLayerOnOff reloads the whole list, which also rebuilds this
                                ' row.
                                TurnLayerOnOff(Node.Layer)

                            ElseIf e.X > 29 And e.X < 43 AndAlso mInEditMode Then
                                Dim LayerColorIndex As Integer = Node.LayerColorIndex
                                Dim RGBStr As New StringBuilder(100)
                                Dim ColorNameStr As New StringBuilder(100)
                                Dim p As New Point(29, e.Y)
                                p = lstEntities.PointToScreen(p)
                                ' The picker gets the screen point at x = 29 on the clicked row;
                                ' on a return of 1, LayerColorIndex holds the chosen index, which
                                ' is written as the layer's color before the reload.
                                Dim retVal As Integer = GetPaletteIndex2(lstEntities.Handle, p.X, p.Y, LayerColorIndex, RGBStr, ColorNameStr)
                                If retVal = 1 Then
                                    SetRedLayerSettings(mChannel, Node.Layer, 2, LayerColorIndex.ToString)
                                    Me.RefreshList()
                                    SendFLCommand(mChannel, 103, 0)
                                End If
                            End If
                            ' After any layer header click no entity is selected, so Delete and
                            ' Zoom are disabled.
                            btnDelete.Enabled = False
                            btnZoomTo.Enabled = False

                        Case ListTreeItem.Item_Type.Comment
                            SelectRedlineEntitiesByTag(mChannel, "", 0)
                            ' For a disabled group header only the buttons are updated; glyph
                            ' clicks are ignored.
                            If Node.Enabled = True Then
                                If e.X > 2 And e.X < 10 Then
                                    ListItem.Selected = False
                                    If Node.Expanded = True Then
                                        Node.Expanded = False
                                        RemoveNodesForThisComment(Node.CommentName, L)
                                    Else
                                        Node.Expanded = True
                                        InsertNodesForThisComment(Node.CommentName, L)
                                    End If
                                ElseIf e.X > 11 And e.X < 29 Then
                                    ListItem.Selected = False
                                    TurnCommentOnOff(Node.CommentName)
                                End If
                                ' None can't be deleted, so Delete stays off for it; Zoom follows
                                ' whether the group has entities.
                                If Node.CommentName = "None" Then
                                    btnDelete.Enabled = False
                                Else
                                    btnDelete.Enabled = True
                                End If
                                btnZoomTo.Enabled = Node.HasEntities
                            Else
                                btnDelete.Enabled = False
                                btnZoomTo.Enabled = False
                            End If
                            SelectRedlineEntitiesByTag(mChannel, "", 0)

                        Case ListTreeItem.Item_Type.Entity
                            ' The pointer is over an entity while the single selected row is a
                            ' header, so nothing more is done.
                            If CType(lstEntities.SelectedItems(0).Tag, ListTreeItem).ItemType <> ListTreeItem.Item_Type.Entity Then Exit Sub
                            If mInEditMode Then btnDelete.Enabled = True
                            btnZoomTo.Enabled = True
                            ' An entity drawn in its layer's color is flashed with the layer's
                            ' color index.
                            If Node.ColorIndex = -1 Then
                                ColorIndex = Node.LayerColorIndex
                            Else
                                ColorIndex = Node.ColorIndex
                            End If
                            SelectRedlineEntitiesByTag(mChannel, "", 0)
                            ' In edit mode command 215 is sent, the entity is selected in the
                            ' viewer by handle and FL_SelectionModeChanged reports True; otherwise
                            ' it is only flashed for one timer interval.
                            If mInEditMode Then
                                SendFLCommand(mChannel, 215, 0)
                                SelectRedlineEntitiesByTag(mChannel, Node.Handle, 1)
                                RaiseEvent FL_SelectionModeChanged(Me, True)
                            Else
                                FlashRedEntByTag(mChannel, Node.Handle, ColorIndex, 0, 40)
                                mFlashTimer.Enabled = True
                            End If
                            Node.Selected = True
                    End Select

                    '
                    ' Are there multiple selected items?
                    '
                ElseIf lstEntities.SelectedItems.Count = 0 Then
                    ' Clicking empty space clears both buttons and the viewer's selection.
                    btnDelete.Enabled = False
                    btnZoomTo.Enabled = False
                    SelectRedlineEntitiesByTag(mChannel, "", 0)

                Else
                    '
                    ' Only process entities if we have more than one selected.
                    '
                    btnZoomTo.Enabled = False
                    If mInEditMode Then
                        btnDelete.Enabled = True
                    End If
                    ' Header rows are deselected here, which raises SelectedIndexChanged and
                    ' updates the Selected flags, so only entity rows are acted on below.
                    For Each ListItem In L.SelectedItems
                        Node = CType(ListItem.Tag, ListTreeItem)
                        If Node.ItemType <> ListTreeItem.Item_Type.Entity Then
                            ListItem.Selected = False
                        End If
                    Next
                    SelectRedlineEntitiesByTag(mChannel, "", 0)
                    If L.SelectedItems.Count > 0 Then
                        If mInEditMode Then
                            SendFLCommand(mChannel, 215, 0)
                            RaiseEvent FL_SelectionModeChanged(Me, True)
                        End If

                        ' Handles are joined with | in selection order: handles 2A, 2B and 3C
                        ' become 2A|2B|3C.
                        For jLoop = 0 To L.SelectedItems.Count - 1
                            Node = CType(L.SelectedItems(jLoop).Tag, ListTreeItem)
                            If HandleList = "" Then
                                HandleList = Node.Handle
                            Else
                                HandleList = HandleList & "|" & Node.Handle
                            End If
                            Node.Selected = True
                        Next jLoop
                        If HandleList <> "" Then
                            If mInEditMode Then
                                SelectRedlineEntitiesByTag(mChannel, HandleList, 1)
                            Else
                                FlashRedEntByTag(mChannel, HandleList, ColorIndex, 0, 40)
                                mFlashTimer.Enabled = True
                            End If
                        End If
                    Else
                        SelectRedlineEntitiesByTag(mChannel, "", 0)
                    End If
                End If

            ElseIf e.Button = Windows.Forms.MouseButtons.Right Then

                ' The row under the pointer, or Nothing over empty space, decides which menu
                ' opens.
                ListItem = L.GetItemAt(e.X, e.Y)

                '
                ' Is this the base context menu?
                '
                If ListItem Is Nothing Then
                    If mSortType = Sort_Type.ByCommentGroup Then
                        ShowBaseCommentContextMenu()
                    Else
                        ShowBaseLayerContextMenu()
                    End If
                    Exit Sub
                ElseIf lstEntities.SelectedItems.Contains(ListItem) = False Then
                    ' Right-clicking outside the current selection replaces it with the clicked
                    ' row; right-clicking inside it keeps the multi-selection for the entity menu.
                    lstEntities.SelectedIndices.Clear()
                    ListItem.Selected = True
                    SelectRedlineEntitiesByTag(mChannel, "", 0)
                End If

                Node = CType(ListItem.Tag, ListTreeItem)

                ' One selected row picks the menu by its type; several selected rows open the
                ' entity menu even when some of them are headers.
                If lstEntities.SelectedItems.Count = 1 Then
                    Select Case Node.ItemType
                        Case ListTreeItem.Item_Type.Entity
                            ShowEntityContextMenu()
                        Case ListTreeItem.Item_Type.Comment
                            ShowCommentContextMenu(Node)
                        Case ListTreeItem.Item_Type.Layer
                            ShowLayerContextMenu()
                    End Select

                ElseIf lstEntities.SelectedItems.Count > 0 Then
                    ShowEntityContextMenu()
                End If
            End If

        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.ListBox_MouseUp")
        End Try
    End Sub

    ''' <summary>
    ''' Reads the group's visibility from the viewer rather than from the row, resolves Toggle to
    ''' the opposite state, returns early when an explicit state is already in effect, and in edit
    ''' mode asks before hiding the current group. Each change sends command 103 and reloads.
    ''' </summary>
    Private Sub TurnCommentOnOff(ByVal CommentName As String, Optional ByVal State As On_Off_State = On_Off_State.Toggle)

        Dim y As StringBuilder = New StringBuilder(100)
        Dim lRet As Integer
        Dim GroupName As String
        Dim VisibleFlag As Integer

        Try
            '
            ' Perform action.
            '
            GroupName = CommentName
            lRet = GetRedlineGroupProperties(mChannel, GroupName, 6, y)
            ' The visibility text must be numeric; 1 is on, and any other number is treated as off
            ' when toggling.
            VisibleFlag = CInt(y.ToString)

            ' Asking for the state already in effect returns without a write or a reload.
            If State = On_Off_State.TurnOn And VisibleFlag = 1 Then Exit Sub
            If State = On_Off_State.TurnOff And VisibleFlag = 0 Then Exit Sub

            If State = On_Off_State.Toggle Then
                If VisibleFlag = 1 Then
                    State = On_Off_State.TurnOff
                Else
                    State = On_Off_State.TurnOn
                End If
            End If

            Select Case State
                Case On_Off_State.TurnOn
                    lRet = SetRedlineGroupProperties(mChannel, GroupName, 6, "1", 0)
                Case On_Off_State.TurnOff
                    ' Answering No to the prompt returns before any change, without a reload.
                    If mCurrentCommentName = CommentName And mInEditMode Then
                        If MsgBox("Turning off the current Comment Group will prevent the drawing of entities!" _
                                  & vbNewLine _
                                  & vbNewLine _
                                  & "Are you sure you wish to turn this Group off?", _
                                  MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation Or MsgBoxStyle.Critical, _
                                  "Comment Group Visibility") = MsgBoxResult.No Then Exit Sub
                    End If
                    lRet = SetRedlineGroupProperties(mChannel, GroupName, 6, "0", 0)
            End Select

            SendFLCommand(mChannel, 103, 0)
            Me.RefreshList()
        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.TurnCommentOnOff")
        End Try
    End Sub

    ''' <summary>
    ''' Same logic as TurnCommentOnOff for a layer: reads visibility from the viewer, resolves
    ''' Toggle, warns before hiding the current layer in edit mode, then sends command 103 and
    ''' reloads.
    ''' </summary>
    Private Sub TurnLayerOnOff(ByVal LayerName As String, Optional ByVal State As On_Off_State = On_Off_State.Toggle)
        Dim lRet As Integer
        Dim VisibleFlag As Integer
        Dim x As StringBuilder = New StringBuilder(100)

        Try
            '
            ' Perform action.
            '
            lRet = GetRedLayerSettings(mChannel, LayerName, 1, x)
            ' The visibility setting must be numeric; 1 is on, and any other value counts as off
            ' when toggling.
            VisibleFlag = CInt(x.ToString)

            If State = On_Off_State.TurnOn And VisibleFlag = 1 Then Exit Sub
            If State = On_Off_State.TurnOff And VisibleFlag = 0 Then Exit Sub

            If State = On_Off_State.Toggle Then
                If VisibleFlag = 1 Then
                    State = On_Off_State.TurnOff
                Else
                    State = On_Off_State.TurnOn
                End If
            End If

            Select Case State
                Case On_Off_State.TurnOn
                    lRet = SetRedLayerSettings(mChannel, LayerName, 1, "1")
                Case On_Off_State.TurnOff
                    ' Declining the warning returns before anything is written or reloaded.
                    If mCurrentLayerName = LayerName And mInEditMode Then
                        If MsgBox("Turning off the current layer will prevent the drawing of entities!" _
                                  & vbNewLine _
                                  & vbNewLine _
                                  & "Are you sure you wish to turn this layer off?", _
                                  MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation Or MsgBoxStyle.Critical, _
                                  "Layer Visibility") = MsgBoxResult.No Then Exit Sub
                    End If
                    lRet = SetRedLayerSettings(mChannel, LayerName, 1, "0")
            End Select
            SendFLCommand(mChannel, 103, 0)
            Me.RefreshList()
        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.TurnCommentOnOff")
        End Try
    End Sub ' TurnLayerOnOff

    ''' <summary>
    ''' Sets a hand cursor over the clickable header zones, the bulb from 11 to 29 and, for layers
    ''' in edit mode, the swatch from 29 to 43, and starts drags of selected entities.
    ''' </summary>
    Private Sub ListBox_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim ListItem As ListViewItem

        Try
            ListItem = lstEntities.GetItemAt(e.X, e.Y)
            If ListItem Is Nothing Then
                lstEntities.Cursor = Cursors.Default
                ' Over empty space the cursor returns to default and item tooltips are off.
                lstEntities.ShowItemToolTips = False
                Exit Sub
            Else
                ' A drag starts only when the first selected row is an entity and the mouse
                ' has moved, with the left button still down, more than 3 px from where it went down.
                If LeftMouseDown.MouseIsDown AndAlso e.Button = MouseButtons.Left AndAlso lstEntities.SelectedItems.Count > 0 Then
                    Dim Node As ListTreeItem
                    Node = CType(lstEntities.SelectedItems(0).Tag, ListTreeItem)
                    If Node.ItemType = ListTreeItem.Item_Type.Entity Then
                        If Math.Abs(LeftMouseDown.X - e.X) > 3 Or Math.Abs(LeftMouseDown.Y - e.Y) > 3 Then
                            ' Clearing MouseIsDown before DoDragDrop allows one drag per press;
                            ' DoDragDrop does not return until the drag ends.
                            LeftMouseDown.MouseIsDown = False
                            If lstEntities.SelectedItems.Count > 0 Then
                                Dim DI As New DataObject

                                ' The SourceName marker is what DragOver and DragDrop check; the
                                ' data carries no entities, and the drop acts on the list's
                                ' current selection.
                                DI.SetData("SourceName", "lstEntities")
                                lstEntities.DoDragDrop(DI, DragDropEffects.Move)
                            End If
                        End If
                        ' While a press over an entity selection is held, cursor updates are
                        ' skipped.
                        Exit Sub
                    End If
                End If
                Dim Z As ListTreeItem
                Z = CType(ListItem.Tag, ListTreeItem)
                If Z.ItemType = ListTreeItem.Item_Type.Layer Then
                    If e.X > 11 And e.X < 29 Then
                        lstEntities.Cursor = Cursors.Hand
                    ElseIf e.X > 29 And e.X < 43 Then
                        If mInEditMode Then
                            lstEntities.Cursor = Cursors.Hand
                        Else
                            lstEntities.Cursor = Cursors.Default
                        End If
                    Else
                        lstEntities.Cursor = Cursors.Default
                    End If
                ElseIf Z.ItemType = ListTreeItem.Item_Type.Comment Then
                    If e.X > 11 And e.X < 29 Then
                        lstEntities.Cursor = Cursors.Hand
                    Else
                        lstEntities.Cursor = Cursors.Default
                    End If
                Else
                    lstEntities.Cursor = Cursors.Default
                End If
            End If

        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.ListBox_MouseMove")
        End Try
    End Sub

    ''' <summary>
    ''' Records where the left button went down so MouseMove can apply the 3 px drag threshold;
    ''' MouseIsDown stays True until a drag starts or the next left press replaces the record.
    ''' </summary>
    Private Sub ListBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            LeftMouseDown = New Mouse_Down(True, e.X, e.Y)
        End If
    End Sub

    Private Sub FlashTimer_Tick(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim thisTimer As Timer
            thisTimer = CType(sender, Timer)
            thisTimer.Enabled = False
            KillRedlineFlash(mChannel)
        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.FlashTimer_Tick")
        End Try
    End Sub

    ''' <summary>
    ''' Index 0 selects layer view and any other index group view; when the combo change came from
    ''' the SortType setter, the setter ignores this second call.
    ''' </summary>
    Private Sub cboGroupBy_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim thisCombo As DevComponents.DotNetBar.Controls.ComboBoxEx

        Try
            thisCombo = CType(sender, DevComponents.DotNetBar.Controls.ComboBoxEx)
            If thisCombo.SelectedIndex = 0 Then
                Me.SortType = Sort_Type.ByLayer
            Else
                Me.SortType = Sort_Type.ByCommentGroup
            End If

        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.cboGroupBy_SelectedIndexChanged")
        End Try
    End Sub

    ''' <summary>
    ''' With one row selected, a group header is deleted through DeleteThisComment, an entity
    ''' through DeleteSelectedEntities and a layer header is left alone; with any other count the
    ''' selected rows go to DeleteSelectedEntities. Both buttons are disabled afterwards.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Y As ListTreeItem
        Try
            If Me.lstEntities.SelectedItems.Count = 1 Then
                Y = CType(Me.lstEntities.SelectedItems(0).Tag, ListTreeItem)
                Select Case Y.ItemType
                    Case ListTreeItem.Item_Type.Layer
                    Case ListTreeItem.Item_Type.Comment
                        DeleteThisComment(Y)
                    Case ListTreeItem.Item_Type.Entity
                        DeleteSelectedEntities()
                End Select
            Else
                DeleteSelectedEntities()
            End If

            Me.btnZoomTo.Enabled = False
            Me.btnDelete.Enabled = False

        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.btnDelete_Click")
        End Try
    End Sub

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' A second click while the tip is visible hides it.
            If mSuperTooltip.IsTooltipVisible Then
                mSuperTooltip.HideTooltip()
                Exit Sub
            End If
            Dim mSTSI As DevComponents.DotNetBar.SuperTooltipInfo
            Dim mText As String = "New: Redline Comment Groups - you may now group your redline entities by names that have meaning to your reason for markup.  The bounds of these groups are automatically calculated based on the entities contained in them.  This allows you to zoom in to the group of entities for easier location." & vbNewLine & vbNewLine
            mText = mText & "Sort entities by Layer or by Comment Group.  Zoom to individual entities, delete entities or drag entities to new layers or groups." & vbNewLine & vbNewLine
            mText = mText & "Right-click in the control and use the Entity Display menu to set the properties you wish to display for each entity." & vbNewLine

            mSTSI = New DevComponents.DotNetBar.SuperTooltipInfo
            mSTSI.HeaderVisible = True
            mSTSI.HeaderText = "Redline Entity Control Help"
            mSTSI.BodyText = mText
            mSTSI.CustomSize = New System.Drawing.Size(250, 225)
            ' The tip is placed under the help button, converted from header panel to screen
            ' coordinates.
            Dim tPt As Point = Me.pnlHeader.PointToScreen(New System.Drawing.Point(btnHelp.Left, btnHelp.Bottom))
            mSuperTooltip.SetSuperTooltip(Me, mSTSI)
            mSuperTooltip.ShowTooltip(Me, tPt)
        Catch ex As System.Exception
            HandleError(True, ex, "", "FLSymbolControl.btnHelp_Click")
        End Try
    End Sub

    ''' <summary>
    ''' Reads the first selected row, so a selection is required; MouseUp enables this button only
    ''' for one entity or one group header with entities.
    ''' </summary>
    Private Sub btnZoomTo_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Y As ListTreeItem
        Try
            Y = CType(Me.lstEntities.SelectedItems(0).Tag, ListTreeItem)
            If Y IsNot Nothing Then
                Select Case Y.ItemType
                    Case ListTreeItem.Item_Type.Layer
                    Case ListTreeItem.Item_Type.Comment
                        If Y.HasEntities = True Then
                            ZoomToComment(Y.CommentName)
                        End If
                    Case ListTreeItem.Item_Type.Entity
                        ZoomToEntity(Y.Handle)
                End Select
            End If
        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.btnZoomTo_Click")
        End Try
    End Sub

    Private Sub SetCommentCurrentMenu_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        SetCurrentComment()
    End Sub

    ''' <summary>
    ''' Makes the single selected group header the viewer's current group. On success it records the
    ''' name, turns a hidden group back on and reloads, or else only repaints, then raises
    ''' FL_CurrentGroupChanged.
    ''' </summary>
    Private Sub SetCurrentComment()
        Dim Y As ListTreeItem
        Dim lRet As Integer
        Try
            If lstEntities.SelectedItems.Count = 1 Then
                Y = CType(lstEntities.SelectedItems(0).Tag, ListTreeItem)
                If Y.ItemType = ListTreeItem.Item_Type.Comment Then
                    lRet = SetRedlineGroupProperties(mChannel, Y.CommentName, 0, Y.CommentName, 0)
                    If lRet = 1 Then
                        mCurrentCommentName = Y.CommentName
                        If Y.GroupIsVisible = False Then
                            ' A hidden current group is turned back on, since TurnCommentOnOff
                            ' warns that hiding the current group prevents drawing entities.
                            SetRedlineGroupProperties(mChannel, Y.CommentName, 6, "1", 1)
                            Me.RefreshList()
                        Else
                            Me.lstEntities.Invalidate()
                        End If
                        RaiseEvent FL_CurrentGroupChanged(Me, mCurrentCommentName)
                    End If
                End If
            End If
        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.SetCurrentLayer")
        End Try
    End Sub

    Private Sub SetLayerCurrentMenu_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        SetCurrentLayer()
    End Sub

    ''' <summary>
    ''' Makes the single selected layer header the viewer's current layer. On success it records the
    ''' name, turns a hidden layer back on and reloads, or else only repaints, then raises
    ''' FL_CurrentLayerChanged.
    ''' </summary>
    Private Sub SetCurrentLayer()
        Dim Y As ListTreeItem
        Dim lRet As Integer
        Try
            If lstEntities.SelectedItems.Count = 1 Then
                Y = CType(lstEntities.SelectedItems(0).Tag, ListTreeItem)
                If Y.ItemType = ListTreeItem.Item_Type.Layer Then
                    lRet = SetRedLayerSettings(mChannel, Y.Layer, 0, Y.Layer)
                    If lRet = 1 Then
                        mCurrentLayerName = Y.Layer
                        If Y.LayerIsVisible = False Then
                            SetRedLayerSettings(mChannel, Y.Layer, 1, "1")
                            Me.RefreshList()
                        Else
                            Me.lstEntities.Invalidate()
                        End If
                        RaiseEvent FL_CurrentLayerChanged(Me, mCurrentLayerName)
                    End If
                End If
            End If
        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.SetCurrentLayer")
        End Try
    End Sub

    Private Sub PreferencesMenu_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            SendFLCommand(mChannel, 102, 0)

        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.PreferencesMenu_Clicked")
        End Try
    End Sub

    Private Sub CommentPropertiesMenu_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim CItem As ListTreeItem
        Try
            CItem = CType(lstEntities.SelectedItems(0).Tag, ListTreeItem)
            If CItem.ItemType = ListTreeItem.Item_Type.Comment Then
                EditCommentProperties(CItem)
            End If

        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.CommentPropertiesMenu_Clicked")
        End Try
    End Sub

    Private Sub CommentDeleteMenu_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim CItem As ListTreeItem
        Try
            CItem = CType(lstEntities.SelectedItems(0).Tag, ListTreeItem)
            DeleteThisComment(CItem)

        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.CommentDeleteMenu_Clicked")
        End Try
    End Sub

    Private Sub LayerPropertiesMenu_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim CItem As ListTreeItem
            CItem = CType(lstEntities.SelectedItems(0).Tag, ListTreeItem)
            ' Opens the viewer's layer settings only when the selected row is a layer header.
            If CItem.ItemType = ListTreeItem.Item_Type.Layer Then SendFLCommand(mChannel, 102, 0)

        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.LayerPropertiesMenu_Clicked")
        End Try
    End Sub

    Private Sub CommentRenameMenu_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        RenameLayerOrComment()
    End Sub

    Private Sub LayerRenameMenu_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        RenameLayerOrComment()
    End Sub

    ''' <summary>
    ''' Enter commits the rename. Hiding the box during the commit moves focus away, and the
    ''' LostFocus commit that can follow finds the name already changed after a successful rename
    ''' and does nothing.
    ''' </summary>
    Private Sub mtxtEdit_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            If e.KeyCode = Keys.Enter Then
                e.Handled = True
                Select Case CType(mtxtEdit.Tag, ListTreeItem).ItemType
                    Case ListTreeItem.Item_Type.Layer
                        mtxtEditChangeLayerName()
                    Case ListTreeItem.Item_Type.Comment
                        mtxtEditChangeCommentName()
                End Select
            End If
        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.mtxtEdit_KeyUp")
        End Try
    End Sub

    ''' <summary>
    ''' Leaving the box commits too, so clicking elsewhere keeps the typed name.
    ''' </summary>
    Private Sub mtxtEdit_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Select Case CType(mtxtEdit.Tag, ListTreeItem).ItemType
                Case ListTreeItem.Item_Type.Layer
                    mtxtEditChangeLayerName()
                Case ListTreeItem.Item_Type.Comment
                    mtxtEditChangeCommentName()
            End Select
        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.mtxtEdit_LostFocus")
        End Try
    End Sub

    ''' <summary>
    ''' Renames a group when the text is not empty and differs from the current name, refusing names
    ''' that already exist in any casing. Changing only the case therefore counts as a conflict:
    ''' renaming Notes to NOTES is refused.
    ''' </summary>
    Private Sub mtxtEditChangeCommentName()
        Try
            Dim CurrentItem As ListTreeItem
            CurrentItem = CType(mtxtEdit.Tag, ListTreeItem)

            ' Hidden first, so the box disappears even when nothing is renamed.
            mtxtEdit.Visible = False

            If CurrentItem Is Nothing Then Exit Sub
            If CurrentItem.ItemType <> ListTreeItem.Item_Type.Comment Then Exit Sub
            '
            ' If text has changed, rename the Comment Group.
            '
            If mtxtEdit.Text <> "" And mtxtEdit.Text <> CurrentItem.CommentName Then
                '
                ' Check for a conflict.
                '
                If CommentGroupExists(mtxtEdit.Text) Then
                    MsgboxA("This Comment Group already exists!", Nothing, MessageBoxButtons.OK, MessageBoxIcon.None)
                Else
                    Dim lRet As Integer
                    lRet = SetRedlineGroupProperties(mChannel, CurrentItem.CommentName, 1, mtxtEdit.Text, 0)

                    ' The list reloads on success and on failure, so the row shows whatever name
                    ' the viewer now holds.
                    If lRet = 1 Then
                        CurrentItem.CommentName = mtxtEdit.Text
                        Me.RefreshList()
                    Else
                        HandleError(True, Nothing, "SetRedLayerSettings failed: " & lRet.ToString, "RedlineEntityControl.mtxtEditChangeCommentName")
                        Me.RefreshList()
                    End If
                End If
            End If

        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.mtxtEditChangeCommentName")
        End Try
    End Sub

    ''' <summary>
    ''' Renames a layer when the text is not empty and differs from the current name; the viewer's
    ''' return alone decides success, a value other than 1 is shown in a message box, and the list
    ''' reloads in both cases.
    ''' </summary>
    Private Sub mtxtEditChangeLayerName()
        Try
            Dim CurrentItem As ListTreeItem
            CurrentItem = CType(mtxtEdit.Tag, ListTreeItem)
            mtxtEdit.Visible = False
            If CurrentItem Is Nothing Then Exit Sub
            If CurrentItem.ItemType <> ListTreeItem.Item_Type.Layer Then Exit Sub

            '
            ' If text has changed, rename the layer.
            '
            If mtxtEdit.Text <> "" And mtxtEdit.Text <> CurrentItem.Layer Then
                Dim lRet As Integer
                lRet = SetRedLayerSettings(mChannel, CurrentItem.Layer, 9, mtxtEdit.Text)
                If lRet = 1 Then
                    CurrentItem.Layer = mtxtEdit.Text
                    Me.RefreshList()
                Else
                    MsgBox("SetRedLayerSettings retVal = " & CStr(lRet))
                    Me.RefreshList()
                End If
            End If

        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.mtxtEditChangeLayerName")
        End Try
    End Sub

    'Add a new comment group.
    Private Sub CommentAddMenu_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        CreateACommentGroup(True)
    End Sub

    ''' <summary>
    ''' Sets the flag matching the box's Name without repainting; mpnlDisplayOptions_PopupClose
    ''' repaints when the submenu closes.
    ''' </summary>
    Private Sub EntityDisplayCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim thisCheckBox As CheckBoxX
            thisCheckBox = CType(sender, CheckBoxX)
            Select Case thisCheckBox.Name
                Case "chkDisplaySymbolName"
                    mDisplaySymbolName = thisCheckBox.Checked
                Case "chkDisplayID"
                    mDisplayID = thisCheckBox.Checked
                Case "chkDisplayUser"
                    mDisplayUser = thisCheckBox.Checked
                Case "chkDisplayDate"
                    mDisplayDate = thisCheckBox.Checked
                Case "chkDisplayTime"
                    mDisplayTime = thisCheckBox.Checked
            End Select
        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.EntityDisplayCheckBox_CheckedChanged")
        End Try
    End Sub

    ''' <summary>
    ''' Creates a layer named New Layer, reloads, then finds the first row whose text is New Layer,
    ''' selects it and opens the rename box on it, so the user can name the layer at once.
    ''' </summary>
    Private Sub LayerAddMenu_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

            '
            ' Laying tag as red by color 1, on by default.
            '
            CreateRedLayer(mChannel, "New Layer", 1, 1)
            Me.RefreshList()

            Dim ThisLayer As System.Windows.Forms.ListViewItem
            ThisLayer = lstEntities.FindItemWithText("New Layer", True, 0, False)

            If ThisLayer Is Nothing = False Then
                ThisLayer.Selected = True
                Me.RenameLayerOrComment()
            End If

        Catch ex As System.Exception
            HandleError(True, ex, "", "RedlineEntityControl.LayerAddMenu_Clicked")
        End Try
    End Sub

#End Region 'Events

    ''' <summary>
    ''' TurnOff and TurnOn equal the 0 and 1 visibility values read from the viewer; Toggle is -1
    ''' and is resolved to one of them before anything is written.
    ''' </summary>
    Private Enum On_Off_State As Integer
        Toggle = -1
        TurnOff = 0
        TurnOn = 1
    End Enum

    ''' <summary>
    ''' Holds the last left press for MouseMove's drag check; MouseDown creates a new instance on
    ''' each press instead of updating this one. X and Y are Single but receive the Integer pixel
    ''' coordinates of the mouse event.
    ''' </summary>
    Private Class Mouse_Down
        Private mMouseIsDown As Boolean = False
        Private m_X As Single = 0.0
        Private m_Y As Single = 0.0

        Public Property MouseIsDown() As Boolean
            Get
                Return mMouseIsDown
            End Get
            Set(ByVal value As Boolean)
                mMouseIsDown = value
            End Set
        End Property
        Public Property X() As Single
            Get
                Return m_X
            End Get
            Set(ByVal value As Single)
                m_X = value
            End Set
        End Property
        Public Property Y() As Single
            Get
                Return m_Y
            End Get
            Set(ByVal value As Single)
                m_Y = value
            End Set
        End Property
        Public Sub New(ByVal MouseIsDown As Boolean, Optional ByVal X As Single = 0.0, Optional ByVal Y As Single = 0.0)
            mMouseIsDown = MouseIsDown
            m_X = X
            m_Y = Y
        End Sub
    End Class 'Mouse_Down

End Class ' public class RedlineEntityControl
