<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FileTypesForm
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
        Me.txtExtMask = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.txtFileMask = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.chkSort = New DevComponents.DotNetBar.Controls.CheckBoxX
        Me.Label2 = New DevComponents.DotNetBar.LabelX
        Me.Label1 = New DevComponents.DotNetBar.LabelX
        Me.lstFileTypes = New System.Windows.Forms.ListBox
        Me.PanelEx1 = New DevComponents.DotNetBar.PanelEx
        Me.btnEditFileTypes = New DevComponents.DotNetBar.ButtonX
        Me.PanelEx1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnCancel.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.btnCancel.Location = New System.Drawing.Point(140, 339)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 22)
        Me.btnCancel.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnCancel.TabIndex = 20
        Me.btnCancel.Text = "Cancel"
        '
        'btnOK
        '
        Me.btnOK.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnOK.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.btnOK.Location = New System.Drawing.Point(48, 339)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 22)
        Me.btnOK.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnOK.TabIndex = 19
        Me.btnOK.Text = "OK"
        '
        'txtExtMask
        '
        Me.txtExtMask.Border.Class = "TextBoxBorder"
        Me.txtExtMask.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtExtMask.Location = New System.Drawing.Point(137, 303)
        Me.txtExtMask.Name = "txtExtMask"
        Me.txtExtMask.Size = New System.Drawing.Size(80, 20)
        Me.txtExtMask.TabIndex = 18
        Me.txtExtMask.Text = "txtExtMask"
        '
        'txtFileMask
        '
        Me.txtFileMask.Border.Class = "TextBoxBorder"
        Me.txtFileMask.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtFileMask.Location = New System.Drawing.Point(137, 275)
        Me.txtFileMask.Name = "txtFileMask"
        Me.txtFileMask.Size = New System.Drawing.Size(80, 20)
        Me.txtFileMask.TabIndex = 17
        Me.txtFileMask.Text = "txtFileMask"
        '
        'chkSort
        '
        Me.chkSort.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkSort.Location = New System.Drawing.Point(13, 237)
        Me.chkSort.Name = "chkSort"
        Me.chkSort.Size = New System.Drawing.Size(95, 20)
        Me.chkSort.TabIndex = 16
        Me.chkSort.Text = "Sorted"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Label2.Location = New System.Drawing.Point(48, 305)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(83, 15)
        Me.Label2.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "Extension Mask:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Label1.Location = New System.Drawing.Point(51, 277)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 15)
        Me.Label1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Filename Mask:"
        '
        'lstFileTypes
        '
        Me.lstFileTypes.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstFileTypes.Location = New System.Drawing.Point(10, 11)
        Me.lstFileTypes.Name = "lstFileTypes"
        Me.lstFileTypes.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstFileTypes.Size = New System.Drawing.Size(248, 221)
        Me.lstFileTypes.TabIndex = 13
        Me.lstFileTypes.TabStop = False
        '
        'PanelEx1
        '
        Me.PanelEx1.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelEx1.Controls.Add(Me.btnEditFileTypes)
        Me.PanelEx1.Controls.Add(Me.lstFileTypes)
        Me.PanelEx1.Controls.Add(Me.btnCancel)
        Me.PanelEx1.Controls.Add(Me.Label1)
        Me.PanelEx1.Controls.Add(Me.btnOK)
        Me.PanelEx1.Controls.Add(Me.Label2)
        Me.PanelEx1.Controls.Add(Me.txtExtMask)
        Me.PanelEx1.Controls.Add(Me.chkSort)
        Me.PanelEx1.Controls.Add(Me.txtFileMask)
        Me.PanelEx1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx1.Location = New System.Drawing.Point(0, 0)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Size = New System.Drawing.Size(266, 367)
        Me.PanelEx1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx1.Style.GradientAngle = 90
        Me.PanelEx1.TabIndex = 21
        '
        'btnEditFileTypes
        '
        Me.btnEditFileTypes.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnEditFileTypes.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.btnEditFileTypes.Location = New System.Drawing.Point(158, 239)
        Me.btnEditFileTypes.Name = "btnEditFileTypes"
        Me.btnEditFileTypes.Size = New System.Drawing.Size(100, 18)
        Me.btnEditFileTypes.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnEditFileTypes.TabIndex = 21
        Me.btnEditFileTypes.Text = "Edit File Types"
        '
        'FileTypesForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(266, 367)
        Me.Controls.Add(Me.PanelEx1)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "FileTypesForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "FileTypesForm"
        Me.PanelEx1.ResumeLayout(False)
        Me.PanelEx1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCancel As DevComponents.DotNetBar.ButtonX
    Friend WithEvents btnOK As DevComponents.DotNetBar.ButtonX
    Friend WithEvents txtExtMask As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents txtFileMask As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents chkSort As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents Label2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents Label1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents lstFileTypes As System.Windows.Forms.ListBox
    Friend WithEvents PanelEx1 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents btnEditFileTypes As DevComponents.DotNetBar.ButtonX
End Class
