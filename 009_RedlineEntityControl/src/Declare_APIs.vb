''' <summary>
''' Wraps one native drawing engine library and one tools library behind plain VB functions, so
''' callers use a single name whichever build of those libraries is in use. Each engine or tools
''' entry point is declared twice, once against the 32-bit file and once against the 64-bit file,
''' and a wrapper with the bare name reads the shared Is64Bit flag on every call to choose one. A
''' Declare binds its library only when first called, so the build that is never chosen need not be
''' present on disk. Windows system calls are declared once, since their DLL names are the same in
''' both bitnesses. Is64Bit must be set before the first wrapper call and must agree with the
''' running process.
''' </summary>
Module Declare_APIs

    ''' <summary>
    ''' Shared switch read by every wrapper below. It starts False, so all calls go to the 32-bit
    ''' files until something sets it. If it disagrees with the process bitness, the first call
    ''' loads a DLL of the wrong bitness and throws BadImageFormatException. Nothing here guards
    ''' concurrent writes, so set it once at startup.
    ''' </summary>
    Public Is64Bit As Boolean = False
    '-------------------------------------------User Declare Functions---------------------------------------
    Public Declare Unicode Function CreateRedLayer_32 Lib "fleng32.dll" Alias "CreateRedLayerW" (ByVal Channel As Integer, ByVal LayerName As String, ByVal VisibleFlag As Integer, ByVal Color As Integer) As Integer
    Public Declare Unicode Function CreateRedLayer_64 Lib "flengine.dll" Alias "CreateRedLayerW" (ByVal Channel As Integer, ByVal LayerName As String, ByVal VisibleFlag As Integer, ByVal Color As Integer) As Integer
    ''' <summary>
    ''' With Is64Bit True, CreateRedLayer(1, name, 1, 0) calls CreateRedLayer_64, which loads
    ''' flengine.dll on first use and calls CreateRedLayerW. With it False, the same call goes to
    ''' fleng32.dll. Assigning to the function name sets the return value, so the native result
    ''' comes back unchanged.
    ''' </summary>
    Public Function CreateRedLayer(ByVal Channel As Integer, ByVal LayerName As String, ByVal VisibleFlag As Integer, ByVal Color As Integer) As Integer
        If Is64Bit Then
            CreateRedLayer = CreateRedLayer_64(Channel, LayerName, VisibleFlag, Color)
        Else
            CreateRedLayer = CreateRedLayer_32(Channel, LayerName, VisibleFlag, Color)
        End If
    End Function

    ''' <summary>
    ''' All three strings go in as UTF-16. The two reserved integers are forwarded exactly as the
    ''' caller gives them, because the wrapper adds no defaults.
    ''' </summary>
    Public Declare Unicode Function CreateRedlineGroup_32 Lib "fleng32.dll" Alias "CreateRedlineGroupW" (ByVal Channel As Integer, ByVal GroupName As String, ByVal UserName As String, ByVal Comment As String, ByVal Reserved1 As Integer, ByVal Reserved2 As Integer) As Integer
    Public Declare Unicode Function CreateRedlineGroup_64 Lib "flengine.dll" Alias "CreateRedlineGroupW" (ByVal Channel As Integer, ByVal GroupName As String, ByVal UserName As String, ByVal Comment As String, ByVal Reserved1 As Integer, ByVal Reserved2 As Integer) As Integer
    ''' <summary>
    ''' Like every wrapper in this module, it adds no checks and no error translation. A missing DLL
    ''' surfaces as DllNotFoundException, and a missing export surfaces as
    ''' EntryPointNotFoundException, thrown at this call.
    ''' </summary>
    Public Function CreateRedlineGroup(ByVal Channel As Integer, ByVal GroupName As String, ByVal UserName As String, ByVal Comment As String, ByVal Reserved1 As Integer, ByVal Reserved2 As Integer) As Integer
        If Is64Bit Then
            CreateRedlineGroup = CreateRedlineGroup_64(Channel, GroupName, UserName, Comment, Reserved1, Reserved2)
        Else
            CreateRedlineGroup = CreateRedlineGroup_32(Channel, GroupName, UserName, Comment, Reserved1, Reserved2)
        End If
    End Function

    ''' <summary>
    ''' Entities are addressed by a string Handle, while Channel stays an Integer in every engine
    ''' call. EraseFlag is forwarded as a plain number.
    ''' </summary>
    Public Declare Unicode Function DeleteRedEntity_32 Lib "fleng32.dll" Alias "DeleteRedEntityW" (ByVal Channel As Integer, ByVal Handle As String, ByVal EraseFlag As Integer) As Integer
    Public Declare Unicode Function DeleteRedEntity_64 Lib "flengine.dll" Alias "DeleteRedEntityW" (ByVal Channel As Integer, ByVal Handle As String, ByVal EraseFlag As Integer) As Integer
    Public Function DeleteRedEntity(ByVal Channel As Integer, ByVal Handle As String, ByVal EraseFlag As Integer) As Integer
        If Is64Bit Then
            DeleteRedEntity = DeleteRedEntity_64(Channel, Handle, EraseFlag)
        Else
            DeleteRedEntity = DeleteRedEntity_32(Channel, Handle, EraseFlag)
        End If
    End Function

    ''' <summary>
    ''' IncludeEntitiesInGroup and RedrawNow are Integers, not Booleans, so the exact numeric value
    ''' the caller passes is what reaches the native side.
    ''' </summary>
    Public Declare Unicode Function DeleteRedlineGroup_32 Lib "fleng32.dll" Alias "DeleteRedlineGroupW" (ByVal Channel As Integer, ByVal GroupName As String, ByVal IncludeEntitiesInGroup As Integer, ByVal RedrawNow As Integer) As Integer
    Public Declare Unicode Function DeleteRedlineGroup_64 Lib "flengine.dll" Alias "DeleteRedlineGroupW" (ByVal Channel As Integer, ByVal GroupName As String, ByVal IncludeEntitiesInGroup As Integer, ByVal RedrawNow As Integer) As Integer
    Public Function DeleteRedlineGroup(ByVal Channel As Integer, ByVal GroupName As String, ByVal IncludeEntitiesInGroup As Integer, ByVal RedrawNow As Integer) As Integer
        If Is64Bit Then
            DeleteRedlineGroup = DeleteRedlineGroup_64(Channel, GroupName, IncludeEntitiesInGroup, RedrawNow)
        Else
            DeleteRedlineGroup = DeleteRedlineGroup_32(Channel, GroupName, IncludeEntitiesInGroup, RedrawNow)
        End If
    End Function

    ''' <summary>
    ''' Tag, EntityType and EntityName are StringBuilders so the native code can write into them.
    ''' The marshaller sizes each native buffer from the builder's Capacity, so the caller must
    ''' create each one with room for the longest expected text before the call.
    ''' </summary>
    Public Declare Unicode Function FindFirstTagTypeAndName_32 Lib "fleng32.dll" Alias "FindFirstTagTypeAndNameW" (ByVal Channel As Integer, ByVal Tag As Text.StringBuilder, ByVal EntityType As Text.StringBuilder, ByVal EntityName As Text.StringBuilder) As Integer
    Public Declare Unicode Function FindFirstTagTypeAndName_64 Lib "flengine.dll" Alias "FindFirstTagTypeAndNameW" (ByVal Channel As Integer, ByVal Tag As Text.StringBuilder, ByVal EntityType As Text.StringBuilder, ByVal EntityName As Text.StringBuilder) As Integer
    ''' <summary>
    ''' The three builders are passed through by reference to the same objects, so text written by
    ''' the native call is visible in the caller's instances afterwards.
    ''' </summary>
    Public Function FindFirstTagTypeAndName(ByVal Channel As Integer, ByVal Tag As Text.StringBuilder, ByVal EntityType As Text.StringBuilder, ByVal EntityName As Text.StringBuilder) As Integer
        If Is64Bit Then
            FindFirstTagTypeAndName = FindFirstTagTypeAndName_64(Channel, Tag, EntityType, EntityName)
        Else
            FindFirstTagTypeAndName = FindFirstTagTypeAndName_32(Channel, Tag, EntityType, EntityName)
        End If
    End Function

    ''' <summary>
    ''' Same signature as the First variant. This module keeps no state between the two calls, so
    ''' any position in the sequence is held by the native library for the given Channel.
    ''' </summary>
    Public Declare Unicode Function FindNextTagTypeAndName_32 Lib "fleng32.dll" Alias "FindNextTagTypeAndNameW" (ByVal Channel As Integer, ByVal Tag As Text.StringBuilder, ByVal EntityType As Text.StringBuilder, ByVal EntityName As Text.StringBuilder) As Integer
    Public Declare Unicode Function FindNextTagTypeAndName_64 Lib "flengine.dll" Alias "FindNextTagTypeAndNameW" (ByVal Channel As Integer, ByVal Tag As Text.StringBuilder, ByVal EntityType As Text.StringBuilder, ByVal EntityName As Text.StringBuilder) As Integer
    Public Function FindNextTagTypeAndName(ByVal Channel As Integer, ByVal Tag As Text.StringBuilder, ByVal EntityType As Text.StringBuilder, ByVal EntityName As Text.StringBuilder) As Integer
        If Is64Bit Then
            FindNextTagTypeAndName = FindNextTagTypeAndName_64(Channel, Tag, EntityType, EntityName)
        Else
            FindNextTagTypeAndName = FindNextTagTypeAndName_32(Channel, Tag, EntityType, EntityName)
        End If
    End Function

    ''' <summary>
    ''' Here Tag is an input String, unlike the StringBuilder output buffers of the find calls. The
    ''' two colors and the duration are forwarded as plain Integers.
    ''' </summary>
    Public Declare Unicode Function FlashRedEntByTag_32 Lib "fleng32.dll" Alias "FlashRedEntByTagW" (ByVal Channel As Integer, ByVal Tag As String, ByVal Fcolor As Integer, ByVal Bcolor As Integer, ByVal Duration As Integer) As Integer
    Public Declare Unicode Function FlashRedEntByTag_64 Lib "flengine.dll" Alias "FlashRedEntByTagW" (ByVal Channel As Integer, ByVal Tag As String, ByVal Fcolor As Integer, ByVal Bcolor As Integer, ByVal Duration As Integer) As Integer
    Public Function FlashRedEntByTag(ByVal Channel As Integer, ByVal Tag As String, ByVal Fcolor As Integer, ByVal Bcolor As Integer, ByVal Duration As Integer) As Integer
        If Is64Bit Then
            FlashRedEntByTag = FlashRedEntByTag_64(Channel, Tag, Fcolor, Bcolor, Duration)
        Else
            FlashRedEntByTag = FlashRedEntByTag_32(Channel, Tag, Fcolor, Bcolor, Duration)
        End If
    End Function

    ''' <summary>
    ''' LayoutName is an output buffer, so its Capacity must be set before the call, as with every
    ''' StringBuilder argument in this module.
    ''' </summary>
    Public Declare Unicode Function GetCurrentLayoutName_32 Lib "fleng32.dll" Alias "GetCurrentLayoutNameW" (ByVal Channel As Integer, ByVal LayoutName As Text.StringBuilder) As Integer
    Public Declare Unicode Function GetCurrentLayoutName_64 Lib "flengine.dll" Alias "GetCurrentLayoutNameW" (ByVal Channel As Integer, ByVal LayoutName As Text.StringBuilder) As Integer
    Public Function GetCurrentLayoutName(ByVal Channel As Integer, ByVal LayoutName As Text.StringBuilder) As Integer
        If Is64Bit Then
            GetCurrentLayoutName = GetCurrentLayoutName_64(Channel, LayoutName)
        Else
            GetCurrentLayoutName = GetCurrentLayoutName_32(Channel, LayoutName)
        End If
    End Function

    ''' <summary>
    ''' Paired by name with GetNextRedLayerName, which has the same signature. Both fill the
    ''' caller's buffer, and the returned Integer is passed back untouched.
    ''' </summary>
    Public Declare Unicode Function GetFirstRedLayerName_32 Lib "fleng32.dll" Alias "GetFirstRedLayerNameW" (ByVal Channel As Integer, ByVal LayerName As Text.StringBuilder) As Integer
    Public Declare Unicode Function GetFirstRedLayerName_64 Lib "flengine.dll" Alias "GetFirstRedLayerNameW" (ByVal Channel As Integer, ByVal LayerName As Text.StringBuilder) As Integer
    Public Function GetFirstRedLayerName(ByVal Channel As Integer, ByVal LayerName As Text.StringBuilder) As Integer
        If Is64Bit Then
            GetFirstRedLayerName = GetFirstRedLayerName_64(Channel, LayerName)
        Else
            GetFirstRedLayerName = GetFirstRedLayerName_32(Channel, LayerName)
        End If
    End Function

    ''' <summary>
    ''' Follows the same first/next shape as the layer-name calls. The group name is written into
    ''' the caller's StringBuilder rather than returned as a String.
    ''' </summary>
    Public Declare Unicode Function GetFirstRedlineGroup_32 Lib "fleng32.dll" Alias "GetFirstRedlineGroupW" (ByVal Channel As Integer, ByVal GroupName As Text.StringBuilder) As Integer
    Public Declare Unicode Function GetFirstRedlineGroup_64 Lib "flengine.dll" Alias "GetFirstRedlineGroupW" (ByVal Channel As Integer, ByVal GroupName As Text.StringBuilder) As Integer
    Public Function GetFirstRedlineGroup(ByVal Channel As Integer, ByVal GroupName As Text.StringBuilder) As Integer
        If Is64Bit Then
            GetFirstRedlineGroup = GetFirstRedlineGroup_64(Channel, GroupName)
        Else
            GetFirstRedlineGroup = GetFirstRedlineGroup_32(Channel, GroupName)
        End If
    End Function

    ''' <summary>
    ''' Tag is an output buffer. Reserved is forwarded as given, and the wrapper does not default
    ''' it.
    ''' </summary>
    Public Declare Unicode Function GetFirstSelEntity_32 Lib "fleng32.dll" Alias "GetFirstSelEntityW" (ByVal Channel As Integer, ByVal Tag As Text.StringBuilder, ByVal Reserved As Integer) As Integer
    Public Declare Unicode Function GetFirstSelEntity_64 Lib "flengine.dll" Alias "GetFirstSelEntityW" (ByVal Channel As Integer, ByVal Tag As Text.StringBuilder, ByVal Reserved As Integer) As Integer
    Public Function GetFirstSelEntity(ByVal Channel As Integer, ByVal Tag As Text.StringBuilder, ByVal Reserved As Integer) As Integer
        If Is64Bit Then
            GetFirstSelEntity = GetFirstSelEntity_64(Channel, Tag, Reserved)
        Else
            GetFirstSelEntity = GetFirstSelEntity_32(Channel, Tag, Reserved)
        End If
    End Function

    ''' <summary>
    ''' Declared without Unicode, which has no effect here because there are no string arguments.
    ''' Tag is an Integer here, unlike the string tags the entity calls take.
    ''' </summary>
    Public Declare Function GetFLStatus_32 Lib "fleng32.dll" Alias "GetFLStatus" (ByVal Channel As Integer, ByVal Tag As Integer) As Integer
    Public Declare Function GetFLStatus_64 Lib "flengine.dll" Alias "GetFLStatus" (ByVal Channel As Integer, ByVal Tag As Integer) As Integer
    Public Function GetFLStatus(ByVal Channel As Integer, ByVal Tag As Integer) As Integer
        If Is64Bit Then
            GetFLStatus = GetFLStatus_64(Channel, Tag)
        Else
            GetFLStatus = GetFLStatus_32(Channel, Tag)
        End If
    End Function

    ''' <summary>
    ''' Same buffer rule as GetFirstRedLayerName: the caller's StringBuilder needs enough Capacity
    ''' before each call, not just the first.
    ''' </summary>
    Public Declare Unicode Function GetNextRedLayerName_32 Lib "fleng32.dll" Alias "GetNextRedLayerNameW" (ByVal Channel As Integer, ByVal LayerName As Text.StringBuilder) As Integer
    Public Declare Unicode Function GetNextRedLayerName_64 Lib "flengine.dll" Alias "GetNextRedLayerNameW" (ByVal Channel As Integer, ByVal LayerName As Text.StringBuilder) As Integer
    Public Function GetNextRedLayerName(ByVal Channel As Integer, ByVal LayerName As Text.StringBuilder) As Integer
        If Is64Bit Then
            GetNextRedLayerName = GetNextRedLayerName_64(Channel, LayerName)
        Else
            GetNextRedLayerName = GetNextRedLayerName_32(Channel, LayerName)
        End If
    End Function

    ''' <summary>
    ''' Matches GetFirstRedlineGroup's signature, so one StringBuilder can be reused across the
    ''' first call and every following call.
    ''' </summary>
    Public Declare Unicode Function GetNextRedlineGroup_32 Lib "fleng32.dll" Alias "GetNextRedlineGroupW" (ByVal Channel As Integer, ByVal GroupName As Text.StringBuilder) As Integer
    Public Declare Unicode Function GetNextRedlineGroup_64 Lib "flengine.dll" Alias "GetNextRedlineGroupW" (ByVal Channel As Integer, ByVal GroupName As Text.StringBuilder) As Integer
    Public Function GetNextRedlineGroup(ByVal Channel As Integer, ByVal GroupName As Text.StringBuilder) As Integer
        If Is64Bit Then
            GetNextRedlineGroup = GetNextRedlineGroup_64(Channel, GroupName)
        Else
            GetNextRedlineGroup = GetNextRedlineGroup_32(Channel, GroupName)
        End If
    End Function

    ''' <summary>
    ''' Mirrors GetFirstSelEntity, including the Reserved argument. Any position in the sequence is
    ''' held natively per Channel.
    ''' </summary>
    Public Declare Unicode Function GetNextSelEntity_32 Lib "fleng32.dll" Alias "GetNextSelEntityW" (ByVal Channel As Integer, ByVal Tag As Text.StringBuilder, ByVal Reserved As Integer) As Integer
    Public Declare Unicode Function GetNextSelEntity_64 Lib "flengine.dll" Alias "GetNextSelEntityW" (ByVal Channel As Integer, ByVal Tag As Text.StringBuilder, ByVal Reserved As Integer) As Integer
    Public Function GetNextSelEntity(ByVal Channel As Integer, ByVal Tag As Text.StringBuilder, ByVal Reserved As Integer) As Integer
        If Is64Bit Then
            GetNextSelEntity = GetNextSelEntity_64(Channel, Tag, Reserved)
        Else
            GetNextSelEntity = GetNextSelEntity_32(Channel, Tag, Reserved)
        End If
    End Function

    ''' <summary>
    ''' Takes only the Channel and passes the native Integer result straight back.
    ''' </summary>
    Public Declare Unicode Function GetNumSelectedEntities_32 Lib "fleng32.dll" Alias "GetNumSelectedEntities" (ByVal Channel As Integer) As Integer
    Public Declare Unicode Function GetNumSelectedEntities_64 Lib "flengine.dll" Alias "GetNumSelectedEntities" (ByVal Channel As Integer) As Integer
    Public Function GetNumSelectedEntities(ByVal Channel As Integer) As Integer
        If Is64Bit Then
            GetNumSelectedEntities = GetNumSelectedEntities_64(Channel)
        Else
            GetNumSelectedEntities = GetNumSelectedEntities_32(Channel)
        End If
    End Function

    ''' <summary>
    ''' Handle and PropIndex go in as values, and the result comes back as text in PropertyString.
    ''' Any numeric value must therefore be parsed by the caller.
    ''' </summary>
    Public Declare Unicode Function GetRedEntityProperties_32 Lib "fleng32.dll" Alias "GetRedEntityPropertiesW" (ByVal Channel As Integer, ByVal Handle As String, ByVal PropIndex As Integer, ByVal PropertyString As Text.StringBuilder) As Integer
    Public Declare Unicode Function GetRedEntityProperties_64 Lib "flengine.dll" Alias "GetRedEntityPropertiesW" (ByVal Channel As Integer, ByVal Handle As String, ByVal PropIndex As Integer, ByVal PropertyString As Text.StringBuilder) As Integer
    Public Function GetRedEntityProperties(ByVal Channel As Integer, ByVal Handle As String, ByVal PropIndex As Integer, ByVal PropertyString As Text.StringBuilder) As Integer
        If Is64Bit Then
            GetRedEntityProperties = GetRedEntityProperties_64(Channel, Handle, PropIndex, PropertyString)
        Else
            GetRedEntityProperties = GetRedEntityProperties_32(Channel, Handle, PropIndex, PropertyString)
        End If
    End Function

    ''' <summary>
    ''' Same shape as GetRedEntityProperties, except that the layer is named by LayerName instead of
    ''' an entity Handle.
    ''' </summary>
    Public Declare Unicode Function GetRedLayerSettings_32 Lib "fleng32.dll" Alias "GetRedLayerSettingsW" (ByVal Channel As Integer, ByVal LayerName As String, ByVal PropIndex As Integer, ByVal ValueString As Text.StringBuilder) As Integer
    Public Declare Unicode Function GetRedLayerSettings_64 Lib "flengine.dll" Alias "GetRedLayerSettingsW" (ByVal Channel As Integer, ByVal LayerName As String, ByVal PropIndex As Integer, ByVal ValueString As Text.StringBuilder) As Integer
    Public Function GetRedLayerSettings(ByVal Channel As Integer, ByVal LayerName As String, ByVal PropIndex As Integer, ByVal ValueString As Text.StringBuilder) As Integer
        If Is64Bit Then
            GetRedLayerSettings = GetRedLayerSettings_64(Channel, LayerName, PropIndex, ValueString)
        Else
            GetRedLayerSettings = GetRedLayerSettings_32(Channel, LayerName, PropIndex, ValueString)
        End If
    End Function

    ''' <summary>
    ''' Groups are addressed by name in both the Get and Set property calls. GroupName is input
    ''' only, and PropertyString receives the result.
    ''' </summary>
    Public Declare Unicode Function GetRedlineGroupProperties_32 Lib "fleng32.dll" Alias "GetRedlineGroupPropertiesW" (ByVal Channel As Integer, ByVal GroupName As String, ByVal PropIndex As Integer, ByVal PropertyString As Text.StringBuilder) As Integer
    Public Declare Unicode Function GetRedlineGroupProperties_64 Lib "flengine.dll" Alias "GetRedlineGroupPropertiesW" (ByVal Channel As Integer, ByVal GroupName As String, ByVal PropIndex As Integer, ByVal PropertyString As Text.StringBuilder) As Integer
    Public Function GetRedlineGroupProperties(ByVal Channel As Integer, ByVal GroupName As String, ByVal PropIndex As Integer, ByVal PropertyString As Text.StringBuilder) As Integer
        If Is64Bit Then
            GetRedlineGroupProperties = GetRedlineGroupProperties_64(Channel, GroupName, PropIndex, PropertyString)
        Else
            GetRedlineGroupProperties = GetRedlineGroupProperties_32(Channel, GroupName, PropIndex, PropertyString)
        End If
    End Function

    ''' <summary>
    ''' Pairs with LoadLibrary below. Each successful LoadLibrary raises the module's reference
    ''' count, each FreeLibrary on the returned handle lowers it, and the module unloads only when
    ''' the count reaches zero.
    ''' </summary>
    Public Declare Function FreeLibrary Lib "kernel32" (ByVal LibHandle As IntPtr) As Integer
    ''' <summary>
    ''' Returns IntPtr.Zero when the file can't be loaded. The handle is an IntPtr, so it is
    ''' pointer-sized in either process bitness.
    ''' </summary>
    Public Declare Unicode Function LoadLibrary Lib "kernel32" Alias "LoadLibraryW" (ByVal FLLib As String) As IntPtr
    ''' <summary>
    ''' Window handles are IntPtr, so they take pointer width in either bitness. That is why these
    ''' system declarations need no _32/_64 pair.
    ''' </summary>
    Public Declare Unicode Function WinHelp Lib "user32.dll" Alias "WinHelpW" (ByVal hWndMain As IntPtr, ByVal lpszHelp As String, ByVal uCommand As Integer, ByVal dwData As Integer) As Integer
    ''' <summary>
    ''' Enable is nonzero to enable the window and zero to disable it. The return value is nonzero
    ''' when the window was disabled before the call, so it is not a success flag.
    ''' </summary>
    Public Declare Function EnableWindow Lib "user32.dll" Alias "EnableWindow" (ByVal hWndMain As IntPtr, ByVal Enable As Integer) As Integer
    ''' <summary>
    ''' Returns the previous parent handle, or IntPtr.Zero on failure.
    ''' </summary>
    Public Declare Function SetParent Lib "user32.dll" Alias "SetParent" (ByVal WindToChange As IntPtr, ByVal NewParent As IntPtr) As IntPtr
    ''' <summary>
    ''' Returns IntPtr.Zero when there is no parent or the handle is invalid.
    ''' </summary>
    Public Declare Function GetParent Lib "user32.dll" Alias "GetParent" (ByVal ChildWind As IntPtr) As IntPtr
    ''' <summary>
    ''' Frees a GDI object such as a bitmap handle. Each handle must be deleted only once, and not
    ''' while it is still selected into a device context.
    ''' </summary>
    Public Declare Function DeleteObject Lib "gdi32.dll" Alias "DeleteObject" (ByVal hObject As IntPtr) As Integer
    ''' <summary>
    ''' lpTempFileName needs a Capacity of at least MAX_PATH (260) characters. With wUnique 0, the
    ''' function creates an empty file and returns the number it used. With a nonzero wUnique, it
    ''' only builds the name and creates nothing. A return of 0 means failure.
    ''' </summary>
    Public Declare Unicode Function GetTempFileName Lib "kernel32.dll" Alias "GetTempFileNameW" (ByVal lpszPath As String, ByVal lpPrefixString As String, ByVal wUnique As Integer, ByVal lpTempFileName As Text.StringBuilder) As Integer

    ''' <summary>
    ''' Takes only the Channel, so nothing in this module ties it to a particular FlashRedEntByTag
    ''' call.
    ''' </summary>
    Public Declare Unicode Function KillRedlineFlash_32 Lib "fleng32.dll" Alias "KillRedlineFlash" (ByVal Channel As Integer) As Integer
    Public Declare Unicode Function KillRedlineFlash_64 Lib "flengine.dll" Alias "KillRedlineFlash" (ByVal Channel As Integer) As Integer
    Public Function KillRedlineFlash(ByVal Channel As Integer) As Integer
        If Is64Bit Then
            KillRedlineFlash = KillRedlineFlash_64(Channel)
        Else
            KillRedlineFlash = KillRedlineFlash_32(Channel)
        End If
    End Function

    ''' <summary>
    ''' Declared without Unicode and with no strings. wParam and lParam are IntPtr, so they widen to
    ''' 64 bits in the 64-bit build, while WinMessage stays a 32-bit Integer.
    ''' </summary>
    Public Declare Function PostDrawWndCommand_32 Lib "fleng32.dll" Alias "PostDrawWndCommand" (ByVal Channel As Integer, ByVal WinMessage As Integer, ByVal wParam As System.IntPtr, ByVal lParam As System.IntPtr) As Integer
    Public Declare Function PostDrawWndCommand_64 Lib "flengine.dll" Alias "PostDrawWndCommand" (ByVal Channel As Integer, ByVal WinMessage As Integer, ByVal wParam As System.IntPtr, ByVal lParam As System.IntPtr) As Integer
    Public Function PostDrawWndCommand(ByVal Channel As Integer, ByVal WinMessage As Integer, ByVal wParam As System.IntPtr, ByVal lParam As System.IntPtr) As Integer
        If Is64Bit Then
            PostDrawWndCommand = PostDrawWndCommand_64(Channel, WinMessage, wParam, lParam)
        Else
            PostDrawWndCommand = PostDrawWndCommand_32(Channel, WinMessage, wParam, lParam)
        End If
    End Function

    ''' <summary>
    ''' All tags travel in the single szTags string. SelectFlag is forwarded as a number.
    ''' </summary>
    Public Declare Unicode Function SelectRedlineEntitiesByTag_32 Lib "fleng32.dll" Alias "SelectRedlineEntitiesByTagW" (ByVal Channel As Integer, ByVal szTags As String, ByVal SelectFlag As Integer) As Integer
    Public Declare Unicode Function SelectRedlineEntitiesByTag_64 Lib "flengine.dll" Alias "SelectRedlineEntitiesByTagW" (ByVal Channel As Integer, ByVal szTags As String, ByVal SelectFlag As Integer) As Integer
    Public Function SelectRedlineEntitiesByTag(ByVal Channel As Integer, ByVal szTags As String, ByVal SelectFlag As Integer) As Integer
        If Is64Bit Then
            SelectRedlineEntitiesByTag = SelectRedlineEntitiesByTag_64(Channel, szTags, SelectFlag)
        Else
            SelectRedlineEntitiesByTag = SelectRedlineEntitiesByTag_32(Channel, szTags, SelectFlag)
        End If
    End Function

    ''' <summary>
    ''' Both parameters are plain Integers whose meaning is defined entirely by the native library.
    ''' The wrapper validates neither of them.
    ''' </summary>
    Public Declare Unicode Function SendFLCommand_32 Lib "fleng32.dll" Alias "SendFLCommand" (ByVal Channel As Integer, ByVal Param1 As Integer, ByVal Param2 As Integer) As Integer
    Public Declare Unicode Function SendFLCommand_64 Lib "flengine.dll" Alias "SendFLCommand" (ByVal Channel As Integer, ByVal Param1 As Integer, ByVal Param2 As Integer) As Integer
    Public Function SendFLCommand(ByVal Channel As Integer, ByVal Param1 As Integer, ByVal Param2 As Integer) As Integer
        If Is64Bit Then
            SendFLCommand = SendFLCommand_64(Channel, Param1, Param2)
        Else
            SendFLCommand = SendFLCommand_32(Channel, Param1, Param2)
        End If
    End Function

    ''' <summary>
    ''' IndexNo and FlagNo are Integers, and StrVal carries a string value as UTF-16. All three are
    ''' forwarded untouched.
    ''' </summary>
    Public Declare Unicode Function SetFLConfig_32 Lib "fleng32.dll" Alias "SetFLConfigW" (ByVal Channel As Integer, ByVal IndexNo As Integer, ByVal FlagNo As Integer, ByVal StrVal As String) As Integer
    Public Declare Unicode Function SetFLConfig_64 Lib "flengine.dll" Alias "SetFLConfigW" (ByVal Channel As Integer, ByVal IndexNo As Integer, ByVal FlagNo As Integer, ByVal StrVal As String) As Integer
    Public Function SetFLConfig(ByVal Channel As Integer, ByVal IndexNo As Integer, ByVal FlagNo As Integer, ByVal StrVal As String) As Integer
        If Is64Bit Then
            SetFLConfig = SetFLConfig_64(Channel, IndexNo, FlagNo, StrVal)
        Else
            SetFLConfig = SetFLConfig_32(Channel, IndexNo, FlagNo, StrVal)
        End If
    End Function

    ''' <summary>
    ''' Set counterpart of GetRedEntityProperties, with the same Channel, Handle and PropIndex
    ''' types. The new value goes in as a String, so numbers must be formatted as text by the
    ''' caller.
    ''' </summary>
    Public Declare Unicode Function SetRedEntityProperties_32 Lib "fleng32.dll" Alias "SetRedEntityPropertiesW" (ByVal Channel As Integer, ByVal Handle As String, ByVal PropIndex As Integer, ByVal PropertyString As String, ByVal RedrawFlag As Integer) As Integer
    Public Declare Unicode Function SetRedEntityProperties_64 Lib "flengine.dll" Alias "SetRedEntityPropertiesW" (ByVal Channel As Integer, ByVal Handle As String, ByVal PropIndex As Integer, ByVal PropertyString As String, ByVal RedrawFlag As Integer) As Integer
    Public Function SetRedEntityProperties(ByVal Channel As Integer, ByVal Handle As String, ByVal PropIndex As Integer, ByVal PropertyString As String, ByVal RedrawFlag As Integer) As Integer
        If Is64Bit Then
            SetRedEntityProperties = SetRedEntityProperties_64(Channel, Handle, PropIndex, PropertyString, RedrawFlag)
        Else
            SetRedEntityProperties = SetRedEntityProperties_32(Channel, Handle, PropIndex, PropertyString, RedrawFlag)
        End If
    End Function

    ''' <summary>
    ''' The Integer in third position is named IndexFlag here but PropIndex in GetRedLayerSettings.
    ''' Both declarations pass it as a plain Integer in that position.
    ''' </summary>
    Public Declare Unicode Function SetRedLayerSettings_32 Lib "fleng32.dll" Alias "SetRedLayerSettingsW" (ByVal Channel As Integer, ByVal LayerName As String, ByVal IndexFlag As Integer, ByVal ValueString As String) As Integer
    Public Declare Unicode Function SetRedLayerSettings_64 Lib "flengine.dll" Alias "SetRedLayerSettingsW" (ByVal Channel As Integer, ByVal LayerName As String, ByVal IndexFlag As Integer, ByVal ValueString As String) As Integer
    Public Function SetRedLayerSettings(ByVal Channel As Integer, ByVal LayerName As String, ByVal IndexFlag As Integer, ByVal ValueString As String) As Integer
        If Is64Bit Then
            SetRedLayerSettings = SetRedLayerSettings_64(Channel, LayerName, IndexFlag, ValueString)
        Else
            SetRedLayerSettings = SetRedLayerSettings_32(Channel, LayerName, IndexFlag, ValueString)
        End If
    End Function

    ''' <summary>
    ''' RedrawNow is an Integer flag forwarded as given, the same way the other redraw and erase
    ''' flags in this module are passed.
    ''' </summary>
    Public Declare Unicode Function SetRedlineGroupProperties_32 Lib "fleng32.dll" Alias "SetRedlineGroupPropertiesW" (ByVal Channel As Integer, ByVal GroupName As String, ByVal PropIndex As Integer, ByVal PropertyString As String, ByVal RedrawNow As Integer) As Integer
    Public Declare Unicode Function SetRedlineGroupProperties_64 Lib "flengine.dll" Alias "SetRedlineGroupPropertiesW" (ByVal Channel As Integer, ByVal GroupName As String, ByVal PropIndex As Integer, ByVal PropertyString As String, ByVal RedrawNow As Integer) As Integer
    Public Function SetRedlineGroupProperties(ByVal Channel As Integer, ByVal GroupName As String, ByVal PropIndex As Integer, ByVal PropertyString As String, ByVal RedrawNow As Integer) As Integer
        If Is64Bit Then
            SetRedlineGroupProperties = SetRedlineGroupProperties_64(Channel, GroupName, PropIndex, PropertyString, RedrawNow)
        Else
            SetRedlineGroupProperties = SetRedlineGroupProperties_32(Channel, GroupName, PropIndex, PropertyString, RedrawNow)
        End If
    End Function

    ''' <summary>
    ''' The four coordinates are Doubles passed by value as 64-bit floats in both builds. The
    ''' wrapper neither orders nor checks the two corners.
    ''' </summary>
    Public Declare Unicode Function ZoomToRect_32 Lib "fleng32.dll" Alias "ZoomToRectW" (ByVal Channel As Integer, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double) As Integer
    Public Declare Unicode Function ZoomToRect_64 Lib "flengine.dll" Alias "ZoomToRectW" (ByVal Channel As Integer, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double) As Integer
    Public Function ZoomToRect(ByVal Channel As Integer, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double) As Integer
        If Is64Bit Then
            ZoomToRect = ZoomToRect_64(Channel, X1, Y1, X2, Y2)
        Else
            ZoomToRect = ZoomToRect_32(Channel, X1, Y1, X2, Y2)
        End If
    End Function

    ''' <summary>
    ''' Bound to the tools library, whose files are fltools32.dll and fltools.dll, so it follows
    ''' Is64Bit independently of the engine files.
    ''' </summary>
    Public Declare Unicode Function GetPaletteIndex2_32 Lib "fltools32.dll" Alias "GetPaletteIndex2" (ByVal hwnd As IntPtr, ByVal x As Int32, ByVal y As Int32, ByRef CurColorNum As Int32, ByVal RGBstr As Text.StringBuilder, ByVal ColorName As Text.StringBuilder) As Int32
    Public Declare Unicode Function GetPaletteIndex2_64 Lib "fltools.dll" Alias "GetPaletteIndex2" (ByVal hwnd As IntPtr, ByVal x As Int32, ByVal y As Int32, ByRef CurColorNum As Int32, ByVal RGBstr As Text.StringBuilder, ByVal ColorName As Text.StringBuilder) As Int32
    ''' <summary>
    ''' CurColorNum is ByRef in both the wrapper and the declarations, so a value the native code
    ''' writes reaches the caller's variable. A ByVal wrapper parameter would drop that value
    ''' silently.
    ''' </summary>
    Public Function GetPaletteIndex2(ByVal hwnd As IntPtr, ByVal x As Int32, ByVal y As Int32, ByRef CurColorNum As Int32, ByVal RGBstr As Text.StringBuilder, ByVal ColorName As Text.StringBuilder) As Int32
        If Is64Bit Then
            GetPaletteIndex2 = GetPaletteIndex2_64(hwnd, x, y, CurColorNum, RGBstr, ColorName)
        Else
            GetPaletteIndex2 = GetPaletteIndex2_32(hwnd, x, y, CurColorNum, RGBstr, ColorName)
        End If
    End Function

    ''' <summary>
    ''' Takes no Channel or window, only a color number. Both text results come back through the
    ''' caller's StringBuilder buffers, which need enough Capacity.
    ''' </summary>
    Public Declare Unicode Function GetColorInfo2_32 Lib "fltools32.dll" Alias "GetColorInfo2" (ByVal ColorNum As Int32, ByVal szRGBVal As Text.StringBuilder, ByVal szColorName As Text.StringBuilder) As Int32
    Public Declare Unicode Function GetColorInfo2_64 Lib "fltools.dll" Alias "GetColorInfo2" (ByVal ColorNum As Int32, ByVal szRGBVal As Text.StringBuilder, ByVal szColorName As Text.StringBuilder) As Int32
    Public Function GetColorInfo2(ByVal ColorNum As Int32, ByVal szRGBVal As Text.StringBuilder, ByVal szColorName As Text.StringBuilder) As Int32
        If Is64Bit Then
            GetColorInfo2 = GetColorInfo2_64(ColorNum, szRGBVal, szColorName)
        Else
            GetColorInfo2 = GetColorInfo2_32(ColorNum, szRGBVal, szColorName)
        End If
    End Function

End Module
