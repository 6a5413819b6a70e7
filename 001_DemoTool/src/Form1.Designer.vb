<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.lblReviewSlideShow = New System.Windows.Forms.Label()
        Me.lblGalriNexAssociationTool = New System.Windows.Forms.Label()
        Me.lblActiveX = New System.Windows.Forms.Label()
        Me.lblIntegrationExamples = New System.Windows.Forms.Label()
        Me.lblAccess2010 = New System.Windows.Forms.Label()
        Me.lblAccess2016 = New System.Windows.Forms.Label()
        Me.lblVB6 = New System.Windows.Forms.Label()
        Me.lblVB2008 = New System.Windows.Forms.Label()
        Me.lblVB2012 = New System.Windows.Forms.Label()
        Me.lblCsharp2008 = New System.Windows.Forms.Label()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblReviewSlideShow
        '
        Me.lblReviewSlideShow.AutoSize = True
        Me.lblReviewSlideShow.BackColor = System.Drawing.Color.Transparent
        Me.lblReviewSlideShow.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblReviewSlideShow.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReviewSlideShow.ForeColor = System.Drawing.Color.Yellow
        Me.lblReviewSlideShow.Location = New System.Drawing.Point(378, 63)
        Me.lblReviewSlideShow.Name = "lblReviewSlideShow"
        Me.lblReviewSlideShow.Size = New System.Drawing.Size(189, 24)
        Me.lblReviewSlideShow.TabIndex = 0
        Me.lblReviewSlideShow.Text = "Review Slide Show"
        '
        'lblGalriNexAssociationTool
        '
        Me.lblGalriNexAssociationTool.AutoSize = True
        Me.lblGalriNexAssociationTool.BackColor = System.Drawing.Color.Transparent
        Me.lblGalriNexAssociationTool.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblGalriNexAssociationTool.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGalriNexAssociationTool.ForeColor = System.Drawing.Color.Yellow
        Me.lblGalriNexAssociationTool.Location = New System.Drawing.Point(378, 100)
        Me.lblGalriNexAssociationTool.Name = "lblGalriNexAssociationTool"
        Me.lblGalriNexAssociationTool.Size = New System.Drawing.Size(255, 24)
        Me.lblGalriNexAssociationTool.TabIndex = 1
        Me.lblGalriNexAssociationTool.Text = "GalriNex Association Tool"
        '
        'lblActiveX
        '
        Me.lblActiveX.AutoSize = True
        Me.lblActiveX.BackColor = System.Drawing.Color.Transparent
        Me.lblActiveX.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblActiveX.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblActiveX.ForeColor = System.Drawing.Color.Yellow
        Me.lblActiveX.Location = New System.Drawing.Point(378, 142)
        Me.lblActiveX.Name = "lblActiveX"
        Me.lblActiveX.Size = New System.Drawing.Size(276, 24)
        Me.lblActiveX.TabIndex = 2
        Me.lblActiveX.Text = "GalriNex ActiveX Installation"
        '
        'lblIntegrationExamples
        '
        Me.lblIntegrationExamples.AutoSize = True
        Me.lblIntegrationExamples.BackColor = System.Drawing.Color.Transparent
        Me.lblIntegrationExamples.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIntegrationExamples.ForeColor = System.Drawing.Color.White
        Me.lblIntegrationExamples.Location = New System.Drawing.Point(377, 190)
        Me.lblIntegrationExamples.Name = "lblIntegrationExamples"
        Me.lblIntegrationExamples.Size = New System.Drawing.Size(237, 26)
        Me.lblIntegrationExamples.TabIndex = 3
        Me.lblIntegrationExamples.Text = "Integration Examples"
        '
        'lblAccess2010
        '
        Me.lblAccess2010.AutoSize = True
        Me.lblAccess2010.BackColor = System.Drawing.Color.Transparent
        Me.lblAccess2010.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblAccess2010.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAccess2010.ForeColor = System.Drawing.Color.Yellow
        Me.lblAccess2010.Location = New System.Drawing.Point(425, 229)
        Me.lblAccess2010.Name = "lblAccess2010"
        Me.lblAccess2010.Size = New System.Drawing.Size(174, 17)
        Me.lblAccess2010.TabIndex = 4
        Me.lblAccess2010.Text = "Access 2010+ Example"
        '
        'lblAccess2016
        '
        Me.lblAccess2016.AutoSize = True
        Me.lblAccess2016.BackColor = System.Drawing.Color.Transparent
        Me.lblAccess2016.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblAccess2016.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAccess2016.ForeColor = System.Drawing.Color.Yellow
        Me.lblAccess2016.Location = New System.Drawing.Point(425, 258)
        Me.lblAccess2016.Name = "lblAccess2016"
        Me.lblAccess2016.Size = New System.Drawing.Size(174, 17)
        Me.lblAccess2016.TabIndex = 5
        Me.lblAccess2016.Text = "Access 2016+ Example"
        '
        'lblVB6
        '
        Me.lblVB6.AutoSize = True
        Me.lblVB6.BackColor = System.Drawing.Color.Transparent
        Me.lblVB6.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblVB6.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVB6.ForeColor = System.Drawing.Color.Yellow
        Me.lblVB6.Location = New System.Drawing.Point(425, 289)
        Me.lblVB6.Name = "lblVB6"
        Me.lblVB6.Size = New System.Drawing.Size(175, 17)
        Me.lblVB6.TabIndex = 6
        Me.lblVB6.Text = "Visual Basic 6 Example"
        '
        'lblVB2008
        '
        Me.lblVB2008.AutoSize = True
        Me.lblVB2008.BackColor = System.Drawing.Color.Transparent
        Me.lblVB2008.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblVB2008.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVB2008.ForeColor = System.Drawing.Color.Yellow
        Me.lblVB2008.Location = New System.Drawing.Point(425, 319)
        Me.lblVB2008.Name = "lblVB2008"
        Me.lblVB2008.Size = New System.Drawing.Size(252, 17)
        Me.lblVB2008.TabIndex = 7
        Me.lblVB2008.Text = "Visual Basic .NET 2008+ Example"
        '
        'lblVB2012
        '
        Me.lblVB2012.AutoSize = True
        Me.lblVB2012.BackColor = System.Drawing.Color.Transparent
        Me.lblVB2012.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblVB2012.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVB2012.ForeColor = System.Drawing.Color.Yellow
        Me.lblVB2012.Location = New System.Drawing.Point(425, 349)
        Me.lblVB2012.Name = "lblVB2012"
        Me.lblVB2012.Size = New System.Drawing.Size(252, 17)
        Me.lblVB2012.TabIndex = 8
        Me.lblVB2012.Text = "Visual Basic .NET 2012+ Example"
        '
        'lblCsharp2008
        '
        Me.lblCsharp2008.AutoSize = True
        Me.lblCsharp2008.BackColor = System.Drawing.Color.Transparent
        Me.lblCsharp2008.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblCsharp2008.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCsharp2008.ForeColor = System.Drawing.Color.Yellow
        Me.lblCsharp2008.Location = New System.Drawing.Point(425, 379)
        Me.lblCsharp2008.Name = "lblCsharp2008"
        Me.lblCsharp2008.Size = New System.Drawing.Size(191, 17)
        Me.lblCsharp2008.TabIndex = 9
        Me.lblCsharp2008.Text = "Visual C# 2008+ Example"
        '
        'lblInfo
        '
        Me.lblInfo.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInfo.Location = New System.Drawing.Point(398, 419)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(316, 62)
        Me.lblInfo.TabIndex = 10
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(750, 518)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.lblCsharp2008)
        Me.Controls.Add(Me.lblVB2012)
        Me.Controls.Add(Me.lblVB2008)
        Me.Controls.Add(Me.lblVB6)
        Me.Controls.Add(Me.lblAccess2016)
        Me.Controls.Add(Me.lblAccess2010)
        Me.Controls.Add(Me.lblIntegrationExamples)
        Me.Controls.Add(Me.lblActiveX)
        Me.Controls.Add(Me.lblGalriNexAssociationTool)
        Me.Controls.Add(Me.lblReviewSlideShow)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.Text = "GalriNex Demonstration Tools"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblReviewSlideShow As System.Windows.Forms.Label
    Friend WithEvents lblGalriNexAssociationTool As System.Windows.Forms.Label
    Friend WithEvents lblActiveX As System.Windows.Forms.Label
    Friend WithEvents lblIntegrationExamples As System.Windows.Forms.Label
    Friend WithEvents lblAccess2010 As System.Windows.Forms.Label
    Friend WithEvents lblAccess2016 As System.Windows.Forms.Label
    Friend WithEvents lblVB6 As System.Windows.Forms.Label
    Friend WithEvents lblVB2008 As System.Windows.Forms.Label
    Friend WithEvents lblVB2012 As System.Windows.Forms.Label
    Friend WithEvents lblCsharp2008 As System.Windows.Forms.Label
    Friend WithEvents lblInfo As System.Windows.Forms.Label

End Class
