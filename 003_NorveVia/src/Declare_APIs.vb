''' <summary>
''' The engine (flengine.dll, the 64-bit name this process reaches) and the Windows functions that
''' CreateBitmapsForm, Module1 and FLBitmapThreadClass call without declaring them. Functions that
''' 009/012 declare keep their declaration: Unicode, with the "W" entry for those that pass text.
''' The others follow FLAPI.cs: plain entry names and ANSI text.
''' </summary>
Module Declare_APIs

    Public Declare Function GetFLStatus Lib "flengine.dll" (ByVal Channel As Integer, ByVal Tag As Integer) As Integer
    Public Declare Unicode Function SendFLCommand Lib "flengine.dll" Alias "SendFLCommand" (ByVal Channel As Integer, ByVal Param1 As Integer, ByVal Param2 As Integer) As Integer
    Public Declare Unicode Function SetFLConfig Lib "flengine.dll" Alias "SetFLConfigW" (ByVal Channel As Integer, ByVal IndexNo As Integer, ByVal FlagNo As Integer, ByVal StrVal As String) As Integer

    Public Declare Function OpenDwgWindow Lib "flengine.dll" (ByVal hParent As IntPtr, ByVal Channel As Integer, ByVal Xpos As Integer, ByVal Ypos As Integer, ByVal Width As Integer, ByVal Height As Integer) As IntPtr
    Public Declare Function CloseDwgWindow Lib "flengine.dll" (ByVal Channel As Integer) As Integer
    Public Declare Function DwgWindowSize Lib "flengine.dll" (ByVal Channel As Integer, ByVal X1 As Integer, ByVal Y1 As Integer, ByVal Width As Integer, ByVal Height As Integer) As Integer
    Public Declare Function IdentifyFileType Lib "flengine.dll" (ByVal FileName As String) As Integer
    Public Declare Function DrawDwgFile Lib "flengine.dll" (ByVal Channel As Integer, ByVal FileName As String) As Integer
    ''' <summary>
    ''' The bitmap handle is pointer-sized; the caller owns it and frees it with DeleteObject.
    ''' </summary>
    Public Declare Function GetDwgBitMap Lib "flengine.dll" (ByVal Channel As Integer, ByRef hBitmap As IntPtr) As Integer
    Public Declare Function FLLogin Lib "flengine.dll" (ByVal UserName As System.Text.StringBuilder, ByVal Password As System.Text.StringBuilder, ByVal UseDialog As Integer) As Integer
    Public Declare Function GetFirstEntity Lib "flengine.dll" (ByVal Channel As Integer, ByVal EntityType As String, ByVal LayoutList As String) As Integer
    Public Declare Function GetNextEntity Lib "flengine.dll" (ByVal Channel As Integer) As Integer
    Public Declare Function GetEntityInfoByTag Lib "flengine.dll" (ByVal Channel As Integer, ByVal Tag As String, ByVal Value As System.Text.StringBuilder) As Integer
    Public Declare Function LoadBlockInsertAttributes Lib "flengine.dll" (ByVal Channel As Integer) As Integer
    Public Declare Function GetFirstEntityData Lib "flengine.dll" (ByVal Channel As Integer, ByVal Tag As System.Text.StringBuilder, ByVal Value As System.Text.StringBuilder) As Integer
    Public Declare Function GetNextEntityData Lib "flengine.dll" (ByVal Channel As Integer, ByVal Tag As System.Text.StringBuilder, ByVal Value As System.Text.StringBuilder) As Integer

    'Declared in no part: signatures from the calls
    Public Declare Function HasRight Lib "flengine.dll" (ByVal RightIndex As Integer) As Integer
    Public Declare Function SetClickSettings Lib "flengine.dll" (ByVal Channel As Integer, ByVal Setting1 As Integer, ByVal Setting2 As Integer, ByVal Setting3 As Integer) As Integer

    'Windows
    Public Declare Function LoadLibrary Lib "kernel32" Alias "LoadLibraryA" (ByVal lpLibFileName As String) As IntPtr
    Public Declare Function FreeLibrary Lib "kernel32" (ByVal LibHandle As IntPtr) As Integer
    Public Declare Function GlobalDeleteAtom Lib "kernel32.dll" (ByVal nAtom As UShort) As UShort
    Public Declare Unicode Function GlobalGetAtomName Lib "kernel32.dll" (ByVal nAtom As UShort, ByVal lpBuffer As System.Text.StringBuilder, ByVal nSize As Integer) As Integer
    Public Declare Unicode Function PostMessage Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Integer
    Public Declare Function DeleteObject Lib "gdi32.dll" (ByVal hObject As IntPtr) As Integer

    ''' <summary>
    ''' SetFLConfig indexes. No part gives these settings a number, so they are numbered here,
    ''' clear of the fl_cfg indexes in FLAPI.cs.
    ''' </summary>
    Public Enum FL_CFG_CODE
        cusflmaxbitmaps = 200
        cuslogo = 201
        cusicon = 202
        cusdragmode = 203
        cuscadpaneposition = 204
        autV1white = 205
        cusPrintAutoOut = 206
        cusNWCautoOut = 207
        cusTwoScreen = 208
        cusHwLines = 209
        cusV1layers = 210
        phwcurycles = 211
        oleback = 212
        curpprgrss = 213
    End Enum

    ''' <summary>
    ''' SendFLCommand commands (cachemode, cacherlse: numbered here, clear of fl_cmd) and the
    ''' GetFLStatus item channelok: 1 while the channel is open and not inside a command.
    ''' </summary>
    Public Enum FL_CMD_CODE
        channelok = 100
        cachemode = 900
        cacherlse = 901
    End Enum

    ''' <summary>
    ''' IdentifyFileType answers: 7 a DWF drawing; 19 and 20 the engine's own redline markup and
    ''' link files; 23 its help file.
    ''' </summary>
    Public Enum FL_FILE_TYPE
        DWF_FILE = 7
        AUT_FLM_FILE = 19
        AUT_FLT_FILE = 20
        AUT_FLM_AB_HELP_FILE = 23
    End Enum

    ''' <summary>
    ''' GetFLStatus item: 1 when a file is loaded in the channel.
    ''' </summary>
    Public Enum FLParam
        FL_FILEOPENED = 102
    End Enum

End Module
