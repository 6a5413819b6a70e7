' Designer-side half of the main window, a DotNetBar Office2007Form: Dispose releases the
' designer's component container before the base form tears itself down, and the fields declare
' the dock panels, dock items, bars and a button that other partial declarations of MainForm can
' reach.
Imports Ionic.Zip

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MainForm
    Inherits DevComponents.DotNetBar.Office2007Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the container throws.
        Try
            ' The container is disposed only on an explicit Dispose call, not during finalization,
            ' and only when the designer created one.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents PanelDockContainer_RedlineEntities As DevComponents.DotNetBar.PanelDockContainer
    Friend WithEvents tbRedlineEntities As DevComponents.DotNetBar.DockContainerItem
    Friend WithEvents PanelDockContainer_Symbols As DevComponents.DotNetBar.PanelDockContainer
    Friend WithEvents tbSymbols As DevComponents.DotNetBar.DockContainerItem
    Friend WithEvents mTest As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents Bar1 As DevComponents.DotNetBar.Bar
    Friend WithEvents PanelDockContainer_OverLook As DevComponents.DotNetBar.PanelDockContainer
    Friend WithEvents tbOverLook As DevComponents.DotNetBar.DockContainerItem
    Friend WithEvents Bar2 As DevComponents.DotNetBar.Bar

    Private IncrPanelWidth As Integer

    Friend FirstFLWindowIsOpen As Boolean


    ' Property Variables.
    Private IR_Form As InstantResponseForm
    Private LastListIndex As Integer
    Private mMDIBar As DevComponents.DotNetBar.Bar
    Private mSuperToolTip As DevComponents.DotNetBar.SuperTooltip


End Class
