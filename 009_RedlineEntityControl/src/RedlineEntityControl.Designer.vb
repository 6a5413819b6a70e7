<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RedlineEntityControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RedlineEntityControl))
        Me.pnlHeader = New DevComponents.DotNetBar.PanelEx()
        Me.cboGroupBy = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.pnlContainer = New DevComponents.DotNetBar.PanelEx()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.StyleManager1 = New DevComponents.DotNetBar.StyleManager(Me.components)
        Me.btnHelp = New DevComponents.DotNetBar.ButtonX()
        Me.btnZoomTo = New DevComponents.DotNetBar.ButtonX()
        Me.btnDelete = New DevComponents.DotNetBar.ButtonX()
        Me.pnlHeader.SuspendLayout()
        Me.pnlContainer.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlHeader
        '
        Me.pnlHeader.CanvasColor = System.Drawing.SystemColors.Control
        Me.pnlHeader.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.pnlHeader.Controls.Add(Me.btnHelp)
        Me.pnlHeader.Controls.Add(Me.btnZoomTo)
        Me.pnlHeader.Controls.Add(Me.btnDelete)
        Me.pnlHeader.Controls.Add(Me.cboGroupBy)
        Me.pnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Size = New System.Drawing.Size(218, 26)
        Me.pnlHeader.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.pnlHeader.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.pnlHeader.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.pnlHeader.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.pnlHeader.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.pnlHeader.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.pnlHeader.Style.GradientAngle = 90
        Me.pnlHeader.TabIndex = 0
        '
        'cboGroupBy
        '
        Me.cboGroupBy.DisplayMember = "Text"
        Me.cboGroupBy.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboGroupBy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboGroupBy.FormattingEnabled = True
        Me.cboGroupBy.ItemHeight = 14
        Me.cboGroupBy.Location = New System.Drawing.Point(6, 3)
        Me.cboGroupBy.Name = "cboGroupBy"
        Me.cboGroupBy.Size = New System.Drawing.Size(111, 20)
        Me.cboGroupBy.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.cboGroupBy.TabIndex = 0
        '
        'pnlContainer
        '
        Me.pnlContainer.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.pnlContainer.Controls.Add(Me.pnlHeader)
        Me.pnlContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlContainer.Location = New System.Drawing.Point(0, 0)
        Me.pnlContainer.Name = "pnlContainer"
        Me.pnlContainer.Size = New System.Drawing.Size(218, 276)
        Me.pnlContainer.TabIndex = 2
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.White
        Me.ImageList1.Images.SetKeyName(0, "CommentClosed.PNG")
        Me.ImageList1.Images.SetKeyName(1, "CommentOpen.PNG")
        '
        'StyleManager1
        '
        Me.StyleManager1.ManagerStyle = DevComponents.DotNetBar.eStyle.Office2007Black
        Me.StyleManager1.MetroColorParameters = New DevComponents.DotNetBar.Metro.ColorTables.MetroColorGeneratorParameters(System.Drawing.Color.White, System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(163, Byte), Integer), CType(CType(26, Byte), Integer)))
        '
        'btnHelp
        '
        Me.btnHelp.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnHelp.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.btnHelp.Location = New System.Drawing.Point(174, 5)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(19, 17)
        Me.btnHelp.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.btnHelp.TabIndex = 3
        '
        'btnZoomTo
        '
        Me.btnZoomTo.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnZoomTo.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.btnZoomTo.Image = CType(resources.GetObject("btnZoomTo.Image"), System.Drawing.Image)
        Me.btnZoomTo.Location = New System.Drawing.Point(149, 5)
        Me.btnZoomTo.Name = "btnZoomTo"
        Me.btnZoomTo.Size = New System.Drawing.Size(19, 17)
        Me.btnZoomTo.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.btnZoomTo.TabIndex = 2
        '
        'btnDelete
        '
        Me.btnDelete.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnDelete.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.btnDelete.Image = CType(resources.GetObject("btnDelete.Image"), System.Drawing.Image)
        Me.btnDelete.Location = New System.Drawing.Point(126, 5)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(19, 17)
        Me.btnDelete.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.btnDelete.TabIndex = 1
        '
        'RedlineEntityControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlContainer)
        Me.Name = "RedlineEntityControl"
        Me.Size = New System.Drawing.Size(218, 276)
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlContainer.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlHeader As DevComponents.DotNetBar.PanelEx
    Friend WithEvents btnZoomTo As DevComponents.DotNetBar.ButtonX
    Friend WithEvents btnDelete As DevComponents.DotNetBar.ButtonX
    Friend WithEvents cboGroupBy As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents pnlContainer As DevComponents.DotNetBar.PanelEx
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents StyleManager1 As DevComponents.DotNetBar.StyleManager
    Friend WithEvents btnHelp As DevComponents.DotNetBar.ButtonX
End Class
