' Part of the main form: its constructor only runs InitializeComponent, and its state fields are
' declared here.
Imports System.Timers
Imports DevComponents.DotNetBar
Imports FLSymbolControl
Imports PictureDBLibrary
Imports Ionic.Zip

Partial Public Class MainForm
    Inherits DevComponents.DotNetBar.Office2007Form

    Private FirstActivate As Boolean = True
    ''' <summary>
    ''' WithEvents lets Handles clauses bind to this strip's events once it is assigned.
    ''' </summary>
    Private WithEvents mTabControlInternalTabStrip As DevComponents.DotNetBar.TabStrip
    Private mProcedureDelayCount As Integer = 0

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
