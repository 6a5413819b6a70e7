' A user control that lists the redline or link symbols of the channel set in GalriNexChannel and
' lets the user place, rename, delete and configure them. Setting the channel or SymbolMode asks
' the host for the current symbol file through GetFLConfig. GetSymbolsFromFile then walks the
' first/next symbol-name calls, renders each symbol into a large and a small bitmap, and fills the
' ListView. Dragging an item passes its name, scale, colour and rotation to a host drag-drop call,
' while clicks are raised as events. Image property setters reload only while symbols are shown,
' and mSuspendRefresh lets NotifyOfConfig apply several settings before one reload.
Imports DevComponents.DotNetBar
Imports System.ComponentModel

<Designer(GetType(ThisControlDesigner))> _
Partial Public Class FLSymbolControl
    Inherits System.Windows.Forms.UserControl

#Region " Events "
    ''' <summary>
    ''' Raised with the name of the symbol under the cursor on a left click; a click whose click
    ''' count is above one does not raise it.
    ''' </summary>
    Event SymbolClicked(ByVal sender As Object, ByVal SymbolName As String)
    ''' <summary>
    ''' Raised with the symbol name on a left double click and also by the Insert this Symbol menu
    ''' command, so both paths reach the same handler.
    ''' </summary>
    Event SymbolDoubleClicked(ByVal sender As Object, ByVal SymbolName As String)
    Public Event ConfigSelected(ByVal sender As Object)
    ''' <summary>
    ''' Raised on every left press over an item, including the press that starts a drag.
    ''' </summary>
    Public Event SymbolMouseDown(ByVal sender As Object, ByVal SymbolName As String)
#End Region 'Events

#Region " Enums "
    ''' <summary>
    ''' Selects the edge mSetOptionsPanelSizeLocation docks the settings bar to; None hides the bar
    ''' and leaves its dock as it was.
    ''' </summary>
    Public Enum SettingsLocation As Byte
        Top = 0
        Bottom = 1
        Right = 2
        Left = 3
        None = 4 'No settings bar
    End Enum
    ''' <summary>
    ''' Each value is the angle in degrees and is passed unchanged to the drag-drop calls; the
    ''' flyout lists them as combo entries 0 to 3 in this order.
    ''' </summary>
    Public Enum Rotation As Integer
        Degrees_0 = 0
        Degrees_90 = 90
        Degrees_180 = 180
        Degrees_270 = 270
    End Enum
    ''' <summary>
    ''' Chooses which family of calls is used: the Redline value selects the Red functions and the
    ''' redline symbol-file setting, any other value the Link ones.
    ''' </summary>
    Public Enum Symbol_Type As Byte
        Redline = 0
        Link = 1
        Both = Redline 'The host's name: lists and places the redline symbols
    End Enum
    ''' <summary>
    ''' Reflected in the flyout as the state of its two placement radio buttons.
    ''' </summary>
    Public Enum PlacementMode As Byte
        DrawBoundingBox = 0
        FixedSize = 1
    End Enum
    ''' <summary>
    ''' The numeric values are not sequential and are passed unchanged to DoDragDropLinkSymbol, so
    ''' renumbering a member changes what that call receives.
    ''' </summary>
    Public Enum FL_Link_Type As Byte
        Launch = 4
        Command = 6
        Internet = 7
        [Text] = 2
        Application = 3
        Image = 0
    End Enum
    ''' <summary>
    ''' Each member takes its value from the WinForms View enum, which lets ViewStyle convert
    ''' between the two with a plain CType in both directions.
    ''' </summary>
    Public Enum View_Styles As Byte
        LargeIcon = System.Windows.Forms.View.LargeIcon
        List = System.Windows.Forms.View.List
        Tile = System.Windows.Forms.View.Tile
        SmallIcon = System.Windows.Forms.View.SmallIcon
    End Enum
#End Region 'Enums 

#Region " Private Member Variables "
    ''' <summary>
    ''' Created in the Load handler and reused for every opening of the settings flyout, so it is
    ''' Nothing until the control has loaded.
    ''' </summary>
    Dim frmflyout As flyout
    Dim mAllowConfiguration As Boolean
    ''' <summary>
    ''' Channel every host call targets; mRefreshSymbols treats 0 as having no channel to ask for a
    ''' file.
    ''' </summary>
    Dim mChannel As Integer
    ''' <summary>
    ''' Colour reported by BackColor and applied to the list; the constructor starts it as red.
    ''' </summary>
    Dim mBackColor As System.Drawing.Color
    ''' <summary>
    ''' Path DebugOutput appends to; if it is unset, the first write fails, which turns debug mode
    ''' off.
    ''' </summary>
    Dim mDebugFile As String
    ''' <summary>
    ''' Path HandleError appends to; an empty or unset value skips logging, because VB compares
    ''' Nothing as equal to an empty string.
    ''' </summary>
    Dim mErrorLogFile As String
    Dim mForeColor As System.Drawing.Color
    Dim mInDebugMode As Boolean
    Dim mImageBackColor As System.Drawing.Color
    Dim mImageBorderColor As System.Drawing.Color
    Dim mImageForeColor As System.Drawing.Color
    ''' <summary>
    ''' Pixel size requested for each large symbol bitmap and used as the large image list size.
    ''' </summary>
    Dim mLargeImageSize As Size
    ''' <summary>
    ''' Small bitmap size before the one-pixel enlargement applied in GetSymbolsFromFile.
    ''' </summary>
    Dim mSmallImageSize As Size
    Dim mImageUseBackColorAsTransparency As Boolean
    Dim mImageUseOriginalSymbolColors As Boolean
    ''' <summary>
    ''' Link type sent to DoDragDropLinkSymbol when a symbol is dragged in link mode; it defaults to
    ''' Application.
    ''' </summary>
    Dim mGalriNexLinkType As FL_Link_Type
    Dim mFirstDebugOutput As Boolean = True
    Dim mLinkType As FL_Link_Type
    Dim mSettingsBarCaption As String = ""
    Dim mSettingsBarFont As Font
    Dim mSettingsBarHeight As Integer 'height of panel used for display of options
    Dim mSettingsBarLocation As SettingsLocation
    Dim mSettingsPanelBackColor1 As Color
    Dim mSettingsPanelBackColor2 As Color
    Dim mSymbolColorIndex As Integer 'Index of color to use for symbol placement (-1 for original colors)
    Dim mSymbolFile As String = ""
    Dim mSymbolOriginalColors As Boolean 'If true, then place symbol using original colors
    Dim mSymbolPlacementMode As PlacementMode
    Dim mSymbolRotation As Rotation
    ''' <summary>
    ''' Scale passed on drag. It is 0 until set; exactly 1 switches on the window-relative
    ''' auto-scaling in ListView1_ItemDrag, and the flyout shows 0 as 1.
    ''' </summary>
    Dim mSymbolScaleFactor As Double
    Dim mSuspendRefresh As Boolean 'True indicates that the control is not able to display symbols (i.e. no channel or symbol file)
    ''' <summary>
    ''' Set from the symbol count after each load; the image property setters reload only while it
    ''' is True.
    ''' </summary>
    Dim mSymbolsAreDisplayed As Boolean 'True if symbols are currenty being displayed in list
    Dim mCurrentMode As Symbol_Type 'Redline or Link symbols?
    ''' <summary>
    ''' Created in the constructor rather than by the designer, so its handlers are attached with
    ''' AddHandler.
    ''' </summary>
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    ''' <summary>
    ''' Settings bar that holds the caption, the arrow that opens the flyout, and the help button.
    ''' </summary>
    Friend WithEvents mpnlOptions As DevComponents.DotNetBar.PanelEx
    Dim mUseWindowsGlassForForms As Boolean = True
    ''' <summary>
    ''' Both image lists are cleared and resized on every load; item image indexes point into the
    ''' large list.
    ''' </summary>
    Dim mLargeImageList As ImageList
    Dim mSmallImageList As ImageList
    ''' <summary>
    ''' Both context menus are built on first use and registered once with mDotNetBarManager.
    ''' </summary>
    Dim mBaseContextMenu As ButtonItem
    Dim mItemContextMenu As ButtonItem
    ''' <summary>
    ''' Supplied by the constructor; if it is Nothing, the first right click fails into HandleError
    ''' when its menu is registered.
    ''' </summary>
    Dim mDotNetBarManager As DevComponents.DotNetBar.DotNetBarManager
    Dim mbtnHelp As DevComponents.DotNetBar.ButtonX
    Dim mSuperTooltip As SuperTooltip
    Dim mSymbolSortAphabetically As Boolean
    ''' <summary>
    ''' Inline rename editor, created on the first rename and hosted inside ListView1 so it shares
    ''' the list's coordinates.
    ''' </summary>
    Private WithEvents mtxtEdit As System.Windows.Forms.TextBox
#End Region 'Private Member Variables

#Region " Designer Code "
    ''' <summary>
    ''' Builds the settings bar, help button, tooltip and list in code and sets the defaults.
    ''' Nothing is fetched from the host here, so the list stays empty until a channel or mode is
    ''' set or RefreshSymbols is called.
    ''' </summary>
    Public Sub New(ByVal BarManager As DevComponents.DotNetBar.DotNetBarManager)
        MyBase.New()

        Try

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            ' Kept for registering the context menus when they are first shown.
            mDotNetBarManager = BarManager

            'Options panel
            mpnlOptions = New DevComponents.DotNetBar.PanelEx()
            ' Docked to the top here; mSetOptionsPanelSizeLocation moves it when
            ' SettingsBarLocation or SettingsBarHeight change.
            With mpnlOptions
                .CanvasColor = System.Drawing.SystemColors.Control
                .ColorSchemeStyle = eDotNetBarStyle.StyleManagerControlled
                .Dock = System.Windows.Forms.DockStyle.Top
                .Location = New System.Drawing.Point(0, 0)
                .Name = "mpnlOptions"
                .Size = New System.Drawing.Size(204, 17)
                .Style.Alignment = System.Drawing.StringAlignment.Center
                .Style.BackColor1.ColorSchemePart = eColorSchemePart.PanelBackground
                .Style.BackColor2.ColorSchemePart = eColorSchemePart.PanelBackground2
                .Style.Border = eBorderType.SingleLine
                .Style.BorderColor.ColorSchemePart = eColorSchemePart.PanelBorder
                .Style.ForeColor.ColorSchemePart = eColorSchemePart.PanelText
                .Style.GradientAngle = 90
                .TabIndex = 2
            End With
            ' MouseUp opens the flyout, Paint draws the caption and arrow, and Resize keeps the
            ' help button at the right edge.
            AddHandler mpnlOptions.MouseUp, AddressOf mpnlOptions_MouseUp
            AddHandler mpnlOptions.Paint, AddressOf mpnlOptions_Paint
            AddHandler mpnlOptions.Resize, AddressOf mpnlOptions_Resize

            'Help button
            mbtnHelp = New DevComponents.DotNetBar.ButtonX()
            With mbtnHelp
                .Top = 2
                .Width = 18
                .Height = 18
                .FocusOnLeftMouseButtonDown = False
                .Style = eDotNetBarStyle.StyleManagerControlled
                ' ImageList1 and pnlContainer come from InitializeComponent, which is why that
                ' call must run first.
                .Image = ImageList1.Images(0)
            End With
            AddHandler mbtnHelp.Click, AddressOf btnHelp_Click
            mpnlOptions.Controls.Add(mbtnHelp)

            'Tooltips
            mSuperTooltip = New SuperTooltip()
            ' The tooltip is shown and hidden by btnHelp_Click rather than on hover.
            With mSuperTooltip
                .PositionBelowControl = False
                .LicenseKey = "YOUR-DOTNETBAR-LICENSE-KEY"
                .HoverDelayMultiplier = 3
                .TooltipDuration = 20
            End With

            'Initialize member variables
            mAllowConfiguration = True
            mGalriNexLinkType = FL_Link_Type.Application
            mBackColor = System.Drawing.Color.Red
            mForeColor = System.Drawing.Color.SteelBlue
            mLargeImageSize = New System.Drawing.Size(35, 35)
            mSmallImageSize = New System.Drawing.Size(16, 16)
            mImageUseBackColorAsTransparency = True
            mImageUseOriginalSymbolColors = True
            mImageBackColor = System.Drawing.Color.AliceBlue
            ' An empty colour means no border around symbol images.
            mImageBorderColor = System.Drawing.Color.Empty
            mImageForeColor = System.Drawing.Color.Red
            mSettingsBarCaption = "Symbols"
            mSymbolRotation = Rotation.Degrees_0
            mSymbolOriginalColors = False
            ' Default colour index for link placement without original colours; the redline drag
            ' path sends -1 instead.
            mSymbolColorIndex = 2
            mSettingsBarHeight = 20
            mSettingsBarLocation = SettingsLocation.Top
            ' Bold copy of the panel's font; SettingsBarFont later replaces this field and the
            ' panel font together.
            mSettingsBarFont = New System.Drawing.Font(mpnlOptions.Font, FontStyle.Bold)
            ' These two gradient colours are not applied to the bar; they are copied to the flyout
            ' each time it opens.
            mSettingsPanelBackColor1 = System.Drawing.Color.FromArgb(221, 236, 254)
            mSettingsPanelBackColor2 = System.Drawing.Color.FromArgb(146, 182, 232)
            mSymbolSortAphabetically = True

            'Initialize image lists
            mLargeImageList = New ImageList
            ' Both lists start at 16 by 16; GetSymbolsFromFile resizes them to the configured
            ' sizes before adding images.
            With mLargeImageList
                .ColorDepth = ColorDepth.Depth8Bit
                .ImageSize = New System.Drawing.Size(16, 16)
                .TransparentColor = System.Drawing.Color.Transparent
            End With
            mSmallImageList = New ImageList
            With mSmallImageList
                .ColorDepth = ColorDepth.Depth8Bit
                .ImageSize = New System.Drawing.Size(16, 16)
                .TransparentColor = System.Drawing.Color.Transparent
            End With

            'Setup listview
            ListView1 = New ListView()
            With ListView1
                ' Sorting starts as None, so SymbolSortAphabetically reports False until it is
                ' set.
                .Sorting = SortOrder.None
                .BackColor = mBackColor
                .ForeColor = System.Drawing.Color.CornflowerBlue
                .ShowItemToolTips = False
                .HideSelection = False
                .SmallImageList = mSmallImageList
                .LargeImageList = mLargeImageList
                .View = System.Windows.Forms.View.List
                ' Tile cells are the large image plus 6 by 4 pixels here; LargeImageSize later
                ' recomputes them as the image plus 4 by 4.
                .TileSize = New Size(mLargeImageSize.Width + 6, mLargeImageSize.Height + 4)
                .Dock = System.Windows.Forms.DockStyle.Fill
                .UseCompatibleStateImageBehavior = False
                ' This later assignment wins, so item tooltips are on; Tile view depends on them
                ' because it blanks the item text.
                .ShowItemToolTips = True
            End With
            ' Handlers are attached with AddHandler because the list is created in code.
            AddHandler ListView1.ItemDrag, AddressOf ListView1_ItemDrag
            AddHandler ListView1.MouseClick, AddressOf ListView1_MouseClick
            AddHandler ListView1.MouseDoubleClick, AddressOf ListView1_MouseDoubleClick
            AddHandler ListView1.MouseDown, AddressOf ListView1_MouseDown
            AddHandler ListView1.MouseUp, AddressOf ListView1_MouseUp

            'Add controls to screen
            pnlContainer.Controls.Add(ListView1)
            pnlContainer.Controls.Add(mpnlOptions)

            'Determine if OS is 64 bit so that declares can be changed appropriately
            If IntPtr.Size = 8 Then
                Declare_APIs.Is64Bit = True
            End If

        Catch ex As Exception
            ' Errors during construction are reported and swallowed, so the control can exist with
            ' a partly built layout.
            HandleError(True, ex, "", "FLSymbolControl.New")
        End Try

    End Sub

#End Region 'Designer Code

#Region " Private Methods "
    ''' <summary>
    ''' Appends one line per call and opens and closes the file each time. OpenOrCreate followed by
    ''' a seek to the end makes it append, and lines are written as UTF-16. Any failure shows a
    ''' message and switches debug mode off, so later calls stay silent instead of repeating the
    ''' message.
    ''' </summary>
    Private Sub DebugOutput(ByVal OutputStr As String)
        'If in debug mode then output debug info to log file
        Try
            If mInDebugMode Then
                Dim fs As New System.IO.FileStream(Me.mDebugFile, System.IO.FileMode.OpenOrCreate)
                Dim w As New System.IO.StreamWriter(fs, System.Text.Encoding.Unicode)
                fs.Seek(0, IO.SeekOrigin.End)
                w.WriteLine(OutputStr)
                w.Close()
                fs.Close()
            End If
        Catch ex As Security.SecurityException
            MsgBox("No permission to write debug file!")
            Me.mInDebugMode = False
        Catch e2 As Exception
            MsgBox("Cannot write debug file!")
            Me.mInDebugMode = False
        End Try

    End Sub
    ''' <summary>
    ''' Asks the host for the colour with this index. On status 1, bufColor is split on commas into
    ''' three parts; for example "0,128,255" gives Color.FromArgb(0, 128, 255). Any other status or
    ''' part count leaves an empty Color. A non-numeric part raises, is reported, and also yields an
    ''' empty Color.
    ''' </summary>
    Private Function GetColorFromIndex(ByVal colorIndex As Integer) As Color
        'If able to find color index then generate color from it

        Dim bufColor As New Text.StringBuilder(20)
        Dim bufName As New Text.StringBuilder(50)
        Dim StringColor() As String
        Dim Col As Color

        Try
            If GetColorInfo(colorIndex, bufColor, bufName) = 1 Then
                StringColor = bufColor.ToString.Split(CChar(","))
                If StringColor.Length = 3 Then
                    Col = Color.FromArgb(CInt(StringColor(0)), CInt(StringColor(1)), CInt(StringColor(2)))
                End If
            End If
            Return Col
        Catch ex As Exception
            HandleError(True, ex, "", "FLSymbolControl.GetColorFromIndex")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the list from the host for the current channel and mode. The file name is stored
    ''' before the suspend check, so a suspended call still records which file to load, yet nothing
    ''' is redrawn. The name itself only reaches the debug log; enumeration uses mChannel and the
    ''' Red or Link calls chosen by mCurrentMode.
    ''' </summary>
    Private Sub GetSymbolsFromFile(ByVal SymbolFile As String)
        Me.mSymbolFile = SymbolFile

        If mSuspendRefresh Then
            Exit Sub
        End If

        Try

            Me.DebugOutput("In GetSymbolsFromFile, mSymbolFile = " & mSymbolFile)

            'Get colors
            Dim Symbol As String
            Dim SymbolName As New Text.StringBuilder(256)
            Dim ImageBitmap As IntPtr = IntPtr.Zero
            ' Colours are passed to the host as decimal "R,G,B" text; for example, pure red
            ' becomes "255,0,0".
            Dim BackColorStr As String = Me.mImageBackColor.R.ToString & "," & Me.mImageBackColor.G.ToString & "," & Me.mImageBackColor.B.ToString
            Dim ForeColorStr As String
            ' An empty foreground string keeps each symbol's own colours in the thumbnails.
            If mImageUseOriginalSymbolColors Then
                ForeColorStr = ""
            Else
                ForeColorStr = Me.mImageForeColor.R.ToString & "," & Me.mImageForeColor.G.ToString & "," & Me.mImageForeColor.B.ToString
            End If

            'Initialize
            Me.ListView1.Items.Clear()

            ' Items are cleared first so that none refers to a removed image, and images are
            ' cleared before the new size is set.
            Me.mLargeImageList.Images.Clear()
            mLargeImageList.ImageSize = Me.mLargeImageSize
            Me.mSmallImageList.Images.Clear()
            ' The small list is one pixel larger each way than SmallImageSize; for example, 16 by
            ' 16 gives 17 by 17.
            mSmallImageList.ImageSize = New Size(Me.mSmallImageSize.Width + 1, Me.mSmallImageSize.Height + 1)

            ' With transparency on, pixels in the image back colour become see-through; assigning
            ' Nothing to a Color gives Color.Empty, which turns this off.
            If mImageUseBackColorAsTransparency Then
                Me.mLargeImageList.TransparentColor = Me.mImageBackColor
                Me.mSmallImageList.TransparentColor = Me.mImageBackColor
            Else
                Me.mLargeImageList.TransparentColor = Nothing
                Me.mSmallImageList.TransparentColor = Nothing
            End If

            ' Symbol is reset to a 100-character null-filled string; the real name is read from
            ' SymbolName on each pass.
            Symbol = New String(Chr(0), 100)

            Dim Stat, NumSymbols, i As Integer

            ' mCurrentMode picks the redline or link calls here and in each bitmap request below.
            If Me.mCurrentMode = Symbol_Type.Redline Then
                ' The first-name call returns the symbol count and puts the first name in
                ' SymbolName; a count of -1 or 0 makes the loop below run zero times.
                NumSymbols = GetFirstRedSymbolName(Me.mChannel, SymbolName)
            Else
                NumSymbols = GetFirstLinkSymbolName(Me.mChannel, SymbolName)
            End If

            ' One pen is created when first needed and reused for every border at both sizes.
            Dim borderPen As System.Drawing.Pen = Nothing
            Dim rRect As System.Drawing.Rectangle = Nothing

            Me.DebugOutput("NumSymbols = " & NumSymbols.ToString)

            ' Each pass handles the name already in SymbolName and fetches the next one at the
            ' bottom, so the first/next pairing depends on this order.
            For i = 1 To NumSymbols

                Me.DebugOutput("Got Symbol: " & Symbol)

                Symbol = SymbolName.ToString

                ' An empty name skips both bitmaps but still advances to the next name.
                If Symbol <> "" Then
                    'Add Large Symbol
                    If Me.mCurrentMode = Symbol_Type.Redline Then
                        Stat = GetRedSymbolBitmap(Me.mChannel, Symbol, Me.mLargeImageSize.Width, Me.mLargeImageSize.Height, BackColorStr, ForeColorStr, ImageBitmap)
                    Else
                        Stat = GetLinkSymbolBitmap(Me.mChannel, Symbol, Me.mLargeImageSize.Width, Me.mLargeImageSize.Height, BackColorStr, ForeColorStr, ImageBitmap)
                    End If

                    ' Success means a status of 1 and a non-zero handle; when the large bitmap
                    ' fails, the symbol gets no list item.
                    If Stat = 1 AndAlso ImageBitmap <> IntPtr.Zero Then
                        Me.DebugOutput("Got bitmap for: " & Symbol)
                        ' FromHbitmap makes a managed copy, which is why the GDI handle can be
                        ' released with DeleteObject once the image is stored.
                        Dim symbolImage As System.Drawing.Image = System.Drawing.Image.FromHbitmap(ImageBitmap)
                        ' Color.Empty compares equal to Nothing, so the default border colour
                        ' draws no border.
                        If mImageBorderColor <> Nothing Then
                            Me.DebugOutput("mImageBorderColor = " & Me.mImageBorderColor.ToString)

                            If borderPen Is Nothing Then
                                borderPen = New System.Drawing.Pen(Me.mImageBorderColor)
                            End If
                            ' The rectangle stops one pixel short of the image size so its right
                            ' and bottom edges land inside the image; a 35 by 35 image gives a
                            ' rectangle at 0,0 with width and height 34.
                            rRect = New System.Drawing.Rectangle(0, 0, symbolImage.Width - 1, symbolImage.Height - 1)
                            System.Drawing.Graphics.FromImage(symbolImage).DrawRectangle(borderPen, rRect)
                        End If
                        Me.mLargeImageList.Images.Add(symbolImage)
                        Dim Item As ListViewItem

                        ' The image just added is the last in the large list, so Count - 1 is its
                        ' index; item and image line up only because they are added together.
                        Item = Me.ListView1.Items.Add(Symbol, Me.mLargeImageList.Images.Count - 1)
                        ' Item.Name holds the symbol name that every event, rename and delete
                        ' uses, while Text may be blanked by Tile view.
                        Item.Name = Symbol
                        Item.ToolTipText = Symbol

                        DeleteObject(ImageBitmap)
                    End If

                    'Add Small Symbol
                    If Me.mCurrentMode = Symbol_Type.Redline Then
                        ' The redline small request is one pixel larger each way, matching the
                        ' small image list size; the link request uses the configured size.
                        Stat = GetRedSymbolBitmap(Me.mChannel, Symbol, Me.mSmallImageSize.Width + 1, Me.mSmallImageSize.Height + 1, BackColorStr, ForeColorStr, ImageBitmap)
                    Else
                        Stat = GetLinkSymbolBitmap(Me.mChannel, Symbol, Me.mSmallImageSize.Width, Me.mSmallImageSize.Height, BackColorStr, ForeColorStr, ImageBitmap)
                    End If

                    If Stat = 1 AndAlso ImageBitmap <> IntPtr.Zero Then
                        Me.DebugOutput("Got bitmap for: " & Symbol)
                        Dim symbolImage As System.Drawing.Image = System.Drawing.Image.FromHbitmap(ImageBitmap)
                        If mImageBorderColor <> Nothing Then
                            Me.DebugOutput("mImageBorderColor = " & Me.mImageBorderColor.ToString)
                            If borderPen Is Nothing Then
                                borderPen = New System.Drawing.Pen(Me.mImageBorderColor)
                            End If
                            rRect = New System.Drawing.Rectangle(0, 0, symbolImage.Width - 1, symbolImage.Height - 1)

                            System.Drawing.Graphics.FromImage(symbolImage).DrawRectangle(borderPen, rRect)
                        End If
                        ' Small images are stored under the symbol name as their key, while items
                        ' refer to images by index.
                        Me.mSmallImageList.Images.Add(Symbol, symbolImage)
                        DeleteObject(ImageBitmap)
                    End If
                End If
                Symbol = New String(Chr(0), 100)
                If Me.mCurrentMode = Symbol_Type.Redline Then
                    ' The number of passes is fixed by the first count, not by the status of this
                    ' call.
                    Stat = GetNextRedSymbolName(Me.mChannel, SymbolName)
                Else
                    Stat = GetNextLinkSymbolName(Me.mChannel, SymbolName)
                End If
            Next i

            ' A count of -1 or 0 means no symbols, which also keeps the property setters from
            ' triggering reloads.
            If NumSymbols = -1 Then
                Me.mSymbolsAreDisplayed = False
            ElseIf NumSymbols = 0 Then
                Me.mSymbolsAreDisplayed = False
            Else
                Me.mSymbolsAreDisplayed = True
            End If

            Me.ListView1.Refresh()
            Me.DebugOutput("finished GetSymbolsFromFile")

        Catch ex As Exception
            HandleError(True, ex, "", "FLSymbolControl.GetSymbolsFromFile")
        End Try
    End Sub

    ''' <summary>
    ''' Reports an error, optionally in a message box, and appends an entry to ErrorLogFile. In
    ''' debug mode the box shows the full exception text; otherwise ErrorStr is preferred, with the
    ''' exception message as fallback. An entry holds the date and time, the procedure and the error
    ''' text, plus the full exception text on a second line when an exception is given.
    ''' </summary>
    Public Sub HandleError(ByVal DisplayMsg As Boolean, ByVal exObj As Exception, Optional ByVal ErrorStr As String = "", Optional ByVal Procedure As String = "")
        'Handles error notification
        Dim MsgErrorStr As String, WriteError, FullErrorStr As String
        WriteError = ""
        MsgErrorStr = ""
        If DisplayMsg Then

            'Notification
            If Me.mInDebugMode Then
                If Not exObj Is Nothing Then
                    MsgErrorStr = exObj.ToString
                Else
                    MsgErrorStr = ErrorStr
                End If
            Else
                If ErrorStr <> "" Then
                    MsgErrorStr = ErrorStr
                ElseIf exObj IsNot Nothing Then
                    MsgErrorStr = exObj.Message
                End If
            End If
            MsgBox(MsgErrorStr)
        End If

        Try
            ' Logging is skipped when no log file is set, even after a message has been shown.
            If Me.mErrorLogFile = "" Then Exit Sub


            'Log Error
            Dim w As System.IO.StreamWriter
            Dim fs As System.IO.FileStream
            ' Append positions at the end of an existing file; Create starts a new one.
            If System.IO.File.Exists(Me.mErrorLogFile) Then
                fs = New System.IO.FileStream(Me.mErrorLogFile, System.IO.FileMode.Append)
            Else
                fs = New System.IO.FileStream(Me.mErrorLogFile, System.IO.FileMode.Create)
            End If

            ' Once the log passes 200000 bytes it is deleted and started again; failures during
            ' this step are ignored here.
            If fs.Length > 200000 Then
                Try
                    fs.Close()
                    System.IO.File.Delete(Me.mErrorLogFile)
                    fs = New System.IO.FileStream(Me.mErrorLogFile, System.IO.FileMode.Create)
                Catch
                End Try
            End If

            ' For example: the date and time, then " Procedure: FLSymbolControl.RefreshSymbols
            ' Error: " with the message, and a " Debug: " line holding the exception text.
            FullErrorStr = Now.ToShortDateString & " " & Now.ToShortTimeString
            If Not Procedure = "" Then FullErrorStr += " Procedure: " & Procedure
            If ErrorStr <> "" Then
                WriteError = ErrorStr
                FullErrorStr += " Error: " & ErrorStr
            ElseIf Not exObj Is Nothing Then
                FullErrorStr += " Error: " & exObj.Message
                WriteError = exObj.Message
            End If
            If Not exObj Is Nothing Then
                FullErrorStr += vbCrLf & " Debug: " & exObj.ToString
            End If
            FullErrorStr += vbCrLf
            w = New System.IO.StreamWriter(fs, System.Text.Encoding.Unicode)
            fs.Seek(0, IO.SeekOrigin.End)
            w.WriteLine(FullErrorStr)
            w.Close()
            fs.Close()
            ' In debug mode the short error text also goes to the debug log with an "Error: "
            ' prefix.
            If mInDebugMode Then
                If ErrorStr <> "" Then
                    WriteError = "Error: " & ErrorStr
                ElseIf Not exObj Is Nothing Then
                    WriteError = "Error: " & exObj.Message
                End If
                DebugOutput(WriteError)
            End If
        Catch ex As Security.SecurityException
            ' Failures while logging are shown in a box and not rethrown.
            MsgBox("No permission to write to log file!")
        Catch ex2 As Exception
            MsgBox(ex2.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' A known symbol file is reloaded directly; otherwise a channel above 0 first asks the host
    ''' for its file. With no file and channel 0, nothing happens and the current list stays.
    ''' </summary>
    Private Sub mRefreshSymbols()
        'Handles refreshing symbols in the control on the display

        Try
            Me.DebugOutput("In mRefreshSymbols: mSymbolFile = " & mSymbolFile & ", Channel = " & mChannel.ToString)

            If Me.mSymbolFile <> "" Then
                Me.GetSymbolsFromFile(mSymbolFile)
            ElseIf mChannel > 0 Then
                Dim NewSymbolFile As String = ""
                NewSymbolFile = Me.GetNewSymbolFile()
                If NewSymbolFile <> "" Then
                    Me.GetSymbolsFromFile(NewSymbolFile)
                End If
            End If

            Me.DebugOutput("finished mRefreshSymbols")

        Catch ex As Exception
            HandleError(True, ex, "", "FLSymbolControl.mRefreshSymbols")
        End Try
    End Sub
    ''' <summary>
    ''' For Top and Bottom, mSettingsBarHeight is the bar's height; for Left and Right the same
    ''' value becomes its width. None only hides the bar and keeps its previous dock.
    ''' </summary>
    Private Sub mSetOptionsPanelSizeLocation()
        'Handles setting the size and location of the option panel
        Try
            Me.mpnlOptions.Visible = (Me.mSettingsBarLocation <> SettingsLocation.None)
            Select Case Me.mSettingsBarLocation
                Case SettingsLocation.Bottom
                    Me.mpnlOptions.Dock = System.Windows.Forms.DockStyle.Bottom
                    Me.mpnlOptions.Height = Me.mSettingsBarHeight
                Case SettingsLocation.Top
                    Me.mpnlOptions.Dock = System.Windows.Forms.DockStyle.Top
                    Me.mpnlOptions.Height = Me.mSettingsBarHeight
                Case SettingsLocation.Right
                    Me.mpnlOptions.Dock = System.Windows.Forms.DockStyle.Right
                    Me.mpnlOptions.Width = Me.mSettingsBarHeight
                Case SettingsLocation.Left
                    Me.mpnlOptions.Dock = System.Windows.Forms.DockStyle.Left
                    Me.mpnlOptions.Width = Me.mSettingsBarHeight
            End Select
        Catch ex As Exception
            Me.HandleError(True, ex, "", "FLSymbolControl.mSetOptionsPanelSizeLocation")
        End Try

    End Sub
    ''' <summary>
    ''' Builds the background menu on first call, then pops it up at the current mouse position;
    ''' PopupShowing enables or disables its items each time it opens.
    ''' </summary>
    Private Sub ShowBaseContextMenu()
        Try
            'Returns the location in screen coordinates of the graphics project element specified by x,y within the specified window.
            Dim Pt As System.Drawing.Point

            If mBaseContextMenu Is Nothing Then
                mBaseContextMenu = New ButtonItem
                With mBaseContextMenu
                    .Style = eDotNetBarStyle.StyleManagerControlled
                    .AutoExpandOnClick = True
                End With
                AddHandler mBaseContextMenu.PopupShowing, AddressOf mBaseContextMenu_PopupShowing

                Dim Item As New ButtonItem
                Item.Name = "cmSymbolConfig"
                Item.Text = "Configure Display"
                AddHandler Item.Click, AddressOf SymbolConfigMenu_Clicked
                mBaseContextMenu.SubItems.Add(Item)
                Item = New ButtonItem
                Item.Name = "cmSymbolCreate"
                Item.Text = "Create a Symbol"
                AddHandler Item.Click, AddressOf SymbolCreateMenu_Clicked
                mBaseContextMenu.SubItems.Add(Item)

                'Register popup
                Me.mDotNetBarManager.RegisterPopup(mBaseContextMenu)
            End If

            Pt = Windows.Forms.Cursor.Position
            mBaseContextMenu.PopupMenu(Pt)

        Catch ex As Exception
            Me.HandleError(True, ex, "", "FLSymbolControl.ShowBaseCommentContextMenu")
        End Try
    End Sub
    ''' <summary>
    ''' The suspend check runs last, so when refresh is not suspended Create is enabled even without
    ''' a symbol file; when suspended, both items are off.
    ''' </summary>
    Private Sub mBaseContextMenu_PopupShowing(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If Me.mSymbolFile = "" Then
                mBaseContextMenu.SubItems.Item("cmSymbolCreate").Enabled = False
            Else
                mBaseContextMenu.SubItems.Item("cmSymbolCreate").Enabled = True
            End If

            If Me.mSuspendRefresh Then
                mBaseContextMenu.SubItems.Item("cmSymbolConfig").Enabled = False
                mBaseContextMenu.SubItems.Item("cmSymbolCreate").Enabled = False
            Else
                mBaseContextMenu.SubItems.Item("cmSymbolConfig").Enabled = True
                mBaseContextMenu.SubItems.Item("cmSymbolCreate").Enabled = True
            End If

        Catch ex As Exception
            Me.HandleError(True, ex, "", "FLSymbolControl.mBaseContextMenu_PopupShowing")
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern as ShowBaseContextMenu for a right click over a symbol: three per-symbol
    ''' commands, then a separate group repeating Configure and Create under names ending in 2,
    ''' which PopupShowing uses to look them up.
    ''' </summary>
    Private Sub ShowItemContextMenu()
        Try
            'Returns the location in screen coordinates of the graphics project element specified by x,y within the specified window.
            Dim Pt As System.Drawing.Point

            If mItemContextMenu Is Nothing Then
                mItemContextMenu = New ButtonItem
                With mItemContextMenu
                    .Style = eDotNetBarStyle.StyleManagerControlled
                    .AutoExpandOnClick = True
                End With
                AddHandler mItemContextMenu.PopupShowing, AddressOf mItemContextMenu_PopupShowing

                Dim Item As New ButtonItem
                Item.Name = "cmSymbolInsert"
                Item.Text = "Insert this Symbol"
                AddHandler Item.Click, AddressOf SymbolInsertMenu_Clicked
                mItemContextMenu.SubItems.Add(Item)
                Item = New ButtonItem
                Item.Name = "cmSymbolRename"
                Item.Text = "Rename this Symbol"
                AddHandler Item.Click, AddressOf SymbolRenameMenu_Clicked
                mItemContextMenu.SubItems.Add(Item)
                Item = New ButtonItem
                Item.Name = "cmSymbolDelete"
                Item.Text = "Delete this Symbol"
                AddHandler Item.Click, AddressOf SymbolDeleteMenu_Clicked
                mItemContextMenu.SubItems.Add(Item)
                Item = New ButtonItem
                Item.BeginGroup = True
                Item.Name = "cmSymbolConfig2"
                Item.Text = "Configure Display"
                AddHandler Item.Click, AddressOf SymbolConfigMenu_Clicked
                mItemContextMenu.SubItems.Add(Item)
                Item = New ButtonItem
                Item.Name = "cmSymbolCreate2"
                Item.Text = "Create a Symbol"
                Item.Tooltip = "Create a Symbol from Redline entities"
                AddHandler Item.Click, AddressOf SymbolCreateMenu_Clicked
                mItemContextMenu.SubItems.Add(Item)

                'Register popup
                Me.mDotNetBarManager.RegisterPopup(mItemContextMenu)
            End If

            Pt = Windows.Forms.Cursor.Position
            mItemContextMenu.PopupMenu(Pt)

        Catch ex As Exception
            Me.HandleError(True, ex, "", "FLSymbolControl.ShowBaseContextMenu")
        End Try
    End Sub

    Private Sub mItemContextMenu_PopupShowing(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            'Disable items until a symbol is selected!
            mItemContextMenu.SubItems.Item("cmSymbolInsert").Enabled = False
            mItemContextMenu.SubItems.Item("cmSymbolRename").Enabled = False
            mItemContextMenu.SubItems.Item("cmSymbolDelete").Enabled = False
            ' Exactly one selected item is required; with several selected, the per-symbol
            ' commands stay disabled.
            If Me.ListView1.SelectedItems.Count = 1 Then
                mItemContextMenu.SubItems.Item("cmSymbolInsert").Enabled = True
                mItemContextMenu.SubItems.Item("cmSymbolRename").Enabled = True
                mItemContextMenu.SubItems.Item("cmSymbolDelete").Enabled = True
            End If
            If Me.mSuspendRefresh Then
                mItemContextMenu.SubItems.Item("cmSymbolConfig2").Enabled = False
                mItemContextMenu.SubItems.Item("cmSymbolCreate2").Enabled = False
            Else
                mItemContextMenu.SubItems.Item("cmSymbolConfig2").Enabled = True
                mItemContextMenu.SubItems.Item("cmSymbolCreate2").Enabled = True
            End If
        Catch ex As Exception
            Me.HandleError(True, ex, "", "FLSymbolControl.mBaseContextMenu_PopupShowing")
        End Try
    End Sub
    ''' <summary>
    ''' Reuses the double-click event, so the host handles a menu insert the same way as a double
    ''' click.
    ''' </summary>
    Private Sub SymbolInsertMenu_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        'Raise event specifying symbol to be inserted into project
        Dim Item As ListViewItem
        ' Does nothing unless exactly one item is selected.
        If Me.ListView1.SelectedItems.Count <> 1 Then Exit Sub
        Item = Me.ListView1.SelectedItems.Item(0)
        RaiseEvent SymbolDoubleClicked(Me, Item.Name)
    End Sub
    ''' <summary>
    ''' Opens an inline editor over the selected item. The text box is created once and placed
    ''' inside the list, so item bounds from GetBounds can be used directly as its position. Its Tag
    ''' carries the item, which tells ChangeSymbolName which symbol to rename. With no selection,
    ''' SelectedItems.Item(0) throws and the error is reported.
    ''' </summary>
    Private Sub SymbolRenameMenu_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        'Handles renaming symbol
        Dim rRect As New System.Drawing.Rectangle

        Try
            Dim Item As ListViewItem

            Item = Me.ListView1.SelectedItems.Item(0)
            'Create text box editor if necessary
            If Me.mtxtEdit Is Nothing Then
                Me.mtxtEdit = New System.Windows.Forms.TextBox
                With Me.mtxtEdit
                    .Width = 50
                    .Height = 16
                    .Visible = False
                End With
                AddHandler Me.mtxtEdit.LostFocus, AddressOf mtxtEdit_LostFocus
                AddHandler Me.mtxtEdit.KeyUp, AddressOf mtxtEdit_KeyUp
                Me.ListView1.Controls.Add(Me.mtxtEdit)
            End If

            'Display control
            rRect = Me.ListView1.SelectedItems(0).GetBounds(ItemBoundsPortion.Entire)
            ' Comparing with Nothing tests for an empty rectangle; the box sits along the bottom
            ' of the item's bounds and spans its width.
            If Not (rRect = Nothing) Then
                With mtxtEdit
                    .Left = rRect.Left
                    .Top = rRect.Bottom - .Height
                    .Width = rRect.Width
                    .Text = Item.Name
                    .Tag = Item
                    .Visible = True
                    .Focus()
                End With
            End If

        Catch ex As Exception
            Me.HandleError(True, ex, "", "FLSymbolControl.SymbolRenameMenu_Clicked")
        End Try
    End Sub
    ''' <summary>
    ''' Commits the inline edit. The box is hidden first, and a rename runs only for a non-empty
    ''' name that differs from the item's, so an unchanged or cleared name just closes the editor.
    ''' On success Item.Name is updated before the reload, which makes a second call for the same
    ''' edit do nothing. The list also reloads after a failed rename.
    ''' </summary>
    Private Sub ChangeSymbolName()
        Dim Item As ListViewItem
        Item = CType(mtxtEdit.Tag, ListViewItem)

        mtxtEdit.Visible = False
        Try       'Change symbol name
            If Item IsNot Nothing AndAlso (mtxtEdit.Text <> "" And mtxtEdit.Text <> Item.Name) Then
                Dim Stat As Integer
                If mCurrentMode = Symbol_Type.Redline Then
                    ' The new name is passed first and the current name second.
                    Stat = RenameRedSymbolInFile(mChannel, mtxtEdit.Text, Item.Name)
                Else
                    Stat = RenameLinkSymbolInFile(mChannel, mtxtEdit.Text, Item.Name)
                End If
                If Stat = 1 Then
                    Item.Name = mtxtEdit.Text
                    Me.mRefreshSymbols()
                Else
                    HandleError(True, Nothing, "RenameSymbolInFile failed: " & Stat.ToString, "RedlineEntityControl.mtxtEditChangeCommentName")
                    Me.mRefreshSymbols()
                End If
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "FLSymbolControl.ChangeSymbolName")
        End Try
    End Sub
    ''' <summary>
    ''' Leaving the box commits the edit, as does pressing Enter in mtxtEdit_KeyUp.
    ''' </summary>
    Private Sub mtxtEdit_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.ChangeSymbolName()
    End Sub
    Private Sub mtxtEdit_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        'Handles changing name when enter is pressed
        If e.KeyCode = Keys.Enter Then
            Me.ChangeSymbolName()
        End If
    End Sub
    ''' <summary>
    ''' Deletes the single selected symbol after a Yes/No confirmation. The result of the delete
    ''' call is not read; the reload afterwards shows whether the symbol is gone.
    ''' </summary>
    Private Sub SymbolDeleteMenu_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        'Handles deleting a symbol
        Try
            Dim Item As ListViewItem
            If Me.ListView1.SelectedItems.Count <> 1 Then Exit Sub
            If MsgBox("Are you sure you wish to delete this symbol from the symbol file?", MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "Delete Symbol from Symbol File") = MsgBoxResult.No Then
                Exit Sub
            End If

            'Delete symbol
            Item = Me.ListView1.SelectedItems.Item(0)
            If Me.mCurrentMode = Symbol_Type.Redline Then
                DeleteRedSymbolFromFile(mChannel, Item.Name)
            Else
                DeleteLinkSymbolFromFile(mChannel, Item.Name)
            End If

            'Refresh Symbols
            Me.mRefreshSymbols()

        Catch ex As Exception
            HandleError(True, ex, "", "RedlineEntityControl.SymbolDeleteMenu_Clicked")
        End Try
    End Sub
    Private Sub SymbolConfigMenu_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        'Handle selection of the configure symbol command
        Me.NotifyOfConfig()
    End Sub
    ''' <summary>
    ''' Passes creation to the host as a command on the current channel; the list is not reloaded
    ''' here.
    ''' </summary>
    Private Sub SymbolCreateMenu_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        'Handle selection of the create symbol command
        SendFLCommand(Me.mChannel, 211, 0)
    End Sub

#End Region 'Private Methods

#Region " Event Handlers "

    ''' <summary>
    ''' The flyout is created here rather than in the constructor, and mpnlOptions_MouseUp relies on
    ''' it existing.
    ''' </summary>
    Private Sub FLSymbolControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        frmflyout = New flyout(Me)

    End Sub
    ''' <summary>
    ''' Starts placement of the dragged symbol with a scale, colour and rotation built from the
    ''' placement settings; the host call receives the symbol name, not ListView drag data.
    ''' </summary>
    Private Sub ListView1_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs)
        Try
            Dim i As ListViewItem
            i = CType(e.Item, ListViewItem)
            Dim FLSymbolScaleFactor As Double = Me.mSymbolScaleFactor
            Dim FLSymbolColor As String

            'Determine scale factor based on size
            If mSymbolScaleFactor = 1 Then
                Dim FLSymbolSizex, FLSymbolSizey As Double
                Dim FLswx, FLswy, FLew, FLeh As Double
                ' The size query uses the redline function in both modes, and the scale changes
                ' only when both the size and the window coordinates come back with status 1.
                If GetRedSymbolSize(mChannel, i.Name, "", FLSymbolSizex, FLSymbolSizey) = 1 Then
                    If GetWindowCoords(mChannel, FLswx, FLswy, FLew, FLeh) = 1 Then
                        ' The window extent runs from FLswx and FLswy to FLew and FLeh, taken as
                        ' absolute differences whatever their order.
                        Dim windHeight As Double = Math.Abs(FLeh - FLswy)
                        Dim windWidth As Double = Math.Abs(FLew - FLswx)
                        ' A symbol smaller than 3% of the window in either direction is scaled up
                        ' to 3%. A symbol taller than 80% is scaled down to 80%. The scale comes
                        ' from whichever dimension differs more from the window. For example, with
                        ' windHeight 1000, windWidth 800, FLSymbolSizey 10 and FLSymbolSizex 20,
                        ' |10-1000| = 990 beats |20-800| = 780, so the factor is 30 / 10 = 3.
                        If FLSymbolSizey < (windHeight * 0.03) Or FLSymbolSizex < (windWidth * 0.03) Then
                            If Math.Abs(FLSymbolSizey - windHeight) > Math.Abs(FLSymbolSizex - windWidth) Then
                                FLSymbolScaleFactor = (windHeight * 0.03) / FLSymbolSizey
                            Else
                                FLSymbolScaleFactor = (windWidth * 0.03) / FLSymbolSizex
                            End If
                        ElseIf FLSymbolSizey > (windHeight * 0.8) Then
                            If Math.Abs(FLSymbolSizey - windHeight) > Math.Abs(FLSymbolSizex - windWidth) Then
                                FLSymbolScaleFactor = (windHeight * 0.8) / FLSymbolSizey
                            Else
                                FLSymbolScaleFactor = (windWidth * 0.8) / FLSymbolSizex
                            End If
                        End If
                    End If
                End If
            End If

            'Determine symbol color
            If mSymbolOriginalColors Then
                'Using original colors, so do not change them
                FLSymbolColor = ""
            Else
                ' Without original colours, redline placement always sends "-1" while link
                ' placement sends mSymbolColorIndex as text; with original colours both send an
                ' empty string.
                If Me.mCurrentMode = Symbol_Type.Redline Then
                    FLSymbolColor = "-1"
                Else
                    FLSymbolColor = CStr(mSymbolColorIndex)
                End If
            End If

            'Place symbol
            If mCurrentMode = Symbol_Type.Redline Then
                ' mSymbolRotation is passed as its degree value; the link call also receives the
                ' symbol name a second time.
                DoDragDropRedSymbol(mChannel, "", i.Name, FLSymbolScaleFactor, FLSymbolColor, mSymbolRotation, 0)
            Else
                DoDragDropLinkSymbol(mChannel, mGalriNexLinkType, i.Name, FLSymbolScaleFactor, FLSymbolColor, mSymbolRotation, i.Name, 0)
            End If

        Catch ex As Exception
            HandleError(True, ex, "", "FLSymbolControl.ListView1_ItemDrag")
        End Try

    End Sub
    Private Sub ListView1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        'Handle single click of symbol
        'Could be dragging drag drop!
        Try

            'Single click
            If e.Button = Windows.Forms.MouseButtons.Left Then
                'Do nothing if more than one clickis detected
                If e.Clicks > 1 Then
                    Exit Sub
                End If

                Dim item As ListViewItem
                ' GetItemAt takes list client coordinates, which MouseEventArgs already provides;
                ' a click on empty space raises nothing.
                item = ListView1.GetItemAt(e.X, e.Y)
                If Not item Is Nothing Then
                    RaiseEvent SymbolClicked(Me, item.Name)
                End If
            End If

        Catch ex As Exception
            Me.HandleError(True, ex, "", "FLSymbolControl.ListView1_MouseClick")
        End Try

    End Sub
    Private Sub ListView1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        'Handle double click of symbol
        Try
            'Double click
            If e.Button = Windows.Forms.MouseButtons.Left Then
                Dim Item As ListViewItem
                Item = ListView1.GetItemAt(e.X, e.Y)
                If Not Item Is Nothing Then
                    RaiseEvent SymbolDoubleClicked(Me, Item.Name)
                End If
            End If

        Catch ex As Exception
            Me.HandleError(True, ex, "", "FLSymbolControl.ListView1_MouseDoubleClick")
        End Try
    End Sub
    Private Sub ListView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim Item As ListViewItem

            Item = ListView1.GetItemAt(e.X, e.Y)
            If Not Item Is Nothing Then
                RaiseEvent SymbolMouseDown(Me, Item.Name)
            End If
        End If

    End Sub
    ''' <summary>
    ''' On right button release, a hit test chooses the menu: empty space gets the base menu and an
    ''' item gets the item menu. The selection the list already holds decides what the item menu
    ''' enables.
    ''' </summary>
    Private Sub ListView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Right Then
            'Handles right click to show symbol control options
            If ListView1.GetItemAt(e.X, e.Y) Is Nothing Then
                Me.ShowBaseContextMenu()
            Else
                Me.ShowItemContextMenu()
            End If

            Exit Sub
        End If

    End Sub

    'flyout settings
    Private Sub mpnlOptions_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Only left clicks with X below 35 react; such a click while the flyout is visible hides
        ' it instead of opening it.
        Try
            Select Case e.Button
                Case Windows.Forms.MouseButtons.Left
                    If e.X < 35 Then
                        If frmflyout.Visible = False Then
                            ' ttlRect is the top-level window's client area and pnlRect the
                            ' container, both on screen; the gaps between them decide which side
                            ' has more room.
                            Dim ttlRect As System.Drawing.Rectangle = Me.TopLevelControl.RectangleToScreen(Me.TopLevelControl.ClientRectangle)
                            Dim pnlRect As System.Drawing.Rectangle = Me.pnlContainer.RectangleToScreen(Me.pnlContainer.Bounds)

                            frmflyout.BackColor1 = Me.mSettingsPanelBackColor1
                            frmflyout.BackColor2 = Me.mSettingsPanelBackColor2
                            Select Case Me.mpnlOptions.Dock
                                Case System.Windows.Forms.DockStyle.Top
                                    ' Docked to the top, the flyout opens just below the bar. If
                                    ' it is wider than the container, it is right-aligned with the
                                    ' bar, growing leftward, when the gap on the right is smaller
                                    ' than on the left; for example, 50 pixels right against 300
                                    ' left. Otherwise it is left-aligned.
                                    If frmflyout.Width > Me.pnlContainer.Width Then
                                        If ttlRect.Right - pnlRect.Right < pnlRect.Left - ttlRect.Left Then
                                            frmflyout.Location = Me.pnlContainer.PointToScreen(New Point(Me.mpnlOptions.Right - frmflyout.Width, Me.mpnlOptions.Top + mpnlOptions.Height))
                                        Else
                                            frmflyout.Location = Me.pnlContainer.PointToScreen(New Point(Me.mpnlOptions.Left, Me.mpnlOptions.Top + mpnlOptions.Height))
                                        End If
                                    Else
                                        frmflyout.Location = Me.pnlContainer.PointToScreen(New Point(Me.mpnlOptions.Left, Me.mpnlOptions.Top + mpnlOptions.Height))
                                    End If
                                ' Docked to the bottom, the same choice applies but the flyout
                                ' sits above the bar.
                                Case System.Windows.Forms.DockStyle.Bottom
                                    If frmflyout.Width > Me.pnlContainer.Width Then
                                        If ttlRect.Right - pnlRect.Right < pnlRect.Left - ttlRect.Left Then
                                            frmflyout.Location = Me.pnlContainer.PointToScreen(New Point(Me.mpnlOptions.Right - frmflyout.Width, Me.mpnlOptions.Top - frmflyout.Height))
                                        Else
                                            frmflyout.Location = Me.pnlContainer.PointToScreen(New Point(Me.mpnlOptions.Left, Me.mpnlOptions.Top - frmflyout.Height))
                                        End If
                                    Else
                                        frmflyout.Location = Me.pnlContainer.PointToScreen(New Point(Me.mpnlOptions.Left, Me.mpnlOptions.Top - frmflyout.Height))
                                    End If
                                ' Docked to the left, the flyout opens to the bar's right. If it
                                ' is taller than the container, it is top-aligned when there is
                                ' more room below than above, and otherwise bottom-aligned with
                                ' the bar.
                                Case System.Windows.Forms.DockStyle.Left
                                    If frmflyout.Height > Me.pnlContainer.Height Then
                                        If ttlRect.Bottom - pnlRect.Bottom > pnlRect.Top - ttlRect.Top Then
                                            frmflyout.Location = Me.pnlContainer.PointToScreen(New Point(Me.mpnlOptions.Left + Me.mpnlOptions.Width, Me.mpnlOptions.Top))
                                        Else
                                            frmflyout.Location = Me.pnlContainer.PointToScreen(New Point(Me.mpnlOptions.Left + Me.mpnlOptions.Width, Me.mpnlOptions.Top + Me.mpnlOptions.Height - frmflyout.Height))
                                        End If
                                    Else
                                        frmflyout.Location = Me.pnlContainer.PointToScreen(New Point(Me.mpnlOptions.Left + Me.mpnlOptions.Width, Me.mpnlOptions.Top))
                                    End If
                                ' Docked to the right, the same vertical choice applies, with the
                                ' flyout to the bar's left.
                                Case System.Windows.Forms.DockStyle.Right
                                    If frmflyout.Height > Me.pnlContainer.Height Then
                                        If ttlRect.Bottom - pnlRect.Bottom > pnlRect.Top - ttlRect.Top Then
                                            frmflyout.Location = Me.pnlContainer.PointToScreen(New Point(Me.mpnlOptions.Left - frmflyout.Width, Me.mpnlOptions.Top))
                                        Else
                                            frmflyout.Location = Me.pnlContainer.PointToScreen(New Point(Me.mpnlOptions.Left - frmflyout.Width, Me.mpnlOptions.Top + Me.mpnlOptions.Height - frmflyout.Height))
                                        End If
                                    Else
                                        frmflyout.Location = Me.pnlContainer.PointToScreen(New Point(Me.mpnlOptions.Left - frmflyout.Width, Me.mpnlOptions.Top))
                                    End If
                            End Select
                            ' Rotation maps to combo indexes 0 to 3 in degree order.
                            Select Case mSymbolRotation
                                Case Rotation.Degrees_0
                                    frmflyout.cboRotation.SelectedIndex = 0
                                Case Rotation.Degrees_90
                                    frmflyout.cboRotation.SelectedIndex = 1
                                Case Rotation.Degrees_180
                                    frmflyout.cboRotation.SelectedIndex = 2
                                Case Rotation.Degrees_270
                                    frmflyout.cboRotation.SelectedIndex = 3
                            End Select
                            Select Case mSymbolPlacementMode
                                Case PlacementMode.DrawBoundingBox
                                    frmflyout.rdoDrawBoundingBox.Checked = True
                                Case PlacementMode.FixedSize
                                    frmflyout.rdoPlaceOriginalSize.Checked = True
                            End Select
                            ' An unset factor of 0 is shown as 1.
                            If Me.mSymbolScaleFactor = 0 Then
                                frmflyout.txtScaleFactor.Text = "1"
                            Else
                                frmflyout.txtScaleFactor.Text = Me.mSymbolScaleFactor.ToString
                            End If
                            frmflyout.chkUseOriginalColors.Checked = Me.mSymbolOriginalColors
                            frmflyout.lblConfiguration.Visible = Me.mAllowConfiguration

                            ' ShowDialog blocks until the flyout closes; the flyout was given this
                            ' control when it was created.
                            frmflyout.ShowDialog()
                        Else
                            frmflyout.Visible = False
                        End If
                    End If

                Case Windows.Forms.MouseButtons.Right

            End Select

        Catch ex As Exception
            Me.HandleError(True, ex, "", "FLSymbolControl.mpnlOptions_MouseUp")
        End Try
    End Sub
    ''' <summary>
    ''' Draws the caption centred along the bar and a small triangle at its start. For vertical
    ''' docks the graphics are translated and rotated -90 degrees so the caption reads from bottom
    ''' to top, with TextOffset measured down from the top edge. The caption is never placed closer
    ''' than 15 pixels to the start, the arrow margin 3 plus width 10 plus 2, so it cannot cover the
    ''' arrow. Sizes come from e.ClipRectangle, which equals the bar when the whole bar is
    ''' repainted, as after a resize.
    ''' </summary>
    Private Sub mpnlOptions_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        'Handles painting the option panel
        Dim CaptionSize As SizeF
        Dim TextOffset, YCoord As Integer
        Dim TextColor As System.Drawing.Color = Me.mpnlOptions.ColorScheme.PanelText
        Dim ArrowHorzMargin As Integer = 3
        Dim ArrowHeight As Integer = 6
        Dim ArrowWidth As Integer = 10

        Try
            If Me.mSettingsBarCaption <> "" Then
                CaptionSize = e.Graphics.MeasureString(Me.mSettingsBarCaption, Me.mpnlOptions.Font)

                Select Case Me.mpnlOptions.Dock
                    Case System.Windows.Forms.DockStyle.Top, System.Windows.Forms.DockStyle.Bottom
                        ' For example, a clip width of 200 and a caption width of 60 give an
                        ' offset of 70, while a 60-wide bar would give 0, which is raised to 15.
                        TextOffset = CInt((e.ClipRectangle.Width - CaptionSize.Width) / 2)
                        YCoord = CInt((e.ClipRectangle.Height - CaptionSize.Height) / 2)
                        If TextOffset < ArrowHorzMargin + ArrowWidth + 2 Then TextOffset = ArrowHorzMargin + ArrowWidth + 2

                        e.Graphics.DrawString(Me.mSettingsBarCaption, Me.mpnlOptions.Font, New SolidBrush(TextColor), TextOffset, YCoord)
                    Case System.Windows.Forms.DockStyle.Left, System.Windows.Forms.DockStyle.Right
                        YCoord = CInt((e.ClipRectangle.Width - CaptionSize.Height) / 2)
                        ' For a 200-high bar and a caption width of 60 this gives 200 - 70 = 130,
                        ' where the rotated text starts.
                        TextOffset = CInt(e.ClipRectangle.Height - (e.ClipRectangle.Height - CaptionSize.Width) / 2)
                        If TextOffset < ArrowHorzMargin + ArrowWidth + 2 Then TextOffset = ArrowHorzMargin + ArrowWidth + 2

                        e.Graphics.TranslateTransform(YCoord, TextOffset)
                        e.Graphics.RotateTransform(-90)
                        e.Graphics.DrawString(Me.mSettingsBarCaption, Me.mpnlOptions.Font, New SolidBrush(TextColor), 0, 0)

                End Select

                e.Graphics.DrawString(Me.mSettingsBarCaption, Me.mpnlOptions.Font, New SolidBrush(TextColor), TextOffset, YCoord)
                e.Graphics.ResetTransform()

            End If

            ' Four points, with the fourth repeating the first to close the triangle.
            Dim ArrowPoints(3) As Drawing.Point
            Select Case Me.mpnlOptions.Dock
                Case Windows.Forms.DockStyle.Top
                    ' Top dock: with a 20-pixel bar YCoord is 7 and the triangle points down, with
                    ' corners (3,7), (13,7) and (8,13).
                    YCoord = CInt(((e.ClipRectangle.Height - ArrowHeight)) / 2)
                    ArrowPoints(0) = New Point(ArrowHorzMargin, YCoord)
                    ArrowPoints(1) = New Point(ArrowHorzMargin + ArrowWidth, YCoord)
                    ArrowPoints(2) = New Point(CInt(ArrowHorzMargin + ArrowWidth / 2), YCoord + ArrowHeight)
                    ArrowPoints(3) = ArrowPoints(0)
                Case Windows.Forms.DockStyle.Bottom
                    YCoord = CInt(((e.ClipRectangle.Height - ArrowHeight)) / 2)
                    ' Bottom dock: the apex is on top, so the triangle points up.
                    ArrowPoints(0) = New Point(CInt(ArrowHorzMargin + ArrowWidth / 2), YCoord)
                    ArrowPoints(1) = New Point(ArrowHorzMargin, YCoord + ArrowHeight)
                    ArrowPoints(2) = New Point(ArrowHorzMargin + ArrowWidth, YCoord + ArrowHeight)
                    ArrowPoints(3) = ArrowPoints(0)
                Case Windows.Forms.DockStyle.Right
                    YCoord = CInt(((e.ClipRectangle.Width - ArrowHeight)) / 2)
                    ' Right dock: the axes swap and the apex at the smaller X makes the triangle
                    ' point left; the Left case mirrors it to point right.
                    ArrowPoints(0) = New Point(YCoord, CInt(ArrowHorzMargin + ArrowWidth / 2))
                    ArrowPoints(1) = New Point(YCoord + ArrowHeight, ArrowHorzMargin)
                    ArrowPoints(2) = New Point(YCoord + ArrowHeight, ArrowHorzMargin + ArrowWidth)
                    ArrowPoints(3) = ArrowPoints(0)
                Case Windows.Forms.DockStyle.Left
                    YCoord = CInt(((e.ClipRectangle.Width - ArrowHeight)) / 2)
                    ArrowPoints(0) = New Point(YCoord + ArrowHeight, CInt(ArrowHorzMargin + ArrowWidth / 2))
                    ArrowPoints(1) = New Point(YCoord, ArrowHorzMargin)
                    ArrowPoints(2) = New Point(YCoord, ArrowHorzMargin + ArrowWidth)
                    ArrowPoints(3) = ArrowPoints(0)
            End Select
            e.Graphics.FillPolygon(New SolidBrush(TextColor), ArrowPoints)

        Catch ex As Exception
            HandleError(True, ex, "", "FLSymbolControl.mpnlOptions_Paint")
        End Try

    End Sub
    ''' <summary>
    ''' Keeps the help button 2 pixels from the bar's right edge and repaints so the caption is
    ''' recentred.
    ''' </summary>
    Private Sub mpnlOptions_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
        'Re-position help button
        Me.mbtnHelp.Left = Me.mpnlOptions.Right - Me.mbtnHelp.Width - 2
        Me.mpnlOptions.Invalidate()
    End Sub
    ''' <summary>
    ''' Toggles the help tooltip: a click while it is visible hides it, otherwise it is built and
    ''' shown below the help button. It is registered on the control itself, so each show replaces
    ''' the earlier tooltip info.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim ToolTipString As String
            Dim iSuperTooltip As SuperTooltipInfo
            Dim ptPos As Point

            If Me.mSuperTooltip.IsTooltipVisible Then
                Me.mSuperTooltip.HideTooltip()
                Exit Sub
            End If

            'Raise message
            ToolTipString = "Double-click on symbol to enter placement mode for that symbol." & vbCrLf & vbCrLf
            ToolTipString += "Click on symbol and drag onto drawing to place a symbol at original size times the scale factor you have set." & vbCrLf & vbCrLf
            ToolTipString += "Click on the arrow to set the scale factor an other placement settings." & vbCrLf

            'Display help tooltip
            iSuperTooltip = New SuperTooltipInfo
            With iSuperTooltip
                .HeaderVisible = True
                .HeaderText = "Symbol Control Help"
                .BodyText = ToolTipString
                .CustomSize = New System.Drawing.Size(250, 150)
            End With
            ' The position is the help button's bottom-left corner converted to screen
            ' coordinates.
            ptPos = Me.mpnlOptions.PointToScreen(New Point(Me.mbtnHelp.Left, Me.mbtnHelp.Bottom))

            'New tooltip
            Me.mSuperTooltip.SetSuperTooltip(Me, iSuperTooltip)

            'Show tooltip
            Me.mSuperTooltip.ShowTooltip(Me, ptPos)

        Catch ex As Exception
            HandleError(True, ex, "", "FLSymbolControl.btnHelp_Click")
        End Try

    End Sub

#End Region 'Event Handlers

#Region " Public Properties "
    ''' <summary>
    ''' The getter reports the list's actual Sorting, not a stored flag. The setter acts only on a
    ''' change between None and Ascending, and calls Sort so existing items are reordered at once.
    ''' </summary>
    Public Property SymbolSortAphabetically() As Boolean
        'Handles whether symbols are sorted alphabetically or not
        Get
            If ListView1.Sorting = SortOrder.Ascending Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal Value As Boolean)
            Try
                If Value Then
                    If ListView1.Sorting = SortOrder.None Then
                        ListView1.Sorting = SortOrder.Ascending
                        ListView1.Sort()
                    End If
                Else
                    If ListView1.Sorting = SortOrder.Ascending Then
                        ListView1.Sorting = SortOrder.None
                        ListView1.Sort()
                    End If
                End If

            Catch ex As Exception
                HandleError(True, ex, "", "FLSymbolControl.SymbolSortAphabetically")
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Only passed to ConfigForm as EnableGlass when the configuration dialog opens.
    ''' </summary>
    Public Property UseWindowsGlassForForms() As Boolean
        'Handles whether glass is used on all forms
        Get
            Return Me.mUseWindowsGlassForForms
        End Get
        Set(ByVal Value As Boolean)
            Me.mUseWindowsGlassForForms = Value
        End Set
    End Property
    ''' <summary>
    ''' Switching mode asks the host for the file configured for the new mode and reloads only when
    ''' it differs from the current one, ignoring case. If the host reports the same file or none,
    ''' the list is not reloaded.
    ''' </summary>
    Public Property SymbolMode() As Symbol_Type
        'Handles determining whether symbol control is in Link or Redline mode
        Get
            SymbolMode = mCurrentMode
        End Get
        Set(ByVal Value As Symbol_Type)
            ' Assigning the current mode again does nothing.
            If Value = mCurrentMode Then Exit Property
            mCurrentMode = Value

            Dim SymbolFile As String = ""
            SymbolFile = Me.GetNewSymbolFile()
            If SymbolFile <> "" AndAlso LCase(SymbolFile) <> LCase(Me.mSymbolFile) Then
                'Refresh symbols
                Me.GetSymbolsFromFile(SymbolFile)
            End If
        End Set
    End Property
    Public Property AllowConfiguration() As Boolean
        Get
            ' Controls whether the flyout shows its configuration label.
            Return mAllowConfiguration
        End Get
        Set(ByVal Value As Boolean)
            mAllowConfiguration = Value
        End Set
    End Property
    <System.ComponentModel.Description("Sets/Gets the background color of the list.")> _
    Public Overrides Property BackColor() As System.Drawing.Color
        Get
            Return mBackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Sets both the base colour and the list's; the getter returns the stored copy, which
            ' starts as red.
            MyBase.BackColor = Value
            mBackColor = Value
            Me.ListView1.BackColor = mBackColor
        End Set
    End Property
    Public Property SymbolsEnabled() As Boolean
        'Allows user to disable symbols from being selected
        Get
            Return Me.ListView1.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Me.ListView1.Enabled = Value
        End Set
    End Property
    ''' <summary>
    ''' Assigning the current channel again does nothing. A new channel is stored first because
    ''' GetNewSymbolFile reads mChannel. The list reloads only when that channel's file differs from
    ''' the loaded one, ignoring case; an empty answer leaves the list as it was.
    ''' </summary>
    <System.ComponentModel.Description("Sets/Gets the GalriNex channel to act upon.")> _
        Public Property GalriNexChannel() As Integer
        'Handles the setting of the channel to be used with the component
        Get
            Return Me.mChannel
        End Get
        Set(ByVal Value As Integer)
            If Value = Me.mChannel Then Exit Property

            Try
                Me.DebugOutput("in GalriNexChannel: new Channel = " & Value.ToString & ", oldChannel = " & mChannel.ToString)

                'If setting to a new channel then refresh
                Me.mChannel = Value

                'If new channel has a different symbol file then load its symbols
                Dim SymbolFile As String = ""
                SymbolFile = Me.GetNewSymbolFile()
                If SymbolFile <> "" AndAlso LCase(SymbolFile) <> LCase(Me.mSymbolFile) Then
                    'Refresh symbols
                    Me.GetSymbolsFromFile(SymbolFile)
                End If

            Catch ex As Exception
                Me.HandleError(True, ex, "", "GalriNexChannel")
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Returns the symbol file the host has configured for the current channel and mode, or an
    ''' empty string when the query status is not 1 or the call fails. The two setting IDs used here
    ''' are the same ones NotifyOfConfig writes back.
    ''' </summary>
    Private Function GetNewSymbolFile() As String
        'Handles getting the current symbol file based on symbol mode
        Dim status As Integer
        Dim SymbolFile As New System.Text.StringBuilder(256)
        Dim NewSymbolFile As String

        Try
            If Me.mCurrentMode = Symbol_Type.Redline Then
                GetFLConfig(Me.mChannel, 27, status, SymbolFile)
            Else
                GetFLConfig(Me.mChannel, 28, status, SymbolFile)
            End If
            If status = 1 Then
                NewSymbolFile = SymbolFile.ToString
            Else
                NewSymbolFile = ""
            End If

        Catch ex As Exception
            Me.HandleError(True, ex, "", "FLSymbolControl.GetNewSymbolFile")
            NewSymbolFile = ""
        End Try

        Return NewSymbolFile
    End Function
    <System.ComponentModel.Description("Sets/Gets the type of link to be placed.")> _
    Public Property GalriNexLinkType() As FL_Link_Type
        Get
            Return Me.mGalriNexLinkType
        End Get
        Set(ByVal Value As FL_Link_Type)
            Me.mGalriNexLinkType = Value
        End Set
    End Property
    <System.ComponentModel.Description("Sets/Gets the foreground color of the list.")> _
    Public Overrides Property ForeColor() As System.Drawing.Color
        Get
            Return mForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Same pattern as BackColor; the stored colour starts as steel blue, although the
            ' constructor set the list's own ForeColor to cornflower blue.
            MyBase.ForeColor = Value
            mForeColor = Value
            Me.ListView1.ForeColor = mForeColor
        End Set
    End Property

    'Properties for images displayed in control
    <System.ComponentModel.Description("Sets/Gets the background color for the symbol images in this control.")> _
        Public Property ImageBackColor() As System.Drawing.Color
        Get
            Return Me.mImageBackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' The back colour is rendered into each bitmap and, with
            ' ImageUseBackColorAsTransparency on, is also the transparency key; a change reloads
            ' only while symbols are shown.
            If Me.mImageBackColor <> Value Then
                Me.mImageBackColor = Value
                If Me.mSymbolsAreDisplayed Then
                    Me.mRefreshSymbols()
                End If
            End If
        End Set
    End Property
    <System.ComponentModel.Description("Sets/Gets the border color for the symbol images in this control. No color results in no border.")> _
        Public Property ImageBorderColor() As System.Drawing.Color
        Get
            Return Me.mImageBorderColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Setting Color.Empty removes the borders on the next load.
            If Me.mImageBorderColor <> Value Then
                Me.mImageBorderColor = Value
                If Me.mSymbolsAreDisplayed Then
                    Me.mRefreshSymbols()
                End If
            End If
        End Set
    End Property
    Public Property InDebugMode() As Boolean
        Get
            Return mInDebugMode
        End Get
        Set(ByVal Value As Boolean)
            ' Turning this on makes DebugOutput write to DebugLogFile and makes error boxes show
            ' the full exception text.
            mInDebugMode = Value
        End Set
    End Property
    <System.ComponentModel.Description("Sets/Gets the foreground color for the symbol images in this control.")> _
        Public Property ImageForeColor() As System.Drawing.Color
        Get
            Return Me.mImageForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Ignored while ImageUseOriginalSymbolColors is True, because a load then sends an
            ' empty foreground string.
            If Me.mImageForeColor <> Value Then
                Me.mImageForeColor = Value
                If Me.mSymbolsAreDisplayed Then
                    Me.mRefreshSymbols()
                End If
            End If
        End Set
    End Property
    <System.ComponentModel.Description("Sets/Gets the Large Image size for the symbol images in this control.")> _
            Public Property LargeImageSize() As System.Drawing.Size
        Get
            Return Me.mLargeImageSize
        End Get
        Set(ByVal Value As System.Drawing.Size)
            'If the size is unchanged then just allow function to escape
            If Me.mLargeImageSize.Equals(Value) Then Exit Property

            ' The list reloads before the tile size is updated, so bitmaps are requested at the
            ' new size; for example, 35 by 35 gives tiles of 39 by 39.
            Me.mLargeImageSize = Value
            If Me.mSymbolsAreDisplayed Then
                Me.mRefreshSymbols()
            End If

            'Update list view
            Me.ListView1.TileSize = New Size(Me.mLargeImageSize.Width + 4, mLargeImageSize.Height + 4)

        End Set
    End Property
    <System.ComponentModel.Description("Sets/Gets the Small Image size for the symbol images in this control.")> _
        Public Property SmallImageSize() As System.Drawing.Size
        Get
            Return Me.mSmallImageSize
        End Get
        Set(ByVal Value As System.Drawing.Size)

            'If the size is unchanged then just allow function to escape
            If Me.mSmallImageSize.Equals(Value) Then Exit Property

            ' Unlike LargeImageSize, this leaves the tile size alone; WinForms uses the small list
            ' in SmallIcon and List views, not in Tile or LargeIcon.
            Me.mSmallImageSize = Value
            If Me.mSymbolsAreDisplayed Then
                Me.mRefreshSymbols()
            End If

        End Set
    End Property
    <System.ComponentModel.Description("Causes the symbol to have a transparent backround for the images in this control.")> _
          Public Property ImageUseBackColorAsTransparency() As Boolean
        Get
            Return Me.mImageUseBackColorAsTransparency
        End Get
        Set(ByVal Value As Boolean)
            If Me.mImageUseBackColorAsTransparency <> Value Then
                ' The transparency key is applied to the image lists during the load, so a change
                ' takes effect only through a reload.
                Me.mImageUseBackColorAsTransparency = Value
                If Me.mSymbolsAreDisplayed Then
                    Me.mRefreshSymbols()
                End If
            End If
        End Set
    End Property
    <System.ComponentModel.Description("Draws Symbols in their original color for the images in this control.")> _
         Public Property ImageUseOriginalSymbolColors() As Boolean
        Get
            Return Me.mImageUseOriginalSymbolColors
        End Get
        Set(ByVal Value As Boolean)
            If Me.mImageUseOriginalSymbolColors <> Value Then
                ' Decides whether a load sends ImageForeColor or an empty foreground string.
                Me.mImageUseOriginalSymbolColors = Value
                If Me.mSymbolsAreDisplayed Then
                    Me.mRefreshSymbols()
                End If
            End If
        End Set
    End Property
    <System.ComponentModel.Description("Sets/Gets the font for the list.")> _
        Public Overrides Property Font() As System.Drawing.Font
        Get
            Return MyBase.Font
        End Get
        Set(ByVal Value As System.Drawing.Font)
            ' The list follows the control's font; the settings bar keeps its own through
            ' SettingsBarFont.
            MyBase.Font = Value
            Me.ListView1.Font = MyBase.Font
        End Set
    End Property
    Public Property DebugLogFile() As String
        Get
            Return mDebugFile
        End Get
        Set(ByVal Value As String)
            mDebugFile = Value
        End Set
    End Property
    Public Property ErrorLogFile() As String
        Get
            Return mErrorLogFile
        End Get
        Set(ByVal Value As String)
            mErrorLogFile = Value
        End Set
    End Property

    'Properties for settings bar
    <System.ComponentModel.Description("Sets/Gets the height of the settings bar.")> _
    Public Property SettingsBarHeight() As Integer
        'Handles determining the height of the options panel
        Get
            Return mSettingsBarHeight
        End Get
        Set(ByVal Value As Integer)
            ' Applied at once; the value is the bar's thickness, whichever edge it is docked to.
            mSettingsBarHeight = Value
            Me.mSetOptionsPanelSizeLocation()
        End Set
    End Property
    <System.ComponentModel.Description("Sets/Gets the caption for the settings bar.")> _
    Public Property SettingsBarCaption() As System.String
        'Handles setting the caption for the options panel
        Get
            Return mSettingsBarCaption
        End Get
        Set(ByVal Value As System.String)
            mSettingsBarCaption = Value
            ' Invalidate makes mpnlOptions_Paint redraw the caption.
            Me.mpnlOptions.Invalidate()
        End Set
    End Property
    <System.ComponentModel.Description("Sets/Gets the font for the settings bar caption.")> _
    Public Property SettingsBarFont() As System.Drawing.Font
        'Handles get/Set option font
        Get
            Return mSettingsBarFont
        End Get
        Set(ByVal Value As System.Drawing.Font)
            mSettingsBarFont = Value
            ' The paint handler measures and draws with the panel's font, so this assignment is
            ' what changes the caption.
            Me.mpnlOptions.Font = Value
            Me.mpnlOptions.Invalidate()
        End Set
    End Property
    <System.ComponentModel.Description("Sets/Gets the location of the Settings Bar within the control.")> _
    Public Property SettingsBarLocation() As SettingsLocation
        'Handles setting the location of the options panel
        Get
            Return mSettingsBarLocation
        End Get
        Set(ByVal Value As SettingsLocation)
            Me.mSettingsBarLocation = Value
            Me.mSetOptionsPanelSizeLocation()
        End Set
    End Property
    <System.ComponentModel.Description("Sets/Gets the first color for the settings panel.")> _
    Public Property SettingsPanelBackColor1() As System.Drawing.Color
        Get
            Return mSettingsPanelBackColor1
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Copied into the flyout the next time it opens.
            mSettingsPanelBackColor1 = Value
        End Set
    End Property
    <System.ComponentModel.Description("Sets/Gets the second color for the settings panel.")> _
        Public Property SettingsPanelBackColor2() As System.Drawing.Color
        Get
            Return mSettingsPanelBackColor2
        End Get
        Set(ByVal Value As System.Drawing.Color)
            mSettingsPanelBackColor2 = Value
        End Set
    End Property
    <System.ComponentModel.Description("Sets/Gets the StyleManager Style to use for control colors.")> _
    Public Property StyleManagerStyle() As DevComponents.DotNetBar.eStyle
        Get
            ' Pass-through to the designer's StyleManager1, which the bar and menus follow through
            ' their StyleManagerControlled style.
            Return Me.StyleManager1.ManagerStyle
        End Get
        Set(ByVal Value As DevComponents.DotNetBar.eStyle)
            Me.StyleManager1.ManagerStyle = Value
        End Set
    End Property
    <System.ComponentModel.Description("Sets/Gets the StyleManager Style to use for control colors.")> _
        Public Property StyleManagerTint() As System.Drawing.Color
        Get
            Return Me.StyleManager1.ManagerColorTint
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me.StyleManager1.ManagerColorTint = Value
        End Set
    End Property

    'Properties relating to placing symbols
    <System.ComponentModel.Description("Sets/Gets the rotation to use when placing a symbol.")> _
    Public Property SymbolRotation() As Rotation
        'Handles getting and setting rotation to use when placing symbol

        Get
            Return mSymbolRotation
        End Get
        Set(ByVal Value As Rotation)
            If mSymbolRotation = Value Then Exit Property
            mSymbolRotation = Value
        End Set
    End Property
    <System.ComponentModel.Description("Causes the symbol to be placed using the original symbol colors.")> _
      Public Property SymbolOriginalColors() As Boolean
        Get
            Return mSymbolOriginalColors
        End Get
        Set(ByVal Value As Boolean)
            If mSymbolOriginalColors = Value Then Exit Property
            ' Read at drag time: True sends an empty colour string.
            mSymbolOriginalColors = Value
        End Set
    End Property
    <System.ComponentModel.Description("Sets/Gets the GalriNex Index color to use when placing a symbol (only used if SymbolOriginalColors is false).")> _
        Public Property SymbolColorIndex() As Integer
        Get
            Return mSymbolColorIndex
        End Get
        Set(ByVal Value As Integer)
            ' Used for link placement and for the colour swatch in the configuration dialog.
            mSymbolColorIndex = Value
        End Set
    End Property
    <System.ComponentModel.Description("Sets/Gets the scale factor to apply when placing a symbol at original size.")> _
        Public Property SymbolScaleFactor() As Double
        Get
            Return mSymbolScaleFactor
        End Get
        Set(ByVal Value As Double)
            ' A value of exactly 1 enables auto-scaling on drag; any other value is sent
            ' unchanged.
            mSymbolScaleFactor = Value
        End Set
    End Property
    <System.ComponentModel.Description("Sets/Gets the method for placing the symbol.")> _
   Public Property SymbolPlacementMode() As PlacementMode
        Get
            Return mSymbolPlacementMode
        End Get
        Set(ByVal Value As PlacementMode)
            ' Stored and shown in the flyout's radio buttons.
            mSymbolPlacementMode = Value
        End Set
    End Property

    'Display properties
    <System.ComponentModel.Description("Sets/Gets the display style for the list.")> _
      Public Property ViewStyle() As View_Styles
        Get
            ' Works because View_Styles shares its values with View.
            Return CType(Me.ListView1.View, View_Styles)
        End Get
        Set(ByVal Value As View_Styles)

            Try
                'Do nothing if same as current
                If Value = CInt(Me.ListView1.View) Then Exit Property

                Select Case Value
                    ' Tile view blanks the item text, so names appear only through tooltips;
                    ' leaving Tile copies each Name back into Text.
                    Case View_Styles.Tile
                        For Each Item As ListViewItem In Me.ListView1.Items
                            Item.Text = ""
                        Next
                        Me.ListView1.ShowItemToolTips = True
                    Case Else
                        If Me.ListView1.View = System.Windows.Forms.View.Tile Then
                            For Each Item As ListViewItem In Me.ListView1.Items
                                Item.Text = Item.Name
                            Next
                        End If
                        Me.ListView1.ShowItemToolTips = True
                End Select
                Me.ListView1.View = CType(Value, System.Windows.Forms.View)
                Me.ListView1.Refresh()
            Catch ex As Exception
                HandleError(True, ex, "", "FLSymbolControl.ViewStyle")

            End Try
        End Set
    End Property

#End Region 'Public Properties

#Region " Public Methods "
    ''' <summary>
    ''' Runs the configuration dialog and applies its results. The dialog is filled from the current
    ''' settings. On OK, refresh is suspended while the image settings are applied, so each setter
    ''' only records its value instead of reloading. After resuming, the sort order and symbol file
    ''' are updated, one reload runs if a change was flagged, and the view style is applied last.
    ''' </summary>
    Friend Sub NotifyOfConfig()
        Try
            Dim frmConfig As New ConfigForm
            frmConfig.EnableGlass = Me.mUseWindowsGlassForForms

            'Populate configure form with current settings
            frmConfig.cboViewStyle.Items.Add("Large Icon")
            frmConfig.cboViewStyle.Items.Add("Small Icon")
            frmConfig.cboViewStyle.Items.Add("List")
            frmConfig.cboViewStyle.Items.Add("Tile")
            ' Combo indexes 0 to 3 map to LargeIcon, SmallIcon, List and Tile, the same mapping
            ' read back after OK.
            Select Case ViewStyle
                Case View_Styles.LargeIcon
                    frmConfig.cboViewStyle.SelectedIndex = 0
                Case View_Styles.SmallIcon
                    frmConfig.cboViewStyle.SelectedIndex = 1
                Case View_Styles.List
                    frmConfig.cboViewStyle.SelectedIndex = 2
                Case View_Styles.Tile
                    frmConfig.cboViewStyle.SelectedIndex = 3
            End Select
            frmConfig.chkUseBackColorAsTransparency.Checked = Me.ImageUseBackColorAsTransparency
            frmConfig.txtLargeWidth.Text = Me.mLargeImageSize.Width.ToString
            frmConfig.txtLargeHeight.Text = Me.mLargeImageSize.Height.ToString
            frmConfig.txtSmallWidth.Text = Me.mSmallImageSize.Width.ToString
            frmConfig.txtSmallHeight.Text = Me.mSmallImageSize.Height.ToString

            frmConfig.pnlBackColor.BackColor = Me.ImageBackColor
            ' An empty fore colour unchecks Force Fore Color, but the original-colours test that
            ' follows sets the checkbox's final state.
            If Me.ImageForeColor = Nothing Then
                frmConfig.pnlForeColor.BackColor = Color.Empty
                frmConfig.chkForceForeColor.Checked = False
            Else
                frmConfig.pnlForeColor.BackColor = Me.ImageForeColor
                frmConfig.chkForceForeColor.Checked = True
            End If
            If Me.ImageUseOriginalSymbolColors Then
                frmConfig.chkForceForeColor.Checked = False
            Else
                frmConfig.chkForceForeColor.Checked = True
            End If
            If Me.ImageBorderColor = Nothing Then
                frmConfig.chkDrawBorder.Checked = False
            Else
                frmConfig.chkDrawBorder.Checked = True
                frmConfig.pnlBorderColor.BackColor = Me.ImageBorderColor
            End If
            ' An unknown index gives an empty colour swatch.
            frmConfig.pnlSymbolColor.BackColor = GetColorFromIndex(Me.SymbolColorIndex)
            frmConfig.txtSymbolColorIndex.Text = Me.SymbolColorIndex.ToString
            If Me.ListView1.Sorting = SortOrder.None Then
                frmConfig.chkSort.Checked = False
            Else
                frmConfig.chkSort.Checked = True
            End If
            frmConfig.txtSymbolFile.Text = Me.mSymbolFile
            frmConfig.SymbolFile = Me.mSymbolFile

            If frmConfig.ShowDialog = Windows.Forms.DialogResult.OK Then
                mSuspendRefresh = True

                'Get color dialog settings
                If frmConfig.chkForceForeColor.Checked Then
                    Me.ImageUseOriginalSymbolColors = False
                Else
                    Me.ImageUseOriginalSymbolColors = True
                End If
                ' Sizes are parsed with Val, so non-numeric text becomes 0; the fields are written
                ' directly, so no reload happens here.
                If frmConfig.txtLargeWidth.Text <> "" And frmConfig.txtLargeHeight.Text <> "" Then
                    mLargeImageSize = New Size(CInt(Val(frmConfig.txtLargeWidth.Text)), CInt(Val(frmConfig.txtLargeHeight.Text)))
                End If
                If frmConfig.txtSmallWidth.Text <> "" And frmConfig.txtSmallHeight.Text <> "" Then
                    mSmallImageSize = New Size(CInt(Val(frmConfig.txtSmallWidth.Text)), CInt(Val(frmConfig.txtSmallHeight.Text)))
                End If
                ' Each setter skips its reload here because mSuspendRefresh is True, although
                ' GetSymbolsFromFile still records the file name.
                Me.ImageBackColor = frmConfig.pnlBackColor.BackColor
                Me.ImageUseBackColorAsTransparency = frmConfig.chkUseBackColorAsTransparency.Checked
                If frmConfig.chkForceForeColor.Checked Then
                    Me.ImageUseOriginalSymbolColors = False
                    Me.ImageForeColor = frmConfig.pnlForeColor.BackColor
                Else
                    Me.ImageUseOriginalSymbolColors = True
                End If
                If frmConfig.chkDrawBorder.Checked Then
                    Me.ImageBorderColor = frmConfig.pnlBorderColor.BackColor
                Else
                    Me.ImageBorderColor = System.Drawing.Color.Empty
                End If
                ' CInt raises on non-numeric text, and the handler below reports the error.
                Me.SymbolColorIndex = CInt(frmConfig.txtSymbolColorIndex.Text)

                mSuspendRefresh = False
                'Update list sort property only if it changed
                If frmConfig.chkSort.Checked Then
                    ' A change in sort order sets ImageConfigChanged so the reload below rebuilds
                    ' the list in the new order.
                    If Me.ListView1.Sorting <> SortOrder.Ascending Then
                        Me.ListView1.Sorting = SortOrder.Ascending
                        frmConfig.ImageConfigChanged = True
                    End If
                Else
                    If Me.ListView1.Sorting <> SortOrder.None Then
                        Me.ListView1.Sorting = SortOrder.None
                        frmConfig.ImageConfigChanged = True
                    End If
                End If

                'Update symbol file only if it changed
                If frmConfig.txtSymbolFile.Text <> mSymbolFile Then
                    Dim Stat As Integer
                    If Me.mCurrentMode = Symbol_Type.Redline Then
                        Stat = SetFLConfig(mChannel, 27, 1, frmConfig.txtSymbolFile.Text)
                    Else
                        Stat = SetFLConfig(mChannel, 28, 1, frmConfig.txtSymbolFile.Text)
                    End If
                    If Stat = 1 Then
                        frmConfig.ImageConfigChanged = True
                        mSymbolFile = frmConfig.txtSymbolFile.Text
                    Else
                        HandleError(True, Nothing, "Could not use the symbol file provided!", "FLSymbolControl.NotifyOfConfig")
                    End If
                End If

                ' One reload covers everything applied above; if nothing set ImageConfigChanged,
                ' the image settings take effect at the next reload.
                If frmConfig.ImageConfigChanged Then
                    Me.mRefreshSymbols()
                End If

                Select Case frmConfig.cboViewStyle.SelectedIndex
                    Case 0
                        ViewStyle() = View_Styles.LargeIcon
                    Case 1
                        ViewStyle() = View_Styles.SmallIcon
                    Case 2
                        ViewStyle() = View_Styles.List
                    Case 3
                        ViewStyle() = View_Styles.Tile
                End Select

                'Force refresh
                Me.ListView1.Size = New Size(Me.ListView1.Width - 1, Me.ListView1.Height + 1)

            End If

        Catch ex As Exception
            HandleError(True, ex, "", "FLSymbolControl.NotifyOfConfig")
        End Try
    End Sub

    ''' <summary>
    ''' Public entry for reloading. After the suspend check it always asks the host for the file
    ''' again, so a changed configuration is picked up; with no file it empties the list and forgets
    ''' the stored file name.
    ''' </summary>
    Public Sub RefreshSymbols(Optional ByVal OverrideSuspend As Boolean = False)
        'Handles refreshing symbols in control

        Me.DebugOutput("in RefreshSymbols")

        Try
            ' While suspended, only OverrideSuspend = True refreshes. Passing True also clears
            ' any suspension.
            If OverrideSuspend Then
                Me.mSuspendRefresh = False
            ElseIf Me.mSuspendRefresh Then
                Exit Sub
            End If
            'Refresh symbols on current channel

            Dim NewSymbolFile As String = ""
            NewSymbolFile = Me.GetNewSymbolFile()

            If NewSymbolFile = "" Then
                'No symbol file
                ListView1.Items.Clear()
                Me.mSymbolFile = ""
            Else
                'Get symbols
                Me.GetSymbolsFromFile(NewSymbolFile)
            End If

            Me.DebugOutput("finished RefreshSymbols")
        Catch ex As Exception
            Me.HandleError(True, ex, "", "FLSymbolControl.RefreshSymbols")
        End Try
    End Sub
    ''' <summary>
    ''' True after SuspendSymbolRefresh until ResumeSymbolRefresh or RefreshSymbols(True), and while
    ''' NotifyOfConfig applies settings.
    ''' </summary>
    Public ReadOnly Property RefreshIsSuspended() As Boolean
        Get
            Return Me.mSuspendRefresh
        End Get
    End Property
    ''' <summary>
    ''' While suspended, loads record only the file name, and both context menus disable Configure
    ''' and Create.
    ''' </summary>
    Public Sub SuspendSymbolRefresh()
        Me.mSuspendRefresh = True
    End Sub
    ''' <summary>
    ''' Clears the flag without reloading; call RefreshSymbols to update the list.
    ''' </summary>
    Public Sub ResumeSymbolRefresh()
        Me.mSuspendRefresh = False
    End Sub

#End Region 'Public Methods

End Class
