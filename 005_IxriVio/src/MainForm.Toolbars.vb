' Registers the main form's commands with the DotNetBar manager. Each command becomes a ButtonItem
' with a category, a global name, an icon index and caption text, and is added to
' DotNetBarManager1.Items, where other code can find it by name. The whole build runs in one pass
' inside a single Try, so the order of the Add calls is the order the items enter the collection.
' An exception at any point is passed to HandleError and leaves every later item unregistered.
' Some commands carry nested content: radio-style option groups for 3D display mode and contrast,
' a theme combo with tint pickers, empty control containers for popups, and an arc dropdown built
' from copies of arc tools registered just before it. Items are tagged by Category as Function,
' Redline or Linking, and the drawing tools in the last two also carry the Description "DrawTool".
Imports System.IO
Imports DevComponents.DotNetBar
Imports DevComponents.Editors
Imports System.Runtime.InteropServices

Partial Public Class MainForm
    Inherits DevComponents.DotNetBar.Office2007Form

#Region "Toolbar and Ribbon Management"

    ''' <summary>
    ''' Builds and registers the command items in one sequential pass. Its only input is
    ''' gVars.AcornSpecialFolders, which decides whether Find Drawing is created, and it returns
    ''' nothing. Its whole effect is what ends up in DotNetBarManager1.Items and in the SubItems of
    ''' the parent items built here. Later code that looks items up by name depends on this method
    ''' having reached that item without an exception.
    ''' </summary>
    Private Sub CreateToolbarTools()
        ' Reused for child items: each one is built, attached with SubItems.Add, and then the
        ' variable is pointed at a new item. Reassigning the variable does not detach the item
        ' already attached, because the parent's SubItems holds its own reference.
        Dim tmpButtonItem As DevComponents.DotNetBar.ButtonItem
        ' Only the bare .Items.Add for the Theme item depends on this outer block. Every nested
        ' With rebinds the leading dot to the item being configured, and most Add calls name
        ' DotNetBarManager1 explicitly.
        With DotNetBarManager1

            ' One handler covers the whole build. A failure in any block stops the method at that
            ' line: items already added stay registered, and nothing after the failing line is
            ' created.
            Try
                ' This is the only progress message in the method. It is written before the folder
                ' check, so it appears in the debug output even when Find Drawing is skipped.
                DebugOutput("Creating Acorn Search Tool")
                ' Find Drawing is created only when at least one Acorn special folder is
                ' configured; with an empty array the command is simply absent. If the array were
                ' Nothing, reading Length would throw, and the Catch below would end the build
                ' before any other item is made.
                If gVars.AcornSpecialFolders.Length > 0 Then
                    Dim mItem As New DevComponents.DotNetBar.ButtonItem
                    With mItem
                        ' Category groups the item with the general commands. The other categories
                        ' used in this method are Redline and Linking, and the child items of
                        ' parents get no category at all.
                        .Category = "Function"
                        ' GlobalName and Name carry the same ID string here, as in almost every
                        ' item below. Name is the key that lookups such as Items("ID_R_Arc_3P")
                        ' further down rely on.
                        .GlobalName = "ID_AcornFindDrawing"
                        ' Uses a literal image index rather than a Buttons member, so this icon
                        ' depends directly on the position in the image list. It does not follow
                        ' the enumeration if that list is reordered.
                        .ImageIndex = 114
                        .Name = "ID_AcornFindDrawing"
                        .Text = "Find Drawing"
                        .Tooltip = "Find Drawing"
                    End With
                    ' Added to the manager's item collection rather than to a specific bar or
                    ' menu, so the item is reached by name through DotNetBarManager1.Items.
                    DotNetBarManager1.Items.Add(mItem)
                End If

                Dim mItem1 As New DevComponents.DotNetBar.ButtonItem
                With mItem1
                    .Category = "Function"
                    .GlobalName = "ID_3DRotate"
                    ' The image index comes from the Buttons member with the same name as the
                    ' command. This keeps icon and command paired by name instead of by a raw
                    ' number; changing an ID means changing the string and the Buttons member
                    ' together.
                    .ImageIndex = Buttons.ID_3DRotate
                    .Name = "ID_3DRotate"
                    .Text = "3D Rotate"
                    .Tooltip = "3D Rotate"
                End With
                DotNetBarManager1.Items.Add(mItem1)

                ' Parent for the 3D display styles. It is registered with literal image index 100
                ' and only afterwards gets its children. That works because the registered object
                ' and mItem1_1 are the same instance, so children added later still appear under
                ' it.
                Dim mItem1_1 As New DevComponents.DotNetBar.ButtonItem
                With mItem1_1
                    .Category = "Function"
                    .GlobalName = "ID_3D_DisplayMode"
                    .ImageIndex = 100
                    .Name = "ID_3D_DisplayMode"
                    .Text = "3D Display Mode"
                    .Tooltip = "3D Display Mode"
                End With
                DotNetBarManager1.Items.Add(mItem1_1)

                ' The two-argument constructor sets Name and Text in one step, leaving only
                ' GlobalName and OptionGroup to set. These child items get no Category and no
                ' ImageIndex.
                tmpButtonItem = New DevComponents.DotNetBar.ButtonItem("ID_3D_WireFrame", "Wire Frame")
                With tmpButtonItem
                    .GlobalName = "ID_3D_WireFrame"
                    ' All four display styles share the option group 3D_DisplayMode. DotNetBar
                    ' treats items in one option group as a radio set, so checking one style
                    ' unchecks the others.
                    .OptionGroup = "3D_DisplayMode"
                End With
                ' Attached under the 3D Display Mode parent, not to the manager's collection, so
                ' this style is reached only through that parent's SubItems.
                mItem1_1.SubItems.Add(tmpButtonItem)

                ' Hide follows the Wire Frame pattern with the same option group and parent. The
                ' order of the children in the dropdown follows the order of these SubItems.Add
                ' calls.
                tmpButtonItem = New DevComponents.DotNetBar.ButtonItem("ID_3D_Hide", "Hide")
                With tmpButtonItem
                    .GlobalName = "ID_3D_Hide"
                    .OptionGroup = "3D_DisplayMode"
                End With
                mItem1_1.SubItems.Add(tmpButtonItem)

                ' Shade is the third style in the same group. Renaming any of these four IDs also
                ' changes the Name set by the constructor, because both arguments are given the
                ' same string.
                tmpButtonItem = New DevComponents.DotNetBar.ButtonItem("ID_3D_Shade", "Shade")
                With tmpButtonItem
                    .GlobalName = "ID_3D_Shade"
                    .OptionGroup = "3D_DisplayMode"
                End With
                mItem1_1.SubItems.Add(tmpButtonItem)

                ' Shade With Outline is the last display style. It must keep the option group
                ' string spelled exactly like the others, or it would fall out of the radio set
                ' and could be checked alongside them.
                tmpButtonItem = New DevComponents.DotNetBar.ButtonItem("ID_3D_ShadeWOutline", "Shade With Outline")
                With tmpButtonItem
                    .GlobalName = "ID_3D_ShadeWOutline"
                    .OptionGroup = "3D_DisplayMode"
                End With
                mItem1_1.SubItems.Add(tmpButtonItem)

                ' From here on the plain Function commands follow one template: a new item, six
                ' properties in a With block, then Add. A new command is made by copying one block
                ' and changing the ID strings and the Buttons member together.
                Dim mItem2 As New DevComponents.DotNetBar.ButtonItem
                With mItem2
                    .Category = "Function"
                    .GlobalName = "ID_AssocFiles"
                    .ImageIndex = Buttons.ID_AssocFiles
                    .Name = "ID_AssocFiles"
                    .Text = "Associated  Files"
                    .Tooltip = "Associated  Files"
                End With
                DotNetBarManager1.Items.Add(mItem2)

                ' The Get Block Attributes command uses the same template as the other Function
                ' commands.
                Dim mItem3 As New DevComponents.DotNetBar.ButtonItem
                With mItem3
                    .Category = "Function"
                    .GlobalName = "ID_BlockAttr"
                    .ImageIndex = Buttons.ID_BlockAttr
                    .Name = "ID_BlockAttr"
                    .Text = "Get Block Attributes"
                    .Tooltip = "Get Block Attributes"
                End With
                DotNetBarManager1.Items.Add(mItem3)

                ' The caption carries an ellipsis but the tooltip does not; the two strings are
                ' set independently throughout this method.
                Dim mItem4 As New DevComponents.DotNetBar.ButtonItem
                With mItem4
                    .Category = "Function"
                    .GlobalName = "ID_Blocks"
                    .ImageIndex = Buttons.ID_Blocks
                    .Name = "ID_Blocks"
                    .Text = "Blocks..."
                    .Tooltip = "Blocks"
                End With
                DotNetBarManager1.Items.Add(mItem4)

                ' Combined-distance and plain-distance commands are separate items, each with its
                ' own Buttons icon.
                Dim mItem5 As New DevComponents.DotNetBar.ButtonItem
                With mItem5
                    .Category = "Function"
                    .GlobalName = "ID_CalcCombDist"
                    .ImageIndex = Buttons.ID_CalcCombDist
                    .Name = "ID_CalcCombDist"
                    .Text = "Calculate Combined Distance"
                    .Tooltip = "Calculate Combined Distance"
                End With
                DotNetBarManager1.Items.Add(mItem5)

                Dim mItem6 As New DevComponents.DotNetBar.ButtonItem
                With mItem6
                    .Category = "Function"
                    .GlobalName = "ID_CalcDist"
                    .ImageIndex = Buttons.ID_CalcDist
                    .Name = "ID_CalcDist"
                    .Text = "Calculate Distance"
                    .Tooltip = "Calculate Distance"
                End With
                DotNetBarManager1.Items.Add(mItem6)

                ' Polygon area is the last of the measurement commands in this stretch.
                Dim mItem7 As New DevComponents.DotNetBar.ButtonItem
                With mItem7
                    .Category = "Function"
                    .GlobalName = "ID_CalcPolyArea"
                    .ImageIndex = Buttons.ID_CalcPolyArea
                    .Name = "ID_CalcPolyArea"
                    .Text = "Calculate Polygon Area"
                    .Tooltip = "Calculate Polygon Area"
                End With
                DotNetBarManager1.Items.Add(mItem7)

                ' Fractional suffixes such as 7_5 only name local variables for items slotted
                ' between others. The position of the Add call, not the suffix, decides where the
                ' item sits in the collection.
                Dim mItem7_5 As New DevComponents.DotNetBar.ButtonItem
                With mItem7_5
                    .Category = "Function"
                    .GlobalName = "ID_Cascade"
                    .ImageIndex = Buttons.ID_Cascade
                    .Name = "ID_Cascade"
                    .Text = "Cascade"
                    .Tooltip = "Cascade"
                End With
                DotNetBarManager1.Items.Add(mItem7_5)

                ' Calibrate Measure is registered between the window-arrangement commands Cascade
                ' and Close All Windows, purely by the order of the Add calls.
                Dim mItem8 As New DevComponents.DotNetBar.ButtonItem
                With mItem8
                    .Category = "Function"
                    .GlobalName = "ID_CalibrateMeasure"
                    .ImageIndex = Buttons.ID_CalibrateMeasure
                    .Name = "ID_CalibrateMeasure"
                    .Text = "Calibrate Measure"
                    .Tooltip = "Calibrate Measure"
                End With
                DotNetBarManager1.Items.Add(mItem8)

                ' Close All Windows is a plain Function command with no sub-items.
                Dim mItem8_5 As New DevComponents.DotNetBar.ButtonItem
                With mItem8_5
                    .Category = "Function"
                    .GlobalName = "ID_CloseAllWindows"
                    .ImageIndex = Buttons.ID_CloseAllWindows
                    .Name = "ID_CloseAllWindows"
                    .Text = "Close All Windows"
                    .Tooltip = "Close All Windows"
                End With
                DotNetBarManager1.Items.Add(mItem8_5)

                ' Compare Files uses the standard template.
                Dim mItem9 As New DevComponents.DotNetBar.ButtonItem
                With mItem9
                    .Category = "Function"
                    .GlobalName = "ID_Compare"
                    .ImageIndex = Buttons.ID_Compare
                    .Name = "ID_Compare"
                    .Text = "Compare Files"
                    .Tooltip = "Compare Files"
                End With
                DotNetBarManager1.Items.Add(mItem9)

                ' Configuration uses the standard template.
                Dim mItem10 As New DevComponents.DotNetBar.ButtonItem
                With mItem10
                    .Category = "Function"
                    .GlobalName = "ID_Config"
                    .ImageIndex = Buttons.ID_Config
                    .Name = "ID_Config"
                    .Text = "Configuration"
                    .Tooltip = "Configuration"
                End With
                DotNetBarManager1.Items.Add(mItem10)

                ' Contrast mirrors the 3D display mode pattern. The parent is registered first and
                ' then gets four children in option group Contrast, ordered from Lightest to
                ' Darkest.
                Dim mItem10_5 As New DevComponents.DotNetBar.ButtonItem
                With mItem10_5
                    .Category = "Function"
                    .GlobalName = "ID_Contrast"
                    .ImageIndex = Buttons.ID_Contrast
                    .Name = "ID_Contrast"
                    .Text = "Contrast"
                    .Tooltip = "Contrast"
                End With
                DotNetBarManager1.Items.Add(mItem10_5)

                ' Declared mid-block and typed as ButtonItem. Later it also holds a
                ' ColorPickerDropDown, which works because that DotNetBar type is a kind of
                ' ButtonItem.
                Dim tmpButtonSubItem As DevComponents.DotNetBar.ButtonItem = New DevComponents.DotNetBar.ButtonItem("ID_ContrastLightest", "Lightest")
                With tmpButtonSubItem
                    .GlobalName = "ID_ContrastLightest"
                    ' The Contrast option group is separate from 3D_DisplayMode, so choosing a
                    ' contrast level leaves the selected display style unchanged, and the reverse.
                    .OptionGroup = "Contrast"
                End With
                mItem10_5.SubItems.Add(tmpButtonSubItem)

                ' Light is the second contrast level in the group.
                tmpButtonSubItem = New DevComponents.DotNetBar.ButtonItem("ID_ContrastLight", "Light")
                With tmpButtonSubItem
                    .GlobalName = "ID_ContrastLight"
                    .OptionGroup = "Contrast"
                End With
                mItem10_5.SubItems.Add(tmpButtonSubItem)

                ' Dark is the third contrast level.
                tmpButtonSubItem = New DevComponents.DotNetBar.ButtonItem("ID_ContrastDark", "Dark")
                With tmpButtonSubItem
                    .GlobalName = "ID_ContrastDark"
                    .OptionGroup = "Contrast"
                End With
                mItem10_5.SubItems.Add(tmpButtonSubItem)

                ' Darkest closes the contrast set. Reusing tmpButtonSubItem for each level does
                ' not affect the earlier ones, which the parent's SubItems already holds.
                tmpButtonSubItem = New DevComponents.DotNetBar.ButtonItem("ID_ContrastDarkest", "Darkest")
                With tmpButtonSubItem
                    .GlobalName = "ID_ContrastDarkest"
                    .OptionGroup = "Contrast"
                End With
                mItem10_5.SubItems.Add(tmpButtonSubItem)

                ' Default Layer Config uses the standard template.
                Dim mItem11 As New DevComponents.DotNetBar.ButtonItem
                With mItem11
                    .Category = "Function"
                    .GlobalName = "ID_DefaultLayerConfig"
                    .ImageIndex = Buttons.ID_DefaultLayerConfig
                    .Name = "ID_DefaultLayerConfig"
                    .Text = "Default Layer Config..."
                    .Tooltip = "Default Layer Config"
                End With
                DotNetBarManager1.Items.Add(mItem11)

                ' Export File uses the standard template.
                Dim mItem12 As New DevComponents.DotNetBar.ButtonItem
                With mItem12
                    .Category = "Function"
                    .GlobalName = "ID_Export"
                    .ImageIndex = Buttons.ID_Export
                    .Name = "ID_Export"
                    .Text = "Export File..."
                    .Tooltip = "Export File"
                End With
                DotNetBarManager1.Items.Add(mItem12)

                ' The page navigation commands are registered in reading order: First, Previous,
                ' Next, Last, then Go To Page. This is collection order only, not a layout.
                Dim mItem13 As New DevComponents.DotNetBar.ButtonItem
                With mItem13
                    .Category = "Function"
                    .GlobalName = "ID_FirstPage"
                    .ImageIndex = Buttons.ID_FirstPage
                    .Name = "ID_FirstPage"
                    .Text = "First Page"
                    .Tooltip = "First Page"
                End With
                DotNetBarManager1.Items.Add(mItem13)

                ' Previous Page uses the standard template.
                Dim mItem14 As New DevComponents.DotNetBar.ButtonItem
                With mItem14
                    .Category = "Function"
                    .GlobalName = "ID_PreviousPage"
                    .ImageIndex = Buttons.ID_PreviousPage
                    .Name = "ID_PreviousPage"
                    .Text = "Previous Page"
                    .Tooltip = "Previous Page"
                End With
                DotNetBarManager1.Items.Add(mItem14)

                ' Next Page uses the standard template.
                Dim mItem15 As New DevComponents.DotNetBar.ButtonItem
                With mItem15
                    .Category = "Function"
                    .GlobalName = "ID_NextPage"
                    .ImageIndex = Buttons.ID_NextPage
                    .Name = "ID_NextPage"
                    .Text = "Next Page"
                    .Tooltip = "Next Page"
                End With
                DotNetBarManager1.Items.Add(mItem15)

                ' Last Page uses the standard template.
                Dim mItem16 As New DevComponents.DotNetBar.ButtonItem
                With mItem16
                    .Category = "Function"
                    .GlobalName = "ID_LastPage"
                    .ImageIndex = Buttons.ID_LastPage
                    .Name = "ID_LastPage"
                    .Text = "Last Page"
                    .Tooltip = "Last Page"
                End With
                DotNetBarManager1.Items.Add(mItem16)

                ' Go To Page closes the navigation commands.
                Dim mItem17 As New DevComponents.DotNetBar.ButtonItem
                With mItem17
                    .Category = "Function"
                    .GlobalName = "ID_GoToPage"
                    .ImageIndex = Buttons.ID_GoToPage
                    .Name = "ID_GoToPage"
                    .Text = "Go To Page"
                    .Tooltip = "Go To Page"
                End With
                DotNetBarManager1.Items.Add(mItem17)

                ' The database-links command is the only item here that sets ImagePosition,
                ' placing its icon above the caption. Every other item keeps the DotNetBar default
                ' position.
                Dim mItem17_5 As New DevComponents.DotNetBar.ButtonItem
                With mItem17_5
                    .Category = "Function"
                    .GlobalName = "ID_GetDBLinks"
                    .ImageIndex = Buttons.ID_GetDBLinks
                    ' eImagePosition resolves through the DevComponents.DotNetBar import at the
                    ' top of the file.
                    .ImagePosition = eImagePosition.Top
                    .Name = "ID_GetDBLinks"
                    .Text = "Get DataBase Links"
                    .Tooltip = "Get DataBase Links"
                End With
                DotNetBarManager1.Items.Add(mItem17_5)

                ' The suffix 17_1 is added after 17_5, which shows that suffixes do not track
                ' collection order; the Add calls do.
                Dim mItem17_1 As New DevComponents.DotNetBar.ButtonItem
                With mItem17_1
                    .Category = "Function"
                    .GlobalName = "ID_GetExtData"
                    .ImageIndex = Buttons.ID_GetExtData
                    .Name = "ID_GetExtData"
                    .Text = "Get Extended Data"
                    .Tooltip = "Get Extended Data"
                End With
                DotNetBarManager1.Items.Add(mItem17_1)

                ' The tooltip here holds an ampersand while the caption does not; each string is
                ' passed to the item as written.
                Dim mItem18 As New DevComponents.DotNetBar.ButtonItem
                With mItem18
                    .Category = "Function"
                    .GlobalName = "ID_IdentifyEntity"
                    .ImageIndex = Buttons.ID_IdentifyEntity
                    .Name = "ID_IdentifyEntity"
                    .Text = "Identify Entity"
                    .Tooltip = "&Identify Entity"
                End With
                DotNetBarManager1.Items.Add(mItem18)

                ' Gray Scale uses the standard template.
                Dim mItem18_5 As New DevComponents.DotNetBar.ButtonItem
                With mItem18_5
                    .Category = "Function"
                    .GlobalName = "ID_GrayScale"
                    .ImageIndex = Buttons.ID_GrayScale
                    .Name = "ID_GrayScale"
                    .Text = "Gray Scale"
                    .Tooltip = "Gray Scale"
                End With
                DotNetBarManager1.Items.Add(mItem18_5)

                ' Initial View uses the standard template.
                Dim mItem19 As New DevComponents.DotNetBar.ButtonItem
                With mItem19
                    .Category = "Function"
                    .GlobalName = "ID_InitialView"
                    .ImageIndex = Buttons.ID_InitialView
                    .Name = "ID_InitialView"
                    .Text = "Initial View"
                    .Tooltip = "Initial View"
                End With
                DotNetBarManager1.Items.Add(mItem19)

                ' Invert Raster is the image-adjustment command registered between Initial View
                ' and Launch.
                Dim mItem19_5 As New DevComponents.DotNetBar.ButtonItem
                With mItem19_5
                    .Category = "Function"
                    .GlobalName = "ID_InvertRaster"
                    .ImageIndex = Buttons.ID_InvertRaster
                    .Name = "ID_InvertRaster"
                    ' The doubled ampersand shows as a single & in the caption, because a lone &
                    ' would mark the next letter as a keyboard mnemonic. The tooltip spells out
                    ' "and" instead.
                    .Text = "Invert Black && White Raster"
                    .Tooltip = "Invert Black and White Raster"
                End With
                DotNetBarManager1.Items.Add(mItem19_5)

                ' Launch uses the standard template.
                Dim mItem20 As New DevComponents.DotNetBar.ButtonItem
                With mItem20
                    .Category = "Function"
                    .GlobalName = "ID_Launch"
                    .ImageIndex = Buttons.ID_Launch
                    .Name = "ID_Launch"
                    .Text = "Launch"
                    .Tooltip = "Launch"
                End With
                DotNetBarManager1.Items.Add(mItem20)

                ' Layers uses the standard template.
                Dim mItem21 As New DevComponents.DotNetBar.ButtonItem
                With mItem21
                    .Category = "Function"
                    .GlobalName = "ID_Layers"
                    .ImageIndex = Buttons.ID_Layers
                    .Name = "ID_Layers"
                    .Text = "Layers..."
                    .Tooltip = "Layers"
                End With
                DotNetBarManager1.Items.Add(mItem21)

                ' Monochrome Vector uses the standard template.
                Dim mItem22 As New DevComponents.DotNetBar.ButtonItem
                With mItem22
                    .Category = "Function"
                    .GlobalName = "ID_MonoVector"
                    .ImageIndex = Buttons.ID_MonoVector
                    .Name = "ID_MonoVector"
                    .Text = "Monochrome Vector"
                    .Tooltip = "Monochrome Vector"
                End With
                DotNetBarManager1.Items.Add(mItem22)

                ' Open New Window uses the standard template.
                Dim mItem23 As New DevComponents.DotNetBar.ButtonItem
                With mItem23
                    .Category = "Function"
                    .GlobalName = "ID_NewWindow"
                    .ImageIndex = Buttons.ID_NewWindow
                    .Name = "ID_NewWindow"
                    .Text = "Open New Window"
                    .Tooltip = "Open New Window"
                End With
                DotNetBarManager1.Items.Add(mItem23)

                ' Open File uses the standard template.
                Dim mItem24 As New DevComponents.DotNetBar.ButtonItem
                With mItem24
                    .Category = "Function"
                    .GlobalName = "ID_OpenFile"
                    .ImageIndex = Buttons.ID_OpenFile
                    .Name = "ID_OpenFile"
                    .Text = "Open File..."
                    .Tooltip = "Open File"
                End With
                DotNetBarManager1.Items.Add(mItem24)

                ' OverLook Window uses the standard template.
                Dim mItem25 As New DevComponents.DotNetBar.ButtonItem
                With mItem25
                    .Category = "Function"
                    .GlobalName = "ID_OverLook"
                    .ImageIndex = Buttons.ID_OverLook
                    .Name = "ID_OverLook"
                    .Text = "Open OverLook Window"
                    .Tooltip = "Open OverLook Window"
                End With
                DotNetBarManager1.Items.Add(mItem25)

                ' Pan uses the standard template.
                Dim mItem26 As New DevComponents.DotNetBar.ButtonItem
                With mItem26
                    .Category = "Function"
                    .GlobalName = "ID_Pan"
                    .ImageIndex = Buttons.ID_Pan
                    .Name = "ID_Pan"
                    .Text = "Pan"
                    .Tooltip = "Pan"
                End With
                DotNetBarManager1.Items.Add(mItem26)

                ' Paper Space uses the standard template.
                Dim mItem27 As New DevComponents.DotNetBar.ButtonItem
                With mItem27
                    .Category = "Function"
                    .GlobalName = "ID_PaperSpace"
                    .ImageIndex = Buttons.ID_PaperSpace
                    .Name = "ID_PaperSpace"
                    .Text = "Paper Space"
                    .Tooltip = "Paper Space"
                End With
                DotNetBarManager1.Items.Add(mItem27)

                ' Print uses the standard template.
                Dim mItem28 As New DevComponents.DotNetBar.ButtonItem
                With mItem28
                    .Category = "Function"
                    .GlobalName = "ID_Print"
                    .ImageIndex = Buttons.ID_Print
                    .Name = "ID_Print"
                    .Text = "Print"
                    .Tooltip = "Print"
                End With
                DotNetBarManager1.Items.Add(mItem28)

                ' Redraw uses the standard template.
                Dim mItem29 As New DevComponents.DotNetBar.ButtonItem
                With mItem29
                    .Category = "Function"
                    .GlobalName = "ID_Redraw"
                    .ImageIndex = Buttons.ID_Redraw
                    .Name = "ID_Redraw"
                    .Text = "Redraw"
                    .Tooltip = "Redraw"
                End With
                DotNetBarManager1.Items.Add(mItem29)

                ' The fixed-angle rotation commands use the bare angle as their caption and put
                ' the meaning in the tooltip. They are added in the order 0, 180, 270, 90, which
                ' is the order they take in the collection.
                Dim mItem30 As New DevComponents.DotNetBar.ButtonItem
                With mItem30
                    .Category = "Function"
                    .GlobalName = "ID_Rotate0"
                    .ImageIndex = Buttons.ID_Rotate0
                    .Name = "ID_Rotate0"
                    .Text = "0"
                    .Tooltip = "Rotate to 0 degrees"
                End With
                DotNetBarManager1.Items.Add(mItem30)

                ' The 180-degree command follows the 0-degree one.
                Dim mItem31 As New DevComponents.DotNetBar.ButtonItem
                With mItem31
                    .Category = "Function"
                    .GlobalName = "ID_Rotate180"
                    .ImageIndex = Buttons.ID_Rotate180
                    .Name = "ID_Rotate180"
                    .Text = "180"
                    .Tooltip = "Rotate to 180 degrees"
                End With
                DotNetBarManager1.Items.Add(mItem31)

                ' The 270-degree command is registered before the 90-degree one.
                Dim mItem32 As New DevComponents.DotNetBar.ButtonItem
                With mItem32
                    .Category = "Function"
                    .GlobalName = "ID_Rotate270"
                    .ImageIndex = Buttons.ID_Rotate270
                    .Name = "ID_Rotate270"
                    .Text = "270"
                    .Tooltip = "Rotate to 270 degrees"
                End With
                DotNetBarManager1.Items.Add(mItem32)

                ' The 90-degree command is the last of the fixed angles.
                Dim mItem33 As New DevComponents.DotNetBar.ButtonItem
                With mItem33
                    .Category = "Function"
                    .GlobalName = "ID_Rotate90"
                    .ImageIndex = Buttons.ID_Rotate90
                    .Name = "ID_Rotate90"
                    .Text = "90"
                    .Tooltip = "Rotate to 90 degrees"
                End With
                DotNetBarManager1.Items.Add(mItem33)

                ' The relative rotations follow. The ID RotateLeft is captioned Counterclockwise
                ' and RotateRight Clockwise, so IDs and captions pair that way.
                Dim mItem34 As New DevComponents.DotNetBar.ButtonItem
                With mItem34
                    .Category = "Function"
                    .GlobalName = "ID_RotateLeft"
                    .ImageIndex = Buttons.ID_RotateLeft
                    .Name = "ID_RotateLeft"
                    .Text = "Counterclockwise"
                    .Tooltip = "Rotate Counterclockwise"
                End With
                DotNetBarManager1.Items.Add(mItem34)

                ' RotateRight carries the Clockwise caption.
                Dim mItem35 As New DevComponents.DotNetBar.ButtonItem
                With mItem35
                    .Category = "Function"
                    .GlobalName = "ID_RotateRight"
                    .ImageIndex = Buttons.ID_RotateRight
                    .Name = "ID_RotateRight"
                    .Text = "Clockwise"
                    .Tooltip = "Rotate Clockwise"
                End With
                DotNetBarManager1.Items.Add(mItem35)

                ' Search For File uses the standard template.
                Dim mItem36 As New DevComponents.DotNetBar.ButtonItem
                With mItem36
                    .Category = "Function"
                    .GlobalName = "ID_SearchForFile"
                    .ImageIndex = Buttons.ID_SearchForFile
                    .Name = "ID_SearchForFile"
                    .Text = "Search For File..."
                    .Tooltip = "Search For File"
                End With
                DotNetBarManager1.Items.Add(mItem36)

                ' The ID is SendMail while the caption is only "Mail...", so searches by caption
                ' and by ID give different strings.
                Dim mItem37 As New DevComponents.DotNetBar.ButtonItem
                With mItem37
                    .Category = "Function"
                    .GlobalName = "ID_SendMail"
                    .ImageIndex = Buttons.ID_SendMail
                    .Name = "ID_SendMail"
                    .Text = "Mail..."
                    .Tooltip = "Send Mail"
                End With
                DotNetBarManager1.Items.Add(mItem37)

                ' Stored Views uses the standard template.
                Dim mItem38 As New DevComponents.DotNetBar.ButtonItem
                With mItem38
                    .Category = "Function"
                    .GlobalName = "ID_StoredViews"
                    .ImageIndex = Buttons.ID_StoredViews
                    .Name = "ID_StoredViews"
                    .Text = "Stored Views..."
                    .Tooltip = "Stored Views"
                End With
                DotNetBarManager1.Items.Add(mItem38)

                ' Theme is a menu parent with four children of different kinds: a combo box for
                ' themes, a Theme Tint item with its own submenu, a reset item and a glass toggle.
                ' None of the children carries a Category or an image.
                Dim mItem38_5 As New DevComponents.DotNetBar.ButtonItem
                With mItem38_5
                    .Category = "Function"
                    .GlobalName = "ID_Theme"
                    .ImageIndex = Buttons.ID_Theme
                    .Name = "ID_Theme"
                    .Text = "Theme"
                    .Tooltip = "Set Color Theme"
                End With
                Dim mComboBoxItem As New DevComponents.DotNetBar.ComboBoxItem
                ' The caption is a text that appears inside combo box when waiting for selection
                mComboBoxItem.Caption = "Theme:"
                ' Named cboThemes for lookup by name. This method adds no entries to the list, so
                ' the combo is empty when the build ends.
                mComboBoxItem.Name = "cboThemes"
                mComboBoxItem.GlobalName = "cboThemes"
                ' Specify the style of combo box
                mComboBoxItem.DropDownStyle = ComboBoxStyle.DropDownList
                ' ComboWidth sets the width of the box inside the menu, while DropDownWidth and
                ' DropDownHeight size the list that opens from it, all in pixels.
                mComboBoxItem.ComboWidth = 150
                mComboBoxItem.DropDownWidth = 130
                mComboBoxItem.DropDownHeight = 106
                ' The combo is the first child of Theme, so it sits above the tint and reset
                ' entries.
                mItem38_5.SubItems.Add(mComboBoxItem)

                ' Next, add some additional items if necessary
                ' theme tint stuff
                tmpButtonItem = New DevComponents.DotNetBar.ButtonItem
                ' tmpButtonItem now becomes the Theme Tint submenu parent. It gets both of its
                ' children before the variable is reused.
                With tmpButtonItem
                    .Name = "ThemeTint"
                    .GlobalName = "ThemeTint"
                    .Text = "Theme Tint"
                End With
                ' Theme Tint is attached to Theme before its own children exist; they still
                ' appear, because the same instance receives them below.
                mItem38_5.SubItems.Add(tmpButtonItem)

                ' A colour picker is assigned to the ButtonItem-typed variable and attached under
                ' Theme Tint, making it a grandchild of Theme.
                tmpButtonSubItem = New DevComponents.DotNetBar.ColorPickerDropDown
                With tmpButtonSubItem
                    .Name = "SetThemeTint"
                    .GlobalName = "SetThemeTint"
                    .Text = "Set Theme Tint"
                End With
                ' Added to Theme Tint's SubItems, not Theme's, so the picker opens from the tint
                ' submenu.
                tmpButtonItem.SubItems.Add(tmpButtonSubItem)

                ' No Theme Tint sits beside the picker in the same submenu, as a plain button.
                tmpButtonSubItem = New DevComponents.DotNetBar.ButtonItem
                With tmpButtonSubItem
                    .Name = "NoThemeTint"
                    .GlobalName = "NoThemeTint"
                    .Text = "No Theme Tint"
                End With
                ' The tint submenu is complete after this Add: the picker first, then No Theme
                ' Tint.
                tmpButtonItem.SubItems.Add(tmpButtonSubItem)

                ' Reassigning tmpButtonItem here does not detach Theme Tint, which Theme's
                ' SubItems already holds.
                tmpButtonItem = New DevComponents.DotNetBar.ButtonItem
                With tmpButtonItem
                    .Name = "DefaultThemeAndTint"
                    .GlobalName = "DefaultThemeAndTint"
                    .Text = "Return to Default Theme/Tint"
                End With
                ' The reset entry is a direct child of Theme, placed after the tint submenu.
                mItem38_5.SubItems.Add(tmpButtonItem)

                ' The glass toggle is the last child of Theme. Here GlobalName is set before Name,
                ' but both get the same string.
                tmpButtonItem = New DevComponents.DotNetBar.ButtonItem
                With tmpButtonItem
                    .GlobalName = "mUseWin7Glass"
                    .Name = "mUseWin7Glass"
                    .Text = "Use Windows 7 Glass Theme for Form"
                End With
                mItem38_5.SubItems.Add(tmpButtonItem)


                ' .Items resolves through the outer With to DotNetBarManager1.Items. Theme is
                ' therefore registered only after all its children exist, unlike the 3D and
                ' Contrast parents, which are registered before their children.
                .Items.Add(mItem38_5)

                ' Background Color is configured in a single With block that also builds its popup
                ' content.
                Dim mItemBackgound As New DevComponents.DotNetBar.ButtonItem
                With mItemBackgound
                    .ImageIndex = Buttons.ID_BackgroundColor
                    .GlobalName = "ID_BackgroundColor"
                    .Name = "ID_BackgroundColor"
                    .Text = "Background Color"
                    .Tooltip = "Set Background Color"
                    .Category = "Function"
                    ' A Menu popup type makes the child open as a dropdown menu. ePopupType
                    ' resolves through the DevComponents.DotNetBar import.
                    .PopupType = ePopupType.Menu
                    ' The popup's only child is a ControlContainerItem; no control is assigned to
                    ' it in this method.
                    Dim tmpCntCont As New DevComponents.DotNetBar.ControlContainerItem
                    .SubItems.Add(tmpCntCont)
                End With
                ' Background Color is registered with its container child already in place.
                DotNetBarManager1.Items.Add(mItemBackgound)

                ' Tile uses the standard template.
                Dim mItem40 As New DevComponents.DotNetBar.ButtonItem
                With mItem40
                    .Category = "Function"
                    .GlobalName = "ID_Tile"
                    .ImageIndex = Buttons.ID_Tile
                    .Name = "ID_Tile"
                    .Text = "Tile"
                    .Tooltip = "Tile View Windows"
                End With
                DotNetBarManager1.Items.Add(mItem40)

                ' Tile Vertical sits next to Tile in the collection.
                Dim mItem40_5 As New DevComponents.DotNetBar.ButtonItem
                With mItem40_5
                    .Category = "Function"
                    .GlobalName = "ID_TileVertical"
                    .ImageIndex = Buttons.ID_TileVertical
                    .Name = "ID_TileVertical"
                    .Text = "Tile Vertical"
                    .Tooltip = "Tile View Windows Vertical"
                End With
                DotNetBarManager1.Items.Add(mItem40_5)

                ' View Point uses the standard template.
                Dim mItem41 As New DevComponents.DotNetBar.ButtonItem
                With mItem41
                    .Category = "Function"
                    .GlobalName = "ID_ViewPoint"
                    .ImageIndex = Buttons.ID_ViewPoint
                    .Name = "ID_ViewPoint"
                    .Text = "View Point"
                    .Tooltip = "View Point"
                End With
                DotNetBarManager1.Items.Add(mItem41)

                ' The zoom commands are registered in alphabetical order of their IDs: Extents,
                ' In, Limits, Out, Previous.
                Dim mItem42 As New DevComponents.DotNetBar.ButtonItem
                With mItem42
                    .Category = "Function"
                    .GlobalName = "ID_ZoomExtents"
                    .ImageIndex = Buttons.ID_ZoomExtents
                    .Name = "ID_ZoomExtents"
                    .Text = "Zoom Extents"
                    .Tooltip = "Zoom Extents"
                End With
                DotNetBarManager1.Items.Add(mItem42)

                ' Zoom In uses the standard template.
                Dim mItem43 As New DevComponents.DotNetBar.ButtonItem
                With mItem43
                    .Category = "Function"
                    .GlobalName = "ID_ZoomIn"
                    .ImageIndex = Buttons.ID_ZoomIn
                    .Name = "ID_ZoomIn"
                    .Text = "Zoom In"
                    .Tooltip = "Zoom In"
                End With
                DotNetBarManager1.Items.Add(mItem43)

                ' Zoom Limits uses the standard template.
                Dim mItem44 As New DevComponents.DotNetBar.ButtonItem
                With mItem44
                    .Category = "Function"
                    .GlobalName = "ID_ZoomLimits"
                    .ImageIndex = Buttons.ID_ZoomLimits
                    .Name = "ID_ZoomLimits"
                    .Text = "Zoom Limits"
                    .Tooltip = "Zoom Limits"
                End With
                DotNetBarManager1.Items.Add(mItem44)

                ' Zoom Out uses the standard template.
                Dim mItem45 As New DevComponents.DotNetBar.ButtonItem
                With mItem45
                    .Category = "Function"
                    .GlobalName = "ID_ZoomOut"
                    .ImageIndex = Buttons.ID_ZoomOut
                    .Name = "ID_ZoomOut"
                    .Text = "Zoom Out"
                    .Tooltip = "Zoom Out"
                End With
                DotNetBarManager1.Items.Add(mItem45)

                ' Zoom Previous is the last Function command before the Redline group.
                Dim mItem46 As New DevComponents.DotNetBar.ButtonItem
                With mItem46
                    .Category = "Function"
                    .GlobalName = "ID_ZoomPrevious"
                    .ImageIndex = Buttons.ID_ZoomPrevious
                    .Name = "ID_ZoomPrevious"
                    .Text = "Zoom Previous"
                    .Tooltip = "Zoom Previous"
                End With
                DotNetBarManager1.Items.Add(mItem46)

                ' The Redline commands start here, all with Category Redline. The ones that place
                ' geometry also get Description DrawTool, which separates drawing tools from the
                ' mode and file commands in this category.
                Dim mItem57 As New DevComponents.DotNetBar.ButtonItem
                With mItem57
                    .ImageIndex = Buttons.ID_R_On
                    .GlobalName = "ID_R_On"
                    .Name = "ID_R_On"
                    .Text = "View Redlining"
                    .Tooltip = "View Redlining"
                    .Category = "Redline"
                End With
                ' This single Add sits in its own With DotNetBarManager1 block; the result is the
                ' same as the direct Add calls elsewhere.
                With DotNetBarManager1
                    .Items.Add(mItem57)
                End With


                ' Redline Edit Mode has no DrawTool description, so it counts as a mode command
                ' rather than a drawing tool.
                Dim mItem58 As New DevComponents.DotNetBar.ButtonItem
                With mItem58
                    .ImageIndex = Buttons.ID_R_EditMode
                    .GlobalName = "ID_R_EditMode"
                    .Name = "ID_R_EditMode"
                    .Text = "Redline Edit Mode"
                    .Tooltip = "Redline Edit Mode"
                    .Category = "Redline"
                End With
                DotNetBarManager1.Items.Add(mItem58)

                ' The additional-files command uses an ID without the R_ prefix but is still filed
                ' under Redline.
                Dim mItem59 As New DevComponents.DotNetBar.ButtonItem
                With mItem59
                    .ImageIndex = Buttons.ID_AdditionalRedlineFiles
                    .GlobalName = "ID_AdditionalRedlineFiles"
                    .Name = "ID_AdditionalRedlineFiles"
                    .Text = "Additional Redline Files"
                    .Tooltip = "Additional Redline Files"
                    .Category = "Redline"
                End With
                DotNetBarManager1.Items.Add(mItem59)

                ' Capture has no DrawTool description even though it works on drawing entities.
                Dim mItem60 As New DevComponents.DotNetBar.ButtonItem
                With mItem60
                    .ImageIndex = Buttons.ID_R_Capture
                    .GlobalName = "ID_R_Capture"
                    .Name = "ID_R_Capture"
                    .Text = "Capture Drawing Entities"
                    .Tooltip = "Copy Drawing Entities into Redline file."
                    .Category = "Redline"
                End With
                DotNetBarManager1.Items.Add(mItem60)

                ' Create Symbol is a Redline file-level command with no DrawTool description.
                Dim mItem61 As New DevComponents.DotNetBar.ButtonItem
                With mItem61
                    .ImageIndex = Buttons.ID_R_CreateSymbol
                    .GlobalName = "ID_R_CreateSymbol"
                    .Name = "ID_R_CreateSymbol"
                    .Text = "Create Symbol"
                    .Tooltip = "Create a Symbol from Redline entities."
                    .Category = "Redline"
                End With
                DotNetBarManager1.Items.Add(mItem61)

                ' The variable suffix "a" marks an extra item slotted in; its position in the
                ' collection comes from this Add call.
                Dim mItem61a As New DevComponents.DotNetBar.ButtonItem
                With mItem61a
                    .ImageIndex = Buttons.ID_R_CreateDWG
                    .GlobalName = "ID_R_CreateDWG"
                    .Name = "ID_R_CreateDWG"
                    .Text = "Create Redline DWG"
                    .Tooltip = "Create Redline DWG"
                    .Category = "Redline"
                End With
                DotNetBarManager1.Items.Add(mItem61a)

                ' The tooltip here holds an ampersand while the caption does not.
                Dim mItem62 As New DevComponents.DotNetBar.ButtonItem
                With mItem62
                    .ImageIndex = Buttons.ID_R_DeleteFile
                    .GlobalName = "ID_R_DeleteFile"
                    .Name = "ID_R_DeleteFile"
                    .Text = "Delete Redline File"
                    .Tooltip = "Delete Red&line File"
                    .Category = "Redline"
                End With
                DotNetBarManager1.Items.Add(mItem62)

                ' Fill and Hatch are Redline commands without the DrawTool description.
                Dim mItem63 As New DevComponents.DotNetBar.ButtonItem
                With mItem63
                    .ImageIndex = Buttons.ID_R_Fill
                    .GlobalName = "ID_R_Fill"
                    .Name = "ID_R_Fill"
                    .Text = "Fill"
                    .Tooltip = "Fill"
                    .Category = "Redline"
                End With
                DotNetBarManager1.Items.Add(mItem63)

                Dim mItem64 As New DevComponents.DotNetBar.ButtonItem
                With mItem64
                    .ImageIndex = Buttons.ID_R_Hatch
                    .GlobalName = "ID_R_Hatch"
                    .Name = "ID_R_Hatch"
                    .Text = "Hatch"
                    .Tooltip = "Hatch"
                    .Category = "Redline"
                End With
                DotNetBarManager1.Items.Add(mItem64)

                ' Undo Delete is a Redline command without the DrawTool description.
                Dim mItem65 As New DevComponents.DotNetBar.ButtonItem
                With mItem65
                    .ImageIndex = Buttons.ID_R_UndoDelete
                    .GlobalName = "ID_R_UndoDelete"
                    .Name = "ID_R_UndoDelete"
                    .Text = "Undo Delete"
                    .Tooltip = "Undo Delete"
                    .Category = "Redline"
                End With
                DotNetBarManager1.Items.Add(mItem65)

                ' Select Redline Entity has no DrawTool description, so it groups with modes
                ' rather than drawing tools.
                Dim mItem66 As New DevComponents.DotNetBar.ButtonItem
                With mItem66
                    .ImageIndex = Buttons.ID_R_SelectEntity
                    .GlobalName = "ID_R_SelectEntity"
                    .Name = "ID_R_SelectEntity"
                    .Text = "Select Redline Entity"
                    .Tooltip = "Select Redline Entity"
                    .Category = "Redline"
                End With
                DotNetBarManager1.Items.Add(mItem66)

                ' Draw a Line is the first item tagged DrawTool. Every Redline geometry command
                ' from here through Insert a Symbol carries the same tag, except the Draw an Arc
                ' dropdown parent.
                Dim mItem67 As New DevComponents.DotNetBar.ButtonItem
                With mItem67
                    .ImageIndex = Buttons.ID_R_Line
                    .GlobalName = "ID_R_Line"
                    .Name = "ID_R_Line"
                    .Text = "Draw a Line"
                    .Tooltip = "Draw a Line"
                    .Category = "Redline"
                    .Description = "DrawTool"
                End With
                DotNetBarManager1.Items.Add(mItem67)

                ' Draw a Leader Note is a DrawTool item.
                Dim mItem68 As New DevComponents.DotNetBar.ButtonItem
                With mItem68
                    .ImageIndex = Buttons.ID_R_Leader
                    .GlobalName = "ID_R_Leader"
                    .Name = "ID_R_Leader"
                    .Text = "Draw a Leader Note"
                    .Tooltip = "Draw a Leader Note"
                    .Category = "Redline"
                    .Description = "DrawTool"
                End With
                DotNetBarManager1.Items.Add(mItem68)

                ' Draw a Box is a DrawTool item.
                Dim mItem69 As New DevComponents.DotNetBar.ButtonItem
                With mItem69
                    .ImageIndex = Buttons.ID_R_Box
                    .GlobalName = "ID_R_Box"
                    .Name = "ID_R_Box"
                    .Text = "Draw a Box"
                    .Tooltip = "Draw a Box"
                    .Category = "Redline"
                    .Description = "DrawTool"
                End With
                DotNetBarManager1.Items.Add(mItem69)

                ' The three arc variants must be registered before the Draw an Arc dropdown below,
                ' because that dropdown looks them up by name in the manager's collection.
                Dim mItem70 As New DevComponents.DotNetBar.ButtonItem
                With mItem70
                    .ImageIndex = Buttons.ID_R_Arc_3P
                    .GlobalName = "ID_R_Arc_3P"
                    .Name = "ID_R_Arc_3P"
                    .Text = "Draw an Arc: 3 Point"
                    .Tooltip = "Draw an Arc: 3 Point"
                    .Category = "Redline"
                    .Description = "DrawTool"
                End With
                DotNetBarManager1.Items.Add(mItem70)

                ' The centre-start-end variant is the second arc tool the dropdown copies.
                Dim mItem70_5 As New DevComponents.DotNetBar.ButtonItem
                With mItem70_5
                    .ImageIndex = Buttons.ID_R_Arc_CP
                    .GlobalName = "ID_R_Arc_CP"
                    .Name = "ID_R_Arc_CP"
                    .Text = "Draw an Arc: Center, Start, End"
                    .Tooltip = "Draw an Arc: Center, Start, End"
                    .Category = "Redline"
                    .Description = "DrawTool"
                End With
                DotNetBarManager1.Items.Add(mItem70_5)

                ' The start-end-radius variant is the third arc tool the dropdown copies.
                Dim mItem70_6 As New DevComponents.DotNetBar.ButtonItem
                With mItem70_6
                    .ImageIndex = Buttons.ID_R_Arc_SER
                    .GlobalName = "ID_R_Arc_SER"
                    .Name = "ID_R_Arc_SER"
                    .Text = "Draw an Arc: Start, End, Radius"
                    .Tooltip = "Draw an Arc: Start, End, Radius"
                    .Category = "Redline"
                    .Description = "DrawTool"
                End With
                DotNetBarManager1.Items.Add(mItem70_6)

                ' Draw an Arc groups the three arc variants as a dropdown. It carries Category
                ' Redline but no DrawTool description of its own.
                Dim mItem70a As New DevComponents.DotNetBar.ButtonItem
                With mItem70a
                    ' Uses a literal image index rather than a Buttons member.
                    .ImageIndex = 57
                    .GlobalName = "ID_R_Arcs"
                    .Name = "ID_R_Arcs"
                    .Text = "Draw an Arc"
                    .Tooltip = "Draw an Arc"
                    .Category = "Redline"
                    ' Copy gives the dropdown its own item instead of reusing the registered arc
                    ' tool, so the tool and its menu entry are separate objects. A name missing
                    ' from the collection here would raise an exception and end the build.
                    .SubItems.Add(DotNetBarManager1.Items("ID_R_Arc_3P").Copy)
                    .SubItems.Add(DotNetBarManager1.Items("ID_R_Arc_CP").Copy)
                    .SubItems.Add(DotNetBarManager1.Items("ID_R_Arc_SER").Copy)
                End With
                ' The dropdown is registered after its copied children are in place.
                DotNetBarManager1.Items.Add(mItem70a)

                ' Draw a Circle is a DrawTool item.
                Dim mItem71 As New DevComponents.DotNetBar.ButtonItem
                With mItem71
                    .ImageIndex = Buttons.ID_R_Circle
                    .GlobalName = "ID_R_Circle"
                    .Name = "ID_R_Circle"
                    .Text = "Draw a Circle"
                    .Tooltip = "Draw a Circle"
                    .Category = "Redline"
                    .Description = "DrawTool"
                End With
                DotNetBarManager1.Items.Add(mItem71)

                ' Draw a Note is a DrawTool item.
                Dim mItem72 As New DevComponents.DotNetBar.ButtonItem
                With mItem72
                    .ImageIndex = Buttons.ID_R_Note
                    .GlobalName = "ID_R_Note"
                    .Name = "ID_R_Note"
                    .Text = "Draw a Note"
                    .Tooltip = "Draw a Note"
                    .Category = "Redline"
                    .Description = "DrawTool"
                End With
                DotNetBarManager1.Items.Add(mItem72)

                ' Draw a Polyline is a DrawTool item.
                Dim mItem73 As New DevComponents.DotNetBar.ButtonItem
                With mItem73
                    .ImageIndex = Buttons.ID_R_Pline
                    .GlobalName = "ID_R_Pline"
                    .Name = "ID_R_Pline"
                    .Text = "Draw a Polyline"
                    .Tooltip = "Draw a Polyline"
                    .Category = "Redline"
                    .Description = "DrawTool"
                End With
                DotNetBarManager1.Items.Add(mItem73)

                ' Draw a Cloud is a DrawTool item.
                Dim mItem74 As New DevComponents.DotNetBar.ButtonItem
                With mItem74
                    .ImageIndex = Buttons.ID_R_Cloud
                    .GlobalName = "ID_R_Cloud"
                    .Name = "ID_R_Cloud"
                    .Text = "Draw a Cloud"
                    .Tooltip = "Draw a Cloud"
                    .Category = "Redline"
                    .Description = "DrawTool"
                End With
                DotNetBarManager1.Items.Add(mItem74)

                ' Draw a Sketch is a DrawTool item.
                Dim mItem75 As New DevComponents.DotNetBar.ButtonItem
                With mItem75
                    .ImageIndex = Buttons.ID_R_Sketch
                    .GlobalName = "ID_R_Sketch"
                    .Name = "ID_R_Sketch"
                    .Text = "Draw a Sketch"
                    .Tooltip = "Draw a Sketch"
                    .Category = "Redline"
                    .Description = "DrawTool"
                End With
                DotNetBarManager1.Items.Add(mItem75)

                ' Place a Sticky Note is a DrawTool item.
                Dim mItem76 As New DevComponents.DotNetBar.ButtonItem
                With mItem76
                    .ImageIndex = Buttons.ID_R_Sticky
                    .GlobalName = "ID_R_Sticky"
                    .Name = "ID_R_Sticky"
                    .Text = "Place a Sticky Note"
                    .Tooltip = "Place a Sticky Note"
                    .Category = "Redline"
                    .Description = "DrawTool"
                End With
                DotNetBarManager1.Items.Add(mItem76)

                ' Insert a Symbol is the last Redline item tagged DrawTool.
                Dim mItem77 As New DevComponents.DotNetBar.ButtonItem
                With mItem77
                    .ImageIndex = Buttons.ID_R_InsertSymbol
                    .GlobalName = "ID_R_InsertSymbol"
                    .Name = "ID_R_InsertSymbol"
                    .Text = "Insert a Symbol"
                    .Tooltip = "Insert a Symbol"
                    .Category = "Redline"
                    .Description = "DrawTool"
                End With
                DotNetBarManager1.Items.Add(mItem77)

                ' File Preferences and Ortho draw mode are Redline items without DrawTool.
                Dim mItem78 As New DevComponents.DotNetBar.ButtonItem
                With mItem78
                    .ImageIndex = Buttons.ID_R_FilePref
                    .GlobalName = "ID_R_FilePref"
                    .Name = "ID_R_FilePref"
                    .Text = "File Preferences"
                    .Tooltip = "File Preferences"
                    .Category = "Redline"
                End With
                DotNetBarManager1.Items.Add(mItem78)

                Dim mItem78a As New DevComponents.DotNetBar.ButtonItem
                With mItem78a
                    .ImageIndex = Buttons.ID_R_Ortho
                    .GlobalName = "ID_R_Ortho"
                    .Name = "ID_R_Ortho"
                    .Text = "Ortho draw mode"
                    .Tooltip = "Ortho draw mode"
                    .Category = "Redline"
                End With
                DotNetBarManager1.Items.Add(mItem78a)

                ' The view-mark placement command is filed under Redline without the DrawTool
                ' description.
                Dim mItem78b As New DevComponents.DotNetBar.ButtonItem
                With mItem78b
                    .ImageIndex = Buttons.ID_R_PlaceViewMark
                    .GlobalName = "ID_R_PlaceViewMark"
                    .Name = "ID_R_PlaceViewMark"
                    .Text = "Place a ViewMark"
                    .Tooltip = "Place a ViewMark"
                    .Category = "Redline"
                End With
                DotNetBarManager1.Items.Add(mItem78b)

                ' Display ViewMarks uses an ID without the R_ prefix but is still filed under
                ' Redline.
                Dim mItem78b1 As New DevComponents.DotNetBar.ButtonItem
                With mItem78b1
                    .ImageIndex = Buttons.ID_DisplayViewMarks
                    .GlobalName = "ID_DisplayViewMarks"
                    .Name = "ID_DisplayViewMarks"
                    .Text = "Display ViewMarks"
                    .Tooltip = "Display ViewMarks"
                    .Category = "Redline"
                End With
                DotNetBarManager1.Items.Add(mItem78b1)

                ' The Linking commands follow the same split as Redline: the Box, Polyline,
                ' Circle, Cloud and Symbol link shapes carry DrawTool, and the rest do not.
                Dim mItem39 As New DevComponents.DotNetBar.ButtonItem
                With mItem39
                    .ImageIndex = Buttons.ID_L_On
                    .GlobalName = "ID_L_On"
                    .Name = "ID_L_On"
                    .Text = "View Links"
                    .Tooltip = "View Links"
                    .Category = "Linking"
                End With
                DotNetBarManager1.Items.Add(mItem39)

                ' Variables in this group reuse the 40 prefix of the Tile item but are independent
                ' locals.
                Dim mItem40a As New DevComponents.DotNetBar.ButtonItem
                With mItem40a
                    .ImageIndex = Buttons.ID_L_EditMode
                    .GlobalName = "ID_L_EditMode"
                    .Name = "ID_L_EditMode"
                    .Text = "Link Edit Mode"
                    .Tooltip = "Link Edit Mode"
                    .Category = "Linking"
                End With
                DotNetBarManager1.Items.Add(mItem40a)

                ' Delete Link File is a Linking command without DrawTool.
                Dim mItem40b As New DevComponents.DotNetBar.ButtonItem
                With mItem40b
                    .ImageIndex = Buttons.ID_L_DeleteFile
                    .GlobalName = "ID_L_DeleteFile"
                    .Name = "ID_L_DeleteFile"
                    .Text = "Delete Link File"
                    .Tooltip = "Delete Link File"
                    .Category = "Linking"
                End With
                DotNetBarManager1.Items.Add(mItem40b)

                ' Variable suffixes c2 and c1 appear in that order, so First Link is registered
                ' before Link History.
                Dim mItem40c2 As New DevComponents.DotNetBar.ButtonItem
                With mItem40c2
                    .ImageIndex = Buttons.ID_L_FirstLink
                    .GlobalName = "ID_L_FirstLink"
                    .Name = "ID_L_FirstLink"
                    .Text = "Go to First Link"
                    .Tooltip = "Go to First Link"
                    .Category = "Linking"
                End With
                DotNetBarManager1.Items.Add(mItem40c2)

                Dim mItem40c1 As New DevComponents.DotNetBar.ButtonItem
                With mItem40c1
                    .ImageIndex = Buttons.ID_L_History
                    .GlobalName = "ID_L_History"
                    .Name = "ID_L_History"
                    .Text = "Link History"
                    .Tooltip = "Link History"
                    .Category = "Linking"
                End With
                DotNetBarManager1.Items.Add(mItem40c1)

                ' The caption says Select Entity while the tooltip says Select Link Entity.
                Dim mItem40d As New DevComponents.DotNetBar.ButtonItem
                With mItem40d
                    .ImageIndex = Buttons.ID_L_SelectEntity
                    .GlobalName = "ID_L_SelectEntity"
                    .Name = "ID_L_SelectEntity"
                    .Text = "Select Entity"
                    .Tooltip = "Select Link Entity"
                    .Category = "Linking"
                End With
                DotNetBarManager1.Items.Add(mItem40d)

                ' Box link is the first Linking item tagged DrawTool.
                Dim mItem40e As New DevComponents.DotNetBar.ButtonItem
                With mItem40e
                    .ImageIndex = Buttons.ID_L_Box
                    .GlobalName = "ID_L_Box"
                    .Name = "ID_L_Box"
                    .Text = "Box"
                    .Tooltip = "Rectangular Link"
                    .Category = "Linking"
                    .Description = "DrawTool"
                End With
                DotNetBarManager1.Items.Add(mItem40e)

                ' Polyline link is a DrawTool item.
                Dim mItem40f As New DevComponents.DotNetBar.ButtonItem
                With mItem40f
                    .ImageIndex = Buttons.ID_L_Polyline
                    .GlobalName = "ID_L_Polyline"
                    .Name = "ID_L_Polyline"
                    .Text = "Polyline"
                    .Tooltip = "Polyline Link"
                    .Category = "Linking"
                    .Description = "DrawTool"
                End With
                DotNetBarManager1.Items.Add(mItem40f)

                ' Circle link is a DrawTool item.
                Dim mItem40g As New DevComponents.DotNetBar.ButtonItem
                With mItem40g
                    .ImageIndex = Buttons.ID_L_Circle
                    .GlobalName = "ID_L_Circle"
                    .Name = "ID_L_Circle"
                    .Text = "Circle"
                    .Tooltip = "Circle Link"
                    .Category = "Linking"
                    .Description = "DrawTool"
                End With
                DotNetBarManager1.Items.Add(mItem40g)

                ' Cloud link is a DrawTool item.
                Dim mItem40h As New DevComponents.DotNetBar.ButtonItem
                With mItem40h
                    .ImageIndex = Buttons.ID_L_Cloud
                    .GlobalName = "ID_L_Cloud"
                    .Name = "ID_L_Cloud"
                    .Text = "Cloud"
                    .Tooltip = "Cloud Link"
                    .Category = "Linking"
                    .Description = "DrawTool"
                End With
                DotNetBarManager1.Items.Add(mItem40h)

                ' Symbol link is the last Linking item tagged DrawTool.
                Dim mItem40i As New DevComponents.DotNetBar.ButtonItem
                With mItem40i
                    .ImageIndex = Buttons.ID_L_Symbol
                    .GlobalName = "ID_L_Symbol"
                    .Name = "ID_L_Symbol"
                    .Text = "Insert Symbol"
                    .Tooltip = "Symbol Link"
                    .Category = "Linking"
                    .Description = "DrawTool"
                End With
                DotNetBarManager1.Items.Add(mItem40i)

                ' Show Hidden Links is a Linking command without DrawTool.
                Dim mItem40j As New DevComponents.DotNetBar.ButtonItem
                With mItem40j
                    .ImageIndex = Buttons.ID_L_ShowHidden
                    .GlobalName = "ID_L_ShowHidden"
                    .Name = "ID_L_ShowHidden"
                    .Text = "Show Hidden Links"
                    .Tooltip = "Show Hidden Links"
                    .Category = "Linking"
                End With
                DotNetBarManager1.Items.Add(mItem40j)

                'Previous Link and Previous Link/Link History
                Dim mItem40jk As New DevComponents.DotNetBar.ButtonItem
                ' The plain Previous Link button; the combined button below shares its GlobalName.
                With mItem40jk
                    .ImageIndex = Buttons.ID_L_Previous
                    .GlobalName = "ID_L_Previous"
                    .Name = "ID_L_Previous"
                    .Text = "Previous Link"
                    .Tooltip = "Previous Links"
                    .Category = "Linking"
                End With
                DotNetBarManager1.Items.Add(mItem40jk)

                ' The combined Previous Link/Link History button. It reuses the GlobalName
                ' ID_L_Previous but has its own Name, ID_L_Prev_History, so a lookup by Name still
                ' tells the two apart.
                Dim mItem40jk1 As New DevComponents.DotNetBar.ButtonItem
                With mItem40jk1
                    ' Uses a literal image index rather than a Buttons member.
                    .ImageIndex = 38
                    .GlobalName = "ID_L_Previous"
                    .Name = "ID_L_Prev_History"
                    .Text = "Previous Link/Link History"
                    .Tooltip = "Previous Link/Link History"
                    .Category = "Linking"
                    ' Like Background Color, it gets a ControlContainerItem with no control
                    ' assigned in this method. Its popup type is ToolBar rather than Menu, so the
                    ' child opens as a toolbar-style popup.
                    Dim tmpCntCont As New DevComponents.DotNetBar.ControlContainerItem
                    .SubItems.Add(tmpCntCont)
                    .PopupType = ePopupType.ToolBar
                End With
                ' This is the last registration. Items added after this line and before the Catch
                ' are still covered by the error handler.
                DotNetBarManager1.Items.Add(mItem40jk1)

            Catch ex As Exception
                ' HandleError receives the exception and the method name. Whatever was registered
                ' before the failure stays in the collection, and no earlier Add is undone.
                HandleError(True, ex, "", "CreateToolbarTools")
            End Try

        End With
    End Sub
#End Region

End Class
