''' <summary>
''' The Last Viewed tab: the files viewed most recently, newest first, each listed once. The list
''' is kept in the user settings (key LastViewedFiles, the paths joined with "|", which no path
''' holds) and read back when the tab is made. Double-click or Enter views the selection.
''' </summary>
Public Class LastViewedClass

    Private Const MAX_FILES As Integer = 25

    Private mParent As DevComponents.DotNetBar.PanelDockContainer
    Private WithEvents mFileList As ListBox
    Private mFileCopyIsAllowed As Boolean
    Private mMouseDownPoint As Point
    Private mMouseIsDown As Boolean

    Event GotFocus()

    Public Sub New(ByVal Parent As DevComponents.DotNetBar.PanelDockContainer)
        Try
            If Parent Is Nothing Then
                MsgboxA("Invalid parent for last viewed panel!", Nothing, MsgBoxStyle.OkOnly)
                Exit Sub
            End If
            mParent = Parent
            mFileList = New ListBox()
            With mFileList
                .Dock = DockStyle.Fill
                .Font = New Font("Arial", 10, FontStyle.Regular)
                .SelectionMode = SelectionMode.MultiExtended
                .IntegralHeight = False
            End With
            mParent.Controls.Add(mFileList)

            Dim Saved As String = FLUser.ReadString("LastViewedFiles", "")
            For Each FileName As String In Saved.Split("|"c)
                If FileName <> "" And mFileList.Items.Count < MAX_FILES Then mFileList.Items.Add(New List_Item(FileName))
            Next
        Catch ex As Exception
            HandleError(True, ex, "", "LastViewedClass.New")
        End Try
    End Sub

    Public Property FileCopyIsAllowed() As Boolean
        Get
            Return mFileCopyIsAllowed
        End Get
        Set(ByVal Value As Boolean)
            mFileCopyIsAllowed = Value
        End Set
    End Property

    Public ReadOnly Property Items() As ListBox.ObjectCollection
        Get
            Return mFileList.Items
        End Get
    End Property

    Public ReadOnly Property SelectedItems() As ListBox.SelectedObjectCollection
        Get
            Return mFileList.SelectedItems
        End Get
    End Property

    ''' <summary>Setting it selects that entry alone; an index out of range is ignored.</summary>
    Public Property SelectedIndex() As Integer
        Get
            Return mFileList.SelectedIndex
        End Get
        Set(ByVal Value As Integer)
            If Value > -1 And Value <= mFileList.Items.Count - 1 Then
                mFileList.SelectedIndices.Clear()
                mFileList.SelectedIndex = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Puts the file at the top. An entry already listed (names compared without case) moves up
    ''' instead of standing twice; past MAX_FILES the oldest drops off. The list is saved at once.
    ''' </summary>
    Public Sub AddFile(ByVal FileName As String)
        Try
            If FileName = "" Then Exit Sub
            For i As Integer = mFileList.Items.Count - 1 To 0 Step -1
                If LCase(CType(mFileList.Items(i), List_Item).FullPath) = LCase(FileName) Then mFileList.Items.RemoveAt(i)
            Next
            mFileList.Items.Insert(0, New List_Item(FileName))
            Do While mFileList.Items.Count > MAX_FILES
                mFileList.Items.RemoveAt(mFileList.Items.Count - 1)
            Loop

            Dim Paths(mFileList.Items.Count - 1) As String
            For i As Integer = 0 To mFileList.Items.Count - 1
                Paths(i) = CType(mFileList.Items(i), List_Item).FullPath
            Next
            FLUser.WriteString("LastViewedFiles", Join(Paths, "|"))
        Catch ex As Exception
            HandleError(True, ex, "", "LastViewedClass.AddFile")
        End Try
    End Sub

    ''' <summary>One file selected is viewed alone; several go to ViewFile as a list from index 1.</summary>
    Private Sub ViewSelectedFiles()
        If mFileList.SelectedItems.Count = 1 Then
            ViewFile(CType(mFileList.SelectedItems(0), List_Item).FullPath, VT.VT_LastViewed, NEW_WINDOW.NW_Decide, "")
        ElseIf mFileList.SelectedItems.Count > 1 Then
            Dim FileList(mFileList.SelectedItems.Count) As String
            For i As Integer = 0 To mFileList.SelectedItems.Count - 1
                FileList(i + 1) = CType(mFileList.SelectedItems(i), List_Item).FullPath
            Next
            ViewFile(FileList, VT.VT_LastViewed)
        End If
    End Sub

    Private Sub mFileList_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles mFileList.DoubleClick
        Try
            ViewSelectedFiles()
        Catch ex As Exception
            HandleError(True, ex, "", "LastViewedClass.mFileList_DoubleClick")
        End Try
    End Sub

    Private Sub mFileList_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles mFileList.KeyUp
        If e.KeyCode = Keys.Enter Then ViewSelectedFiles()
    End Sub

    Private Sub mFileList_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles mFileList.GotFocus
        RaiseEvent GotFocus()
    End Sub

    Private Sub mFileList_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles mFileList.MouseDown
        If e.Button = MouseButtons.Left Then
            mMouseIsDown = True
            mMouseDownPoint = e.Location
        End If
    End Sub

    Private Sub mFileList_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles mFileList.MouseUp
        mMouseIsDown = False
    End Sub

    ''' <summary>
    ''' Dragging the selection out carries the files themselves where copying files is allowed,
    ''' else the text "FLFILES=" and the paths joined with "|", as the Groups tab does.
    ''' </summary>
    Private Sub mFileList_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles mFileList.MouseMove
        Try
            If Not mMouseIsDown Then Exit Sub
            If Math.Abs(mMouseDownPoint.X - e.X) <= 3 And Math.Abs(mMouseDownPoint.Y - e.Y) <= 3 Then Exit Sub
            mMouseIsDown = False
            If mFileList.SelectedItems.Count = 0 Then Exit Sub

            Dim SelFiles(mFileList.SelectedItems.Count - 1) As String
            For i As Integer = 0 To mFileList.SelectedItems.Count - 1
                SelFiles(i) = CType(mFileList.SelectedItems(i), List_Item).FullPath
            Next
            Dim oData As New DataObject()
            If mFileCopyIsAllowed Then
                oData.SetData(DataFormats.FileDrop, SelFiles)
            Else
                oData.SetData(DataFormats.Text, "FLFILES=" & Join(SelFiles, "|"))
            End If
            mFileList.DoDragDrop(oData, DragDropEffects.Copy)
        Catch ex As Exception
            HandleError(True, ex, "", "LastViewedClass.mFileList_MouseMove")
        End Try
    End Sub

End Class
