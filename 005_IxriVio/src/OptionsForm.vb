' Declares part of a designer-generated options form built on an Office-style form, with two
' controls and private fields for settings, option buttons, display panels and list state.
Option Strict On

Imports DevComponents.AdvTree
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class OptionsForm
    Inherits DevComponents.DotNetBar.OfficeForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring controls Friend WithEvents lets methods of this class handle their events through
    ''' Handles clauses.
    ''' </summary>
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkDisplayCADLineWeights As DevComponents.DotNetBar.Controls.CheckBoxX

#Region " Fields "

    Private mOptionButtons As DevComponents.DotNetBar.ButtonItem()
    Private mDisplayPanels As Panel()       '/ array of panels (one for each option
    Private PCPsettings As PCP_SETTINGS
    Private InGetSettings As Boolean
    Private TempContextMenu() As Integer
    Private DynamicSettings As DYNAMIC_SETTINGS
    Private mUseExplorerSort As Boolean
    Private mlstXref As EditableListBoxClass
#End Region

End Class
