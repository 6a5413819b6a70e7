<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class flyout
    Inherits System.Windows.Forms.Form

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
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblScaleFactor = New System.Windows.Forms.Label
        Me.lblConfiguration = New System.Windows.Forms.Label
        Me.chkUseOriginalColors = New DevComponents.DotNetBar.Controls.CheckBoxX
        Me.txtScaleFactor = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.rdoPlaceOriginalSize = New DevComponents.DotNetBar.Controls.CheckBoxX
        Me.rdoDrawBoundingBox = New DevComponents.DotNetBar.Controls.CheckBoxX
        Me.cboRotation = New DevComponents.DotNetBar.Controls.ComboBoxEx
        Me.btnOK = New DevComponents.DotNetBar.ButtonX
        Me.GroupPanel1 = New DevComponents.DotNetBar.Controls.GroupPanel
        Me.PanelEx1 = New DevComponents.DotNetBar.PanelEx
        Me.GroupPanel1.SuspendLayout()
        Me.PanelEx1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(5, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(50, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Rotation:"
        '
        'lblScaleFactor
        '
        Me.lblScaleFactor.AutoSize = True
        Me.lblScaleFactor.BackColor = System.Drawing.Color.Transparent
        Me.lblScaleFactor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblScaleFactor.ForeColor = System.Drawing.Color.Black
        Me.lblScaleFactor.Location = New System.Drawing.Point(18, 74)
        Me.lblScaleFactor.Name = "lblScaleFactor"
        Me.lblScaleFactor.Size = New System.Drawing.Size(70, 13)
        Me.lblScaleFactor.TabIndex = 4
        Me.lblScaleFactor.Text = "Scale Factor:"
        '
        'lblConfiguration
        '
        Me.lblConfiguration.AutoSize = True
        Me.lblConfiguration.BackColor = System.Drawing.Color.Transparent
        Me.lblConfiguration.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblConfiguration.ForeColor = System.Drawing.Color.RoyalBlue
        Me.lblConfiguration.Location = New System.Drawing.Point(37, 151)
        Me.lblConfiguration.Name = "lblConfiguration"
        Me.lblConfiguration.Size = New System.Drawing.Size(82, 13)
        Me.lblConfiguration.TabIndex = 6
        Me.lblConfiguration.Text = "Configuration"
        '
        'chkUseOriginalColors
        '
        Me.chkUseOriginalColors.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkUseOriginalColors.Location = New System.Drawing.Point(4, 100)
        Me.chkUseOriginalColors.Name = "chkUseOriginalColors"
        Me.chkUseOriginalColors.Size = New System.Drawing.Size(116, 15)
        Me.chkUseOriginalColors.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkUseOriginalColors.TabIndex = 15
        Me.chkUseOriginalColors.Text = "Use Original Colors"
        '
        'txtScaleFactor
        '
        '
        '
        '
        Me.txtScaleFactor.Border.Class = "TextBoxBorder"
        Me.txtScaleFactor.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtScaleFactor.Location = New System.Drawing.Point(88, 72)
        Me.txtScaleFactor.Name = "txtScaleFactor"
        Me.txtScaleFactor.Size = New System.Drawing.Size(32, 20)
        Me.txtScaleFactor.TabIndex = 14
        '
        'rdoPlaceOriginalSize
        '
        Me.rdoPlaceOriginalSize.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rdoPlaceOriginalSize.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.rdoPlaceOriginalSize.Location = New System.Drawing.Point(3, 51)
        Me.rdoPlaceOriginalSize.Name = "rdoPlaceOriginalSize"
        Me.rdoPlaceOriginalSize.Size = New System.Drawing.Size(121, 17)
        Me.rdoPlaceOriginalSize.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.rdoPlaceOriginalSize.TabIndex = 13
        Me.rdoPlaceOriginalSize.Text = "Place Original Size"
        '
        'rdoDrawBoundingBox
        '
        Me.rdoDrawBoundingBox.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rdoDrawBoundingBox.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.rdoDrawBoundingBox.Location = New System.Drawing.Point(3, 28)
        Me.rdoDrawBoundingBox.Name = "rdoDrawBoundingBox"
        Me.rdoDrawBoundingBox.Size = New System.Drawing.Size(129, 21)
        Me.rdoDrawBoundingBox.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.rdoDrawBoundingBox.TabIndex = 12
        Me.rdoDrawBoundingBox.Text = "Draw Bounding Box"
        '
        'cboRotation
        '
        Me.cboRotation.DisplayMember = "Text"
        Me.cboRotation.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboRotation.FormattingEnabled = True
        Me.cboRotation.ItemHeight = 14
        Me.cboRotation.Location = New System.Drawing.Point(60, 3)
        Me.cboRotation.Name = "cboRotation"
        Me.cboRotation.Size = New System.Drawing.Size(64, 20)
        Me.cboRotation.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cboRotation.TabIndex = 11
        '
        'btnOK
        '
        Me.btnOK.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnOK.ColorTable = DevComponents.DotNetBar.eButtonColor.Flat
        Me.btnOK.Location = New System.Drawing.Point(55, 169)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(43, 19)
        Me.btnOK.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnOK.TabIndex = 12
        Me.btnOK.Text = "OK"
        '
        'GroupPanel1
        '
        Me.GroupPanel1.BackColor = System.Drawing.Color.Transparent
        Me.GroupPanel1.CanvasColor = System.Drawing.Color.Transparent
        Me.GroupPanel1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.GroupPanel1.Controls.Add(Me.chkUseOriginalColors)
        Me.GroupPanel1.Controls.Add(Me.rdoDrawBoundingBox)
        Me.GroupPanel1.Controls.Add(Me.txtScaleFactor)
        Me.GroupPanel1.Controls.Add(Me.lblScaleFactor)
        Me.GroupPanel1.Controls.Add(Me.rdoPlaceOriginalSize)
        Me.GroupPanel1.Controls.Add(Me.Label1)
        Me.GroupPanel1.Controls.Add(Me.cboRotation)
        Me.GroupPanel1.DrawTitleBox = False
        Me.GroupPanel1.Location = New System.Drawing.Point(6, 6)
        Me.GroupPanel1.Name = "GroupPanel1"
        Me.GroupPanel1.Size = New System.Drawing.Size(150, 140)
        '
        '
        '
        Me.GroupPanel1.Style.BackColor = System.Drawing.Color.Transparent
        Me.GroupPanel1.Style.BackColor2 = System.Drawing.Color.Transparent
        Me.GroupPanel1.Style.BackColorGradientAngle = 90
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
        Me.GroupPanel1.TabIndex = 13
        Me.GroupPanel1.Text = "Placement"
        '
        'PanelEx1
        '
        Me.PanelEx1.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelEx1.Controls.Add(Me.btnOK)
        Me.PanelEx1.Controls.Add(Me.GroupPanel1)
        Me.PanelEx1.Controls.Add(Me.lblConfiguration)
        Me.PanelEx1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx1.Location = New System.Drawing.Point(0, 0)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Size = New System.Drawing.Size(162, 193)
        Me.PanelEx1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx1.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.PanelEx1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx1.Style.GradientAngle = 90
        Me.PanelEx1.TabIndex = 14
        '
        'flyout
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.MediumTurquoise
        Me.ClientSize = New System.Drawing.Size(162, 193)
        Me.Controls.Add(Me.PanelEx1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "flyout"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "flyout"
        Me.GroupPanel1.ResumeLayout(False)
        Me.GroupPanel1.PerformLayout()
        Me.PanelEx1.ResumeLayout(False)
        Me.PanelEx1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblScaleFactor As System.Windows.Forms.Label
    Friend WithEvents lblConfiguration As System.Windows.Forms.Label
    Friend WithEvents cboRotation As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents chkUseOriginalColors As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents txtScaleFactor As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents rdoPlaceOriginalSize As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents rdoDrawBoundingBox As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents btnOK As DevComponents.DotNetBar.ButtonX
    Friend WithEvents GroupPanel1 As DevComponents.DotNetBar.Controls.GroupPanel
    Friend WithEvents PanelEx1 As DevComponents.DotNetBar.PanelEx
End Class
