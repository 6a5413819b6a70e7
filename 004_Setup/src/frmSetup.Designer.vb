<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetup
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetup))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lblProduct = New System.Windows.Forms.Label()
        Me.pnlSeparator1 = New System.Windows.Forms.Panel()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.pnlWelcome = New System.Windows.Forms.Panel()
        Me.lblWelcome = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.pnlLicense = New System.Windows.Forms.Panel()
        Me.txtLicense = New System.Windows.Forms.TextBox()
        Me.rdoDecline = New System.Windows.Forms.RadioButton()
        Me.rdoAccept = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.pnlInstFolder = New System.Windows.Forms.Panel()
        Me.lblSelectDirHdr = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblBrowse = New System.Windows.Forms.Label()
        Me.txtInstallDir = New System.Windows.Forms.TextBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.pnlProgGroup = New System.Windows.Forms.Panel()
        Me.cboProgGroup = New System.Windows.Forms.ComboBox()
        Me.lblProgGroupHdr = New System.Windows.Forms.Label()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.pnlProgress = New System.Windows.Forms.Panel()
        Me.lblProgressStatus = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.lblProgressHdr = New System.Windows.Forms.Label()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.pnlFinish = New System.Windows.Forms.Panel()
        Me.chkRunNow = New System.Windows.Forms.CheckBox()
        Me.lblFinishedFtr = New System.Windows.Forms.Label()
        Me.lblFinishedRunNow = New System.Windows.Forms.Label()
        Me.lblFinishedHdr = New System.Windows.Forms.Label()
        Me.TabPage7 = New System.Windows.Forms.TabPage()
        Me.pnlFramework = New System.Windows.Forms.Panel()
        Me.pbFramework = New System.Windows.Forms.ProgressBar()
        Me.lblFrameworkStatus = New System.Windows.Forms.Label()
        Me.lblFrameworkButton = New System.Windows.Forms.Label()
        Me.lblFrameworkHdr = New System.Windows.Forms.Label()
        Me.TabPage8 = New System.Windows.Forms.TabPage()
        Me.pnlVCRuntime_INSO = New System.Windows.Forms.Panel()
        Me.ProgressBarVCR_INSO = New System.Windows.Forms.ProgressBar()
        Me.lblVCRuntimeProgress_INSO = New System.Windows.Forms.Label()
        Me.lblVCRuntimeHeader_INSO = New System.Windows.Forms.Label()
        Me.TabPage9 = New System.Windows.Forms.TabPage()
        Me.pnlVCRuntime_Pro = New System.Windows.Forms.Panel()
        Me.ProgressBarVCR_Pro = New System.Windows.Forms.ProgressBar()
        Me.lblVCRuntimeProgress_Pro = New System.Windows.Forms.Label()
        Me.lblVCRuntimeHeader_Pro = New System.Windows.Forms.Label()
        Me.lblBackButton = New System.Windows.Forms.Label()
        Me.lblNextButton = New System.Windows.Forms.Label()
        Me.lblCancelButton = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.pnlWelcome.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.pnlLicense.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.pnlInstFolder.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.pnlProgGroup.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.pnlProgress.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.pnlFinish.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        Me.pnlFramework.SuspendLayout()
        Me.TabPage8.SuspendLayout()
        Me.pnlVCRuntime_INSO.SuspendLayout()
        Me.TabPage9.SuspendLayout()
        Me.pnlVCRuntime_Pro.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.Label1.Location = New System.Drawing.Point(110, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(198, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "GalriNex Installation"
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
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Controls.Add(Me.TabPage7)
        Me.TabControl1.Controls.Add(Me.TabPage8)
        Me.TabControl1.Controls.Add(Me.TabPage9)
        Me.TabControl1.Location = New System.Drawing.Point(17, 80)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(375, 353)
        Me.TabControl1.TabIndex = 4
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.pnlWelcome)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(367, 327)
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
        Me.pnlWelcome.Size = New System.Drawing.Size(364, 324)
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
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.pnlLicense)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(367, 327)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "License"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'pnlLicense
        '
        Me.pnlLicense.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.pnlLicense.Controls.Add(Me.txtLicense)
        Me.pnlLicense.Controls.Add(Me.rdoDecline)
        Me.pnlLicense.Controls.Add(Me.rdoAccept)
        Me.pnlLicense.Controls.Add(Me.Label2)
        Me.pnlLicense.Location = New System.Drawing.Point(0, 3)
        Me.pnlLicense.Name = "pnlLicense"
        Me.pnlLicense.Size = New System.Drawing.Size(366, 328)
        Me.pnlLicense.TabIndex = 0
        '
        'txtLicense
        '
        Me.txtLicense.BackColor = System.Drawing.Color.LightGray
        Me.txtLicense.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLicense.Location = New System.Drawing.Point(0, 24)
        Me.txtLicense.Multiline = True
        Me.txtLicense.Name = "txtLicense"
        Me.txtLicense.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtLicense.Size = New System.Drawing.Size(367, 271)
        Me.txtLicense.TabIndex = 4
        '
        'rdoDecline
        '
        Me.rdoDecline.AutoSize = True
        Me.rdoDecline.BackColor = System.Drawing.Color.Transparent
        Me.rdoDecline.Checked = True
        Me.rdoDecline.Location = New System.Drawing.Point(200, 301)
        Me.rdoDecline.Name = "rdoDecline"
        Me.rdoDecline.Size = New System.Drawing.Size(71, 17)
        Me.rdoDecline.TabIndex = 3
        Me.rdoDecline.TabStop = True
        Me.rdoDecline.Text = "I disagree"
        Me.rdoDecline.UseVisualStyleBackColor = False
        '
        'rdoAccept
        '
        Me.rdoAccept.AutoSize = True
        Me.rdoAccept.BackColor = System.Drawing.Color.Transparent
        Me.rdoAccept.Location = New System.Drawing.Point(98, 301)
        Me.rdoAccept.Name = "rdoAccept"
        Me.rdoAccept.Size = New System.Drawing.Size(58, 17)
        Me.rdoAccept.TabIndex = 2
        Me.rdoAccept.Text = "I agree"
        Me.rdoAccept.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(126, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "License Aggreement"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.pnlInstFolder)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(367, 327)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "InstFolder"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'pnlInstFolder
        '
        Me.pnlInstFolder.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.pnlInstFolder.Controls.Add(Me.lblSelectDirHdr)
        Me.pnlInstFolder.Controls.Add(Me.GroupBox1)
        Me.pnlInstFolder.Location = New System.Drawing.Point(0, 6)
        Me.pnlInstFolder.Name = "pnlInstFolder"
        Me.pnlInstFolder.Size = New System.Drawing.Size(365, 284)
        Me.pnlInstFolder.TabIndex = 0
        '
        'lblSelectDirHdr
        '
        Me.lblSelectDirHdr.Location = New System.Drawing.Point(7, 10)
        Me.lblSelectDirHdr.Name = "lblSelectDirHdr"
        Me.lblSelectDirHdr.Size = New System.Drawing.Size(348, 76)
        Me.lblSelectDirHdr.TabIndex = 2
        Me.lblSelectDirHdr.Text = "lblSelectDirHdr"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.lblBrowse)
        Me.GroupBox1.Controls.Add(Me.txtInstallDir)
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(6, 113)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(354, 119)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Destination Folder"
        '
        'lblBrowse
        '
        Me.lblBrowse.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblBrowse.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.lblBrowse.Location = New System.Drawing.Point(283, 64)
        Me.lblBrowse.Name = "lblBrowse"
        Me.lblBrowse.Size = New System.Drawing.Size(61, 23)
        Me.lblBrowse.TabIndex = 8
        Me.lblBrowse.Text = "Browse"
        Me.lblBrowse.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtInstallDir
        '
        Me.txtInstallDir.Location = New System.Drawing.Point(6, 41)
        Me.txtInstallDir.Name = "txtInstallDir"
        Me.txtInstallDir.Size = New System.Drawing.Size(342, 20)
        Me.txtInstallDir.TabIndex = 0
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.pnlProgGroup)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(367, 327)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "ProgGroup"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'pnlProgGroup
        '
        Me.pnlProgGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.pnlProgGroup.Controls.Add(Me.cboProgGroup)
        Me.pnlProgGroup.Controls.Add(Me.lblProgGroupHdr)
        Me.pnlProgGroup.Location = New System.Drawing.Point(0, 0)
        Me.pnlProgGroup.Name = "pnlProgGroup"
        Me.pnlProgGroup.Size = New System.Drawing.Size(367, 327)
        Me.pnlProgGroup.TabIndex = 0
        '
        'cboProgGroup
        '
        Me.cboProgGroup.BackColor = System.Drawing.Color.LightGray
        Me.cboProgGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cboProgGroup.FormattingEnabled = True
        Me.cboProgGroup.Location = New System.Drawing.Point(7, 73)
        Me.cboProgGroup.Name = "cboProgGroup"
        Me.cboProgGroup.Size = New System.Drawing.Size(354, 243)
        Me.cboProgGroup.TabIndex = 1
        '
        'lblProgGroupHdr
        '
        Me.lblProgGroupHdr.Location = New System.Drawing.Point(12, 8)
        Me.lblProgGroupHdr.Name = "lblProgGroupHdr"
        Me.lblProgGroupHdr.Size = New System.Drawing.Size(342, 52)
        Me.lblProgGroupHdr.TabIndex = 0
        Me.lblProgGroupHdr.Text = "lblProgGroupHdr"
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.pnlProgress)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(367, 327)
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
        Me.TabPage6.Size = New System.Drawing.Size(367, 327)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "Finish"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'pnlFinish
        '
        Me.pnlFinish.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.pnlFinish.Controls.Add(Me.chkRunNow)
        Me.pnlFinish.Controls.Add(Me.lblFinishedFtr)
        Me.pnlFinish.Controls.Add(Me.lblFinishedRunNow)
        Me.pnlFinish.Controls.Add(Me.lblFinishedHdr)
        Me.pnlFinish.Location = New System.Drawing.Point(0, 0)
        Me.pnlFinish.Name = "pnlFinish"
        Me.pnlFinish.Size = New System.Drawing.Size(371, 331)
        Me.pnlFinish.TabIndex = 0
        '
        'chkRunNow
        '
        Me.chkRunNow.Location = New System.Drawing.Point(32, 253)
        Me.chkRunNow.Name = "chkRunNow"
        Me.chkRunNow.Size = New System.Drawing.Size(319, 43)
        Me.chkRunNow.TabIndex = 3
        Me.chkRunNow.Text = "Run Now"
        Me.chkRunNow.UseVisualStyleBackColor = True
        '
        'lblFinishedFtr
        '
        Me.lblFinishedFtr.Location = New System.Drawing.Point(10, 184)
        Me.lblFinishedFtr.Name = "lblFinishedFtr"
        Me.lblFinishedFtr.Size = New System.Drawing.Size(350, 45)
        Me.lblFinishedFtr.TabIndex = 2
        Me.lblFinishedFtr.Text = "lblFinishedFtr"
        '
        'lblFinishedRunNow
        '
        Me.lblFinishedRunNow.Location = New System.Drawing.Point(8, 122)
        Me.lblFinishedRunNow.Name = "lblFinishedRunNow"
        Me.lblFinishedRunNow.Size = New System.Drawing.Size(354, 45)
        Me.lblFinishedRunNow.TabIndex = 1
        Me.lblFinishedRunNow.Text = "lblFinishedRunNow"
        '
        'lblFinishedHdr
        '
        Me.lblFinishedHdr.Location = New System.Drawing.Point(7, 8)
        Me.lblFinishedHdr.Name = "lblFinishedHdr"
        Me.lblFinishedHdr.Size = New System.Drawing.Size(354, 100)
        Me.lblFinishedHdr.TabIndex = 0
        Me.lblFinishedHdr.Text = "lblFinishedHdr"
        '
        'TabPage7
        '
        Me.TabPage7.Controls.Add(Me.pnlFramework)
        Me.TabPage7.Location = New System.Drawing.Point(4, 22)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage7.Size = New System.Drawing.Size(367, 327)
        Me.TabPage7.TabIndex = 6
        Me.TabPage7.Text = "Framework"
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'pnlFramework
        '
        Me.pnlFramework.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.pnlFramework.Controls.Add(Me.pbFramework)
        Me.pnlFramework.Controls.Add(Me.lblFrameworkStatus)
        Me.pnlFramework.Controls.Add(Me.lblFrameworkButton)
        Me.pnlFramework.Controls.Add(Me.lblFrameworkHdr)
        Me.pnlFramework.Location = New System.Drawing.Point(0, 0)
        Me.pnlFramework.Name = "pnlFramework"
        Me.pnlFramework.Size = New System.Drawing.Size(367, 327)
        Me.pnlFramework.TabIndex = 0
        '
        'pbFramework
        '
        Me.pbFramework.Location = New System.Drawing.Point(17, 143)
        Me.pbFramework.Name = "pbFramework"
        Me.pbFramework.Size = New System.Drawing.Size(334, 10)
        Me.pbFramework.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.pbFramework.TabIndex = 9
        '
        'lblFrameworkStatus
        '
        Me.lblFrameworkStatus.ForeColor = System.Drawing.Color.Lime
        Me.lblFrameworkStatus.Location = New System.Drawing.Point(24, 206)
        Me.lblFrameworkStatus.Name = "lblFrameworkStatus"
        Me.lblFrameworkStatus.Size = New System.Drawing.Size(317, 45)
        Me.lblFrameworkStatus.TabIndex = 8
        Me.lblFrameworkStatus.Text = "lblFrameworkStatus"
        Me.lblFrameworkStatus.Visible = False
        '
        'lblFrameworkButton
        '
        Me.lblFrameworkButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblFrameworkButton.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.lblFrameworkButton.Location = New System.Drawing.Point(115, 168)
        Me.lblFrameworkButton.Name = "lblFrameworkButton"
        Me.lblFrameworkButton.Size = New System.Drawing.Size(148, 23)
        Me.lblFrameworkButton.TabIndex = 7
        Me.lblFrameworkButton.Text = "Install Framework >"
        Me.lblFrameworkButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblFrameworkHdr
        '
        Me.lblFrameworkHdr.Location = New System.Drawing.Point(7, 14)
        Me.lblFrameworkHdr.Name = "lblFrameworkHdr"
        Me.lblFrameworkHdr.Size = New System.Drawing.Size(354, 79)
        Me.lblFrameworkHdr.TabIndex = 2
        Me.lblFrameworkHdr.Text = "lblFrameworkHdr"
        '
        'TabPage8
        '
        Me.TabPage8.Controls.Add(Me.pnlVCRuntime_INSO)
        Me.TabPage8.Location = New System.Drawing.Point(4, 22)
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage8.Size = New System.Drawing.Size(367, 327)
        Me.TabPage8.TabIndex = 7
        Me.TabPage8.Text = "VC Runtime INSO"
        Me.TabPage8.UseVisualStyleBackColor = True
        '
        'pnlVCRuntime_INSO
        '
        Me.pnlVCRuntime_INSO.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.pnlVCRuntime_INSO.Controls.Add(Me.ProgressBarVCR_INSO)
        Me.pnlVCRuntime_INSO.Controls.Add(Me.lblVCRuntimeProgress_INSO)
        Me.pnlVCRuntime_INSO.Controls.Add(Me.lblVCRuntimeHeader_INSO)
        Me.pnlVCRuntime_INSO.Location = New System.Drawing.Point(0, 0)
        Me.pnlVCRuntime_INSO.Name = "pnlVCRuntime_INSO"
        Me.pnlVCRuntime_INSO.Size = New System.Drawing.Size(367, 327)
        Me.pnlVCRuntime_INSO.TabIndex = 1
        '
        'ProgressBarVCR_INSO
        '
        Me.ProgressBarVCR_INSO.Location = New System.Drawing.Point(32, 151)
        Me.ProgressBarVCR_INSO.Name = "ProgressBarVCR_INSO"
        Me.ProgressBarVCR_INSO.Size = New System.Drawing.Size(301, 10)
        Me.ProgressBarVCR_INSO.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBarVCR_INSO.TabIndex = 4
        '
        'lblVCRuntimeProgress_INSO
        '
        Me.lblVCRuntimeProgress_INSO.AutoSize = True
        Me.lblVCRuntimeProgress_INSO.Location = New System.Drawing.Point(44, 226)
        Me.lblVCRuntimeProgress_INSO.Name = "lblVCRuntimeProgress_INSO"
        Me.lblVCRuntimeProgress_INSO.Size = New System.Drawing.Size(143, 13)
        Me.lblVCRuntimeProgress_INSO.TabIndex = 3
        Me.lblVCRuntimeProgress_INSO.Text = "lblVCRuntimeProgress_INSO"
        Me.lblVCRuntimeProgress_INSO.Visible = False
        '
        'lblVCRuntimeHeader_INSO
        '
        Me.lblVCRuntimeHeader_INSO.Location = New System.Drawing.Point(19, 39)
        Me.lblVCRuntimeHeader_INSO.Name = "lblVCRuntimeHeader_INSO"
        Me.lblVCRuntimeHeader_INSO.Size = New System.Drawing.Size(332, 78)
        Me.lblVCRuntimeHeader_INSO.TabIndex = 2
        Me.lblVCRuntimeHeader_INSO.Text = "lblVCRuntimeHeader_INSO"
        '
        'TabPage9
        '
        Me.TabPage9.Controls.Add(Me.pnlVCRuntime_Pro)
        Me.TabPage9.Location = New System.Drawing.Point(4, 22)
        Me.TabPage9.Name = "TabPage9"
        Me.TabPage9.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage9.Size = New System.Drawing.Size(367, 327)
        Me.TabPage9.TabIndex = 8
        Me.TabPage9.Text = "VC Runtime Pro"
        Me.TabPage9.UseVisualStyleBackColor = True
        '
        'pnlVCRuntime_Pro
        '
        Me.pnlVCRuntime_Pro.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.pnlVCRuntime_Pro.Controls.Add(Me.ProgressBarVCR_Pro)
        Me.pnlVCRuntime_Pro.Controls.Add(Me.lblVCRuntimeProgress_Pro)
        Me.pnlVCRuntime_Pro.Controls.Add(Me.lblVCRuntimeHeader_Pro)
        Me.pnlVCRuntime_Pro.Location = New System.Drawing.Point(8, 8)
        Me.pnlVCRuntime_Pro.Name = "pnlVCRuntime_Pro"
        Me.pnlVCRuntime_Pro.Size = New System.Drawing.Size(367, 327)
        Me.pnlVCRuntime_Pro.TabIndex = 2
        '
        'ProgressBarVCR_Pro
        '
        Me.ProgressBarVCR_Pro.Location = New System.Drawing.Point(32, 151)
        Me.ProgressBarVCR_Pro.Name = "ProgressBarVCR_Pro"
        Me.ProgressBarVCR_Pro.Size = New System.Drawing.Size(301, 10)
        Me.ProgressBarVCR_Pro.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBarVCR_Pro.TabIndex = 4
        '
        'lblVCRuntimeProgress_Pro
        '
        Me.lblVCRuntimeProgress_Pro.AutoSize = True
        Me.lblVCRuntimeProgress_Pro.Location = New System.Drawing.Point(44, 226)
        Me.lblVCRuntimeProgress_Pro.Name = "lblVCRuntimeProgress_Pro"
        Me.lblVCRuntimeProgress_Pro.Size = New System.Drawing.Size(133, 13)
        Me.lblVCRuntimeProgress_Pro.TabIndex = 3
        Me.lblVCRuntimeProgress_Pro.Text = "lblVCRuntimeProgress_Pro"
        Me.lblVCRuntimeProgress_Pro.Visible = False
        '
        'lblVCRuntimeHeader_Pro
        '
        Me.lblVCRuntimeHeader_Pro.Location = New System.Drawing.Point(11, 32)
        Me.lblVCRuntimeHeader_Pro.Name = "lblVCRuntimeHeader_Pro"
        Me.lblVCRuntimeHeader_Pro.Size = New System.Drawing.Size(332, 78)
        Me.lblVCRuntimeHeader_Pro.TabIndex = 2
        Me.lblVCRuntimeHeader_Pro.Text = "lblVCRuntimeHeader_Pro"
        '
        'lblBackButton
        '
        Me.lblBackButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblBackButton.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.lblBackButton.Location = New System.Drawing.Point(177, 440)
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
        Me.lblNextButton.Location = New System.Drawing.Point(244, 440)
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
        Me.lblCancelButton.Location = New System.Drawing.Point(311, 440)
        Me.lblCancelButton.Name = "lblCancelButton"
        Me.lblCancelButton.Size = New System.Drawing.Size(61, 23)
        Me.lblCancelButton.TabIndex = 7
        Me.lblCancelButton.Text = "Cancel"
        Me.lblCancelButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Panel1.Location = New System.Drawing.Point(17, 439)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(375, 3)
        Me.Panel1.TabIndex = 8
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'frmSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(417, 481)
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
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSetup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmSetup"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.pnlWelcome.ResumeLayout(False)
        Me.pnlWelcome.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.pnlLicense.ResumeLayout(False)
        Me.pnlLicense.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.pnlInstFolder.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.pnlProgGroup.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.pnlProgress.ResumeLayout(False)
        Me.pnlProgress.PerformLayout()
        Me.TabPage6.ResumeLayout(False)
        Me.pnlFinish.ResumeLayout(False)
        Me.TabPage7.ResumeLayout(False)
        Me.pnlFramework.ResumeLayout(False)
        Me.TabPage8.ResumeLayout(False)
        Me.pnlVCRuntime_INSO.ResumeLayout(False)
        Me.pnlVCRuntime_INSO.PerformLayout()
        Me.TabPage9.ResumeLayout(False)
        Me.pnlVCRuntime_Pro.ResumeLayout(False)
        Me.pnlVCRuntime_Pro.PerformLayout()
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
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents lblBackButton As System.Windows.Forms.Label
    Friend WithEvents lblNextButton As System.Windows.Forms.Label
    Friend WithEvents lblCancelButton As System.Windows.Forms.Label
    Friend WithEvents pnlLicense As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents rdoDecline As System.Windows.Forms.RadioButton
    Friend WithEvents rdoAccept As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents pnlInstFolder As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblBrowse As System.Windows.Forms.Label
    Friend WithEvents txtInstallDir As System.Windows.Forms.TextBox
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents pnlProgGroup As System.Windows.Forms.Panel
    Friend WithEvents cboProgGroup As System.Windows.Forms.ComboBox
    Friend WithEvents lblProgGroupHdr As System.Windows.Forms.Label
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents pnlProgress As System.Windows.Forms.Panel
    Friend WithEvents lblProgressStatus As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents lblProgressHdr As System.Windows.Forms.Label
    Friend WithEvents lblSelectDirHdr As System.Windows.Forms.Label
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents pnlFinish As System.Windows.Forms.Panel
    Friend WithEvents chkRunNow As System.Windows.Forms.CheckBox
    Friend WithEvents lblFinishedFtr As System.Windows.Forms.Label
    Friend WithEvents lblFinishedRunNow As System.Windows.Forms.Label
    Friend WithEvents lblFinishedHdr As System.Windows.Forms.Label
    Friend WithEvents TabPage7 As System.Windows.Forms.TabPage
    Friend WithEvents pnlFramework As System.Windows.Forms.Panel
    Friend WithEvents lblFrameworkButton As System.Windows.Forms.Label
    Friend WithEvents lblFrameworkHdr As System.Windows.Forms.Label
    Friend WithEvents lblFrameworkStatus As System.Windows.Forms.Label
    Friend WithEvents txtLicense As System.Windows.Forms.TextBox
    Friend WithEvents TabPage8 As System.Windows.Forms.TabPage
    Friend WithEvents pnlVCRuntime_INSO As System.Windows.Forms.Panel
    Friend WithEvents lblVCRuntimeHeader_INSO As System.Windows.Forms.Label
    Friend WithEvents lblVCRuntimeProgress_INSO As System.Windows.Forms.Label
    Friend WithEvents ProgressBarVCR_INSO As System.Windows.Forms.ProgressBar
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents pbFramework As System.Windows.Forms.ProgressBar
    Friend WithEvents TabPage9 As System.Windows.Forms.TabPage
    Friend WithEvents pnlVCRuntime_Pro As System.Windows.Forms.Panel
    Friend WithEvents ProgressBarVCR_Pro As System.Windows.Forms.ProgressBar
    Friend WithEvents lblVCRuntimeProgress_Pro As System.Windows.Forms.Label
    Friend WithEvents lblVCRuntimeHeader_Pro As System.Windows.Forms.Label
End Class
