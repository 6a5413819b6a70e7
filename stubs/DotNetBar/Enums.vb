' Stand-in for DevComponents DotNetBar: the enumerations the suite names.
Namespace DevComponents.DotNetBar
    Public Enum eStyle
        Office2007Blue
        Office2007Silver
        Office2007Black
        Office2007VistaGlass
        Office2010Silver
        Office2010Blue
        Office2010Black
        Windows7Blue
        VisualStudio2010Blue
        Office2013
        Office2016
        OfficeMobile2014
        VisualStudio2012Dark
        VisualStudio2012Light
        OfficeXP
        VisualStudio2005
        Office2003
        OfficeUITab
    End Enum
    Public Enum eDotNetBarStyle
        OfficeXP
        Office2003
        VS2005
        Office2007
        Office2010
        Windows7
        OfficeMobile2014
        StyleManagerControlled
    End Enum
    Public Enum eColorSchemePart
        None
        PanelBorder
        PanelText
        PanelBackground
        PanelBackground2
        BarDockedBorder
        BarBackground
        BarBackground2
        ItemText
        BarDockedBackground
        Custom
    End Enum
    Public Enum eCornerType
        Inherit
        Square
        Rounded
        Diagonal
        Rectangular
    End Enum
    Public Enum eButtonColor
        None
        Flat
        BlueWithBackground
        OrangeWithBackground
        Office2007WithBackground
        BlueOrb
        Orange
    End Enum
    Public Enum eStyleBorderType
        None
        Solid
        Dash
        Dot
    End Enum
    Public Enum eBorderType
        None
        SingleLine
        RaisedInner
        Etched
        Bump
        Sunken
        DoubleLine
    End Enum
    Public Enum eCheckBoxStyle
        CheckBox
        RadioButton
    End Enum
    Public Enum eStyleTextAlignment
        Near
        Center
        Far
    End Enum
    Public Enum eShortcut
        ''' <summary>
        ''' Only ten shortcuts are defined here, whereas the DotNetBar enumeration also lists the
        ''' other function keys and many more Ctrl, Shift and Alt combinations, so any other
        ''' shortcut name does not compile against this stub.
        ''' </summary>
        None = 0
        F1 = Keys.F1
        Del = Keys.Delete
        Ins = Keys.Insert
        CtrlA = Keys.Control Or Keys.A
        CtrlC = Keys.Control Or Keys.C
        CtrlV = Keys.Control Or Keys.V
        CtrlX = Keys.Control Or Keys.X
        CtrlY = Keys.Control Or Keys.Y
        CtrlZ = Keys.Control Or Keys.Z
    End Enum
    Public Enum eDockSide
        None
        Left
        Right
        Top
        Bottom
        Document
    End Enum
    Public Enum eBarType
        Toolbar
        MenuBar
        StatusBar
        DockWindow
    End Enum
    Public Enum eMenuVisibility
        VisibleAlways
        VisibleIfRecentlyUsed
    End Enum
    Public Enum eTabStripAlignment
        Top
        Bottom
        Left
        Right
    End Enum
    Public Enum eDockContainerClose
        Inherit
        Yes
        No
    End Enum
    Public Enum eLayoutType
        Toolbar
        DockContainer
        TaskList
    End Enum
    Public Enum eGrabHandleStyle
        None
        Office2003
        ResizeHandle
    End Enum
    Public Enum eOrientation
        Horizontal
        Vertical
    End Enum
    Public Enum ePopupType
        Menu
        ToolBar
        Container
    End Enum
    Public Enum eSplitterStyle
        [Default]
        Office2007
    End Enum
    Public Enum eItemAlignment
        Near
        Center
        Far
    End Enum
    Public Enum eImagePosition
        Left
        Top
        Right
        Bottom
    End Enum
    Public Enum eBarState
        Docked
        Floating
        Popup
        AutoHide
    End Enum
End Namespace
