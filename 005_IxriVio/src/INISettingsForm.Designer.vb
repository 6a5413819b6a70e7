<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class INISettingsForm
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
        Me.PanelEx1 = New DevComponents.DotNetBar.PanelEx()
        Me.btnClose = New DevComponents.DotNetBar.ButtonX()
        Me.btnSetValue = New DevComponents.DotNetBar.ButtonX()
        Me.txtNewValue = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.Label4 = New DevComponents.DotNetBar.LabelX()
        Me.btnGetValue = New DevComponents.DotNetBar.ButtonX()
        Me.txtCurValue = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.Label3 = New DevComponents.DotNetBar.LabelX()
        Me.Label2 = New DevComponents.DotNetBar.LabelX()
        Me.Label1 = New DevComponents.DotNetBar.LabelX()
        Me.cboSettings = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.PanelEx1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelEx1
        '
        Me.PanelEx1.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelEx1.Controls.Add(Me.cboSettings)
        Me.PanelEx1.Controls.Add(Me.btnClose)
        Me.PanelEx1.Controls.Add(Me.btnSetValue)
        Me.PanelEx1.Controls.Add(Me.txtNewValue)
        Me.PanelEx1.Controls.Add(Me.Label4)
        Me.PanelEx1.Controls.Add(Me.btnGetValue)
        Me.PanelEx1.Controls.Add(Me.txtCurValue)
        Me.PanelEx1.Controls.Add(Me.Label3)
        Me.PanelEx1.Controls.Add(Me.Label2)
        Me.PanelEx1.Controls.Add(Me.Label1)
        Me.PanelEx1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx1.Location = New System.Drawing.Point(0, 0)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Size = New System.Drawing.Size(444, 263)
        Me.PanelEx1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx1.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.PanelEx1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx1.Style.GradientAngle = 90
        Me.PanelEx1.TabIndex = 0
        '
        'btnClose
        '
        Me.btnClose.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnClose.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.btnClose.Location = New System.Drawing.Point(166, 229)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(95, 22)
        Me.btnClose.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.btnClose.TabIndex = 9
        Me.btnClose.Text = "Close"
        '
        'btnSetValue
        '
        Me.btnSetValue.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnSetValue.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.btnSetValue.Location = New System.Drawing.Point(401, 189)
        Me.btnSetValue.Name = "btnSetValue"
        Me.btnSetValue.Size = New System.Drawing.Size(33, 20)
        Me.btnSetValue.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.btnSetValue.TabIndex = 8
        Me.btnSetValue.Text = "Set"
        '
        'txtNewValue
        '
        '
        '
        '
        Me.txtNewValue.Border.Class = "TextBoxBorder"
        Me.txtNewValue.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtNewValue.Location = New System.Drawing.Point(21, 189)
        Me.txtNewValue.Name = "txtNewValue"
        Me.txtNewValue.Size = New System.Drawing.Size(371, 20)
        Me.txtNewValue.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        '
        '
        '
        Me.Label4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Label4.Location = New System.Drawing.Point(21, 173)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(59, 15)
        Me.Label4.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "New Value:"
        '
        'btnGetValue
        '
        Me.btnGetValue.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnGetValue.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.btnGetValue.Location = New System.Drawing.Point(401, 148)
        Me.btnGetValue.Name = "btnGetValue"
        Me.btnGetValue.Size = New System.Drawing.Size(33, 20)
        Me.btnGetValue.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.btnGetValue.TabIndex = 5
        Me.btnGetValue.Text = "Get"
        '
        'txtCurValue
        '
        '
        '
        '
        Me.txtCurValue.Border.Class = "TextBoxBorder"
        Me.txtCurValue.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtCurValue.Location = New System.Drawing.Point(22, 148)
        Me.txtCurValue.Name = "txtCurValue"
        Me.txtCurValue.Size = New System.Drawing.Size(371, 20)
        Me.txtCurValue.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        '
        '
        '
        Me.Label3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Label3.Location = New System.Drawing.Point(22, 132)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(73, 15)
        Me.Label3.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Current Value:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        '
        '
        '
        Me.Label2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Label2.Location = New System.Drawing.Point(21, 83)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 15)
        Me.Label2.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "GalriNex Setting:"
        '
        'Label1
        '
        '
        '
        '
        Me.Label1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Label1.Location = New System.Drawing.Point(23, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(393, 49)
        Me.Label1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Blah,Blah,Blah,Blah,Blah,Blah,Blah,Blah,"
        Me.Label1.TextLineAlignment = System.Drawing.StringAlignment.Near
        Me.Label1.WordWrap = True
        '
        'cboSettings
        '
        Me.cboSettings.DisplayMember = "Text"
        Me.cboSettings.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboSettings.FormattingEnabled = True
        Me.cboSettings.ItemHeight = 14
        Me.cboSettings.Location = New System.Drawing.Point(21, 102)
        Me.cboSettings.Name = "cboSettings"
        Me.cboSettings.Size = New System.Drawing.Size(263, 20)
        Me.cboSettings.Sorted = True
        Me.cboSettings.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.cboSettings.TabIndex = 1
        '
        'INISettingsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(444, 263)
        Me.Controls.Add(Me.PanelEx1)
        Me.DoubleBuffered = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "INISettingsForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "GalriNex Settings"
        Me.PanelEx1.ResumeLayout(False)
        Me.PanelEx1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelEx1 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents Label2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents Label1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents btnSetValue As DevComponents.DotNetBar.ButtonX
    Friend WithEvents txtNewValue As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents Label4 As DevComponents.DotNetBar.LabelX
    Friend WithEvents btnGetValue As DevComponents.DotNetBar.ButtonX
    Friend WithEvents txtCurValue As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents Label3 As DevComponents.DotNetBar.LabelX
    Friend WithEvents btnClose As DevComponents.DotNetBar.ButtonX
    Friend WithEvents cboSettings As DevComponents.DotNetBar.Controls.ComboBoxEx
End Class
