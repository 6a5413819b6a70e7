''' <summary>
''' Engine commands, status and setting numbers, and the other constants the program names. A
''' number is the one 002's FLAPI.cs gives the same command, status or setting, or the one the
''' code sends literally for it (Ctrl+T sends 53, Ctrl+F tests status 98 and sends 725, the 3D
''' mode is setting 51, the Explorer sort setting 76); names with neither have numbers of their
''' own (settings from 80, statuses from 120, commands from 901).
''' </summary>
Module Declare_ConstantsEXE

    ''' <summary>
    ''' Each value is the number the engine receives, so the on and off members of a pair are two
    ''' separate commands. Examples are BW_VEC_ON and BW_VEC_OFF (175 and 176), SOLID_FILL_ON and
    ''' SOLID_FILL_OFF (205 and 206), and LL_SHOW_HIDDEN_ON and LL_SHOW_HIDDEN_OFF (164 and 165).
    ''' </summary>
    Public Enum eFL_Cmd
        ZOOM_EXTENT = 10
        ZOOM_IN = 12
        ZOOM_OUT = 13
        LAYER_SELECT_DISPLAY = 14
        BLK_IDENTIFY = 15
        DISPLAY_VIEWPOINT = 21
        RUBBER_PAN = 23
        SETUP_PRINTERS = 24
        DISPLAY_INFO = 52
        VIRTALL = 53
        ZOOM_PREVIOUS = 65
        VIEW_DWG_EXTNTS = 66
        DISPLAY_BOOKMARKS = 67
        CLIP_BITMAP = 70
        CLIP_VECTOR = 71
        RL_LEADER = 73
        CALC_DIST = 79
        COMBINED_DIST = 80
        RL_REVIEW = 92
        RL_LINE = 94
        RL_BOX = 95
        RL_CIRCLE = 96
        RL_SKETCH = 98
        RL_NOTE = 99
        RL_DELETE_FILE = 100
        FILE_OPTIONS = 102
        ''' <summary>
        ''' Same number, 103, as FLCommand.CMD_REDRAW, so either name sends the same command.
        ''' </summary>
        VIRTREGEN = 103
        LL_PREV_LINK = 104
        LL_BOX = 105
        LL_REVIEW = 110
        LL_DELETE_FILE = 111
        VIEW_DOC_FILE = 116
        RL_ARC_CP = 118
        RL_PLINE = 119
        RL_CLOUD = 120
        HISTORY_LINK = 135
        RL_HATCH = 148
        HATCH_FILL = 150
        RL_QUIT = 161
        LL_QUIT = 162
        LL_SHOW_HIDDEN_ON = 164
        LL_SHOW_HIDDEN_OFF = 165
        LL_FIRST_LINK = 167
        LL_PLINE = 168
        BLK_ATTR_FI = 171
        DB_LINKS_GET = 172
        GET_EXT_DATA = 173
        FI_ENTITIES = 174
        BW_VEC_ON = 175
        BW_VEC_OFF = 176
        DLG_LAYER_INFO = 177
        SOLID_FILL_ON = 205
        SOLID_FILL_OFF = 206
        TOGGLE_FILL_ON = 207
        TOGGLE_FILL_OFF = 208
        RL_STICKY = 209
        RL_FILL = 210
        RL_CREATE_SYMBOL = 211
        RL_PIC = 212
        RL_ARC_3P = 213
        RL_ARC_SER = 214
        RL_EDIT_PIC = 215
        RL_EDIT_NO_PIC = 216
        LL_EDIT_PIC = 217
        LL_EDIT_NO_PIC = 218
        CHANGE_PEN_COLOR = 381
        ROTATE_CW = 382
        ROTATE_CCW = 384
        ROTATE_90 = 385
        ROTATE_180 = 386
        ROTATE_270 = 387
        ROTATE_0 = 388
        CALC_AREA = 390
        AUTO_FILL = 392
        AUTO_FILL_OFF = 393
        OPTIONS_REDLINE = 398
        RL_CAPTURE = 400
        LL_CIRCLE = 405
        LL_CLOUD = 406
        LL_PIC = 407
        INVERT_RASTER = 410
        FI_CALIBRATE = 411
        SUB_6_TO_INTENSITY = 419
        SUB_3_TO_INTENSITY = 420
        ADD_3_TO_INTENSITY = 421
        ADD_6_TO_INTENSITY = 422
        CLIP_DATA = 425
        DLG_COPY_OPTIONS = 426
        SHOW_PAPER_ENTITIES = 435
        HIDE_PAPER_ENTITIES = 436
        ENA_PAPER_MARK = 437
        GRAYSCALE = 461
        COLOR_VEC = 462
        RL_ENA_ORTHO = 463
        RL_DIS_ORTHO = 464
        CH_PAGE = 492
        PREVIOUS_PAGE = 493
        NEXT_PAGE = 494
        FIRST_PAGE = 495
        LAST_PAGE = 496
        DISPLAY_ALL_VIEW_MARKS = 510
        RL_PLACE_VIEW_MARK = 511
        FI_INTRP_PICK_MODE = 725
        TOGGLE_FL_3D = 798
        ''' <summary>
        ''' The program's own numbers start here, above 798, the highest engine number in this enum,
        ''' so they do not collide with any command listed before them.
        ''' </summary>
        BLK_ATTR_DISPLAY = 901
        CLIP_BW_VECTOR = 902
        DEFAULT_LAYER_CONFIG = 903
        SHOW_3D_FOR_2D = 904
        NO_SHOW_3D_FOR_2D = 905
        RLU_UNDELETE = 906
        RL_CANCEL = 907
        RL_CREATE_DWG = 908
    End Enum

    ''' <summary>
    ''' Status numbers form their own series, apart from command and setting numbers: 98 here is not
    ''' the command RL_SKETCH, which is also 98.
    ''' </summary>
    Public Enum eFL_Stat
        DB_FILE_PNUM = 58
        PAGE_MARK_DISPLAYED = 80
        FI_PAPER_ENTITIES = 81
        DB_FILE_PAGE_COUNT = 86
        ''' <summary>
        ''' DB_CONNECTED and DB_DWG_FILE_TYPE are both status 98, so code comparing a returned
        ''' status sees the same number for either name, and a Select Case cannot tell them apart.
        ''' </summary>
        DB_CONNECTED = 98
        DB_DWG_FILE_TYPE = 98
    End Enum

    Public Enum eFL_Config
        ID_FL_INIT_VIEW = 22
        ''' <summary>
        ''' ID_FL_3D_PROJECTION shares 51 with CFGTYPE.HIDDEN_LINE_REMOVAL. The options dialog reads
        ''' that value as FTI_DEFAULT_3D_VIEW, so the 3D mode and the dialog's default 3D view are
        ''' one setting.
        ''' </summary>
        ID_FL_3D_PROJECTION = 51
        ID_RL_NOTE_ENTER = 80
    End Enum

    ''' <summary>
    ''' Setting numbers are sparse, with gaps such as 7, 9, 10 and 17. They are looked up by value,
    ''' so a member's number must match the engine's, not its place in the list.
    ''' </summary>
    Public Enum CFGTYPE
        VERIFY_FILES = 3
        MEASURE_MULTIPLIER = 4
        DISPLAY_XREFS = 5
        DISPLAY_FILLS = 6
        CIRCLE_QUALITY = 8
        INVISIBLE_ATTRIBUTE = 11
        USE_GLOBAL_REDLINE_FOLDER = 12
        USE_GLOBAL_LINKFILES = 13
        USE_GLOBAL_REDLINE_OPTIONS = 14
        USE_LAYER_CONFIG_FOLDER = 15
        USE_DGN_FONT_LIBRARY = 16
        DGN_MEASURE_MULTIPLIER = 18
        DEFAULT_MEASURE_UNITS = 19
        DEFAULT_CAD_UNITS = 20
        DGN_VIEW_NUMBER = 24
        USE_CTB_MODE = 25
        DEFAULT_REDLINE_SYMBOL = 27
        USE_DEFAULT_LINK_SYMBOL = 28
        PHOTOMETRIC_DEFAULT = 29
        USE_GLOBAL_REDLINE_DEFAULTS = 30
        ''' <summary>
        ''' Setting 31 is a different number from STATUSTYPE.VECTOR_MONO and FTS_MONO (48), despite
        ''' the same name, so the two cannot be swapped for each other.
        ''' </summary>
        VECTOR_MONO = 31
        PICK_BOX_SIZE = 33
        DEFAULT_PEN_WIDTH = 35
        REDLINE_SHOW_MARKS = 42
        RESTORE_LINK_ZOOM_PAN_STATUS = 44
        USE_DYNAMIC_PAN = 50
        HIDDEN_LINE_REMOVAL = 51
        USE_ACAD_FONT = 52
        MAX_SEGS_POLYLINE = 54
        MAX_HATCH_VERTICES = 55
        MAX_SPLINE_VERTICES = 56
        USE_DGN_DEFAULT_FONT = 57
        PRINT_STAMPS = 66
        SORT_DIR_LISTING = 76
        CAD_CYAN_GRAYSCALE = 81
        CAD_RED_GRAYSCALE = 82
        CAD_VIOLET_GRAYSCALE = 83
        COMPLEX_LINETYPE = 84
        DISPLAY_CAD_LINEWEIGHTS = 85
        FORCE_VECTOR_PRINT = 86
        IMAGE_DISPLAY = 87
        MAX_TILE_SIZE = 88
        MEASURE_DECIMAL_POINT = 89
        MONO_TO_GRAY = 90
        PRINT_BLACKnWHITE = 91
        USE_BACKGROUND_IMAGE_COLOR = 92
        USE_VMVIEW = 93
    End Enum

    ''' <summary>
    ''' The options dialog reads with these and writes with the CFGTYPE of the same setting.
    ''' </summary>
    Public Const FTI_PROMPTFORMISSINGFILES As Integer = CFGTYPE.VERIFY_FILES
    ''' <summary>
    ''' Each FTI constant is only a second name for a CFGTYPE value, often under a different name.
    ''' For example, FTI_USE_PCP is USE_CTB_MODE (25), FTI_MEASUREUNITS is DEFAULT_CAD_UNITS (20)
    ''' and FTI_LONG_DIST_UNITS is DEFAULT_MEASURE_UNITS (19). Renumbering a CFGTYPE member moves
    ''' its FTI constant with it.
    ''' </summary>
    Public Const FTI_LONG_DIST_MULTIPLIER As Integer = CFGTYPE.MEASURE_MULTIPLIER
    Public Const FTI_DISPLAYXREFS As Integer = CFGTYPE.DISPLAY_XREFS
    Public Const FTI_DISPLAY_ATTRIBUTES As Integer = CFGTYPE.INVISIBLE_ATTRIBUTE
    Public Const FTI_USE_DEFAULT_REDFILE_FOLDER As Integer = CFGTYPE.USE_GLOBAL_REDLINE_FOLDER
    Public Const FTI_USE_DEFAULT_REDCONFIG_FOLDER As Integer = CFGTYPE.USE_GLOBAL_REDLINE_OPTIONS
    Public Const FTI_USE_LAYER_CONFIG_FOLDER As Integer = CFGTYPE.USE_LAYER_CONFIG_FOLDER
    Public Const FTI_FONTLIBRARY As Integer = CFGTYPE.USE_DGN_FONT_LIBRARY
    Public Const FTI_DGN_MULTIPLIER As Integer = CFGTYPE.DGN_MEASURE_MULTIPLIER
    Public Const FTI_LONG_DIST_UNITS As Integer = CFGTYPE.DEFAULT_MEASURE_UNITS
    Public Const FTI_MEASUREUNITS As Integer = CFGTYPE.DEFAULT_CAD_UNITS
    Public Const FTI_DEFAULT_DGN_VIEW As Integer = CFGTYPE.DGN_VIEW_NUMBER
    Public Const FTI_USE_PCP As Integer = CFGTYPE.USE_CTB_MODE
    Public Const FTI_USE_DEFAULT_REDCELL As Integer = CFGTYPE.DEFAULT_REDLINE_SYMBOL
    Public Const FTI_USE_DEFAULT_LINKCELL As Integer = CFGTYPE.USE_DEFAULT_LINK_SYMBOL
    ''' <summary>
    ''' Setting 29, whose values are the LUMINANCE members, 2 to 5.
    ''' </summary>
    Public Const FTI_RASTER_CONTRAST As Integer = CFGTYPE.PHOTOMETRIC_DEFAULT
    Public Const FTI_APPLY_GLOBAL_SETTINGS As Integer = CFGTYPE.USE_GLOBAL_REDLINE_DEFAULTS
    Public Const FTI_PICKBOX_SIZE As Integer = CFGTYPE.PICK_BOX_SIZE
    Public Const FTI_PRINT_AS_MONO_MIN_PEN As Integer = CFGTYPE.DEFAULT_PEN_WIDTH
    Public Const FTI_DISPLAY_VIEW_SYMBOLS As Integer = CFGTYPE.REDLINE_SHOW_MARKS
    Public Const FTI_RESTORE_LINK_ZMSTATE As Integer = CFGTYPE.RESTORE_LINK_ZOOM_PAN_STATUS
    Public Const FTI_DEFAULT_3D_VIEW As Integer = CFGTYPE.HIDDEN_LINE_REMOVAL
    Public Const FTI_USEFONTPATH As Integer = CFGTYPE.USE_ACAD_FONT
    Public Const FTI_MAXSEGMENTLIMIT As Integer = CFGTYPE.MAX_SEGS_POLYLINE
    Public Const FTI_MAXHATCHLIMIT As Integer = CFGTYPE.MAX_HATCH_VERTICES
    Public Const FTI_MAXSPLINELIMIT As Integer = CFGTYPE.MAX_SPLINE_VERTICES
    Public Const FTI_DEFAULTFONT As Integer = CFGTYPE.USE_DGN_DEFAULT_FONT
    Public Const FTI_GRAYSCALECR As Integer = CFGTYPE.CAD_CYAN_GRAYSCALE
    Public Const FTI_GRAYSCALEBWR As Integer = CFGTYPE.CAD_RED_GRAYSCALE
    Public Const FTI_GRAYSCALEVECTOR As Integer = CFGTYPE.CAD_VIOLET_GRAYSCALE
    Public Const FTI_USE_LINEWEIGHT As Integer = CFGTYPE.DISPLAY_CAD_LINEWEIGHTS
    Public Const FTI_FORCE_VECTOR_PRINT As Integer = CFGTYPE.FORCE_VECTOR_PRINT
    Public Const FTI_TILE_MAX_PRT_SIZE As Integer = CFGTYPE.MAX_TILE_SIZE
    Public Const FTI_MEASURE_DECIMAL_PLACES As Integer = CFGTYPE.MEASURE_DECIMAL_POINT
    Public Const FTI_USE_PHOTOMETRICFLAG As Integer = CFGTYPE.MONO_TO_GRAY
    Public Const FTI_PRINT_BLACK_WHITE As Integer = CFGTYPE.PRINT_BLACKnWHITE
    Public Const FTI_USE_BACKGROUND_IMAGE_COLOR As Integer = CFGTYPE.USE_BACKGROUND_IMAGE_COLOR
    Public Const FTI_FILEOPENMODE As Integer = CFGTYPE.USE_VMVIEW

    ''' <summary>
    ''' Status numbers are separate from setting numbers: SCROLLBARS_ON is status 3, while setting 3
    ''' is CFGTYPE.VERIFY_FILES.
    ''' </summary>
    Public Enum STATUSTYPE
        SCROLLBARS_ON = 3
        CIRCLE_SMOOTHNESS = 14
        GASGAUGE_ON = 35
        VECTOR_MONO = 48
        LAYOUT_TABS_ON = 101
    End Enum

    Public Const FTS_USESCROLLBAR As Integer = STATUSTYPE.SCROLLBARS_ON
    ''' <summary>
    ''' The FTS constants with no STATUSTYPE member give their status numbers literally: 10, 12, 54,
    ''' 106 and 120.
    ''' </summary>
    Public Const FTS_USE_DGN_LINETYPES As Integer = 10
    ''' <summary>
    ''' Status 12, while the matching setting, CFGTYPE.DISPLAY_FILLS, is 6.
    ''' </summary>
    Public Const FTS_DISPLAY_FILL As Integer = 12
    Public Const FTS_CIRCLE_SMOOTHNESS As Integer = STATUSTYPE.CIRCLE_SMOOTHNESS
    Public Const FTS_USEPICGAGE As Integer = STATUSTYPE.GASGAUGE_ON
    Public Const FTS_MONO As Integer = STATUSTYPE.VECTOR_MONO
    Public Const FTS_ENABLE_STAMPING As Integer = 54
    Public Const FTS_GUITABSENABLED As Integer = STATUSTYPE.LAYOUT_TABS_ON
    Public Const FTS_DYNAMIC_PAN As Integer = 106
    Public Const FTS_PLOTLOADED As Integer = 120

    ''' <summary>
    ''' Each on and off pair shares a name with a STATUSTYPE member but has different numbers.
    ''' Scroll bars, for example, are status 3 but commands 125 and 169, so a status number cannot
    ''' be sent as the command.
    ''' </summary>
    Public Enum CMND
        SCROLLBARS_ON = 125
        SCROLLBARS_OFF = 169
        GASGAUGE_ON = 200
        GASGAUGE_OFF = 201
        LAYOUT_TABS_ON = 717
        LAYOUT_TABS_OFF = 718
    End Enum

    ''' <summary>
    ''' Raster contrast, as the options dialog reads it back: 2 lightest to 5 darkest.
    ''' </summary>
    Public Enum LUMINANCE
        BRIGHTEST = 2
        BRIGHT = 3
        DARK = 4
        DARKEST = 5
    End Enum

    Public Enum Units
        ''' <summary>
        ''' INCHES is 0, the value of a Units variable never assigned. USER_DEFINED, at 2, lies
        ''' between FEET and CENTIMETERS, so the values are not in order of length.
        ''' </summary>
        INCHES = 0
        FEET = 1
        USER_DEFINED = 2
        CENTIMETERS = 3
        METERS = 4
    End Enum

    Public Enum CADUNIT
        MASTER = 0
        ''' <summary>
        ''' The brackets are needed because Sub is a Visual Basic keyword; code still writes it as
        ''' CADUNIT.SUB.
        ''' </summary>
        [SUB] = 1
        DESIGN = 2
    End Enum

    Public Enum VMVIEW
        MODELSPACE = 0
        LASTSAVED = 1
        PAPERSPACE = 2
    End Enum

    ''' <summary>
    ''' Both reach FL_Event_Handler's symbols-changed event.
    ''' </summary>
    Public Enum SystemEvents
        LINK_FILE_SYMBOL_CHANGED = 52
        REDLINE_SYMBOL_CHANGED = 52
    End Enum

    ''' <summary>
    ''' The positions run in two rows of three, left to right: 1 to 3 along the top and 4 to 6 along
    ''' the bottom. No member is 0, so an Integer left at its default matches no position.
    ''' </summary>
    Public Enum FLPrintPositionType
        UpperLeft = 1
        UpperCenter = 2
        UpperRight = 3
        LowerLeft = 4
        LowerCenter = 5
        LowerRight = 6
    End Enum

    ''' <summary>
    ''' Rights 1 to 24 are the ones GetFLPermissions asks HasRight for.
    ''' </summary>
    Public Enum flRight
        RT_GLOBAL_OPTIONS = 25
    End Enum

    ''' <summary>
    ''' Any engine result other than 0 or 1 matches neither member, so testing for FL_SUCCESS and
    ''' testing for "not FL_FAIL" can disagree.
    ''' </summary>
    Public Enum FLBool
        FL_FAIL = 0
        FL_SUCCESS = 1
    End Enum

    Public Enum FLStatus
        CMD_ST_FILE_LOADED = 47
    End Enum

    Public Enum FLLayerAtt
        LA_VISIBLE = 1
        LA_COLOR = 2
    End Enum

    Public Enum FLConfigItem
        CI_LAYER_CONFIG_NAME = 45
    End Enum

    Public Enum FLCommand
        CMD_REDRAW = 103
        CMD_EDIT_LAYER_CONFIG = 143
    End Enum

    ''' <summary>
    ''' Images of Ilist_Buttons, whose order the Buttons enum gives.
    ''' </summary>
    Public Enum ImageIndex
        Layout = Buttons.ID_PaperSpace
        Model = Buttons.ID_StoredViews
    End Enum

    ''' <summary>
    ''' The answers of FLCanHandleThisFile.
    ''' </summary>
    Public Enum Result
        ''' <summary>
        ''' Zero is the default of an unassigned Result, so an answer never set reads as
        ''' None_DoesNotHandlethisfileExtension.
        ''' </summary>
        None_DoesNotHandlethisfileExtension = 0
        Fast_viewcanHandlethisfileExtension = 1
        RequiresPro = 2
    End Enum

    ''' <summary>
    ''' Engine events that carry image data, as FL_Event_Item copies them (24, 25 and 43).
    ''' </summary>
    Public Enum EventTypeConstants
        EVENT_IMAGE_READY = 24
        EVENT_NEW_IMAGE_READY = 25
        EVENT_IMAGE_PTR_READY = 43
        EVENT_FULLSIZE_IMAGE_READY = 57
        EVENT_BUF_UPDATE_READY = 58
    End Enum

    ''' <summary>
    ''' Event codes the files panel of fltools passes in WParam to its parent's callback.
    ''' </summary>
    Public Enum FL_PANEL_EVENTS
        ''' <summary>
        ''' The codes run 1 to 10 with no 0, so a WParam of 0 matches no panel event.
        ''' </summary>
        FILE_TAB_EVENT_FILE_SELCHANGE = 1
        FILE_TAB_EVENT_FILE_DBLCLK = 2
        FILE_TAB_EVENT_GOT_FOCUS = 3
        FILE_TAB_EVENT_FILE_START_DRAG = 4
        FILE_TAB_EVENT_FILE_END_DRAG = 5
        FILE_TAB_EVENT_NEED_FILETYPES = 6
        FILE_TAB_EVENT_FILETYPES_DROPPED = 7
        FILE_TAB_EVENT_FOLDER_RT_BUTTON = 8
        FILE_TAB_EVENT_KEYPRESS = 9
        FILE_TAB_EVENT_CURDIR_CHANGED = 10
    End Enum

End Module
