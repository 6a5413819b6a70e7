Imports System.Text

Partial Module Module1
    Public Function GetFilesToActUpon() As String()
        '==========================================================================================================
        'Arevision 12/05/07 this routine returns a string array of files to act upon. For instance, if this
        'is used in the MainForm's tab control (types in types out) and the user right clicks and chooses "open", then the command
        'needs to know which tab is in control and what files are selected in a given tab... this is the routine to determine that...
        'Returns a string array of files to either send to GalriNex as Open or Redline commands
        'Note that the Files could be simply "XXXX.DWG" as opposed to the full path to file... in this case, the calling 
        'routine should prepend the full path from the DirectoryPanel
        Dim FilesSelected(0) As String
        ' The result is one-based. Slot 0 stays unused, and callers read files from index 1 up to
        ' UBound.
        DebugOutput("in GetFilesToActUpon, gVars.ActiveTabName = " & gVars.ActiveTabName)
        Try
            Select Case gVars.ActiveTabName
                Case "tbFiles"
                    If DirPanel Is Nothing Then
                        DebugOutput("GetFilesToActUpon: DirPanel Is Nothing")
                    Else
                        '==============================================================================================
                        '======================   we know its the dirpanel that has the focus
                        DebugOutput("GetFilesToActUpon: DirPanel.NumSelectedFiles = " & DirPanel.NumSelectedFiles.ToString)
                        If DirPanel.NumSelectedFiles > 0 Then
                            FilesSelected = DirPanel.SelectedFiles
                            Dim Path As String = DirPanel.CurrentPath
                            DebugOutput("GetFilesToActUpon: DirPanel.CurrentPath = " & DirPanel.CurrentPath)
                            ' Slot 0 of the panel's list is skipped too. Each name gets
                            ' CurrentPath prepended exactly as stored, with no separator inserted.
                            For i As Integer = 1 To UBound(FilesSelected)
                                FilesSelected(i) = Path & FilesSelected(i)
                                DebugOutput("GetFilesToActUpon: SelFiles(" & i.ToString & ") = " & FilesSelected(i))
                            Next
                        End If
                    End If
                Case "tbLastViewed"
                    '======================   we must be in the last viewed tab
                    If LastViewedObj IsNot Nothing Then
                        Dim CurFullPath As String
                        'Modified 14.1 Feb 2013 to make code cleaner...
                        For i As Integer = 0 To LastViewedObj.SelectedItems.Count - 1
                            CurFullPath = CType(LastViewedObj.SelectedItems(i), List_Item).FullPath
                            If CurFullPath <> "" Then
                                ' The array grows by one per item, so paths land at 1, 2 and on.
                                ' Items with an empty FullPath are left out, so the count can be
                                ' less than SelectedItems.Count.
                                ReDim Preserve FilesSelected(UBound(FilesSelected) + 1)
                                FilesSelected(UBound(FilesSelected)) = CurFullPath
                            End If
                        Next
                    End If
                Case "tbGroups"
                    '======================   we must be in the Smart Views tab
                    If GroupsObj IsNot Nothing Then
                        ' The groups array is returned unchanged, and the fallback below tests its
                        ' UBound the same way.
                        FilesSelected = GroupsObj.SelectedFiles
                    End If
            End Select

            ' UBound 0 means only the unused slot 0 exists, so nothing was selected or the tab
            ' name matched no case. The open drawing in gVars.CurrentFile then becomes the single
            ' entry at index 1. If there is no current file either, the one-slot array goes back
            ' with UBound 0.
            If UBound(FilesSelected) = 0 Then
                If gVars.CurrentFile <> "" Then
                    ReDim FilesSelected(1)
                    FilesSelected(1) = gVars.CurrentFile
                End If
            End If
            Return FilesSelected
        Catch ex As Exception
            ' On an error, whatever was built so far is returned, so a caller can get a partial
            ' list.
            HandleError(True, ex, , "GetFilesToActUpon")
            Return FilesSelected
        End Try
    End Function
    'Arevision 07/31/09 - gets xrefs for a drawing... need to detect the dwg xref name if a path is used in the xref name
    'Arevision 10/21/13 formerly located in GlobalAppUtilites.vb 
    Public Function GetXrefFiles(ByVal PathName As String) As String()
        '=======================================================================================================
        'Returns string array of files that we want to open in the MDI child window (if MDI) or download (if not)
        '=======================================================================================================
        Dim NumFiles As Integer
        Dim CurFileName, ThisFullPath As String
        ' A (-1) bound makes an empty array. Unlike GetFilesToActUpon, this result is zero-based,
        ' with the first path at index 0.
        Dim VerifiedFileList(-1) As String
        Dim CurIndex, i As Integer
        Dim sb As New StringBuilder(256)
        Try
            ' The first name is written into sb and the count is returned. Each later name comes
            ' from GetNextXrefBlock, so the loop always runs NumFiles times, even when names are
            ' skipped.
            NumFiles = GetFirstXrefBlock(gChannel, PathName, sb)
            If NumFiles = 0 Then Return VerifiedFileList

            For i = 1 To NumFiles
                CurFileName = sb.ToString
                If CurFileName <> "" Then
                    ThisFullPath = GetFullPathToXref(CurFileName, PathName)
                    ' Names that resolve to no existing file are dropped, so the result can be
                    ' shorter than NumFiles. Duplicates are kept.
                    If ThisFullPath <> "" Then
                        CurIndex = VerifiedFileList.Length
                        ReDim Preserve VerifiedFileList(CurIndex)
                        VerifiedFileList(CurIndex) = ThisFullPath
                    End If
                End If
                ' The buffer is emptied before each next call, so the name read at the top of the
                ' next pass holds only that entry.
                sb.Length = 0
                GetNextXrefBlock(gChannel, sb)
            Next

            Return VerifiedFileList
        Catch ex As Exception
            HandleError(True, ex, , "GetXrefFiles")
            Return VerifiedFileList
        End Try
    End Function
    'Arevision 07/31/09 - gets raster references for a drawing... need to detect the path of the raster image and add it to the image name
    ''' <summary>
    ''' returns string array of files that we want to open in the MDI child window (if MDI) or download (if not)
    ''' </summary>
    Public Function GetRasterReferences(ByVal PathName As String) As String()
        Dim NumFiles As Integer
        Dim CurFileName, ThisFullPath As String
        Dim VerifiedFileList(-1) As String
        Dim CurIndex, i As Integer
        Dim sb As New StringBuilder(256)
        Try
            NumFiles = GetFirstRasterReference(gChannel, PathName, sb)
            If NumFiles = 0 Then Return VerifiedFileList

            For i = 1 To NumFiles
                CurFileName = sb.ToString
                If CurFileName <> "" Then
                    ' False keeps names without an extension as they are. Only xref blocks get
                    ' ".dwg" added.
                    ThisFullPath = GetFullPathToXref(CurFileName, PathName, False)
                    If ThisFullPath <> "" Then
                        CurIndex = VerifiedFileList.Length
                        ReDim Preserve VerifiedFileList(CurIndex)
                        VerifiedFileList(CurIndex) = ThisFullPath
                    End If
                End If
                sb.Length = 0
                GetNextRasterReference(gChannel, sb)
            Next
            Return VerifiedFileList
        Catch ex As Exception
            Call HandleError(True, ex, , "GetRasterReferences")
            Return VerifiedFileList
        End Try
    End Function
    ''' <summary>
    ''' Gets the full path to xrefs (added for freelook v12.5, but will work for any version)
    ''' </summary>
    ''' <param name="XrefName">name of the xref</param>
    ''' <param name="DwgName">name of the drawing it resides in (full path)</param>
    ''' <returns>the full path of the xref/dwg</returns>
    ''' <remarks>
    ''' -XrefName is a string name in the drawing, it may have a path, or it may not...
    ''' -first, we make sure that the Xref Name has a file extension (if not, xref is a block reference and, therefore must be DWG)
    ''' -next, the most likely scenario is ExtRefPath is set in GalriNex and we add that path to file name
    ''' -if not found, next path checked is the drawing's current folder
    ''' </remarks>
    Public Function GetFullPathToXref(ByVal XrefName As String, ByVal DwgName As String, Optional ByVal IsXrefBlock As Boolean = True) As String
        '========================================================================================================================================
        '  1.)first, make sure that Xref Name has a file extension (if not, xref is a block reference and, therefore must be dwg if it exists...)
        '   2.) next, the most likely scenario is that user set GalriNex's ExRefPath so we assign that value first
        '=========================================================================================================================================
        Dim PathListToBeUsed, CurPath As String
        Try
            ' Only the text after the first "=" is kept, so "Ref=C:\Plans\a.dwg" becomes
            ' "C:\Plans\a.dwg". With no "=", IndexOf gives -1, and -1 + 1 keeps the whole name.
            XrefName = XrefName.Substring(XrefName.IndexOf("=") + 1) 'remove =ByBlock, =ByLayer or prefix added when xref was attached
            ' A name holding a backslash is returned as given if that file exists. If not, only
            ' its file name part is searched for in the folders below.
            If InStr(1, XrefName, "\") <> 0 Then
                If IO.File.Exists(XrefName) Then Return XrefName
            End If
            Dim CurXrefFile As String = IO.Path.GetFileName(XrefName)
            ' Only a file name with no dot at all counts as having no extension. "plan.v2" is left
            ' as it is and gets no ".dwg".
            If InStr(1, CurXrefFile, ".") = 0 Then
                '  no file extension, must be xref block in drawing... this will happen a lot...
                If IsXrefBlock = True Then CurXrefFile = CurXrefFile & ".dwg"
            End If

            ' ExRefPath is a semicolon list searched in order. The first folder holding the file
            ' wins, ahead of the drawing's own folder.
            PathListToBeUsed = FLUser.ReadString("ExRefPath", "")
            If PathListToBeUsed <> "" Then
                Dim PathArray() As String = PathListToBeUsed.Split(";"c)
                For g As Integer = 0 To UBound(PathArray)
                    CurPath = PathArray(g)
                    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                    If Not CurPath.EndsWith("\") Then
                        CurPath &= "\"
                    End If
                    '=============================================================================================
                    '   file name could be anything if xref is a raster image, otherwise xref has a dwg ext.
                    If IO.File.Exists(CurPath & CurXrefFile) Then
                        Return CurPath & CurXrefFile
                    End If
                Next
            End If
            '  If we get to her, then the Extended Ref Path didn't include it, next we try the path
            CurPath = IO.Path.GetDirectoryName(DwgName)
            If Not CurPath.EndsWith("\") Then
                CurPath &= "\"
            End If
            If IO.File.Exists(CurPath & CurXrefFile) Then
                Return CurPath & CurXrefFile
            Else
                Return ""
            End If
        Catch ex As Exception
            HandleError(True, ex, , "GetFullPathToXref")
            Return ""
        End Try
    End Function

    '=======================================================================================================

    ''' <summary>
    ''' Save all settings that were not set by user in Options (perhaps a size or location that when changed, you want to save)
    ''' </summary>
    ''' <remarks>
    ''' 1.) Saves GalriNex last directory, usage tracking, form size, etc.
    ''' </remarks>
    Public Sub SaveSettingsOnExit()
        ' An exception stops the remaining writes. Values written before it stay saved.
        Try
            DebugOutput("in SaveSettingsOnExit")
            ' If UseLastDir is set, then store the last directory with a value of 1
            If gVars.UseLastDir Then
                ' If DirPanel was never created, nothing is written, and the stored
                ' UseLastDirectory and LastDirectory stay as they were. LastDirectory is
                ' overwritten only with a non-empty path.
                If DirPanel IsNot Nothing Then
                    FLUser.WriteInt("UseLastDirectory", 1)
                    If DirPanel.CurrentPath <> "" Then
                        FLUser.WriteString("LastDirectory", DirPanel.CurrentPath)
                    End If
                End If
            Else
                FLUser.WriteInt("UseLastDirectory", 0)
            End If

            If RedlineEntitiesObj IsNot Nothing Then
                ' The sort type is stored as its integer value.
                FLUser.WriteInt("RedlineEntitiesObjSortType", CInt(RedlineEntitiesObj.SortType))
            End If
            
            'Now let's save GalriNex's last display window position (not in Options dialog, but a setting nonetheless
            With frmMain
                ' A minimized form reports off-screen coordinates and a minimal size, so bounds
                ' are stored only when it is not minimized. The last good values then stay in the
                ' settings.
                If frmMain.WindowState <> FormWindowState.Minimized Then
                    FLUser.WriteInt("x", .Left)
                    FLUser.WriteInt("y", .Top)
                    FLUser.WriteInt("cx", .Width)
                    FLUser.WriteInt("cy", .Height)
                End If
                ' When the form is minimized neither branch runs, so IsMaximized keeps the state
                ' saved before.
                If frmMain.WindowState = FormWindowState.Maximized Then
                    FLUser.WriteInt("IsMaximized", 1)
                ElseIf frmMain.WindowState = FormWindowState.Normal Then
                    FLUser.WriteInt("IsMaximized", 0)
                End If
            End With

            ' Save GalriNex Usage Tracking Data
            FLUser.WriteInt("cDrawLink", gVars.FLUseTracking.DrawLink)
            FLUser.WriteInt("cFollowLink", gVars.FLUseTracking.FollowLink)
            FLUser.WriteInt("cDrawRedline", gVars.FLUseTracking.DrawRedline)
            FLUser.WriteInt("cCL_Print", gVars.FLUseTracking.CL_Print)
            FLUser.WriteInt("cCL_View", gVars.FLUseTracking.CL_View)
            FLUser.WriteInt("cExport", gVars.FLUseTracking.Export)
            FLUser.WriteInt("cTW_TearOff", gVars.FLUseTracking.TW_TearOff)
            FLUser.WriteInt("cDoc_TearOff", gVars.FLUseTracking.Doc_TearOff)
            FLUser.WriteInt("cToolBarCustomize", gVars.FLUseTracking.ToolBarCustomize)
            DebugOutput("finished SaveSettingsOnExit")
        Catch ex As Exception
            HandleError(True, ex, , "SaveSettingsOnExit")
        End Try
    End Sub
    ''' <summary>
    ''' Writes every Options value to FLUser and the server. RightClickContextObj, FFObj, StatusBar,
    ''' frmMain and FL_BG_Exceptions are used with no Nothing check, so they must exist first. Any
    ''' exception skips all later writes, including the toolbar definition file at the end.
    ''' </summary>
    Public Sub SaveOptions()
        '=============================================================================================
        'Remvoed red and image redlines from image tab and changed the setting to redline entity tab...
        '=============================================================================================
        Try
            '  Set the Background Color (first convert setting into string)
            Dim ColorString() As String = {gVars.BGColor.R.ToString, ",", gVars.BGColor.G.ToString, ",", gVars.BGColor.B.ToString}
            ' The color goes out as "R,G,B", so 255,128,0 is sent as "255,128,0" and alpha is
            ' dropped. It is set before the change notice below is sent.
            Declare_APIs.SetFLConfig(gChannel, 64, 0, Join(ColorString, ""))

            ' Let server know that settings have probably changed... should cause GalriNex to reset window settings
            SendFLCommand(gChannel, 60, 0)

            ' Save Right Click Context Options
            RightClickContextObj.Save()

            ' Save Instant Response and Image Weld Settings (stored in same location)
            Call SaveInstantResponseSettings()

            'Now let's save GalriNex settings, some not handled by server, such as Toolbar check mark...

            If gVars.AutoTile Then
                FLUser.WriteInt("AutoTile", 1)
            Else
                FLUser.WriteInt("AutoTile", 0)
            End If

            If gVars.DisplayFileSize Then
                FLUser.WriteInt("DisplayFileSize", 1)
            Else
                FLUser.WriteInt("DisplayFileSize", 0)
            End If

            'Arevision 08/22/11 Add option to only allow one instance of GalriNex to be open
            If gVars.DontAllowSecondInstance Then
                FLUser.WriteInt("DontAllowSecondInstance", 1)
            Else
                FLUser.WriteInt("DontAllowSecondInstance", 0)
            End If

            'Convert root item settings
            If gVars.UseFilesTab Then
                FLUser.WriteInt("UseFilesTab", 1)
            Else
                FLUser.WriteInt("UseFilesTab", 0)
            End If
            If gVars.UseLastViewedTab Then
                FLUser.WriteInt("UseLastViewedTab", 1)
            Else
                FLUser.WriteInt("UseLastViewedTab", 0)
            End If
            If gVars.UseGroupsTab Then
                FLUser.WriteInt("UseGroupsTab", 1)
            Else
                FLUser.WriteInt("UseGroupsTab", 0)
            End If


            If gVars.UseViewsTab Then
                FLUser.WriteInt("UseViewsTab", 1)
            Else
                FLUser.WriteInt("UseViewsTab", 0)
            End If

            If gVars.UsePreviewTab Then
                FLUser.WriteInt("UsePreviewTab", 1)
            Else
                FLUser.WriteInt("UsePreviewTab", 0)
            End If

            'Arevision 15.1 use delta reader
            If gVars.UseLayersTab Then
                FLUser.WriteInt("UseLayersTab", 1)
            Else
                FLUser.WriteInt("UseLayersTab", 0)
            End If

            If gVars.UseOverLookTab Then
                FLUser.WriteInt("UseOverLookTab", 1)
            Else
                FLUser.WriteInt("UseOverLookTab", 0)
            End If

            'Arevision merge redline edit, redline view and image tabs in to one redline entities
            'if neither the edit or view ribbon bar for redline entities is visible/never, then don't display it...
            'note that overrides condition of redline on.
            Dim RedlineEntitiesItem As DevComponents.DotNetBar.DockContainerItem = CType(frmMain.DotNetBarManager1.GetItem("tbRedlineEntities"), DevComponents.DotNetBar.DockContainerItem)
            ' The stored mode follows the dock item's visibility. If the item is visible, a Never
            ' setting is raised to RedlineEditOnly when redline edit is on, or to RedlineOn when
            ' only view is on. Other settings are left alone. If the item is hidden, edit on
            ' forces Never, and view on turns RedlineOn into Never but keeps RedlineEditOnly. Edit
            ' is checked before view. With neither on, or with no item found, the setting is saved
            ' unchanged.
            If RedlineEntitiesItem IsNot Nothing Then
                If RedlineEntitiesItem.Visible Then
                    If gVars.RedlineEditIsOn Then
                        If gVars.UseRedlineEntitiesTab = Module1.USE_TAB.Never Then
                            gVars.UseRedlineEntitiesTab = Module1.USE_TAB.RedlineEditOnly
                        End If
                    ElseIf gVars.RedlineViewIsOn Then
                        If gVars.UseRedlineEntitiesTab = Module1.USE_TAB.Never Then
                            gVars.UseRedlineEntitiesTab = Module1.USE_TAB.RedlineOn
                        End If
                    End If
                Else
                    If gVars.RedlineEditIsOn Then
                        gVars.UseRedlineEntitiesTab = Module1.USE_TAB.Never
                    ElseIf gVars.RedlineViewIsOn Then
                        If gVars.UseRedlineEntitiesTab = Module1.USE_TAB.RedlineOn Then
                            gVars.UseRedlineEntitiesTab = Module1.USE_TAB.Never
                        End If
                    End If
                End If
            End If
            FLUser.WriteInt("UseRedlineEntitiesTab", gVars.UseRedlineEntitiesTab)

            If gVars.UseSymbolsTab Then
                FLUser.WriteInt("UseSymbolsTab", 1)
            Else
                FLUser.WriteInt("UseSymbolsTab", 0)
            End If

            'TAB Percentage of the Groups Tab...
            If GroupsObj IsNot Nothing Then
                ' The fraction is stored as a whole percent. CInt rounds halves to even, so 0.4 is
                ' saved as 40 and 0.625 as 62.
                FLUser.WriteInt("GroupsFileListPercentage", CInt(GroupsObj.FileListPercentage * 100.0))
                FLUser.WriteString("GroupsDirectory", gVars.SmartGroupsFolder)
            End If

            ' Only these three arc commands map to 0, 1 and 2. Any other value, including none,
            ' writes nothing, and the earlier LastArcUsed stays.
            Select Case LastArcUsed
                Case "ID_R_Arc_3P"
                    FLUser.WriteInt("LastArcUsed", 0)
                Case "ID_R_Arc_CP"
                    FLUser.WriteInt("LastArcUsed", 1)
                Case "ID_R_Arc_SER"
                    FLUser.WriteInt("LastArcUsed", 2)
            End Select

            If gVars.LinkEditIsOn Then
                FLUser.WriteInt("LinkEditOn", 1)
            Else
                FLUser.WriteInt("LinkEditOn", 0)
            End If

            If gVars.LinkViewIsOn Then
                FLUser.WriteInt("LinkingOn", 1)
            Else
                FLUser.WriteInt("LinkingOn", 0)
            End If

            FLUser.WriteInt("MaxAutoOpen", gVars.MaxNumberOfWindows)

            If gVars.OpenFilesInNewWindow Then
                FLUser.WriteInt("OpenFileNewWindow", 1)
            Else
                FLUser.WriteInt("OpenFileNewWindow", 0)
            End If

            If FFObj.PreserveCase Then
                FLUser.WriteInt("PreserveCase", 1)
            Else
                FLUser.WriteInt("PreserveCase", 0)
            End If

            ' Edit on also forces RedLineOn to 1. Edit off leaves RedLineOn untouched.
            If gVars.RedlineEditIsOn Then
                FLUser.WriteInt("RedLineEditOn", 1)
                FLUser.WriteInt("RedLineOn", 1)
            Else
                FLUser.WriteInt("RedLineEditOn", 0)
            End If

            If StatusBar.Visible Then
                FLUser.WriteInt("StatusBarOn", 1)
            Else
                FLUser.WriteInt("StatusBarOn", 0)
            End If

            If StatusBar.DisplayCoordinates Then
                FLUser.WriteInt("ShowCoords", 1)
            Else
                FLUser.WriteInt("ShowCoords", 0)
            End If

            If gVars.UseSmartFileList Then
                FLUser.WriteInt("UseSmartFileList", 1)
            Else
                FLUser.WriteInt("UseSmartFileList", 0)
            End If

            If gVars.UseMDITabs Then
                FLUser.WriteInt("UsingMDITabs", 1)
            Else
                FLUser.WriteInt("UsingMDITabs", 0)
            End If

            ' Save the file extensions added to filter
            FFObj.SaveFileTypes()
            If FFObj.SortFileTypes Then
                FLUser.WriteInt("SortFileTypesList", 1)
            Else
                FLUser.WriteInt("SortFileTypesList", 0)
            End If

            ' Save background color exception settings (how cool is that... I sure don't want to do it this way though...)
            Dim BGSettingString As String
            Dim i As Integer
            ' Exceptions are read from index 1, so slot 0 is never saved. When the loop ends, i is
            ' one past the last index. With three exceptions, BG_EXT1 to BG_EXT3 are written, and
            ' the empty BG_EXT4 written below marks where the stored list stops.
            For i = 1 To UBound(FL_BG_Exceptions)
                BGSettingString = FL_BG_Exceptions(i).Extension & "=" & FL_BG_Exceptions(i).RGBString
                FLUser.WriteString("BG_EXT" & CStr(i), BGSettingString)
            Next
            '============================================
            '    last one will always be an empty string
            '============================================
            FLUser.WriteString("BG_EXT" & CStr(i), "")

            ' Save toolbar settings (these are the functional ones)
            If gVars.UseFunctionToolbar Then
                FLUser.WriteInt("UseFunctionToolbar", 1)
            Else
                FLUser.WriteInt("UseFunctionToolbar", 0)
            End If

            If gVars.UseLinkToolbar Then
                FLUser.WriteInt("UseLinkToolbar", 1)
            Else
                FLUser.WriteInt("UseLinkToolbar", 0)
            End If

            If gVars.UseRedlineToolbar Then
                FLUser.WriteInt("UseRedlineToolbar", 1)
            Else
                FLUser.WriteInt("UseRedlineToolbar", 0)
            End If

            If gVars.UseRedEntityToolbar Then
                FLUser.WriteInt("UseRedEntityToolbar", 1)
            Else
                FLUser.WriteInt("UseRedEntityToolbar", 0)
            End If

            ' Store theme settings
            FLUser.WriteInt("Theme", gVars.Theme)
            ' Nothing here is the default, empty Color, and an unset tint is saved as an empty
            ' string. Only R, G and B are kept, and alpha is dropped.
            If gVars.ThemeTint <> Nothing Then
                FLUser.WriteString("ThemeTint", Join(
                                   {gVars.ThemeTint.R.ToString, ",", gVars.ThemeTint.G.ToString, ",", gVars.ThemeTint.B.ToString}, ""))
            Else
                FLUser.WriteString("ThemeTint", "")
            End If

            If gVars.UseWindowsGlassForForms Then
                FLUser.WriteInt("UseWindowsGlassForForms", 1)
            Else
                FLUser.WriteInt("UseWindowsGlassForForms", 0)
            End If

            '==========================================================================================
            '   Save Overlook settings... We only want to save the 2 color values
            '==========================================================================================
            If OverLookObj IsNot Nothing Then
                FLUser.WriteInt("OverLookReticleStyle", OverLookObj.ReticleStyle)
                ' Unlike the symbol colors below, an empty OverLook color writes nothing, so the
                ' value stored earlier remains.
                If OverLookObj.HighlightColor <> Nothing Then
                    FLUser.WriteString("OverLookHighlightColor", Join(
                                       {OverLookObj.HighlightColor.R.ToString, ",", OverLookObj.HighlightColor.G.ToString,
                                        ",", OverLookObj.HighlightColor.B.ToString}, ""))
                End If
                If OverLookObj.BorderColor <> Nothing Then
                    FLUser.WriteString("OverLookBorderColor", Join(
                                       {OverLookObj.BorderColor.R.ToString, ",", OverLookObj.BorderColor.G.ToString,
                                        ",", OverLookObj.BorderColor.B.ToString}, ""))
                End If
            End If

            If SymbolObj IsNot Nothing Then
                ' An empty symbol color is saved as "", which clears the stored value.
                If SymbolObj.ImageBackColor <> Nothing Then
                    FLUser.WriteString("RedSymbolImageBackColor", Join(
                                       {SymbolObj.ImageBackColor.R.ToString, ",", SymbolObj.ImageBackColor.G.ToString,
                                        ",", SymbolObj.ImageBackColor.B.ToString}, ""))
                Else
                    FLUser.WriteString("RedSymbolImageBackColor", "")
                End If
                If SymbolObj.ImageBorderColor <> Nothing Then
                    FLUser.WriteString("RedSymbolImageBorderColor", Join(
                                       {SymbolObj.ImageBorderColor.R.ToString, ",", SymbolObj.ImageBorderColor.G.ToString,
                                        ",", SymbolObj.ImageBorderColor.B.ToString}, ""))
                Else
                    FLUser.WriteString("RedSymbolImageBorderColor", "")
                End If
                If SymbolObj.ImageForeColor <> Nothing Then
                    FLUser.WriteString("RedSymbolImageForeColor", Join(
                                   {SymbolObj.ImageForeColor.R.ToString, ",", SymbolObj.ImageForeColor.G.ToString,
                                    ",", SymbolObj.ImageForeColor.B.ToString}, ""))
                Else
                    FLUser.WriteString("RedSymbolImageForeColor", "")
                End If
                If SymbolObj.ImageUseBackColorAsTransparency Then
                    FLUser.WriteString("RedSymbolImageUseBackColorAsTransparency", "1")
                Else
                    FLUser.WriteString("RedSymbolImageUseBackColorAsTransparency", "0")
                End If
                If SymbolObj.ImageUseOriginalSymbolColors Then
                    FLUser.WriteString("RedSymbolImageUseOriginalSymbolColors", "1")
                Else
                    FLUser.WriteString("RedSymbolImageUseOriginalSymbolColors", "0")
                End If
                If SymbolObj.SymbolSortAphabetically Then
                    FLUser.WriteString("RedSymbolSortAphabetically", "1")
                Else
                    FLUser.WriteString("RedSymbolSortAphabetically", "0")
                End If
                FLUser.WriteString("RedSymbolSmallImageWidth", SymbolObj.SmallImageSize.Width.ToString)
                FLUser.WriteString("RedSymbolSmallImageHeight", SymbolObj.SmallImageSize.Height.ToString)
                FLUser.WriteString("RedSymbolLargeImageWidth", SymbolObj.LargeImageSize.Width.ToString)
                FLUser.WriteString("RedSymbolLargeImageHeight", SymbolObj.LargeImageSize.Height.ToString)

                If SymbolObj.SymbolOriginalColors Then
                    FLUser.WriteString("RedSymbolPlaceOriginalColors", "1")
                Else
                    FLUser.WriteString("RedSymbolPlaceOriginalColors", "0")
                End If
                FLUser.WriteString("RedSymbolPlacementMode", CStr(CInt(SymbolObj.SymbolPlacementMode)))
                FLUser.WriteString("RedSymbolPlaceRotation", CStr(CInt(SymbolObj.SymbolRotation)))
                FLUser.WriteString("RedSymbolPlaceScaleFactor", SymbolObj.SymbolScaleFactor.ToString)
                ' ViewStyle is stored as its number. CByte needs a value from 0 to 255, or the
                ' conversion throws and every later write is skipped.
                FLUser.WriteString("RedSymbolViewStyle", CStr(CByte(SymbolObj.ViewStyle)))
            End If

            If RedlineEntitiesObj IsNot Nothing Then
                If RedlineEntitiesObj.DisplaySymbolName = True Then
                    FLUser.WriteString("RedEntityDisplaySymbolName", "1")
                Else
                    FLUser.WriteString("RedEntityDisplaySymbolName", "0")
                End If
                If RedlineEntitiesObj.DisplayID = True Then
                    FLUser.WriteString("RedEntityDisplayID", "1")
                Else
                    FLUser.WriteString("RedEntityDisplayID", "0")
                End If
                If RedlineEntitiesObj.DisplayUser = True Then
                    FLUser.WriteString("RedEntityDisplayUser", "1")
                Else
                    FLUser.WriteString("RedEntityDisplayUser", "0")
                End If
                If RedlineEntitiesObj.DisplayDate = True Then
                    FLUser.WriteString("RedEntityDisplayDate", "1")
                Else
                    FLUser.WriteString("RedEntityDisplayDate", "0")
                End If
                If RedlineEntitiesObj.DisplayTime = True Then
                    FLUser.WriteString("RedEntityDisplayTime", "1")
                Else
                    FLUser.WriteString("RedEntityDisplayTime", "0")
                End If
            End If
            ' The tile preference is stored as its integer value in text form.
            FLUser.WriteString("TilePreference", CInt(gVars.TilePreference).ToString)
            FLUser.WriteString("ExportPath", gVars.ExportPath)
            If GroupsObj IsNot Nothing Then
                If GroupsObj.SortFileList Then
                    FLUser.WriteInt("SortGroupsFileList", 1)
                Else
                    FLUser.WriteInt("SortGroupsFileList", 0)
                End If
            End If

            ' The old file is removed first, so the file afterwards holds only what SaveDefinition
            ' writes now. Folder and file name are joined as they are, with no separator added.
            If System.IO.File.Exists(gVars.AppSettingsFolder & gVars.ToolBarDatFile) Then
                System.IO.File.Delete(gVars.AppSettingsFolder & gVars.ToolBarDatFile)
            End If
            frmMain.DotNetBarManager1.SaveDefinition(gVars.AppSettingsFolder & gVars.ToolBarDatFile)


        Catch ex As Exception
            HandleError(True, ex, , "SaveOptions")
        End Try
    End Sub

End Module
