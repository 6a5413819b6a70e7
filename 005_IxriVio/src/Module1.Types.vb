Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports DevComponents.DotNetBar
Partial Module Module1

    Enum VT As Byte
        FileList
        OpenDialog
        FKeys
        CommandLine
        DragDrop
        LastViewed
        Groups
        PreviewTab
        PreviewBitmap
        DBMS
        VT_None
        VT_Default
        VT_Direct
        VT_LoadFileorLink
        VT_OpenFileKey
        vtDrawing
        NotSet
        VT_Files = FileList
        VT_Decide = FileList
        VT_CMDLINE = CommandLine
        VT_LastViewed = LastViewed
        VT_FLD = LastViewed
        VT_Groups = Groups
        vtListOfFiles = Groups
        M_ActiveX = PreviewTab
        View = PreviewBitmap
    End Enum
#If False Then ' also declared in Module1.vb, whose copy is built
    ''' <summary>
    ''' The numbers are explicit, so members can be reordered without changing what a stored value
    ''' means.
    ''' </summary>
    Public Enum OS
        Unknown = 0
        Win95 = 1
        Win98 = 2
        WinNT351 = 3
        WinNT40 = 4
        Win2000 = 5
        WinMe = 6
        WinXP = 7
        Win2003Server = 8
        Vista = 9
        Win2008Server = 10
        Win7 = 11
        Win8 = 12
        Win81 = 13
        Win10 = 14
    End Enum
#End If

    Public Structure ColorNames
        Dim ColorName As String
        Dim ColorNumber As Integer
        Dim RGB As String
    End Structure

#If False Then ' also declared in Module1.TabsAndContextMenus.vb, whose copy is built
    Public Structure File_Type_Info
        Dim DisplayString As String
        Dim FileTypeIndex As Integer
        Dim CanView As Boolean  'true if the filetype can be viewed by GalriNex or by the OCX control
        Dim CanConvert As Boolean 'true if the filetype can be converted
        Dim IsVector As Boolean
        Dim IsRaster As Boolean
    End Structure
#End If


    ''' <summary>
    ''' Four Shorts make an 8-byte record. The unused field keeps that size and must stay if the
    ''' layout is shared.
    ''' </summary>
    Public Structure EXPIRE_DATESTRUCT
        Dim Yr As Short
        Dim Mon As Short
        Dim Day As Short
        Dim unused As Short
    End Structure

    Public Structure FLDATASTRUCT
        Dim NetworkCountType As Integer
        Dim DemoSignature As Integer
        Dim DemoExpireDate As EXPIRE_DATESTRUCT
        Dim Signature As String
        Dim SerialNumber As Integer
        Dim NetUserCount As Integer
        Dim PermissionKeys() As Integer
        Dim IsFLProfessional As Integer 'Is true when we are running the Pro version of FL, ocx or standalone
        Dim AllowME10 As Integer 'True if the user is authorized to load and save ME10 files
        Dim AllowINSO As Integer 'True if the user is authorized to load and save INSO Raster files
        Dim AllowDGN As Integer 'Trye if the user is authorized to load and save Intergraph Vector files
        ''' <summary>
        ''' Holds a bit position, not a Boolean.
        ''' </summary>
        Dim RedPermission As Short 'The highest bit set for redline permission.
        Dim LinkPermission As Short 'The highest bit set for link permission.
    End Structure

    Public Structure FL_Errors_Thrown
        Dim RGLFileCannotBeFound As Boolean
    End Structure

    Public Enum NEW_WINDOW
        NW_None
        NW_Decide
        NW_Force
    End Enum

    ''' <summary>
    ''' Redline and Link are single bits so they can be combined with Or. All is 0, so it cannot be
    ''' tested with And against a combined value.
    ''' </summary>
    Public Enum TOOL_GROUP
        All = 0
        Functions = 1
        Menu = 2
        Redline = 4
        Link = 8
    End Enum

    ''' <summary>
    ''' Values are positional from 0, so ID_Theme is 106. Inserting or reordering a member shifts
    ''' the value of every member after it.
    ''' </summary>
    Enum Buttons
        ID_3DRotate
        ID_AdditionalRedlineFiles
        ID_AssocFiles
        ID_BackgroundColor
        ID_BlockAttr
        ID_Blocks
        ID_CalcCombDist
        ID_CalcDist
        ID_CalcPolyArea
        ID_CalibrateMeasure
        ID_Compare
        ID_Config
        ID_ContrastDark
        ID_ContrastDarkest
        ID_ContrastLight
        ID_ContrastLightest
        ID_Copy
        ID_DefaultLayerConfig
        ID_Delete
        ID_DisplayViewMarks
        ID_EditLaunchOptions
        ID_Exit
        ID_Export
        ID_FirstPage
        ID_GetDBLinks
        ID_GetExtData
        ID_GoToPage
        ID_GrayScale
        ID_IdentifyEntity
        ID_InitialView
        ID_InvertRaster
        ID_L_Box
        ID_L_Circle
        ID_L_Cloud
        ID_L_DeleteFile
        ID_L_EditMode
        ID_L_On
        ID_L_Polyline
        ID_L_Previous
        ID_L_SelectEntity
        ID_L_ShowHidden
        ID_L_Symbol
        ID_LastPage
        ID_Launch
        ID_Layers
        ID_MonoVector
        ID_NewWindow
        ID_NextPage
        ID_OpenFile
        ID_OverLook
        ID_Pan
        ID_PaperSpace
        ID_PreviousPage
        ID_Print
        ID_R_Arc
        ID_R_Arc_3P
        ID_R_Arc_CP
        ID_R_Arc_SER
        ID_R_Box
        ID_R_Capture
        ID_R_Circle
        ID_R_Cloud
        ID_R_CreateDWG
        ID_R_CreateSymbol
        ID_R_DeleteFile
        ID_R_EditMode
        ID_R_FilePref
        ID_R_Fill
        ID_R_Hatch
        ID_R_InsertSymbol
        ID_R_Leader
        ID_R_Line
        ID_R_Note
        ID_R_On
        ID_R_Ortho
        ID_R_PlaceViewMark
        ID_R_Pline
        ID_R_SelectEntity
        ID_R_Sketch
        ID_R_Sticky
        ID_R_UndoDelete
        ID_Redraw
        ID_Rename
        ID_Rotate0
        ID_Rotate180
        ID_Rotate270
        ID_Rotate90
        ID_RotateLeft
        ID_RotateRight
        ID_SearchForFile
        ID_SendMail
        ID_StoredViews
        ID_View
        ID_ViewPoint
        ID_ZoomExtents
        ID_ZoomIn
        ID_ZoomLimits
        ID_ZoomOut
        ID_ZoomPrevious
        ID_ZoomScale
        ID_Contrast
        ID_L_FirstLink
        ID_L_History
        ID_CloseAllWindows
        ID_Cascade
        ID_Tile
        ID_Theme
        ''' <summary>
        ''' Pinned to 116, which leaves 107 to 115 unused. Members added above it do not change this
        ''' value.
        ''' </summary>
        ID_TileVertical = 116
    End Enum

    Public Structure COMMANDLINE_CMDS
        Dim CommandString As String
        Dim HasBeenProcessed As Boolean
    End Structure

    Public Structure CURSOR_FILES
        Dim PanMode As String
        Dim PanGrab As String
    End Structure


    Public Structure FL_PERMISSIONS
        Dim ConfigOK As Byte
        Dim RedPrefOK As Byte
        Dim PrintOK As Byte
        Dim ExportOK As Byte
        Dim LaunchOK As Byte
        Dim DeleteFileOK As Byte
        Dim RenameFileOK As Byte
        Dim CopyFileOK As Byte
        Dim DeleteLinkOK As Byte
        Dim DeleteRedOK As Byte
        Dim MakeLinkOK As Byte
        Dim MakeRedOK As Byte
        Dim ViewLinkOK As Byte
        Dim ViewRedOK As Byte
        Dim LayerConfigOK As Byte
        Dim CopyClipOK As Byte
        Dim RedGlobalPrefOK As Byte
        Dim LayerManipulateOK As Byte
        Dim FileOpenOK As Byte
        Dim EmailOK As Byte
        Dim GroupsOK As Byte
        Dim CreateCatalogOK As Byte
        Dim ChangePassword As Boolean
        Dim ChangeUserOK As Boolean
        Dim ShowGlobalOptionsCopyButton As Byte
        Dim IsAdmin As Boolean
    End Structure

  
    Public Structure USE_LOG_VARS
        Dim DrawRedline As Integer
        Dim DrawLink As Integer
        Dim FollowLink As Integer
        Dim CL_Print As Integer
        Dim CL_View As Integer
        Dim Export As Integer
        Dim TW_TearOff As Integer
        Dim Doc_TearOff As Integer
        Dim ToolBarCustomize As Integer
    End Structure

    Public Enum USE_TAB
        Never
        RedlineOn
        RedlineEditOnly
    End Enum

    Public Structure GLOBAL_VARS
        Dim AcornFindDrawingMode As Boolean
        Dim AcornSpecialFolders() As String
        Dim ActiveTabName As String
        Dim AllColorsString As String

        Dim AppPath As String
        Dim AppIsClosed As Boolean
        Dim AppSettingsFolder As String
        Dim AppTitle As String
        Dim AutoTile As Boolean
        Dim BackgroundColorList() As BG_COLOR_ITEM
        Dim BaseSettingsFolder As String
        Dim BGColor As Drawing.Color
        Dim CoordinatesOn As Boolean
        Dim CurrentFile As String
        Dim ColorPaletteSize As Size
        Dim DebugLogFile As String 'Full name and path to the GalriNex.log
        Dim DefaultTheme As eStyle
        Dim DefaultThemeTint As System.Drawing.Color
        Dim DelayedProcedure As String
        Dim DelayTiling As Boolean
        Dim DisableNavUpdateUntilViewFinished As Boolean 'Set true when runnning large file and don't want to refresh views list and layer list until we have finished. Avoid Windows calls
        Dim DisplayFileSize As Boolean
        Dim DisplayPathInCaptionBar As Boolean
        Dim DontAllowSecondInstance As Boolean
        Dim ErrorLogFile As String 'Full path and name of the error log file
        Dim ExportPath As String 'The full path name of a temporary directory used in export array
        Dim ExtensionListIsActive As Boolean
        Dim FilesToPrint As Boolean
        Dim FLCursors As CURSOR_FILES
        Dim FLToolsHandle As IntPtr
        Dim FL_TempPath As String 'The full path name of a temporary directory
        Dim FLUseTracking As USE_LOG_VARS
        Dim FormColors As FormColorsClass
        Dim FTPDialogInstance As IntPtr
        Dim GroupsFileListPercentage As Single
        Dim InStandbyMode As Boolean
        Dim InStealthMode As Boolean
        Dim IsShuttingDown As Boolean
        Dim IsNetwork As Boolean
        Dim InitialWorkingDir As String
        Dim LastExportType As String
        Dim LastFormWindowState As FormWindowState
        Dim LastLinkFolder As String
        Dim LastOptionPanel As String
        Dim LayoutsToPrint As String
        Dim LinkEditIsOn As Boolean
        Dim LinkViewIsOn As Boolean
        Dim Link_DisplayOnRollover As Boolean 'aka Magic Mouse
        Dim LogFolder As String 'The full path of the FL15\FL_Logs folder
        Dim LoginSuccessful As Boolean
        Dim MaxNumberOfWindows As Integer
        Dim MessageConsts As MESSAGE_CONSTS
        Dim MinDockContainerWidth As Integer
        Dim NET_FrameworkVersion As String
        Dim OpenFilesInNewWindow As Boolean
        Dim OverLookHighlightColor As Color 'Color to draw highlighted file
        Dim OverLookBorderColor As Color
        Dim OverLookReticleStyle As Integer
        Dim QueueIncomingPrintJobs As Boolean
        Dim RedlineEditIsOn As Boolean
        Dim RedlineEntitiesObjSortType As Integer 'Holds the order to sort the redline Entities. ByFLGID,ByEntityType,ByUnsorted
        Dim RedlineViewIsOn As Boolean
        Dim ScreenRect As Rectangle
        Dim SwitchingToTabs As Boolean
        Dim SmartGroupsFolder As String 'the full path to the smart groups
        Dim ShutDownAfterPrinting As Boolean
        Dim Theme As eStyle
        Dim ThemeTint As System.Drawing.Color
        Dim TilePreference As MdiLayout
        Dim ToolBarDatFile As String
        Dim SortGroupsFileList As Boolean 'Used by Launch options to either sort of display in the order found if False
        Dim UseDDE As Boolean
        Dim UseExplorerSort As Boolean
        Dim UseFunctionToolbar As Boolean
        Dim UseLastDir As Boolean
        Dim UseLinkToolbar As Boolean
        Dim UseMDITabs As Boolean
        Dim UseFilesTab As Boolean
        Dim UseLastViewedTab As Boolean
        Dim UseGroupsTab As Boolean
        Dim UseViewsTab As Boolean
        Dim UsePreviewTab As Boolean
        Dim UseLayersTab As Boolean
        Dim UseRedlineEntitiesTab As USE_TAB
        Dim UseSymbolsTab As Boolean
        Dim UseOverLookTab As Boolean
        Dim UseRedlineToolbar As Boolean
        Dim UseRedEntityToolbar As Boolean
        Dim UserName As String 'Current Security User. No reason to surround with ==reserved space== 
        Dim UserPassword As String 'Current Security User
        Dim UseSmartFileList As Boolean
        Dim UseScrollBars As Integer
        Dim UseStandbyMode As Boolean 'When the app has reached the user specified mem limit
        Dim UseStealthMode As Boolean 'Don't display that FL was running after closing files (to the user)
        Dim UseWindowsGlassForForms As Boolean
        Dim TickCount As Integer '02.19.2020
        Dim Version As Integer 'The version setting for PictureDB .used in PasswordDialog
        Dim ViewTrigger As VT

        ''' <summary>
        ''' The messages the file search thread posts to MsgWindow.
        ''' </summary>
        Enum MESSAGE_CONSTS
            SEARCHDONE = SearchThreadClass.MSG_TYPE.TASK_COMPETED
            USERABORT = SearchThreadClass.MSG_TYPE.TASK_ABORTED
            SEARCHUPDATELABEL = SearchThreadClass.MSG_TYPE.TASK_UPDATE
            SEARCHACCEPTFILE = SearchThreadClass.MSG_TYPE.TASK_ADDITEM
        End Enum
    End Structure


    Private Class FL_Event_Item
        Private mChannel As Integer
        Private mEventNo As Integer
        Private mDataPtr As IntPtr

        ReadOnly Property Channel As Integer
            Get
                Return mChannel
            End Get
        End Property

        ReadOnly Property EventNo As Integer
            Get
                Return mEventNo
            End Get
        End Property

        ReadOnly Property DataPtr As IntPtr
            Get
                Return mDataPtr
            End Get
        End Property

        ''' <summary>
        ''' Events 24 and 25 copy 8 bytes from Data, and event 43 copies 24 bytes as three 64-bit
        ''' reads. The copy is made in memory this item allocates, so DataPtr stays readable after
        ''' the caller's buffer is gone. For any other event, or when Data is IntPtr.Zero, DataPtr
        ''' stays IntPtr.Zero.
        ''' </summary>
        Sub New(ChannelNum As Integer, EventNum As Integer, Data As IntPtr)
            mChannel = ChannelNum
            mEventNo = EventNum
            Select Case EventNum
                Case 24, 25
                    If Data <> IntPtr.Zero Then
                        'Convert to a local structure so when we return later, shared memory in original structure is lost
                        mDataPtr = Marshal.AllocHGlobal(8)
                        Marshal.WriteInt64(mDataPtr, 0, Marshal.ReadInt64(Data))
                    End If
                    Exit Select

                Case 43
                    If Data <> IntPtr.Zero Then
                        'Convert to a local structure so when we return later, shared memory in original structure is lost
                        mDataPtr = Marshal.AllocHGlobal(3 * 8)
                        Marshal.WriteInt64(mDataPtr, 0, Marshal.ReadInt64(Data))
                        Marshal.WriteInt64(mDataPtr, 8, Marshal.ReadInt64(Data, 8))
                        Marshal.WriteInt64(mDataPtr, 16, Marshal.ReadInt64(Data, 16))
                    End If

            End Select

        End Sub
    End Class


    Class SplashThread
        Private mbytesToPlay() As Byte

        Sub New(bytesToPlay() As Byte)
            mbytesToPlay = bytesToPlay
        End Sub

        Public Sub Display()
            ' WaitToComplete blocks the calling thread until the sound has finished playing.
            My.Computer.Audio.Play(mbytesToPlay, AudioPlayMode.WaitToComplete)
        End Sub

    End Class

    Public Class List_Item
        Private mFileName As String
        Private mFullPath As String

        Property FileName() As String
            Get
                Return mFileName
            End Get
            Set(ByVal Value As String)
                mFileName = Value
            End Set
        End Property

        Property FullPath() As String
            Get
                Return mFullPath
            End Get
            Set(ByVal Value As String)
                mFullPath = Value
            End Set
        End Property

        ''' <summary>
        ''' FileName is taken from the path only here. Setting FullPath later does not update
        ''' FileName.
        ''' </summary>
        Public Sub New(ByVal FullPath As String)
            mFullPath = FullPath
            mFileName = Path.GetFileName(FullPath)
        End Sub

        ''' <summary>
        ''' List controls that call ToString show only the file name, while FullPath keeps the
        ''' location.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return mFileName
        End Function
    End Class


    Private Sub cmRL_CreateSymbolMenu_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' AndAlso means status 89 is only queried once at least one entity is selected.
            ' Command 211 is sent only when both tests pass, so clicking with nothing selected
            ' does nothing.
            If GetNumSelectedEntities(gChannel) > 0 AndAlso GetFLStatus(gChannel, 89) = 1 Then 'An entity is selected and it is a block
                SendFLCommand(gChannel, eFL_Cmd.RL_CREATE_SYMBOL, 0)
            End If
        Catch ex As Exception
            ' The error is reported and swallowed, so a failed click never reaches the menu's
            ' caller.
            HandleError(True, ex, "", "cmRL_CreateSymbolMenu_Clicked")
        End Try
    End Sub

    ''' <summary>
    ''' Stores line breaks as the token "^R^". Each CR becomes the token and each LF is dropped, so
    ''' CR LF and a lone CR both encode to one token, and a lone LF vanishes. "a" &amp; vbLf &amp;
    ''' "b" encodes to "ab", and decoding cannot bring the break back.
    ''' </summary>
    Public Function EncodeReturns(ByVal InputString As String) As String
        If InputString = "" Then Return ""
        Dim SubString As String
        Dim ReturnString As String = ""
        Dim i As Integer

        Try
            For i = 0 To InputString.Length - 1
                SubString = InputString.Substring(i, 1)
                Select Case SubString
                    Case ControlChars.Cr
                        ReturnString &= "^R^"

                    Case ControlChars.Lf

                    Case Else
                        ReturnString &= SubString
                End Select
            Next
            Return ReturnString
        Catch ex As Exception
            HandleError(True, ex, "", "EncodeReturns")
            ' On an error the caller gets the text encoded up to that point, not the input.
            Return ReturnString
        End Try
    End Function

    ''' <summary>
    ''' Reverses EncodeReturns: each "^R^" becomes a CR LF pair, so "a^R^b" decodes to "a" &amp;
    ''' vbCrLf &amp; "b". Any "^R^" already in the stored text also turns into a line break, because
    ''' the two cannot be told apart.
    ''' </summary>
    Public Function DecodeReturns(ByVal InputString As String) As String
        If InputString = "" Then Return ""
        Dim SubString As String
        Dim ReturnString As String = ""
        Dim i As Integer

        Try
            For i = 0 To InputString.Length - 1
                SubString = InputString.Substring(i, 1)
                Select Case SubString
                    Case "^"
                        ' The length test stops Substring from reading past the end when "^" is in
                        ' the last two characters. "ab^" is 3 long, and at i = 2 the test 5 <= 3
                        ' fails, so the caret is copied as is.
                        If i + 3 <= InputString.Length AndAlso InputString.Substring(i, 3) = "^R^" Then
                            ReturnString &= ControlChars.CrLf
                            ' Skips the "R^" that was just consumed; the loop's own step moves
                            ' past the first caret.
                            i += 2
                        Else
                            ReturnString &= SubString
                        End If
                    Case Else
                        ReturnString &= SubString
                End Select
            Next
            Return ReturnString
        Catch ex As Exception
            HandleError(True, ex, "", "DecodeReturns")
            Return ReturnString
        End Try
    End Function

    ''' <summary>
    ''' Returns 0 when the file cannot be opened, 1 when it can, and 2 when it can only be opened
    ''' with a Professional licence. The checks run in order, so a specific ID must be tested before
    ''' a range that contains it. ID 50 has to come before the "&gt; 43" test, or it would be
    ''' rejected.
    ''' </summary>
    Public Function FLCanHandleThisFile(ByVal FileName As String) As Integer
        'Looks at the FileName extension to see if FL can handle this, by checking with the helper DLL
        Try
            Dim FileID As Integer = IdentifyFileType(FileName)
            If FileID < 1 Then 'We cannot handle this file type
                Return 0
            ElseIf FileID = 19 OrElse FileID = 20 OrElse FileID = 21 Then '3 National Imagery Transmittal Format (NITF) types
                Return 0
            ElseIf (FileID >= 31 AndAlso FileID <= 40) OrElse FileID = 42 OrElse FileID = 43 Then 'We can handle it but need a FL Professional license
                ' IsFLProfessional is an Integer, and any non-zero value counts as true here.
                If FLData.IsFLProfessional Then
                    Return 1
                Else
                    Return 2 'This is the code used to throw error message to Activate Professional
                End If
            ElseIf FileID = 60 Then 'can't handle .dxf
                Return 0
            ElseIf FileID = 50 Then
                Return 1
            ElseIf FileID > 43 Then 'Don't know the filetype
                Return 0
            Else
                Return 1
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "FLCanHandleThisFile")
            ' An error while identifying the type lets the file through as openable instead of
            ' blocking it.
            Return 1
        End Try

    End Function

End Module
