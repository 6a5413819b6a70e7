<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConfigForm
    Inherits DevComponents.DotNetBar.Office2007Form

    'Form overrides dispose to clean up the component list.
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
        Me.GroupPanel1 = New DevComponents.DotNetBar.Controls.GroupPanel
        Me.chkSort = New DevComponents.DotNetBar.Controls.CheckBoxX
        Me.txtSymbolColorIndex = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.Label16 = New System.Windows.Forms.Label
        Me.pnlSymbolColor = New System.Windows.Forms.Panel
        Me.cboViewStyle = New DevComponents.DotNetBar.Controls.ComboBoxEx
        Me.Label1 = New System.Windows.Forms.Label
        Me.PanelEx1 = New DevComponents.DotNetBar.PanelEx
        Me.btnCancel = New DevComponents.DotNetBar.ButtonX
        Me.btnOK = New DevComponents.DotNetBar.ButtonX
        Me.GroupPanel2 = New DevComponents.DotNetBar.Controls.GroupPanel
        Me.btnRestore = New DevComponents.DotNetBar.ButtonX
        Me.txtSmallHeight = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.txtSmallWidth = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.chkDrawBorder = New DevComponents.DotNetBar.Controls.CheckBoxX
        Me.chkForceForeColor = New DevComponents.DotNetBar.Controls.CheckBoxX
        Me.chkUseBackColorAsTransparency = New DevComponents.DotNetBar.Controls.CheckBoxX
        Me.txtLargeHeight = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.txtLargeWidth = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.pnlBorderColor = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.pnlForeColor = New System.Windows.Forms.Panel
        Me.pnlBackColor = New System.Windows.Forms.Panel
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtSymbolFile = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.btnBrowse = New DevComponents.DotNetBar.ButtonX
        Me.GroupPanel1.SuspendLayout()
        Me.PanelEx1.SuspendLayout()
        Me.GroupPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupPanel1
        '
        Me.GroupPanel1.CanvasColor = System.Drawing.SystemColors.Control
        Me.GroupPanel1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.GroupPanel1.Controls.Add(Me.chkSort)
        Me.GroupPanel1.Controls.Add(Me.txtSymbolColorIndex)
        Me.GroupPanel1.Controls.Add(Me.Label16)
        Me.GroupPanel1.Controls.Add(Me.pnlSymbolColor)
        Me.GroupPanel1.Controls.Add(Me.cboViewStyle)
        Me.GroupPanel1.Controls.Add(Me.Label1)
        Me.GroupPanel1.DrawTitleBox = False
        Me.GroupPanel1.Location = New System.Drawing.Point(16, 11)
        Me.GroupPanel1.Name = "GroupPanel1"
        Me.GroupPanel1.Size = New System.Drawing.Size(283, 79)
        '
        '
        '
        Me.GroupPanel1.Style.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.GroupPanel1.Style.BackColorGradientAngle = 90
        Me.GroupPanel1.Style.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.GroupPanel1.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel1.Style.BorderBottomWidth = 1
        Me.GroupPanel1.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.GroupPanel1.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel1.Style.BorderLeftWidth = 1
        Me.GroupPanel1.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel1.Style.BorderRightWidth = 1
        Me.GroupPanel1.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel1.Style.BorderTopWidth = 1
        Me.GroupPanel1.Style.CornerDiameter = 4
        Me.GroupPanel1.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded
        Me.GroupPanel1.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.GroupPanel1.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        '
        '
        '
        Me.GroupPanel1.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.GroupPanel1.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.GroupPanel1.TabIndex = 0
        Me.GroupPanel1.Text = "List Properties"
        '
        'chkSort
        '
        '
        '
        '
        Me.chkSort.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkSort.Location = New System.Drawing.Point(10, 29)
        Me.chkSort.Name = "chkSort"
        Me.chkSort.Size = New System.Drawing.Size(136, 17)
        Me.chkSort.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkSort.TabIndex = 6
        Me.chkSort.Text = "Sort Alpabetically"
        '
        'txtSymbolColorIndex
        '
        '
        '
        '
        Me.txtSymbolColorIndex.Border.Class = "TextBoxBorder"
        Me.txtSymbolColorIndex.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtSymbolColorIndex.Location = New System.Drawing.Point(116, 66)
        Me.txtSymbolColorIndex.Name = "txtSymbolColorIndex"
        Me.txtSymbolColorIndex.Size = New System.Drawing.Size(44, 20)
        Me.txtSymbolColorIndex.TabIndex = 32
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(15, 68)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(97, 13)
        Me.Label16.TabIndex = 31
        Me.Label16.Text = "Symbol Color Index"
        '
        'pnlSymbolColor
        '
        Me.pnlSymbolColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlSymbolColor.Location = New System.Drawing.Point(171, 66)
        Me.pnlSymbolColor.Name = "pnlSymbolColor"
        Me.pnlSymbolColor.Size = New System.Drawing.Size(22, 21)
        Me.pnlSymbolColor.TabIndex = 30
        '
        'cboViewStyle
        '
        Me.cboViewStyle.DisplayMember = "Text"
        Me.cboViewStyle.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboViewStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboViewStyle.FormattingEnabled = True
        Me.cboViewStyle.ItemHeight = 14
        Me.cboViewStyle.Location = New System.Drawing.Point(74, 3)
        Me.cboViewStyle.Name = "cboViewStyle"
        Me.cboViewStyle.Size = New System.Drawing.Size(183, 20)
        Me.cboViewStyle.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cboViewStyle.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "View Style"
        '
        'PanelEx1
        '
        Me.PanelEx1.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelEx1.Controls.Add(Me.btnBrowse)
        Me.PanelEx1.Controls.Add(Me.txtSymbolFile)
        Me.PanelEx1.Controls.Add(Me.Label9)
        Me.PanelEx1.Controls.Add(Me.btnCancel)
        Me.PanelEx1.Controls.Add(Me.btnOK)
        Me.PanelEx1.Controls.Add(Me.GroupPanel2)
        Me.PanelEx1.Controls.Add(Me.GroupPanel1)
        Me.PanelEx1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx1.Location = New System.Drawing.Point(0, 0)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Size = New System.Drawing.Size(316, 392)
        '
        '
        '
        Me.PanelEx1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx1.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.PanelEx1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx1.Style.GradientAngle = 90
        Me.PanelEx1.TabIndex = 1
        '
        'btnCancel
        '
        Me.btnCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnCancel.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.btnCancel.Location = New System.Drawing.Point(170, 361)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 22)
        Me.btnCancel.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        '
        'btnOK
        '
        Me.btnOK.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnOK.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.btnOK.Location = New System.Drawing.Point(59, 361)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(90, 22)
        Me.btnOK.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        '
        'GroupPanel2
        '
        Me.GroupPanel2.CanvasColor = System.Drawing.SystemColors.Control
        Me.GroupPanel2.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.GroupPanel2.Controls.Add(Me.btnRestore)
        Me.GroupPanel2.Controls.Add(Me.txtSmallHeight)
        Me.GroupPanel2.Controls.Add(Me.txtSmallWidth)
        Me.GroupPanel2.Controls.Add(Me.Label6)
        Me.GroupPanel2.Controls.Add(Me.Label7)
        Me.GroupPanel2.Controls.Add(Me.Label8)
        Me.GroupPanel2.Controls.Add(Me.chkDrawBorder)
        Me.GroupPanel2.Controls.Add(Me.chkForceForeColor)
        Me.GroupPanel2.Controls.Add(Me.chkUseBackColorAsTransparency)
        Me.GroupPanel2.Controls.Add(Me.txtLargeHeight)
        Me.GroupPanel2.Controls.Add(Me.txtLargeWidth)
        Me.GroupPanel2.Controls.Add(Me.pnlBorderColor)
        Me.GroupPanel2.Controls.Add(Me.Label2)
        Me.GroupPanel2.Controls.Add(Me.Label3)
        Me.GroupPanel2.Controls.Add(Me.Label5)
        Me.GroupPanel2.Controls.Add(Me.Label4)
        Me.GroupPanel2.Controls.Add(Me.pnlForeColor)
        Me.GroupPanel2.Controls.Add(Me.pnlBackColor)
        Me.GroupPanel2.DrawTitleBox = False
        Me.GroupPanel2.Location = New System.Drawing.Point(16, 102)
        Me.GroupPanel2.Name = "GroupPanel2"
        Me.GroupPanel2.Size = New System.Drawing.Size(283, 205)
        '
        '
        '
        Me.GroupPanel2.Style.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.GroupPanel2.Style.BackColorGradientAngle = 90
        Me.GroupPanel2.Style.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.GroupPanel2.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel2.Style.BorderBottomWidth = 1
        Me.GroupPanel2.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.GroupPanel2.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel2.Style.BorderLeftWidth = 1
        Me.GroupPanel2.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel2.Style.BorderRightWidth = 1
        Me.GroupPanel2.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel2.Style.BorderTopWidth = 1
        Me.GroupPanel2.Style.CornerDiameter = 4
        Me.GroupPanel2.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded
        Me.GroupPanel2.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.GroupPanel2.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        '
        '
        '
        Me.GroupPanel2.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.GroupPanel2.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.GroupPanel2.TabIndex = 1
        Me.GroupPanel2.Text = "Image Display Properties"
        '
        'btnRestore
        '
        Me.btnRestore.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnRestore.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.btnRestore.Location = New System.Drawing.Point(177, 160)
        Me.btnRestore.Name = "btnRestore"
        Me.btnRestore.Size = New System.Drawing.Size(95, 21)
        Me.btnRestore.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnRestore.TabIndex = 35
        Me.btnRestore.Text = "Restore Defaults"
        '
        'txtSmallHeight
        '
        '
        '
        '
        Me.txtSmallHeight.Border.Class = "TextBoxBorder"
        Me.txtSmallHeight.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtSmallHeight.Location = New System.Drawing.Point(216, 35)
        Me.txtSmallHeight.Name = "txtSmallHeight"
        Me.txtSmallHeight.Size = New System.Drawing.Size(28, 20)
        Me.txtSmallHeight.TabIndex = 34
        '
        'txtSmallWidth
        '
        '
        '
        '
        Me.txtSmallWidth.Border.Class = "TextBoxBorder"
        Me.txtSmallWidth.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtSmallWidth.Location = New System.Drawing.Point(145, 35)
        Me.txtSmallWidth.Name = "txtSmallWidth"
        Me.txtSmallWidth.Size = New System.Drawing.Size(28, 20)
        Me.txtSmallWidth.TabIndex = 33
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(15, 37)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(90, 13)
        Me.Label6.TabIndex = 30
        Me.Label6.Text = "Small Image Size:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(111, 38)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(35, 13)
        Me.Label7.TabIndex = 31
        Me.Label7.Text = "Width"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(179, 38)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(38, 13)
        Me.Label8.TabIndex = 32
        Me.Label8.Text = "Height"
        '
        'chkDrawBorder
        '
        '
        '
        '
        Me.chkDrawBorder.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkDrawBorder.Location = New System.Drawing.Point(15, 154)
        Me.chkDrawBorder.Name = "chkDrawBorder"
        Me.chkDrawBorder.Size = New System.Drawing.Size(100, 17)
        Me.chkDrawBorder.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkDrawBorder.TabIndex = 29
        Me.chkDrawBorder.Text = "Draw Border"
        '
        'chkForceForeColor
        '
        '
        '
        '
        Me.chkForceForeColor.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkForceForeColor.Location = New System.Drawing.Point(15, 125)
        Me.chkForceForeColor.Name = "chkForceForeColor"
        Me.chkForceForeColor.Size = New System.Drawing.Size(100, 17)
        Me.chkForceForeColor.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkForceForeColor.TabIndex = 28
        Me.chkForceForeColor.Text = "Force ForeColor"
        '
        'chkUseBackColorAsTransparency
        '
        '
        '
        '
        Me.chkUseBackColorAsTransparency.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkUseBackColorAsTransparency.Location = New System.Drawing.Point(41, 95)
        Me.chkUseBackColorAsTransparency.Name = "chkUseBackColorAsTransparency"
        Me.chkUseBackColorAsTransparency.Size = New System.Drawing.Size(200, 17)
        Me.chkUseBackColorAsTransparency.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkUseBackColorAsTransparency.TabIndex = 27
        Me.chkUseBackColorAsTransparency.Text = "Use this Color as Transparency"
        '
        'txtLargeHeight
        '
        '
        '
        '
        Me.txtLargeHeight.Border.Class = "TextBoxBorder"
        Me.txtLargeHeight.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtLargeHeight.Location = New System.Drawing.Point(216, 7)
        Me.txtLargeHeight.Name = "txtLargeHeight"
        Me.txtLargeHeight.Size = New System.Drawing.Size(28, 20)
        Me.txtLargeHeight.TabIndex = 26
        '
        'txtLargeWidth
        '
        '
        '
        '
        Me.txtLargeWidth.Border.Class = "TextBoxBorder"
        Me.txtLargeWidth.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtLargeWidth.Location = New System.Drawing.Point(145, 7)
        Me.txtLargeWidth.Name = "txtLargeWidth"
        Me.txtLargeWidth.Size = New System.Drawing.Size(28, 20)
        Me.txtLargeWidth.TabIndex = 25
        '
        'pnlBorderColor
        '
        Me.pnlBorderColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlBorderColor.Location = New System.Drawing.Point(127, 152)
        Me.pnlBorderColor.Name = "pnlBorderColor"
        Me.pnlBorderColor.Size = New System.Drawing.Size(22, 21)
        Me.pnlBorderColor.TabIndex = 24
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(92, 13)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "Large Image Size:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(111, 10)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(35, 13)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "Width"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(15, 72)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(124, 13)
        Me.Label5.TabIndex = 23
        Me.Label5.Text = "Image Background Color"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(179, 10)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(38, 13)
        Me.Label4.TabIndex = 20
        Me.Label4.Text = "Height"
        '
        'pnlForeColor
        '
        Me.pnlForeColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlForeColor.Location = New System.Drawing.Point(127, 123)
        Me.pnlForeColor.Name = "pnlForeColor"
        Me.pnlForeColor.Size = New System.Drawing.Size(22, 21)
        Me.pnlForeColor.TabIndex = 22
        '
        'pnlBackColor
        '
        Me.pnlBackColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlBackColor.Location = New System.Drawing.Point(145, 68)
        Me.pnlBackColor.Name = "pnlBackColor"
        Me.pnlBackColor.Size = New System.Drawing.Size(22, 21)
        Me.pnlBackColor.TabIndex = 21
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(15, 319)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(63, 13)
        Me.Label9.TabIndex = 4
        Me.Label9.Text = "Symbol File:"
        '
        'txtSymbolFile
        '
        '
        '
        '
        Me.txtSymbolFile.Border.Class = "TextBoxBorder"
        Me.txtSymbolFile.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtSymbolFile.Location = New System.Drawing.Point(16, 335)
        Me.txtSymbolFile.Name = "txtSymbolFile"
        Me.txtSymbolFile.Size = New System.Drawing.Size(260, 20)
        Me.txtSymbolFile.TabIndex = 5
        '
        'btnBrowse
        '
        Me.btnBrowse.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnBrowse.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.btnBrowse.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBrowse.Location = New System.Drawing.Point(280, 335)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(19, 20)
        Me.btnBrowse.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnBrowse.TabIndex = 6
        Me.btnBrowse.Text = "..."
        '
        'ConfigForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(316, 392)
        Me.Controls.Add(Me.PanelEx1)
        Me.DoubleBuffered = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ConfigForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Symbol Configuration"
        Me.GroupPanel1.ResumeLayout(False)
        Me.GroupPanel1.PerformLayout()
        Me.PanelEx1.ResumeLayout(False)
        Me.PanelEx1.PerformLayout()
        Me.GroupPanel2.ResumeLayout(False)
        Me.GroupPanel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupPanel1 As DevComponents.DotNetBar.Controls.GroupPanel
    Friend WithEvents PanelEx1 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents GroupPanel2 As DevComponents.DotNetBar.Controls.GroupPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboViewStyle As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents pnlSymbolColor As System.Windows.Forms.Panel
    Friend WithEvents txtSymbolColorIndex As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents txtLargeWidth As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents txtLargeHeight As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents pnlBorderColor As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents pnlForeColor As System.Windows.Forms.Panel
    Friend WithEvents pnlBackColor As System.Windows.Forms.Panel
    Friend WithEvents chkDrawBorder As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkForceForeColor As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkUseBackColorAsTransparency As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents btnCancel As DevComponents.DotNetBar.ButtonX
    Friend WithEvents btnOK As DevComponents.DotNetBar.ButtonX
    Friend WithEvents txtSmallHeight As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents txtSmallWidth As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents chkSort As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents btnRestore As DevComponents.DotNetBar.ButtonX
    Friend WithEvents btnBrowse As DevComponents.DotNetBar.ButtonX
    Friend WithEvents txtSymbolFile As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents Label9 As System.Windows.Forms.Label
End Class
