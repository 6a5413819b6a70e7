' Backs the main form's link-history list box, background-colour combo and theme-tint colour
' picker with event handlers, and wraps the toolbar manager so that a tool can be changed by name.
' The list-box handlers share one tooltip and mLastListIndex: hover turns the tooltip on, moving
' retargets it per item, and leaving turns it off. The colour-picker handlers share mCurrentTint
' and mTintSelected: expanding saves the tint, previews change it live, and collapsing without a
' selection restores it. ThisTool hands back a single shared ToolProp whose setters apply to every
' manager item registered under the current name.
Imports IxriVio.CONSTANTS
Imports DevComponents.DotNetBar

Partial Module Tools

    Public Sub LinkHistory_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        Try

            'handles links clicked in control boxes
            Dim lb As ListBox = CType(sender, ListBox)
            ' If nothing is selected, SelectedIndex is -1 and the Items lookup throws, which the
            ' Catch below sends to HandleError.
            Dim item As String = lb.Items.Item(lb.SelectedIndex).ToString

            ' An item whose text is empty sends no command.
            If item <> "" Then
                ' Counts from the bottom of the list: with 5 items, selecting the top row (0)
                ' sends 4 and selecting the bottom row (4) sends 0.
                Dim index As Integer = lb.Items.Count - 1 - lb.SelectedIndex
                SendFLCommand(gChannel, 797, index) 'gives age
            End If
            Return

        Catch ex As Exception
            HandleError(True, ex, "", "LinkHistory_Clicked")
        End Try
    End Sub

    Private Sub LinkHistory_MouseHover(ByVal sender As Object, ByVal e As EventArgs)
        Try
            mToolTip.Active = True
        Catch ex As Exception
            HandleError(True, ex, "", "Tools.LinkHistory_MouseHover")
        End Try
    End Sub

    Private Sub LinkHistory_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            Dim lb As ListBox = CType(sender, ListBox)
            ' MousePosition is in screen coordinates, so it is converted to client coordinates
            ' first; IndexFromPoint returns -1 when the pointer is not over an item.
            Dim index As Integer = lb.IndexFromPoint(lb.PointToClient(System.Windows.Forms.Control.MousePosition))
            If index > -1 Then
                ' The tooltip is set only when the pointer moves onto a different row, so moving
                ' within one row does not reset it on every event.
                If index <> mLastListIndex Then
                    ' Every list entry must be a List_Item; any other type makes the cast throw,
                    ' which is caught below.
                    mToolTip.SetToolTip(lb, CType(lb.Items(index), List_Item).FullPath)
                    mLastListIndex = index
                End If
            Else
                ' Resetting to -1 means that coming back to the row just left sets its tooltip
                ' again.
                mToolTip.SetToolTip(lb, "")
                mLastListIndex = -1
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "Tools.LinkHistory_MouseMove")
        End Try
    End Sub

    Private Sub LinkHistory_MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
        ' Hover turns the tooltip back on; this handler has no Try, unlike its siblings.
        mToolTip.Active = False
    End Sub

#Region "ColorPickers"

    ''' <summary>
    ''' Owner-draws each entry as a 12x12 colour swatch with a black border at the left edge,
    ''' followed by the name starting 20 pixels in. For a 16-pixel row, SwatchTop is (16-12)/2 = 2.
    ''' </summary>
    Friend Sub cboBackgroundColor_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)

        Dim cbo As DevComponents.DotNetBar.Controls.ComboBoxEx = CType(sender, DevComponents.DotNetBar.Controls.ComboBoxEx)
        ' The background is drawn before the index check, so a call with index -1 (no item) still
        ' paints the area.
        e.DrawBackground()
        If e.Index < 0 Then Exit Sub
        Dim bgItem As BG_COLOR_ITEM = CType(cbo.Items(e.Index), BG_COLOR_ITEM)
        e.DrawBackground()
        e.Graphics.DrawString(bgItem.ToString, e.Font,
            New SolidBrush(e.ForeColor), e.Bounds.X + 20, e.Bounds.Y + 2)
        Dim SwatchTop As Integer = CInt((e.Bounds.Height - 12) / 2)
        e.Graphics.FillRectangle(New SolidBrush(bgItem.Color), e.Bounds.X, e.Bounds.Y + SwatchTop, 12, 12)
        e.Graphics.DrawRectangle(New Pen(System.Drawing.Color.Black), e.Bounds.X, e.Bounds.Y + SwatchTop, 12, 12)
        e.DrawFocusRectangle()
    End Sub

    ''' <summary>
    ''' A preview does not set mTintSelected, so the tint shown here is undone on collapse unless a
    ''' colour is picked.
    ''' </summary>
    Friend Sub ColorPickerDropDown_ColorPreview(ByVal sender As System.Object, ByVal e As DevComponents.DotNetBar.ColorPreviewEventArgs)
        'When a preview is made this event it just changes manager's color tint.
        frmMain.StyleManager1.ManagerColorTint = e.Color
    End Sub

    Friend Sub ColorPickerDropDown_ExpandChange(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try

            Dim dd As DevComponents.DotNetBar.ColorPickerDropDown = CType(sender, DevComponents.DotNetBar.ColorPickerDropDown)
            ' It extracts the current manager color tint when color picker is expening
            ' or restores manager's color tint back to original color tint when color picker
            ' gets collapsed and no item was selected.
            If dd.Expanded = True Then
                ' Each expand clears the selection flag and records the tint to fall back to.
                mTintSelected = False
                mCurrentTint = frmMain.StyleManager1.ManagerColorTint
            Else
                ' Collapsed without a pick: the tint changed by previews is put back to the one
                ' saved when the picker opened.
                If Not mTintSelected Then
                    frmMain.StyleManager1.ManagerColorTint = mCurrentTint
                End If
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "Tools.ColorPickerDropDown_ExpandChange")
        End Try

    End Sub

    Friend Sub ColorPickerDropDown_SelectedColorChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If IsInToolDropdown Then Exit Sub
        Try

            ' Setting the flag before applying the colour stops the collapse branch of
            ' ExpandChange from reverting this choice.
            mTintSelected = True
            Dim dd As ColorPickerDropDown = CType(sender, ColorPickerDropDown)
            frmMain.StyleManager1.ManagerColorTint = dd.SelectedColor
            gVars.ThemeTint = dd.SelectedColor
            ' The chosen tint is stored in gVars as well as on the style manager, and the form
            ' colours are then recomputed from it.
            gVars.FormColors.ChangeGalriNexColors()
        Catch ex As Exception
            HandleError(True, ex, "", "Tools.ColorPickerDropDown_SelectedColorChanged")
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Each linework shape code is its redline code plus 1000, e.g. Box 6 becomes 1006 and
    ''' InsertSymbol 30 becomes 1030.
    ''' </summary>
    Private Enum DrawingMode
        'R 3-99 = FL Commands(REDLINE)
        'R 100-999 = FL Functions(REDLINE)
        'R 1000-1999 = FL Commands(LINEWORK)
        'R 2000-2999 = FL Functions(LINEWORK)

        '**********************************************************************************
        'R ************************* Redline Commands - 3-99 ******************************
        R_Leader = 3
        R_Line = 5
        R_Box = 6
        R_Circle = 7
        R_Arc_CSE = 8
        R_Pline = 9
        R_Cloud = 11
        R_Note = 13
        R_Sketch = 25
        R_Sticky = 27
        R_InsertSymbol = 30
        R_Arc_3P = 31
        R_Arc_SER = 32
        '**********************************************************************************
        '********************************************************************************

        '**********************************************************************************
        'L ************************* Linework Commands - 1000-1999 ************************
        L_Box = 1006
        L_Circle = 1007
        L_Pline = 1009
        L_Cloud = 1011
        L_InsertSymbol = 1030
        '**********************************************************************************
        '********************************************************************************

    End Enum

    ''' <summary>
    ''' With zero delays, the tip appears as soon as MouseMove sets new text, and AutoPopDelay hides
    ''' it after 2000 ms. It starts inactive until the hover handler turns it on.
    ''' </summary>
    Private Sub InitializeToolTip()
        mToolTip = New System.Windows.Forms.ToolTip
        mToolTip.ShowAlways = True
        mToolTip.ReshowDelay = 0
        mToolTip.InitialDelay = 0
        mToolTip.AutoPopDelay = 2000
        mToolTip.Active = False
    End Sub

    Private Sub cboBackgroundColor_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Skips handling while the combo is being filled, so that loading the entries does not
        ' apply a colour.
        If mFillingBackgroundColorCombo = True Then Return
        Dim btnBGColor As ButtonItem = CType(frmMain.DotNetBarManager1.GetItem("ID_BackgroundColor"), ButtonItem)
        Dim cboBackground As DevComponents.DotNetBar.Controls.ComboBoxEx
        cboBackground = CType(sender, DevComponents.DotNetBar.Controls.ComboBoxEx)
        Dim bgItem As BG_COLOR_ITEM = CType(cboBackground.SelectedItem, BG_COLOR_ITEM)

        ' ColorIndex -1 leaves without applying anything or closing the menu; 100 takes the colour
        ' from a dialog; any other entry uses its own Color.
        Select Case bgItem.ColorIndex
            Case -1
                Exit Sub
            Case 100
                SetColorFromDialog(cboBackground)

            Case Else
                gVars.BGColor = bgItem.Color
        End Select

        ' Runs for both the dialog and the fixed-colour cases, after gVars.BGColor has been
        ' updated.
        SetFLBackgroundColor()

        ' The parent's type name is compared as a string, so the drop-down closes only when the
        ' combo is hosted directly in a DotNetBar MenuPanel.
        If cboBackground.Parent.GetType().ToString() = "DevComponents.DotNetBar.MenuPanel" Then
            CType(cboBackground.Parent, DevComponents.DotNetBar.MenuPanel).Close()
        End If

    End Sub

End Module
''' <summary>
''' Indexer access such as tools("name").Enabled = False renames and returns the same ToolProp each
''' time. A reference kept from an earlier lookup is retargeted by the next one, so each result
''' should be used at once.
''' </summary>
Public Class ThisTool
    Private mToolMgr As DevComponents.DotNetBar.DotNetBarManager
    Private mToolProp As ToolProp
    Public Sub New(ByVal ToolMgr As DevComponents.DotNetBar.DotNetBarManager)
        mToolMgr = ToolMgr
        mToolProp = New ToolProp(ToolMgr)
    End Sub

    Default Public ReadOnly Property Item(ByVal ToolName As String) As ToolProp
        Get
            mToolProp.ToolName = ToolName
            Return mToolProp
        End Get
    End Property

End Class


''' <summary>
''' Setters apply to every item the manager returns for mToolName, so all copies of a tool across
''' bars and menus change together. The item, Button, ComboItem and TextItem fields are only scratch
''' variables for the casts.
''' </summary>
Public Class ToolProp
    Private mToolMgr As DevComponents.DotNetBar.DotNetBarManager

    Private item As BaseItem
    Private Button As ButtonItem
    Private ComboItem As ComboBoxItem
    Private TextItem As TextBoxItem


    Private mToolName As String
    Public Sub New(ByVal ToolMgr As DevComponents.DotNetBar.DotNetBarManager)
        mToolMgr = ToolMgr
    End Sub
    Public WriteOnly Property ToolName() As String
        Set(ByVal value As String)
            mToolName = value
        End Set
    End Property

    Public WriteOnly Property Checked() As Boolean
        Set(ByVal value As Boolean)
            For Each item As BaseItem In mToolMgr.GetItems(mToolName)
                If Not item Is Nothing Then
                    ' Because the comparison is on the exact runtime type name, classes derived
                    ' from ButtonItem are skipped.
                    If item.GetType.ToString = "DevComponents.DotNetBar.ButtonItem" Then
                        Button = CType(item, ButtonItem)
                        Button.Checked = value
                    End If
                End If
            Next
        End Set
    End Property

    Public WriteOnly Property AutoCheckOnClick() As Boolean
        Set(ByVal value As Boolean)
            For Each item As BaseItem In mToolMgr.GetItems(mToolName)
                If Not item Is Nothing Then
                    If item.GetType.ToString = "DevComponents.DotNetBar.ButtonItem" Then
                        Button = CType(item, ButtonItem)
                        Button.AutoCheckOnClick = value
                    End If
                End If
            Next
        End Set
    End Property

    Public WriteOnly Property Enabled() As Boolean
        Set(ByVal value As Boolean)
            Dim i As Integer = 0
            For Each item As BaseItem In mToolMgr.GetItems(mToolName)
                i = i + 1
                If Not item Is Nothing Then
                    If item.GetType.ToString = "DevComponents.DotNetBar.ButtonItem" Then
                        Button = CType(item, ButtonItem)
                        Button.Enabled = value
                    ElseIf item.GetType.ToString = "DevComponents.DotNetBar.TextBoxItem" Then
                        TextItem = CType(item, TextBoxItem)
                        ' For a text box item, the inner TextBox control is enabled or disabled
                        ' rather than the item itself.
                        TextItem.TextBox.Enabled = value

                    ElseIf item.GetType.ToString = "DevComponents.DotNetBar.ComboBoxItem" Then
                        ComboItem = CType(item, ComboBoxItem)
                        ComboItem.Enabled = value
                    End If

                End If
            Next

        End Set
    End Property

    Public WriteOnly Property Visible() As Boolean
        Set(ByVal value As Boolean)
            For Each item As BaseItem In mToolMgr.GetItems(mToolName)
                If Not item Is Nothing Then
                    ' No type check is made here: each item under the name must be a ButtonItem,
                    ' or the cast throws to the caller.
                    Button = CType(item, ButtonItem)
                    Button.Visible = value
                End If
            Next
        End Set
    End Property

    Public Property Text() As String
        Get
            ' Reads only the single item from GetItem and returns "" when no item has this name;
            ' the setter below writes to every copy.
            item = mToolMgr.GetItem(mToolName)
            If Not item Is Nothing Then
                Button = CType(item, ButtonItem)
                Return Button.Text
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            For Each item As BaseItem In mToolMgr.GetItems(mToolName)
                If Not item Is Nothing Then
                    Button = CType(item, ButtonItem)
                    Button.Text = value
                End If
            Next
        End Set
    End Property

    Public WriteOnly Property ToolTip() As String
        Set(ByVal value As String)
            For Each item As BaseItem In mToolMgr.GetItems(mToolName)
                If Not item Is Nothing Then
                    Button = CType(item, ButtonItem)
                    Button.Tooltip = value
                End If
            Next
        End Set
    End Property


End Class

''' <summary>
''' Each constructor fills only one data field, leaving the other at its default (0 or Nothing); the
''' combo shows the Display text through ToString.
''' </summary>
Public Class ComboItem
    Private mDisplay As String
    Private mDataStr As String
    Private mDataVal As Single

    Public Sub New(ByVal Display As String, ByVal DataVal As Single)
        mDisplay = Display
        mDataVal = DataVal
    End Sub

    Public Sub New(ByVal Display As String, ByVal DataStr As String)
        mDisplay = Display
        mDataStr = DataStr
    End Sub

    Public Property DataStr() As String
        Get
            Return mDataStr
        End Get
        Set(ByVal value As String)
            mDataStr = value
        End Set
    End Property

    Public Property DataVal() As Single
        Get
            Return mDataVal
        End Get
        Set(ByVal value As Single)
            mDataVal = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return mDisplay
    End Function

End Class

Public Delegate Sub CoordsCallBack(ByVal ThisChannel As Integer, ByVal X As Double, ByVal Y As Double)
Public Delegate Sub DDE_ExecuteReceivedDelegate(ByVal sender As Object, ByVal DDECommandString As String)
