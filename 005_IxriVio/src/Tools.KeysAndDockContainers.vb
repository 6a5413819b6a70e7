' Navigation and dock-panel helpers for the main form. F11_Function and F12_Function move the
' selection of the list named by gVars.ActiveTabName one entry back or forward, then open the
' newly selected file through ViewFile or hand its path to ThumbNailObj. MenuExpanded refreshes
' the enabled and checked states of menu items as a menu opens, using permissions and dock
' visibility. CTRL_V_Proc turns a typed name into a full path by filling in a missing directory
' and extension. The dock helpers find DockContainerItems through frmMain.DotNetBarManager1 and
' judge visibility from both the item and its containing Bar, keeping a hidden Bar's auto-hide
' setting in its Tag.
Option Strict Off
Option Explicit On

Imports System.IO
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Rendering
Imports PictureDBLibrary

Partial Friend Module Tools


    ''' <summary>
    ''' Steps the active list back by one entry and views the newly selected file; nothing happens
    ''' when the list object is missing or its selection is already at index 0 or unset.
    ''' </summary>
    Sub F11_Function()
        Try
            Dim FileName As String

            ' The tab name picks which list object is stepped and which VT value is passed to
            ' ViewFile, so the viewer knows the source list.
            Select Case gVars.ActiveTabName
                Case "tbFiles"
                    If DirPanel Is Nothing Then Exit Sub

                    ' The guard requires an index of at least 1, so stepping back from 1 lands on
                    ' 0, the first file.
                    If DirPanel.SelectedIndex > 0 Then
                        DirPanel.SelectedIndex = DirPanel.SelectedIndex - 1
                        FileName = DirPanel.FullPath

                        ' With a thumbnail view open, setting CurrentFile moves the thumbnail
                        ' display instead of opening the viewer. Otherwise the flag is raised
                        ' before ViewFile so navigation updates wait until the view has finished.
                        If (ThumbNailObj Is Nothing) Then
                            gVars.DisableNavUpdateUntilViewFinished = True
                            ViewFile(FileName, VT.VT_Files, NEW_WINDOW.NW_Decide, "")
                        Else
                            ThumbNailObj.CurrentFile = FileName
                        End If
                    End If

                Case "tbGroups"
                    If GroupsObj Is Nothing Then Exit Sub

                    If GroupsObj.SelectedIndex > 0 Then
                        GroupsObj.SelectedIndex -= 1
                        ' The group's file is read at index 1 of SelectedFiles, and an empty
                        ' result stops before anything is viewed.
                        FileName = GroupsObj.SelectedFiles(1)
                        If FileName = "" Then Exit Sub
                        ViewFile(FileName, VT.VT_Groups, NEW_WINDOW.NW_Decide, "")
                    End If

                Case "tbLastViewed"
                    If LastViewedObj Is Nothing Then Exit Sub

                    If LastViewedObj.SelectedIndex > 0 Then
                        LastViewedObj.SelectedIndex -= 1
                        ' The selected row is cast to List_Item to get its full path; a row of
                        ' another type makes CType throw, and the Catch reports it.
                        FileName = CType(LastViewedObj.SelectedItems(0), List_Item).FullPath
                        If FileName = "" Then Exit Sub
                        ViewFile(FileName, VT.VT_LastViewed, NEW_WINDOW.NW_Decide, "")
                    End If

                ' Any other active tab falls back to the Files list, but only while the tbFiles
                ' dock tab is shown on a visible bar.
                Case Else
                    If DirPanel Is Nothing Then Exit Sub
                    If Not DockContainerNameIsVisible("tbFiles") Then Exit Sub
                    If DirPanel.SelectedIndex > 0 Then
                        DirPanel.SelectedIndex = DirPanel.SelectedIndex - 1
                        FileName = DirPanel.FullPath

                        If ThumbNailObj Is Nothing Then
                            gVars.DisableNavUpdateUntilViewFinished = True
                            ViewFile(FileName, VT.VT_Files, NEW_WINDOW.NW_Decide, "")
                        Else
                            ThumbNailObj.CurrentFile = FileName
                        End If
                    End If
            End Select
        Catch ex As Exception
            HandleError(True, ex, "", "F11_Function")
        End Try

    End Sub

    ''' <summary>
    ''' Mirror of F11_Function that steps forward.
    ''' </summary>
    Sub F12_Function()
        Try
            Dim FileName As String
            DebugOutput("F12 Function")

            Select Case gVars.ActiveTabName
                Case "tbFiles"
                    If DirPanel Is Nothing Then Exit Sub

                    ' The index must be set (not -1) and below the last index. With 5 files, index
                    ' 3 advances to 4, while index 4 stays put.
                    If DirPanel.SelectedIndex > -1 And DirPanel.SelectedIndex < DirPanel.FileCount - 1 Then
                        DirPanel.SelectedIndex = DirPanel.SelectedIndex + 1
                        FileName = DirPanel.FullPath

                        If (ThumbNailObj Is Nothing) Then
                            gVars.DisableNavUpdateUntilViewFinished = True
                            ViewFile(FileName, VT.VT_Files, NEW_WINDOW.NW_Decide, "")
                        Else
                            ThumbNailObj.CurrentFile = FileName
                        End If
                    End If

                Case "tbGroups"
                    If GroupsObj Is Nothing Then Exit Sub

                    If GroupsObj.SelectedIndex > -1 And GroupsObj.SelectedIndex < GroupsObj.FileCount - 1 Then
                        GroupsObj.SelectedIndex += 1
                        FileName = GroupsObj.SelectedFiles(1)
                        If FileName = "" Then Exit Sub
                        ViewFile(FileName, VT.VT_Groups, NEW_WINDOW.NW_Decide, "")
                    End If

                Case "tbLastViewed"
                    If LastViewedObj Is Nothing Then Exit Sub

                    ' This list has no FileCount, so the upper bound comes from Items.Count
                    ' instead.
                    If LastViewedObj.SelectedIndex > -1 And LastViewedObj.SelectedIndex < LastViewedObj.Items.Count - 1 Then
                        LastViewedObj.SelectedIndex += 1
                        FileName = CType(LastViewedObj.SelectedItems(0), List_Item).FullPath
                        If FileName = "" Then Exit Sub
                        ViewFile(FileName, VT.VT_LastViewed, NEW_WINDOW.NW_Decide, "")
                    End If

                Case Else
                    If DirPanel Is Nothing Then Exit Sub
                    If Not DockContainerNameIsVisible("tbFiles") Then Exit Sub
                    If DirPanel.SelectedIndex > -1 And DirPanel.SelectedIndex < DirPanel.FileCount - 1 Then
                        DirPanel.SelectedIndex = DirPanel.SelectedIndex + 1
                        FileName = DirPanel.FullPath

                        If ThumbNailObj Is Nothing Then
                            gVars.DisableNavUpdateUntilViewFinished = True
                            ViewFile(FileName, VT.VT_Files, NEW_WINDOW.NW_Decide, "")
                        Else
                            ThumbNailObj.CurrentFile = FileName
                        End If
                    End If
            End Select
        Catch ex As Exception
            HandleError(True, ex, "", "F12_Function")
        End Try
    End Sub

    ''' <summary>
    ''' Runs with the ButtonItem whose menu is expanding. Only the mFile and mOptions menus are
    ''' updated; any other name passes through unchanged.
    ''' </summary>
    Sub MenuExpanded(ByVal e As ButtonItem)
        Try


            Dim btn As ButtonItem


            Select Case e.Name

                Case "mFile"
                    Dim fileNames(0) As String
                    ' Launch is enabled only when the returned array's upper bound is exactly 1.
                    ' Mail needs an upper bound above 0, so an upper bound of 2 enables mail but
                    ' not launch.
                    fileNames = GetFilesToActUpon()
                    btn = CType(frmMain.DotNetBarManager1.Items.Item("ID_Launch"), ButtonItem)
                    If UBound(fileNames) = 1 Then
                        ' Option Strict Off lets the numeric product convert to Boolean, where any
                        ' nonzero value means enabled.
                        btn.Enabled = -1 * flPerm.LaunchOK
                    Else
                        btn.Enabled = False
                    End If
                    btn = CType(frmMain.DotNetBarManager1.Items.Item("ID_SendMail"), ButtonItem)
                    If UBound(fileNames) > 0 Then
                        ' Both factors must be nonzero for the product to be nonzero, so mail
                        ' needs MAPI to be available and the email permission to be granted.
                        btn.Enabled = CInt(MapiObj.IsAvailable) * flPerm.EmailOK
                    Else
                        btn.Enabled = False
                    End If
                    btn = CType(frmMain.DotNetBarManager1.Items.Item("ID_Export"), ButtonItem)
                    btn.Enabled = -1 * flPerm.ExportOK
                Case "mOptions"
                    Dim mThis As New ThisTool(frmMain.DotNetBarManager1)

                    ' AutoCheckOnClick makes each bar toggle flip its own check mark when clicked.
                    mThis.Item("mBars_Files").AutoCheckOnClick = True
                    mThis.Item("mBars_LastViewed").AutoCheckOnClick = True
                    mThis.Item("mBars_Groups").AutoCheckOnClick = True
                    mThis.Item("mBars_Preview").AutoCheckOnClick = True
                    mThis.Item("mBars_Views").AutoCheckOnClick = True
                    mThis.Item("mBars_Layers").AutoCheckOnClick = True
                    mThis.Item("mBars_RedlineEntities").AutoCheckOnClick = True
                    mThis.Item("mBars_Symbols").AutoCheckOnClick = True
                    mThis.Item("mBars_OverLook").AutoCheckOnClick = True


                    ' Each check mark is recomputed from the dock tab's real visibility, item and
                    ' bar together, so it matches what is on screen even after a bar was closed
                    ' another way.
                    mThis.Item("mBars_Files").Checked = DockContainerIsVisible(CType(frmMain.DotNetBarManager1.GetItem("tbFiles"), DevComponents.DotNetBar.DockContainerItem))

                    mThis.Item("mBars_LastViewed").Checked = DockContainerIsVisible(CType(frmMain.DotNetBarManager1.GetItem("tbLastViewed"), DevComponents.DotNetBar.DockContainerItem))
                    mThis.Item("mBars_Groups").Checked = DockContainerIsVisible(CType(frmMain.DotNetBarManager1.GetItem("tbGroups"), DevComponents.DotNetBar.DockContainerItem))
                    mThis.Item("mBars_Preview").Checked = DockContainerIsVisible(CType(frmMain.DotNetBarManager1.GetItem("tbPreview"), DevComponents.DotNetBar.DockContainerItem))
                    mThis.Item("mBars_Views").Checked = DockContainerIsVisible(CType(frmMain.DotNetBarManager1.GetItem("tbViews"), DevComponents.DotNetBar.DockContainerItem))
                    mThis.Item("mBars_Layers").Checked = DockContainerIsVisible(CType(frmMain.DotNetBarManager1.GetItem("tbLayers"), DevComponents.DotNetBar.DockContainerItem))
                    mThis.Item("mBars_RedlineEntities").Checked = DockContainerIsVisible(CType(frmMain.DotNetBarManager1.GetItem("tbRedlineEntities"), DevComponents.DotNetBar.DockContainerItem))
                    mThis.Item("mBars_Symbols").Checked = DockContainerIsVisible(CType(frmMain.DotNetBarManager1.GetItem("tbSymbols"), DevComponents.DotNetBar.DockContainerItem))
                    mThis.Item("mBars_OverLook").Checked = DockContainerIsVisible(CType(frmMain.DotNetBarManager1.GetItem("tbOverLook"), DevComponents.DotNetBar.DockContainerItem))

                    ' The redline entities and symbols toggles appear only while redline viewing
                    ' or editing is on.
                    mThis.Item("mBars_RedlineEntities").Visible = gVars.RedlineViewIsOn
                    mThis.Item("mBars_Symbols").Visible = gVars.RedlineEditIsOn

            End Select


            Exit Sub


        Catch ex As Exception
            HandleError(True, ex, "", "MenuExpanded")
        End Try
    End Sub


    ''' <summary>
    ''' Asks for a file name in ViewDialog, prefilled with the last entry, and resolves it to an
    ''' existing file before viewing.
    ''' </summary>
    Sub CTRL_V_Proc()
        Dim frm As New ViewDialog
        Dim sIn As String
        Dim extension As String = ""
        Dim sExt() As String
        Dim dir As String = ""

        Try
            frm.txtViewStr.Text = LastViewString
            If frm.ShowDialog() = DialogResult.OK Then
                If frm.txtViewStr.Text = "" Then Exit Sub
                ' The untrimmed text is remembered for the next prefill, and the trimmed text is
                ' what gets resolved.
                LastViewString = frm.txtViewStr.Text
                sIn = Trim(frm.txtViewStr.Text)

                ' If file does not have extension, use first extension listed in Filter
                ' Else use extension of Active List Item
                If File.Exists(sIn) Then
                    ' A name that already points to an existing file is viewed as typed, skipping
                    ' the extension and directory guessing.
                    ViewFile(sIn, VT.VT_Direct, NEW_WINDOW.NW_Decide, "")
                    Exit Sub
                End If
                If Not Path.HasExtension(sIn) Then
                    If FFObj IsNot Nothing Then
                        sExt = FFObj.ExtensionList
                        ' The filter's extension is used only when it lists exactly one extension
                        ' and that one is not the ".*" wildcard.
                        If sExt.Length = 1 AndAlso sExt(0) <> ".*" Then
                            extension = sExt(0)
                        End If
                    End If
                    ' If the filter gave nothing, the current file's extension is used, and ".dwg"
                    ' when no file is current. A name that already has an extension keeps
                    ' extension empty, so nothing is appended.
                    If extension = "" Then
                        If gVars.CurrentFile <> "" Then
                            extension = Path.GetExtension(gVars.CurrentFile)
                        Else
                            extension = ".dwg"
                        End If
                    End If
                End If

                ' If Directory not included in filename, use CurrentFile's
                ' Else use directory of Active Files List
                If Path.GetDirectoryName(sIn) = "" Then
                    ' Path.GetDirectoryName returns an empty string for a bare name such as
                    ' "A100". The directory then comes from the current file, else the Files panel
                    ' path, else the initial working directory.
                    If gVars.CurrentFile <> "" Then
                        dir = Path.GetDirectoryName(gVars.CurrentFile)
                    Else
                        If gVars.UseFilesTab AndAlso (DirPanel IsNot Nothing) Then
                            dir = DirPanel.CurrentPath
                        Else
                            dir = gVars.InitialWorkingDir
                        End If
                    End If
                End If

                If dir <> "" Then
                    ' A trailing backslash is ensured so the directory and name join correctly.
                    If Not dir.EndsWith("\") Then dir &= "\"
                End If

                ' Example: typing "A100" with no usable filter and a current file "C:\dw\x.dwg"
                ' gives "C:\dw\A100.dwg".
                sIn = dir & sIn & extension

                If File.Exists(sIn) Then
                    ViewFile(sIn, VT.VT_Direct, NEW_WINDOW.NW_Decide, "")
                Else
                    MsgboxA("Cannot find: '" & sIn & "'", Nothing, MsgBoxStyle.OkOnly)
                End If
            End If

        Catch ex As Exception
            HandleError(True, ex, "", "CTRL_V_Proc")
        Finally
            ' Finally disposes the dialog on every path, including the early Exit Sub returns.
            frm.Dispose()
        End Try
    End Sub


#Region "DevComp Dock Items"
    '-------------------------------------------------------------------------------
    '   Finds the DockContainerItem with this name and tests whether it is
    ' the only visible item on the bar that holds it
    '-------------------------------------------------------------------------------
    Function IsOnlyVisibleDockTabOnBar(ByVal DockTabName As String) As Boolean
        Dim dockItem As DockContainerItem
        Dim tBar As Bar

        Try
            ' False is the default result for an empty name, a missing item, or a missing bar.
            IsOnlyVisibleDockTabOnBar = False

            If DockTabName <> "" Then
                dockItem = CType(frmMain.DotNetBarManager1.GetItem(DockTabName), DockContainerItem)
                If Not (dockItem Is Nothing) Then
                    tBar = dockItem.ContainerControl
                    If tBar IsNot Nothing Then
                        ' The test counts the bar's visible items and does not look at which item
                        ' is visible.
                        If tBar.VisibleItemCount = 1 Then
                            IsOnlyVisibleDockTabOnBar = True
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            HandleError(True, ex, "", "IsOnlyDockTabOnBar")
            ' Errors are reported and answered with False.
            IsOnlyVisibleDockTabOnBar = False
        End Try
    End Function

    '-------------------------------------------------------------------------------
    '   Determines if any group has a dockTabItem that references this itemname
    ' and tests to see if the bar that holds that DockContainerItem is visible
    '
    '   If Bar has been visible without valid Tabs then the bar.visible could be
    ' returning a visible status when it should be hidden
    '-------------------------------------------------------------------------------
    Function BarForThisDockTabIsVisible(ByVal DockTabName As String) As Boolean
        Dim dockItem As DockContainerItem
        Dim tBar As Bar

        Try
            If DockTabName <> "" Then
                dockItem = CType(frmMain.DotNetBarManager1.GetItem(DockTabName), DockContainerItem)
                If Not (dockItem Is Nothing) Then
                    tBar = dockItem.ContainerControl
                    If tBar IsNot Nothing Then
                        ' Only the bar's own Visible flag is returned, and the item's Visible is
                        ' not checked; DockContainerIsVisible checks both.
                        Return tBar.Visible
                    End If
                End If
            End If
            Return False

        Catch ex As Exception
            HandleError(True, ex, "", "BarForThisDockTabIsVisible")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Resolves the name to a DockContainerItem and delegates to SetDockContainerVisible. An empty
    ''' or unknown name does nothing.
    ''' </summary>
    Sub SetDockContainerVisibleByName(ByVal itemName As String, ByVal visible As Boolean)
        Try
            ' This will call SetDockContainerVisible after it gets the BaseItem
            If itemName <> "" Then
                Dim dcItem As DockContainerItem
                dcItem = CType(frmMain.DotNetBarManager1.GetItem(itemName), DockContainerItem)
                If Not (dcItem Is Nothing) Then
                    SetDockContainerVisible(dcItem, visible)
                End If
            End If

        Catch ex As Exception
            HandleError(True, ex, "", "SetDockContainerVisibleByName")
        End Try
    End Sub

    Function DockContainerNameIsVisible(ByVal itemName As String) As Boolean
        Try
            ' If we are shutting down, then there is no good data, but the close throws errors
            If gVars.IsShuttingDown Then Return False
            ' This will return true only if the item is visible and on a visible bar
            If itemName = "" Then Return False
            Dim baseItem As BaseItem
            baseItem = frmMain.DotNetBarManager1.GetItem(itemName)
            If baseItem Is Nothing Then Return False
            Dim dcItem As DockContainerItem
            ' CType throws when the found item is not a DockContainerItem, and the Catch then
            ' returns False.
            dcItem = CType(baseItem, DockContainerItem)
            If dcItem Is Nothing Then Return False
            Return DockContainerIsVisible(dcItem)

        Catch ex As Exception
            HandleError(True, ex, "", "DockContainerNameIsVisible")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' True only when the item is marked visible and its containing bar is also visible.
    ''' </summary>
    Function DockContainerIsVisible(ByVal item As DockContainerItem) As Boolean

        Try
            If item Is Nothing Then Return False
            ' If Item has been marked as NOT Visible, then return False
            If Not item.Visible Then Return False
            ' If Item is Visible but there are no other visible items on the bar, then
            '   the tBar will not be visible, so return False
            Dim tBar As Bar = item.ContainerControl
            ' An item without a containing bar is treated as not visible.
            If tBar IsNot Nothing Then Return tBar.Visible

            Return False

        Catch ex As Exception
            HandleError(True, ex, "", "DockContainerIsVisible")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Shows or hides one dock tab and hides or shows its bar along with it. The statements before
    ''' the Try have no handler, so failures there reach the caller.
    ''' </summary>
    Sub SetDockContainerVisible(ByVal item As DockContainerItem, ByVal visible As Boolean)
        If item Is Nothing Then Exit Sub

        Dim bar As Bar = item.ContainerControl
        If bar Is Nothing Then
            ' A tab that is not on any bar just gets its Visible flag set.
            item.Visible = visible
            Exit Sub
        End If

        Dim mgr As DotNetBarManager = bar.Owner

        ' Layout is suspended while item and bar change together and is resumed in Finally,
        ' followed by RecalcLayout.
        If mgr IsNot Nothing Then mgr.SuspendLayout = True

        Try
            If visible Then
                '  item.Visible = true appears to automatically add the bar to the dock
                item.Visible = True
                ' The bar is shown only when this tab is now its single visible tab and the bar is
                ' hidden and not auto-hidden. The Tag marker then restores auto-hide.
                If Not bar.AutoHide And Not bar.Visible And bar.VisibleItemCount = 1 Then
                    bar.Visible = True
                    If bar.Tag IsNot Nothing Then
                        If bar.Tag.ToString = "autohide" Then
                            bar.AutoHide = True
                        End If
                    End If
                End If

            Else

                item.Visible = False
                ' The bar is hidden when its last tab goes. Auto-hide is first turned off and
                ' remembered as "autohide" in Tag, so hiding and reshowing an auto-hide bar brings
                ' it back auto-hidden.
                If bar.VisibleItemCount = 0 Then
                    If bar.AutoHide Then
                        bar.AutoHide = False
                        bar.Tag = "autohide"
                    Else
                        ' An empty Tag records that the bar was not auto-hidden, so showing it
                        ' again leaves auto-hide off.
                        bar.Tag = ""
                    End If
                    bar.Visible = False
                End If

            End If

        Catch ex As Exception
            HandleError(True, ex, "", "SetDockContainerVisible")
        Finally
            If mgr IsNot Nothing Then mgr.SuspendLayout = False
            bar.RecalcLayout()
        End Try
    End Sub

#End Region

    End Module
