' Options dialog built on a DotNetBar OfficeForm: it holds the settings controls (panels,
' layer-config folder picker, radio-style CheckBoxX choices for display modes and levels,
' grayscale and view toggles) and flags about form loading, page switching, first activation and
' symbol changes. The constructor builds the designer layout, then swaps the designer list box
' lstXrefPath for an EditableListBoxClass instance placed over it, so the visible list supports
' editing while keeping the original selection handling.
Partial Public Class OptionsForm
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Declared as a PanelEx container, not a label control, despite the lbl prefix.
    ''' </summary>
    Private WithEvents lbl3DDispMode As DevComponents.DotNetBar.PanelEx
    Private WithEvents PanelEx14 As DevComponents.DotNetBar.PanelEx
    Private WithEvents PanelEx13 As DevComponents.DotNetBar.PanelEx
    Private WithEvents PanelEx12 As DevComponents.DotNetBar.PanelEx
    Private WithEvents PanelEx11 As DevComponents.DotNetBar.PanelEx
    Private WithEvents PanelEx10 As DevComponents.DotNetBar.PanelEx
    Private WithEvents btnLayerConfigFolder As DevComponents.DotNetBar.ButtonX
    Private WithEvents txtLayerConfigFolder As DevComponents.DotNetBar.Controls.TextBoxX
    Private WithEvents chkLayerConfigFolder As DevComponents.DotNetBar.Controls.CheckBoxX
    Private WithEvents gpnl3DDispMode As DevComponents.DotNetBar.Controls.GroupPanel
    Private WithEvents rdoShadeWOutline As DevComponents.DotNetBar.Controls.CheckBoxX
    Private WithEvents rdoShade As DevComponents.DotNetBar.Controls.CheckBoxX
    Private WithEvents rdoHide As DevComponents.DotNetBar.Controls.CheckBoxX
    Private WithEvents rdoWireframe As DevComponents.DotNetBar.Controls.CheckBoxX
    Private WithEvents txtDGNView As DevComponents.DotNetBar.Controls.TextBoxX
    Private WithEvents GroupPanel7 As DevComponents.DotNetBar.Controls.GroupPanel
    Private WithEvents rdoVMModelSpace As DevComponents.DotNetBar.Controls.CheckBoxX
    Private WithEvents rdoVMPaperSpace As DevComponents.DotNetBar.Controls.CheckBoxX
    Private WithEvents rdoVMLastSaved As DevComponents.DotNetBar.Controls.CheckBoxX
    Private WithEvents chkMonoVector As DevComponents.DotNetBar.Controls.CheckBoxX
    Private WithEvents GroupPanel3 As DevComponents.DotNetBar.Controls.GroupPanel
    Private WithEvents rdoDarkest As DevComponents.DotNetBar.Controls.CheckBoxX
    Private WithEvents rdoDark As DevComponents.DotNetBar.Controls.CheckBoxX
    Private WithEvents rdoLight As DevComponents.DotNetBar.Controls.CheckBoxX
    Private WithEvents rdoLightest As DevComponents.DotNetBar.Controls.CheckBoxX
    Private WithEvents chkAutoMaximize As DevComponents.DotNetBar.Controls.CheckBoxX
    Private WithEvents rdoLastSaved As DevComponents.DotNetBar.Controls.CheckBoxX
    Private WithEvents chkGrayScaleV As DevComponents.DotNetBar.Controls.CheckBoxX
    Private WithEvents chkGrayScaleCR As DevComponents.DotNetBar.Controls.CheckBoxX
    Private WithEvents chkGrayScaleBWR As DevComponents.DotNetBar.Controls.CheckBoxX
    Private WithEvents rdoZoomExtents As DevComponents.DotNetBar.Controls.CheckBoxX
    Private WithEvents chkUsePhotometricFlag As DevComponents.DotNetBar.Controls.CheckBoxX
    Private WithEvents tbViewConfig As DevComponents.DotNetBar.SuperTabItem
    Private WithEvents chkUseImageBackgroundColor As DevComponents.DotNetBar.Controls.CheckBoxX
    Private WithEvents txtMeasureDecimalPlaces As DevComponents.DotNetBar.Controls.TextBoxX

    ''' <summary>
    ''' Only mInFormLoad starts True; the constructor reads and changes none of these flags.
    ''' </summary>
    Private mInFormLoad As Boolean = True
    Private mSwitchingPage As Boolean = False
    Private FirstActivate As Boolean = True
    Private mNotifyRedSymbolChanged As Boolean = False
    Private mNotifyLinkSymbolChanged As Boolean = False

    ''' <summary>
    ''' InitializeComponent must run first, because the steps below read lstXrefPath's Location,
    ''' Size and Parent, which exist only after the designer code has created it.
    ''' </summary>
    Public Sub New()
        'This call is required by the designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call.

        ' Initialize listbox for editability
        mlstXref = New EditableListBoxClass
        ' Copying the bounds puts the editable list exactly where the designer list sits.
        With mlstXref
            .Location = lstXrefPath.Location
            .Size = lstXrefPath.Size
        End With
        ' Reuses the designer list's handler, so selection logic written for lstXrefPath now runs
        ' for mlstXref, which arrives as the sender.
        AddHandler mlstXref.SelectedIndexChanged, AddressOf lstXrefPath_SelectedIndexChanged
        ' Adding it to the same parent container makes it lay out and draw in the same panel as
        ' the list it replaces.
        lstXrefPath.Parent.Controls.Add(mlstXref)
        ' The original stays in the control tree but hidden, leaving only the editable list
        ' visible.
        lstXrefPath.Visible = False

    End Sub

End Class
