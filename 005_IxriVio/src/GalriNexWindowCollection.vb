Imports DevComponents.DotNetBar

''' <summary>
''' The drawing windows: one GalriNexWindow per viewer channel, each shown in a ChildForm (an MDI
''' window of the connected form) or, with UseMDITabs, in a tab of the document bar in the dock
''' site given to ConnectToForm. The print channel is kept apart, in a hidden form, and is never
''' counted as a window.
''' </summary>
Public Class GalriNexWindowCollection
    Implements IDisposable

    Public Event LastWindowClosed()
    Public Event SwitchedToTabs()

    Private mWindows As New SortedList(Of Integer, GalriNexWindow)
    Private mToolTips As New Dictionary(Of Integer, String)
    Private mForm As Form
    Private mManager As DotNetBarManager
    Private mDockSite As DockSite
    Private mDocBar As Bar
    Private mUseMDITabs As Boolean
    Private mOpenWindowWhenLastWindowIsClosed As Boolean = True
    Private mWindowOpenError As Integer
    Private mPrintWindow As GalriNexWindow
    Private mPrintForm As Form
    Private mNextIndex As Integer
    Private mTabSeq As Integer
    Private mTabEventsRegistered As Boolean

    ''' <summary>
    ''' Windows open in the given form: its MDI area, or the document bar in DockSite when tabs are
    ''' used. Manager and DockSite may be Nothing where only the print channel is wanted.
    ''' </summary>
    Public Function ConnectToForm(ByVal ThisForm As Form, ByVal Manager As DotNetBarManager, ByVal Site As DockSite) As Boolean
        Try
            If ThisForm Is Nothing Then Return False
            mForm = ThisForm
            mManager = Manager
            mDockSite = Site
            If mManager IsNot Nothing Then RegisterDocTabstripEvents()
            Return True
        Catch ex As Exception
            Module1.HandleError(True, ex, "", "GalriNexWindowCollection.ConnectToForm")
            Return False
        End Try
    End Function

    Public Property OpenWindowWhenLastWindowIsClosed() As Boolean
        Get
            Return mOpenWindowWhenLastWindowIsClosed
        End Get
        Set(ByVal value As Boolean)
            mOpenWindowWhenLastWindowIsClosed = value
        End Set
    End Property

    ''' <summary>The error code of the last window that could not be opened.</summary>
    Public ReadOnly Property WindowOpenError() As Integer
        Get
            Return mWindowOpenError
        End Get
    End Property

    Public ReadOnly Property NumWindows() As Integer
        Get
            Return mWindows.Count
        End Get
    End Property

    ''' <summary>
    ''' Opens a window on the next free channel and shows it. Returns the channel, or what
    ''' GalriNexWindow returned (0, -10) when the viewer refused; the reason is in WindowOpenError.
    ''' </summary>
    Public Function OpenWindow(Optional ByVal IsCompare As Boolean = False) As Integer
        Dim Wind As New GalriNexWindow
        Dim Result As Integer
        Try
            If mUseMDITabs And mDockSite IsNot Nothing Then
                Dim Panel As New PanelDockContainer
                mTabSeq += 1
                Dim Tab As New DockContainerItem("FLWindow" & mTabSeq.ToString, "")
                Tab.CanClose = eDockContainerClose.Yes
                Tab.Control = Panel
                DocumentBar.Items.Add(Tab)
                RestoreTabs()
                DocumentBar.SelectedDockContainerItem = Tab
                Wind.ParentTab = Tab
                Result = Wind.OpenGalriNexWindow(Panel, 0, 0, Panel.ClientSize.Width, Panel.ClientSize.Height)
                If Result < 1 Then
                    DocumentBar.Items.Remove(Tab)
                    Panel.Dispose()
                End If
            Else
                Dim Child As New ChildForm
                Dim Panel As New Panel
                Panel.Dock = DockStyle.Fill
                Child.Controls.Add(Panel)
                If mForm IsNot Nothing AndAlso mForm.IsMdiContainer Then Child.MdiParent = mForm
                ' The viewer's window lies in a panel filling the form, made before the form shows,
                ' so the form's first Resize and Activated already find their channel.
                Result = Wind.OpenGalriNexWindow(Panel, 0, 0, Child.ClientSize.Width, Child.ClientSize.Height)
                Wind.ParentForm = Child
                If Result < 1 Then
                    Child.Tag = "ForcedClose"
                    Child.Dispose()
                End If
            End If

            If Result < 1 Then
                mWindowOpenError = Wind.WindowOpenError
                Return Result
            End If

            Wind.IsCompare = IsCompare
            mWindows(Result) = Wind
            Item(Result) = "Window " & Result.ToString
            If Wind.ParentForm IsNot Nothing Then Wind.ParentForm.Show()
            Return Result
        Catch ex As Exception
            Module1.HandleError(True, ex, "", "GalriNexWindowCollection.OpenWindow")
            mWindowOpenError = 99
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' The bar of document tabs, made in the dock site on first use. It is not one of the manager's
    ''' own bars, so the layout the manager saves never holds the drawing windows.
    ''' </summary>
    Private ReadOnly Property DocumentBar() As Bar
        Get
            If mDocBar Is Nothing Then
                mDocBar = New Bar
                mDocBar.Name = "barDocuments"
                mDocBar.LayoutType = eLayoutType.DockContainer
                mDocBar.DockTabAlignment = eTabStripAlignment.Top
                mDocBar.CanHide = False
                If mDockSite IsNot Nothing Then mDockSite.Controls.Add(mDocBar)
            End If
            Return mDocBar
        End Get
    End Property

    ''' <summary>Shows the document tabs again (after the dock site was hidden or the windows reopened).</summary>
    Public Sub RestoreTabs()
        Try
            If mDockSite Is Nothing Then Exit Sub
            DocumentBar.Visible = True
            mDockSite.Visible = True
            mDocBar.RecalcLayout()
        Catch ex As Exception
            Module1.HandleError(True, ex, "", "GalriNexWindowCollection.RestoreTabs")
        End Try
    End Sub

    ''' <summary>
    ''' A tab closed by the user closes its channel; a tab selected makes its channel the current
    ''' one, as activating a ChildForm does.
    ''' </summary>
    Public Sub RegisterDocTabstripEvents()
        If mManager Is Nothing Or mTabEventsRegistered Then Exit Sub
        AddHandler mManager.DockTabClosed, AddressOf Manager_DockTabClosed
        AddHandler mManager.DockTabChange, AddressOf Manager_DockTabChange
        mTabEventsRegistered = True
    End Sub

    Private Function ChannelForThisTab(ByVal Tab As DockContainerItem) As Integer
        For Each Wind As GalriNexWindow In mWindows.Values
            If Wind.ParentTab Is Tab Then Return Wind.Channel
        Next
        Return 0
    End Function

    Private Sub Manager_DockTabClosed(ByVal sender As Object, ByVal e As DockTabClosingEventArgs)
        Dim Channel As Integer = ChannelForThisTab(e.DockContainerItem)
        If Channel > 0 Then CloseWindow(Channel, True)
    End Sub

    Private Sub Manager_DockTabChange(ByVal sender As Object, ByVal e As DockTabChangeEventArgs)
        Dim Channel As Integer = ChannelForThisTab(e.NewTab)
        If Channel > 0 And Channel <> gChannel Then
            gChannel = Channel
            If MsgWindow IsNot Nothing Then PostMessage(MsgWindow.Handle, MessageWindowClass.MSG_TYPE.FL_ChangeChannel, New IntPtr(Channel), IntPtr.Zero)
        End If
    End Sub

    ''' <summary>
    ''' Closes the channel. CloseForm also closes the ChildForm or tab showing it; the ChildForm's
    ''' own Closed handler passes False. Closing the last window raises LastWindowClosed while
    ''' OpenWindowWhenLastWindowIsClosed is set.
    ''' </summary>
    Public Sub CloseWindow(ByVal Channel As Integer, ByVal CloseForm As Boolean)
        Try
            If Not mWindows.ContainsKey(Channel) Then Exit Sub
            Dim Wind As GalriNexWindow = mWindows(Channel)
            Wind.IsClosing = True
            mWindows.Remove(Channel)
            mToolTips.Remove(Channel)
            CloseDwgWindow(Channel)

            If CloseForm Then
                If Wind.ParentTab IsNot Nothing Then
                    If mDocBar IsNot Nothing Then mDocBar.Items.Remove(Wind.ParentTab)
                    If Wind.ParentPanel IsNot Nothing Then Wind.ParentPanel.Dispose()
                    If mDocBar IsNot Nothing Then mDocBar.RecalcLayout()
                ElseIf Wind.ParentForm IsNot Nothing Then
                    Wind.ParentForm.Close()
                End If
            End If

            If gChannel = Channel Then
                gChannel = GetFirstWindowChannel()
                If gChannel > 0 Then ActiveChannel = gChannel
            End If

            If mWindows.Count = 0 And mOpenWindowWhenLastWindowIsClosed Then RaiseEvent LastWindowClosed()
        Catch ex As Exception
            Module1.HandleError(True, ex, "", "GalriNexWindowCollection.CloseWindow")
        End Try
    End Sub

    Public Sub CloseAllWindows()
        For Each Channel As Integer In New List(Of Integer)(mWindows.Keys)
            CloseWindow(Channel, True)
        Next
    End Sub

    ''' <summary>The caption of the window showing the channel.</summary>
    Default Public Property Item(ByVal Channel As Integer) As String
        Get
            If Not mWindows.ContainsKey(Channel) Then Return ""
            Dim Wind As GalriNexWindow = mWindows(Channel)
            If Wind.ParentTab IsNot Nothing Then Return Wind.ParentTab.Text
            If Wind.ParentForm IsNot Nothing Then Return Wind.ParentForm.Text
            Return ""
        End Get
        Set(ByVal value As String)
            If Not mWindows.ContainsKey(Channel) Then Exit Property
            Dim Wind As GalriNexWindow = mWindows(Channel)
            If Wind.ParentTab IsNot Nothing Then
                Wind.ParentTab.Text = value
                If mDocBar IsNot Nothing Then mDocBar.RecalcLayout()
            ElseIf Wind.ParentForm IsNot Nothing Then
                Wind.ParentForm.Text = value
            End If
        End Set
    End Property

    ''' <summary>The full path shown as the tab's tooltip.</summary>
    Public Property ToolTipForThisChannel(ByVal Channel As Integer) As String
        Get
            If mToolTips.ContainsKey(Channel) Then Return mToolTips(Channel)
            Return ""
        End Get
        Set(ByVal value As String)
            If Not mWindows.ContainsKey(Channel) Then Exit Property
            mToolTips(Channel) = value
            If mWindows(Channel).ParentTab IsNot Nothing Then mWindows(Channel).ParentTab.Tooltip = value
        End Set
    End Property

    Public Property WindowIsUsed(ByVal Channel As Integer) As Boolean
        Get
            If Not mWindows.ContainsKey(Channel) Then Return False
            Return mWindows(Channel).IsUsed
        End Get
        Set(ByVal value As Boolean)
            If mWindows.ContainsKey(Channel) Then mWindows(Channel).IsUsed = value
        End Set
    End Property

    Public Property WindowIsCompare(ByVal Channel As Integer) As Boolean
        Get
            If Not mWindows.ContainsKey(Channel) Then Return False
            Return mWindows(Channel).IsCompare
        End Get
        Set(ByVal value As Boolean)
            If mWindows.ContainsKey(Channel) Then mWindows(Channel).IsCompare = value
        End Set
    End Property

    ''' <summary>The first window showing no file yet, or 0.</summary>
    Public Function GetFreeWindow() As Integer
        For Each Wind As GalriNexWindow In mWindows.Values
            If Not Wind.IsUsed Then Return Wind.Channel
        Next
        Return 0
    End Function

    ''' <summary>The windows showing no file yet, from index 1 (slot 0 unused).</summary>
    Public Function GetFreeWindowList() As Integer()
        Dim List(0) As Integer
        For Each Wind As GalriNexWindow In mWindows.Values
            If Not Wind.IsUsed Then
                ReDim Preserve List(UBound(List) + 1)
                List(UBound(List)) = Wind.Channel
            End If
        Next
        Return List
    End Function

    ''' <summary>The first open window's channel, or 0; GetNextWindowChannel walks on from it.</summary>
    Public Function GetFirstWindowChannel() As Integer
        mNextIndex = 0
        Return GetNextWindowChannel()
    End Function

    Public Function GetNextWindowChannel() As Integer
        If mNextIndex >= mWindows.Count Then Return 0
        mNextIndex += 1
        Return mWindows.Keys(mNextIndex - 1)
    End Function

    ''' <summary>The channel of the window shown in front; setting it brings that window forward.</summary>
    Public Property ActiveChannel() As Integer
        Get
            If mUseMDITabs And mDocBar IsNot Nothing Then Return ChannelForThisTab(mDocBar.SelectedDockContainerItem)
            If mForm IsNot Nothing AndAlso mForm.ActiveMdiChild IsNot Nothing Then Return ChannelForThisForm(mForm.ActiveMdiChild)
            Return gChannel
        End Get
        Set(ByVal value As Integer)
            If Not mWindows.ContainsKey(value) Then Exit Property
            Dim Wind As GalriNexWindow = mWindows(value)
            If Wind.ParentTab IsNot Nothing And mDocBar IsNot Nothing Then
                mDocBar.SelectedDockContainerItem = Wind.ParentTab
            ElseIf Wind.ParentForm IsNot Nothing Then
                Wind.ParentForm.Activate()
            End If
        End Set
    End Property

    Public Function ChannelForThisForm(ByVal ThisForm As Form) As Integer
        For Each Wind As GalriNexWindow In mWindows.Values
            If Wind.ParentForm Is ThisForm Then Return Wind.Channel
        Next
        Return 0
    End Function

    ''' <summary>The viewer's own window inside the ChildForm or panel whose handle is given.</summary>
    Public Function HandleForThisWindow(ByVal ParentHandle As IntPtr) As IntPtr
        For Each Wind As GalriNexWindow In mWindows.Values
            If Wind.ParentHandle = ParentHandle OrElse (Wind.ParentForm IsNot Nothing AndAlso Wind.ParentForm.Handle = ParentHandle) Then Return Wind.FLWindowHandle
        Next
        Return IntPtr.Zero
    End Function

    Public Function GetParentPanelForThisWindow(ByVal Channel As Integer) As Panel
        If Not mWindows.ContainsKey(Channel) Then Return Nothing
        Return mWindows(Channel).ParentPanel
    End Function

    Public Sub UpdateExtents(ByVal Channel As Integer)
        If mWindows.ContainsKey(Channel) Then mWindows(Channel).UpdateExtents()
    End Sub

    Public Function FLRectToPixelRect(ByVal Channel As Integer, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double) As Rectangle
        If Not mWindows.ContainsKey(Channel) Then Return New Rectangle(0, 0, 0, 0)
        Return mWindows(Channel).FLRectToPixelRect(X1, Y1, X2, Y2)
    End Function

    ''' <summary>The width in pixels of the area the channel draws in.</summary>
    Public Function WindowWidth(ByVal Channel As Integer) As Integer
        If Not mWindows.ContainsKey(Channel) Then Return 0
        Dim Wind As GalriNexWindow = mWindows(Channel)
        If Wind.ParentPanel IsNot Nothing Then Return Wind.ParentPanel.ClientSize.Width
        If Wind.ParentForm IsNot Nothing Then Return Wind.ParentForm.ClientSize.Width
        Return 0
    End Function

    ''' <summary>
    ''' Windows in MDI forms or in document tabs. Changing it with windows open moves each one:
    ''' its file is drawn again in a window of the other kind, opened as the program opens any.
    ''' </summary>
    Public Property UseMDITabs() As Boolean
        Get
            Return mUseMDITabs
        End Get
        Set(ByVal value As Boolean)
            If value = mUseMDITabs Then Exit Property
            mUseMDITabs = value
            If mDockSite IsNot Nothing Then mDockSite.Visible = value
            If mWindows.Count = 0 Then Exit Property

            Dim KeepOpening As Boolean = mOpenWindowWhenLastWindowIsClosed
            gVars.SwitchingToTabs = True
            Try
                mOpenWindowWhenLastWindowIsClosed = False
                For Each Channel As Integer In New List(Of Integer)(mWindows.Keys)
                    Dim FileName As New System.Text.StringBuilder(1024)
                    Dim IsCompare As Boolean = mWindows(Channel).IsCompare
                    GetDwgName(Channel, FileName)
                    CloseWindow(Channel, True)
                    Dim NewChannel As Integer = OpenGalriNexWindow(IsCompare)
                    If NewChannel > 0 And FileName.ToString <> "" Then
                        WindowIsUsed(NewChannel) = True
                        Item(NewChannel) = IO.Path.GetFileName(FileName.ToString)
                        DrawDwgFile(NewChannel, FileName.ToString)
                    End If
                Next
            Catch ex As Exception
                Module1.HandleError(True, ex, "", "GalriNexWindowCollection.UseMDITabs")
            Finally
                mOpenWindowWhenLastWindowIsClosed = KeepOpening
                gVars.SwitchingToTabs = False
            End Try
            If value Then RaiseEvent SwitchedToTabs()
        End Set
    End Property

    ''' <summary>Opens the hidden window the print jobs go through.</summary>
    Public Function OpenPrintWindow() As Boolean
        Try
            If mPrintWindow IsNot Nothing Then Return True
            Dim Wind As New GalriNexWindow
            mPrintForm = New Form
            mPrintForm.ShowInTaskbar = False
            mPrintForm.ClientSize = New Size(400, 300)
            If Wind.OpenGalriNexWindow(mPrintForm, 0, 0, 400, 300) > 0 Then
                mPrintWindow = Wind
                Return True
            End If
            mWindowOpenError = Wind.WindowOpenError
            mPrintForm.Dispose()
            mPrintForm = Nothing
        Catch ex As Exception
            Module1.HandleError(True, ex, "", "GalriNexWindowCollection.OpenPrintWindow")
            mWindowOpenError = 99
        End Try
        Return False
    End Function

    Public ReadOnly Property PrintChannel() As Integer
        Get
            If mPrintWindow Is Nothing Then Return 0
            Return mPrintWindow.Channel
        End Get
    End Property

    Public Sub ClosePrintWindow()
        Try
            If mPrintWindow Is Nothing Then Exit Sub
            CloseDwgWindow(mPrintWindow.Channel)
            mPrintWindow = Nothing
            mPrintForm.Dispose()
            mPrintForm = Nothing
        Catch ex As Exception
            Module1.HandleError(True, ex, "", "GalriNexWindowCollection.ClosePrintWindow")
        End Try
    End Sub

    ''' <summary>
    ''' Hands the right-click settings to the viewer: for the given channel, or for every window
    ''' when Channel is 0.
    ''' </summary>
    Public Sub SetUpRightClickAction(ByVal RightClick As RightClickAction, ByVal Channel As Integer)
        Try
            If RightClick Is Nothing Then Exit Sub
            ' The menu goes to the viewer as its command numbers, in order: "10,12,13".
            Dim Commands As New List(Of String)
            For Each Index As Integer In RightClick.CurrentTools
                If Index > 0 Then Commands.Add(New FLContextMenuItem(Index).Command.ToString)
            Next
            Dim MenuString As String = Join(Commands.ToArray, ",")
            For Each Wind As GalriNexWindow In mWindows.Values
                If Channel = 0 Or Wind.Channel = Channel Then
                    MouseClickAction(Wind.Channel, 2, RightClick.Action, RightClick.SingleCommand, 0, MenuString)
                End If
            Next
        Catch ex As Exception
            Module1.HandleError(True, ex, "", "GalriNexWindowCollection.SetUpRightClickAction")
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mOpenWindowWhenLastWindowIsClosed = False
        CloseAllWindows()
        ClosePrintWindow()
        If mTabEventsRegistered Then
            RemoveHandler mManager.DockTabClosed, AddressOf Manager_DockTabClosed
            RemoveHandler mManager.DockTabChange, AddressOf Manager_DockTabChange
            mTabEventsRegistered = False
        End If
    End Sub

End Class
