' Exposes colors from DotNetBar's global Office 2007 renderer as flat, read-only Color properties,
' so other code can paint its own controls to match the active DotNetBar color table. The
' constructor captures GlobalManager.Renderer once. Every property then reads mRenderer.ColorTable
' again on each get, so changes made to that table's contents later show up on the next read. A
' renderer assigned to GlobalManager after construction is not seen, because the stored reference
' is never refreshed. The ComboBox button properties forward to the Button properties rather than
' reading the table, so both follow the same "OrangeWithBackground" button color set. The only
' other state is mElementStyle, which only TextBoxBorder writes.
Imports DevComponents.DotNetBar.Rendering
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Metro.ColorTables

Public Class FormColorsClass

#Region "Constructor"
    Public Sub New()
        ' CType throws InvalidCastException if the global renderer is not an Office2007Renderer.
        ' If the renderer is Nothing, construction succeeds but every property getter throws
        ' NullReferenceException on its first read, because each one dereferences mRenderer.
        mRenderer = CType(GlobalManager.Renderer, Office2007Renderer)
    End Sub
#End Region

#Region "Members"
    ''' <summary>
    ''' Held for the object's lifetime and never reassigned, so all properties read from the
    ''' renderer that was current when the instance was created.
    ''' </summary>
    Private mRenderer As Office2007Renderer
    ''' <summary>
    ''' Scratch holder for TextBoxBorder only; nothing else reads it, and each TextBoxBorder call
    ''' overwrites it.
    ''' </summary>
    Private mElementStyle As ElementStyle
#End Region

#Region "Buttons"
    ''' <summary>
    ''' Reads only the Start color of the outer border gradient for the Default state, so a border
    ''' drawn from this is a single solid color. Every Button property looks up the same literal
    ''' "OrangeWithBackground" key, so switching to another button color set means changing each
    ''' getter here; the ComboBox button properties follow automatically.
    ''' </summary>
    Public ReadOnly Property ButtonBorder() As Color
        Get
            Return mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Default.OuterBorder.Start
        End Get
    End Property
    ''' <summary>
    ''' Default-state text color of the same button color set; ComboBoxButtonArrow reuses it for the
    ''' drop-down arrow.
    ''' </summary>
    Public ReadOnly Property ButtonText() As Color
        Get
            Return mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Default.Text
        End Get
    End Property
    Public ReadOnly Property ButtonDisabledText() As Color
        Get
            Return mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Disabled.Text
        End Get
    End Property
    ''' <summary>
    ''' Button backgrounds are split into a bottom and a top part, each exposed as a Start/End pair.
    ''' A caller reproducing the fill needs all four values from one state group (Default here,
    ''' Disabled further down).
    ''' </summary>
    Public ReadOnly Property ButtonBottomBackgroundStart() As Color
        Get
            Return mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Default.BottomBackground.Start
        End Get
    End Property
    Public ReadOnly Property ButtonBottomBackgroundEnd() As Color
        Get
            Return mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Default.BottomBackground.End
        End Get
    End Property
    Public ReadOnly Property ButtonTopBackgroundStart() As Color
        Get
            Return mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Default.TopBackground.Start
        End Get
    End Property
    Public ReadOnly Property ButtonTopBackgroundEnd() As Color
        Get
            Return mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Default.TopBackground.End
        End Get
    End Property
    ''' <summary>
    ''' The highlight colors also come from the Default state entry, not from a separate hover or
    ''' pressed state. They are the highlight members that this entry itself carries.
    ''' </summary>
    Public ReadOnly Property ButtonBottomBackgroundHighlightStart() As Color
        Get
            Return mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Default.BottomBackgroundHighlight.Start
        End Get
    End Property
    Public ReadOnly Property ButtonBottomBackgroundHighlightEnd() As Color
        Get
            Return mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Default.BottomBackgroundHighlight.End
        End Get
    End Property
    Public ReadOnly Property ButtonTopBackgroundHighlightStart() As Color
        Get
            Return mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Default.TopBackgroundHighlight.Start
        End Get
    End Property
    Public ReadOnly Property ButtonTopBackgroundHighlightEnd() As Color
        Get
            Return mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Default.TopBackgroundHighlight.End
        End Get
    End Property
    ''' <summary>
    ''' Disabled counterparts of the bottom/top background pairs, read from the Disabled state of
    ''' the same "OrangeWithBackground" entry.
    ''' </summary>
    Public ReadOnly Property ButtonBottomBackgroundDisabledStart() As Color
        Get
            Return mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Disabled.BottomBackground.Start
        End Get
    End Property
    Public ReadOnly Property ButtonBottomBackgroundDisabledEnd() As Color
        Get
            Return mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Disabled.BottomBackground.End
        End Get
    End Property
    Public ReadOnly Property ButtonTopBackgroundDisabledStart() As Color
        Get
            Return mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Disabled.TopBackground.Start
        End Get
    End Property
    Public ReadOnly Property ButtonTopBackgroundDisabledEnd() As Color
        Get
            Return mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Disabled.TopBackground.End
        End Get
    End Property
#End Region

#Region "Checkboxes"
    ''' <summary>
    ''' Checkbox colors come from three state groups of CheckBoxItem: Default, Disabled and
    ''' MouseOver. In each group the border is a single color, while the background, inner
    ''' background and check sign are each returned as Start/End pairs.
    ''' </summary>
    Public ReadOnly Property CheckBoxBorder() As Color
        Get
            Return mRenderer.ColorTable.CheckBoxItem.Default.CheckBorder
        End Get
    End Property
    Public ReadOnly Property CheckBoxBackgroundStart() As Color
        Get
            Return mRenderer.ColorTable.CheckBoxItem.Default.CheckBackground.Start
        End Get
    End Property
    Public ReadOnly Property CheckBoxBackgroundEnd() As Color
        Get
            Return mRenderer.ColorTable.CheckBoxItem.Default.CheckBackground.End
        End Get
    End Property
    Public ReadOnly Property CheckBoxInnerBackgroundStart() As Color
        Get
            Return mRenderer.ColorTable.CheckBoxItem.Default.CheckInnerBackground.Start
        End Get
    End Property
    Public ReadOnly Property CheckBoxInnerBackgroundEnd() As Color
        Get
            Return mRenderer.ColorTable.CheckBoxItem.Default.CheckInnerBackground.End
        End Get
    End Property
    Public ReadOnly Property CheckBoxCheckSignStart() As Color
        Get
            Return mRenderer.ColorTable.CheckBoxItem.Default.CheckSign.Start
        End Get
    End Property
    Public ReadOnly Property CheckBoxCheckSignEnd() As Color
        Get
            Return mRenderer.ColorTable.CheckBoxItem.Default.CheckSign.End
        End Get
    End Property
    ''' <summary>
    ''' Disabled-state group: same six members as the Default group, read from
    ''' CheckBoxItem.Disabled.
    ''' </summary>
    Public ReadOnly Property CheckBoxBorderDisabled() As Color
        Get
            Return mRenderer.ColorTable.CheckBoxItem.Disabled.CheckBorder
        End Get
    End Property
    Public ReadOnly Property CheckBoxBackgroundDisabledStart() As Color
        Get
            Return mRenderer.ColorTable.CheckBoxItem.Disabled.CheckBackground.Start
        End Get
    End Property
    Public ReadOnly Property CheckBoxBackgroundDisabledEnd() As Color
        Get
            Return mRenderer.ColorTable.CheckBoxItem.Disabled.CheckBackground.End
        End Get
    End Property
    Public ReadOnly Property CheckBoxInnerBackgroundDisabledStart() As Color
        Get
            Return mRenderer.ColorTable.CheckBoxItem.Disabled.CheckInnerBackground.Start
        End Get
    End Property
    Public ReadOnly Property CheckBoxInnerBackgroundDisabledEnd() As Color
        Get
            Return mRenderer.ColorTable.CheckBoxItem.Disabled.CheckInnerBackground.End
        End Get
    End Property
    Public ReadOnly Property CheckBoxCheckSignDisabledStart() As Color
        Get
            Return mRenderer.ColorTable.CheckBoxItem.Disabled.CheckSign.Start
        End Get
    End Property
    Public ReadOnly Property CheckBoxCheckSignDisabledEnd() As Color
        Get
            Return mRenderer.ColorTable.CheckBoxItem.Disabled.CheckSign.End
        End Get
    End Property
    ''' <summary>
    ''' MouseOver-state group, read from CheckBoxItem.MouseOver; there is no pressed or
    ''' checked-specific group here.
    ''' </summary>
    Public ReadOnly Property CheckBoxBorderMouseOver() As Color
        Get
            Return mRenderer.ColorTable.CheckBoxItem.MouseOver.CheckBorder
        End Get
    End Property
    Public ReadOnly Property CheckBoxBackgroundMouseOverStart() As Color
        Get
            Return mRenderer.ColorTable.CheckBoxItem.MouseOver.CheckBackground.Start
        End Get
    End Property
    Public ReadOnly Property CheckBoxBackgroundMouseOverEnd() As Color
        Get
            Return mRenderer.ColorTable.CheckBoxItem.MouseOver.CheckBackground.End
        End Get
    End Property
    Public ReadOnly Property CheckBoxInnerBackgroundMouseOverStart() As Color
        Get
            Return mRenderer.ColorTable.CheckBoxItem.MouseOver.CheckInnerBackground.Start
        End Get
    End Property
    Public ReadOnly Property CheckBoxInnerBackgroundMouseOverEnd() As Color
        Get
            Return mRenderer.ColorTable.CheckBoxItem.MouseOver.CheckInnerBackground.End
        End Get
    End Property
    Public ReadOnly Property CheckBoxCheckSignMouseOverStart() As Color
        Get
            Return mRenderer.ColorTable.CheckBoxItem.MouseOver.CheckSign.Start
        End Get
    End Property
    ''' <summary>
    ''' Returns the MouseOver check-sign End color and pairs with CheckBoxCheckSignMouseOverStart,
    ''' despite the differing name.
    ''' </summary>
    Public ReadOnly Property CheckBoxCheckSignDMouseOverEnd() As Color
        Get
            Return mRenderer.ColorTable.CheckBoxItem.MouseOver.CheckSign.End
        End Get
    End Property
#End Region

#Region "ComboBoxes"
    ''' <summary>
    ''' Reads the standalone default ComboBox border. ListBoxBorder returns this same table entry,
    ''' so list and combo boxes always share a border color.
    ''' </summary>
    Public ReadOnly Property ComboBoxBorder() As Color
        Get
            Return mRenderer.ColorTable.ComboBox.DefaultStandalone.Border
        End Get
    End Property
    ''' <summary>
    ''' From here on each ComboBox button property returns the matching Button property instead of
    ''' reading the ComboBox color table. A drop-down button therefore matches regular buttons, and
    ''' its arrow uses the button text colors.
    ''' </summary>
    Public ReadOnly Property ComboBoxButtonBorder() As Color
        Get
            Return ButtonBorder
        End Get
    End Property
    Public ReadOnly Property ComboBoxButtonArrow() As Color
        Get
            Return ButtonText
        End Get
    End Property
    ''' <summary>
    ''' The disabled arrow uses the disabled button text color, so it changes along with
    ''' ButtonDisabledText.
    ''' </summary>
    Public ReadOnly Property ComboBoxButtonDisabledArrow() As Color
        Get
            Return ButtonDisabledText
        End Get
    End Property
    Public ReadOnly Property ComboBoxButtonBottomBackgroundStart() As Color
        Get
            Return ButtonBottomBackgroundStart
        End Get
    End Property
    Public ReadOnly Property ComboBoxButtonBottomBackgroundEnd() As Color
        Get
            Return ButtonBottomBackgroundEnd
        End Get
    End Property
    Public ReadOnly Property ComboBoxButtonTopBackgroundStart() As Color
        Get
            Return ButtonTopBackgroundStart
        End Get
    End Property
    Public ReadOnly Property ComboBoxButtonTopBackgroundEnd() As Color
        Get
            Return ButtonTopBackgroundEnd
        End Get
    End Property
    Public ReadOnly Property ComboBoxButtonBottomBackgroundHighlightStart() As Color
        Get
            Return ButtonBottomBackgroundHighlightStart
        End Get
    End Property
    Public ReadOnly Property ComboBoxButtonBottomBackgroundHighlightEnd() As Color
        Get
            Return ButtonBottomBackgroundHighlightEnd
        End Get
    End Property
    Public ReadOnly Property ComboBoxButtonTopBackgroundHighlightStart() As Color
        Get
            Return ButtonTopBackgroundHighlightStart
        End Get
    End Property
    Public ReadOnly Property ComboBoxButtonTopBackgroundHighlightEnd() As Color
        Get
            Return ButtonTopBackgroundHighlightEnd
        End Get
    End Property
    Public ReadOnly Property ComboBoxButtonBottomBackgroundDisabledStart() As Color
        Get
            Return ButtonBottomBackgroundDisabledStart
        End Get
    End Property
    Public ReadOnly Property ComboBoxButtonBottomBackgroundDisabledEnd() As Color
        Get
            Return ButtonBottomBackgroundDisabledEnd
        End Get
    End Property
    Public ReadOnly Property ComboBoxButtonTopBackgroundDisabledStart() As Color
        Get
            Return ButtonTopBackgroundDisabledStart
        End Get
    End Property
    Public ReadOnly Property ComboBoxButtonTopBackgroundDisabledEnd() As Color
        Get
            Return ButtonTopBackgroundDisabledEnd
        End Get
    End Property
#End Region

#Region "Forms"
    ''' <summary>
    ''' Reads the form's back color directly from the Form color table; it is not a gradient.
    ''' </summary>
    Public ReadOnly Property FormBackground() As Color
        Get
            Return mRenderer.ColorTable.Form.BackColor
        End Get
    End Property
    ''' <summary>
    ''' BorderColors is an array, and the last element is taken. For example, with four entries,
    ''' Length - 1 = 3 selects the fourth. An empty array gives index -1 and throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public ReadOnly Property FormActiveBorder() As Color
        Get
            Return mRenderer.ColorTable.Form.Active.BorderColors(mRenderer.ColorTable.Form.Active.BorderColors.Length - 1)
        End Get
    End Property
    ''' <summary>
    ''' Only the Start color of the caption's top background gradient is used, so the caption is
    ''' reduced to one solid color.
    ''' </summary>
    Public ReadOnly Property FormActiveCaptionBackground() As Color
        Get
            Return mRenderer.ColorTable.Form.Active.CaptionTopBackground.Start
        End Get
    End Property
    Public ReadOnly Property FormActiveCaptionText() As Color
        Get
            Return mRenderer.ColorTable.Form.Active.CaptionText
        End Get
    End Property
    ''' <summary>
    ''' Same last-element rule as FormActiveBorder, applied to the Inactive border array; an empty
    ''' array throws in the same way.
    ''' </summary>
    Public ReadOnly Property FormInactiveBorder() As Color
        Get
            Return mRenderer.ColorTable.Form.Inactive.BorderColors(mRenderer.ColorTable.Form.Inactive.BorderColors.Length - 1)
        End Get
    End Property
    ''' <summary>
    ''' Inactive caption background, again reduced to the Start of its top gradient.
    ''' </summary>
    Public ReadOnly Property FormInactiveCaptionBackground() As Color
        Get
            Return mRenderer.ColorTable.Form.Inactive.CaptionTopBackground.Start
        End Get
    End Property
    Public ReadOnly Property FormInactiveCaptionText() As Color
        Get
            Return mRenderer.ColorTable.Form.Inactive.CaptionText
        End Get
    End Property
#End Region


#Region "Panels"
    ''' <summary>
    ''' The panel gradient comes from the two LegacyColors panel entries: PanelBackground is the
    ''' start and PanelBackground2 is the end.
    ''' </summary>
    Public ReadOnly Property PanelBackgroundStart() As Color
        Get
            Return mRenderer.ColorTable.LegacyColors.PanelBackground
        End Get
    End Property
    Public ReadOnly Property PanelBackgroundEnd() As Color
        Get
            Return mRenderer.ColorTable.LegacyColors.PanelBackground2
        End Get
    End Property
#End Region

#Region "ListBoxes"
    ''' <summary>
    ''' Same entry as ComboBoxBorder, the standalone default ComboBox border; there is no
    ''' list-box-specific table entry.
    ''' </summary>
    Public ReadOnly Property ListBoxBorder() As Color
        Get
            Return mRenderer.ColorTable.ComboBox.DefaultStandalone.Border
        End Get
    End Property
#End Region

#Region "StatusBars"
    ''' <summary>
    ''' Only the top border has a status-bar-specific entry. The backgrounds below reuse the Bar's
    ''' toolbar gradients, so status bars match toolbars.
    ''' </summary>
    Public ReadOnly Property StatusBarTopBorder() As Color
        Get
            Return mRenderer.ColorTable.Bar.StatusBarTopBorder
        End Get
    End Property
    ''' <summary>
    ''' Bottom and top toolbar backgrounds, each as a Start/End pair, make up the status bar fill.
    ''' </summary>
    Public ReadOnly Property StatusBarBottomBackgroundStart() As Color
        Get
            Return mRenderer.ColorTable.Bar.ToolbarBottomBackground.Start
        End Get
    End Property
    Public ReadOnly Property StatusBarBottomBackgroundEnd() As Color
        Get
            Return mRenderer.ColorTable.Bar.ToolbarBottomBackground.End
        End Get
    End Property
    Public ReadOnly Property StatusBarTopBackgroundStart() As Color
        Get
            Return mRenderer.ColorTable.Bar.ToolbarTopBackground.Start
        End Get
    End Property
    Public ReadOnly Property StatusBarTopBackgroundEnd() As Color
        Get
            Return mRenderer.ColorTable.Bar.ToolbarTopBackground.End
        End Get
    End Property
    ''' <summary>
    ''' Takes the Default text color of the first entry in RibbonTabItemColors. If that collection
    ''' is empty, indexing 0 throws.
    ''' </summary>
    Public ReadOnly Property StatusBarText() As Color
        Get
            Return mRenderer.ColorTable.RibbonTabItemColors(0).Default.Text
        End Get
    End Property
#End Region

#Region "TabStrips"
    ''' <summary>
    ''' TabControl.TabBackground is the strip behind the tabs. It is separate from the per-tab
    ''' Default, Selected and MouseOver groups that follow.
    ''' </summary>
    Public ReadOnly Property TabStripBackgroundStart() As Color
        Get
            Return mRenderer.ColorTable.TabControl.TabBackground.Start
        End Get
    End Property
    Public ReadOnly Property TabStripBackgroundEnd() As Color
        Get
            Return mRenderer.ColorTable.TabControl.TabBackground.End
        End Get
    End Property
    ''' <summary>
    ''' Text color for tabs in the Default state; no Selected or MouseOver text color is exposed.
    ''' </summary>
    Public ReadOnly Property TabStripText() As Color
        Get
            Return mRenderer.ColorTable.TabControl.Default.Text
        End Get
    End Property
    ''' <summary>
    ''' Default-state tab fill, split into top and bottom Start/End pairs, with a single-color outer
    ''' border.
    ''' </summary>
    Public ReadOnly Property TabTopBackgroundStart() As Color
        Get
            Return mRenderer.ColorTable.TabControl.Default.TopBackground.Start
        End Get
    End Property
    Public ReadOnly Property TabTopBackgroundEnd() As Color
        Get
            Return mRenderer.ColorTable.TabControl.Default.TopBackground.End
        End Get
    End Property

    Public ReadOnly Property TabBottomBackgroundStart() As Color
        Get
            Return mRenderer.ColorTable.TabControl.Default.BottomBackground.Start
        End Get
    End Property
    Public ReadOnly Property TabBottomBackgroundEnd() As Color
        Get
            Return mRenderer.ColorTable.TabControl.Default.BottomBackground.End
        End Get
    End Property
    Public ReadOnly Property TabOuterBorder() As Color
        Get
            Return mRenderer.ColorTable.TabControl.Default.OuterBorder
        End Get
    End Property
    ''' <summary>
    ''' Selected-state tab colors: the same top/bottom pairs and outer border as the Default group,
    ''' read from TabControl.Selected.
    ''' </summary>
    Public ReadOnly Property TabTopBackgroundSelectedStart() As Color
        Get
            Return mRenderer.ColorTable.TabControl.Selected.TopBackground.Start
        End Get
    End Property
    Public ReadOnly Property TabTopBackgroundSelectedEnd() As Color
        Get
            Return mRenderer.ColorTable.TabControl.Selected.TopBackground.End
        End Get
    End Property

    Public ReadOnly Property TabBottomBackgroundSelectedStart() As Color
        Get
            Return mRenderer.ColorTable.TabControl.Selected.BottomBackground.Start
        End Get
    End Property
    Public ReadOnly Property TabBottomBackgroundSelectedEnd() As Color
        Get
            Return mRenderer.ColorTable.TabControl.Selected.BottomBackground.End
        End Get
    End Property
    Public ReadOnly Property TabOuterBorderSelected() As Color
        Get
            Return mRenderer.ColorTable.TabControl.Selected.OuterBorder
        End Get
    End Property
    ''' <summary>
    ''' MouseOver-state tab colors, read from TabControl.MouseOver in the same layout.
    ''' </summary>
    Public ReadOnly Property TabTopBackgroundMouseOverStart() As Color
        Get
            Return mRenderer.ColorTable.TabControl.MouseOver.TopBackground.Start
        End Get
    End Property
    Public ReadOnly Property TabTopBackgroundMouseOverEnd() As Color
        Get
            Return mRenderer.ColorTable.TabControl.MouseOver.TopBackground.End
        End Get
    End Property

    Public ReadOnly Property TabBottomBackgroundMouseOverStart() As Color
        Get
            Return mRenderer.ColorTable.TabControl.MouseOver.BottomBackground.Start
        End Get
    End Property
    Public ReadOnly Property TabBottomBackgroundMouseOverEnd() As Color
        Get
            Return mRenderer.ColorTable.TabControl.MouseOver.BottomBackground.End
        End Get
    End Property
    Public ReadOnly Property TabOuterBorderMouseOver() As Color
        Get
            Return mRenderer.ColorTable.TabControl.MouseOver.OuterBorder
        End Get
    End Property

#End Region

#Region "Textboxes"
    Public ReadOnly Property TextBoxBorder() As Color
        Get
            ' Looks up the text box border style class by its DotNetBar key and casts it to
            ' ElementStyle. The result is kept in mElementStyle and replaced on every call. If the
            ' lookup yields Nothing, the next line throws when it reads BorderColor.
            mElementStyle = CType(mRenderer.ColorTable.StyleClasses(ElementStyleClassKeys.TextBoxBorderKey), ElementStyle)
            Return mElementStyle.BorderColor
        End Get
    End Property
#End Region


End Class
