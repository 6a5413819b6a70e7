' Stand-in for DevComponents DotNetBar: StyleManager, the global renderer and its colour table.
' The renderer draws nothing; its colour table answers plain colours derived from the managed style.
Namespace DevComponents.DotNetBar.Metro.ColorTables
    Public Structure MetroColorGeneratorParameters
        Public CanvasColor As Color
        Public BaseColor As Color
        Public Sub New(canvasColor As Color, baseColor As Color)
            Me.CanvasColor = canvasColor
            Me.BaseColor = baseColor
        End Sub
    End Structure
End Namespace

Namespace DevComponents.DotNetBar
    ''' <summary>Application-wide style: setting ManagerStyle or ManagerColorTint rebuilds the global colour table.</summary>
    Public Class StyleManager
        Inherits Component
        Private Shared sStyle As eStyle = eStyle.Office2007Blue
        Private Shared sTint As Color = Color.Empty

        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public Property ManagerStyle As eStyle
            Get
                Return sStyle
            End Get
            Set(value As eStyle)
                sStyle = value
                Rendering.GlobalManager.Renderer.ApplyStyle(sStyle, sTint)
            End Set
        End Property

        Public Property ManagerColorTint As Color
            Get
                Return sTint
            End Get
            Set(value As Color)
                sTint = value
                Rendering.GlobalManager.Renderer.ApplyStyle(sStyle, sTint)
            End Set
        End Property

        ''' <summary>
        ''' MetroColorParameters is only stored in this stub: setting it neither rebuilds nor
        ''' changes any colour table. DotNetBar's StyleManager regenerates its Metro colours from
        ''' the canvas and base colours given here.
        ''' </summary>
        Public Property MetroColorParameters As Metro.ColorTables.MetroColorGeneratorParameters
    End Class
End Namespace

Namespace DevComponents.DotNetBar.Rendering
    Public NotInheritable Class GlobalManager
        Private Shared sRenderer As New Office2007Renderer
        Private Sub New()
        End Sub
        Public Shared ReadOnly Property Renderer As Office2007Renderer
            Get
                Return sRenderer
            End Get
        End Property
    End Class

    Public NotInheritable Class ElementStyleClassKeys
        Private Sub New()
        End Sub
        Public Shared ReadOnly TextBoxBorderKey As String = "TextBoxBorder"
    End Class

    Public Class BaseRenderer
    End Class

    Public Class Office2007Renderer
        Inherits BaseRenderer
        Private mColorTable As Office2007ColorTable = New Office2007ColorTable(eStyle.Office2007Blue, Color.Empty)
        Public Event ColorTableChanged As EventHandler

        Public Property ColorTable As Office2007ColorTable
            Get
                Return mColorTable
            End Get
            Set(value As Office2007ColorTable)
                mColorTable = value
                RaiseEvent ColorTableChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Friend Sub ApplyStyle(style As eStyle, tint As Color)
            ColorTable = New Office2007ColorTable(style, tint)
        End Sub
    End Class

    Public Class LinearGradientColorTable
        Public Property Start As Color
        Public Property [End] As Color
        Public Sub New()
        End Sub
        Public Sub New(start As Color, [end] As Color)
            Me.Start = start
            Me.End = [end]
        End Sub
    End Class

    Public Class Office2007ButtonItemStateColorTable
        Public Property TopBackground As LinearGradientColorTable
        Public Property BottomBackground As LinearGradientColorTable
        Public Property TopBackgroundHighlight As LinearGradientColorTable
        Public Property BottomBackgroundHighlight As LinearGradientColorTable
        Public Property OuterBorder As LinearGradientColorTable
        Public Property Text As Color
    End Class

    Public Class Office2007ButtonItemColorTable
        Public Property Name As String = ""
        Public Property [Default] As Office2007ButtonItemStateColorTable
        Public Property MouseOver As Office2007ButtonItemStateColorTable
        Public Property Pressed As Office2007ButtonItemStateColorTable
        Public Property Checked As Office2007ButtonItemStateColorTable
        Public Property Disabled As Office2007ButtonItemStateColorTable
    End Class

    Public Class Office2007ButtonItemColorTableCollection
        Inherits System.Collections.ObjectModel.Collection(Of Office2007ButtonItemColorTable)
        Default Public Overloads ReadOnly Property Item(name As String) As Office2007ButtonItemColorTable
            Get
                For Each t In Me
                    If String.Equals(t.Name, name, StringComparison.OrdinalIgnoreCase) Then Return t
                Next
                Return Nothing
            End Get
        End Property
    End Class

    Public Class Office2007CheckBoxStateColorTable
        Public Property CheckBorder As Color
        Public Property CheckInnerBorder As Color
        Public Property CheckBackground As LinearGradientColorTable
        Public Property CheckInnerBackground As LinearGradientColorTable
        Public Property CheckSign As LinearGradientColorTable
        Public Property Text As Color
    End Class

    Public Class Office2007CheckBoxColorTable
        Public Property [Default] As Office2007CheckBoxStateColorTable
        Public Property MouseOver As Office2007CheckBoxStateColorTable
        Public Property Disabled As Office2007CheckBoxStateColorTable
    End Class

    Public Class Office2007ComboBoxStateColorTable
        Public Property Border As Color
    End Class

    Public Class Office2007ComboBoxColorTable
        Public Property DefaultStandalone As Office2007ComboBoxStateColorTable
    End Class

    Public Class Office2007FormStateColorTable
        Public Property BorderColors As Color()
        Public Property CaptionTopBackground As LinearGradientColorTable
        Public Property CaptionText As Color
    End Class

    Public Class Office2007FormColorTable
        Public Property BackColor As Color
        Public Property Active As Office2007FormStateColorTable
        Public Property Inactive As Office2007FormStateColorTable
    End Class

    Public Class Office2007BarColorTable
        Public Property ToolbarTopBackground As LinearGradientColorTable
        Public Property ToolbarBottomBackground As LinearGradientColorTable
        Public Property StatusBarTopBorder As Color
    End Class

    Public Class Office2007TabItemStateColorTable
        Public Property TopBackground As LinearGradientColorTable
        Public Property BottomBackground As LinearGradientColorTable
        Public Property InnerBorder As Color
        Public Property OuterBorder As Color
        Public Property Text As Color
    End Class

    Public Class Office2007TabColorTable
        Public Property TabBackground As LinearGradientColorTable
        Public Property TabPanelBackground As LinearGradientColorTable
        Public Property TabPanelBorder As Color
        Public Property [Default] As Office2007TabItemStateColorTable
        Public Property MouseOver As Office2007TabItemStateColorTable
        Public Property Selected As Office2007TabItemStateColorTable
    End Class

    Public Class Office2007RibbonTabItemStateColorTable
        Public Property Text As Color
    End Class

    Public Class Office2007RibbonTabItemColorTable
        Public Property Name As String = ""
        Public Property [Default] As Office2007RibbonTabItemStateColorTable
    End Class

    Public Class Office2007RibbonTabItemColorTableCollection
        Inherits System.Collections.ObjectModel.Collection(Of Office2007RibbonTabItemColorTable)
    End Class

    ''' <summary>Style classes by key (answers an ElementStyle for any key asked).</summary>
    Public Class ElementStyleCollection
        Private ReadOnly mStyles As New Dictionary(Of String, ElementStyle)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly mOwner As Office2007ColorTable
        Friend Sub New(owner As Office2007ColorTable)
            mOwner = owner
        End Sub
        Default Public ReadOnly Property Item(key As String) As ElementStyle
            Get
                Dim s As ElementStyle = Nothing
                If key Is Nothing Then key = ""
                If Not mStyles.TryGetValue(key, s) Then
                    s = New ElementStyle With {.Class = key, .BorderColor = mOwner.Border, .BackColor = mOwner.Window, .TextColor = mOwner.Text}
                    mStyles(key) = s
                End If
                Return s
            End Get
        End Property
    End Class

    ''' <summary>The colour table: every colour is a plain colour derived from the style's base colours.</summary>
    Public Class Office2007ColorTable
        Friend ReadOnly Face As Color
        Friend ReadOnly Light As Color
        Friend ReadOnly Dark As Color
        Friend ReadOnly Border As Color
        Friend ReadOnly Text As Color
        Friend ReadOnly Window As Color
        Friend ReadOnly Accent As Color

        Public ReadOnly Property ButtonItemColors As New Office2007ButtonItemColorTableCollection
        Public ReadOnly Property RibbonTabItemColors As New Office2007RibbonTabItemColorTableCollection
        Public Property CheckBoxItem As Office2007CheckBoxColorTable
        Public Property ComboBox As Office2007ComboBoxColorTable
        Public Property Form As Office2007FormColorTable
        Public Property Bar As Office2007BarColorTable
        Public Property TabControl As Office2007TabColorTable
        Public Property LegacyColors As ColorScheme
        Public ReadOnly Property StyleClasses As ElementStyleCollection

        Public Sub New()
            Me.New(eStyle.Office2007Blue, Color.Empty)
        End Sub

        Public Sub New(style As eStyle, tint As Color)
            Select Case style
                Case eStyle.Office2007Black, eStyle.Office2010Black, eStyle.VisualStudio2012Dark
                    Face = Color.FromArgb(83, 83, 83) : Text = Color.White : Window = Color.FromArgb(64, 64, 64)
                Case eStyle.Office2007Silver, eStyle.Office2010Silver, eStyle.VisualStudio2012Light, eStyle.Office2013, eStyle.Office2016, eStyle.OfficeMobile2014
                    Face = Color.FromArgb(235, 236, 239) : Text = Color.Black : Window = Color.White
                Case Else
                    Face = Color.FromArgb(213, 228, 242) : Text = Color.FromArgb(21, 66, 139) : Window = Color.White
            End Select
            If Not tint.IsEmpty AndAlso tint.A > 0 Then Face = Blend(Face, tint, 0.35)
            Light = Blend(Face, Color.White, 0.5)
            Dark = Blend(Face, Color.Black, 0.25)
            Border = Blend(Face, Color.Black, 0.45)
            Accent = If(tint.IsEmpty OrElse tint.A = 0, Color.FromArgb(255, 189, 105), tint)

            For Each name In New String() {"Orange", "OrangeWithBackground", "Blue", "BlueWithBackground", "Office2007WithBackground", "BlueOrb", "Magenta", "MagentaWithBackground", "Flat", "Default"}
                Dim accentColor As Color = If(name.StartsWith("Blue"), Color.FromArgb(150, 190, 235), Accent)
                ButtonItemColors.Add(New Office2007ButtonItemColorTable With {
                    .Name = name,
                    .Default = ButtonState(Light, Face, Text),
                    .MouseOver = ButtonState(Blend(accentColor, Color.White, 0.5), accentColor, Text),
                    .Pressed = ButtonState(accentColor, Blend(accentColor, Color.Black, 0.15), Text),
                    .Checked = ButtonState(Blend(accentColor, Color.White, 0.3), accentColor, Text),
                    .Disabled = ButtonState(Light, Light, SystemColors.GrayText)})
            Next
            RibbonTabItemColors.Add(New Office2007RibbonTabItemColorTable With {
                .Name = "Default",
                .Default = New Office2007RibbonTabItemStateColorTable With {.Text = Text}})

            CheckBoxItem = New Office2007CheckBoxColorTable With {
                .Default = CheckState(Border, Text),
                .MouseOver = CheckState(Blend(Border, Accent, 0.5), Text),
                .Disabled = CheckState(SystemColors.GrayText, SystemColors.GrayText)}
            ComboBox = New Office2007ComboBoxColorTable With {
                .DefaultStandalone = New Office2007ComboBoxStateColorTable With {.Border = Border}}
            Form = New Office2007FormColorTable With {
                .BackColor = Face,
                .Active = New Office2007FormStateColorTable With {.BorderColors = New Color() {Dark, Border, Face, Light}, .CaptionTopBackground = Grad(Light, Face), .CaptionText = Text},
                .Inactive = New Office2007FormStateColorTable With {.BorderColors = New Color() {Face, Border, Light, Light}, .CaptionTopBackground = Grad(Light, Light), .CaptionText = SystemColors.GrayText}}
            Bar = New Office2007BarColorTable With {
                .ToolbarTopBackground = Grad(Light, Face), .ToolbarBottomBackground = Grad(Face, Dark),
                .StatusBarTopBorder = Border}
            TabControl = New Office2007TabColorTable With {
                .TabBackground = Grad(Face, Face), .TabPanelBackground = Grad(Light, Face), .TabPanelBorder = Border,
                .Default = TabState(Face, Dark, Text),
                .MouseOver = TabState(Light, Accent, Text),
                .Selected = TabState(Window, Light, Text)}
            LegacyColors = New ColorScheme With {
                .PanelBackground = Light, .PanelBackground2 = Face, .PanelText = Text, .PanelBorder = Border}
            StyleClasses = New ElementStyleCollection(Me)
        End Sub

        Private Shared Function Blend(a As Color, b As Color, f As Double) As Color
            Return Color.FromArgb(CInt(a.R + (CInt(b.R) - a.R) * f), CInt(a.G + (CInt(b.G) - a.G) * f), CInt(a.B + (CInt(b.B) - a.B) * f))
        End Function
        Private Shared Function Grad(a As Color, b As Color) As LinearGradientColorTable
            Return New LinearGradientColorTable(a, b)
        End Function
        Private Function ButtonState(top As Color, bottom As Color, textColor As Color) As Office2007ButtonItemStateColorTable
            Return New Office2007ButtonItemStateColorTable With {
                .TopBackground = Grad(top, Blend(top, bottom, 0.5)), .BottomBackground = Grad(Blend(top, bottom, 0.5), bottom),
                .TopBackgroundHighlight = Grad(Light, top), .BottomBackgroundHighlight = Grad(bottom, Light),
                .OuterBorder = Grad(Border, Border), .Text = textColor}
        End Function
        Private Function CheckState(border As Color, textColor As Color) As Office2007CheckBoxStateColorTable
            Return New Office2007CheckBoxStateColorTable With {
                .CheckBorder = border, .CheckInnerBorder = Blend(border, Color.White, 0.5),
                .CheckBackground = Grad(Window, Light), .CheckInnerBackground = Grad(Light, Face),
                .CheckSign = Grad(textColor, textColor), .Text = textColor}
        End Function
        Private Function TabState(top As Color, bottom As Color, textColor As Color) As Office2007TabItemStateColorTable
            Return New Office2007TabItemStateColorTable With {
                .TopBackground = Grad(top, Blend(top, bottom, 0.5)), .BottomBackground = Grad(Blend(top, bottom, 0.5), bottom),
                .InnerBorder = Light, .OuterBorder = Border, .Text = textColor}
        End Function
    End Class
End Namespace
