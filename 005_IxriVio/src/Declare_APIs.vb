''' <summary>
''' The engine (flengine.dll, the 64-bit name this process reaches) and the few Windows functions
''' that 005 calls without declaring them elsewhere. Functions that 009/012 declare keep their
''' declaration there: Unicode, with the "W" entry for those that pass text. The others follow
''' FLAPI.cs: plain entry names and ANSI text.
''' </summary>
Module Declare_APIs

    ''' <summary>
    ''' GetFLStatus has only integer parameters, so nothing here depends on ANSI or Unicode
    ''' marshalling.
    ''' </summary>
    Public Declare Function GetFLStatus Lib "flengine.dll" (ByVal Channel As Integer, ByVal Tag As Integer) As Integer
    ''' <summary>
    ''' Param2 is optional, so one-argument commands can leave it out; with only integer parameters,
    ''' the Unicode modifier changes nothing in the marshalling.
    ''' </summary>
    Public Declare Unicode Function SendFLCommand Lib "flengine.dll" Alias "SendFLCommand" (ByVal Channel As Integer, ByVal Param1 As Integer, Optional ByVal Param2 As Integer = 0) As Integer
    ''' <summary>
    ''' StrVal is optional, so callers setting only a flag number can leave it out; the text is
    ''' passed as UTF-16 to the W entry.
    ''' </summary>
    Public Declare Unicode Function SetFLConfig Lib "flengine.dll" Alias "SetFLConfigW" (ByVal Channel As Integer, ByVal IndexNo As Integer, ByVal FlagNo As Integer, Optional ByVal StrVal As String = "") As Integer
    ''' <summary>
    ''' The engine writes the flag back through Flag and the text into StringBuilder, whose capacity
    ''' must cover the answer; GetFLConfigNull can give that length before this call.
    ''' </summary>
    Public Declare Unicode Function GetFLConfig Lib "flengine.dll" Alias "GetFLConfigW" (ByVal Channel As Integer, ByVal Index As Integer, ByRef Flag As Integer, ByVal StringVal As System.Text.StringBuilder) As Integer
    ''' <summary>
    ''' The four Doubles are ByRef, so the engine writes the window's corner coordinates into the
    ''' caller's variables.
    ''' </summary>
    Public Declare Unicode Function GetWindowCoords Lib "flengine.dll" Alias "GetWindowCoords" (ByVal Channel As Integer, ByRef X1 As Double, ByRef Y1 As Double, ByRef X2 As Double, ByRef Y2 As Double) As Integer
    ''' <summary>
    ''' Width and Height come back through the ByRef Doubles.
    ''' </summary>
    Public Declare Unicode Function GetRedSymbolSize Lib "flengine.dll" Alias "GetRedSymbolSizeW" (ByVal Channel As Integer, ByVal SymbolName As String, ByVal SymbolFile As String, ByRef Width As Double, ByRef Height As Double) As Integer
    Public Declare Unicode Function GetCurrentLayoutName Lib "flengine.dll" Alias "GetCurrentLayoutNameW" (ByVal Channel As Integer, ByVal LayoutName As System.Text.StringBuilder) As Integer
    Public Declare Unicode Function GetFirstRedLayerName Lib "flengine.dll" Alias "GetFirstRedLayerNameW" (ByVal Channel As Integer, ByVal LayerName As System.Text.StringBuilder) As Integer
    Public Declare Unicode Function GetNextRedLayerName Lib "flengine.dll" Alias "GetNextRedLayerNameW" (ByVal Channel As Integer, ByVal LayerName As System.Text.StringBuilder) As Integer
    ''' <summary>
    ''' Selected entities are walked with this call first and GetNextSelEntity after it;
    ''' GetNumSelectedEntities gives their count without walking them.
    ''' </summary>
    Public Declare Unicode Function GetFirstSelEntity Lib "flengine.dll" Alias "GetFirstSelEntityW" (ByVal Channel As Integer, ByVal Tag As System.Text.StringBuilder, ByVal Reserved As Integer) As Integer
    Public Declare Unicode Function GetNextSelEntity Lib "flengine.dll" Alias "GetNextSelEntityW" (ByVal Channel As Integer, ByVal Tag As System.Text.StringBuilder, ByVal Reserved As Integer) As Integer
    Public Declare Unicode Function GetNumSelectedEntities Lib "flengine.dll" Alias "GetNumSelectedEntities" (ByVal Channel As Integer) As Integer
    ''' <summary>
    ''' Redline entities are named by a text handle here, while link entities use the Integer handle
    ''' that GetLinkHandle returns and that DeleteLinkEntity takes.
    ''' </summary>
    Public Declare Unicode Function GetRedEntityProperties Lib "flengine.dll" Alias "GetRedEntityPropertiesW" (ByVal Channel As Integer, ByVal Handle As String, ByVal PropIndex As Integer, ByVal PropertyString As System.Text.StringBuilder) As Integer
    Public Declare Unicode Function SetRedEntityProperties Lib "flengine.dll" Alias "SetRedEntityPropertiesW" (ByVal Channel As Integer, ByVal Handle As String, ByVal PropIndex As Integer, ByVal PropertyString As String, ByVal RedrawFlag As Integer) As Integer
    Public Declare Unicode Function GetRedLayerSettings Lib "flengine.dll" Alias "GetRedLayerSettingsW" (ByVal Channel As Integer, ByVal LayerName As String, ByVal PropIndex As Integer, ByVal ValueString As System.Text.StringBuilder) As Integer
    Public Declare Unicode Function GetRedlineGroupProperties Lib "flengine.dll" Alias "GetRedlineGroupPropertiesW" (ByVal Channel As Integer, ByVal GroupName As String, ByVal PropIndex As Integer, ByVal PropertyString As System.Text.StringBuilder) As Integer
    Public Declare Unicode Function DeleteRedEntity Lib "flengine.dll" Alias "DeleteRedEntityW" (ByVal Channel As Integer, ByVal Handle As String, ByVal EraseFlag As Integer) As Integer
    ''' <summary>
    ''' wParam and lParam are IntPtr, so they stay pointer-sized and match a window message's
    ''' parameters in a 64-bit process.
    ''' </summary>
    Public Declare Function PostDrawWndCommand Lib "flengine.dll" (ByVal Channel As Integer, ByVal WinMessage As Integer, ByVal wParam As System.IntPtr, ByVal lParam As System.IntPtr) As Integer

    ''' <summary>
    ''' From here on, declarations have no character-set modifier and marshal strings as ANSI, so
    ''' characters outside the system code page do not pass through unchanged.
    ''' </summary>
    Public Declare Function AddRedlineReference Lib "flengine.dll" (ByVal Channel As Integer, ByVal FileName As String, ByVal CreateFlag As Integer) As Integer
    Public Declare Function BypassContextMenu Lib "flengine.dll" (ByVal Channel As Integer, ByVal MenuIndex As Integer, ByVal YesNo As Integer) As Integer
    Public Declare Function CloseDwgWindow Lib "flengine.dll" (ByVal Channel As Integer) As Integer
    Public Declare Function CloseEmbeddedOverLookWindow Lib "flengine.dll" () As Integer
    ''' <summary>
    ''' The compare result goes to CompareChannel, while the two compared files sit in Channel1 and
    ''' Channel2, so all three channels are separate arguments.
    ''' </summary>
    Public Declare Function CompareFiles Lib "flengine.dll" (ByVal CompareChannel As Integer, ByVal Channel1 As Integer, ByVal Channel2 As Integer, ByVal Color1 As Integer, ByVal Color2 As Integer, ByVal UseDialog As Integer) As Integer
    Public Declare Function DeleteLinkEntity Lib "flengine.dll" (ByVal Channel As Integer, ByVal Handle As Integer, ByVal EraseFlag As Integer) As Integer
    Public Declare Function DrawDwgFile Lib "flengine.dll" (ByVal Channel As Integer, ByVal FileName As String) As Integer
    Public Declare Function DrawThisTempFile Lib "flengine.dll" (ByVal Channel As Integer, ByVal FileName As String) As Integer
    Public Declare Function DuplicateSelectedLinks Lib "flengine.dll" (ByVal Channel As Integer) As Integer
    ''' <summary>
    ''' Position and size are whole pixels, unlike the Double drawing coordinates used by
    ''' GetWindowCoords and PlaceRectangle.
    ''' </summary>
    Public Declare Function DwgWindowSize Lib "flengine.dll" (ByVal Channel As Integer, ByVal X1 As Integer, ByVal Y1 As Integer, ByVal Width As Integer, ByVal Height As Integer) As Integer
    Public Declare Function EmbeddedOverLookChangeChannel Lib "flengine.dll" (ByVal Channel As Integer) As Integer
    ''' <summary>
    ''' The embedded overlook window takes no channel in most of its calls;
    ''' EmbeddedOverLookChangeChannel switches which channel it follows.
    ''' </summary>
    Public Declare Function EmbeddedOverLookWindowSize Lib "flengine.dll" (ByVal Xpos As Integer, ByVal Ypos As Integer, ByVal Width As Integer, ByVal Height As Integer) As Integer
    Public Declare Function EmbeddedOverLookZoomPrevious Lib "flengine.dll" () As Integer
    Public Declare Function EmbeddedOverLookZoomToReticle Lib "flengine.dll" () As Integer
    Public Declare Function EmbeddedOverlookSetReticleStyle Lib "flengine.dll" (ByVal Style As Integer, ByVal FillColor As String, ByVal BorderColor As String) As Integer
    Public Declare Function ExportFile Lib "flengine.dll" (ByVal Channel As Integer, ByVal Drawing As String, ByVal ToDrawing As String) As Integer
    Public Declare Function FLLogin Lib "flengine.dll" (ByVal UserName As System.Text.StringBuilder, ByVal Password As System.Text.StringBuilder, ByVal UseDialog As Integer) As Integer
    Public Declare Function FLSetCursor Lib "flengine.dll" (ByVal Channel As Integer, ByVal CusorIndex As Integer, ByVal CursorFileName As String) As Integer
    Public Declare Function FLSetDialogControlColors Lib "flengine.dll" (ByVal Type As Integer, ByVal SubType As Integer, ByVal Red As Integer, ByVal Green As Integer, ByVal Blue As Integer) As Integer
    ''' <summary>
    ''' StringBuilder parameters are output buffers: the engine fills them, so each must be created
    ''' with enough capacity before the call.
    ''' </summary>
    Public Declare Function GetDwgName Lib "flengine.dll" (ByVal Channel As Integer, ByVal FileName As System.Text.StringBuilder) As Integer
    Public Declare Function GetDwgThumbNail Lib "flengine.dll" (ByVal DrawingFileName As String, ByVal BitmapFileName As String) As Integer
    ''' <summary>
    ''' Each First/Next pair is called First, then Next until it answers that nothing is left; the
    ''' Next calls take only the channel and buffer, so they carry on from the last First call.
    ''' </summary>
    Public Declare Function GetFirstDroppedFile Lib "flengine.dll" (ByVal Channel As Integer, ByVal FileName As System.Text.StringBuilder) As Integer
    Public Declare Function GetFirstLayerConfigName Lib "flengine.dll" (ByVal Channel As Integer, ByVal LayerConfigName As System.Text.StringBuilder) As Integer
    Public Declare Function GetFirstLayerName Lib "flengine.dll" (ByVal Channel As Integer, ByVal LayerName As System.Text.StringBuilder) As Integer
    Public Declare Function GetFirstLayoutName Lib "flengine.dll" (ByVal Channel As Integer, ByVal LayoutName As System.Text.StringBuilder) As Integer
    ''' <summary>
    ''' The drawing file is given only to GetFirstRasterReference; GetNextRasterReference continues
    ''' from it, and GetFirstRedlineReference and GetFirstXrefBlock work the same way with their
    ''' file arguments.
    ''' </summary>
    Public Declare Function GetFirstRasterReference Lib "flengine.dll" (ByVal Channel As Integer, ByVal DrawingFileName As String, ByVal RasterFileName As System.Text.StringBuilder) As Integer
    Public Declare Function GetFirstRedFontStyleName Lib "flengine.dll" (ByVal Channel As Integer, ByVal FontStyleName As System.Text.StringBuilder) As Integer
    Public Declare Function GetFirstRedLineStyleName Lib "flengine.dll" (ByVal Channel As Integer, ByVal LineStyleName As System.Text.StringBuilder) As Integer
    Public Declare Function GetFirstRedlineReference Lib "flengine.dll" (ByVal Channel As Integer, ByVal RedlineFileName As String, ByVal ReferenceFileName As System.Text.StringBuilder) As Integer
    Public Declare Function GetFirstViewName Lib "flengine.dll" (ByVal Channel As Integer, ByVal ViewName As System.Text.StringBuilder) As Integer
    Public Declare Function GetFirstXrefBlock Lib "flengine.dll" (ByVal Channel As Integer, ByVal FileName As String, ByVal BlockName As System.Text.StringBuilder) As Integer
    ''' <summary>
    ''' This call takes no channel; Section, Path and GetFromINI choose where the value is read, and
    ''' DefaultStr is what the buffer receives when no entry is found.
    ''' </summary>
    Public Declare Function GetGalriNexINIEntry Lib "flengine.dll" (ByVal Tag As String, ByVal Value As System.Text.StringBuilder, ByVal DefaultStr As String, ByVal Section As String, ByVal Path As String, ByVal GetFromINI As Integer) As Integer
    Public Declare Function GetLayerAttributes Lib "flengine.dll" (ByVal Channel As Integer, ByVal LayerName As String, ByVal Attrib As Integer) As Integer
    ''' <summary>
    ''' LinkHandle is the Integer that GetLinkHandle returns, and DataType picks which piece of the
    ''' link's data is written into DataString.
    ''' </summary>
    Public Declare Function GetLinkData Lib "flengine.dll" (ByVal Channel As Integer, ByVal LinkHandle As Integer, ByVal DataType As Integer, ByVal DataString As System.Text.StringBuilder) As Integer
    Public Declare Function GetLinkHandle Lib "flengine.dll" (ByVal Channel As Integer) As Integer
    Public Declare Function GetLinkString Lib "flengine.dll" (ByVal Channel As Integer, ByVal LinkString As System.Text.StringBuilder) As Integer
    Public Declare Function GetNamedViewInfoByTag Lib "flengine.dll" (ByVal Channel As Integer, ByVal ViewName As String, ByVal Tag As String, ByVal Value As System.Text.StringBuilder) As Integer
    Public Declare Function GetNextDroppedFile Lib "flengine.dll" (ByVal Channel As Integer, ByVal FileName As System.Text.StringBuilder) As Integer
    Public Declare Function GetNextLayerConfigName Lib "flengine.dll" (ByVal Channel As Integer, ByVal LayerConfigName As System.Text.StringBuilder) As Integer
    Public Declare Function GetNextLayerName Lib "flengine.dll" (ByVal Channel As Integer, ByVal LayerName As System.Text.StringBuilder) As Integer
    Public Declare Function GetNextLayoutName Lib "flengine.dll" (ByVal Channel As Integer, ByVal LayoutName As System.Text.StringBuilder) As Integer
    Public Declare Function GetNextRasterReference Lib "flengine.dll" (ByVal Channel As Integer, ByVal RasterFileName As System.Text.StringBuilder) As Integer
    Public Declare Function GetNextRedFontStyleName Lib "flengine.dll" (ByVal Channel As Integer, ByVal FontStyleName As System.Text.StringBuilder) As Integer
    Public Declare Function GetNextRedLineStyleName Lib "flengine.dll" (ByVal Channel As Integer, ByVal LineStyleName As System.Text.StringBuilder) As Integer
    Public Declare Function GetNextRedlineReference Lib "flengine.dll" (ByVal Channel As Integer, ByVal ReferenceFileName As System.Text.StringBuilder) As Integer
    Public Declare Function GetNextViewName Lib "flengine.dll" (ByVal Channel As Integer, ByVal ViewName As System.Text.StringBuilder) As Integer
    Public Declare Function GetNextXrefBlock Lib "flengine.dll" (ByVal Channel As Integer, ByVal BlockName As System.Text.StringBuilder) As Integer
    Public Declare Function GetRedlineFileStatus Lib "flengine.dll" (ByVal Channel As Integer, ByVal FileName As String, ByVal Index As Integer, ByVal Reserved As String) As Integer
    Public Declare Function GetRedlinePath Lib "flengine.dll" (ByVal Channel As Integer, ByVal RedlinePath As System.Text.StringBuilder) As Integer
    Public Declare Function GetUser Lib "flengine.dll" (ByVal UserName As System.Text.StringBuilder, ByVal Password As System.Text.StringBuilder) As Integer
    Public Declare Function IdentifyFileType Lib "flengine.dll" (ByVal FileName As String) As Integer
    Public Declare Function InsertRedSymbol Lib "flengine.dll" (ByVal Channel As Integer, ByVal Tag As String, ByVal SymbolName As String, ByVal SymbolScale As Double, ByVal ColorIndexOrRGB As String, ByVal Rotation As Double, ByVal OverwritePriority As Integer) As Integer
    ''' <summary>
    ''' The buffer's length travels in strlen, so pass the StringBuilder's capacity there.
    ''' </summary>
    Public Declare Function LinkHistoryGetFirst Lib "flengine.dll" (ByVal Channel As Integer, ByVal FileName As System.Text.StringBuilder, ByVal strlen As Integer) As Integer
    Public Declare Function LinkHistoryGetNext Lib "flengine.dll" (ByVal Channel As Integer, ByVal FileName As System.Text.StringBuilder, ByVal strlen As Integer) As Integer
    Public Declare Function MouseClickAction Lib "flengine.dll" (ByVal Channel As Integer, ByVal MouseButtonNum As Integer, ByVal TypeAction As Integer, ByVal SubAction As Integer, ByVal ThirdParam As Integer, ByVal MenuString As String) As Integer
    Public Declare Function MoveSelectedLinks Lib "flengine.dll" (ByVal Channel As Integer) As Integer
    Public Declare Function MoveSelectedRedlineEntities Lib "flengine.dll" (ByVal Channel As Integer) As Integer
    ''' <summary>
    ''' The drawing window handle comes back as an IntPtr, pointer-sized, whereas
    ''' OpenEmbeddedOverLookWindow answers a plain Integer.
    ''' </summary>
    Public Declare Function OpenDwgWindow Lib "flengine.dll" (ByVal hParent As IntPtr, ByVal Channel As Integer, ByVal Xpos As Integer, ByVal Ypos As Integer, ByVal Width As Integer, ByVal Height As Integer) As IntPtr
    Public Declare Function OpenEmbeddedOverLookWindow Lib "flengine.dll" (ByVal hParent As IntPtr, ByVal Channel As Integer, ByVal Xpos As Integer, ByVal Ypos As Integer, ByVal Width As Integer, ByVal Height As Integer) As Integer
    ''' <summary>
    ''' The corners are Doubles in drawing coordinates, the same kind GetWindowCoords gives back.
    ''' </summary>
    Public Declare Function PlaceRectangle Lib "flengine.dll" (ByVal Channel As Integer, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal Color As Integer) As Integer
    Public Declare Function PrintFile Lib "flengine.dll" (ByVal Channel As Integer, ByVal FileName As String, ByVal UseDialog As Integer) As Integer
    Public Declare Function RemoveRedlineReference Lib "flengine.dll" (ByVal Channel As Integer, ByVal FileName As String, ByVal DeleteFlag As Integer) As Integer
    Public Declare Function SaveCurrentLayerConfig Lib "flengine.dll" (ByVal Channel As Integer, ByVal ConfigName As String) As Integer
    Public Declare Function SaveRedlineReferencesToFile Lib "flengine.dll" (ByVal Channel As Integer) As Integer
    Public Declare Function SetActiveLayout Lib "flengine.dll" (ByVal Channel As Integer, ByVal LayoutName As String, ByVal ApplyToCurrentFile As Integer) As Integer
    ''' <summary>
    ''' A delegate passed to native code becomes a function pointer; the caller must keep a
    ''' reference to it for as long as the engine may call it, or the garbage collector can reclaim
    ''' it.
    ''' </summary>
    Public Declare Function SetCoordsCallBack Lib "flengine.dll" (ByVal Channel As Integer, ByVal Address As CoordsCallBack) As Integer
    ''' <summary>
    ''' The same delegate lifetime rule as for SetCoordsCallBack applies to the event callback.
    ''' </summary>
    Public Declare Function SetEventCallBackEx Lib "flengine.dll" (ByVal Channel As Integer, ByVal Address As EventCallBackEx) As Integer
    Public Declare Function SetLayerAttributes Lib "flengine.dll" (ByVal Channel As Integer, ByVal LayerName As String, ByVal Visible As Integer, ByVal ColorIndex As Integer) As Integer
    Public Declare Function SetPageNumber Lib "flengine.dll" (ByVal Channel As Integer, ByVal PageNumber As Integer) As Integer
    ''' <summary>
    ''' Unlike GetRedlineFileStatus, the value to set goes in PropertyValue, and Reserved is still a
    ''' string.
    ''' </summary>
    Public Declare Function SetRedlineFileStatus Lib "flengine.dll" (ByVal Channel As Integer, ByVal FileName As String, ByVal PropertyIndex As Integer, ByVal PropertyValue As Integer, ByVal Reserved As String) As Integer
    Public Declare Function StopDrawing Lib "flengine.dll" (ByVal Channel As Integer) As Integer
    Public Declare Function TogglePrintText Lib "flengine.dll" (ByVal Channel As Integer, ByVal Mode As Integer) As Integer
    Public Declare Function ViewStoredView Lib "flengine.dll" (ByVal Channel As Integer, ByVal ViewName As String) As Integer

    'Declared in no part: signatures from the calls
    Public Declare Function HasRight Lib "flengine.dll" (ByVal RightIndex As Integer) As Integer
    ''' <summary>
    ''' SetRight pairs with HasRight: both take the same right index, and SetRight adds a value to
    ''' set.
    ''' </summary>
    Public Declare Function SetRight Lib "flengine.dll" (ByVal RightIndex As Integer, ByVal Value As Integer) As Integer
    Public Declare Function GetBuildType Lib "flengine.dll" () As Integer
    ''' <summary>
    ''' GetFLConfig without a buffer: answers the length of the text the entry (for 66, the print
    ''' stamp in slot Flag) holds.
    ''' </summary>
    Public Declare Function GetFLConfigNull Lib "flengine.dll" (ByVal Channel As Integer, ByVal Index As Integer, ByVal Flag As Integer, ByVal Reserved As Integer) As Integer
    ''' <summary>
    ''' The parent handle is an IntPtr, so a form's Handle can be passed as it is.
    ''' </summary>
    Public Declare Function ShowVersions Lib "flengine.dll" (ByVal hWndParent As IntPtr) As Integer
    Public Declare Function FLSetDebugLoggingMode Lib "flengine.dll" (ByVal Mode As Integer) As Integer
    Public Declare Function ChangePassword Lib "flengine.dll" () As Integer
    Public Declare Function DuplicateSelectedRedlineEntities Lib "flengine.dll" (ByVal Channel As Integer) As Integer
    ''' <summary>
    ''' Subject and Description are ANSI text passed with the channel and the output FileName.
    ''' </summary>
    Public Declare Function WriteProblemReport Lib "flengine.dll" (ByVal Channel As Integer, ByVal FileName As String, ByVal Subject As String, ByVal Description As String) As Integer
    Public Declare Function FLColorTest Lib "flengine.dll" (ByVal hWndParent As IntPtr) As Integer

    'Windows
    Public Declare Function LoadLibrary Lib "kernel32" Alias "LoadLibraryA" (ByVal FLLib As String) As IntPtr
    ''' <summary>
    ''' Each handle from LoadLibrary needs a matching FreeLibrary call; Windows counts loads, and
    ''' the module stays mapped until the count reaches zero.
    ''' </summary>
    Public Declare Function FreeLibrary Lib "kernel32" (ByVal LibHandle As IntPtr) As Integer
    ''' <summary>
    ''' GetParent answers IntPtr.Zero when the window has no parent or owner, or when the handle is
    ''' invalid.
    ''' </summary>
    Public Declare Function GetParent Lib "user32.dll" (ByVal hWnd As IntPtr) As IntPtr
    ''' <summary>
    ''' DeleteObject releases a GDI object such as a bitmap handle and answers nonzero on success;
    ''' without it, each handle stays allocated until the process ends.
    ''' </summary>
    Public Declare Function DeleteObject Lib "gdi32.dll" (ByVal hObject As IntPtr) As Integer

End Module
