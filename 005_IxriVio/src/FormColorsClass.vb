Imports DevComponents.DotNetBar.Rendering

''' <summary>
''' Exposes the current renderer's colours as read-only Color properties and copies a colour set
''' onto FLColors. The properties only read from the renderer and never write to it.
''' </summary>
Public Class FormColorsClass
    ' This class is used to change GalriNex to use the new colors
    ' that the renderer supplies. EnhancedReolineEntity
    ' is an enhanced Version of Symbol control so that will work as well

    Dim mRenderer As Office2007Renderer = GlobalManager.Renderer
    ''' <summary>
    ''' Written only by TextBoxBorder, and so also by ListBoxBorder. It is overwritten on every
    ''' read, so it holds only the last style looked up.
    ''' </summary>
    Dim mElementStyle As DevComponents.DotNetBar.ElementStyle

#Region "Change colors"

    ''' <summary>
    ''' Built on the first call to ChangeGalriNexColors and reused after that. Later calls overwrite
    ''' the values on the same object instead of creating a new one.
    ''' </summary>
    Dim FLColors As FLColorClass

    ''' <summary>
    ''' Copies every colour from gVars.FormColors onto FLColors in one pass. The source is
    ''' gVars.FormColors, not this instance, so the values are those of whatever object that global
    ''' holds. Its property names match the ones defined in this class. All assignments run top to
    ''' bottom inside one Try. A failure partway through leaves the earlier groups updated and the
    ''' later groups with their previous values.
    ''' </summary>
    Sub ChangeGalriNexColors()

        ' The Try also covers the lazy creation below. If constructing FLColorClass throws,
        ' control goes straight to the Catch with FLColors still Nothing. The next call then tries
        ' to construct it again before copying anything.
        Try ' Change all galrinex related forms if any exist

            ' Every assignment in this method dereferences FLColors. Creating it here on the first
            ' pass keeps the very first copy from throwing NullReferenceException and sending the
            ' whole pass to HandleError.
            If FLColors Is Nothing Then
                ' This line runs only while FLColors is Nothing. After that the same object is
                ' updated in place, so a value written by an earlier pass stays on it until a
                ' later successful assignment overwrites that same member.
                FLColors = New FLColorClass
            End If

            ' SymbolObj can be Nothing. The glass flag is still copied onto FLColors on the next
            ' line, so FLColors gets the setting on every call either way.
            If SymbolObj IsNot Nothing Then
                ' The glass setting comes from gVars, not from the renderer. SymbolObj gets it
                ' first and FLColors on the next line, so both hold the same flag whenever
                ' SymbolObj exists.
                SymbolObj.UseWindowsGlassForForms = gVars.UseWindowsGlassForForms
            End If
            ' If the SymbolObj assignment above throws, control jumps to the Catch before this
            ' line runs. FLColors then keeps its previous glass flag and none of the colours below
            ' are copied on that pass.
            FLColors.Form.EnableGlass = gVars.UseWindowsGlassForForms

            ' In this class FormBackgroundStart and FormBackgroundEnd read
            ' LegacyColors.PanelBackground and PanelBackground2. So when gVars.FormColors is an
            ' instance of this class, the form background is the legacy panel pair rather than a
            ' colour from the Form table.
            FLColors.Form.BackgroundStart = gVars.FormColors.FormBackgroundStart
            FLColors.Form.BackgroundEnd = gVars.FormColors.FormBackgroundEnd

            ' In this class FormActiveBorder indexes the last entry of the border colour array.
            ' When gVars.FormColors is such an instance and that array is empty, this is the first
            ' colour copy that can throw. All captions, buttons and later groups would then keep
            ' their old values.
            FLColors.Form.ActiveBorder = gVars.FormColors.FormActiveBorder
            ' In this class the caption End property falls back to Start when the table's End is
            ' Empty. FLColors can therefore receive one colour for both caption stops, and the
            ' title bar paints flat.
            FLColors.Form.ActiveCaptionBackgroundStart = gVars.FormColors.FormActiveCaptionBackgroundStart
            FLColors.Form.ActiveCaptionBackgroundEnd = gVars.FormColors.FormActiveCaptionBackgroundEnd
            FLColors.Form.ActiveCaptionText = gVars.FormColors.FormActiveCaptionText

            ' The inactive group mirrors the active group above line for line. It reads the
            ' Form.Inactive side of the table, so a failure in its border lookup happens after the
            ' active values are already stored.
            FLColors.Form.InactiveBorder = gVars.FormColors.FormInactiveBorder
            FLColors.Form.InactiveCaptionBackgroundStart = gVars.FormColors.FormInactiveCaptionBackgroundStart
            FLColors.Form.InactiveCaptionBackgroundEnd = gVars.FormColors.FormInactiveCaptionBackgroundEnd
            FLColors.Form.InactiveCaptionText = gVars.FormColors.FormInactiveCaptionText

            ' Each of the five button states (Default, Disabled, MouseOver, Pressed, Checked)
            ' takes a border, a text colour and two gradients, top and bottom, each with a start
            ' and an end.
            FLColors.Button.Default.Border = gVars.FormColors.ButtonDefaultBorder

            ' Bottom End is copied before Bottom Start here, while the top pair copies Start
            ' first. The order has no effect, because every getter this line reaches in this class
            ' only reads the renderer and changes no state.
            FLColors.Button.Default.BottomBackgroundEnd = gVars.FormColors.ButtonDefaultBottomBackgroundEnd
            FLColors.Button.Default.BottomBackgroundStart = gVars.FormColors.ButtonDefaultBottomBackgroundStart
            FLColors.Button.Default.TopBackgroundStart = gVars.FormColors.ButtonDefaultTopBackgroundStart
            FLColors.Button.Default.TopBackgroundEnd = gVars.FormColors.ButtonDefaultTopBackgroundEnd
            FLColors.Button.Default.Text = gVars.FormColors.ButtonDefaultText

            ' The Disabled state takes the same six targets as Default. In this class each one
            ' reads the Disabled member of the "OrangeWithBackground" entry, so both states come
            ' from one keyed lookup target.
            FLColors.Button.Disabled.Border = gVars.FormColors.ButtonDisabledBorder
            FLColors.Button.Disabled.BottomBackgroundEnd = gVars.FormColors.ButtonDisabledBottomBackgroundEnd
            FLColors.Button.Disabled.BottomBackgroundStart = gVars.FormColors.ButtonDisabledBottomBackgroundStart
            FLColors.Button.Disabled.TopBackgroundStart = gVars.FormColors.ButtonDisabledTopBackgroundStart
            FLColors.Button.Disabled.TopBackgroundEnd = gVars.FormColors.ButtonDisabledTopBackgroundEnd
            FLColors.Button.Disabled.Text = gVars.FormColors.ButtonDisabledText

            ' The Empty-End fallback in this class works per gradient and per state. The MouseOver
            ' bottom gradient can paint flat while the MouseOver top gradient, or another state,
            ' keeps two distinct stops.
            FLColors.Button.MouseOver.Border = gVars.FormColors.ButtonMouseOverBorder

            FLColors.Button.MouseOver.BottomBackgroundEnd = gVars.FormColors.ButtonMouseOverBottomBackgroundEnd
            FLColors.Button.MouseOver.BottomBackgroundStart = gVars.FormColors.ButtonMouseOverBottomBackgroundStart
            FLColors.Button.MouseOver.TopBackgroundStart = gVars.FormColors.ButtonMouseOverTopBackgroundStart
            FLColors.Button.MouseOver.TopBackgroundEnd = gVars.FormColors.ButtonMouseOverTopBackgroundEnd
            FLColors.Button.MouseOver.Text = gVars.FormColors.ButtonMouseOverText

            ' Pressed appears only in the Button group. The ComboBox group below has Checked
            ' instead of Pressed, and the CheckBox group has neither, so pressed colours reach
            ' only FLColors.Button.Pressed.
            FLColors.Button.Pressed.Border = gVars.FormColors.ButtonPressedBorder
            FLColors.Button.Pressed.BottomBackgroundEnd = gVars.FormColors.ButtonPressedBottomBackgroundEnd
            FLColors.Button.Pressed.BottomBackgroundStart = gVars.FormColors.ButtonPressedBottomBackgroundStart
            FLColors.Button.Pressed.TopBackgroundStart = gVars.FormColors.ButtonPressedTopBackgroundStart
            FLColors.Button.Pressed.TopBackgroundEnd = gVars.FormColors.ButtonPressedTopBackgroundEnd
            FLColors.Button.Pressed.Text = gVars.FormColors.ButtonPressedText

            ' Checked is the last of the five button states. In this class its values also feed
            ' the ComboBox Checked block further down, through the ComboBoxChecked properties that
            ' return the ButtonChecked ones.
            FLColors.Button.Checked.Border = gVars.FormColors.ButtonCheckedBorder
            FLColors.Button.Checked.BottomBackgroundEnd = gVars.FormColors.ButtonCheckedBottomBackgroundEnd
            FLColors.Button.Checked.BottomBackgroundStart = gVars.FormColors.ButtonCheckedBottomBackgroundStart
            FLColors.Button.Checked.TopBackgroundStart = gVars.FormColors.ButtonCheckedTopBackgroundStart
            FLColors.Button.Checked.TopBackgroundEnd = gVars.FormColors.ButtonCheckedTopBackgroundEnd
            FLColors.Button.Checked.Text = gVars.FormColors.ButtonCheckedText

            ' GroupPanel takes only two values. In this class they come from
            ' LegacyColors.PanelBorder and PanelText, the same legacy source that supplies the
            ' form and panel backgrounds.
            FLColors.GroupPanel.Border = gVars.FormColors.GroupBorder
            FLColors.GroupPanel.Text = gVars.FormColors.GroupText

            ' Border and InnerBorder are single colours in the CheckBoxItem table. They are copied
            ' exactly as read, with no Empty fallback, so an Empty border in the table arrives in
            ' FLColors as Empty.
            FLColors.CheckBox.Default.Border = gVars.FormColors.CheckBoxDefaultBorder
            FLColors.CheckBox.Default.InnerBorder = gVars.FormColors.CheckBoxDefaultInnerBorder
            ' Background and CheckSign each take a single colour, so the Start of the source
            ' gradient is what gets copied.
            FLColors.CheckBox.Default.Background = gVars.FormColors.CheckBoxDefaultCheckBackgroundStart
            FLColors.CheckBox.Default.CheckSign = gVars.FormColors.CheckBoxDefaultCheckSignStart
            ' The inner background keeps both of its stops, unlike Background and CheckSign above.
            ' The End fallback in this class can therefore give this pair the same colour twice.
            FLColors.CheckBox.Default.InnerBackgroundStart = gVars.FormColors.CheckBoxDefaultCheckInnerBackgroundStart
            FLColors.CheckBox.Default.InnerBackgroundEnd = gVars.FormColors.CheckBoxDefaultCheckInnerBackgroundEnd
            FLColors.CheckBox.Default.Text = gVars.FormColors.CheckBoxDefaultText

            ' The Disabled block fills the same seven targets as Default, in the same order.
            ' Background and CheckSign again take only the Start of their source gradients.
            FLColors.CheckBox.Disabled.Border = gVars.FormColors.CheckBoxDisabledBorder
            FLColors.CheckBox.Disabled.InnerBorder = gVars.FormColors.CheckBoxDisabledInnerBorder
            FLColors.CheckBox.Disabled.Background = gVars.FormColors.CheckBoxDisabledCheckBackgroundStart
            FLColors.CheckBox.Disabled.CheckSign = gVars.FormColors.CheckBoxDisabledCheckSignStart
            FLColors.CheckBox.Disabled.InnerBackgroundStart = gVars.FormColors.CheckBoxDisabledCheckInnerBackgroundStart
            FLColors.CheckBox.Disabled.InnerBackgroundEnd = gVars.FormColors.CheckBoxDisabledCheckInnerBackgroundEnd
            FLColors.CheckBox.Disabled.Text = gVars.FormColors.CheckBoxDisabledText

            ' MouseOver is the third and last check box state copied, so FLColors.CheckBox
            ' receives Default, Disabled and MouseOver only. There is no Checked or Pressed block
            ' for check boxes.
            FLColors.CheckBox.MouseOver.Border = gVars.FormColors.CheckBoxMouseOverBorder
            FLColors.CheckBox.MouseOver.InnerBorder = gVars.FormColors.CheckBoxMouseOverInnerBorder
            FLColors.CheckBox.MouseOver.Background = gVars.FormColors.CheckBoxMouseOverCheckBackgroundStart
            FLColors.CheckBox.MouseOver.CheckSign = gVars.FormColors.CheckBoxMouseOverCheckSignStart
            FLColors.CheckBox.MouseOver.InnerBackgroundStart = gVars.FormColors.CheckBoxMouseOverCheckInnerBackgroundStart
            FLColors.CheckBox.MouseOver.InnerBackgroundEnd = gVars.FormColors.CheckBoxMouseOverCheckInnerBackgroundEnd
            FLColors.CheckBox.MouseOver.Text = gVars.FormColors.CheckBoxMouseOverText

            ' ComboBox.Border is one value for every state. The per-state blocks below cover only
            ' the drop-down button.
            FLColors.ComboBox.Border = gVars.FormColors.ComboBoxBorder

            ' When gVars.FormColors is an instance of this class, these six values equal
            ' ButtonDefaultText, ButtonDefaultBorder and the four Default button gradient stops.
            ' The combo drop-down button then repeats colours already stored in
            ' FLColors.Button.Default.
            FLColors.ComboBox.Default.ButtonArrow = gVars.FormColors.ComboBoxDefaultButtonArrow
            FLColors.ComboBox.Default.ButtonBorder = gVars.FormColors.ComboBoxDefaultButtonBorder
            FLColors.ComboBox.Default.ButtonBottomBackgroundStart = gVars.FormColors.ComboBoxDefaultButtonBottomBackgroundStart
            FLColors.ComboBox.Default.ButtonBottomBackgroundEnd = gVars.FormColors.ComboBoxDefaultButtonBottomBackgroundEnd
            FLColors.ComboBox.Default.ButtonTopBackgroundStart = gVars.FormColors.ComboBoxDefaultButtonTopBackgroundStart
            FLColors.ComboBox.Default.ButtonTopBackgroundEnd = gVars.FormColors.ComboBoxDefaultButtonTopBackgroundEnd

            ' The Disabled combo values map to the ButtonDisabled properties in this class. The
            ' arrow takes the disabled button text colour.
            FLColors.ComboBox.Disabled.ButtonArrow = gVars.FormColors.ComboBoxDisabledButtonArrow
            FLColors.ComboBox.Disabled.ButtonBorder = gVars.FormColors.ComboBoxDisabledButtonBorder
            FLColors.ComboBox.Disabled.ButtonBottomBackgroundStart = gVars.FormColors.ComboBoxDisabledButtonBottomBackgroundStart
            FLColors.ComboBox.Disabled.ButtonBottomBackgroundEnd = gVars.FormColors.ComboBoxDisabledButtonBottomBackgroundEnd
            FLColors.ComboBox.Disabled.ButtonTopBackgroundStart = gVars.FormColors.ComboBoxDisabledButtonTopBackgroundStart
            FLColors.ComboBox.Disabled.ButtonTopBackgroundEnd = gVars.FormColors.ComboBoxDisabledButtonTopBackgroundEnd

            ' The MouseOver combo button follows the MouseOver button colours, Empty fallbacks
            ' included, so it paints the same as a hovered button in this class.
            FLColors.ComboBox.MouseOver.ButtonArrow = gVars.FormColors.ComboBoxMouseOverButtonArrow
            FLColors.ComboBox.MouseOver.ButtonBorder = gVars.FormColors.ComboBoxMouseOverButtonBorder
            FLColors.ComboBox.MouseOver.ButtonBottomBackgroundStart = gVars.FormColors.ComboBoxMouseOverButtonBottomBackgroundStart
            FLColors.ComboBox.MouseOver.ButtonBottomBackgroundEnd = gVars.FormColors.ComboBoxMouseOverButtonBottomBackgroundEnd
            FLColors.ComboBox.MouseOver.ButtonTopBackgroundStart = gVars.FormColors.ComboBoxMouseOverButtonTopBackgroundStart
            FLColors.ComboBox.MouseOver.ButtonTopBackgroundEnd = gVars.FormColors.ComboBoxMouseOverButtonTopBackgroundEnd

            ' Checked is the last combo state. In this class these six values come from the
            ' ButtonChecked properties, which read the Checked member of the
            ' "OrangeWithBackground" entry.
            FLColors.ComboBox.Checked.ButtonArrow = gVars.FormColors.ComboBoxCheckedButtonArrow
            FLColors.ComboBox.Checked.ButtonBorder = gVars.FormColors.ComboBoxCheckedButtonBorder
            FLColors.ComboBox.Checked.ButtonBottomBackgroundStart = gVars.FormColors.ComboBoxCheckedButtonBottomBackgroundStart
            FLColors.ComboBox.Checked.ButtonBottomBackgroundEnd = gVars.FormColors.ComboBoxCheckedButtonBottomBackgroundEnd
            FLColors.ComboBox.Checked.ButtonTopBackgroundStart = gVars.FormColors.ComboBoxCheckedButtonTopBackgroundStart
            FLColors.ComboBox.Checked.ButtonTopBackgroundEnd = gVars.FormColors.ComboBoxCheckedButtonTopBackgroundEnd


            ' These five values describe the panel and strip rather than an individual tab. In
            ' this class they come from TabPanelBackground, TabPanelBorder and TabBackground, kept
            ' apart from the per-state tab colours below.
            FLColors.TabControl.TabPanelBackgroundStart = gVars.FormColors.TabPanelBackgroundStart
            FLColors.TabControl.TabPanelBackgroundEnd = gVars.FormColors.TabPanelBackgroundEnd
            FLColors.TabControl.TabPanelBorder = gVars.FormColors.TabPanelBorder
            FLColors.TabControl.TabStripBackgroundStart = gVars.FormColors.TabStripBackgroundStart
            FLColors.TabControl.TabStripBackgroundEnd = gVars.FormColors.TabStripBackgroundEnd

            ' Each tab state supplies seven values: two gradients of two stops each, an inner and
            ' an outer border, and a text colour. The borders are copied exactly as read, with no
            ' Empty fallback.
            FLColors.TabControl.Default.TabBottomBackgroundStart = gVars.FormColors.TabDefaultBottomBackgroundStart
            FLColors.TabControl.Default.TabBottomBackgroundEnd = gVars.FormColors.TabDefaultBottomBackgroundEnd
            FLColors.TabControl.Default.TabInnerBorder = gVars.FormColors.TabDefaultInnerBorder
            FLColors.TabControl.Default.TabOuterBorder = gVars.FormColors.TabDefaultOuterBorder
            FLColors.TabControl.Default.TabText = gVars.FormColors.TabDefaultText
            FLColors.TabControl.Default.TabTopBackgroundStart = gVars.FormColors.TabDefaultTopBackgroundStart
            FLColors.TabControl.Default.TabTopBackgroundEnd = gVars.FormColors.TabDefaultTopBackgroundEnd

            ' Tabs use Selected where buttons use Checked. In this class this block reads the
            ' TabControl.Selected member of the renderer's table.
            FLColors.TabControl.Selected.TabBottomBackgroundStart = gVars.FormColors.TabSelectedBottomBackgroundStart
            FLColors.TabControl.Selected.TabBottomBackgroundEnd = gVars.FormColors.TabSelectedBottomBackgroundEnd
            FLColors.TabControl.Selected.TabInnerBorder = gVars.FormColors.TabSelectedInnerBorder
            FLColors.TabControl.Selected.TabOuterBorder = gVars.FormColors.TabSelectedOuterBorder
            FLColors.TabControl.Selected.TabText = gVars.FormColors.TabSelectedText
            FLColors.TabControl.Selected.TabTopBackgroundStart = gVars.FormColors.TabSelectedTopBackgroundStart
            FLColors.TabControl.Selected.TabTopBackgroundEnd = gVars.FormColors.TabSelectedTopBackgroundEnd

            ' MouseOver is the third and last tab state, so FLColors.TabControl receives Default,
            ' Selected and MouseOver only.
            FLColors.TabControl.MouseOver.TabBottomBackgroundStart = gVars.FormColors.TabMouseOverBottomBackgroundStart
            FLColors.TabControl.MouseOver.TabBottomBackgroundEnd = gVars.FormColors.TabMouseOverBottomBackgroundEnd
            FLColors.TabControl.MouseOver.TabInnerBorder = gVars.FormColors.TabMouseOverInnerBorder
            FLColors.TabControl.MouseOver.TabOuterBorder = gVars.FormColors.TabMouseOverOuterBorder
            FLColors.TabControl.MouseOver.TabText = gVars.FormColors.TabMouseOverText
            FLColors.TabControl.MouseOver.TabTopBackgroundStart = gVars.FormColors.TabMouseOverTopBackgroundStart
            FLColors.TabControl.MouseOver.TabTopBackgroundEnd = gVars.FormColors.TabMouseOverTopBackgroundEnd

            ' LabelText comes from the Label colour, which is the Default text colour of the
            ' "Orange" button entry.
            FLColors.LabelText = gVars.FormColors.Label

            ' When gVars.FormColors is an instance of this class, ListBoxBorder reads through
            ' TextBoxBorder. These two lines then give the same colour, and each one rewrites
            ' mElementStyle, so one pass stores into that field twice.
            FLColors.ListBox_Border = gVars.FormColors.ListBoxBorder
            ' These two copies come last. A failing style lookup in TextBoxBorder, such as
            ' InvalidCastException or NullReferenceException, therefore leaves every other group
            ' already updated for this pass.
            FLColors.TextBox_Border = gVars.FormColors.TextBoxBorder


        Catch ex As Exception
            ' Any exception from the assignments above ends up here. It is passed to HandleError
            ' with the method name as its location.
            HandleError(True, ex, "", "FormColorsClass.ChangeGalriNexColors")

        End Try
    End Sub
#End Region


#Region "Control Colors from the Renderer"

    ''' <summary>
    ''' Every property in this region reads the renderer's colour table on each access. Nothing is
    ''' cached, so a value reflects the table as it is at the moment of the read.
    ''' </summary>
    ReadOnly Property Label As System.Drawing.Color
        Get
            ' Reads the "Orange" entry of ButtonItemColors, while every Button property below
            ' reads "OrangeWithBackground". Both keys are looked up by string, so a renamed key is
            ' not caught at compile time.
            Label = mRenderer.ColorTable.ButtonItemColors("Orange").Default.Text
        End Get
    End Property

    ''' <summary>
    ''' Button borders use only the Start of the OuterBorder gradient.
    ''' </summary>
    ReadOnly Property ButtonDefaultBorder As System.Drawing.Color
        Get
            ' The string key selects one entry of ButtonItemColors, and Default selects its normal
            ' state. The string lookup runs on every read of this property.
            ButtonDefaultBorder = mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Default.OuterBorder.Start
        End Get
    End Property

    ReadOnly Property ButtonCheckedBorder As System.Drawing.Color
        Get
            ' Same OuterBorder Start rule as the Default border, applied to the Checked state of
            ' the same keyed entry.
            ButtonCheckedBorder = mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Checked.OuterBorder.Start
        End Get
    End Property

    ReadOnly Property ButtonDisabledBorder As System.Drawing.Color
        Get
            ' The Disabled border also returns only the first stop of the outer border gradient,
            ' and it is returned even when that stop is Empty.
            ButtonDisabledBorder = mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Disabled.OuterBorder.Start
        End Get
    End Property

    ReadOnly Property ButtonMouseOverBorder As System.Drawing.Color
        Get
            ' MouseOver border from the same entry and the same first gradient stop.
            ' ComboBoxMouseOverButtonBorder returns this value unchanged.
            ButtonMouseOverBorder = mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").MouseOver.OuterBorder.Start
        End Get
    End Property

    ReadOnly Property ButtonPressedBorder As System.Drawing.Color
        Get
            ' The Pressed border has no combo box counterpart in this class. Only the Button group
            ' uses it.
            ButtonPressedBorder = mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Pressed.OuterBorder.Start
        End Get
    End Property

    ReadOnly Property ButtonDefaultText As System.Drawing.Color
        Get
            ' Text colours are single values in the table and are returned as read, with no
            ' fallback. ComboBoxDefaultButtonArrow returns this value for the drop-down arrow.
            ButtonDefaultText = mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Default.Text
        End Get
    End Property

    ReadOnly Property ButtonDisabledText As System.Drawing.Color
        Get
            ' The Disabled text is returned as read. ComboBoxDisabledButtonArrow reuses it for the
            ' disabled arrow.
            ButtonDisabledText = mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Disabled.Text
        End Get
    End Property

    ReadOnly Property ButtonCheckedText As System.Drawing.Color
        Get
            ' The Checked text doubles as the arrow colour of the Checked combo button through
            ' ComboBoxCheckedButtonArrow.
            ButtonCheckedText = mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Checked.Text
        End Get
    End Property

    ReadOnly Property ButtonMouseOverText As System.Drawing.Color
        Get
            ' The MouseOver text is also the hovered combo arrow colour.
            ButtonMouseOverText = mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").MouseOver.Text
        End Get
    End Property

    ReadOnly Property ButtonPressedText As System.Drawing.Color
        Get
            ' The Pressed text is returned as read and is used only by the Button group.
            ButtonPressedText = mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Pressed.Text
        End Get
    End Property

    ReadOnly Property ButtonDefaultBottomBackgroundStart As System.Drawing.Color
        Get
            ' A Start stop is returned as read, even when Empty. Only End properties carry a
            ' fallback, so a gradient with an Empty Start stays Empty at both stops.
            ButtonDefaultBottomBackgroundStart = mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Default.BottomBackground.Start
        End Get
    End Property

    ''' <summary>
    ''' An End property falls back to its Start colour when the table leaves End as Color.Empty. The
    ''' consumer then gets the same colour at both stops instead of Empty.
    ''' </summary>
    ReadOnly Property ButtonDefaultBottomBackgroundEnd As System.Drawing.Color
        Get
            ' Color equality compares the stored value, the known colour and the name, not only
            ' the ARGB value, so only a true Color.Empty takes the fallback. Color.Transparent or
            ' Color.FromArgb(0, 0, 0, 0) is not equal to Color.Empty and is returned as the End
            ' unchanged. Example: End is Empty and Start is a light blue, so both stops come back
            ' light blue and the gradient paints as one flat colour.
            If mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Default.BottomBackground.End = Color.Empty Then
                ' The fallback branch repeats the keyed lookup instead of keeping the entry from
                ' the test. Each read of this property therefore looks up "OrangeWithBackground"
                ' twice.
                ButtonDefaultBottomBackgroundEnd = mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Default.BottomBackground.Start
            Else
                ButtonDefaultBottomBackgroundEnd = mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Default.BottomBackground.End
            End If
        End Get
    End Property

    ReadOnly Property ButtonDefaultTopBackgroundStart As System.Drawing.Color
        Get
            ' The top gradient of the Default state, returned as read with no fallback.
            ButtonDefaultTopBackgroundStart = mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Default.TopBackground.Start
        End Get
    End Property

    ReadOnly Property ButtonDefaultTopBackgroundEnd As System.Drawing.Color
        Get
            ' Same Empty test as the bottom gradient, applied to TopBackground. Example: End is
            ' Empty and Start is a pale orange, so the property returns that pale orange and the
            ' top half paints in one colour.
            If mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Default.TopBackground.End = Color.Empty Then
                ButtonDefaultTopBackgroundEnd = mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Default.TopBackground.Start
            Else
                ButtonDefaultTopBackgroundEnd = mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Default.TopBackground.End
            End If
        End Get
    End Property

    ReadOnly Property ButtonCheckedBottomBackgroundStart As System.Drawing.Color
        Get
            ' Checked bottom Start, returned as read. ComboBoxCheckedButtonBottomBackgroundStart
            ' returns this value.
            ButtonCheckedBottomBackgroundStart = mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Checked.BottomBackground.Start
        End Get
    End Property

    ReadOnly Property ButtonCheckedBottomBackgroundEnd As System.Drawing.Color
        Get
            ' Only a true Color.Empty End takes the Start branch. Any other End, even one with
            ' zero alpha, is returned by the Else branch.
            If mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Checked.BottomBackground.End = Color.Empty Then
                ButtonCheckedBottomBackgroundEnd = mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Checked.BottomBackground.Start
            Else
                ButtonCheckedBottomBackgroundEnd = mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Checked.BottomBackground.End
            End If
        End Get
    End Property

    ReadOnly Property ButtonCheckedTopBackgroundStart As System.Drawing.Color
        Get
            ' Checked top Start, read from the same keyed entry as the other Checked values.
            ButtonCheckedTopBackgroundStart = mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Checked.TopBackground.Start
        End Get
    End Property

    ReadOnly Property ButtonCheckedTopBackgroundEnd As System.Drawing.Color
        Get
            ' Checked top End follows the same fallback rule, so both Checked gradients can paint
            ' flat independently of each other.
            If mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Checked.TopBackground.End = Color.Empty Then
                ButtonCheckedTopBackgroundEnd = mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Checked.TopBackground.Start
            Else
                ButtonCheckedTopBackgroundEnd = mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Checked.TopBackground.End
            End If
        End Get
    End Property

    ReadOnly Property ButtonDisabledBottomBackgroundStart As System.Drawing.Color
        Get
            ' Disabled bottom Start, returned as read with no fallback.
            ButtonDisabledBottomBackgroundStart = mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Disabled.BottomBackground.Start
        End Get
    End Property

    ReadOnly Property ButtonDisabledBottomBackgroundEnd As System.Drawing.Color
        Get
            ' When the Disabled bottom End is Empty, the Start stop is returned in its place, and
            ' the disabled combo button gets the same flat gradient through
            ' ComboBoxDisabledButtonBottomBackgroundEnd.
            If mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Disabled.BottomBackground.End = Color.Empty Then
                ButtonDisabledBottomBackgroundEnd = mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Disabled.BottomBackground.Start
            Else
                ButtonDisabledBottomBackgroundEnd = mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Disabled.BottomBackground.End
            End If
        End Get
    End Property

    ReadOnly Property ButtonDisabledTopBackgroundStart As System.Drawing.Color
        Get
            ' Disabled top Start, returned as read.
            ButtonDisabledTopBackgroundStart = mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Disabled.TopBackground.Start
        End Get
    End Property

    ReadOnly Property ButtonDisabledTopBackgroundEnd As System.Drawing.Color
        Get
            ' Disabled top End, with the usual Empty-to-Start fallback.
            If mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Disabled.TopBackground.End = Color.Empty Then
                ButtonDisabledTopBackgroundEnd = mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Disabled.TopBackground.Start
            Else
                ButtonDisabledTopBackgroundEnd = mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Disabled.TopBackground.End
            End If
        End Get
    End Property

    ReadOnly Property ButtonMouseOverBottomBackgroundStart As System.Drawing.Color
        Get
            ' MouseOver bottom Start, returned as read with no fallback.
            ButtonMouseOverBottomBackgroundStart = mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").MouseOver.BottomBackground.Start
        End Get
    End Property

    ReadOnly Property ButtonMouseOverBottomBackgroundEnd As System.Drawing.Color
        Get
            ' MouseOver bottom End falls back to Start when Empty. The hovered combo button
            ' inherits this result.
            If mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").MouseOver.BottomBackground.End = Color.Empty Then
                ButtonMouseOverBottomBackgroundEnd = mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").MouseOver.BottomBackground.Start
            Else
                ButtonMouseOverBottomBackgroundEnd = mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").MouseOver.BottomBackground.End
            End If
        End Get
    End Property

    ReadOnly Property ButtonMouseOverTopBackgroundStart As System.Drawing.Color
        Get
            ' MouseOver top Start, returned as read.
            ButtonMouseOverTopBackgroundStart = mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").MouseOver.TopBackground.Start
        End Get
    End Property

    ReadOnly Property ButtonMouseOverTopBackgroundEnd As System.Drawing.Color
        Get
            ' MouseOver top End, with the same fallback applied independently of the bottom
            ' gradient.
            If mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").MouseOver.TopBackground.End = Color.Empty Then
                ButtonMouseOverTopBackgroundEnd = mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").MouseOver.TopBackground.Start
            Else
                ButtonMouseOverTopBackgroundEnd = mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").MouseOver.TopBackground.End
            End If
        End Get
    End Property

    ReadOnly Property ButtonPressedBottomBackgroundStart As System.Drawing.Color
        Get
            ' Pressed bottom Start, returned as read. Pressed has no combo box mapping in this
            ' class.
            ButtonPressedBottomBackgroundStart = mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Pressed.BottomBackground.Start
        End Get
    End Property

    ReadOnly Property ButtonPressedBottomBackgroundEnd As System.Drawing.Color
        Get
            ' Pressed bottom End falls back to Start when the table leaves End as Color.Empty.
            If mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Pressed.BottomBackground.End = Color.Empty Then
                ButtonPressedBottomBackgroundEnd = mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Pressed.BottomBackground.Start
            Else
                ButtonPressedBottomBackgroundEnd = mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Pressed.BottomBackground.End
            End If
        End Get
    End Property

    ReadOnly Property ButtonPressedTopBackgroundStart As System.Drawing.Color
        Get
            ' Pressed top Start, the last Start stop read from the "OrangeWithBackground" entry.
            ButtonPressedTopBackgroundStart = mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Pressed.TopBackground.Start
        End Get
    End Property

    ReadOnly Property ButtonPressedTopBackgroundEnd As System.Drawing.Color
        Get
            ' Pressed top End closes the button gradients. Like every End property in this class,
            ' it returns Start only for a true Color.Empty.
            If mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Pressed.TopBackground.End = Color.Empty Then
                ButtonPressedTopBackgroundEnd = mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Pressed.TopBackground.Start
            Else
                ButtonPressedTopBackgroundEnd = mRenderer.ColorTable.ButtonItemColors("OrangeWithBackground").Pressed.TopBackground.End
            End If
        End Get
    End Property

    ''' <summary>
    ''' Check box colours come from the CheckBoxItem table, not from ButtonItemColors, so no string
    ''' key is involved in these reads.
    ''' </summary>
    ReadOnly Property CheckBoxDefaultBorder As System.Drawing.Color
        Get
            ' CheckBorder is a single colour and is returned as read. An Empty value is passed on
            ' as Empty.
            CheckBoxDefaultBorder = mRenderer.ColorTable.CheckBoxItem.Default.CheckBorder
        End Get
    End Property

    ReadOnly Property CheckBoxDefaultInnerBorder As System.Drawing.Color
        Get
            ' The inner border is also a single colour with no fallback.
            CheckBoxDefaultInnerBorder = mRenderer.ColorTable.CheckBoxItem.Default.CheckInnerBorder
        End Get
    End Property

    ReadOnly Property CheckBoxDefaultCheckBackgroundStart As System.Drawing.Color
        Get
            ' The Start stop of the check background. ChangeGalriNexColors copies this stop into
            ' the single Background colour.
            CheckBoxDefaultCheckBackgroundStart = mRenderer.ColorTable.CheckBoxItem.Default.CheckBackground.Start
        End Get
    End Property

    ReadOnly Property CheckBoxDefaultCheckBackgroundEnd As System.Drawing.Color
        Get
            ' Check background End, with the Empty-to-Start fallback used throughout this class.
            If mRenderer.ColorTable.CheckBoxItem.Default.CheckBackground.End = Color.Empty Then
                CheckBoxDefaultCheckBackgroundEnd = mRenderer.ColorTable.CheckBoxItem.Default.CheckBackground.Start
            Else
                CheckBoxDefaultCheckBackgroundEnd = mRenderer.ColorTable.CheckBoxItem.Default.CheckBackground.End
            End If
        End Get
    End Property

    ReadOnly Property CheckBoxDefaultCheckInnerBackgroundStart As System.Drawing.Color
        Get
            ' Start stop of the inner background, returned as read.
            CheckBoxDefaultCheckInnerBackgroundStart = mRenderer.ColorTable.CheckBoxItem.Default.CheckInnerBackground.Start
        End Get
    End Property

    ReadOnly Property CheckBoxDefaultCheckInnerBackgroundEnd As System.Drawing.Color
        Get
            ' Inner background End falls back to Start when Empty, so the inner area can paint as
            ' one colour.
            If mRenderer.ColorTable.CheckBoxItem.Default.CheckInnerBackground.End = Color.Empty Then
                CheckBoxDefaultCheckInnerBackgroundEnd = mRenderer.ColorTable.CheckBoxItem.Default.CheckInnerBackground.Start
            Else
                CheckBoxDefaultCheckInnerBackgroundEnd = mRenderer.ColorTable.CheckBoxItem.Default.CheckInnerBackground.End
            End If
        End Get
    End Property

    ReadOnly Property CheckBoxDefaultCheckSignStart As System.Drawing.Color
        Get
            ' Start stop of the check sign gradient. ChangeGalriNexColors copies it into the
            ' single CheckSign colour.
            CheckBoxDefaultCheckSignStart = mRenderer.ColorTable.CheckBoxItem.Default.CheckSign.Start
        End Get
    End Property

    ReadOnly Property CheckBoxDefaultCheckSignEnd As System.Drawing.Color
        Get
            ' Check sign End, with the same fallback as the other End properties.
            If mRenderer.ColorTable.CheckBoxItem.Default.CheckSign.End = Color.Empty Then
                CheckBoxDefaultCheckSignEnd = mRenderer.ColorTable.CheckBoxItem.Default.CheckSign.Start
            Else
                CheckBoxDefaultCheckSignEnd = mRenderer.ColorTable.CheckBoxItem.Default.CheckSign.End
            End If
        End Get
    End Property

    ReadOnly Property CheckBoxDefaultText As System.Drawing.Color
        Get
            ' Default check box text, a single colour returned as read.
            CheckBoxDefaultText = mRenderer.ColorTable.CheckBoxItem.Default.Text
        End Get
    End Property
    ReadOnly Property CheckBoxDisabledBorder As System.Drawing.Color
        Get
            ' Disabled check border, read from CheckBoxItem.Disabled with no fallback.
            CheckBoxDisabledBorder = mRenderer.ColorTable.CheckBoxItem.Disabled.CheckBorder
        End Get
    End Property

    ReadOnly Property CheckBoxDisabledInnerBorder As System.Drawing.Color
        Get
            ' Disabled inner border, returned as read.
            CheckBoxDisabledInnerBorder = mRenderer.ColorTable.CheckBoxItem.Disabled.CheckInnerBorder
        End Get
    End Property

    ReadOnly Property CheckBoxDisabledCheckBackgroundStart As System.Drawing.Color
        Get
            ' Disabled check background Start, returned as read.
            CheckBoxDisabledCheckBackgroundStart = mRenderer.ColorTable.CheckBoxItem.Disabled.CheckBackground.Start
        End Get
    End Property

    ReadOnly Property CheckBoxDisabledCheckBackgroundEnd As System.Drawing.Color
        Get
            ' Disabled check background End, falling back to Start when Empty.
            If mRenderer.ColorTable.CheckBoxItem.Disabled.CheckBackground.End = Color.Empty Then
                CheckBoxDisabledCheckBackgroundEnd = mRenderer.ColorTable.CheckBoxItem.Disabled.CheckBackground.Start
            Else
                CheckBoxDisabledCheckBackgroundEnd = mRenderer.ColorTable.CheckBoxItem.Disabled.CheckBackground.End
            End If
        End Get
    End Property

    ReadOnly Property CheckBoxDisabledCheckInnerBackgroundStart As System.Drawing.Color
        Get
            ' Disabled inner background Start, returned as read.
            CheckBoxDisabledCheckInnerBackgroundStart = mRenderer.ColorTable.CheckBoxItem.Disabled.CheckInnerBackground.Start
        End Get
    End Property

    ReadOnly Property CheckBoxDisabledCheckInnerBackgroundEnd As System.Drawing.Color
        Get
            ' Disabled inner background End, with the same Empty fallback.
            If mRenderer.ColorTable.CheckBoxItem.Disabled.CheckInnerBackground.End = Color.Empty Then
                CheckBoxDisabledCheckInnerBackgroundEnd = mRenderer.ColorTable.CheckBoxItem.Disabled.CheckInnerBackground.Start
            Else
                CheckBoxDisabledCheckInnerBackgroundEnd = mRenderer.ColorTable.CheckBoxItem.Disabled.CheckInnerBackground.End
            End If
        End Get
    End Property

    ReadOnly Property CheckBoxDisabledCheckSignStart As System.Drawing.Color
        Get
            ' Disabled check sign Start, copied by ChangeGalriNexColors as the single disabled
            ' CheckSign colour.
            CheckBoxDisabledCheckSignStart = mRenderer.ColorTable.CheckBoxItem.Disabled.CheckSign.Start
        End Get
    End Property

    ReadOnly Property CheckBoxDisabledCheckSignEnd As System.Drawing.Color
        Get
            ' Disabled check sign End falls back to Start when Empty.
            If mRenderer.ColorTable.CheckBoxItem.Disabled.CheckSign.End = Color.Empty Then
                CheckBoxDisabledCheckSignEnd = mRenderer.ColorTable.CheckBoxItem.Disabled.CheckSign.Start
            Else
                CheckBoxDisabledCheckSignEnd = mRenderer.ColorTable.CheckBoxItem.Disabled.CheckSign.End
            End If
        End Get
    End Property

    ReadOnly Property CheckBoxDisabledText As System.Drawing.Color
        Get
            ' Disabled check box text, returned as read.
            CheckBoxDisabledText = mRenderer.ColorTable.CheckBoxItem.Disabled.Text
        End Get
    End Property
    ReadOnly Property CheckBoxMouseOverBorder As System.Drawing.Color
        Get
            ' MouseOver check border, read from CheckBoxItem.MouseOver with no fallback.
            CheckBoxMouseOverBorder = mRenderer.ColorTable.CheckBoxItem.MouseOver.CheckBorder
        End Get
    End Property

    ReadOnly Property CheckBoxMouseOverInnerBorder As System.Drawing.Color
        Get
            ' MouseOver inner border, returned as read.
            CheckBoxMouseOverInnerBorder = mRenderer.ColorTable.CheckBoxItem.MouseOver.CheckInnerBorder
        End Get
    End Property

    ReadOnly Property CheckBoxMouseOverCheckBackgroundStart As System.Drawing.Color
        Get
            ' MouseOver check background Start, copied into the single MouseOver Background
            ' colour.
            CheckBoxMouseOverCheckBackgroundStart = mRenderer.ColorTable.CheckBoxItem.MouseOver.CheckBackground.Start
        End Get
    End Property

    ReadOnly Property CheckBoxMouseOverCheckBackgroundrEnd As System.Drawing.Color
        Get
            ' The End of the MouseOver check background, with the usual fallback. The property
            ' keeps the name CheckBoxMouseOverCheckBackgroundrEnd, so callers must use that exact
            ' spelling.
            If mRenderer.ColorTable.CheckBoxItem.MouseOver.CheckBackground.End = Color.Empty Then
                CheckBoxMouseOverCheckBackgroundrEnd = mRenderer.ColorTable.CheckBoxItem.MouseOver.CheckBackground.Start
            Else
                CheckBoxMouseOverCheckBackgroundrEnd = mRenderer.ColorTable.CheckBoxItem.MouseOver.CheckBackground.End
            End If
        End Get
    End Property

    ReadOnly Property CheckBoxMouseOverCheckInnerBackgroundStart As System.Drawing.Color
        Get
            ' MouseOver inner background Start, returned as read.
            CheckBoxMouseOverCheckInnerBackgroundStart = mRenderer.ColorTable.CheckBoxItem.MouseOver.CheckInnerBackground.Start
        End Get
    End Property

    ReadOnly Property CheckBoxMouseOverCheckInnerBackgroundEnd As System.Drawing.Color
        Get
            ' MouseOver inner background End falls back to Start when Empty.
            If mRenderer.ColorTable.CheckBoxItem.MouseOver.CheckInnerBackground.End = Color.Empty Then
                CheckBoxMouseOverCheckInnerBackgroundEnd = mRenderer.ColorTable.CheckBoxItem.MouseOver.CheckInnerBackground.Start
            Else
                CheckBoxMouseOverCheckInnerBackgroundEnd = mRenderer.ColorTable.CheckBoxItem.MouseOver.CheckInnerBackground.End
            End If
        End Get
    End Property

    ReadOnly Property CheckBoxMouseOverCheckSignStart As System.Drawing.Color
        Get
            ' MouseOver check sign Start, copied as the single MouseOver CheckSign colour.
            CheckBoxMouseOverCheckSignStart = mRenderer.ColorTable.CheckBoxItem.MouseOver.CheckSign.Start
        End Get
    End Property

    ReadOnly Property CheckBoxMouseOverCheckSignEnd As System.Drawing.Color
        Get
            ' MouseOver check sign End, with the same fallback.
            If mRenderer.ColorTable.CheckBoxItem.MouseOver.CheckSign.End = Color.Empty Then
                CheckBoxMouseOverCheckSignEnd = mRenderer.ColorTable.CheckBoxItem.MouseOver.CheckSign.Start
            Else
                CheckBoxMouseOverCheckSignEnd = mRenderer.ColorTable.CheckBoxItem.MouseOver.CheckSign.End
            End If
        End Get
    End Property

    ReadOnly Property CheckBoxMouseOverText As System.Drawing.Color
        Get
            ' MouseOver check box text, returned as read.
            CheckBoxMouseOverText = mRenderer.ColorTable.CheckBoxItem.MouseOver.Text
        End Get
    End Property

    ''' <summary>
    ''' The combo box border reads the DefaultStandalone entry of the ComboBox table, not the button
    ''' colours used for the drop-down button.
    ''' </summary>
    ReadOnly Property ComboBoxBorder As System.Drawing.Color
        Get
            ' DefaultStandalone is one fixed entry of the ComboBox table, so the combo border does
            ' not change with hover or disabled state.
            ComboBoxBorder = mRenderer.ColorTable.ComboBox.DefaultStandalone.Border
        End Get
    End Property

    ''' <summary>
    ''' ComboBox button colours are taken from the matching Button properties, so they share the
    ''' "OrangeWithBackground" entry and its Empty fallbacks. Changing a Button property changes the
    ''' combo button of the same state too.
    ''' </summary>
    ReadOnly Property ComboBoxDefaultButtonBorder As System.Drawing.Color
        Get
            ' This returns the value of the button property, so the OuterBorder Start lookup on
            ' the "OrangeWithBackground" entry runs again on each read.
            ComboBoxDefaultButtonBorder = ButtonDefaultBorder
        End Get
    End Property

    ''' <summary>
    ''' The drop-down arrow uses the button text colour of the same state.
    ''' </summary>
    ReadOnly Property ComboBoxDefaultButtonArrow As System.Drawing.Color
        Get
            ComboBoxDefaultButtonArrow = ButtonDefaultText
        End Get
    End Property

    ReadOnly Property ComboBoxDefaultButtonBottomBackgroundStart As System.Drawing.Color
        Get
            ' Delegates to the matching button property, so any change to how that property reads
            ' the table reaches this value as well.
            ComboBoxDefaultButtonBottomBackgroundStart = ButtonDefaultBottomBackgroundStart
        End Get
    End Property

    ReadOnly Property ComboBoxDefaultButtonBottomBackgroundEnd As System.Drawing.Color
        Get
            ' The button End property already applies the Empty fallback, so this value is never
            ' Empty unless the Start is Empty too.
            ComboBoxDefaultButtonBottomBackgroundEnd = ButtonDefaultBottomBackgroundEnd
        End Get
    End Property


    ReadOnly Property ComboBoxDefaultButtonTopBackgroundStart As System.Drawing.Color
        Get
            ' Top Start of the Default combo button, taken from the button property.
            ComboBoxDefaultButtonTopBackgroundStart = ButtonDefaultTopBackgroundStart
        End Get
    End Property


    ReadOnly Property ComboBoxDefaultButtonTopBackgroundEnd As System.Drawing.Color
        Get
            ' Top End of the Default combo button, with the fallback already applied by the button
            ' property.
            ComboBoxDefaultButtonTopBackgroundEnd = ButtonDefaultTopBackgroundEnd
        End Get
    End Property
    ReadOnly Property ComboBoxDisabledButtonBorder As System.Drawing.Color
        Get
            ' The Disabled combo border reuses the Disabled button border.
            ComboBoxDisabledButtonBorder = ButtonDisabledBorder
        End Get
    End Property

    ReadOnly Property ComboBoxDisabledButtonArrow As System.Drawing.Color
        Get
            ' The disabled arrow takes the disabled button text colour.
            ComboBoxDisabledButtonArrow = ButtonDisabledText
        End Get
    End Property

    ReadOnly Property ComboBoxDisabledButtonBottomBackgroundStart As System.Drawing.Color
        Get
            ' Disabled bottom Start, taken from the button property.
            ComboBoxDisabledButtonBottomBackgroundStart = ButtonDisabledBottomBackgroundStart
        End Get
    End Property

    ReadOnly Property ComboBoxDisabledButtonBottomBackgroundEnd As System.Drawing.Color
        Get
            ' Disabled bottom End, with the button property's fallback already applied.
            ComboBoxDisabledButtonBottomBackgroundEnd = ButtonDisabledBottomBackgroundEnd
        End Get
    End Property


    ReadOnly Property ComboBoxDisabledButtonTopBackgroundStart As System.Drawing.Color
        Get
            ' Disabled top Start, taken from the button property.
            ComboBoxDisabledButtonTopBackgroundStart = ButtonDisabledTopBackgroundStart
        End Get
    End Property


    ReadOnly Property ComboBoxDisabledButtonTopBackgroundEnd As System.Drawing.Color
        Get
            ' Disabled top End, taken from the button property.
            ComboBoxDisabledButtonTopBackgroundEnd = ButtonDisabledTopBackgroundEnd
        End Get
    End Property
    ReadOnly Property ComboBoxMouseOverButtonBorder As System.Drawing.Color
        Get
            ' The hovered combo border reuses the MouseOver button border.
            ComboBoxMouseOverButtonBorder = ButtonMouseOverBorder
        End Get
    End Property

    ReadOnly Property ComboBoxMouseOverButtonArrow As System.Drawing.Color
        Get
            ' The hovered arrow takes the MouseOver button text colour.
            ComboBoxMouseOverButtonArrow = ButtonMouseOverText
        End Get
    End Property

    ReadOnly Property ComboBoxMouseOverButtonBottomBackgroundStart As System.Drawing.Color
        Get
            ' MouseOver bottom Start, taken from the button property.
            ComboBoxMouseOverButtonBottomBackgroundStart = ButtonMouseOverBottomBackgroundStart
        End Get
    End Property

    ReadOnly Property ComboBoxMouseOverButtonBottomBackgroundEnd As System.Drawing.Color
        Get
            ' MouseOver bottom End, with the button property's fallback.
            ComboBoxMouseOverButtonBottomBackgroundEnd = ButtonMouseOverBottomBackgroundEnd
        End Get
    End Property


    ReadOnly Property ComboBoxMouseOverButtonTopBackgroundStart As System.Drawing.Color
        Get
            ' MouseOver top Start, taken from the button property.
            ComboBoxMouseOverButtonTopBackgroundStart = ButtonMouseOverTopBackgroundStart
        End Get
    End Property


    ReadOnly Property ComboBoxMouseOverButtonTopBackgroundEnd As System.Drawing.Color
        Get
            ' MouseOver top End, taken from the button property.
            ComboBoxMouseOverButtonTopBackgroundEnd = ButtonMouseOverTopBackgroundEnd
        End Get
    End Property
    ReadOnly Property ComboBoxCheckedButtonBorder As System.Drawing.Color
        Get
            ' The Checked combo border reuses the Checked button border.
            ComboBoxCheckedButtonBorder = ButtonCheckedBorder
        End Get
    End Property


    ReadOnly Property ComboBoxCheckedButtonArrow As System.Drawing.Color
        Get
            ' The Checked arrow takes the Checked button text colour.
            ComboBoxCheckedButtonArrow = ButtonCheckedText
        End Get
    End Property


    ReadOnly Property ComboBoxCheckedButtonBottomBackgroundStart As System.Drawing.Color
        Get
            ' Checked bottom Start, taken from the button property.
            ComboBoxCheckedButtonBottomBackgroundStart = ButtonCheckedBottomBackgroundStart
        End Get
    End Property


    ReadOnly Property ComboBoxCheckedButtonBottomBackgroundEnd As System.Drawing.Color
        Get
            ' Checked bottom End, with the button property's fallback.
            ComboBoxCheckedButtonBottomBackgroundEnd = ButtonCheckedBottomBackgroundEnd
        End Get
    End Property


    ReadOnly Property ComboBoxCheckedButtonTopBackgroundStart As System.Drawing.Color
        Get
            ' Checked top Start, taken from the button property.
            ComboBoxCheckedButtonTopBackgroundStart = ButtonCheckedTopBackgroundStart
        End Get
    End Property

    ReadOnly Property ComboBoxCheckedButtonTopBackgroundEnd As System.Drawing.Color
        Get
            ' Checked top End closes the combo mappings, all of which return Button property
            ' values.
            ComboBoxCheckedButtonTopBackgroundEnd = ButtonCheckedTopBackgroundEnd
        End Get
    End Property

    ''' <summary>
    ''' The form background reads the legacy panel colours directly. PanelBackgroundStart and
    ''' PanelBackgroundEnd below read the same two values.
    ''' </summary>
    ReadOnly Property FormBackgroundStart As System.Drawing.Color
        Get
            ' PanelBackground is returned as read. No Empty fallback applies, so an Empty value
            ' reaches the caller unchanged.
            FormBackgroundStart = mRenderer.ColorTable.LegacyColors.PanelBackground
        End Get
    End Property

    ReadOnly Property FormBackgroundEnd As System.Drawing.Color
        Get
            ' PanelBackground2 is also returned as read, even when Empty, unlike the End
            ' properties of the gradient tables, which fall back to Start.
            FormBackgroundEnd = mRenderer.ColorTable.LegacyColors.PanelBackground2
        End Get
    End Property

    ''' <summary>
    ''' Unlike the caption colours, the active border is one entry picked from an array rather than
    ''' a gradient stop.
    ''' </summary>
    ReadOnly Property FormActiveBorder As System.Drawing.Color
        Get
            ' Takes the last entry of the border colour array. With three entries the index is 3 -
            ' 1 = 2. An empty array gives index -1 and throws IndexOutOfRangeException. A Nothing
            ' array throws NullReferenceException.
            FormActiveBorder = mRenderer.ColorTable.Form.Active.BorderColors(mRenderer.ColorTable.Form.Active.BorderColors.Length - 1)
        End Get
    End Property

    ReadOnly Property FormActiveCaptionBackgroundStart As System.Drawing.Color
        Get
            ' Active caption Start, read from CaptionTopBackground and returned as read.
            FormActiveCaptionBackgroundStart = mRenderer.ColorTable.Form.Active.CaptionTopBackground.Start
        End Get
    End Property

    ''' <summary>
    ''' Both caption stops come from CaptionTopBackground. When its End is Empty, the caption is
    ''' painted in the Start colour alone.
    ''' </summary>
    ReadOnly Property FormActiveCaptionBackgroundEnd As System.Drawing.Color
        Get
            ' Only a true Color.Empty End returns the Start stop. Any other End is passed through
            ' unchanged.
            If mRenderer.ColorTable.Form.Active.CaptionTopBackground.End = Color.Empty Then
                FormActiveCaptionBackgroundEnd = mRenderer.ColorTable.Form.Active.CaptionTopBackground.Start
            Else
                FormActiveCaptionBackgroundEnd = mRenderer.ColorTable.Form.Active.CaptionTopBackground.End
            End If
        End Get
    End Property

    ReadOnly Property FormActiveCaptionText As System.Drawing.Color
        Get
            ' Active caption text, a single colour returned as read.
            FormActiveCaptionText = mRenderer.ColorTable.Form.Active.CaptionText
        End Get
    End Property

    ''' <summary>
    ''' Same last-entry rule as FormActiveBorder, applied to the inactive border array, with the
    ''' same failure on an empty or Nothing array.
    ''' </summary>
    ReadOnly Property FormInactiveBorder As System.Drawing.Color
        Get
            ' The array is read twice, once for Length and once for the indexed entry. Example:
            ' four entries give index 4 - 1 = 3, the fourth colour.
            FormInactiveBorder = mRenderer.ColorTable.Form.Inactive.BorderColors(mRenderer.ColorTable.Form.Inactive.BorderColors.Length - 1)
        End Get
    End Property

    ReadOnly Property FormInactiveCaptionBackgroundStart As System.Drawing.Color
        Get
            ' Inactive caption Start, read from the Form.Inactive side of the table.
            FormInactiveCaptionBackgroundStart = mRenderer.ColorTable.Form.Inactive.CaptionTopBackground.Start
        End Get
    End Property

    ReadOnly Property FormInactiveCaptionBackgroundEnd As System.Drawing.Color
        Get
            ' Inactive caption End falls back to Start when Empty, just as the active caption
            ' does.
            If mRenderer.ColorTable.Form.Inactive.CaptionTopBackground.End = Color.Empty Then
                FormInactiveCaptionBackgroundEnd = mRenderer.ColorTable.Form.Inactive.CaptionTopBackground.Start
            Else
                FormInactiveCaptionBackgroundEnd = mRenderer.ColorTable.Form.Inactive.CaptionTopBackground.End
            End If
        End Get
    End Property

    ReadOnly Property FormInactiveCaptionText As System.Drawing.Color
        Get
            ' Inactive caption text, returned as read.
            FormInactiveCaptionText = mRenderer.ColorTable.Form.Inactive.CaptionText
        End Get
    End Property

    ReadOnly Property GroupText As System.Drawing.Color
        Get
            ' The group panel text reads the legacy panel text colour, not a colour from a
            ' control-specific table.
            GroupText = mRenderer.ColorTable.LegacyColors.PanelText
        End Get
    End Property

    ReadOnly Property GroupBorder As System.Drawing.Color
        Get
            ' The group panel border reads the legacy panel border and is returned as read.
            GroupBorder = mRenderer.ColorTable.LegacyColors.PanelBorder
        End Get
    End Property
    ReadOnly Property PanelBackgroundStart As System.Drawing.Color
        Get
            ' Returns the same value as FormBackgroundStart, read from the same legacy field.
            PanelBackgroundStart = mRenderer.ColorTable.LegacyColors.PanelBackground
        End Get
    End Property

    ReadOnly Property PanelBackgroundEnd As System.Drawing.Color
        Get
            ' Returns the same value as FormBackgroundEnd, with no Empty fallback.
            PanelBackgroundEnd = mRenderer.ColorTable.LegacyColors.PanelBackground2
        End Get
    End Property

    ''' <summary>
    ''' Reads through TextBoxBorder, so it also overwrites mElementStyle and fails in the same way
    ''' when the style lookup fails. List box and text box borders therefore always get the same
    ''' colour.
    ''' </summary>
    ReadOnly Property ListBoxBorder As System.Drawing.Color
        Get
            ' Because the colour passes through TextBoxBorder, any change to that property's
            ' lookup also changes the list box border.
            ListBoxBorder = TextBoxBorder
        End Get
    End Property

    ''' <summary>
    ''' Status bar colours come from the Bar table. The background pair uses the toolbar gradients,
    ''' and each End falls back to its Start when Empty.
    ''' </summary>
    ReadOnly Property StatusBarTopBorder As System.Drawing.Color
        Get
            ' The top border is a single colour from the Bar table, returned as read.
            StatusBarTopBorder = mRenderer.ColorTable.Bar.StatusBarTopBorder
        End Get
    End Property

    ReadOnly Property StatusBarBottomBackgroundStart As System.Drawing.Color
        Get
            ' Status bar bottom Start reads the toolbar bottom gradient, returned as read.
            StatusBarBottomBackgroundStart = mRenderer.ColorTable.Bar.ToolbarBottomBackground.Start
        End Get
    End Property

    ReadOnly Property StatusBarBottomBackgroundEnd As System.Drawing.Color
        Get
            ' Status bar bottom End falls back to the toolbar bottom Start when Empty.
            If mRenderer.ColorTable.Bar.ToolbarBottomBackground.End = Color.Empty Then
                StatusBarBottomBackgroundEnd = mRenderer.ColorTable.Bar.ToolbarBottomBackground.Start
            Else
                StatusBarBottomBackgroundEnd = mRenderer.ColorTable.Bar.ToolbarBottomBackground.End
            End If

        End Get
    End Property

    ReadOnly Property StatusBarTopBackgroundStart As System.Drawing.Color
        Get
            ' Status bar top Start reads the toolbar top gradient.
            StatusBarTopBackgroundStart = mRenderer.ColorTable.Bar.ToolbarTopBackground.Start
        End Get
    End Property

    ReadOnly Property StatusBarTopBackgroundEnd As System.Drawing.Color
        Get
            ' Status bar top End falls back to the toolbar top Start when Empty.
            If mRenderer.ColorTable.Bar.ToolbarTopBackground.End = Color.Empty Then
                StatusBarTopBackgroundEnd = mRenderer.ColorTable.Bar.ToolbarTopBackground.Start
            Else
                StatusBarTopBackgroundEnd = mRenderer.ColorTable.Bar.ToolbarTopBackground.End
            End If
        End Get
    End Property


    ''' <summary>
    ''' Status bar text comes from the ribbon tab table rather than from the Bar table used by the
    ''' other status bar colours.
    ''' </summary>
    ReadOnly Property StatusBarText As System.Drawing.Color
        Get
            ' Takes the first entry of RibbonTabItemColors, so that collection must hold at least
            ' one entry for this read to succeed.
            StatusBarText = mRenderer.ColorTable.RibbonTabItemColors(0).Default.Text

        End Get
    End Property
    ''' <summary>
    ''' The tab strip uses TabControl.TabBackground, while the tab panel below uses
    ''' TabPanelBackground. In both cases End falls back to Start when it is Empty.
    ''' </summary>
    ReadOnly Property TabStripBackgroundStart As System.Drawing.Color
        Get
            ' The tab strip Start stop, read from TabControl.TabBackground and returned as read.
            TabStripBackgroundStart = mRenderer.ColorTable.TabControl.TabBackground.Start
        End Get
    End Property

    ReadOnly Property TabStripBackgroundEnd As System.Drawing.Color
        Get
            ' The tab strip End falls back to Start when Empty.
            If mRenderer.ColorTable.TabControl.TabBackground.End = Color.Empty Then
                TabStripBackgroundEnd = mRenderer.ColorTable.TabControl.TabBackground.Start
            Else
                TabStripBackgroundEnd = mRenderer.ColorTable.TabControl.TabBackground.End
            End If
        End Get
    End Property

    ReadOnly Property TabPanelBorder As System.Drawing.Color
        Get
            ' The tab panel border is a single colour, returned as read.
            TabPanelBorder = mRenderer.ColorTable.TabControl.TabPanelBorder
        End Get
    End Property

    ReadOnly Property TabPanelBackgroundStart As System.Drawing.Color
        Get
            ' The tab panel Start stop, read from TabPanelBackground.
            TabPanelBackgroundStart = mRenderer.ColorTable.TabControl.TabPanelBackground.Start
        End Get
    End Property

    ReadOnly Property TabPanelBackgroundEnd As System.Drawing.Color
        Get
            ' The tab panel End falls back to Start when Empty.
            If mRenderer.ColorTable.TabControl.TabPanelBackground.End = Color.Empty Then
                TabPanelBackgroundEnd = mRenderer.ColorTable.TabControl.TabPanelBackground.Start
            Else
                TabPanelBackgroundEnd = mRenderer.ColorTable.TabControl.TabPanelBackground.End
            End If
        End Get
    End Property

    ReadOnly Property TabDefaultText As System.Drawing.Color
        Get
            ' Default tab text, a single colour returned as read.
            TabDefaultText = mRenderer.ColorTable.TabControl.Default.Text
        End Get
    End Property

    ReadOnly Property TabDefaultTopBackgroundStart As System.Drawing.Color
        Get
            ' Default tab top Start, returned as read.
            TabDefaultTopBackgroundStart = mRenderer.ColorTable.TabControl.Default.TopBackground.Start
        End Get
    End Property

    ReadOnly Property TabDefaultTopBackgroundEnd As System.Drawing.Color
        Get
            ' Default tab top End, with the Empty-to-Start fallback.
            If mRenderer.ColorTable.TabControl.Default.TopBackground.End = Color.Empty Then
                TabDefaultTopBackgroundEnd = mRenderer.ColorTable.TabControl.Default.TopBackground.Start
            Else
                TabDefaultTopBackgroundEnd = mRenderer.ColorTable.TabControl.Default.TopBackground.End
            End If
        End Get
    End Property

    ReadOnly Property TabDefaultBottomBackgroundStart As System.Drawing.Color
        Get
            ' Default tab bottom Start, returned as read.
            TabDefaultBottomBackgroundStart = mRenderer.ColorTable.TabControl.Default.BottomBackground.Start
        End Get
    End Property

    ReadOnly Property TabDefaultBottomBackgroundEnd As System.Drawing.Color
        Get
            ' Default tab bottom End, with the same fallback.
            If mRenderer.ColorTable.TabControl.Default.BottomBackground.End = Color.Empty Then
                TabDefaultBottomBackgroundEnd = mRenderer.ColorTable.TabControl.Default.BottomBackground.Start
            Else
                TabDefaultBottomBackgroundEnd = mRenderer.ColorTable.TabControl.Default.BottomBackground.End
            End If
        End Get
    End Property

    ReadOnly Property TabDefaultOuterBorder As System.Drawing.Color
        Get
            ' The outer border is a single colour with no fallback.
            TabDefaultOuterBorder = mRenderer.ColorTable.TabControl.Default.OuterBorder
        End Get
    End Property

    ReadOnly Property TabDefaultInnerBorder As System.Drawing.Color
        Get
            ' The inner border is a single colour with no fallback.
            TabDefaultInnerBorder = mRenderer.ColorTable.TabControl.Default.InnerBorder
        End Get
    End Property


    ReadOnly Property TabSelectedText As System.Drawing.Color
        Get
            ' Selected tab text, read from TabControl.Selected.
            TabSelectedText = mRenderer.ColorTable.TabControl.Selected.Text
        End Get
    End Property

    ReadOnly Property TabSelectedTopBackgroundStart As System.Drawing.Color
        Get
            ' Selected tab top Start, returned as read.
            TabSelectedTopBackgroundStart = mRenderer.ColorTable.TabControl.Selected.TopBackground.Start
        End Get
    End Property

    ReadOnly Property TabSelectedTopBackgroundEnd As System.Drawing.Color
        Get
            ' Selected tab top End falls back to Start when Empty.
            If mRenderer.ColorTable.TabControl.Selected.TopBackground.End = Color.Empty Then
                TabSelectedTopBackgroundEnd = mRenderer.ColorTable.TabControl.Selected.TopBackground.Start
            Else
                TabSelectedTopBackgroundEnd = mRenderer.ColorTable.TabControl.Selected.TopBackground.End
            End If
        End Get
    End Property

    ReadOnly Property TabSelectedBottomBackgroundStart As System.Drawing.Color
        Get
            ' Selected tab bottom Start, returned as read.
            TabSelectedBottomBackgroundStart = mRenderer.ColorTable.TabControl.Selected.BottomBackground.Start
        End Get
    End Property

    ReadOnly Property TabSelectedBottomBackgroundEnd As System.Drawing.Color
        Get
            ' Selected tab bottom End, with the same fallback.
            If mRenderer.ColorTable.TabControl.Selected.BottomBackground.End = Color.Empty Then
                TabSelectedBottomBackgroundEnd = mRenderer.ColorTable.TabControl.Selected.BottomBackground.Start
            Else
                TabSelectedBottomBackgroundEnd = mRenderer.ColorTable.TabControl.Selected.BottomBackground.End
            End If
        End Get
    End Property

    ReadOnly Property TabSelectedOuterBorder As System.Drawing.Color
        Get
            ' Selected outer border, returned as read.
            TabSelectedOuterBorder = mRenderer.ColorTable.TabControl.Selected.OuterBorder
        End Get
    End Property

    ReadOnly Property TabSelectedInnerBorder As System.Drawing.Color
        Get
            ' Selected inner border, returned as read.
            TabSelectedInnerBorder = mRenderer.ColorTable.TabControl.Selected.InnerBorder
        End Get
    End Property

    ReadOnly Property TabMouseOverText As System.Drawing.Color
        Get
            ' MouseOver tab text, read from TabControl.MouseOver.
            TabMouseOverText = mRenderer.ColorTable.TabControl.MouseOver.Text
        End Get
    End Property

    ReadOnly Property TabMouseOverTopBackgroundStart As System.Drawing.Color
        Get
            ' MouseOver tab top Start, returned as read.
            TabMouseOverTopBackgroundStart = mRenderer.ColorTable.TabControl.MouseOver.TopBackground.Start
        End Get
    End Property

    ReadOnly Property TabMouseOverTopBackgroundEnd As System.Drawing.Color
        Get
            ' MouseOver tab top End falls back to Start when Empty.
            If mRenderer.ColorTable.TabControl.MouseOver.TopBackground.End = Color.Empty Then
                TabMouseOverTopBackgroundEnd = mRenderer.ColorTable.TabControl.MouseOver.TopBackground.Start
            Else
                TabMouseOverTopBackgroundEnd = mRenderer.ColorTable.TabControl.MouseOver.TopBackground.End
            End If
        End Get
    End Property

    ReadOnly Property TabMouseOverBottomBackgroundStart As System.Drawing.Color
        Get
            ' MouseOver tab bottom Start, returned as read.
            TabMouseOverBottomBackgroundStart = mRenderer.ColorTable.TabControl.MouseOver.BottomBackground.Start
        End Get
    End Property

    ReadOnly Property TabMouseOverBottomBackgroundEnd As System.Drawing.Color
        Get
            ' MouseOver tab bottom End, the last fallback in the tab group.
            If mRenderer.ColorTable.TabControl.MouseOver.BottomBackground.End = Color.Empty Then
                TabMouseOverBottomBackgroundEnd = mRenderer.ColorTable.TabControl.MouseOver.BottomBackground.Start
            Else
                TabMouseOverBottomBackgroundEnd = mRenderer.ColorTable.TabControl.MouseOver.BottomBackground.End
            End If
        End Get
    End Property

    ReadOnly Property TabMouseOverOuterBorder As System.Drawing.Color
        Get
            ' MouseOver outer border, returned as read.
            TabMouseOverOuterBorder = mRenderer.ColorTable.TabControl.MouseOver.OuterBorder
        End Get
    End Property

    ReadOnly Property TabMouseOverInnerBorder As System.Drawing.Color
        Get
            ' MouseOver inner border, returned as read.
            TabMouseOverInnerBorder = mRenderer.ColorTable.TabControl.MouseOver.InnerBorder
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other properties this one has a side effect: it stores the looked-up style in
    ''' mElementStyle before returning its border colour.
    ''' </summary>
    ReadOnly Property TextBoxBorder As System.Drawing.Color
        Get

            ' Each read overwrites the mElementStyle field with the style found under the text box
            ' border key. The CType cast throws InvalidCastException if the stored entry is not an
            ' ElementStyle. If the lookup yields Nothing, the cast returns Nothing and reading
            ' BorderColor on the next line throws NullReferenceException.
            mElementStyle = CType(mRenderer.ColorTable.StyleClasses(DevComponents.DotNetBar.Rendering.ElementStyleClassKeys.TextBoxBorderKey), DevComponents.DotNetBar.ElementStyle)
            ' BorderColor is read from the style just stored in the field, so after a successful
            ' read mElementStyle holds exactly the style that supplied the returned colour.
            TextBoxBorder = mElementStyle.BorderColor
        End Get
    End Property
#End Region

End Class
