<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExportForm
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
        Me.btnCancel = New DevComponents.DotNetBar.ButtonX
        Me.btnOK = New DevComponents.DotNetBar.ButtonX
        Me.txtLineWidth = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.txtHeight = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.Label5 = New DevComponents.DotNetBar.LabelX
        Me.Label4 = New DevComponents.DotNetBar.LabelX
        Me.lstFormat = New System.Windows.Forms.ListBox
        Me.Label3 = New DevComponents.DotNetBar.LabelX
        Me.txtTo = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.Label2 = New DevComponents.DotNetBar.LabelX
        Me.txtFrom = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.Label1 = New DevComponents.DotNetBar.LabelX
        Me.grpSettings = New DevComponents.DotNetBar.Controls.GroupPanel
        Me.GroupPanel1 = New DevComponents.DotNetBar.Controls.GroupPanel
        Me.PanelEx1 = New DevComponents.DotNetBar.PanelEx
        Me.btnFolder = New DevComponents.DotNetBar.ButtonX
        Me.grpSettings.SuspendLayout()
        Me.GroupPanel1.SuspendLayout()
        Me.PanelEx1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnCancel.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.btnCancel.Location = New System.Drawing.Point(228, 257)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(88, 22)
        Me.btnCancel.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.btnCancel.TabIndex = 20
        Me.btnCancel.Text = "Cancel"
        '
        'btnOK
        '
        Me.btnOK.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnOK.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.btnOK.Location = New System.Drawing.Point(118, 257)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(88, 22)
        Me.btnOK.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.btnOK.TabIndex = 19
        Me.btnOK.Text = "OK"
        '
        'txtLineWidth
        '
        '
        '
        '
        Me.txtLineWidth.Border.Class = "TextBoxBorder"
        Me.txtLineWidth.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtLineWidth.Location = New System.Drawing.Point(72, 40)
        Me.txtLineWidth.Name = "txtLineWidth"
        Me.txtLineWidth.Size = New System.Drawing.Size(60, 20)
        Me.txtLineWidth.TabIndex = 8
        '
        'txtHeight
        '
        '
        '
        '
        Me.txtHeight.Border.Class = "TextBoxBorder"
        Me.txtHeight.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtHeight.Location = New System.Drawing.Point(72, 9)
        Me.txtHeight.Name = "txtHeight"
        Me.txtHeight.Size = New System.Drawing.Size(60, 20)
        Me.txtHeight.TabIndex = 7
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.Label5.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Label5.Location = New System.Drawing.Point(8, 44)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(58, 15)
        Me.Label5.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Line Width:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.Label4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Label4.Location = New System.Drawing.Point(28, 12)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(37, 15)
        Me.Label4.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Height:"
        '
        'lstFormat
        '
        Me.lstFormat.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstFormat.Location = New System.Drawing.Point(11, 75)
        Me.lstFormat.Name = "lstFormat"
        Me.lstFormat.Size = New System.Drawing.Size(223, 78)
        Me.lstFormat.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.Label3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Label3.Location = New System.Drawing.Point(10, 58)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(75, 15)
        Me.Label3.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Export Format:"
        '
        'txtTo
        '
        '
        '
        '
        Me.txtTo.Border.Class = "TextBoxBorder"
        Me.txtTo.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtTo.Location = New System.Drawing.Point(8, 24)
        Me.txtTo.Name = "txtTo"
        Me.txtTo.Size = New System.Drawing.Size(359, 20)
        Me.txtTo.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.Label2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Label2.Location = New System.Drawing.Point(7, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 15)
        Me.Label2.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Export To:"
        '
        'txtFrom
        '
        '
        '
        '
        Me.txtFrom.Border.Class = "TextBoxBorder"
        Me.txtFrom.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtFrom.Location = New System.Drawing.Point(15, 23)
        Me.txtFrom.Name = "txtFrom"
        Me.txtFrom.Size = New System.Drawing.Size(408, 20)
        Me.txtFrom.TabIndex = 17
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.Label1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Label1.Location = New System.Drawing.Point(14, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(66, 15)
        Me.Label1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Export From:"
        '
        'grpSettings
        '
        Me.grpSettings.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.grpSettings.CanvasColor = System.Drawing.SystemColors.Control
        Me.grpSettings.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.grpSettings.Controls.Add(Me.txtHeight)
        Me.grpSettings.Controls.Add(Me.txtLineWidth)
        Me.grpSettings.Controls.Add(Me.Label4)
        Me.grpSettings.Controls.Add(Me.Label5)
        Me.grpSettings.DisabledBackColor = System.Drawing.Color.Empty
        Me.grpSettings.DrawTitleBox = False
        Me.grpSettings.Location = New System.Drawing.Point(250, 61)
        Me.grpSettings.Name = "grpSettings"
        Me.grpSettings.Size = New System.Drawing.Size(144, 92)
        '
        '
        '
        Me.grpSettings.Style.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.grpSettings.Style.BackColorGradientAngle = 90
        Me.grpSettings.Style.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.grpSettings.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.grpSettings.Style.BorderBottomWidth = 1
        Me.grpSettings.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.grpSettings.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.grpSettings.Style.BorderLeftWidth = 1
        Me.grpSettings.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.grpSettings.Style.BorderRightWidth = 1
        Me.grpSettings.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.grpSettings.Style.BorderTopWidth = 1
        Me.grpSettings.Style.CornerDiameter = 4
        Me.grpSettings.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded
        Me.grpSettings.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.grpSettings.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        '
        '
        '
        Me.grpSettings.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.grpSettings.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.grpSettings.TabIndex = 21
        Me.grpSettings.Text = "Settings in Pixels"
        '
        'GroupPanel1
        '
        Me.GroupPanel1.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.GroupPanel1.CanvasColor = System.Drawing.SystemColors.Control
        Me.GroupPanel1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.GroupPanel1.Controls.Add(Me.btnFolder)
        Me.GroupPanel1.Controls.Add(Me.lstFormat)
        Me.GroupPanel1.Controls.Add(Me.grpSettings)
        Me.GroupPanel1.Controls.Add(Me.Label2)
        Me.GroupPanel1.Controls.Add(Me.txtTo)
        Me.GroupPanel1.Controls.Add(Me.Label3)
        Me.GroupPanel1.DisabledBackColor = System.Drawing.Color.Empty
        Me.GroupPanel1.DrawTitleBox = False
        Me.GroupPanel1.Location = New System.Drawing.Point(15, 63)
        Me.GroupPanel1.Name = "GroupPanel1"
        Me.GroupPanel1.Size = New System.Drawing.Size(408, 188)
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
        Me.GroupPanel1.TabIndex = 22
        Me.GroupPanel1.Text = "Output"
        '
        'PanelEx1
        '
        '
        '
        '
        Me.PanelEx1.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelEx1.Controls.Add(Me.GroupPanel1)
        Me.PanelEx1.Controls.Add(Me.Label1)
        Me.PanelEx1.Controls.Add(Me.btnCancel)
        Me.PanelEx1.Controls.Add(Me.txtFrom)
        Me.PanelEx1.Controls.Add(Me.btnOK)
        Me.PanelEx1.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx1.Location = New System.Drawing.Point(0, 0)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Size = New System.Drawing.Size(444, 291)
        '
        '
        '
        Me.PanelEx1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx1.Style.GradientAngle = 90
        Me.PanelEx1.TabIndex = 23
        '
        'btnFolder
        '
        Me.btnFolder.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnFolder.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.btnFolder.Location = New System.Drawing.Point(373, 24)
        Me.btnFolder.Name = "btnFolder"
        Me.btnFolder.Size = New System.Drawing.Size(26, 22)
        Me.btnFolder.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.btnFolder.TabIndex = 22
        Me.btnFolder.Text = "..."
        '
        'ExportForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(444, 291)
        Me.Controls.Add(Me.PanelEx1)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ExportForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ExportForm"
        Me.grpSettings.ResumeLayout(False)
        Me.grpSettings.PerformLayout()
        Me.GroupPanel1.ResumeLayout(False)
        Me.GroupPanel1.PerformLayout()
        Me.PanelEx1.ResumeLayout(False)
        Me.PanelEx1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCancel As DevComponents.DotNetBar.ButtonX
    Friend WithEvents btnOK As DevComponents.DotNetBar.ButtonX

    Friend WithEvents txtLineWidth As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents txtHeight As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents Label5 As DevComponents.DotNetBar.LabelX
    Friend WithEvents Label4 As DevComponents.DotNetBar.LabelX
    Friend WithEvents lstFormat As System.Windows.Forms.ListBox
    Friend WithEvents Label3 As DevComponents.DotNetBar.LabelX
    Friend WithEvents txtTo As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents Label2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents txtFrom As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents Label1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents grpSettings As DevComponents.DotNetBar.Controls.GroupPanel
    Friend WithEvents GroupPanel1 As DevComponents.DotNetBar.Controls.GroupPanel
    Friend WithEvents PanelEx1 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents btnFolder As DevComponents.DotNetBar.ButtonX
End Class
