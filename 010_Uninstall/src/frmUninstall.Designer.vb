<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUninstall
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUninstall))
        Me.Label1 = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.lblProduct = New System.Windows.Forms.Label
        Me.pnlSeparator1 = New System.Windows.Forms.Panel
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.pnlWelcome = New System.Windows.Forms.Panel
        Me.lblWelcome = New System.Windows.Forms.Label
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.pnlProgress = New System.Windows.Forms.Panel
        Me.lblProgressStatus = New System.Windows.Forms.Label
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.lblProgressHdr = New System.Windows.Forms.Label
        Me.TabPage6 = New System.Windows.Forms.TabPage
        Me.pnlFinish = New System.Windows.Forms.Panel
        Me.lblFinishedHdr = New System.Windows.Forms.Label
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.pnlSettings = New System.Windows.Forms.Panel
        Me.chkKeepUserDatabase = New System.Windows.Forms.CheckBox
        Me.chkKeepGlobalSettings = New System.Windows.Forms.CheckBox
        Me.chkKeepPictureDB = New System.Windows.Forms.CheckBox
        Me.chkKeepSettings = New System.Windows.Forms.CheckBox
        Me.lblWhatToRemoveHdr = New System.Windows.Forms.Label
        Me.lblBackButton = New System.Windows.Forms.Label
        Me.lblNextButton = New System.Windows.Forms.Label
        Me.lblCancelButton = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.pnlWelcome.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.pnlProgress.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.pnlFinish.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.pnlSettings.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.Label1.Location = New System.Drawing.Point(110, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(179, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "GalriNex Uninstall"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(28, 14)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(55, 52)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'lblProduct
        '
        Me.lblProduct.AutoSize = True
        Me.lblProduct.Location = New System.Drawing.Point(120, 43)
        Me.lblProduct.Name = "lblProduct"
        Me.lblProduct.Size = New System.Drawing.Size(54, 13)
        Me.lblProduct.TabIndex = 2
        Me.lblProduct.Text = "lblProduct"
        '
        'pnlSeparator1
        '
        Me.pnlSeparator1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.pnlSeparator1.Location = New System.Drawing.Point(17, 71)
        Me.pnlSeparator1.Name = "pnlSeparator1"
        Me.pnlSeparator1.Size = New System.Drawing.Size(375, 3)
        Me.pnlSeparator1.TabIndex = 3
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(17, 80)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(375, 268)
        Me.TabControl1.TabIndex = 4
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.pnlWelcome)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(367, 271)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Welcome"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'pnlWelcome
        '
        Me.pnlWelcome.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.pnlWelcome.Controls.Add(Me.lblWelcome)
        Me.pnlWelcome.Location = New System.Drawing.Point(3, 3)
        Me.pnlWelcome.Name = "pnlWelcome"
        Me.pnlWelcome.Size = New System.Drawing.Size(358, 318)
        Me.pnlWelcome.TabIndex = 0
        '
        'lblWelcome
        '
        Me.lblWelcome.AutoSize = True
        Me.lblWelcome.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWelcome.Location = New System.Drawing.Point(12, 11)
        Me.lblWelcome.Name = "lblWelcome"
        Me.lblWelcome.Size = New System.Drawing.Size(80, 16)
        Me.lblWelcome.TabIndex = 0
        Me.lblWelcome.Text = "lblWelcome"
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.pnlProgress)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(367, 271)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Progress"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'pnlProgress
        '
        Me.pnlProgress.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.pnlProgress.Controls.Add(Me.lblProgressStatus)
        Me.pnlProgress.Controls.Add(Me.ProgressBar1)
        Me.pnlProgress.Controls.Add(Me.lblProgressHdr)
        Me.pnlProgress.Location = New System.Drawing.Point(0, 0)
        Me.pnlProgress.Name = "pnlProgress"
        Me.pnlProgress.Size = New System.Drawing.Size(367, 327)
        Me.pnlProgress.TabIndex = 0
        '
        'lblProgressStatus
        '
        Me.lblProgressStatus.AutoSize = True
        Me.lblProgressStatus.Location = New System.Drawing.Point(18, 106)
        Me.lblProgressStatus.Name = "lblProgressStatus"
        Me.lblProgressStatus.Size = New System.Drawing.Size(88, 13)
        Me.lblProgressStatus.TabIndex = 2
        Me.lblProgressStatus.Text = "lblProgressStatus"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.BackColor = System.Drawing.Color.Maroon
        Me.ProgressBar1.Location = New System.Drawing.Point(19, 144)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(337, 10)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar1.TabIndex = 1
        '
        'lblProgressHdr
        '
        Me.lblProgressHdr.Location = New System.Drawing.Point(9, 24)
        Me.lblProgressHdr.Name = "lblProgressHdr"
        Me.lblProgressHdr.Size = New System.Drawing.Size(347, 59)
        Me.lblProgressHdr.TabIndex = 0
        Me.lblProgressHdr.Text = "lblProgressHdr"
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.pnlFinish)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage6.Size = New System.Drawing.Size(367, 271)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "Finish"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'pnlFinish
        '
        Me.pnlFinish.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.pnlFinish.Controls.Add(Me.lblFinishedHdr)
        Me.pnlFinish.Location = New System.Drawing.Point(0, 0)
        Me.pnlFinish.Name = "pnlFinish"
        Me.pnlFinish.Size = New System.Drawing.Size(371, 327)
        Me.pnlFinish.TabIndex = 0
        '
        'lblFinishedHdr
        '
        Me.lblFinishedHdr.Location = New System.Drawing.Point(7, 8)
        Me.lblFinishedHdr.Name = "lblFinishedHdr"
        Me.lblFinishedHdr.Size = New System.Drawing.Size(354, 100)
        Me.lblFinishedHdr.TabIndex = 0
        Me.lblFinishedHdr.Text = "lblFinishedHdr"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.pnlSettings)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(367, 242)
        Me.TabPage2.TabIndex = 6
        Me.TabPage2.Text = "Settings"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'pnlSettings
        '
        Me.pnlSettings.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.pnlSettings.Controls.Add(Me.chkKeepUserDatabase)
        Me.pnlSettings.Controls.Add(Me.chkKeepGlobalSettings)
        Me.pnlSettings.Controls.Add(Me.chkKeepPictureDB)
        Me.pnlSettings.Controls.Add(Me.chkKeepSettings)
        Me.pnlSettings.Controls.Add(Me.lblWhatToRemoveHdr)
        Me.pnlSettings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSettings.Location = New System.Drawing.Point(3, 3)
        Me.pnlSettings.Name = "pnlSettings"
        Me.pnlSettings.Size = New System.Drawing.Size(361, 236)
        Me.pnlSettings.TabIndex = 0
        '
        'chkKeepUserDatabase
        '
        Me.chkKeepUserDatabase.AutoSize = True
        Me.chkKeepUserDatabase.Location = New System.Drawing.Point(73, 184)
        Me.chkKeepUserDatabase.Name = "chkKeepUserDatabase"
        Me.chkKeepUserDatabase.Size = New System.Drawing.Size(183, 17)
        Me.chkKeepUserDatabase.TabIndex = 5
        Me.chkKeepUserDatabase.Text = "Keep User Permissions Database"
        Me.chkKeepUserDatabase.UseVisualStyleBackColor = True
        '
        'chkKeepGlobalSettings
        '
        Me.chkKeepGlobalSettings.AutoSize = True
        Me.chkKeepGlobalSettings.Location = New System.Drawing.Point(73, 161)
        Me.chkKeepGlobalSettings.Name = "chkKeepGlobalSettings"
        Me.chkKeepGlobalSettings.Size = New System.Drawing.Size(148, 17)
        Me.chkKeepGlobalSettings.TabIndex = 4
        Me.chkKeepGlobalSettings.Text = "Keep Global User settings"
        Me.chkKeepGlobalSettings.UseVisualStyleBackColor = True
        '
        'chkKeepPictureDB
        '
        Me.chkKeepPictureDB.AutoSize = True
        Me.chkKeepPictureDB.Location = New System.Drawing.Point(73, 138)
        Me.chkKeepPictureDB.Name = "chkKeepPictureDB"
        Me.chkKeepPictureDB.Size = New System.Drawing.Size(168, 17)
        Me.chkKeepPictureDB.TabIndex = 3
        Me.chkKeepPictureDB.Text = "Keep Local Catalog Database"
        Me.chkKeepPictureDB.UseVisualStyleBackColor = True
        '
        'chkKeepSettings
        '
        Me.chkKeepSettings.AutoSize = True
        Me.chkKeepSettings.Location = New System.Drawing.Point(73, 115)
        Me.chkKeepSettings.Name = "chkKeepSettings"
        Me.chkKeepSettings.Size = New System.Drawing.Size(166, 17)
        Me.chkKeepSettings.TabIndex = 2
        Me.chkKeepSettings.Text = "Keep Local GalriNex settings"
        Me.chkKeepSettings.UseVisualStyleBackColor = True
        '
        'lblWhatToRemoveHdr
        '
        Me.lblWhatToRemoveHdr.Location = New System.Drawing.Point(13, 26)
        Me.lblWhatToRemoveHdr.Name = "lblWhatToRemoveHdr"
        Me.lblWhatToRemoveHdr.Size = New System.Drawing.Size(337, 59)
        Me.lblWhatToRemoveHdr.TabIndex = 1
        Me.lblWhatToRemoveHdr.Text = "lblWhatToRemoveHdr"
        '
        'lblBackButton
        '
        Me.lblBackButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblBackButton.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.lblBackButton.Location = New System.Drawing.Point(177, 358)
        Me.lblBackButton.Name = "lblBackButton"
        Me.lblBackButton.Size = New System.Drawing.Size(61, 23)
        Me.lblBackButton.TabIndex = 5
        Me.lblBackButton.Text = "< Back"
        Me.lblBackButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblNextButton
        '
        Me.lblNextButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblNextButton.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.lblNextButton.Location = New System.Drawing.Point(244, 358)
        Me.lblNextButton.Name = "lblNextButton"
        Me.lblNextButton.Size = New System.Drawing.Size(61, 23)
        Me.lblNextButton.TabIndex = 6
        Me.lblNextButton.Text = "Next >"
        Me.lblNextButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCancelButton
        '
        Me.lblCancelButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblCancelButton.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.lblCancelButton.Location = New System.Drawing.Point(311, 358)
        Me.lblCancelButton.Name = "lblCancelButton"
        Me.lblCancelButton.Size = New System.Drawing.Size(61, 23)
        Me.lblCancelButton.TabIndex = 7
        Me.lblCancelButton.Text = "Cancel"
        Me.lblCancelButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Panel1.Location = New System.Drawing.Point(17, 357)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(375, 3)
        Me.Panel1.TabIndex = 8
        '
        'frmUninstall
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(417, 395)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.lblCancelButton)
        Me.Controls.Add(Me.lblNextButton)
        Me.Controls.Add(Me.lblBackButton)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.pnlSeparator1)
        Me.Controls.Add(Me.lblProduct)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label1)
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmUninstall"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmSetup"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.pnlWelcome.ResumeLayout(False)
        Me.pnlWelcome.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.pnlProgress.ResumeLayout(False)
        Me.pnlProgress.PerformLayout()
        Me.TabPage6.ResumeLayout(False)
        Me.pnlFinish.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.pnlSettings.ResumeLayout(False)
        Me.pnlSettings.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblProduct As System.Windows.Forms.Label
    Friend WithEvents pnlSeparator1 As System.Windows.Forms.Panel
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents pnlWelcome As System.Windows.Forms.Panel
    Friend WithEvents lblWelcome As System.Windows.Forms.Label
    Friend WithEvents lblBackButton As System.Windows.Forms.Label
    Friend WithEvents lblNextButton As System.Windows.Forms.Label
    Friend WithEvents lblCancelButton As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents pnlProgress As System.Windows.Forms.Panel
    Friend WithEvents lblProgressStatus As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents lblProgressHdr As System.Windows.Forms.Label
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents pnlFinish As System.Windows.Forms.Panel
    Friend WithEvents lblFinishedHdr As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents pnlSettings As System.Windows.Forms.Panel
    Friend WithEvents chkKeepUserDatabase As System.Windows.Forms.CheckBox
    Friend WithEvents chkKeepGlobalSettings As System.Windows.Forms.CheckBox
    Friend WithEvents chkKeepPictureDB As System.Windows.Forms.CheckBox
    Friend WithEvents chkKeepSettings As System.Windows.Forms.CheckBox
    Friend WithEvents lblWhatToRemoveHdr As System.Windows.Forms.Label
End Class
