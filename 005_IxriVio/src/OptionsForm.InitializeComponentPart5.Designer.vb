Imports DevComponents.DotNetBar
Partial Class OptionsForm
    Inherits DevComponents.DotNetBar.OfficeForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart5()
        Me.GroupPanel3.DisabledBackColor = System.Drawing.Color.Empty
        Me.GroupPanel3.DrawTitleBox = False
        Me.GroupPanel3.Location = New System.Drawing.Point(32, 695)
        Me.GroupPanel3.Name = "GroupPanel3"
        Me.GroupPanel3.Size = New System.Drawing.Size(392, 128)
        Me.GroupPanel3.Style.BackColor = System.Drawing.Color.Transparent
        Me.GroupPanel3.Style.BackColor2 = System.Drawing.Color.Transparent
        Me.GroupPanel3.Style.BackColorGradientAngle = 90
        Me.GroupPanel3.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel3.Style.BorderBottomWidth = 1
        Me.GroupPanel3.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.GroupPanel3.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel3.Style.BorderLeftWidth = 1
        Me.GroupPanel3.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel3.Style.BorderRightWidth = 1
        Me.GroupPanel3.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel3.Style.BorderTopWidth = 1
        Me.GroupPanel3.Style.CornerDiameter = 4
        Me.GroupPanel3.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded
        Me.GroupPanel3.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.GroupPanel3.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        Me.GroupPanel3.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.GroupPanel3.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.GroupPanel3.TabIndex = 37
        Me.GroupPanel3.Text = "Contrast"
        '
        'rdoDarkest
        '
        Me.rdoDarkest.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rdoDarkest.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.rdoDarkest.Location = New System.Drawing.Point(36, 80)
        Me.rdoDarkest.Name = "rdoDarkest"
        Me.rdoDarkest.Size = New System.Drawing.Size(203, 16)
        Me.rdoDarkest.TabIndex = 37
        Me.rdoDarkest.Text = "Darkest"
        '
        'rdoDark
        '
        Me.rdoDark.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rdoDark.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.rdoDark.Location = New System.Drawing.Point(36, 56)
        Me.rdoDark.Name = "rdoDark"
        Me.rdoDark.Size = New System.Drawing.Size(203, 16)
        Me.rdoDark.TabIndex = 36
        Me.rdoDark.Text = "Dark"
        '
        'rdoLight
        '
        Me.rdoLight.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rdoLight.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.rdoLight.Location = New System.Drawing.Point(36, 32)
        Me.rdoLight.Name = "rdoLight"
        Me.rdoLight.Size = New System.Drawing.Size(203, 16)
        Me.rdoLight.TabIndex = 35
        Me.rdoLight.Text = "Light"
        '
        'rdoLightest
        '
        Me.rdoLightest.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rdoLightest.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.rdoLightest.Location = New System.Drawing.Point(36, 8)
        Me.rdoLightest.Name = "rdoLightest"
        Me.rdoLightest.Size = New System.Drawing.Size(203, 16)
        Me.rdoLightest.TabIndex = 38
        Me.rdoLightest.Text = "Lightest"
        '
        'chkAutoMaximize
        '
        Me.chkAutoMaximize.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkAutoMaximize.Location = New System.Drawing.Point(344, 360)
        Me.chkAutoMaximize.Name = "chkAutoMaximize"
        Me.chkAutoMaximize.Size = New System.Drawing.Size(203, 16)
        Me.chkAutoMaximize.TabIndex = 35
        Me.chkAutoMaximize.Text = "Auto Maximize Image"
        Me.chkAutoMaximize.Visible = False
        '
        'rdoLastSaved
        '
        Me.rdoLastSaved.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rdoLastSaved.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.rdoLastSaved.Location = New System.Drawing.Point(40, 372)
        Me.rdoLastSaved.Name = "rdoLastSaved"
        Me.rdoLastSaved.Size = New System.Drawing.Size(292, 16)
        Me.rdoLastSaved.TabIndex = 34
        Me.rdoLastSaved.Text = "As Last Saved (Vector files)/One-to-One (Raster files)"
        '
        'chkGrayScaleV
        '
        Me.chkGrayScaleV.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkGrayScaleV.Location = New System.Drawing.Point(40, 198)
        Me.chkGrayScaleV.Name = "chkGrayScaleV"
        Me.chkGrayScaleV.Size = New System.Drawing.Size(203, 16)
        Me.chkGrayScaleV.TabIndex = 31
        Me.chkGrayScaleV.Text = "Gray Scale on Vector Files"
        '
        'chkGrayScaleCR
        '
        Me.chkGrayScaleCR.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkGrayScaleCR.Location = New System.Drawing.Point(40, 174)
        Me.chkGrayScaleCR.Name = "chkGrayScaleCR"
        Me.chkGrayScaleCR.Size = New System.Drawing.Size(203, 16)
        Me.chkGrayScaleCR.TabIndex = 30
        Me.chkGrayScaleCR.Text = "Gray Scale on Color Raster Files"
        '
        'chkGrayScaleBWR
        '
        Me.chkGrayScaleBWR.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkGrayScaleBWR.Location = New System.Drawing.Point(40, 150)
        Me.chkGrayScaleBWR.Name = "chkGrayScaleBWR"
        Me.chkGrayScaleBWR.Size = New System.Drawing.Size(203, 16)
        Me.chkGrayScaleBWR.TabIndex = 29
        Me.chkGrayScaleBWR.Text = "Gray Scale on B&&W Raster Files"
        '
        'rdoZoomExtents
        '
        Me.rdoZoomExtents.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rdoZoomExtents.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.rdoZoomExtents.Location = New System.Drawing.Point(40, 345)
        Me.rdoZoomExtents.Name = "rdoZoomExtents"
        Me.rdoZoomExtents.Size = New System.Drawing.Size(203, 16)
        Me.rdoZoomExtents.TabIndex = 34
        Me.rdoZoomExtents.Text = "Zoomed to Extents"
        '
        'chkUsePhotometricFlag
        '
        Me.chkUsePhotometricFlag.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkUsePhotometricFlag.Location = New System.Drawing.Point(32, 668)
        Me.chkUsePhotometricFlag.Name = "chkUsePhotometricFlag"
        Me.chkUsePhotometricFlag.Size = New System.Drawing.Size(256, 16)
        Me.chkUsePhotometricFlag.TabIndex = 65
        Me.chkUsePhotometricFlag.Text = "Honor Photometric Flag"
        '
        'tbViewConfig
        '
        Me.tbViewConfig.AttachedControl = Me.SuperTabControlPanel3
        Me.tbViewConfig.GlobalItem = False
        Me.tbViewConfig.Name = "tbViewConfig"
        Me.tbViewConfig.Text = "Drawing Config"
        Me.tbViewConfig.Tooltip = "Drawing Config"
        '
        'SuperTabControlPanel8
        '
        Me.SuperTabControlPanel8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel8.Location = New System.Drawing.Point(117, 0)
        Me.SuperTabControlPanel8.Name = "SuperTabControlPanel8"
        Me.SuperTabControlPanel8.Size = New System.Drawing.Size(569, 825)
        Me.SuperTabControlPanel8.TabIndex = 0
        Me.SuperTabControlPanel8.TabItem = Me.tbData
        Me.SuperTabControlPanel8.Visible = False
        '
        'tbData
        '
        Me.tbData.AttachedControl = Me.SuperTabControlPanel8
        Me.tbData.GlobalItem = False
        Me.tbData.Name = "tbData"
        Me.tbData.Text = "Data"
        Me.tbData.Tooltip = "Data"
        Me.tbData.Visible = False
        '
        'chkDisplayCADLineWeights
        '
        Me.chkDisplayCADLineWeights.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkDisplayCADLineWeights.Location = New System.Drawing.Point(40, 206)
        Me.chkDisplayCADLineWeights.Name = "chkDisplayCADLineWeights"
        Me.chkDisplayCADLineWeights.Size = New System.Drawing.Size(162, 23)
        Me.chkDisplayCADLineWeights.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkDisplayCADLineWeights.TabIndex = 88
        Me.chkDisplayCADLineWeights.Text = "Display CAD Line Weights"
        '
        'OptionsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(686, 859)
        Me.Controls.Add(Me.SuperTabControl1)
        Me.Controls.Add(Me.pnlButtons)
        Me.DoubleBuffered = True
        Me.Name = "OptionsForm"
        Me.Text = "Options"
        Me.pnlButtons.ResumeLayout(False)
        CType(Me.SuperTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SuperTabControl1.ResumeLayout(False)
        Me.SuperTabControlPanel2.ResumeLayout(False)
        Me.pnlAppearance.ResumeLayout(False)
        Me.pnlAppearance.PerformLayout()
        Me.GroupPanel2.ResumeLayout(False)
        Me.GroupPanel2.PerformLayout()
        Me.SuperTabControlPanel1.ResumeLayout(False)
        Me.pnlGeneral.ResumeLayout(False)
        Me.pnlGeneral.PerformLayout()
        Me.grpRightClickAction.ResumeLayout(False)
        Me.GroupPanel6.ResumeLayout(False)
        Me.GroupPanel6.PerformLayout()
        Me.GroupPanel5.ResumeLayout(False)
        Me.GroupPanel5.PerformLayout()
        Me.GroupPanel4.ResumeLayout(False)
        Me.SuperTabControlPanel4.ResumeLayout(False)
        Me.pnlAccuracy.ResumeLayout(False)
        Me.pnlAccuracy.PerformLayout()
        Me.SuperTabControlPanel5.ResumeLayout(False)
        Me.pnlRedLink.ResumeLayout(False)
        Me.SuperTabControlPanel9.ResumeLayout(False)
        Me.pnlDBMS.ResumeLayout(False)
        Me.SuperTabControlPanel7.ResumeLayout(False)
        Me.pnlPrinting.ResumeLayout(False)
        Me.pnlPrinting.PerformLayout()
        Me.pnlMask.ResumeLayout(False)
        Me.GroupPanel8.ResumeLayout(False)
        Me.GroupPanel8.PerformLayout()
        Me.SuperTabControlPanel6.ResumeLayout(False)
        Me.pnlMail.ResumeLayout(False)
        Me.pnlMail.PerformLayout()
        Me.GroupPanel1.ResumeLayout(False)
        Me.SuperTabControlPanel3.ResumeLayout(False)
        Me.pnlViewConfig.ResumeLayout(False)
        Me.pnlViewConfig.PerformLayout()
        Me.gpnl3DDispMode.ResumeLayout(False)
        Me.GroupPanel7.ResumeLayout(False)
        Me.GroupPanel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
