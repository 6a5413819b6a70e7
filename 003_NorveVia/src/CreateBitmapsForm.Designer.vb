<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreateBitmapsForm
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
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CreateBitmapsForm))
		Me.StyleManager1 = New DevComponents.DotNetBar.StyleManager(Me.components)
		Me.StatusBar1 = New DevComponents.DotNetBar.Bar
		Me.lblStatus = New DevComponents.DotNetBar.LabelItem
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.cboBackgroundColor = New DevComponents.DotNetBar.Controls.ComboBoxEx
		Me.cboBitmapSize = New DevComponents.DotNetBar.Controls.ComboBoxEx
		Me.optRebuildAll = New DevComponents.DotNetBar.Controls.CheckBoxX
		Me.optIncremental = New DevComponents.DotNetBar.Controls.CheckBoxX
		Me.txtTimeOut = New DevComponents.DotNetBar.Controls.TextBoxX
		Me.Label1 = New System.Windows.Forms.Label
		Me.Panel1 = New System.Windows.Forms.Panel
		Me.ButtonX3 = New DevComponents.DotNetBar.ButtonX
		Me.btnCatalogNow = New DevComponents.DotNetBar.ButtonX
		Me.btnEdit = New DevComponents.DotNetBar.ButtonX
		Me.btnRemove = New DevComponents.DotNetBar.ButtonX
		Me.btnAdd = New DevComponents.DotNetBar.ButtonX
		Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
		Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
		Me.tmrEnd = New System.Windows.Forms.Timer(Me.components)
		Me.tmrDeadChannel = New System.Windows.Forms.Timer(Me.components)
		Me.PanelEx1 = New DevComponents.DotNetBar.PanelEx
		CType(Me.StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.PanelEx1.SuspendLayout()
		Me.SuspendLayout()
		'
		'StyleManager1
		'
		Me.StyleManager1.ManagerStyle = DevComponents.DotNetBar.eStyle.Office2010Blue
		Me.StyleManager1.MetroColorParameters = New DevComponents.DotNetBar.Metro.ColorTables.MetroColorGeneratorParameters(System.Drawing.Color.White, System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(163, Byte), Integer), CType(CType(26, Byte), Integer)))
		'
		'StatusBar1
		'
		Me.StatusBar1.BarType = DevComponents.DotNetBar.eBarType.StatusBar
		Me.StatusBar1.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.StatusBar1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
		Me.StatusBar1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.lblStatus})
		Me.StatusBar1.Location = New System.Drawing.Point(0, 552)
		Me.StatusBar1.Name = "StatusBar1"
		Me.StatusBar1.Size = New System.Drawing.Size(536, 20)
		Me.StatusBar1.Stretch = True
		Me.StatusBar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
		Me.StatusBar1.TabIndex = 8
		Me.StatusBar1.TabStop = False
		'
		'lblStatus
		'
		Me.lblStatus.Name = "lblStatus"
		'
		'Label4
		'
		Me.Label4.AutoSize = True
		Me.Label4.BackColor = System.Drawing.Color.Transparent
		Me.Label4.Location = New System.Drawing.Point(282, 409)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(43, 13)
		Me.Label4.TabIndex = 31
		Me.Label4.Text = "minutes"
		Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.BackColor = System.Drawing.Color.Transparent
		Me.Label3.Location = New System.Drawing.Point(141, 409)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(85, 13)
		Me.Label3.TabIndex = 29
		Me.Label3.Text = "Time Out period:"
		Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.BackColor = System.Drawing.Color.Transparent
		Me.Label2.Location = New System.Drawing.Point(131, 383)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(95, 13)
		Me.Label2.TabIndex = 28
		Me.Label2.Text = "Background Color:"
		Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'cboBackgroundColor
		'
		Me.cboBackgroundColor.DisplayMember = "Text"
		Me.cboBackgroundColor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
		Me.cboBackgroundColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboBackgroundColor.ItemHeight = 14
		Me.cboBackgroundColor.Location = New System.Drawing.Point(235, 379)
		Me.cboBackgroundColor.Name = "cboBackgroundColor"
		Me.cboBackgroundColor.Size = New System.Drawing.Size(124, 20)
		Me.cboBackgroundColor.TabIndex = 27
		'
		'cboBitmapSize
		'
		Me.cboBitmapSize.DisplayMember = "Text"
		Me.cboBitmapSize.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
		Me.cboBitmapSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboBitmapSize.ItemHeight = 14
		Me.cboBitmapSize.Location = New System.Drawing.Point(235, 351)
		Me.cboBitmapSize.Name = "cboBitmapSize"
		Me.cboBitmapSize.Size = New System.Drawing.Size(124, 20)
		Me.cboBitmapSize.TabIndex = 25
		'
		'optRebuildAll
		'
		Me.optRebuildAll.BackColor = System.Drawing.Color.Transparent
		'
		'
		'
		Me.optRebuildAll.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
		Me.optRebuildAll.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
		Me.optRebuildAll.Location = New System.Drawing.Point(65, 479)
		Me.optRebuildAll.Name = "optRebuildAll"
		Me.optRebuildAll.Size = New System.Drawing.Size(439, 20)
		Me.optRebuildAll.TabIndex = 24
		Me.optRebuildAll.Text = "Create new Catalog database containing files only from the selected folders."
		'
		'optIncremental
		'
		Me.optIncremental.BackColor = System.Drawing.Color.Transparent
		'
		'
		'
		Me.optIncremental.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
		Me.optIncremental.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
		Me.optIncremental.Checked = True
		Me.optIncremental.CheckState = System.Windows.Forms.CheckState.Checked
		Me.optIncremental.CheckValue = "Y"
		Me.optIncremental.Location = New System.Drawing.Point(65, 433)
		Me.optIncremental.Name = "optIncremental"
		Me.optIncremental.Size = New System.Drawing.Size(394, 42)
		Me.optIncremental.TabIndex = 23
		Me.optIncremental.Text = "Add New, or Updated, files from the selected folders to the Catalog database, alo" & _
		"ng with previously cataloged files"
		'
		'txtTimeOut
		'
		Me.txtTimeOut.Border.Class = "TextBoxBorder"
		Me.txtTimeOut.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
		Me.txtTimeOut.Location = New System.Drawing.Point(235, 407)
		Me.txtTimeOut.Name = "txtTimeOut"
		Me.txtTimeOut.Size = New System.Drawing.Size(44, 20)
		Me.txtTimeOut.TabIndex = 30
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.Color.Transparent
		Me.Label1.Location = New System.Drawing.Point(147, 355)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(80, 16)
		Me.Label1.TabIndex = 26
		Me.Label1.Text = "Preview Size:"
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'Panel1
		'
		Me.Panel1.Location = New System.Drawing.Point(189, 63)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(130, 92)
		Me.Panel1.TabIndex = 22
		Me.Panel1.Visible = False
		'
		'ButtonX3
		'
		Me.ButtonX3.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
		Me.ButtonX3.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
		Me.ButtonX3.Location = New System.Drawing.Point(266, 508)
		Me.ButtonX3.Name = "ButtonX3"
		Me.ButtonX3.Size = New System.Drawing.Size(124, 24)
		Me.ButtonX3.TabIndex = 21
		Me.ButtonX3.Text = "Close"
		'
		'btnCatalogNow
		'
		Me.btnCatalogNow.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
		Me.btnCatalogNow.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
		Me.btnCatalogNow.Location = New System.Drawing.Point(110, 508)
		Me.btnCatalogNow.Name = "btnCatalogNow"
		Me.btnCatalogNow.Size = New System.Drawing.Size(124, 24)
		Me.btnCatalogNow.TabIndex = 20
		Me.btnCatalogNow.Text = "Catalog Now"
		'
		'btnEdit
		'
		Me.btnEdit.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
		Me.btnEdit.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
		Me.btnEdit.Enabled = False
		Me.btnEdit.Location = New System.Drawing.Point(307, 314)
		Me.btnEdit.Name = "btnEdit"
		Me.btnEdit.Size = New System.Drawing.Size(88, 21)
		Me.btnEdit.TabIndex = 19
		Me.btnEdit.Text = "Edit Folder"
		'
		'btnRemove
		'
		Me.btnRemove.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
		Me.btnRemove.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
		Me.btnRemove.Enabled = False
		Me.btnRemove.Location = New System.Drawing.Point(203, 314)
		Me.btnRemove.Name = "btnRemove"
		Me.btnRemove.Size = New System.Drawing.Size(92, 21)
		Me.btnRemove.TabIndex = 18
		Me.btnRemove.Text = "Remove Folder"
		'
		'btnAdd
		'
		Me.btnAdd.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
		Me.btnAdd.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
		Me.btnAdd.Location = New System.Drawing.Point(103, 314)
		Me.btnAdd.Name = "btnAdd"
		Me.btnAdd.Size = New System.Drawing.Size(88, 21)
		Me.btnAdd.TabIndex = 17
		Me.btnAdd.Text = "Add Folder"
		'
		'ContextMenu1
		'
		'
		'Timer1
		'
		Me.Timer1.Interval = 20000
		'
		'tmrEnd
		'
		Me.tmrEnd.Interval = 6000
		'
		'tmrDeadChannel
		'
		Me.tmrDeadChannel.Interval = 30000
		'
		'PanelEx1
		'
		Me.PanelEx1.CanvasColor = System.Drawing.SystemColors.Control
		Me.PanelEx1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
		Me.PanelEx1.Controls.Add(Me.Panel1)
		Me.PanelEx1.Controls.Add(Me.Label4)
		Me.PanelEx1.Controls.Add(Me.btnAdd)
		Me.PanelEx1.Controls.Add(Me.Label3)
		Me.PanelEx1.Controls.Add(Me.btnRemove)
		Me.PanelEx1.Controls.Add(Me.Label2)
		Me.PanelEx1.Controls.Add(Me.btnEdit)
		Me.PanelEx1.Controls.Add(Me.cboBackgroundColor)
		Me.PanelEx1.Controls.Add(Me.btnCatalogNow)
		Me.PanelEx1.Controls.Add(Me.cboBitmapSize)
		Me.PanelEx1.Controls.Add(Me.ButtonX3)
		Me.PanelEx1.Controls.Add(Me.optRebuildAll)
		Me.PanelEx1.Controls.Add(Me.Label1)
		Me.PanelEx1.Controls.Add(Me.optIncremental)
		Me.PanelEx1.Controls.Add(Me.txtTimeOut)
		Me.PanelEx1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.PanelEx1.Location = New System.Drawing.Point(0, 0)
		Me.PanelEx1.Name = "PanelEx1"
		Me.PanelEx1.Size = New System.Drawing.Size(536, 552)
		Me.PanelEx1.Style.Alignment = System.Drawing.StringAlignment.Center
		Me.PanelEx1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
		Me.PanelEx1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
		Me.PanelEx1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
		Me.PanelEx1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
		Me.PanelEx1.Style.GradientAngle = 90
		Me.PanelEx1.TabIndex = 32
		'
		'CreateBitmapsForm
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(536, 572)
		Me.Controls.Add(Me.PanelEx1)
		Me.Controls.Add(Me.StatusBar1)
		Me.DoubleBuffered = True
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.KeyPreview = True
		Me.MaximizeBox = False
		Me.Name = "CreateBitmapsForm"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "CreateBitmapsForm"
		CType(Me.StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.PanelEx1.ResumeLayout(False)
		Me.PanelEx1.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents StyleManager1 As DevComponents.DotNetBar.StyleManager
	Friend WithEvents StatusBar1 As DevComponents.DotNetBar.Bar
	Friend WithEvents lblStatus As DevComponents.DotNetBar.LabelItem
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents cboBackgroundColor As DevComponents.DotNetBar.Controls.ComboBoxEx
	Friend WithEvents cboBitmapSize As DevComponents.DotNetBar.Controls.ComboBoxEx
	Friend WithEvents optRebuildAll As DevComponents.DotNetBar.Controls.CheckBoxX
	Friend WithEvents optIncremental As DevComponents.DotNetBar.Controls.CheckBoxX
	Friend WithEvents txtTimeOut As DevComponents.DotNetBar.Controls.TextBoxX
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents ButtonX3 As DevComponents.DotNetBar.ButtonX
	Friend WithEvents btnCatalogNow As DevComponents.DotNetBar.ButtonX
	Friend WithEvents btnEdit As DevComponents.DotNetBar.ButtonX
	Friend WithEvents btnRemove As DevComponents.DotNetBar.ButtonX
	Friend WithEvents btnAdd As DevComponents.DotNetBar.ButtonX
	Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
	Friend WithEvents Timer1 As System.Windows.Forms.Timer
	Friend WithEvents tmrEnd As System.Windows.Forms.Timer
	Friend WithEvents tmrDeadChannel As System.Windows.Forms.Timer
	Friend WithEvents PanelEx1 As DevComponents.DotNetBar.PanelEx
	Friend WithEvents listView1 As New System.Windows.Forms.ListView
End Class
