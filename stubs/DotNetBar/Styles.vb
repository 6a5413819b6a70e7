' Stand-in for DevComponents DotNetBar: style objects (ElementStyle, ItemStyle, ColorEx, ColorScheme)
' that hold the values the Designers set.
Namespace DevComponents.DotNetBar
    ''' <summary>A colour given either directly or as a part of the colour scheme.</summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Class ColorEx
        Public Property Color As Color = Color.Empty
        Public Property ColorSchemePart As eColorSchemePart = eColorSchemePart.None
    End Class

    ''' <summary>Panel style (PanelEx.Style, ExpandablePanel.TitleStyle).</summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Class ItemStyle
        Public ReadOnly Property BackColor1 As New ColorEx
        Public ReadOnly Property BackColor2 As New ColorEx
        Public ReadOnly Property BorderColor As New ColorEx
        Public ReadOnly Property ForeColor As New ColorEx
        Public Property GradientAngle As Integer = 90
        Public Property Border As eBorderType = eBorderType.None
        Public Property Alignment As StringAlignment = StringAlignment.Near
        Public Property CornerDiameter As Integer = 4
    End Class

    ''' <summary>Element style (GroupPanel.Style, BackgroundStyle, TextBoxX.Border, style classes).</summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Class ElementStyle
        Inherits Component
        ''' <summary>
        ''' These are plain auto-properties that send no change notice. DotNetBar's ElementStyle
        ''' raises StyleChanged from its setters so that a control using the style repaints.
        ''' </summary>
        Public Property [Class] As String = ""
        Public Property CornerType As eCornerType = eCornerType.Inherit
        Public Property CornerDiameter As Integer
        Public Property BackColor As Color = Color.Empty
        Public Property BackColor2 As Color = Color.Empty
        Public Property BackColorSchemePart As eColorSchemePart
        Public Property BackColor2SchemePart As eColorSchemePart
        Public Property BackColorGradientAngle As Integer
        Public Property BorderColor As Color = Color.Empty
        Public Property BorderColorSchemePart As eColorSchemePart
        Public Property BorderGradientAngle As Integer
        Public Property BorderBottom As eStyleBorderType
        Public Property BorderLeft As eStyleBorderType
        Public Property BorderRight As eStyleBorderType
        Public Property BorderTop As eStyleBorderType
        Public Property BorderBottomWidth As Integer
        Public Property BorderLeftWidth As Integer
        Public Property BorderRightWidth As Integer
        Public Property BorderTopWidth As Integer
        Public Property TextColor As Color = Color.Empty
        Public Property TextColorSchemePart As eColorSchemePart
        Public Property TextAlignment As eStyleTextAlignment
        Public Property TextLineAlignment As eStyleTextAlignment = eStyleTextAlignment.Center
    End Class

    ''' <summary>The legacy colour scheme (PanelEx.ColorScheme, ColorTable.LegacyColors).</summary>
    Public Class ColorScheme
        Public Property PanelBackground As Color = SystemColors.Control
        Public Property PanelBackground2 As Color = SystemColors.ControlLight
        Public Property PanelText As Color = SystemColors.ControlText
        Public Property PanelBorder As Color = SystemColors.ControlDark
        Public Property ItemDesignTimeBorder As Color = Color.Black

    End Class
End Namespace
