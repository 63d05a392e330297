' A small stand-in for DevComponents DotNetBar, written from this program's callers.
' Only the enumeration members the program names are declared; the program casts some raw values
' (for example eDotNetBarStyle 9 or eColorSchemePart 51-54), which need no member of their own.

Imports System.Windows.Forms

Namespace DevComponents.DotNetBar

    Public Enum eCornerType
        Square
    End Enum

    Public Enum eImagePosition
        Left
        Top
        Right
    End Enum

    Public Enum eDotNetBarStyle
        StyleManagerControlled
        Office2007
        Windows7
        Office2003
        Office2010
    End Enum

    Public Enum eColorSchemePart
        None
        PanelBackground
        PanelBackground2
        PanelBorder
        PanelText
        BarDockedBorder
        ItemText
        BarBackground
        BarBackground2
        ItemPressedBackground
        ItemPressedBackground2
    End Enum

    Public Enum eBorderType
        None
        SingleLine
    End Enum

    ''' <summary>
    ''' Default shows only the image when the button has one; ImageAndText always shows the text too.
    ''' </summary>
    Public Enum eButtonStyle
        [Default]
        ImageAndText
    End Enum

    Public Enum eButtonColor
        OrangeWithBackground
        BlueWithBackground
        Office2007WithBackground
        Flat
        BlueOrb
    End Enum

    Public Enum eTooltipColor
        [Default]
    End Enum

    ''' <summary>
    ''' The values are the matching System.Windows.Forms.Keys combinations.
    ''' </summary>
    Public Enum eShortcut
        None = 0
        CtrlN = Keys.Control Or Keys.N
        CtrlO = Keys.Control Or Keys.O
        CtrlS = Keys.Control Or Keys.S
        CtrlA = Keys.Control Or Keys.A
        CtrlDel = Keys.Control Or Keys.Delete
        CtrlX = Keys.Control Or Keys.X
        CtrlC = Keys.Control Or Keys.C
        CtrlV = Keys.Control Or Keys.V
        CtrlE = Keys.Control Or Keys.E
        CtrlZ = Keys.Control Or Keys.Z
        CtrlY = Keys.Control Or Keys.Y
        F1 = Keys.F1
        F2 = Keys.F2
        Del = Keys.Delete
        Ins = Keys.Insert
    End Enum

    Public Enum eHorizontalItemsAlignment
        Near
        Center
    End Enum

    Public Enum eVerticalItemsAlignment
        Top
        Middle
    End Enum

    Public Enum eOrientation
        Horizontal
        Vertical
    End Enum

    Public Enum eStyleBorderType
        None
        Solid
    End Enum

    Public Enum eBorderSide
        None = 0
        Bottom = 2
    End Enum

    Public Enum eStyleTextAlignment
        Near
        Center
    End Enum

    Public Enum eSplitterStyle
        Office2007
    End Enum

    Public Enum eMenuVisibility
        VisibleAlways
    End Enum

    ''' <summary>
    ''' Toolbar lays a bar's items out in a row; DockContainer shows its DockContainerItem's control
    ''' under the bar's caption.
    ''' </summary>
    Public Enum eLayoutType
        Toolbar
        DockContainer
    End Enum

    Public Enum eItemAlignment
        Near
        Far
    End Enum

    Public Enum eGrabHandleStyle
        None
        ResizeHandle
    End Enum

    Public Enum eDockSide
        None
        Document
    End Enum

End Namespace

Namespace DevComponents.DotNetBar.Metro

    Public Enum eMetroTileColor
        [Default]
    End Enum

End Namespace
