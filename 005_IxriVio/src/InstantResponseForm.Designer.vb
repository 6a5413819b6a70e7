<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InstantResponseForm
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
        Me.chkStandby = New System.Windows.Forms.CheckBox
        Me.chkPreload = New System.Windows.Forms.CheckBox
        Me.btnRestore = New System.Windows.Forms.Button
        Me.btnExit = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'chkStandby
        '
        Me.chkStandby.AutoSize = True
        Me.chkStandby.Location = New System.Drawing.Point(12, 12)
        Me.chkStandby.Name = "chkStandby"
        Me.chkStandby.Size = New System.Drawing.Size(200, 17)
        Me.chkStandby.TabIndex = 0
        Me.chkStandby.Text = "Stay in standby when closed"
        '
        'chkPreload
        '
        Me.chkPreload.AutoSize = True
        Me.chkPreload.Location = New System.Drawing.Point(12, 36)
        Me.chkPreload.Name = "chkPreload"
        Me.chkPreload.Size = New System.Drawing.Size(200, 17)
        Me.chkPreload.TabIndex = 1
        Me.chkPreload.Text = "Load at logon"
        '
        'btnRestore
        '
        Me.btnRestore.Location = New System.Drawing.Point(12, 64)
        Me.btnRestore.Name = "btnRestore"
        Me.btnRestore.Size = New System.Drawing.Size(90, 23)
        Me.btnRestore.TabIndex = 2
        Me.btnRestore.Text = "Open"
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(112, 64)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(90, 23)
        Me.btnExit.TabIndex = 3
        Me.btnExit.Text = "Exit"
        '
        'InstantResponseForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(214, 99)
        Me.Controls.Add(Me.chkStandby)
        Me.Controls.Add(Me.chkPreload)
        Me.Controls.Add(Me.btnRestore)
        Me.Controls.Add(Me.btnExit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "InstantResponseForm"
        Me.ShowInTaskbar = False
        Me.Text = "Instant Response"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkStandby As System.Windows.Forms.CheckBox
    Friend WithEvents chkPreload As System.Windows.Forms.CheckBox
    Friend WithEvents btnRestore As System.Windows.Forms.Button
    Friend WithEvents btnExit As System.Windows.Forms.Button
End Class
