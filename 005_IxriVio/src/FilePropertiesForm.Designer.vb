<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FilePropertiesForm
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
        Me.ButtonX2 = New DevComponents.DotNetBar.ButtonX
        Me.ButtonX1 = New DevComponents.DotNetBar.ButtonX
        Me.GroupPanel1 = New DevComponents.DotNetBar.Controls.GroupPanel
        Me.chkSystem = New DevComponents.DotNetBar.Controls.CheckBoxX
        Me.chkArchive = New DevComponents.DotNetBar.Controls.CheckBoxX
        Me.chkHidden = New DevComponents.DotNetBar.Controls.CheckBoxX
        Me.chkReadOnly = New DevComponents.DotNetBar.Controls.CheckBoxX
        Me.lblModified = New DevComponents.DotNetBar.LabelX
        Me.lblSize = New DevComponents.DotNetBar.LabelX
        Me.lblType = New DevComponents.DotNetBar.LabelX
        Me.lblLocation = New DevComponents.DotNetBar.LabelX
        Me.lblFileName = New DevComponents.DotNetBar.LabelX
        Me.Label6 = New DevComponents.DotNetBar.LabelX
        Me.Label5 = New DevComponents.DotNetBar.LabelX
        Me.Label4 = New DevComponents.DotNetBar.LabelX
        Me.Label3 = New DevComponents.DotNetBar.LabelX
        Me.Label2 = New DevComponents.DotNetBar.LabelX
        Me.Label1 = New DevComponents.DotNetBar.LabelX
        Me.PanelEx1 = New DevComponents.DotNetBar.PanelEx
        Me.GroupPanel1.SuspendLayout()
        Me.PanelEx1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonX2
        '
        Me.ButtonX2.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonX2.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonX2.Location = New System.Drawing.Point(314, 210)
        Me.ButtonX2.Name = "ButtonX2"
        Me.ButtonX2.Size = New System.Drawing.Size(76, 24)
        Me.ButtonX2.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ButtonX2.TabIndex = 5
        Me.ButtonX2.Text = "Cancel"
        '
        'ButtonX1
        '
        Me.ButtonX1.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonX1.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonX1.Location = New System.Drawing.Point(230, 210)
        Me.ButtonX1.Name = "ButtonX1"
        Me.ButtonX1.Size = New System.Drawing.Size(76, 24)
        Me.ButtonX1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ButtonX1.TabIndex = 4
        Me.ButtonX1.Text = "Apply"
        '
        'GroupPanel1
        '
        Me.GroupPanel1.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.GroupPanel1.CanvasColor = System.Drawing.SystemColors.Control
        Me.GroupPanel1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.GroupPanel1.Controls.Add(Me.chkSystem)
        Me.GroupPanel1.Controls.Add(Me.chkArchive)
        Me.GroupPanel1.Controls.Add(Me.chkHidden)
        Me.GroupPanel1.Controls.Add(Me.chkReadOnly)
        Me.GroupPanel1.Controls.Add(Me.lblModified)
        Me.GroupPanel1.Controls.Add(Me.lblSize)
        Me.GroupPanel1.Controls.Add(Me.lblType)
        Me.GroupPanel1.Controls.Add(Me.lblLocation)
        Me.GroupPanel1.Controls.Add(Me.lblFileName)
        Me.GroupPanel1.Controls.Add(Me.Label6)
        Me.GroupPanel1.Controls.Add(Me.Label5)
        Me.GroupPanel1.Controls.Add(Me.Label4)
        Me.GroupPanel1.Controls.Add(Me.Label3)
        Me.GroupPanel1.Controls.Add(Me.Label2)
        Me.GroupPanel1.Controls.Add(Me.Label1)
        Me.GroupPanel1.Location = New System.Drawing.Point(4, 9)
        Me.GroupPanel1.Name = "GroupPanel1"
        Me.GroupPanel1.Size = New System.Drawing.Size(400, 190)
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
        Me.GroupPanel1.Style.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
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
        Me.GroupPanel1.TabIndex = 3
        '
        'chkSystem
        '
        Me.chkSystem.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkSystem.Enabled = False
        Me.chkSystem.Location = New System.Drawing.Point(308, 161)
        Me.chkSystem.Name = "chkSystem"
        Me.chkSystem.Size = New System.Drawing.Size(84, 16)
        Me.chkSystem.TabIndex = 14
        Me.chkSystem.Text = "System"
        '
        'chkArchive
        '
        Me.chkArchive.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkArchive.Location = New System.Drawing.Point(218, 161)
        Me.chkArchive.Name = "chkArchive"
        Me.chkArchive.Size = New System.Drawing.Size(84, 16)
        Me.chkArchive.TabIndex = 13
        Me.chkArchive.Text = "Archive"
        '
        'chkHidden
        '
        Me.chkHidden.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkHidden.Location = New System.Drawing.Point(128, 161)
        Me.chkHidden.Name = "chkHidden"
        Me.chkHidden.Size = New System.Drawing.Size(72, 16)
        Me.chkHidden.TabIndex = 12
        Me.chkHidden.Text = "Hidden"
        '
        'chkReadOnly
        '
        Me.chkReadOnly.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkReadOnly.Location = New System.Drawing.Point(38, 161)
        Me.chkReadOnly.Name = "chkReadOnly"
        Me.chkReadOnly.Size = New System.Drawing.Size(84, 16)
        Me.chkReadOnly.TabIndex = 11
        Me.chkReadOnly.Text = "Read Only"
        '
        'lblModified
        '
        Me.lblModified.Location = New System.Drawing.Point(73, 112)
        Me.lblModified.Name = "lblModified"
        Me.lblModified.Size = New System.Drawing.Size(312, 16)
        Me.lblModified.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.lblModified.TabIndex = 10
        '
        'lblSize
        '
        Me.lblSize.Location = New System.Drawing.Point(73, 86)
        Me.lblSize.Name = "lblSize"
        Me.lblSize.Size = New System.Drawing.Size(312, 16)
        Me.lblSize.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.lblSize.TabIndex = 9
        '
        'lblType
        '
        Me.lblType.Location = New System.Drawing.Point(73, 60)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(312, 16)
        Me.lblType.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.lblType.TabIndex = 8
        '
        'lblLocation
        '
        Me.lblLocation.Location = New System.Drawing.Point(73, 34)
        Me.lblLocation.Name = "lblLocation"
        Me.lblLocation.Size = New System.Drawing.Size(312, 16)
        Me.lblLocation.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.lblLocation.TabIndex = 7
        '
        'lblFileName
        '
        Me.lblFileName.Location = New System.Drawing.Point(73, 8)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.Size = New System.Drawing.Size(312, 16)
        Me.lblFileName.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.lblFileName.TabIndex = 6
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 138)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(54, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Attributes:"
        Me.Label6.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 112)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(50, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Modified:"
        Me.Label5.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 86)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(30, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Size:"
        Me.Label4.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 60)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(34, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Type:"
        Me.Label3.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 34)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(51, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Location:"
        Me.Label2.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(57, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "File Name:"
        Me.Label1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        '
        'PanelEx1
        '
        Me.PanelEx1.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelEx1.Controls.Add(Me.ButtonX1)
        Me.PanelEx1.Controls.Add(Me.ButtonX2)
        Me.PanelEx1.Controls.Add(Me.GroupPanel1)
        Me.PanelEx1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx1.Location = New System.Drawing.Point(0, 0)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Size = New System.Drawing.Size(412, 243)
        Me.PanelEx1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx1.Style.GradientAngle = 90
        Me.PanelEx1.TabIndex = 6
        '
        'FilePropertiesForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(412, 243)
        Me.Controls.Add(Me.PanelEx1)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FilePropertiesForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "File Properties"
        Me.GroupPanel1.ResumeLayout(False)
        Me.GroupPanel1.PerformLayout()
        Me.PanelEx1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonX2 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonX1 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents GroupPanel1 As DevComponents.DotNetBar.Controls.GroupPanel
    Friend WithEvents chkSystem As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkArchive As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkHidden As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkReadOnly As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents lblModified As DevComponents.DotNetBar.LabelX
    Friend WithEvents lblSize As DevComponents.DotNetBar.LabelX
    Friend WithEvents lblType As DevComponents.DotNetBar.LabelX
    Friend WithEvents lblLocation As DevComponents.DotNetBar.LabelX
    Friend WithEvents lblFileName As DevComponents.DotNetBar.LabelX
    Friend WithEvents Label6 As DevComponents.DotNetBar.LabelX
    Friend WithEvents Label5 As DevComponents.DotNetBar.LabelX
    Friend WithEvents Label4 As DevComponents.DotNetBar.LabelX
    Friend WithEvents Label3 As DevComponents.DotNetBar.LabelX
    Friend WithEvents Label2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents Label1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents PanelEx1 As DevComponents.DotNetBar.PanelEx
End Class
