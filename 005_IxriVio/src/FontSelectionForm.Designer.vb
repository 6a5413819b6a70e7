Imports System.Drawing.Text
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FontSelectionForm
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
        Me.lblSize = New System.Windows.Forms.Label
        Me.lblStyle = New System.Windows.Forms.Label
        Me.lblFont = New System.Windows.Forms.Label
        Me.btnCancel = New DevComponents.DotNetBar.ButtonX
        Me.btnOK = New DevComponents.DotNetBar.ButtonX
        Me.Label4 = New DevComponents.DotNetBar.LabelX
        Me.txtExample = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.Label3 = New DevComponents.DotNetBar.LabelX
        Me.Label2 = New DevComponents.DotNetBar.LabelX
        Me.Label1 = New DevComponents.DotNetBar.LabelX
        Me.lstSize = New System.Windows.Forms.ListBox
        Me.lstStyle = New System.Windows.Forms.ListBox
        Me.lstFont = New System.Windows.Forms.ListBox
        Me.PanelEx1 = New DevComponents.DotNetBar.PanelEx
        Me.PanelEx1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblSize
        '
        Me.lblSize.BackColor = System.Drawing.Color.White
        Me.lblSize.Location = New System.Drawing.Point(274, 24)
        Me.lblSize.Name = "lblSize"
        Me.lblSize.Size = New System.Drawing.Size(39, 18)
        Me.lblSize.TabIndex = 29
        '
        'lblStyle
        '
        Me.lblStyle.BackColor = System.Drawing.Color.White
        Me.lblStyle.Location = New System.Drawing.Point(192, 24)
        Me.lblStyle.Name = "lblStyle"
        Me.lblStyle.Size = New System.Drawing.Size(72, 18)
        Me.lblStyle.TabIndex = 28
        '
        'lblFont
        '
        Me.lblFont.BackColor = System.Drawing.Color.White
        Me.lblFont.Location = New System.Drawing.Point(8, 24)
        Me.lblFont.Name = "lblFont"
        Me.lblFont.Size = New System.Drawing.Size(175, 18)
        Me.lblFont.TabIndex = 27
        '
        'btnCancel
        '
        Me.btnCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnCancel.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.btnCancel.Location = New System.Drawing.Point(172, 215)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(72, 22)
        Me.btnCancel.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.btnCancel.TabIndex = 26
        Me.btnCancel.Text = "Cancel"
        '
        'btnOK
        '
        Me.btnOK.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnOK.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.btnOK.Location = New System.Drawing.Point(80, 215)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(72, 22)
        Me.btnOK.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.btnOK.TabIndex = 25
        Me.btnOK.Text = "OK"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(139, 153)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(59, 15)
        Me.Label4.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.Label4.TabIndex = 24
        Me.Label4.Text = "Example:"
        '
        'txtExample
        '
        '
        '
        '
        Me.txtExample.Border.Class = "TextBoxBorder"
        Me.txtExample.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtExample.Location = New System.Drawing.Point(8, 170)
        Me.txtExample.Name = "txtExample"
        Me.txtExample.Size = New System.Drawing.Size(307, 21)
        Me.txtExample.TabIndex = 23
        Me.txtExample.Text = "Example Text AaBbCcDd 123"
        Me.txtExample.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(273, 7)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(34, 15)
        Me.Label3.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.Label3.TabIndex = 22
        Me.Label3.Text = "Size:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(190, 7)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 15)
        Me.Label2.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.Label2.TabIndex = 21
        Me.Label2.Text = "Font Style:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(6, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(34, 15)
        Me.Label1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "Font:"
        '
        'lstSize
        '
        Me.lstSize.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstSize.Location = New System.Drawing.Point(274, 48)
        Me.lstSize.Name = "lstSize"
        Me.lstSize.Size = New System.Drawing.Size(39, 91)
        Me.lstSize.TabIndex = 19
        '
        'lstStyle
        '
        Me.lstStyle.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstStyle.Location = New System.Drawing.Point(192, 48)
        Me.lstStyle.Name = "lstStyle"
        Me.lstStyle.Size = New System.Drawing.Size(72, 91)
        Me.lstStyle.TabIndex = 18
        '
        'lstFont
        '
        Me.lstFont.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstFont.Location = New System.Drawing.Point(8, 48)
        Me.lstFont.Name = "lstFont"
        Me.lstFont.Size = New System.Drawing.Size(175, 91)
        Me.lstFont.TabIndex = 17
        '
        'PanelEx1
        '
        Me.PanelEx1.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.PanelEx1.Controls.Add(Me.btnCancel)
        Me.PanelEx1.Controls.Add(Me.lblSize)
        Me.PanelEx1.Controls.Add(Me.lstFont)
        Me.PanelEx1.Controls.Add(Me.lblStyle)
        Me.PanelEx1.Controls.Add(Me.lstStyle)
        Me.PanelEx1.Controls.Add(Me.lblFont)
        Me.PanelEx1.Controls.Add(Me.lstSize)
        Me.PanelEx1.Controls.Add(Me.Label1)
        Me.PanelEx1.Controls.Add(Me.btnOK)
        Me.PanelEx1.Controls.Add(Me.Label2)
        Me.PanelEx1.Controls.Add(Me.Label4)
        Me.PanelEx1.Controls.Add(Me.Label3)
        Me.PanelEx1.Controls.Add(Me.txtExample)
        Me.PanelEx1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx1.Location = New System.Drawing.Point(0, 0)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Size = New System.Drawing.Size(324, 244)
        Me.PanelEx1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx1.Style.GradientAngle = 90
        Me.PanelEx1.TabIndex = 30
        '
        'FontSelectionForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(324, 244)
        Me.Controls.Add(Me.PanelEx1)
        Me.DoubleBuffered = True
        Me.Name = "FontSelectionForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select Font"
        Me.PanelEx1.ResumeLayout(False)
        Me.PanelEx1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblSize As System.Windows.Forms.Label
    Friend WithEvents lblStyle As System.Windows.Forms.Label
    Friend WithEvents lblFont As System.Windows.Forms.Label
    Friend WithEvents btnCancel As DevComponents.DotNetBar.ButtonX
    Friend WithEvents btnOK As DevComponents.DotNetBar.ButtonX
    Friend WithEvents Label4 As DevComponents.DotNetBar.LabelX
    Friend WithEvents txtExample As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents Label3 As DevComponents.DotNetBar.LabelX
    Friend WithEvents Label2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents Label1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents lstSize As System.Windows.Forms.ListBox
    Friend WithEvents lstStyle As System.Windows.Forms.ListBox
    Friend WithEvents lstFont As System.Windows.Forms.ListBox
    Friend WithEvents PanelEx1 As DevComponents.DotNetBar.PanelEx
End Class
