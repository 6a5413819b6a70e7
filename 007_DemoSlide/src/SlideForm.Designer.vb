<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SlideForm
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SlideForm))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.lblStartOver = New System.Windows.Forms.Label
        Me.lblBack = New System.Windows.Forms.Label
        Me.lblForward = New System.Windows.Forms.Label
        Me.chkDoNotShow = New System.Windows.Forms.CheckBox
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.btnRunGalriNex = New System.Windows.Forms.Button
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(750, 518)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'lblStartOver
        '
        Me.lblStartOver.AutoSize = True
        Me.lblStartOver.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblStartOver.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.lblStartOver.Location = New System.Drawing.Point(39, 529)
        Me.lblStartOver.Name = "lblStartOver"
        Me.lblStartOver.Size = New System.Drawing.Size(55, 13)
        Me.lblStartOver.TabIndex = 1
        Me.lblStartOver.Text = "Start Over"
        '
        'lblBack
        '
        Me.lblBack.AutoSize = True
        Me.lblBack.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblBack.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.lblBack.Location = New System.Drawing.Point(192, 529)
        Me.lblBack.Name = "lblBack"
        Me.lblBack.Size = New System.Drawing.Size(44, 13)
        Me.lblBack.TabIndex = 2
        Me.lblBack.Text = "<- Back"
        '
        'lblForward
        '
        Me.lblForward.AutoSize = True
        Me.lblForward.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblForward.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.lblForward.Location = New System.Drawing.Point(282, 529)
        Me.lblForward.Name = "lblForward"
        Me.lblForward.Size = New System.Drawing.Size(57, 13)
        Me.lblForward.TabIndex = 3
        Me.lblForward.Text = "Forward ->"
        '
        'chkDoNotShow
        '
        Me.chkDoNotShow.AutoSize = True
        Me.chkDoNotShow.ForeColor = System.Drawing.Color.White
        Me.chkDoNotShow.Location = New System.Drawing.Point(397, 528)
        Me.chkDoNotShow.Name = "chkDoNotShow"
        Me.chkDoNotShow.Size = New System.Drawing.Size(196, 17)
        Me.chkDoNotShow.TabIndex = 4
        Me.chkDoNotShow.Text = "Do Not ShowThis Slide Show Again"
        Me.chkDoNotShow.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        '
        'btnRunGalriNex
        '
        Me.btnRunGalriNex.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRunGalriNex.Location = New System.Drawing.Point(248, 210)
        Me.btnRunGalriNex.Name = "btnRunGalriNex"
        Me.btnRunGalriNex.Size = New System.Drawing.Size(246, 56)
        Me.btnRunGalriNex.TabIndex = 5
        Me.btnRunGalriNex.Text = "Run GalriNex Now"
        Me.btnRunGalriNex.UseVisualStyleBackColor = True
        '
        'SlideForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(750, 559)
        Me.Controls.Add(Me.btnRunGalriNex)
        Me.Controls.Add(Me.chkDoNotShow)
        Me.Controls.Add(Me.lblForward)
        Me.Controls.Add(Me.lblBack)
        Me.Controls.Add(Me.lblStartOver)
        Me.Controls.Add(Me.PictureBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "SlideForm"
        Me.Text = "SlideForm"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblStartOver As System.Windows.Forms.Label
    Friend WithEvents lblBack As System.Windows.Forms.Label
    Friend WithEvents lblForward As System.Windows.Forms.Label
    Friend WithEvents chkDoNotShow As System.Windows.Forms.CheckBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents btnRunGalriNex As System.Windows.Forms.Button
End Class
