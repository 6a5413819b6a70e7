Partial Class OptionsForm
    Inherits DevComponents.DotNetBar.OfficeForm

#Region " Windows Form Designer generated code "

    Private WithEvents btnPCPFile As DevComponents.DotNetBar.ButtonX
    Private WithEvents txtPCPFile As DevComponents.DotNetBar.Controls.TextBoxX
    Private WithEvents rdoNoPCP As DevComponents.DotNetBar.Controls.CheckBoxX
    Private WithEvents GroupPanel8 As DevComponents.DotNetBar.Controls.GroupPanel
    Private WithEvents ButtonX3 As DevComponents.DotNetBar.ButtonX
    Private WithEvents btnSV_Date As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnSV_Time As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnSV_Path As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnSV_FileName As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnSV_FLuser As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnSV_WinUser As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnSV_Return As DevComponents.DotNetBar.ButtonItem
    Private WithEvents rdoOpaque As DevComponents.DotNetBar.Controls.CheckBoxX
    Private WithEvents rdoTransparent As DevComponents.DotNetBar.Controls.CheckBoxX
    Private WithEvents txtStamp As DevComponents.DotNetBar.Controls.TextBoxX
    Private WithEvents btnStampFont As DevComponents.DotNetBar.ButtonX
    Private WithEvents txtStampFont As DevComponents.DotNetBar.Controls.TextBoxX
    Private WithEvents tbPrinting As DevComponents.DotNetBar.SuperTabItem
    Private WithEvents SuperTabControlPanel8 As DevComponents.DotNetBar.SuperTabControlPanel
    Private WithEvents tbData As DevComponents.DotNetBar.SuperTabItem
    Private WithEvents SuperTabControlPanel6 As DevComponents.DotNetBar.SuperTabControlPanel
    Private WithEvents PanelEx22 As DevComponents.DotNetBar.PanelEx
    Private WithEvents txtNote As DevComponents.DotNetBar.Controls.TextBoxX
    Private WithEvents txtSubject As DevComponents.DotNetBar.Controls.TextBoxX
    Private WithEvents txtCC As DevComponents.DotNetBar.Controls.TextBoxX
    Private WithEvents txtTo As DevComponents.DotNetBar.Controls.TextBoxX
    Private WithEvents GroupPanel1 As DevComponents.DotNetBar.Controls.GroupPanel
    Private WithEvents chkLink As DevComponents.DotNetBar.Controls.CheckBoxX
    Private WithEvents chkXrefs As DevComponents.DotNetBar.Controls.CheckBoxX
    Private WithEvents chkRedline As DevComponents.DotNetBar.Controls.CheckBoxX
    Private WithEvents chkDrawing As DevComponents.DotNetBar.Controls.CheckBoxX
    Private WithEvents tbMail As DevComponents.DotNetBar.SuperTabItem
    Private WithEvents SuperTabControlPanel5 As DevComponents.DotNetBar.SuperTabControlPanel
    Private WithEvents PanelEx21 As DevComponents.DotNetBar.PanelEx
    Private WithEvents PanelEx20 As DevComponents.DotNetBar.PanelEx
    Private WithEvents PanelEx19 As DevComponents.DotNetBar.PanelEx
    Private WithEvents chkShowViewMarks As DevComponents.DotNetBar.Controls.CheckBoxX
    Private WithEvents chkRestoreLinkZmState As DevComponents.DotNetBar.Controls.CheckBoxX
    Private WithEvents chkUseDefaultLinkSymbol As DevComponents.DotNetBar.Controls.CheckBoxX
    Private WithEvents btnDefaultLinkSymbol As DevComponents.DotNetBar.ButtonX
    Private WithEvents txtDefaultLinkSymbol As DevComponents.DotNetBar.Controls.TextBoxX
    Private WithEvents chkUseLinkFileFolder As DevComponents.DotNetBar.Controls.CheckBoxX
    Private WithEvents btnLinkFileFolder As DevComponents.DotNetBar.ButtonX
    Private WithEvents txtLinkFileFolder As DevComponents.DotNetBar.Controls.TextBoxX
    Private WithEvents chkUseDefaultRedSymbol As DevComponents.DotNetBar.Controls.CheckBoxX
    Private WithEvents btnDefaultRedSymbol As DevComponents.DotNetBar.ButtonX
    Private WithEvents txtDefaultRedSymbol As DevComponents.DotNetBar.Controls.TextBoxX
    Private WithEvents chkApplyGlobalDefaults As DevComponents.DotNetBar.Controls.CheckBoxX
#End Region

End Class
