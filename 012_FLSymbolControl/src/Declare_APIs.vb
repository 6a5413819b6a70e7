' Imports a set of symbol, colour, configuration and command functions from a native library
' twice. The _32 imports bind to fleng32.dll and the _64 imports bind to flengine.dll, and each
' pair uses the same exported entry name. Callers use the unsuffixed wrapper functions at the end.
' On every call, each wrapper reads the shared Is64Bit flag, forwards its arguments unchanged to
' one import or the other, and returns the native result as is. Is64Bit is the only state here;
' the first call to a Declare loads its library, so the flag should hold its intended value before
' any wrapper is first called. GDI's DeleteObject is also imported to release the bitmap handles
' that the symbol bitmap imports write back.
Option Strict Off
Option Explicit On

''' <summary>
''' Members of a VB Module are shared and can be called without qualification anywhere in the
''' project, so these wrappers behave as global functions.
''' </summary>
Module Declare_APIs

    ''' <summary>
    ''' The Unicode modifier makes the marshaller pass each String as UTF-16, which matches the
    ''' W-suffixed aliases. Text that comes back from the native side is received through
    ''' StringBuilder parameters, never through String ones.
    ''' </summary>
    Public Declare Unicode Function DeleteLinkSymbolFromFile_32 Lib "fleng32.dll" _
                            Alias "DeleteLinkSymbolFromFileW" _
                            (ByVal Channel As Integer, _
                             ByVal SymbolName As String) As Integer
    ''' <summary>
    ''' The Link and Red families are declared as parallel pairs with matching parameter lists. The
    ''' drag-drop pair is the exception: the Link variant takes LinkType and DataString, and the Red
    ''' variant takes Tag instead.
    ''' </summary>
    Public Declare Unicode Function DeleteRedSymbolFromFile_32 Lib "fleng32.dll" _
                            Alias "DeleteRedSymbolFromFileW" _
                            (ByVal Channel As Integer, _
                             ByVal SymbolName As String) As Integer
    ''' <summary>
    ''' SymbolScale and Rotation are marshalled as 8-byte Doubles and the Integers as 4-byte values,
    ''' so these types must stay as they are for the native argument layout to match.
    ''' ColorIndexOrRGB is passed as text, not as a number.
    ''' </summary>
    Public Declare Unicode Function DoDragDropLinkSymbol_32 Lib "fleng32.dll" _
                            Alias "DoDragDropLinkSymbolW" _
                            (ByVal Channel As Integer, _
                             ByVal LinkType As Integer, _
                             ByVal SymbolName As String, _
                             ByVal SymbolScale As Double, _
                             ByVal ColorIndexOrRGB As String, _
                             ByVal Rotation As Double, _
                             ByVal DataString As String, _
                             ByVal OverwritePriority As Integer) _
                             As Integer
    ''' <summary>
    ''' The argument order differs from the Link variant. Tag sits where LinkType does and there is
    ''' no DataString, so OverwritePriority is the seventh argument here rather than the eighth.
    ''' </summary>
    Public Declare Unicode Function DoDragDropRedSymbol_32 Lib "fleng32.dll" _
                            Alias "DoDragDropRedSymbolW" _
                            (ByVal Channel As Integer, _
                             ByVal Tag As String, _
                             ByVal SymbolName As String, _
                             ByVal SymbolScale As Double, _
                             ByVal ColorIndexOrRGB As String, _
                             ByVal Rotation As Double, _
                             ByVal OverwritePriority As Integer) _
                             As Integer
    ''' <summary>
    ''' Unlike most imports here, it takes no Channel. RGBVal and ColorName are marshalled as
    ''' writable UTF-16 buffers sized by each StringBuilder's Capacity, so callers must allocate
    ''' enough room before the call; the native code cannot grow them.
    ''' </summary>
    Public Declare Unicode Function GetColorInfo_32 Lib "fleng32.dll" _
                            Alias "GetColorInfoW" _
                            (ByVal ColorNum As Integer, _
                             ByVal RGBVal As System.Text.StringBuilder, _
                             ByVal ColorName As System.Text.StringBuilder) _
                             As Integer
    ''' <summary>
    ''' ColorNum is ByRef so the native side can write a number back into the caller's variable
    ''' alongside the two text buffers. The window handle and the x, y integers are inputs only.
    ''' </summary>
    Public Declare Unicode Function GetColorPaletteIndex_32 Lib "fleng32.dll" _
                            Alias "GetColorPaletteIndexW" _
                            (ByVal hwndParent As Integer, _
                             ByVal x As Integer, _
                             ByVal y As Integer, _
                             ByRef ColorNum As Integer, _
                             ByVal RGBstr As System.Text.StringBuilder, _
                             ByVal ColorName As System.Text.StringBuilder) _
                             As Integer
    ''' <summary>
    ''' The name is returned by filling the SymbolName buffer rather than as a String, so the
    ''' builder's Capacity limits how long a name can come back.
    ''' </summary>
    Public Declare Unicode Function GetFirstLinkSymbolName_32 Lib "fleng32.dll" _
                            Alias "GetFirstLinkSymbolNameW" _
                            (ByVal Channel As Integer, _
                             ByVal SymbolName As System.Text.StringBuilder) _
                             As Integer
    Public Declare Unicode Function GetFirstRedSymbolName_32 Lib "fleng32.dll" _
                            Alias "GetFirstRedSymbolNameW" _
                            (ByVal Channel As Integer, _
                             ByVal SymbolName As System.Text.StringBuilder) _
                             As Integer
    ''' <summary>
    ''' Index is the only input besides Channel. Results come back through the ByRef Flag and the
    ''' StringVal buffer, which mirror the FlagNo and StrVal inputs of SetFLConfig.
    ''' </summary>
    Public Declare Unicode Function GetFLConfig_32 Lib "fleng32.dll" _
                            Alias "GetFLConfigW" _
                            (ByVal Channel As Integer, _
                             ByVal Index As Integer, _
                             ByRef Flag As Integer, _
                             ByVal StringVal As System.Text.StringBuilder) _
                             As Integer
    ''' <summary>
    ''' hBitmap is a ByRef IntPtr, so a pointer-sized handle is written back whichever library is in
    ''' use. If it is a GDI object, it stays allocated until it is passed to DeleteObject.
    ''' </summary>
    Public Declare Unicode Function GetLinkSymbolBitmap_32 Lib "fleng32.dll" _
                            Alias "GetLinkSymbolBitmapW" _
                            (ByVal Channel As Integer, _
                             ByVal SymbolName As String, _
                             ByVal Width As Integer, _
                             ByVal Height As Integer, _
                             ByVal BackColorIndexOrRGB As String, _
                             ByVal ForeColorIndexOrRGB As String, _
                             ByRef hBitmap As IntPtr) As Integer
    ''' <summary>
    ''' Same signature as GetFirstLinkSymbolName, so one StringBuilder can serve both the First and
    ''' the Next calls.
    ''' </summary>
    Public Declare Unicode Function GetNextLinkSymbolName_32 Lib "fleng32.dll" _
                            Alias "GetNextLinkSymbolNameW" _
                            (ByVal Channel As Integer, _
                             ByVal SymbolName As System.Text.StringBuilder) _
                             As Integer
    Public Declare Unicode Function GetNextRedSymbolName_32 Lib "fleng32.dll" _
                            Alias "GetNextRedSymbolNameW" _
                            (ByVal Channel As Integer, _
                             ByVal SymbolName As System.Text.StringBuilder) _
                             As Integer
    ''' <summary>
    ''' The colour parameters are named BackColorRGB and ForeColorRGB, while the Link variant names
    ''' them IndexOrRGB. The marshalled types are identical, so only the names differ.
    ''' </summary>
    Public Declare Unicode Function GetRedSymbolBitmap_32 Lib "fleng32.dll" _
                            Alias "GetRedSymbolBitmapW" _
                            (ByVal Channel As Integer, _
                             ByVal SymbolName As String, _
                             ByVal Width As Integer, _
                             ByVal Height As Integer, _
                             ByVal BackColorRGB As String, _
                             ByVal ForeColorRGB As String, _
                             ByRef hBitmap As IntPtr) As Integer
    ''' <summary>
    ''' Has no Link counterpart and takes an extra SymbolFile string. Width and Height are ByRef
    ''' Doubles written back to the caller, unlike the Integer Width and Height that the bitmap
    ''' imports take as input.
    ''' </summary>
    Public Declare Unicode Function GetRedSymbolSize_32 Lib "fleng32.dll" _
                            Alias "GetRedSymbolSizeW" _
                            (ByVal Channel As Integer, _
                             ByVal SymbolName As String, _
                             ByVal SymbolFile As String, _
                             ByRef Width As Double, _
                             ByRef Height As Double) As Integer
    ''' <summary>
    ''' Like SendFLCommand, the alias has no W suffix. No parameter is a string, so the Unicode
    ''' modifier has no effect on marshalling here. X1, Y1, X2 and Y2 are all written back through
    ''' ByRef.
    ''' </summary>
    Public Declare Unicode Function GetWindowCoords_32 Lib "fleng32.dll" _
                            Alias "GetWindowCoords" _
                            (ByVal Channel As Integer, _
                             ByRef X1 As Double, _
                             ByRef Y1 As Double, _
                             ByRef X2 As Double, _
                             ByRef Y2 As Double) As Integer
    ''' <summary>
    ''' NewSymbolName comes before OldSymbolName. Both are String, so swapping them at a call site
    ''' still compiles.
    ''' </summary>
    Public Declare Unicode Function RenameLinkSymbolInFile_32 Lib "fleng32.dll" _
                            Alias "RenameLinkSymbolInFileW" _
                            (ByVal Channel As Integer, _
                             ByVal NewSymbolName As String, _
                             ByVal OldSymbolName As String) _
                             As Integer
    ''' <summary>
    ''' Uses the same new-then-old argument order as the Link rename.
    ''' </summary>
    Public Declare Unicode Function RenameRedSymbolInFile_32 Lib "fleng32.dll" _
                            Alias "RenameRedSymbolInFileW" _
                            (ByVal Channel As Integer, _
                             ByVal NewSymbolName As String, _
                             ByVal OldSymbolName As String) _
                             As Integer
    ''' <summary>
    ''' Passes only integers by value. Param1 and Param2 are forwarded untouched, and nothing but
    ''' the return value comes back.
    ''' </summary>
    Public Declare Unicode Function SendFLCommand_32 Lib "fleng32.dll" _
                            Alias "SendFLCommand" _
                            (ByVal Channel As Integer, _
                             ByVal Param1 As Integer, _
                             ByVal Param2 As Integer) As Integer
    ''' <summary>
    ''' Counterpart of GetFLConfig, but FlagNo is ByVal and StrVal is a String. Nothing is written
    ''' back to the caller's variables; only the return value reports anything.
    ''' </summary>
    Public Declare Unicode Function SetFLConfig_32 Lib "fleng32.dll" _
                            Alias "SetFLConfigW" _
                            (ByVal Channel As Integer, _
                             ByVal IndexNo As Integer, _
                             ByVal FlagNo As Integer, _
                             ByVal StrVal As String) As Integer

    ''' <summary>
    ''' The _64 block repeats every _32 declaration with the same alias and parameter list,
    ''' differing only in Lib. Adding or changing an import means editing both blocks and the
    ''' dispatching wrapper, or the two paths drift apart.
    ''' </summary>
    Public Declare Unicode Function DeleteLinkSymbolFromFile_64 Lib "flengine.dll" _
                            Alias "DeleteLinkSymbolFromFileW" _
                            (ByVal Channel As Integer, _
                             ByVal SymbolName As String) As Integer
    Public Declare Unicode Function DeleteRedSymbolFromFile_64 Lib "flengine.dll" _
                            Alias "DeleteRedSymbolFromFileW" _
                            (ByVal Channel As Integer, _
                             ByVal SymbolName As String) As Integer
    ''' <summary>
    ''' Must stay argument-for-argument identical to DoDragDropLinkSymbol_32, because the wrapper
    ''' passes the same list to both.
    ''' </summary>
    Public Declare Unicode Function DoDragDropLinkSymbol_64 Lib "flengine.dll" _
                            Alias "DoDragDropLinkSymbolW" _
                            (ByVal Channel As Integer, _
                             ByVal LinkType As Integer, _
                             ByVal SymbolName As String, _
                             ByVal SymbolScale As Double, _
                             ByVal ColorIndexOrRGB As String, _
                             ByVal Rotation As Double, _
                             ByVal DataString As String, _
                             ByVal OverwritePriority As Integer) _
                             As Integer
    Public Declare Unicode Function DoDragDropRedSymbol_64 Lib "flengine.dll" _
                            Alias "DoDragDropRedSymbolW" _
                            (ByVal Channel As Integer, _
                             ByVal Tag As String, _
                             ByVal SymbolName As String, _
                             ByVal SymbolScale As Double, _
                             ByVal ColorIndexOrRGB As String, _
                             ByVal Rotation As Double, _
                             ByVal OverwritePriority As Integer) _
                             As Integer
    Public Declare Unicode Function GetColorInfo_64 Lib "flengine.dll" _
                            Alias "GetColorInfoW" _
                            (ByVal ColorNum As Integer, _
                             ByVal RGBVal As System.Text.StringBuilder, _
                             ByVal ColorName As System.Text.StringBuilder) _
                             As Integer
    Public Declare Unicode Function GetColorPaletteIndex_64 Lib "flengine.dll" _
                            Alias "GetColorPaletteIndexW" _
                            (ByVal hwndParent As Integer, _
                             ByVal x As Integer, _
                             ByVal y As Integer, _
                             ByRef ColorNum As Integer, _
                             ByVal RGBstr As System.Text.StringBuilder, _
                             ByVal ColorName As System.Text.StringBuilder) _
                             As Integer
    Public Declare Unicode Function GetFirstLinkSymbolName_64 Lib "flengine.dll" _
                            Alias "GetFirstLinkSymbolNameW" _
                            (ByVal Channel As Integer, _
                             ByVal SymbolName As System.Text.StringBuilder) _
                             As Integer
    Public Declare Unicode Function GetFirstRedSymbolName_64 Lib "flengine.dll" _
                            Alias "GetFirstRedSymbolNameW" _
                            (ByVal Channel As Integer, _
                             ByVal SymbolName As System.Text.StringBuilder) _
                             As Integer
    ''' <summary>
    ''' The ByRef Flag and the StringVal buffer must match GetFLConfig_32 exactly, or the wrapper's
    ''' output handling would differ between the two paths.
    ''' </summary>
    Public Declare Unicode Function GetFLConfig_64 Lib "flengine.dll" _
                            Alias "GetFLConfigW" _
                            (ByVal Channel As Integer, _
                             ByVal Index As Integer, _
                             ByRef Flag As Integer, _
                             ByVal StringVal As System.Text.StringBuilder) _
                             As Integer
    Public Declare Unicode Function GetLinkSymbolBitmap_64 Lib "flengine.dll" _
                            Alias "GetLinkSymbolBitmapW" _
                            (ByVal Channel As Integer, _
                             ByVal SymbolName As String, _
                             ByVal Width As Integer, _
                             ByVal Height As Integer, _
                             ByVal BackColorIndexOrRGB As String, _
                             ByVal ForeColorIndexOrRGB As String, _
                             ByRef hBitmap As IntPtr) As Integer
    Public Declare Unicode Function GetNextLinkSymbolName_64 Lib "flengine.dll" _
                            Alias "GetNextLinkSymbolNameW" _
                            (ByVal Channel As Integer, _
                             ByVal SymbolName As System.Text.StringBuilder) _
                             As Integer
    Public Declare Unicode Function GetNextRedSymbolName_64 Lib "flengine.dll" _
                            Alias "GetNextRedSymbolNameW" _
                            (ByVal Channel As Integer, _
                             ByVal SymbolName As System.Text.StringBuilder) _
                             As Integer
    Public Declare Unicode Function GetRedSymbolBitmap_64 Lib "flengine.dll" _
                            Alias "GetRedSymbolBitmapW" _
                            (ByVal Channel As Integer, _
                             ByVal SymbolName As String, _
                             ByVal Width As Integer, _
                             ByVal Height As Integer, _
                             ByVal BackColorRGB As String, _
                             ByVal ForeColorRGB As String, _
                             ByRef hBitmap As IntPtr) As Integer
    Public Declare Unicode Function GetRedSymbolSize_64 Lib "flengine.dll" _
                            Alias "GetRedSymbolSizeW" _
                            (ByVal Channel As Integer, _
                             ByVal SymbolName As String, _
                             ByVal SymbolFile As String, _
                             ByRef Width As Double, _
                             ByRef Height As Double) As Integer
    ''' <summary>
    ''' Bound to the same undecorated GetWindowCoords entry as the _32 import.
    ''' </summary>
    Public Declare Unicode Function GetWindowCoords_64 Lib "flengine.dll" _
                            Alias "GetWindowCoords" _
                            (ByVal Channel As Integer, _
                             ByRef X1 As Double, _
                             ByRef Y1 As Double, _
                             ByRef X2 As Double, _
                             ByRef Y2 As Double) As Integer
    Public Declare Unicode Function RenameLinkSymbolInFile_64 Lib "flengine.dll" _
                            Alias "RenameLinkSymbolInFileW" _
                            (ByVal Channel As Integer, _
                             ByVal NewSymbolName As String, _
                             ByVal OldSymbolName As String) _
                             As Integer
    Public Declare Unicode Function RenameRedSymbolInFile_64 Lib "flengine.dll" _
                            Alias "RenameRedSymbolInFileW" _
                            (ByVal Channel As Integer, _
                             ByVal NewSymbolName As String, _
                             ByVal OldSymbolName As String) _
                             As Integer
    ''' <summary>
    ''' Like its _32 twin, it binds to the undecorated SendFLCommand entry.
    ''' </summary>
    Public Declare Unicode Function SendFLCommand_64 Lib "flengine.dll" _
                            Alias "SendFLCommand" _
                            (ByVal Channel As Integer, _
                             ByVal Param1 As Integer, _
                             ByVal Param2 As Integer) As Integer
    Public Declare Unicode Function SetFLConfig_64 Lib "flengine.dll" _
                            Alias "SetFLConfigW" _
                            (ByVal Channel As Integer, _
                             ByVal IndexNo As Integer, _
                             ByVal FlagNo As Integer, _
                             ByVal StrVal As String) As Integer

    ''' <summary>
    ''' Declared without Unicode, so it uses the default Ansi setting, which is irrelevant because
    ''' it takes no strings. It is not split by Is64Bit because the system resolves gdi32.dll for
    ''' either process bitness. In Win32, a nonzero return from DeleteObject means the handle was
    ''' freed.
    ''' </summary>
    Public Declare Function DeleteObject Lib "gdi32.dll" _
                        (ByVal hObject As IntPtr) As Integer

    ''' <summary>
    ''' Read afresh on every wrapper call and never cached, so changing it redirects later calls at
    ''' once. With the default False, the _32 imports from fleng32.dll are used unless a caller sets
    ''' it True. Because a Declare binds lazily, each library is loaded only when one of its imports
    ''' is first called.
    ''' </summary>
    Public Is64Bit As Boolean = False

    ''' <summary>
    ''' Each wrapper below follows this shape: test Is64Bit, call the matching import with the
    ''' arguments in the same order, and return its Integer result untouched. Native result codes
    ''' therefore reach the caller as is. Load or binding failures, such as DllNotFoundException or
    ''' EntryPointNotFoundException, propagate out of the wrapper.
    ''' </summary>
    Function DeleteLinkSymbolFromFile(ByVal Channel As Integer,
                                      ByVal SymbolName As String) _
                                      As Integer
        ' Example: with Is64Bit False, DeleteLinkSymbolFromFile(1, name) calls
        ' DeleteLinkSymbolFromFile_32(1, name), which resolves DeleteLinkSymbolFromFileW in
        ' fleng32.dll.
        If (Is64Bit) Then
            Return DeleteLinkSymbolFromFile_64(Channel, SymbolName)
        Else
            Return DeleteLinkSymbolFromFile_32(Channel, SymbolName)
        End If
    End Function

    ''' <summary>
    ''' A SymbolName of Nothing is marshalled as a null pointer. The wrapper performs no argument
    ''' checks of its own, so empty or Nothing names go straight to the native call.
    ''' </summary>
    Function DeleteRedSymbolFromFile(ByVal Channel As Integer,
                                     ByVal SymbolName As String) _
                                     As Integer
        If (Is64Bit) Then
            Return DeleteRedSymbolFromFile_64(Channel, SymbolName)
        Else
            Return DeleteRedSymbolFromFile_32(Channel, SymbolName)
        End If
    End Function

    ''' <summary>
    ''' All eight arguments are passed by position in declaration order. SymbolScale and Rotation
    ''' are both Double and several parameters are String, so a reordering here would still compile;
    ''' check the order against the import whenever it is edited.
    ''' </summary>
    Function DoDragDropLinkSymbol(ByVal Channel As Integer,
                                  ByVal LinkType As Integer,
                                  ByVal SymbolName As String,
                                  ByVal SymbolScale As Double,
                                  ByVal ColorIndexOrRGB As String,
                                  ByVal Rotation As Double,
                                  ByVal DataString As String,
                                  ByVal OverwritePriority As Integer) _
                                  As Integer
        If (Is64Bit) Then
            Return DoDragDropLinkSymbol_64(Channel,
                                           LinkType,
                                           SymbolName,
                                           SymbolScale,
                                           ColorIndexOrRGB,
                                           Rotation,
                                           DataString,
                                           OverwritePriority)
        Else
            Return DoDragDropLinkSymbol_32(Channel,
                                           LinkType,
                                           SymbolName,
                                           SymbolScale,
                                           ColorIndexOrRGB,
                                           Rotation,
                                           DataString,
                                           OverwritePriority)
        End If
    End Function

    ''' <summary>
    ''' As with the Link wrapper, positional forwarding means Tag and SymbolName could be swapped
    ''' without a compile error.
    ''' </summary>
    Function DoDragDropRedSymbol(ByVal Channel As Integer,
                                 ByVal Tag As String,
                                 ByVal SymbolName As String,
                                 ByVal SymbolScale As Double,
                                 ByVal ColorIndexOrRGB As String,
                                 ByVal Rotation As Double,
                                 ByVal OverwritePriority As Integer) _
                                 As Integer
        If (Is64Bit) Then
            Return DoDragDropRedSymbol_64(Channel,
                                          Tag,
                                          SymbolName,
                                          SymbolScale,
                                          ColorIndexOrRGB,
                                          Rotation,
                                          OverwritePriority)
        Else
            Return DoDragDropRedSymbol_32(Channel,
                                          Tag,
                                          SymbolName,
                                          SymbolScale,
                                          ColorIndexOrRGB,
                                          Rotation,
                                          OverwritePriority)
        End If
    End Function

    ''' <summary>
    ''' The caller's StringBuilder objects are handed straight to the import, so text the native
    ''' call writes is visible in those builders after return. They need sufficient Capacity before
    ''' the call.
    ''' </summary>
    Function GetColorInfo(ByVal ColorNum As Integer,
                          ByVal RGBVal As System.Text.StringBuilder,
                          ByVal ColorName As System.Text.StringBuilder) _
                          As Integer
        If (Is64Bit) Then
            Return GetColorInfo_64(ColorNum,
                                   RGBVal,
                                   ColorName)
        Else
            Return GetColorInfo_32(ColorNum,
                                   RGBVal,
                                   ColorName)
        End If
    End Function

    ''' <summary>
    ''' ColorNum is ByRef in both the wrapper and the import, so the value the native code writes
    ''' lands in the caller's own variable. Making the wrapper parameter ByVal would silently drop
    ''' it.
    ''' </summary>
    Function GetColorPaletteIndex(ByVal hwndParent As Integer,
                                  ByVal x As Integer,
                                  ByVal y As Integer,
                                  ByRef ColorNum As Integer,
                                  ByVal RGBstr As System.Text.StringBuilder,
                                  ByVal ColorName As System.Text.StringBuilder) _
                                  As Integer
        If (Is64Bit) Then
            Return GetColorPaletteIndex_64(hwndParent,
                                           x,
                                           y,
                                           ColorNum,
                                           RGBstr,
                                           ColorName)
        Else
            Return GetColorPaletteIndex_32(hwndParent,
                                           x,
                                           y,
                                           ColorNum,
                                           RGBstr,
                                           ColorName)
        End If
    End Function

    ''' <summary>
    ''' The name is read from SymbolName after the call. The return value is passed back without
    ''' being examined here.
    ''' </summary>
    Function GetFirstLinkSymbolName(ByVal Channel As Integer,
                                    ByVal SymbolName As System.Text.StringBuilder) _
                                    As Integer
        If (Is64Bit) Then
            Return GetFirstLinkSymbolName_64(Channel,
                                             SymbolName)
        Else
            Return GetFirstLinkSymbolName_32(Channel,
                                             SymbolName)
        End If
    End Function

    ''' <summary>
    ''' No wrapper here keeps an enumeration position. If Is64Bit changes between a First call and
    ''' the Next calls after it, the Next calls go to a different library than the First call did.
    ''' </summary>
    Function GetFirstRedSymbolName(ByVal Channel As Integer,
                                   ByVal SymbolName As System.Text.StringBuilder) _
                                   As Integer
        If (Is64Bit) Then
            Return GetFirstRedSymbolName_64(Channel,
                                            SymbolName)
        Else
            Return GetFirstRedSymbolName_32(Channel,
                                            SymbolName)
        End If
    End Function

    ''' <summary>
    ''' Flag is forwarded ByRef and StringVal as the caller's builder, so both outputs reach the
    ''' caller. Index is input only.
    ''' </summary>
    Function GetFLConfig(ByVal Channel As Integer,
                         ByVal Index As Integer,
                         ByRef Flag As Integer,
                         ByVal StringVal As System.Text.StringBuilder) _
                         As Integer
        If (Is64Bit) Then
            Return GetFLConfig_64(Channel,
                                  Index,
                                  Flag,
                                  StringVal)
        Else
            Return GetFLConfig_32(Channel,
                                  Index,
                                  Flag,
                                  StringVal)
        End If
    End Function

    ''' <summary>
    ''' The wrapper neither checks nor releases hBitmap, so the caller owns the handle written back
    ''' and should pass it to DeleteObject when done if it is a GDI object.
    ''' </summary>
    Function GetLinkSymbolBitmap(ByVal Channel As Integer,
                                 ByVal SymbolName As String,
                                 ByVal Width As Integer,
                                 ByVal Height As Integer,
                                 ByVal BackColorIndexOrRGB As String,
                                 ByVal ForeColorIndexOrRGB As String,
                                 ByRef hBitmap As IntPtr) _
                                 As Integer
        If (Is64Bit) Then
            Return GetLinkSymbolBitmap_64(Channel,
                                          SymbolName,
                                          Width,
                                          Height,
                                          BackColorIndexOrRGB,
                                          ForeColorIndexOrRGB,
                                          hBitmap)
        Else
            Return GetLinkSymbolBitmap_32(Channel,
                                          SymbolName,
                                          Width,
                                          Height,
                                          BackColorIndexOrRGB,
                                          ForeColorIndexOrRGB,
                                          hBitmap)
        End If
    End Function

    ''' <summary>
    ''' Takes the same builder as GetFirstLinkSymbolName; any text already in it is sent to the
    ''' native side along with its Capacity.
    ''' </summary>
    Function GetNextLinkSymbolName(ByVal Channel As Integer,
                                   ByVal SymbolName As System.Text.StringBuilder) _
                                   As Integer
        If (Is64Bit) Then
            Return GetNextLinkSymbolName_64(Channel,
                                            SymbolName)
        Else
            Return GetNextLinkSymbolName_32(Channel,
                                            SymbolName)
        End If
    End Function

    Function GetNextRedSymbolName(ByVal Channel As Integer,
                                  ByVal SymbolName As System.Text.StringBuilder) _
                                  As Integer
        If (Is64Bit) Then
            Return GetNextRedSymbolName_64(Channel,
                                           SymbolName)
        Else
            Return GetNextRedSymbolName_32(Channel,
                                           SymbolName)
        End If
    End Function

    ''' <summary>
    ''' Ownership of the returned hBitmap passes to the caller here too, just as in the Link bitmap
    ''' wrapper.
    ''' </summary>
    Function GetRedSymbolBitmap(ByVal Channel As Integer,
                                ByVal SymbolName As String,
                                ByVal Width As Integer,
                                ByVal Height As Integer,
                                ByVal BackColorRGB As String,
                                ByVal ForeColorRGB As String,
                                ByRef hBitmap As IntPtr) _
                                As Integer
        If (Is64Bit) Then
            Return GetRedSymbolBitmap_64(Channel,
                                         SymbolName,
                                         Width,
                                         Height,
                                         BackColorRGB,
                                         ForeColorRGB,
                                         hBitmap)
        Else
            Return GetRedSymbolBitmap_32(Channel,
                                         SymbolName,
                                         Width,
                                         Height,
                                         BackColorRGB,
                                         ForeColorRGB,
                                         hBitmap)
        End If
    End Function

    ''' <summary>
    ''' Width and Height are outputs. Their incoming values are forwarded, but after the call they
    ''' hold whatever the native code wrote into the caller's variables.
    ''' </summary>
    Function GetRedSymbolSize(ByVal Channel As Integer,
                              ByVal SymbolName As String,
                              ByVal SymbolFile As String,
                              ByRef Width As Double,
                              ByRef Height As Double) As Integer

        If (Is64Bit) Then
            Return GetRedSymbolSize_64(Channel,
                                       SymbolName,
                                       SymbolFile,
                                       Width,
                                       Height)
        Else
            Return GetRedSymbolSize_32(Channel,
                                       SymbolName,
                                       SymbolFile,
                                       Width,
                                       Height)
        End If
    End Function

    ''' <summary>
    ''' All four coordinates are ByRef Doubles, so callers should pass variables. If a property or
    ''' expression is passed instead, VB uses a temporary and the written value is lost.
    ''' </summary>
    Function GetWindowCoords(ByVal Channel As Integer,
                             ByRef X1 As Double,
                             ByRef Y1 As Double,
                             ByRef X2 As Double,
                             ByRef Y2 As Double) As Integer
        If (Is64Bit) Then
            Return GetWindowCoords_64(Channel,
                                      X1,
                                      Y1,
                                      X2,
                                      Y2)
        Else
            Return GetWindowCoords_32(Channel,
                                      X1,
                                      Y1,
                                      X2,
                                      Y2)
        End If
    End Function

    ''' <summary>
    ''' Example: RenameLinkSymbolInFile(ch, "B", "A") forwards "B" as NewSymbolName and "A" as
    ''' OldSymbolName, so the first string is always the new name.
    ''' </summary>
    Function RenameLinkSymbolInFile(ByVal Channel As Integer,
                                    ByVal NewSymbolName As String,
                                    ByVal OldSymbolName As String) _
                                    As Integer
        If (Is64Bit) Then
            Return RenameLinkSymbolInFile_64(Channel,
                                             NewSymbolName,
                                             OldSymbolName)
        Else
            Return RenameLinkSymbolInFile_32(Channel,
                                             NewSymbolName,
                                             OldSymbolName)
        End If
    End Function

    ''' <summary>
    ''' Keeps the same new-then-old order as the Link rename, so the two wrappers can share
    ''' call-site patterns.
    ''' </summary>
    Function RenameRedSymbolInFile(ByVal Channel As Integer,
                                   ByVal NewSymbolName As String,
                                   ByVal OldSymbolName As String) _
                                   As Integer
        If (Is64Bit) Then
            Return RenameRedSymbolInFile_64(Channel,
                                            NewSymbolName,
                                            OldSymbolName)
        Else
            Return RenameRedSymbolInFile_32(Channel,
                                            NewSymbolName,
                                            OldSymbolName)
        End If
    End Function

    ''' <summary>
    ''' No strings or buffers are involved, making this the simplest dispatch; both parameters are
    ''' passed by value and nothing is written back.
    ''' </summary>
    Function SendFLCommand(ByVal Channel As Integer,
                           ByVal Param1 As Integer,
                           ByVal Param2 As Integer) _
                           As Integer
        If (Is64Bit) Then
            Return SendFLCommand_64(Channel,
                                    Param1,
                                    Param2)
        Else
            Return SendFLCommand_32(Channel,
                                    Param1,
                                    Param2)
        End If
    End Function

    ''' <summary>
    ''' All parameters are inputs; the only feedback to the caller is the Integer return value.
    ''' </summary>
    Function SetFLConfig(ByVal Channel As Integer,
                         ByVal IndexNo As Integer,
                         ByVal FlagNo As Integer,
                         ByVal StrVal As String) _
                         As Integer
        ' The branch is decided per call, so two consecutive SetFLConfig calls with Is64Bit
        ' changed between them write to different libraries.
        If (Is64Bit) Then
            Return SetFLConfig_64(Channel,
                                  IndexNo,
                                  FlagNo,
                                  StrVal)
        Else
            Return SetFLConfig_32(Channel,
                                  IndexNo,
                                  FlagNo,
                                  StrVal)
        End If
    End Function

End Module
