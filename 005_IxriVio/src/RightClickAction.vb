''' <summary>
''' What a right click in a drawing window does: nothing, one viewer command (SingleCommand), or a
''' menu of commands (CurrentTools, the indexes of FLContextMenuItem from slot 1; slot 0 unused).
''' Read from the user settings when made, written back by Save; GalriNexWindowCollection hands
''' it to the viewer.
''' </summary>
Public Class RightClickAction

    Public Enum ACTION_TYPE
        None = 0
        ExecuteCommand = 1
        DisplayMenu = 2
    End Enum

    Private mAction As ACTION_TYPE = ACTION_TYPE.DisplayMenu
    Private mSingleCommand As Integer
    Private mCurrentTools() As Integer

    Public Sub New()
        Try
            mAction = CType(FLUser.ReadInt("RightClickAction", ACTION_TYPE.DisplayMenu), ACTION_TYPE)
            mSingleCommand = FLUser.ReadInt("RightClickCommand", New FLContextMenuItem(1).Command)
            Dim Saved As String = FLUser.ReadString("RightClickMenu", "")
            If Saved = "" Then
                mCurrentTools = DefaultToolsCollection
            Else
                Dim Tools(0) As Integer
                For Each Index As String In Saved.Split(","c)
                    If Val(Index) > 0 Then
                        ReDim Preserve Tools(UBound(Tools) + 1)
                        Tools(UBound(Tools)) = CInt(Val(Index))
                    End If
                Next
                mCurrentTools = Tools
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "RightClickAction.New")
            mCurrentTools = DefaultToolsCollection
        End Try
    End Sub

    Public Property Action() As ACTION_TYPE
        Get
            Return mAction
        End Get
        Set(ByVal value As ACTION_TYPE)
            mAction = value
        End Set
    End Property

    ''' <summary>The viewer command run by a right click when Action is ExecuteCommand.</summary>
    Public Property SingleCommand() As Integer
        Get
            Return mSingleCommand
        End Get
        Set(ByVal value As Integer)
            mSingleCommand = value
        End Set
    End Property

    Public Property CurrentTools() As Integer()
        Get
            Return mCurrentTools
        End Get
        Set(ByVal value As Integer())
            mCurrentTools = value
        End Set
    End Property

    ''' <summary>Every command the menu may hold, from slot 1.</summary>
    Public ReadOnly Property AllToolsCollection() As Integer()
        Get
            Dim Tools(FLContextMenuItem.Count) As Integer
            For i As Integer = 1 To FLContextMenuItem.Count
                Tools(i) = i
            Next
            Return Tools
        End Get
    End Property

    ''' <summary>The menu as shipped: zooms, pan and redraw.</summary>
    Public ReadOnly Property DefaultToolsCollection() As Integer()
        Get
            Return New Integer() {0, 1, 2, 3, 4, 5, 6}
        End Get
    End Property

    Public Sub Save()
        Try
            FLUser.WriteInt("RightClickAction", mAction)
            FLUser.WriteInt("RightClickCommand", mSingleCommand)
            Dim Tools As New List(Of String)
            For Each Index As Integer In mCurrentTools
                If Index > 0 Then Tools.Add(Index.ToString)
            Next
            FLUser.WriteString("RightClickMenu", Join(Tools.ToArray, ","))
        Catch ex As Exception
            HandleError(True, ex, "", "RightClickAction.Save")
        End Try
    End Sub

End Class

''' <summary>
''' One command of the right-click menu, by its index in the table below: the viewer command it
''' sends, its picture in the main form's button images (-1: none) and its text.
''' </summary>
Public Class FLContextMenuItem

    Private Shared ReadOnly Table As Object(,) = {
        {eFL_Cmd.ZOOM_EXTENT, "Zoom Extents"},
        {eFL_Cmd.ZOOM_IN, "Zoom In"},
        {eFL_Cmd.ZOOM_OUT, "Zoom Out"},
        {eFL_Cmd.ZOOM_PREVIOUS, "Zoom Previous"},
        {eFL_Cmd.RUBBER_PAN, "Pan"},
        {eFL_Cmd.VIRTREGEN, "Redraw"},
        {eFL_Cmd.LAYER_SELECT_DISPLAY, "Layers"},
        {eFL_Cmd.CALC_DIST, "Measure Distance"},
        {eFL_Cmd.CALC_AREA, "Measure Area"},
        {eFL_Cmd.CLIP_BITMAP, "Copy as Bitmap"},
        {eFL_Cmd.CLIP_VECTOR, "Copy as Vectors"},
        {eFL_Cmd.ROTATE_CW, "Rotate Clockwise"},
        {eFL_Cmd.ROTATE_CCW, "Rotate Counterclockwise"},
        {eFL_Cmd.LL_PREV_LINK, "Previous Link"},
        {eFL_Cmd.DISPLAY_INFO, "Drawing Information"},
        {eFL_Cmd.DISPLAY_BOOKMARKS, "Bookmarks"}}

    Private mCommandIndex As Integer

    Public Shared ReadOnly Property Count() As Integer
        Get
            Return Table.GetLength(0)
        End Get
    End Property

    ''' <summary>Index 1 is the first command of the table.</summary>
    Public Sub New(ByVal CommandIndex As Integer)
        mCommandIndex = CommandIndex
    End Sub

    Public ReadOnly Property CommandIndex() As Integer
        Get
            Return mCommandIndex
        End Get
    End Property

    Public ReadOnly Property Command() As Integer
        Get
            Return CInt(Table(mCommandIndex - 1, 0))
        End Get
    End Property

    Public ReadOnly Property ImageIndex() As Integer
        Get
            Return -1
        End Get
    End Property

    Public ReadOnly Property DisplayStr() As String
        Get
            Return CStr(Table(mCommandIndex - 1, 1))
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return DisplayStr
    End Function

End Class
