Imports System.ComponentModel

''' <summary>
''' Each property or nested object covers one control kind. Setting a colour sends it at once to
''' FLSetDialogControlColors as (Color_Type, subtype, R, G, B). The class stores no colours itself,
''' so nothing set here can be read back or undone from this class.
''' </summary>
Public Class FLColorClass

    ''' <summary>
    ''' These numbers are passed unchanged as the first argument of FLSetDialogControlColors.
    ''' Renumbering a member changes which control kind every call for it addresses.
    ''' </summary>
    Private Enum Color_Type
        ''' <summary>
        ''' The nested objects and direct properties each pass one of these members on all their
        ''' calls, so the first argument this class sends to FLSetDialogControlColors is always a
        ''' number from 1 to 9. For example, Form = 1 goes with Form_Color_Subtype, CheckBox = 4
        ''' with Checkbox_Color_Subtype and TabControl = 6 with TabControl_Color_Subtype.
        ''' </summary>
        Form = 1
        Button = 2
        GroupPanel = 3
        CheckBox = 4
        ComboBox = 5
        TabControl = 6
        ''' <summary>
        ''' Only the LabelText property uses StaticText, together with Label_Color_Subtype.Text. A
        ''' label colour call is therefore (7, 1, R, G, B), and no nested object exists for this
        ''' control kind.
        ''' </summary>
        StaticText = 7
        TextBox = 8
        ''' <summary>
        ''' TextBox = 8 and ListBox = 9 are each used by one direct property, TextBox_Border and
        ''' ListBox_Border. Both send subtype 1, so this first number is the only thing that tells
        ''' the two borders apart.
        ''' </summary>
        ListBox = 9
    End Enum

    ''' <summary>
    ''' FormObj is the only reader of this enum. Its SetColor sends members 1 to 10 with
    ''' Color_Type.Form, and its debug line turns the number back into a name through CType. Each
    ''' Start and End member is a separate call, so assigning BackgroundStart sends nothing for
    ''' BackgroundEnd.
    ''' </summary>
    Private Enum Form_Color_Subtype
        ''' <summary>
        ''' EnableGlass is 0, while every other subtype here and in the other enums starts at 1.
        ''' FormObj.EnableGlass sends it with a flag, not a colour, so it never goes through
        ''' SetColor.
        ''' </summary>
        EnableGlass = 0
        BackgroundStart = 1
        BackgroundEnd = 2
        ''' <summary>
        ''' The Active members are 3 to 6 and the Inactive members 7 to 10 in the same order. Each
        ''' Inactive value is therefore its Active value plus 4: ActiveCaptionText = 6 and
        ''' InactiveCaptionText = 6 + 4 = 10.
        ''' </summary>
        ActiveBorder = 3
        ActiveCaptionBackgroundStart = 4
        ActiveCaptionBackgroundEnd = 5
        ActiveCaptionText = 6
        InactiveBorder = 7
        InactiveCaptionBackgroundStart = 8
        InactiveCaptionBackgroundEnd = 9
        InactiveCaptionText = 10
    End Enum

    ''' <summary>
    ''' Each state has six subtypes in a fixed order, so a member's value is the state's base plus
    ''' an offset: Default 1–6, Disabled 7–12, MouseOver 13–18, Pressed 19–24, Checked 25–30. For
    ''' example, PressedBorder = 19 + 4 = 23. Values are explicit, so a new member needs its own
    ''' unused number. A duplicate would send one subtype for two colours, and the debug log could
    ''' name either of them.
    ''' </summary>
    Private Enum Button_Color_Subtype
        ''' <summary>
        ''' Within every state the order is top start, top end, bottom start, bottom end, border,
        ''' text. The state classes in ButtonObj declare the bottom pair first. That does not
        ''' matter, because each property names its member explicitly rather than relying on
        ''' position.
        ''' </summary>
        DefaultTopBackgroundStart = 1
        DefaultTopBackgroundEnd = 2
        DefaultBottomBackgroundStart = 3
        DefaultBottomBackgroundEnd = 4
        DefaultBorder = 5
        DefaultText = 6
        DisabledTopBackgroundStart = 7
        DisabledTopBackgroundEnd = 8
        DisabledBottomBackgroundStart = 9
        DisabledBottomBackgroundEnd = 10
        DisabledBorder = 11
        DisabledText = 12
        MouseOverTopBackgroundStart = 13
        MouseOverTopBackgroundEnd = 14
        MouseOverBottomBackgroundStart = 15
        MouseOverBottomBackgroundEnd = 16
        MouseOverBorder = 17
        MouseOverText = 18
        PressedTopBackgroundStart = 19
        PressedTopBackgroundEnd = 20
        PressedBottomBackgroundStart = 21
        PressedBottomBackgroundEnd = 22
        PressedBorder = 23
        PressedText = 24
        CheckedTopBackgroundStart = 25
        CheckedTopBackgroundEnd = 26
        CheckedBottomBackgroundStart = 27
        CheckedBottomBackgroundEnd = 28
        CheckedBorder = 29
        CheckedText = 30
    End Enum

    ''' <summary>
    ''' Subtype numbers repeat across enums: Border = 1 in the group, combo box, text box and list
    ''' box enums. Only the pair of Color_Type and subtype picks a colour, so a subtype must always
    ''' be sent with the Color_Type of its own enum.
    ''' </summary>
    Private Enum Group_Color_Subtype
        ''' <summary>
        ''' Group panels have no states, so both subtypes are set directly on GroupPanelObj. Text is
        ''' 2 here but 1 in Label_Color_Subtype, so the number alone does not identify a colour.
        ''' </summary>
        Border = 1
        Text = 2
    End Enum

    ''' <summary>
    ''' Three states of seven subtypes each, so matching members are 7 apart. For example,
    ''' DefaultText = 6, DisabledText = 13 and MouseOverText = 20.
    ''' </summary>
    Private Enum Checkbox_Color_Subtype
        ''' <summary>
        ''' Within each group the order is background, inner background start and end, border, inner
        ''' border, text, check sign. CheckBoxDefaultState declares CheckSign before InnerBorder,
        ''' but the numbers come from these members, not from the order of the declarations.
        ''' </summary>
        DefaultBackground = 1
        DefaultInnerBackgroundStart = 2
        DefaultInnerBackgroundEnd = 3
        DefaultBorder = 4
        DefaultInnerBorder = 5
        DefaultText = 6
        DefaultCheckSign = 7

        ''' <summary>
        ''' DisabledBackground = 1 + 7 = 8 starts the second group, and MouseOverBackground = 8 + 7
        ''' = 15 starts the third.
        ''' </summary>
        DisabledBackground = 8
        DisabledInnerBackgroundStart = 9
        DisabledInnerBackgroundEnd = 10
        DisabledBorder = 11
        DisabledInnerBorder = 12
        DisabledText = 13
        DisabledCheckSign = 14

        MouseOverBackground = 15
        MouseOverInnerBackgroundStart = 16
        MouseOverInnerBackgroundEnd = 17
        MouseOverBorder = 18
        MouseOverInnerBorder = 19
        MouseOverText = 20
        MouseOverCheckSign = 21
    End Enum
    ''' <summary>
    ''' Border is 1, then groups of six start at 2, 8, 14 and 20. For example, CheckedButtonArrow =
    ''' 20 + 5 = 25. There is no Pressed group, so ComboBoxObj exposes only Default, Disabled,
    ''' Checked and MouseOver.
    ''' </summary>
    Private Enum ComboBox_Color_Subtype
        ''' <summary>
        ''' Border lies outside every state group and is sent only by ComboBoxObj.Border. One
        ''' subtype number therefore covers the combo box border, whichever state object is used for
        ''' the button colours.
        ''' </summary>
        Border = 1

        DefaultButtonTopBackgroundStart = 2
        DefaultButtonTopBackgroundEnd = 3
        DefaultButtonBottomBackgroundStart = 4
        DefaultButtonBottomBackgroundEnd = 5
        DefaultButtonBorder = 6
        DefaultButtonArrow = 7

        DisabledButtonTopBackgroundStart = 8
        DisabledButtonTopBackgroundEnd = 9
        DisabledButtonBottomBackgroundStart = 10
        DisabledButtonBottomBackgroundEnd = 11
        DisabledButtonBorder = 12
        DisabledButtonArrow = 13

        MouseOverButtonTopBackgroundStart = 14
        MouseOverButtonTopBackgroundEnd = 15
        MouseOverButtonBottomBackgroundStart = 16
        MouseOverButtonBottomBackgroundEnd = 17
        MouseOverButtonBorder = 18
        MouseOverButtonArrow = 19

        CheckedButtonTopBackgroundStart = 20
        CheckedButtonTopBackgroundEnd = 21
        CheckedButtonBottomBackgroundStart = 22
        CheckedButtonBottomBackgroundEnd = 23
        CheckedButtonBorder = 24
        CheckedButtonArrow = 25
    End Enum
    ''' <summary>
    ''' Each single-member enum here is used by exactly one property of FLColorClass itself. Through
    ''' CInt the member becomes the literal 1 in the call.
    ''' </summary>
    Private Enum Label_Color_Subtype
        Text = 1
    End Enum

    ''' <summary>
    ''' TextBox_Border sends this member with Color_Type.TextBox, giving (8, 1, R, G, B).
    ''' </summary>
    Private Enum TextBox_Color_Subtype
        Border = 1
    End Enum

    ''' <summary>
    ''' ListBox_Border sends this member with Color_Type.ListBox, giving (9, 1, R, G, B).
    ''' </summary>
    Private Enum ListBox_Color_Subtype
        Border = 1
    End Enum
    ''' <summary>
    ''' Strip and panel subtypes are 1–5, then groups of seven start at 6, 13 and 20. For example,
    ''' TabMouseOverText = 20 + 6 = 26.
    ''' </summary>
    Private Enum TabControl_Color_Subtype
        ''' <summary>
        ''' TabObj.SetColor sends members 1 to 5. Each of the three groups is sent by the SetColor
        ''' of the matching state object. No other code shown reads this enum.
        ''' </summary>
        TabStripBackgroundStart = 1
        TabStripBackgroundEnd = 2
        TabPanelBorder = 3
        TabPanelBackgroundStart = 4
        TabPanelBackgroundEnd = 5

        ''' <summary>
        ''' Within each tab group the order is top start, top end, bottom start, bottom end, inner
        ''' border, outer border, text. So TabDefaultText = 6 + 6 = 12 and TabSelectedText = 13 + 6
        ''' = 19.
        ''' </summary>
        TabDefaultTopBackgroundStart = 6
        TabDefaultTopBackgroundEnd = 7
        TabDefaultBottomBackgroundStart = 8
        TabDefaultBottomBackgroundEnd = 9
        TabDefaultInnerBorder = 10
        TabDefaultOuterBorder = 11
        TabDefaultText = 12

        TabSelectedTopBackgroundStart = 13
        TabSelectedTopBackgroundEnd = 14
        TabSelectedBottomBackgroundStart = 15
        TabSelectedBottomBackgroundEnd = 16
        TabSelectedInnerBorder = 17
        TabSelectedOuterBorder = 18
        TabSelectedText = 19

        TabMouseOverTopBackgroundStart = 20
        TabMouseOverTopBackgroundEnd = 21
        TabMouseOverBottomBackgroundStart = 22
        TabMouseOverBottomBackgroundEnd = 23
        TabMouseOverInnerBorder = 24
        TabMouseOverOuterBorder = 25
        TabMouseOverText = 26

    End Enum

    ''' <summary>
    ''' EditorBrowsable(Never) only hides the type from IntelliSense and does not limit access.
    ''' Callers reach the instance through FLColorClass.TabControl.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Class TabObj
        ''' <summary>
        ''' Write-only because nothing is kept: every assignment goes straight to the native call,
        ''' and the value cannot be read back.
        ''' </summary>
        Public WriteOnly Property TabStripBackgroundStart As Color
            Set(thisColor As Color)
                ' Sends (6, 1, R, G, B), because Color_Type.TabControl is 6 and
                ' TabStripBackgroundStart is 1.
                SetColor(TabControl_Color_Subtype.TabStripBackgroundStart, thisColor)
            End Set
        End Property

        Public WriteOnly Property TabStripBackgroundEnd As Color
            Set(thisColor As Color)
                SetColor(TabControl_Color_Subtype.TabStripBackgroundEnd, thisColor)
            End Set
        End Property

        ''' <summary>
        ''' TabPanelBorder = 3 sits between the two strip colours and the two panel background
        ''' colours, so the call is (6, 3, R, G, B).
        ''' </summary>
        Public WriteOnly Property TabPanelBorder As Color
            Set(thisColor As Color)
                SetColor(TabControl_Color_Subtype.TabPanelBorder, thisColor)
            End Set
        End Property

        Public WriteOnly Property TabPanelBackgroundStart As Color
            Set(thisColor As Color)
                SetColor(TabControl_Color_Subtype.TabPanelBackgroundStart, thisColor)
            End Set
        End Property

        Public WriteOnly Property TabPanelBackgroundEnd As Color
            Set(thisColor As Color)
                SetColor(TabControl_Color_Subtype.TabPanelBackgroundEnd, thisColor)
            End Set
        End Property

        ''' <summary>
        ''' Seven setters cover TabControl subtypes 6 to 12. A nested class holds no reference to
        ''' its TabObj, so it cannot reach TabObj's instance SetColor and calls its own private copy
        ''' instead. A change to how tab colours are sent has to be repeated in all four SetColor
        ''' methods under TabObj.
        ''' </summary>
        <EditorBrowsable(EditorBrowsableState.Never)>
        Public Class TabDefaultState
            Public WriteOnly Property TabBottomBackgroundStart As Color
                Set(thisColor As Color)
                    ' The property names here drop the word Default. TabBottomBackgroundStart maps
                    ' to TabDefaultBottomBackgroundStart = 8, so setting it sends (6, 8, R, G, B).
                    SetColor(TabControl_Color_Subtype.TabDefaultBottomBackgroundStart, thisColor)
                End Set
            End Property

            Public WriteOnly Property TabBottomBackgroundEnd As Color
                Set(thisColor As Color)
                    SetColor(TabControl_Color_Subtype.TabDefaultBottomBackgroundEnd, thisColor)
                End Set
            End Property

            Public WriteOnly Property TabTopBackgroundStart As Color
                Set(thisColor As Color)
                    SetColor(TabControl_Color_Subtype.TabDefaultTopBackgroundStart, thisColor)
                End Set
            End Property

            Public WriteOnly Property TabTopBackgroundEnd As Color
                Set(thisColor As Color)
                    SetColor(TabControl_Color_Subtype.TabDefaultTopBackgroundEnd, thisColor)
                End Set
            End Property

            Public WriteOnly Property TabInnerBorder As Color
                Set(thisColor As Color)
                    SetColor(TabControl_Color_Subtype.TabDefaultInnerBorder, thisColor)
                End Set
            End Property

            Public WriteOnly Property TabOuterBorder As Color
                Set(thisColor As Color)
                    SetColor(TabControl_Color_Subtype.TabDefaultOuterBorder, thisColor)
                End Set
            End Property

            Public WriteOnly Property TabText As Color
                Set(thisColor As Color)
                    SetColor(TabControl_Color_Subtype.TabDefaultText, thisColor)
                End Set
            End Property

            ''' <summary>
            ''' SubType is declared Integer, so the setters above pass enum members through an
            ''' implicit widening conversion. Any Integer handed in is forwarded unchecked to the
            ''' native call as the second argument.
            ''' </summary>
            Private Sub SetColor(ByVal SubType As Integer, ByVal thisColor As Color)
                ' Only R, G and B are sent, so alpha is dropped. Color.FromArgb(0, 255, 0, 0)
                ' arrives exactly like opaque red, as 255, 0, 0. Each channel is a Byte, so the
                ' three Integers are always in the range 0 to 255.
                Dim RetVal As Integer = Declare_APIs.FLSetDialogControlColors(CInt(Color_Type.TabControl), SubType, CInt(thisColor.R), CInt(thisColor.G), CInt(thisColor.B))
                ' Any return other than exactly 1 counts as failure, including 0 and 2. The
                ' failure goes to HandleError with the subtype as a number, e.g. "SubType = 12".
                ' The method then carries on, so the debug line below is still written for a
                ' colour that was not set.
                If RetVal <> 1 Then
                    HandleError(True, Nothing, "Tab Selected color could not be set: SubType = " & SubType.ToString, "TabDefaultState.SetColor")
                End If
                ' The debug line names the subtype through the enum, e.g. "TabControl - Default
                ' State: TabDefaultText rgb(0,0,0)". A number with no enum member prints as the
                ' number itself. Lines accumulate in gVars.AllColorsString, one per assignment, so
                ' setting the same colour twice logs it twice.
                If IsDebug Then gVars.AllColorsString += "TabControl - Default State: " & CType(SubType, TabControl_Color_Subtype).ToString & " rgb(" & thisColor.R & "," & thisColor.G & "," & thisColor.B & ")" & vbNewLine
            End Sub

        End Class

        ''' <summary>
        ''' Same shape as TabDefaultState, but every setter maps to subtypes 13 to 19. For example,
        ''' TabOuterBorder sends (6, 18, R, G, B).
        ''' </summary>
        <EditorBrowsable(EditorBrowsableState.Never)>
        Public Class TabSelectedState
            Public WriteOnly Property TabBottomBackgroundStart As Color
                Set(thisColor As Color)
                    SetColor(TabControl_Color_Subtype.TabSelectedBottomBackgroundStart, thisColor)
                End Set
            End Property

            Public WriteOnly Property TabBottomBackgroundEnd As Color
                Set(thisColor As Color)
                    SetColor(TabControl_Color_Subtype.TabSelectedBottomBackgroundEnd, thisColor)
                End Set
            End Property

            Public WriteOnly Property TabTopBackgroundStart As Color
                Set(thisColor As Color)
                    SetColor(TabControl_Color_Subtype.TabSelectedTopBackgroundStart, thisColor)
                End Set
            End Property

            Public WriteOnly Property TabTopBackgroundEnd As Color
                Set(thisColor As Color)
                    SetColor(TabControl_Color_Subtype.TabSelectedTopBackgroundEnd, thisColor)
                End Set
            End Property

            Public WriteOnly Property TabInnerBorder As Color
                Set(thisColor As Color)
                    SetColor(TabControl_Color_Subtype.TabSelectedInnerBorder, thisColor)
                End Set
            End Property

            Public WriteOnly Property TabOuterBorder As Color
                Set(thisColor As Color)
                    SetColor(TabControl_Color_Subtype.TabSelectedOuterBorder, thisColor)
                End Set
            End Property

            Public WriteOnly Property TabText As Color
                Set(thisColor As Color)
                    SetColor(TabControl_Color_Subtype.TabSelectedText, thisColor)
                End Set
            End Property

            ''' <summary>
            ''' Apart from the debug prefix and the source name handed to HandleError, this method
            ''' is the same as TabDefaultState.SetColor. A selected tab's text colour arrives as (6,
            ''' 19, R, G, B).
            ''' </summary>
            Private Sub SetColor(ByVal SubType As Integer, ByVal thisColor As Color)
                Dim RetVal As Integer = Declare_APIs.FLSetDialogControlColors(CInt(Color_Type.TabControl), SubType, CInt(thisColor.R), CInt(thisColor.G), CInt(thisColor.B))
                ' A return of 1 is the only value counted as success. On failure the message
                ' reports the subtype number, for example "SubType = 17" for TabInnerBorder.
                If RetVal <> 1 Then
                    HandleError(True, Nothing, "Tab Selected color could not be set: SubType = " & SubType.ToString, "TabSelectedState.SetColor")
                End If
                ' With IsDebug set, assigning Color.White to TabText adds "TabControl - Selected
                ' State: TabSelectedText rgb(255,255,255)" followed by a line break.
                If IsDebug Then gVars.AllColorsString += "TabControl - Selected State: " & CType(SubType, TabControl_Color_Subtype).ToString & " rgb(" & thisColor.R & "," & thisColor.G & "," & thisColor.B & ")" & vbNewLine
            End Sub

        End Class

        ''' <summary>
        ''' Covers subtypes 20 to 26. TabTopBackgroundStart here is TabMouseOverTopBackgroundStart =
        ''' 20, the base of the group.
        ''' </summary>
        <EditorBrowsable(EditorBrowsableState.Never)>
        Public Class TabMouseOverState
            Public WriteOnly Property TabBottomBackgroundStart As Color
                Set(thisColor As Color)
                    SetColor(TabControl_Color_Subtype.TabMouseOverBottomBackgroundStart, thisColor)
                End Set
            End Property

            Public WriteOnly Property TabBottomBackgroundEnd As Color
                Set(thisColor As Color)
                    SetColor(TabControl_Color_Subtype.TabMouseOverBottomBackgroundEnd, thisColor)
                End Set
            End Property

            Public WriteOnly Property TabTopBackgroundStart As Color
                Set(thisColor As Color)
                    SetColor(TabControl_Color_Subtype.TabMouseOverTopBackgroundStart, thisColor)
                End Set
            End Property

            Public WriteOnly Property TabTopBackgroundEnd As Color
                Set(thisColor As Color)
                    SetColor(TabControl_Color_Subtype.TabMouseOverTopBackgroundEnd, thisColor)
                End Set
            End Property

            Public WriteOnly Property TabInnerBorder As Color
                Set(thisColor As Color)
                    SetColor(TabControl_Color_Subtype.TabMouseOverInnerBorder, thisColor)
                End Set
            End Property

            Public WriteOnly Property TabOuterBorder As Color
                Set(thisColor As Color)
                    SetColor(TabControl_Color_Subtype.TabMouseOverOuterBorder, thisColor)
                End Set
            End Property

            Public WriteOnly Property TabText As Color
                Set(thisColor As Color)
                    SetColor(TabControl_Color_Subtype.TabMouseOverText, thisColor)
                End Set
            End Property

            ''' <summary>
            ''' The steps match the other tab state SetColor methods: the native call with
            ''' Color_Type.TabControl, a failure report when the result is not 1, then the optional
            ''' debug line.
            ''' </summary>
            Private Sub SetColor(ByVal SubType As Integer, ByVal thisColor As Color)
                Dim RetVal As Integer = Declare_APIs.FLSetDialogControlColors(CInt(Color_Type.TabControl), SubType, CInt(thisColor.R), CInt(thisColor.G), CInt(thisColor.B))
                If RetVal <> 1 Then
                    ' For TabMouseOverText the message ends "SubType = 26" and the source is
                    ' "TabMouseOverState.SetColor".
                    HandleError(True, Nothing, "Tab MouseOver color could not be set: SubType = " & SubType.ToString, "TabMouseOverState.SetColor")
                End If
                ' The prefix "TabControl - MouseOver State: " is followed by the enum name, for
                ' example TabMouseOverInnerBorder for subtype 24.
                If IsDebug Then gVars.AllColorsString += "TabControl - MouseOver State: " & CType(SubType, TabControl_Color_Subtype).ToString & " rgb(" & thisColor.R & "," & thisColor.G & "," & thisColor.B & ")" & vbNewLine
            End Sub

        End Class

        ''' <summary>
        ''' Each TabObj builds its own three state objects when it is constructed. Default, Selected
        ''' and MouseOver are therefore non-Nothing until a caller assigns Nothing to one of them.
        ''' </summary>
        Private mTabDefaultState As New TabDefaultState
        Private mTabSelectedState As New TabSelectedState
        Private mTabMouseOverState As New TabMouseOverState

        ''' <summary>
        ''' Default is a VB keyword, hence the brackets; callers write TabControl.Default without
        ''' them. The state objects hold no data, so replacing one only changes which instance later
        ''' calls go through. Assigning Nothing makes a later access such as
        ''' TabControl.Default.TabText = c throw NullReferenceException.
        ''' </summary>
        Public Property [Default] As TabDefaultState
            Get
                Return mTabDefaultState
            End Get
            Set(value As TabDefaultState)
                mTabDefaultState = value
            End Set
        End Property


        ''' <summary>
        ''' Same pattern as [Default]. The getter hands back the stored instance, and the setter
        ''' replaces it without checking for Nothing.
        ''' </summary>
        Public Property Selected As TabSelectedState
            Get
                Return mTabSelectedState
            End Get
            Set(value As TabSelectedState)
                mTabSelectedState = value
            End Set
        End Property

        ''' <summary>
        ''' Same pattern again. A replacement TabMouseOverState sends exactly the same calls as the
        ''' original, since none of these objects carries data.
        ''' </summary>
        Public Property MouseOver As TabMouseOverState
            Get
                Return mTabMouseOverState
            End Get
            Set(value As TabMouseOverState)
                mTabMouseOverState = value
            End Set
        End Property


        ''' <summary>
        ''' Covers only the five strip and panel subtypes. Per-state tab colours go through Default,
        ''' Selected and MouseOver, each with its own SetColor.
        ''' </summary>
        Private Sub SetColor(ByVal SubType As Integer, ByVal thisColor As Color)
            ' Unlike the SetColor methods of the state objects, this one appends nothing to
            ' gVars.AllColorsString. A debug dump therefore lists no strip or panel colours, even
            ' when those calls succeed.
            Dim RetVal As Integer = Declare_APIs.FLSetDialogControlColors(CInt(Color_Type.TabControl), SubType, CInt(thisColor.R), CInt(thisColor.G), CInt(thisColor.B))
            If RetVal <> 1 Then
                HandleError(True, Nothing, "Tab Control color could not be set: SubType = " & SubType.ToString, "TabControl.SetColor")
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Exposes the shared Border directly and four state objects for the drop-down button. Every
    ''' call from here and its nested classes carries Color_Type.ComboBox, so the first argument is
    ''' always 5.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Class ComboBoxObj

        ''' <summary>
        ''' ComboBox_Color_Subtype has one Border with no per-state variants. It is therefore set
        ''' directly on ComboBoxObj rather than through a state object.
        ''' </summary>
        Public WriteOnly Property Border As Color
            Set(thisColor As Color)
                ' Sends (5, 1, R, G, B). Unlike the SetColor methods of the state objects, this
                ' setter writes no debug line.
                Dim RetVal As Integer = Declare_APIs.FLSetDialogControlColors(CInt(Color_Type.ComboBox), CInt(ComboBox_Color_Subtype.Border), CInt(thisColor.R), CInt(thisColor.G), CInt(thisColor.B))
                If RetVal <> 1 Then
                    ' Here the subtype is formatted from the enum member, so the message ends
                    ' "SubType = Border". The state SetColor methods format an Integer and show a
                    ' number instead.
                    HandleError(True, Nothing, "ComboDefault button color could not be set: SubType = " & ComboBox_Color_Subtype.Border.ToString, "ComboBoxObj.Border")
                End If
            End Set
        End Property

        ''' <summary>
        ''' This ButtonDefaultState belongs to ComboBoxObj and sends Color_Type.ComboBox, not
        ''' Color_Type.Button. Its properties are the drop-down button's colours in that state.
        ''' </summary>
        <EditorBrowsable(EditorBrowsableState.Never)>
        Public Class ButtonDefaultState
            ''' <summary>
            ''' Subtypes 2 to 7 arrive here. The method works like the tab and button SetColor
            ''' methods; only Color_Type.ComboBox, the message text and the debug prefix differ.
            ''' </summary>
            Private Sub SetColor(ByVal SubType As Integer, ByVal thisColor As Color)
                Dim RetVal As Integer = Declare_APIs.FLSetDialogControlColors(CInt(Color_Type.ComboBox), SubType, CInt(thisColor.R), CInt(thisColor.G), CInt(thisColor.B))
                If RetVal <> 1 Then
                    HandleError(True, Nothing, "ComboDefault button color could not be set: SubType = " & SubType.ToString, "ComboButtonDefaultState.SetColor")
                End If
                ' With IsDebug on, setting ButtonArrow to Color.Black adds "ComboButton - Default
                ' State: DefaultButtonArrow rgb(0,0,0)".
                If IsDebug Then gVars.AllColorsString += "ComboButton - Default State: " & CType(SubType, ComboBox_Color_Subtype).ToString & " rgb(" & thisColor.R & "," & thisColor.G & "," & thisColor.B & ")" & vbNewLine
            End Sub

            Public WriteOnly Property ButtonBottomBackgroundStart As Color
                Set(thisColor As Color)
                    ' Maps to DefaultButtonBottomBackgroundStart = 4, so the call is (5, 4, R, G,
                    ' B).
                    SetColor(ComboBox_Color_Subtype.DefaultButtonBottomBackgroundStart, thisColor)
                End Set
            End Property

            Public WriteOnly Property ButtonBottomBackgroundEnd As Color
                Set(thisColor As Color)
                    SetColor(ComboBox_Color_Subtype.DefaultButtonBottomBackgroundEnd, thisColor)
                End Set
            End Property

            Public WriteOnly Property ButtonTopBackgroundStart As Color
                Set(thisColor As Color)
                    ' The top pair is 2 and 3 and the bottom pair is 4 and 5, even though the
                    ' bottom properties are declared first.
                    SetColor(ComboBox_Color_Subtype.DefaultButtonTopBackgroundStart, thisColor)
                End Set
            End Property

            Public WriteOnly Property ButtonTopBackgroundEnd As Color
                Set(thisColor As Color)
                    SetColor(ComboBox_Color_Subtype.DefaultButtonTopBackgroundEnd, thisColor)
                End Set
            End Property
            Public WriteOnly Property ButtonBorder As Color
                Set(thisColor As Color)
                    SetColor(ComboBox_Color_Subtype.DefaultButtonBorder, thisColor)
                End Set
            End Property

            Public WriteOnly Property ButtonArrow As Color
                Set(thisColor As Color)
                    SetColor(ComboBox_Color_Subtype.DefaultButtonArrow, thisColor)
                End Set
            End Property
        End Class

        ''' <summary>
        ''' Has the same six properties as the default state of ComboBoxObj, mapped to subtypes 8 to
        ''' 13.
        ''' </summary>
        <EditorBrowsable(EditorBrowsableState.Never)>
        Public Class ButtonDisabledState
            Private Sub SetColor(ByVal SubType As Integer, ByVal thisColor As Color)
                Dim RetVal As Integer = Declare_APIs.FLSetDialogControlColors(CInt(Color_Type.ComboBox), SubType, CInt(thisColor.R), CInt(thisColor.G), CInt(thisColor.B))
                If RetVal <> 1 Then
                    HandleError(True, Nothing, "ComboDisabled button color could not be set: SubType = " & SubType.ToString, "ComboButtonDisabledState.SetColor")
                End If
                If IsDebug Then gVars.AllColorsString += "ComboButton - Disabled State: " & CType(SubType, ComboBox_Color_Subtype).ToString & " rgb(" & thisColor.R & "," & thisColor.G & "," & thisColor.B & ")" & vbNewLine
            End Sub

            Public WriteOnly Property ButtonBottomBackgroundStart As Color
                Set(thisColor As Color)
                    ' DisabledButtonBottomBackgroundStart = 8 + 2 = 10, giving (5, 10, R, G, B).
                    SetColor(ComboBox_Color_Subtype.DisabledButtonBottomBackgroundStart, thisColor)
                End Set
            End Property

            Public WriteOnly Property ButtonBottomBackgroundEnd As Color
                Set(thisColor As Color)
                    SetColor(ComboBox_Color_Subtype.DisabledButtonBottomBackgroundEnd, thisColor)
                End Set
            End Property

            Public WriteOnly Property ButtonTopBackgroundStart As Color
                Set(thisColor As Color)
                    SetColor(ComboBox_Color_Subtype.DisabledButtonTopBackgroundStart, thisColor)
                End Set
            End Property

            Public WriteOnly Property ButtonTopBackgroundEnd As Color
                Set(thisColor As Color)
                    SetColor(ComboBox_Color_Subtype.DisabledButtonTopBackgroundEnd, thisColor)
                End Set
            End Property
            Public WriteOnly Property ButtonBorder As Color
                Set(thisColor As Color)
                    SetColor(ComboBox_Color_Subtype.DisabledButtonBorder, thisColor)
                End Set
            End Property

            Public WriteOnly Property ButtonArrow As Color
                Set(thisColor As Color)
                    SetColor(ComboBox_Color_Subtype.DisabledButtonArrow, thisColor)
                End Set
            End Property
        End Class

        ''' <summary>
        ''' Mapped to subtypes 20 to 25, the last group of ComboBox_Color_Subtype.
        ''' </summary>
        <EditorBrowsable(EditorBrowsableState.Never)>
        Public Class ButtonCheckedState
            Private Sub SetColor(ByVal SubType As Integer, ByVal thisColor As Color)
                Dim RetVal As Integer = Declare_APIs.FLSetDialogControlColors(CInt(Color_Type.ComboBox), SubType, CInt(thisColor.R), CInt(thisColor.G), CInt(thisColor.B))
                If RetVal <> 1 Then
                    HandleError(True, Nothing, "ComboChecked button color could not be set: SubType = " & SubType.ToString, "ComboButtonCheckedState.SetColor")
                End If
                If IsDebug Then gVars.AllColorsString += "ComboButton - Checked State: " & CType(SubType, ComboBox_Color_Subtype).ToString & " rgb(" & thisColor.R & "," & thisColor.G & "," & thisColor.B & ")" & vbNewLine
            End Sub

            Public WriteOnly Property ButtonBottomBackgroundStart As Color
                Set(thisColor As Color)
                    SetColor(ComboBox_Color_Subtype.CheckedButtonBottomBackgroundStart, thisColor)
                End Set
            End Property

            Public WriteOnly Property ButtonBottomBackgroundEnd As Color
                Set(thisColor As Color)
                    SetColor(ComboBox_Color_Subtype.CheckedButtonBottomBackgroundEnd, thisColor)
                End Set
            End Property

            Public WriteOnly Property ButtonTopBackgroundStart As Color
                Set(thisColor As Color)
                    SetColor(ComboBox_Color_Subtype.CheckedButtonTopBackgroundStart, thisColor)
                End Set
            End Property

            Public WriteOnly Property ButtonTopBackgroundEnd As Color
                Set(thisColor As Color)
                    SetColor(ComboBox_Color_Subtype.CheckedButtonTopBackgroundEnd, thisColor)
                End Set
            End Property

            Public WriteOnly Property ButtonBorder As Color
                Set(thisColor As Color)
                    ' CheckedButtonBorder = 20 + 4 = 24, giving (5, 24, R, G, B).
                    SetColor(ComboBox_Color_Subtype.CheckedButtonBorder, thisColor)
                End Set
            End Property

            Public WriteOnly Property ButtonArrow As Color
                Set(thisColor As Color)
                    SetColor(ComboBox_Color_Subtype.CheckedButtonArrow, thisColor)
                End Set
            End Property
        End Class

        ''' <summary>
        ''' Mapped to subtypes 14 to 19. In the numbering the MouseOver group comes before Checked,
        ''' although this class is declared after ButtonCheckedState.
        ''' </summary>
        <EditorBrowsable(EditorBrowsableState.Never)>
        Public Class ButtonMouseOverState
            Private Sub SetColor(ByVal SubType As Integer, ByVal thisColor As Color)
                Dim RetVal As Integer = Declare_APIs.FLSetDialogControlColors(CInt(Color_Type.ComboBox), SubType, CInt(thisColor.R), CInt(thisColor.G), CInt(thisColor.B))
                If RetVal <> 1 Then
                    HandleError(True, Nothing, "ComboMouseOver button color could not be set: SubType = " & SubType.ToString, "ComboButtonMouseOverState.SetColor")
                End If
                If IsDebug Then gVars.AllColorsString += "ComboButton - MouseOver State: " & CType(SubType, ComboBox_Color_Subtype).ToString & " rgb(" & thisColor.R & "," & thisColor.G & "," & thisColor.B & ")" & vbNewLine
            End Sub

            Public WriteOnly Property ButtonBottomBackgroundStart As Color
                Set(thisColor As Color)
                    SetColor(ComboBox_Color_Subtype.MouseOverButtonBottomBackgroundStart, thisColor)
                End Set
            End Property

            Public WriteOnly Property ButtonBottomBackgroundEnd As Color
                Set(thisColor As Color)
                    SetColor(ComboBox_Color_Subtype.MouseOverButtonBottomBackgroundEnd, thisColor)
                End Set
            End Property

            Public WriteOnly Property ButtonTopBackgroundStart As Color
                Set(thisColor As Color)
                    SetColor(ComboBox_Color_Subtype.MouseOverButtonTopBackgroundStart, thisColor)
                End Set
            End Property

            Public WriteOnly Property ButtonTopBackgroundEnd As Color
                Set(thisColor As Color)
                    SetColor(ComboBox_Color_Subtype.MouseOverButtonTopBackgroundEnd, thisColor)
                End Set
            End Property
            Public WriteOnly Property ButtonBorder As Color
                Set(thisColor As Color)
                    ' MouseOverButtonBorder = 14 + 4 = 18, giving (5, 18, R, G, B).
                    SetColor(ComboBox_Color_Subtype.MouseOverButtonBorder, thisColor)
                End Set
            End Property

            Public WriteOnly Property ButtonArrow As Color
                Set(thisColor As Color)
                    SetColor(ComboBox_Color_Subtype.MouseOverButtonArrow, thisColor)
                End Set
            End Property
        End Class

        ''' <summary>
        ''' One instance per state, created with the ComboBoxObj. There is no Pressed state,
        ''' matching ComboBox_Color_Subtype.
        ''' </summary>
        Private mButtonDefaultState As New ButtonDefaultState
        ''' <summary>
        ''' These fields follow neither the enum order nor the class order. That has no effect,
        ''' since each object only forwards its own fixed subtypes.
        ''' </summary>
        Private mButtonCheckedState As New ButtonCheckedState
        Private mButtonMouseOverState As New ButtonMouseOverState
        Private mButtonDisabledState As New ButtonDisabledState

        ''' <summary>
        ''' Same pattern as TabObj.[Default]: the getter returns the stored instance, and the setter
        ''' accepts any instance, including Nothing.
        ''' </summary>
        Public Property [Default] As ButtonDefaultState
            Get
                Return mButtonDefaultState
            End Get
            Set(value As ButtonDefaultState)
                mButtonDefaultState = value
            End Set
        End Property


        ''' <summary>
        ''' Same pattern. Disabled button colours go through subtypes 8 to 13 whichever instance is
        ''' stored.
        ''' </summary>
        Public Property Disabled As ButtonDisabledState
            Get
                Return mButtonDisabledState
            End Get
            Set(value As ButtonDisabledState)
                mButtonDisabledState = value
            End Set
        End Property


        ''' <summary>
        ''' Same pattern. Checked button colours go through subtypes 20 to 25.
        ''' </summary>
        Public Property Checked As ButtonCheckedState
            Get
                Return mButtonCheckedState
            End Get
            Set(value As ButtonCheckedState)
                mButtonCheckedState = value
            End Set
        End Property

        ''' <summary>
        ''' Same pattern. MouseOver button colours go through subtypes 14 to 19.
        ''' </summary>
        Public Property MouseOver As ButtonMouseOverState
            Get
                Return mButtonMouseOverState
            End Get
            Set(value As ButtonMouseOverState)
                mButtonMouseOverState = value
            End Set
        End Property

    End Class


    ''' <summary>
    ''' Every call from here sends Color_Type.Form, so the first argument is 1. The ten colour
    ''' setters go through SetColor, while EnableGlass calls the native function itself with a flag.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Class FormObj

        ''' <summary>
        ''' Same call shape as the other SetColor methods, with Color_Type.Form. Subtype 0
        ''' (EnableGlass) is never passed here; it is sent only by the EnableGlass setter.
        ''' </summary>
        Private Sub SetColor(ByVal SubType As Integer, ByVal thisColor As Color)
            Dim RetVal As Integer = Declare_APIs.FLSetDialogControlColors(CInt(Color_Type.Form), SubType, CInt(thisColor.R), CInt(thisColor.G), CInt(thisColor.B))
            If RetVal <> 1 Then
                HandleError(True, Nothing, "Form color could not be set: SubType = " & SubType.ToString, "FormObj.SetColor")
            End If
            ' With IsDebug on, setting ActiveCaptionText to Color.FromArgb(10, 20, 30) adds "Form:
            ' ActiveCaptionText rgb(10,20,30)".
            If IsDebug Then gVars.AllColorsString += "Form: " & CType(SubType, Form_Color_Subtype).ToString & " rgb(" & thisColor.R & "," & thisColor.G & "," & thisColor.B & ")" & vbNewLine
        End Sub

        ''' <summary>
        ''' Unlike SetColor, this setter does not read the call's return value. An EnableGlass call
        ''' therefore reaches neither HandleError nor gVars.AllColorsString.
        ''' </summary>
        Public WriteOnly Property EnableGlass As Boolean
            Set(thisBool As Boolean)
                If thisBool = True Then
                    ' EnableGlass carries no colour. The on/off flag travels in the red slot, 1
                    ' for True and 0 for False, and green and blue are always 0.
                    Declare_APIs.FLSetDialogControlColors(CInt(Color_Type.Form), CInt(Form_Color_Subtype.EnableGlass), 1, 0, 0)
                Else
                    ' False sends (1, 0, 0, 0, 0), which differs from the call for True only in
                    ' the red slot.
                    Declare_APIs.FLSetDialogControlColors(CInt(Color_Type.Form), CInt(Form_Color_Subtype.EnableGlass), 0, 0, 0)
                End If


            End Set
        End Property
        ''' <summary>
        ''' Sends (1, 1, R, G, B). BackgroundEnd needs its own assignment; this setter sends nothing
        ''' for it.
        ''' </summary>
        Public WriteOnly Property BackgroundStart As Color
            Set(thisColor As Color)
                SetColor(Form_Color_Subtype.BackgroundStart, thisColor)
            End Set
        End Property

        Public WriteOnly Property BackgroundEnd As Color
            Set(thisColor As Color)
                SetColor(Form_Color_Subtype.BackgroundEnd, thisColor)
            End Set
        End Property

        ''' <summary>
        ''' Sends (1, 3, R, G, B). The inactive border is subtype 7 and needs its own assignment
        ''' through InactiveBorder.
        ''' </summary>
        Public WriteOnly Property ActiveBorder As Color
            Set(thisColor As Color)
                SetColor(Form_Color_Subtype.ActiveBorder, thisColor)
            End Set
        End Property

        Public WriteOnly Property ActiveCaptionBackgroundStart As Color
            Set(thisColor As Color)
                SetColor(Form_Color_Subtype.ActiveCaptionBackgroundStart, thisColor)
            End Set
        End Property

        Public WriteOnly Property ActiveCaptionBackgroundEnd As Color
            Set(thisColor As Color)
                SetColor(Form_Color_Subtype.ActiveCaptionBackgroundEnd, thisColor)
            End Set
        End Property

        Public WriteOnly Property ActiveCaptionText As Color
            Set(thisColor As Color)
                SetColor(Form_Color_Subtype.ActiveCaptionText, thisColor)
            End Set
        End Property

        ''' <summary>
        ''' InactiveBorder = ActiveBorder + 4 = 7, giving (1, 7, R, G, B).
        ''' </summary>
        Public WriteOnly Property InactiveBorder As Color
            Set(thisColor As Color)
                SetColor(Form_Color_Subtype.InactiveBorder, thisColor)
            End Set
        End Property

        Public WriteOnly Property InactiveCaptionBackgroundStart As Color
            Set(thisColor As Color)
                SetColor(Form_Color_Subtype.InactiveCaptionBackgroundStart, thisColor)
            End Set
        End Property

        Public WriteOnly Property InactiveCaptionBackgroundEnd As Color
            Set(thisColor As Color)
                SetColor(Form_Color_Subtype.InactiveCaptionBackgroundEnd, thisColor)
            End Set
        End Property

        Public WriteOnly Property InactiveCaptionText As Color
            Set(thisColor As Color)
                SetColor(Form_Color_Subtype.InactiveCaptionText, thisColor)
            End Set
        End Property

    End Class


    ''' <summary>
    ''' Holds three state objects, each forwarding seven subtypes with Color_Type.CheckBox, so every
    ''' call from here starts with 4. No colour is set directly on CheckBoxObj itself.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Class CheckBoxObj

        <EditorBrowsable(EditorBrowsableState.Never)>
        Public Class CheckBoxDefaultState

            ''' <summary>
            ''' Subtypes 1 to 7 arrive here from the properties below. Like the other state SetColor
            ''' methods, a failure is reported and the debug line is still written afterwards.
            ''' </summary>
            Private Sub SetColor(ByVal SubType As Integer, ByVal thisColor As Color)
                Dim RetVal As Integer = Declare_APIs.FLSetDialogControlColors(CInt(Color_Type.CheckBox), SubType, CInt(thisColor.R), CInt(thisColor.G), CInt(thisColor.B))
                If RetVal <> 1 Then
                    HandleError(True, Nothing, "Default button color could not be set: SubType = " & SubType.ToString, "CheckboxDefaultState.SetColor")
                End If
                ' With IsDebug on, setting CheckSign to Color.Red adds "Checkbox - Default State:
                ' DefaultCheckSign rgb(255,0,0)".
                If IsDebug Then gVars.AllColorsString += "Checkbox - Default State: " & CType(SubType, Checkbox_Color_Subtype).ToString & " rgb(" & thisColor.R & "," & thisColor.G & "," & thisColor.B & ")" & vbNewLine
            End Sub

            Public WriteOnly Property Background As Color
                Set(thisColor As Color)
                    SetColor(Checkbox_Color_Subtype.DefaultBackground, thisColor)
                End Set
            End Property

            Public WriteOnly Property InnerBackgroundStart As Color
                Set(thisColor As Color)
                    SetColor(Checkbox_Color_Subtype.DefaultInnerBackgroundStart, thisColor)
                End Set
            End Property

            Public WriteOnly Property InnerBackgroundEnd As Color
                Set(thisColor As Color)
                    SetColor(Checkbox_Color_Subtype.DefaultInnerBackgroundEnd, thisColor)
                End Set
            End Property

            ''' <summary>
            ''' DefaultCheckSign = 7 is the last member of the first group, giving (4, 7, R, G, B).
            ''' </summary>
            Public WriteOnly Property CheckSign As Color
                Set(thisColor As Color)
                    SetColor(Checkbox_Color_Subtype.DefaultCheckSign, thisColor)
                End Set
            End Property

            Public WriteOnly Property InnerBorder As Color
                Set(thisColor As Color)
                    SetColor(Checkbox_Color_Subtype.DefaultInnerBorder, thisColor)
                End Set
            End Property

            Public WriteOnly Property Border As Color
                Set(thisColor As Color)
                    SetColor(Checkbox_Color_Subtype.DefaultBorder, thisColor)
                End Set
            End Property

            Public WriteOnly Property Text As Color
                Set(thisColor As Color)
                    SetColor(Checkbox_Color_Subtype.DefaultText, thisColor)
                End Set
            End Property

        End Class

        <EditorBrowsable(EditorBrowsableState.Never)>
        Public Class CheckBoxDisabledState
            ''' <summary>
            ''' Subtypes 8 to 14 arrive here. The debug prefix is "Checkbox - Disabled State: ".
            ''' </summary>
            Private Sub SetColor(ByVal SubType As Integer, ByVal thisColor As Color)
                Dim RetVal As Integer = Declare_APIs.FLSetDialogControlColors(CInt(Color_Type.CheckBox), SubType, CInt(thisColor.R), CInt(thisColor.G), CInt(thisColor.B))
                If RetVal <> 1 Then
                    HandleError(True, Nothing, "Disabled button color could not be set: SubType = " & SubType.ToString, "CheckboxDisabledState.SetColor")
                End If
                If IsDebug Then gVars.AllColorsString += "Checkbox - Disabled State: " & CType(SubType, Checkbox_Color_Subtype).ToString & " rgb(" & thisColor.R & "," & thisColor.G & "," & thisColor.B & ")" & vbNewLine
            End Sub

            Public WriteOnly Property Background As Color
                Set(thisColor As Color)
                    SetColor(Checkbox_Color_Subtype.DisabledBackground, thisColor)
                End Set
            End Property

            Public WriteOnly Property InnerBackgroundStart As Color
                Set(thisColor As Color)
                    SetColor(Checkbox_Color_Subtype.DisabledInnerBackgroundStart, thisColor)
                End Set
            End Property

            Public WriteOnly Property InnerBackgroundEnd As Color
                Set(thisColor As Color)
                    SetColor(Checkbox_Color_Subtype.DisabledInnerBackgroundEnd, thisColor)
                End Set
            End Property

            ''' <summary>
            ''' DisabledCheckSign = 7 + 7 = 14, giving (4, 14, R, G, B).
            ''' </summary>
            Public WriteOnly Property CheckSign As Color
                Set(thisColor As Color)
                    SetColor(Checkbox_Color_Subtype.DisabledCheckSign, thisColor)
                End Set
            End Property

            Public WriteOnly Property InnerBorder As Color
                Set(thisColor As Color)
                    SetColor(Checkbox_Color_Subtype.DisabledInnerBorder, thisColor)
                End Set
            End Property

            Public WriteOnly Property Border As Color
                Set(thisColor As Color)
                    SetColor(Checkbox_Color_Subtype.DisabledBorder, thisColor)
                End Set
            End Property

            Public WriteOnly Property Text As Color
                Set(thisColor As Color)
                    SetColor(Checkbox_Color_Subtype.DisabledText, thisColor)
                End Set
            End Property

        End Class


        <EditorBrowsable(EditorBrowsableState.Never)>
        Public Class CheckBoxMouseOverState
            ''' <summary>
            ''' Subtypes 15 to 21 arrive here. The debug prefix is "Checkbox - MouseOver State: ".
            ''' </summary>
            Private Sub SetColor(ByVal SubType As Integer, ByVal thisColor As Color)
                Dim RetVal As Integer = Declare_APIs.FLSetDialogControlColors(CInt(Color_Type.CheckBox), SubType, CInt(thisColor.R), CInt(thisColor.G), CInt(thisColor.B))
                If RetVal <> 1 Then
                    HandleError(True, Nothing, "MouseOver button color could not be set: SubType = " & SubType.ToString, "CheckboxMouseOverState.SetColor")
                End If
                If IsDebug Then gVars.AllColorsString += "Checkbox - MouseOver State: " & CType(SubType, Checkbox_Color_Subtype).ToString & " rgb(" & thisColor.R & "," & thisColor.G & "," & thisColor.B & ")" & vbNewLine
            End Sub

            Public WriteOnly Property Background As Color
                Set(thisColor As Color)
                    SetColor(Checkbox_Color_Subtype.MouseOverBackground, thisColor)
                End Set
            End Property

            Public WriteOnly Property InnerBackgroundStart As Color
                Set(thisColor As Color)
                    SetColor(Checkbox_Color_Subtype.MouseOverInnerBackgroundStart, thisColor)
                End Set
            End Property

            Public WriteOnly Property InnerBackgroundEnd As Color
                Set(thisColor As Color)
                    SetColor(Checkbox_Color_Subtype.MouseOverInnerBackgroundEnd, thisColor)
                End Set
            End Property

            ''' <summary>
            ''' MouseOverCheckSign = 7 + 14 = 21, the highest checkbox subtype.
            ''' </summary>
            Public WriteOnly Property CheckSign As Color
                Set(thisColor As Color)
                    SetColor(Checkbox_Color_Subtype.MouseOverCheckSign, thisColor)
                End Set
            End Property

            Public WriteOnly Property InnerBorder As Color
                Set(thisColor As Color)
                    SetColor(Checkbox_Color_Subtype.MouseOverInnerBorder, thisColor)
                End Set
            End Property

            Public WriteOnly Property Border As Color
                Set(thisColor As Color)
                    SetColor(Checkbox_Color_Subtype.MouseOverBorder, thisColor)
                End Set
            End Property

            Public WriteOnly Property Text As Color
                Set(thisColor As Color)
                    SetColor(Checkbox_Color_Subtype.MouseOverText, thisColor)
                End Set
            End Property

        End Class

        ''' <summary>
        ''' CheckBoxObj has no Checked or Pressed state, matching the three groups in
        ''' Checkbox_Color_Subtype.
        ''' </summary>
        Private mCheckBoxDefaultState As New CheckBoxDefaultState
        ''' <summary>
        ''' Each CheckBoxObj creates its own instances, so all three state properties return an
        ''' object from construction onward.
        ''' </summary>
        Private mCheckBoxMouseOverState As New CheckBoxMouseOverState
        Private mCheckBoxDisabledState As New CheckBoxDisabledState

        ''' <summary>
        ''' Same pattern as TabObj.[Default]. Assigning Nothing makes a later CheckBox.Default.Text
        ''' = c throw NullReferenceException.
        ''' </summary>
        Public Property [Default] As CheckBoxDefaultState
            Get
                Return mCheckBoxDefaultState
            End Get
            Set(value As CheckBoxDefaultState)
                mCheckBoxDefaultState = value
            End Set
        End Property


        Public Property Disabled As CheckBoxDisabledState
            Get
                Return mCheckBoxDisabledState
            End Get
            Set(value As CheckBoxDisabledState)
                mCheckBoxDisabledState = value
            End Set
        End Property


        Public Property MouseOver As CheckBoxMouseOverState
            Get
                Return mCheckBoxMouseOverState
            End Get
            Set(value As CheckBoxMouseOverState)
                mCheckBoxMouseOverState = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Has two setters on the object itself and no states. Both go through SetColor with
    ''' Color_Type.GroupPanel, so every call starts with 3.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Class GroupPanelObj

        Private Sub SetColor(ByVal SubType As Integer, ByVal thisColor As Color)
            Dim RetVal As Integer = Declare_APIs.FLSetDialogControlColors(CInt(Color_Type.GroupPanel), SubType, CInt(thisColor.R), CInt(thisColor.G), CInt(thisColor.B))
            If RetVal <> 1 Then
                HandleError(True, Nothing, "Group Panel color could not be set: SubType = " & SubType.ToString, "GroupPanelObj.SetColor")
            End If
            ' With IsDebug on, setting Text to Color.Gray adds "Group Panel: Text
            ' rgb(128,128,128)", and Border appears as "Group Panel: Border".
            If IsDebug Then gVars.AllColorsString += "Group Panel: " & CType(SubType, Group_Color_Subtype).ToString & " rgb(" & thisColor.R & "," & thisColor.G & "," & thisColor.B & ")" & vbNewLine
        End Sub

        ''' <summary>
        ''' Sends (3, 1, R, G, B), while Text sends (3, 2, R, G, B).
        ''' </summary>
        Public WriteOnly Property Border As Color
            Set(thisColor As Color)
                SetColor(Group_Color_Subtype.Border, thisColor)
            End Set
        End Property

        Public WriteOnly Property Text As Color
            Set(thisColor As Color)
                SetColor(Group_Color_Subtype.Text, thisColor)
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Label, text box and list box each have a single subtype. Their setters therefore call
    ''' FLSetDialogControlColors directly from FLColorClass, and their failure messages carry no
    ''' subtype number.
    ''' </summary>
    Public WriteOnly Property LabelText As Color
        Set(thisColor As Color)
            ' Sends (7, 1, R, G, B). No debug line is written for labels, text box borders or list
            ' box borders.
            Dim RetVal As Integer = Declare_APIs.FLSetDialogControlColors(CInt(Color_Type.StaticText), CInt(Label_Color_Subtype.Text), CInt(thisColor.R), CInt(thisColor.G), CInt(thisColor.B))
            If RetVal <> 1 Then
                ' The message and source name are fixed strings. HandleError gets the same first
                ' two arguments, True and Nothing, as at every other HandleError call in this
                ' class.
                HandleError(True, Nothing, "Label color could not be set.", "Label.SetColor")
            End If
        End Set
    End Property

    Public WriteOnly Property TextBox_Border As Color
        Set(thisColor As Color)
            ' Sends (8, 1, R, G, B); only the first number separates it from ListBox_Border.
            Dim RetVal As Integer = Declare_APIs.FLSetDialogControlColors(CInt(Color_Type.TextBox), CInt(TextBox_Color_Subtype.Border), CInt(thisColor.R), CInt(thisColor.G), CInt(thisColor.B))
            If RetVal <> 1 Then
                HandleError(True, Nothing, "TextBox Border color could not be set.", "TextBox_Border.SetColor")
            End If
        End Set
    End Property

    Public WriteOnly Property ListBox_Border As Color
        Set(thisColor As Color)
            ' Sends (9, 1, R, G, B) and reports failure under the source name
            ' "ListBox_Border.SetColor".
            Dim RetVal As Integer = Declare_APIs.FLSetDialogControlColors(CInt(Color_Type.ListBox), CInt(ListBox_Color_Subtype.Border), CInt(thisColor.R), CInt(thisColor.G), CInt(thisColor.B))
            If RetVal <> 1 Then
                HandleError(True, Nothing, "ListBox Border color could not be set.", "ListBox_Border.SetColor")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Holds five state objects, each mapping six properties to one group of Button_Color_Subtype
    ''' and sending Color_Type.Button, so every call from here starts with 2. It is the only object
    ''' with a Pressed state.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Class ButtonObj

        ''' <summary>
        ''' This ButtonDefaultState belongs to ButtonObj and sends Color_Type.Button. ComboBoxObj
        ''' has a class of the same name that sends Color_Type.ComboBox, so qualify the name
        ''' wherever both are in scope. The same holds for ButtonDisabledState, ButtonCheckedState
        ''' and ButtonMouseOverState.
        ''' </summary>
        <EditorBrowsable(EditorBrowsableState.Never)>
        Public Class ButtonDefaultState

            ''' <summary>
            ''' Subtypes 1 to 6 arrive here. The debug prefix is "Button - Default State: ".
            ''' </summary>
            Private Sub SetColor(ByVal SubType As Integer, ByVal thisColor As Color)
                Dim RetVal As Integer = Declare_APIs.FLSetDialogControlColors(CInt(Color_Type.Button), SubType, CInt(thisColor.R), CInt(thisColor.G), CInt(thisColor.B))
                If RetVal <> 1 Then
                    HandleError(True, Nothing, "Default button color could not be set: SubType = " & SubType.ToString, "ButtonDefaultState.SetColor")
                End If
                ' With IsDebug on, setting Text to Color.Black adds "Button - Default State:
                ' DefaultText rgb(0,0,0)".
                If IsDebug Then gVars.AllColorsString += "Button - Default State: " & CType(SubType, Button_Color_Subtype).ToString & " rgb(" & thisColor.R & "," & thisColor.G & "," & thisColor.B & ")" & vbNewLine
            End Sub

            Public WriteOnly Property BottomBackgroundStart As Color
                Set(thisColor As Color)
                    ' DefaultBottomBackgroundStart = 3, giving (2, 3, R, G, B).
                    SetColor(Button_Color_Subtype.DefaultBottomBackgroundStart, thisColor)
                End Set
            End Property

            Public WriteOnly Property BottomBackgroundEnd As Color
                Set(thisColor As Color)
                    SetColor(Button_Color_Subtype.DefaultBottomBackgroundEnd, thisColor)
                End Set
            End Property

            Public WriteOnly Property TopBackgroundStart As Color
                Set(thisColor As Color)
                    SetColor(Button_Color_Subtype.DefaultTopBackgroundStart, thisColor)
                End Set
            End Property

            Public WriteOnly Property TopBackgroundEnd As Color
                Set(thisColor As Color)
                    SetColor(Button_Color_Subtype.DefaultTopBackgroundEnd, thisColor)
                End Set
            End Property

            ''' <summary>
            ''' DefaultBorder = 5, giving (2, 5, R, G, B).
            ''' </summary>
            Public WriteOnly Property Border As Color
                Set(thisColor As Color)
                    SetColor(Button_Color_Subtype.DefaultBorder, thisColor)
                End Set
            End Property

            Public WriteOnly Property Text As Color
                Set(thisColor As Color)
                    SetColor(Button_Color_Subtype.DefaultText, thisColor)
                End Set
            End Property

        End Class

        <EditorBrowsable(EditorBrowsableState.Never)>
        Public Class ButtonDisabledState
            ''' <summary>
            ''' Subtypes 7 to 12 arrive here. The debug prefix is "Button - Disabled State: ".
            ''' </summary>
            Private Sub SetColor(ByVal SubType As Integer, ByVal thisColor As Color)
                Dim RetVal As Integer = Declare_APIs.FLSetDialogControlColors(CInt(Color_Type.Button), SubType, CInt(thisColor.R), CInt(thisColor.G), CInt(thisColor.B))
                If RetVal <> 1 Then
                    HandleError(True, Nothing, "Disabled button color could not be set: SubType = " & SubType.ToString, "ButtonDisabledState.SetColor")
                End If
                If IsDebug Then gVars.AllColorsString += "Button - Disabled State: " & CType(SubType, Button_Color_Subtype).ToString & " rgb(" & thisColor.R & "," & thisColor.G & "," & thisColor.B & ")" & vbNewLine
            End Sub

            Public WriteOnly Property BottomBackgroundStart As Color
                Set(thisColor As Color)
                    ' DisabledBottomBackgroundStart = 6 + 3 = 9, giving (2, 9, R, G, B).
                    SetColor(Button_Color_Subtype.DisabledBottomBackgroundStart, thisColor)
                End Set
            End Property

            Public WriteOnly Property BottomBackgroundEnd As Color
                Set(thisColor As Color)
                    SetColor(Button_Color_Subtype.DisabledBottomBackgroundEnd, thisColor)
                End Set
            End Property

            Public WriteOnly Property TopBackgroundStart As Color
                Set(thisColor As Color)
                    SetColor(Button_Color_Subtype.DisabledTopBackgroundStart, thisColor)
                End Set
            End Property

            Public WriteOnly Property TopBackgroundEnd As Color
                Set(thisColor As Color)
                    SetColor(Button_Color_Subtype.DisabledTopBackgroundEnd, thisColor)
                End Set
            End Property

            Public WriteOnly Property Border As Color
                Set(thisColor As Color)
                    SetColor(Button_Color_Subtype.DisabledBorder, thisColor)
                End Set
            End Property

            Public WriteOnly Property Text As Color
                Set(thisColor As Color)
                    SetColor(Button_Color_Subtype.DisabledText, thisColor)
                End Set
            End Property

        End Class

        <EditorBrowsable(EditorBrowsableState.Never)>
        Public Class ButtonCheckedState
            ''' <summary>
            ''' Subtypes 25 to 30, the highest button group, arrive here.
            ''' </summary>
            Private Sub SetColor(ByVal SubType As Integer, ByVal thisColor As Color)
                Dim RetVal As Integer = Declare_APIs.FLSetDialogControlColors(CInt(Color_Type.Button), SubType, CInt(thisColor.R), CInt(thisColor.G), CInt(thisColor.B))
                If RetVal <> 1 Then
                    HandleError(True, Nothing, "Checked button color could not be set: SubType = " & SubType.ToString, "ButtonCheckedState.SetColor")
                End If
                If IsDebug Then gVars.AllColorsString += "Button - Checked State: " & CType(SubType, Button_Color_Subtype).ToString & " rgb(" & thisColor.R & "," & thisColor.G & "," & thisColor.B & ")" & vbNewLine
            End Sub

            Public WriteOnly Property BottomBackgroundStart As Color
                Set(thisColor As Color)
                    ' CheckedBottomBackgroundStart = 24 + 3 = 27, giving (2, 27, R, G, B).
                    SetColor(Button_Color_Subtype.CheckedBottomBackgroundStart, thisColor)
                End Set
            End Property

            Public WriteOnly Property BottomBackgroundEnd As Color
                Set(thisColor As Color)
                    SetColor(Button_Color_Subtype.CheckedBottomBackgroundEnd, thisColor)
                End Set
            End Property

            Public WriteOnly Property TopBackgroundStart As Color
                Set(thisColor As Color)
                    SetColor(Button_Color_Subtype.CheckedTopBackgroundStart, thisColor)
                End Set
            End Property

            Public WriteOnly Property TopBackgroundEnd As Color
                Set(thisColor As Color)
                    SetColor(Button_Color_Subtype.CheckedTopBackgroundEnd, thisColor)
                End Set
            End Property

            Public WriteOnly Property Border As Color
                Set(thisColor As Color)
                    SetColor(Button_Color_Subtype.CheckedBorder, thisColor)
                End Set
            End Property

            Public WriteOnly Property Text As Color
                Set(thisColor As Color)
                    SetColor(Button_Color_Subtype.CheckedText, thisColor)
                End Set
            End Property

        End Class

        <EditorBrowsable(EditorBrowsableState.Never)>
        Public Class ButtonMouseOverState
            ''' <summary>
            ''' Subtypes 13 to 18 arrive here. The debug prefix is "Button - MouseOver State: ".
            ''' </summary>
            Private Sub SetColor(ByVal SubType As Integer, ByVal thisColor As Color)
                Dim RetVal As Integer = Declare_APIs.FLSetDialogControlColors(CInt(Color_Type.Button), SubType, CInt(thisColor.R), CInt(thisColor.G), CInt(thisColor.B))
                If RetVal <> 1 Then
                    HandleError(True, Nothing, "MouseOver button color could not be set: SubType = " & SubType.ToString, "ButtonMouseOverState.SetColor")
                End If
                If IsDebug Then gVars.AllColorsString += "Button - MouseOver State: " & CType(SubType, Button_Color_Subtype).ToString & " rgb(" & thisColor.R & "," & thisColor.G & "," & thisColor.B & ")" & vbNewLine
            End Sub

            Public WriteOnly Property BottomBackgroundStart As Color
                Set(thisColor As Color)
                    ' MouseOverBottomBackgroundStart = 12 + 3 = 15, giving (2, 15, R, G, B).
                    SetColor(Button_Color_Subtype.MouseOverBottomBackgroundStart, thisColor)
                End Set
            End Property

            Public WriteOnly Property BottomBackgroundEnd As Color
                Set(thisColor As Color)
                    SetColor(Button_Color_Subtype.MouseOverBottomBackgroundEnd, thisColor)
                End Set
            End Property

            Public WriteOnly Property TopBackgroundStart As Color
                Set(thisColor As Color)
                    SetColor(Button_Color_Subtype.MouseOverTopBackgroundStart, thisColor)
                End Set
            End Property

            Public WriteOnly Property TopBackgroundEnd As Color
                Set(thisColor As Color)
                    SetColor(Button_Color_Subtype.MouseOverTopBackgroundEnd, thisColor)
                End Set
            End Property

            Public WriteOnly Property Border As Color
                Set(thisColor As Color)
                    SetColor(Button_Color_Subtype.MouseOverBorder, thisColor)
                End Set
            End Property

            Public WriteOnly Property Text As Color
                Set(thisColor As Color)
                    SetColor(Button_Color_Subtype.MouseOverText, thisColor)
                End Set
            End Property

        End Class

        ''' <summary>
        ''' Covers subtypes 19 to 24. CheckBoxObj, ComboBoxObj and TabObj have no Pressed state, so
        ''' ButtonObj is the only route to these colours.
        ''' </summary>
        <EditorBrowsable(EditorBrowsableState.Never)>
        Public Class ButtonPressedState
            Private Sub SetColor(ByVal SubType As Integer, ByVal thisColor As Color)
                Dim RetVal As Integer = Declare_APIs.FLSetDialogControlColors(CInt(Color_Type.Button), SubType, CInt(thisColor.R), CInt(thisColor.G), CInt(thisColor.B))
                If RetVal <> 1 Then
                    HandleError(True, Nothing, "Pressed button color could not be set: SubType = " & SubType.ToString, "ButtonPressedState.SetColor")
                End If
                ' With IsDebug on, setting Border adds a line naming PressedBorder, subtype 23,
                ' followed by its rgb values.
                If IsDebug Then gVars.AllColorsString += "Button - Pressed State: " & CType(SubType, Button_Color_Subtype).ToString & " rgb(" & thisColor.R & "," & thisColor.G & "," & thisColor.B & ")" & vbNewLine
            End Sub

            Public WriteOnly Property BottomBackgroundStart As Color
                Set(thisColor As Color)
                    SetColor(Button_Color_Subtype.PressedBottomBackgroundStart, thisColor)
                End Set
            End Property

            Public WriteOnly Property BottomBackgroundEnd As Color
                Set(thisColor As Color)
                    SetColor(Button_Color_Subtype.PressedBottomBackgroundEnd, thisColor)
                End Set
            End Property

            Public WriteOnly Property TopBackgroundStart As Color
                Set(thisColor As Color)
                    SetColor(Button_Color_Subtype.PressedTopBackgroundStart, thisColor)
                End Set
            End Property

            Public WriteOnly Property TopBackgroundEnd As Color
                Set(thisColor As Color)
                    SetColor(Button_Color_Subtype.PressedTopBackgroundEnd, thisColor)
                End Set
            End Property

            Public WriteOnly Property Border As Color
                Set(thisColor As Color)
                    SetColor(Button_Color_Subtype.PressedBorder, thisColor)
                End Set
            End Property

            Public WriteOnly Property Text As Color
                Set(thisColor As Color)
                    ' PressedText = 18 + 6 = 24, giving (2, 24, R, G, B).
                    SetColor(Button_Color_Subtype.PressedText, thisColor)
                End Set
            End Property

        End Class

        ''' <summary>
        ''' Each ButtonObj creates its own five instances, so every state property returns an object
        ''' from construction onward.
        ''' </summary>
        Private mButtonDefaultState As New ButtonDefaultState
        Private mButtonCheckedState As New ButtonCheckedState
        Private mButtonMouseOverState As New ButtonMouseOverState
        Private mButtonPressedState As New ButtonPressedState
        Private mButtonDisabledState As New ButtonDisabledState


        ''' <summary>
        ''' The five state objects are independent and hold no data. The order of the fields above
        ''' has no effect on what is sent or when.
        ''' </summary>
        Public Property [Default] As ButtonDefaultState
            Get
                Return mButtonDefaultState
            End Get
            Set(value As ButtonDefaultState)
                mButtonDefaultState = value
            End Set
        End Property


        ''' <summary>
        ''' Same pattern as TabObj.[Default]. Any instance, including Nothing, is stored as given.
        ''' </summary>
        Public Property Disabled As ButtonDisabledState
            Get
                Return mButtonDisabledState
            End Get
            Set(value As ButtonDisabledState)
                mButtonDisabledState = value
            End Set
        End Property


        ''' <summary>
        ''' Same pattern. Checked button colours go through subtypes 25 to 30.
        ''' </summary>
        Public Property Checked As ButtonCheckedState
            Get
                Return mButtonCheckedState
            End Get
            Set(value As ButtonCheckedState)
                mButtonCheckedState = value
            End Set
        End Property

        ''' <summary>
        ''' Same pattern. MouseOver button colours go through subtypes 13 to 18.
        ''' </summary>
        Public Property MouseOver As ButtonMouseOverState
            Get
                Return mButtonMouseOverState
            End Get
            Set(value As ButtonMouseOverState)
                mButtonMouseOverState = value
            End Set
        End Property

        ''' <summary>
        ''' Pressed exists only on ButtonObj. Its setter behaves like the other state setters and
        ''' stores the given instance unchecked.
        ''' </summary>
        Public Property Pressed As ButtonPressedState
            Get
                Return mButtonPressedState
            End Get
            Set(value As ButtonPressedState)
                mButtonPressedState = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Nothing to do here: the field initializers below create every control-group object before
    ''' the constructor body runs. Each property is therefore non-Nothing until a caller assigns
    ''' Nothing.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Each FLColorClass creates its own FormObj. Because FormObj keeps nothing, two FLColorClass
    ''' instances send identical calls for identical assignments.
    ''' </summary>
    Private mFormObj As New FormObj

    ''' <summary>
    ''' Returns the stored FormObj. Assigning Nothing makes a later Form.BackgroundStart = c throw
    ''' NullReferenceException.
    ''' </summary>
    Public Property Form As FormObj
        Get
            Return mFormObj
        End Get
        Set(value As FormObj)
            mFormObj = value
        End Set

    End Property
    ''' <summary>
    ''' The ButtonObj instance is reachable only through the Friend property Button below.
    ''' </summary>
    Private mButtonObj As New ButtonObj

    ''' <summary>
    ''' Friend, unlike the other control groups, so button colours can be set only from within this
    ''' assembly.
    ''' </summary>
    Friend Property Button As ButtonObj
        Get
            ' Inside the assembly, Button.Pressed.Text = c sends (2, 24, R, G, B).
            Return mButtonObj
        End Get
        Set(value As ButtonObj)
            mButtonObj = value
        End Set
    End Property

    Private mGroupPanelObj As New GroupPanelObj

    ''' <summary>
    ''' GroupPanel.Border = c sends (3, 1, R, G, B). The setter stores any GroupPanelObj, including
    ''' Nothing.
    ''' </summary>
    Public Property GroupPanel As GroupPanelObj
        Get
            Return mGroupPanelObj
        End Get
        Set(value As GroupPanelObj)
            mGroupPanelObj = value
        End Set
    End Property

    Private mCheckBoxObj As New CheckBoxObj

    ''' <summary>
    ''' CheckBox.Disabled.Text = c sends (4, 13, R, G, B), following the 7-apart layout of
    ''' Checkbox_Color_Subtype.
    ''' </summary>
    Public Property CheckBox As CheckBoxObj
        Get
            Return mCheckBoxObj
        End Get
        Set(value As CheckBoxObj)
            mCheckBoxObj = value
        End Set
    End Property

    Private mComboBoxObj As New ComboBoxObj
    ''' <summary>
    ''' ComboBox.MouseOver.ButtonArrow = c sends (5, 19, R, G, B), while ComboBox.Border = c sends
    ''' (5, 1, R, G, B).
    ''' </summary>
    Public Property ComboBox As ComboBoxObj
        Get
            Return mComboBoxObj
        End Get
        Set(value As ComboBoxObj)
            mComboBoxObj = value
        End Set
    End Property
    Private mTabObj As New TabObj
    ''' <summary>
    ''' TabControl.Selected.TabText = c sends (6, 19, R, G, B), and TabControl.TabPanelBorder = c
    ''' sends (6, 3, R, G, B).
    ''' </summary>
    Public Property TabControl As TabObj
        Get
            Return mTabObj
        End Get
        Set(value As TabObj)
            mTabObj = value
        End Set
    End Property
End Class
