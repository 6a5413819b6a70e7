' Fills a docked tree view with the current drawing's layouts as top-level nodes and its named
' views beneath the layout each belongs to, and turns clicks on those nodes into calls that
' activate a layout or show a stored view. Refresh rebuilds the tree only when gVars.CurrentFile
' differs from the drawing it last built for; otherwise it only re-selects the current layout.
' mCurDrawing and mCurLayout cache that drawing and layout so repeated calls skip work. The Tag
' strings "Layout" and "View" set while building are what the click handler switches on.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Public Class LayoutViewsClass

    ''' <summary>
    ''' Host panel for the tree; its SizeChanged event is wired by AddHandler in the constructor.
    ''' </summary>
    Private WithEvents mParent As DevComponents.DotNetBar.PanelDockContainer
    Private mViewsList As System.Windows.Forms.TreeView
    Private mEnabled As Boolean
    ''' <summary>
    ''' Drawing file the tree was last built for, compared with gVars.CurrentFile to decide whether
    ''' Refresh rebuilds.
    ''' </summary>
    Private mCurDrawing As String
    ''' <summary>
    ''' Layout name last selected; cleared on rebuild so that SelectCurrentLayout selects again
    ''' afterwards.
    ''' </summary>
    Private mCurLayout As String

    ''' <summary>
    ''' Creates the tree inside Parent using the caller's ImageList, whose entries are picked by the
    ''' ImageIndex values; errors go to HandleError instead of being thrown.
    ''' </summary>
    Public Sub New(ByVal Parent As DevComponents.DotNetBar.PanelDockContainer, ByVal ImageListToUse As System.Windows.Forms.ImageList)
        Try
            mParent = Parent
            mViewsList = New System.Windows.Forms.TreeView
            With mViewsList
                .Dock = System.Windows.Forms.DockStyle.Fill
                ' Unsorted, so nodes keep the order in which the enumeration calls return names.
                .Sorted = False
                .ItemHeight = 18
                .ForeColor = Color.Black
                .ImageList = ImageListToUse
                Dim NewFont As New Font(.Font.FontFamily, 10)
                .Font = NewFont
                ' Keeps the selected layout highlighted when the tree loses focus.
                .HideSelection = False
                .Scrollable = True
            End With
            mParent.Controls.Add(mViewsList)
            AddHandler mParent.SizeChanged, AddressOf mParent_SizeChanged
            AddHandler mViewsList.NodeMouseClick, AddressOf mViewsList_NodeMouseClick

            Resize()
        Catch ex As Exception
            HandleError(True, ex, "", "LayoutViewsClass.New")
        End Try
    End Sub

    Public Property Enabled() As Boolean
        Get
            Return mEnabled
        End Get
        Set(ByVal value As Boolean)
            ' Passed on when it differs from the field or from the tree control.
            If value <> mEnabled OrElse value <> mViewsList.Enabled Then
                mEnabled = value
                mViewsList.Enabled = mEnabled
            End If
        End Set
    End Property

    Public Sub Refresh()
        Try
            Dim sChildName As String
            Dim lRet As Integer
            Dim PName As String
            ' One buffer receives every name from the enumeration and lookup calls, so each result
            ' is copied to a String before the next call overwrites it.
            Dim s As New System.Text.StringBuilder(256)
            Dim LayCount As Integer
            Dim sParentName As String

            PName = ""

            If mCurDrawing = gVars.CurrentFile Then
                SelectCurrentLayout()
                Exit Sub
            End If

            mCurDrawing = gVars.CurrentFile

            mViewsList.Nodes.Clear()
            mCurLayout = Nothing

            ' The value read with status code 93 serves as the layout count; zero skips the layout
            ' nodes and makes every view a top-level node.
            LayCount = GetFLStatus(gChannel, 93)

            If LayCount > 0 Then
                lRet = GetFirstLayoutName(gChannel, s)

                ' Enumeration runs while the call returns 1 or more; an empty name is skipped by
                ' the jump, but the next name is still fetched.
                Do While lRet >= 1
                    sParentName = s.ToString
                    If sParentName = "" Then GoTo SkipMe
                    Dim LayoutNode As System.Windows.Forms.TreeNode = mViewsList.Nodes.Add(sParentName)
                    LayoutNode.ImageIndex = ImageIndex.Layout
                    LayoutNode.SelectedImageIndex = LayoutNode.ImageIndex
                    LayoutNode.Tag = "Layout"
SkipMe:
                    lRet = GetNextLayoutName(gChannel, s)
                Loop
            End If

            ' Views are listed only when status code 22 reads 1; if it does not and there are no
            ' layouts, the tree is disabled and left empty.
            If GetFLStatus(gChannel, 22) = 1 Then
                lRet = GetFirstViewName(gChannel, s)

                Do While lRet >= 1
                    sChildName = s.ToString
                    If sChildName = "" Then GoTo Skip
                    If LayCount > 0 Then
                        ' Reads the view's "LayoutName" tag into the shared buffer, replacing the
                        ' view name already copied to sChildName.
                        GetNamedViewInfoByTag(gChannel, sChildName, "LayoutName", s)
                        sParentName = s.ToString
                        If sParentName <> "" Then
                            For Each nodNode As System.Windows.Forms.TreeNode In mViewsList.Nodes
                                ' Parent match ignores case; a view whose layout name matches no
                                ' top-level node is not added anywhere.
                                If ((VB.LCase(nodNode.Text)) = VB.LCase(sParentName)) Then
                                    Dim ViewNode As System.Windows.Forms.TreeNode = nodNode.Nodes.Add(sChildName)
                                    ViewNode.ImageIndex = ImageIndex.Model
                                    ViewNode.SelectedImageIndex = ViewNode.ImageIndex
                                    ViewNode.Tag = "View"
                                    Exit For
                                End If
                            Next
                        Else
                            ' A view with no layout name sits at the top level beside the layouts.
                            Dim ViewNode As System.Windows.Forms.TreeNode = mViewsList.Nodes.Add(sChildName)
                            ViewNode.ImageIndex = ImageIndex.Model
                            ViewNode.SelectedImageIndex = ViewNode.ImageIndex
                            ViewNode.Tag = "View"
                        End If
                    Else
                        Dim ViewNode As System.Windows.Forms.TreeNode = mViewsList.Nodes.Add(sChildName)
                        ViewNode.ImageIndex = ImageIndex.Model
                        ViewNode.SelectedImageIndex = ViewNode.ImageIndex
                        ViewNode.Tag = "View"
                    End If
Skip:
                    lRet = GetNextViewName(gChannel, s)
                Loop
            ElseIf LayCount = 0 Then
                Enabled = False
                Exit Sub
            End If

            Enabled = True
            mViewsList.ExpandAll()

            'select the current layout in the treeview
            If LayCount > 0 Then
                SelectCurrentLayout()
            End If

        Catch ex As Exception
            HandleError(True, ex, "", "LayoutViewsClass.Refresh")
        End Try
    End Sub

    ''' <summary>
    ''' Searches only top-level nodes, with a case-sensitive exact match, and returns early when the
    ''' current layout equals mCurLayout, so the selection moves only when the layout changes.
    ''' </summary>
    Private Sub SelectCurrentLayout()
        Try
            If mViewsList.GetNodeCount(False) > 0 Then
                Dim s As New System.Text.StringBuilder(256)
                Dim sLayoutName As String = New String(Chr(0), 256)
                GetCurrentLayoutName(gChannel, s)
                sLayoutName = s.ToString
                If mCurLayout = sLayoutName Then Exit Sub
                mCurLayout = sLayoutName
                For Each nodNode As System.Windows.Forms.TreeNode In mViewsList.Nodes
                    If sLayoutName = nodNode.Text Then
                        mViewsList.SelectedNode = nodNode
                        mViewsList.Refresh()
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "LayoutViewsClass.SelectCurrentLayout")
        End Try
    End Sub

    Public Sub Resize()
    End Sub

    Private Sub mViewsList_NodeMouseClick(ByVal sender As Object, ByVal e As TreeNodeMouseClickEventArgs)
        Try
            If Not e.Node Is Nothing Then
                ' A Nothing tag converts to an empty string and matches neither case, so such
                ' nodes do nothing.
                Select Case CStr(e.Node.Tag)
                    Case "Layout"
                        StatusBar.Status = "Generating Layout..."
                        SetActiveLayout(gChannel, e.Node.Text, 1)
                        Exit Select
                    Case "View"
                        StatusBar.Status = "Generating View..."
                        ' A top-level view has no parent, so mCurLayout stays unchanged; otherwise
                        ' recording the parent stops SelectCurrentLayout from moving the selection
                        ' off the clicked view while that layout is current.
                        Dim p = e.Node.Parent
                        If p IsNot Nothing Then
                            mCurLayout = p.Text
                        End If
                        ViewStoredView(gChannel, e.Node.Text)
                        Exit Select
                End Select
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "LayoutViewsClass.mViewsList_NodeMouseClick")
        End Try
    End Sub

    Private Sub mParent_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Resize()
    End Sub
End Class
