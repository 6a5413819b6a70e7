using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using System.IO;

namespace GalriNexCsharp
{
    partial class Form1 : Form
    {

        //-----Form overrides dispose to clean up the component list.
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private System.ComponentModel.IContainer components = null;

        //NOTE: The following procedure is required by the Windows Form Designer.
        //It can be modified using the Windows Form Designer.  
        //Do not modify it using the code editor.
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Form1));
            this.toolStripContainer1 = new System.Windows.Forms.ToolStripContainer();
            this.pnlGalriNex = new System.Windows.Forms.Panel();
            this.pnlButtons = new System.Windows.Forms.Panel();
            this.btnListBlockAttribute = new System.Windows.Forms.Button();
            this.btnListTextEntities = new System.Windows.Forms.Button();
            this.btnBlockAttribute = new System.Windows.Forms.Button();
            this.menuStrip1 = new System.Windows.Forms.MenuStrip();
            this.FileToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.OpenToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.LaunchGalriNexToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ExitToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.OptionsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ConfigurationToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.LinkingToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.mLinkingOn = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem2 = new System.Windows.Forms.ToolStripSeparator();
            this.mSelectLink = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.btnLinkingBox = new System.Windows.Forms.ToolStripMenuItem();
            this.btnSymbolLink = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem1 = new System.Windows.Forms.ToolStripSeparator();
            this.mMakeLinkAPI = new System.Windows.Forms.ToolStripMenuItem();
            this.mEditUserDefinedLink = new System.Windows.Forms.ToolStripMenuItem();
            this.RedliningToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.mRedlineOn = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem3 = new System.Windows.Forms.ToolStripSeparator();
            this.mSelectRedline = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem4 = new System.Windows.Forms.ToolStripSeparator();
            this.btnLine = new System.Windows.Forms.ToolStripMenuItem();
            this.btnBox = new System.Windows.Forms.ToolStripMenuItem();
            this.btnCircle = new System.Windows.Forms.ToolStripMenuItem();
            this.btnNote = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem5 = new System.Windows.Forms.ToolStripSeparator();
            this.btnRedPreferences = new System.Windows.Forms.ToolStripMenuItem();
            this.HelpToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.mAPIHelp = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStrip1 = new System.Windows.Forms.ToolStrip();
            this.btnOpen = new System.Windows.Forms.ToolStripButton();
            this.btnLaunchGalriNex = new System.Windows.Forms.ToolStripButton();
            this.btnPrint = new System.Windows.Forms.ToolStripButton();
            this.btnLayouts = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator = new System.Windows.Forms.ToolStripSeparator();
            this.btnRedOn = new System.Windows.Forms.ToolStripButton();
            this.btnLinkingOn = new System.Windows.Forms.ToolStripButton();
            this.ToolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.btnZoomIn = new System.Windows.Forms.ToolStripButton();
            this.btnZoomOut = new System.Windows.Forms.ToolStripButton();
            this.btnZoomExt = new System.Windows.Forms.ToolStripButton();
            this.btnZoomPrev = new System.Windows.Forms.ToolStripButton();
            this.btnPan = new System.Windows.Forms.ToolStripButton();
            this.btnPrevLink = new System.Windows.Forms.ToolStripButton();
            this.toolStripContainer1.ContentPanel.SuspendLayout();
            this.toolStripContainer1.TopToolStripPanel.SuspendLayout();
            this.toolStripContainer1.SuspendLayout();
            this.pnlButtons.SuspendLayout();
            this.menuStrip1.SuspendLayout();
            this.toolStrip1.SuspendLayout();
            this.SuspendLayout();
            //
            // toolStripContainer1
            //
            this.toolStripContainer1.ContentPanel.Controls.Add(this.pnlGalriNex);
            this.toolStripContainer1.ContentPanel.Controls.Add(this.pnlButtons);
            this.toolStripContainer1.ContentPanel.Size = new System.Drawing.Size(443, 358);
            this.toolStripContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.toolStripContainer1.Location = new System.Drawing.Point(0, 0);
            this.toolStripContainer1.Name = "toolStripContainer1";
            this.toolStripContainer1.Size = new System.Drawing.Size(443, 407);
            this.toolStripContainer1.TabIndex = 1;
            this.toolStripContainer1.Text = "toolStripContainer1";
            // Mono stacks the strips in TabIndex order and, auto-sized, shrinks the panel to one row once both fit side by side.
            this.toolStripContainer1.TopToolStripPanel.AutoSize = false;
            this.toolStripContainer1.TopToolStripPanel.Controls.Add(this.menuStrip1);
            this.toolStripContainer1.TopToolStripPanel.Controls.Add(this.toolStrip1);
            //
            // pnlGalriNex
            //
            this.pnlGalriNex.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlGalriNex.Location = new System.Drawing.Point(0, 0);
            this.pnlGalriNex.Name = "pnlGalriNex";
            this.pnlGalriNex.Size = new System.Drawing.Size(443, 320);
            this.pnlGalriNex.TabIndex = 3;
            this.pnlGalriNex.Resize += new System.EventHandler(this.pnlGalriNex_Resize);
            //
            // pnlButtons
            //
            this.pnlButtons.Controls.Add(this.btnListBlockAttribute);
            this.pnlButtons.Controls.Add(this.btnListTextEntities);
            this.pnlButtons.Controls.Add(this.btnBlockAttribute);
            this.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.pnlButtons.Location = new System.Drawing.Point(0, 320);
            this.pnlButtons.Name = "pnlButtons";
            this.pnlButtons.Size = new System.Drawing.Size(443, 38);
            this.pnlButtons.TabIndex = 2;
            //
            // btnListBlockAttribute
            //
            this.btnListBlockAttribute.Location = new System.Drawing.Point(223, 6);
            this.btnListBlockAttribute.Name = "btnListBlockAttribute";
            this.btnListBlockAttribute.Size = new System.Drawing.Size(109, 21);
            this.btnListBlockAttribute.TabIndex = 2;
            this.btnListBlockAttribute.Text = "List Block Attributes";
            this.btnListBlockAttribute.UseVisualStyleBackColor = true;
            this.btnListBlockAttribute.Click += new System.EventHandler(this.btnListBlockAttribute_Click);
            //
            // btnListTextEntities
            //
            this.btnListTextEntities.Location = new System.Drawing.Point(113, 6);
            this.btnListTextEntities.Name = "btnListTextEntities";
            this.btnListTextEntities.Size = new System.Drawing.Size(104, 21);
            this.btnListTextEntities.TabIndex = 1;
            this.btnListTextEntities.Text = "List Text Entities";
            this.btnListTextEntities.UseVisualStyleBackColor = true;
            this.btnListTextEntities.Click += new System.EventHandler(this.btnListTextEntities_Click);
            //
            // btnBlockAttribute
            //
            this.btnBlockAttribute.Location = new System.Drawing.Point(3, 6);
            this.btnBlockAttribute.Name = "btnBlockAttribute";
            this.btnBlockAttribute.Size = new System.Drawing.Size(104, 21);
            this.btnBlockAttribute.TabIndex = 0;
            this.btnBlockAttribute.Text = "Block Attributes";
            this.btnBlockAttribute.UseVisualStyleBackColor = true;
            this.btnBlockAttribute.Click += new System.EventHandler(this.btnBlockAttribute_Click);
            //
            // menuStrip1
            //
            this.menuStrip1.Dock = System.Windows.Forms.DockStyle.None;
            this.menuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.FileToolStripMenuItem,
            this.OptionsToolStripMenuItem,
            this.LinkingToolStripMenuItem,
            this.RedliningToolStripMenuItem,
            this.HelpToolStripMenuItem});
            this.menuStrip1.Location = new System.Drawing.Point(0, 0);
            this.menuStrip1.Name = "menuStrip1";
            this.menuStrip1.Size = new System.Drawing.Size(443, 24);
            this.menuStrip1.TabIndex = 0;
            this.menuStrip1.Text = "menuStrip1";
            //
            // FileToolStripMenuItem
            //
            this.FileToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.OpenToolStripMenuItem,
            this.LaunchGalriNexToolStripMenuItem,
            this.ExitToolStripMenuItem});
            this.FileToolStripMenuItem.Name = "FileToolStripMenuItem";
            this.FileToolStripMenuItem.Size = new System.Drawing.Size(37, 20);
            this.FileToolStripMenuItem.Text = "File";
            //
            // OpenToolStripMenuItem
            //
            this.OpenToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("OpenToolStripMenuItem.Image")));
            this.OpenToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.White;
            this.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem";
            this.OpenToolStripMenuItem.Size = new System.Drawing.Size(163, 22);
            this.OpenToolStripMenuItem.Text = "Open";
            this.OpenToolStripMenuItem.Click += new System.EventHandler(this.OpenToolStripMenuItem_Click);
            //
            // LaunchGalriNexToolStripMenuItem
            //
            this.LaunchGalriNexToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("LaunchGalriNexToolStripMenuItem.Image")));
            this.LaunchGalriNexToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.White;
            this.LaunchGalriNexToolStripMenuItem.Name = "LaunchGalriNexToolStripMenuItem";
            this.LaunchGalriNexToolStripMenuItem.Size = new System.Drawing.Size(163, 22);
            this.LaunchGalriNexToolStripMenuItem.Text = "Launch GalriNex";
            this.LaunchGalriNexToolStripMenuItem.Click += new System.EventHandler(this.btnLaunchGalriNex_Click);
            //
            // ExitToolStripMenuItem
            //
            this.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem";
            this.ExitToolStripMenuItem.Size = new System.Drawing.Size(163, 22);
            this.ExitToolStripMenuItem.Text = "Exit";
            this.ExitToolStripMenuItem.Click += new System.EventHandler(this.ExitToolStripMenuItem_Click);
            //
            // OptionsToolStripMenuItem
            //
            this.OptionsToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ConfigurationToolStripMenuItem});
            this.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem";
            this.OptionsToolStripMenuItem.Size = new System.Drawing.Size(61, 20);
            this.OptionsToolStripMenuItem.Text = "Options";
            //
            // ConfigurationToolStripMenuItem
            //
            this.ConfigurationToolStripMenuItem.Name = "ConfigurationToolStripMenuItem";
            this.ConfigurationToolStripMenuItem.Size = new System.Drawing.Size(148, 22);
            this.ConfigurationToolStripMenuItem.Text = "Configuration";
            this.ConfigurationToolStripMenuItem.Click += new System.EventHandler(this.ConfigurationToolStripMenuItem_Click);
            //
            // LinkingToolStripMenuItem
            //
            this.LinkingToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mLinkingOn,
            this.ToolStripMenuItem2,
            this.mSelectLink,
            this.ToolStripSeparator3,
            this.btnLinkingBox,
            this.btnSymbolLink,
            this.ToolStripMenuItem1,
            this.mMakeLinkAPI,
            this.mEditUserDefinedLink});
            this.LinkingToolStripMenuItem.Name = "LinkingToolStripMenuItem";
            this.LinkingToolStripMenuItem.Size = new System.Drawing.Size(58, 20);
            this.LinkingToolStripMenuItem.Text = "Linking";
            //
            // mLinkingOn
            //
            this.mLinkingOn.Name = "mLinkingOn";
            this.mLinkingOn.Size = new System.Drawing.Size(189, 22);
            this.mLinkingOn.Text = "Linking On";
            this.mLinkingOn.Click += new System.EventHandler(this.mLinkingOn_Click);
            //
            // ToolStripMenuItem2
            //
            this.ToolStripMenuItem2.Name = "ToolStripMenuItem2";
            this.ToolStripMenuItem2.Size = new System.Drawing.Size(186, 6);
            //
            // mSelectLink
            //
            this.mSelectLink.CheckOnClick = true;
            this.mSelectLink.Image = ((System.Drawing.Image)(resources.GetObject("mSelectLink.Image")));
            this.mSelectLink.ImageTransparentColor = System.Drawing.Color.White;
            this.mSelectLink.Name = "mSelectLink";
            this.mSelectLink.Size = new System.Drawing.Size(189, 22);
            this.mSelectLink.Text = "Select Link";
            this.mSelectLink.Click += new System.EventHandler(this.mSelectLink_Click);
            //
            // ToolStripSeparator3
            //
            this.ToolStripSeparator3.Name = "ToolStripSeparator3";
            this.ToolStripSeparator3.Size = new System.Drawing.Size(186, 6);
            //
            // btnLinkingBox
            //
            this.btnLinkingBox.Image = ((System.Drawing.Image)(resources.GetObject("btnLinkingBox.Image")));
            this.btnLinkingBox.ImageTransparentColor = System.Drawing.Color.White;
            this.btnLinkingBox.Name = "btnLinkingBox";
            this.btnLinkingBox.Size = new System.Drawing.Size(189, 22);
            this.btnLinkingBox.Text = "Add Box Link";
            this.btnLinkingBox.Click += new System.EventHandler(this.mLinkingBox_Click);
            //
            // btnSymbolLink
            //
            this.btnSymbolLink.Image = ((System.Drawing.Image)(resources.GetObject("btnSymbolLink.Image")));
            this.btnSymbolLink.ImageTransparentColor = System.Drawing.Color.White;
            this.btnSymbolLink.Name = "btnSymbolLink";
            this.btnSymbolLink.Size = new System.Drawing.Size(189, 22);
            this.btnSymbolLink.Text = "Add Symbol Link";
            this.btnSymbolLink.Click += new System.EventHandler(this.mSymbolLink_Click);
            //
            // ToolStripMenuItem1
            //
            this.ToolStripMenuItem1.Name = "ToolStripMenuItem1";
            this.ToolStripMenuItem1.Size = new System.Drawing.Size(186, 6);
            //
            // mMakeLinkAPI
            //
            this.mMakeLinkAPI.Name = "mMakeLinkAPI";
            this.mMakeLinkAPI.Size = new System.Drawing.Size(189, 22);
            this.mMakeLinkAPI.Text = "MakeLink API";
            this.mMakeLinkAPI.Click += new System.EventHandler(this.mMakeLinkAPI_Click);
            //
            // mEditUserDefinedLink
            //
            this.mEditUserDefinedLink.Name = "mEditUserDefinedLink";
            this.mEditUserDefinedLink.Size = new System.Drawing.Size(189, 22);
            this.mEditUserDefinedLink.Text = "Edit User Defined Link";
            this.mEditUserDefinedLink.Click += new System.EventHandler(this.mEditUserDefinedLink_Click);
            //
            // RedliningToolStripMenuItem
            //
            this.RedliningToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mRedlineOn,
            this.ToolStripMenuItem3,
            this.mSelectRedline,
            this.ToolStripMenuItem4,
            this.btnLine,
            this.btnBox,
            this.btnCircle,
            this.btnNote,
            this.ToolStripMenuItem5,
            this.btnRedPreferences});
            this.RedliningToolStripMenuItem.Name = "RedliningToolStripMenuItem";
            this.RedliningToolStripMenuItem.Size = new System.Drawing.Size(58, 20);
            this.RedliningToolStripMenuItem.Text = "Redline";
            //
            // mRedlineOn
            //
            this.mRedlineOn.Name = "mRedlineOn";
            this.mRedlineOn.Size = new System.Drawing.Size(147, 22);
            this.mRedlineOn.Text = "Redline On";
            this.mRedlineOn.Click += new System.EventHandler(this.mRedlineOn_Click);
            //
            // ToolStripMenuItem3
            //
            this.ToolStripMenuItem3.Name = "ToolStripMenuItem3";
            this.ToolStripMenuItem3.Size = new System.Drawing.Size(144, 6);
            //
            // mSelectRedline
            //
            this.mSelectRedline.CheckOnClick = true;
            this.mSelectRedline.Image = ((System.Drawing.Image)(resources.GetObject("mSelectRedline.Image")));
            this.mSelectRedline.ImageTransparentColor = System.Drawing.Color.White;
            this.mSelectRedline.Name = "mSelectRedline";
            this.mSelectRedline.Size = new System.Drawing.Size(147, 22);
            this.mSelectRedline.Text = "Select Redline";
            this.mSelectRedline.Click += new System.EventHandler(this.mSelectRedline_Click);
            //
            // ToolStripMenuItem4
            //
            this.ToolStripMenuItem4.Name = "ToolStripMenuItem4";
            this.ToolStripMenuItem4.Size = new System.Drawing.Size(144, 6);
            //
            // btnLine
            //
            this.btnLine.Image = ((System.Drawing.Image)(resources.GetObject("btnLine.Image")));
            this.btnLine.ImageTransparentColor = System.Drawing.Color.White;
            this.btnLine.Name = "btnLine";
            this.btnLine.Size = new System.Drawing.Size(147, 22);
            this.btnLine.Text = "Line";
            this.btnLine.Click += new System.EventHandler(this.mLine_Click);
            //
            // btnBox
            //
            this.btnBox.Image = ((System.Drawing.Image)(resources.GetObject("btnBox.Image")));
            this.btnBox.ImageTransparentColor = System.Drawing.Color.White;
            this.btnBox.Name = "btnBox";
            this.btnBox.Size = new System.Drawing.Size(147, 22);
            this.btnBox.Text = "Box";
            this.btnBox.Click += new System.EventHandler(this.mBox_Click);
            //
            // btnCircle
            //
            this.btnCircle.Image = ((System.Drawing.Image)(resources.GetObject("btnCircle.Image")));
            this.btnCircle.ImageTransparentColor = System.Drawing.Color.White;
            this.btnCircle.Name = "btnCircle";
            this.btnCircle.Size = new System.Drawing.Size(147, 22);
            this.btnCircle.Text = "Circle";
            this.btnCircle.Click += new System.EventHandler(this.mCircle_Click);
            //
            // btnNote
            //
            this.btnNote.Image = ((System.Drawing.Image)(resources.GetObject("btnNote.Image")));
            this.btnNote.ImageTransparentColor = System.Drawing.Color.White;
            this.btnNote.Name = "btnNote";
            this.btnNote.Size = new System.Drawing.Size(147, 22);
            this.btnNote.Text = "Note";
            this.btnNote.Click += new System.EventHandler(this.mNote_Click);
            //
            // ToolStripMenuItem5
            //
            this.ToolStripMenuItem5.Name = "ToolStripMenuItem5";
            this.ToolStripMenuItem5.Size = new System.Drawing.Size(144, 6);
            //
            // btnRedPreferences
            //
            this.btnRedPreferences.Image = ((System.Drawing.Image)(resources.GetObject("btnRedPreferences.Image")));
            this.btnRedPreferences.ImageTransparentColor = System.Drawing.Color.White;
            this.btnRedPreferences.Name = "btnRedPreferences";
            this.btnRedPreferences.Size = new System.Drawing.Size(147, 22);
            this.btnRedPreferences.Text = "Preferences";
            this.btnRedPreferences.Click += new System.EventHandler(this.mRedPreferences_Click);
            //
            // HelpToolStripMenuItem
            //
            this.HelpToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mAPIHelp});
            this.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem";
            this.HelpToolStripMenuItem.Size = new System.Drawing.Size(44, 20);
            this.HelpToolStripMenuItem.Text = "Help";
            //
            // mAPIHelp
            //
            this.mAPIHelp.Name = "mAPIHelp";
            this.mAPIHelp.Size = new System.Drawing.Size(120, 22);
            this.mAPIHelp.Text = "API Help";
            this.mAPIHelp.Click += new System.EventHandler(this.mAPIHelp_Click);
            //
            // toolStrip1
            //
            this.toolStrip1.Dock = System.Windows.Forms.DockStyle.None;
            this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnOpen,
            this.btnLaunchGalriNex,
            this.btnPrint,
            this.btnLayouts,
            this.toolStripSeparator,
            this.btnRedOn,
            this.btnLinkingOn,
            this.ToolStripSeparator2,
            this.btnZoomIn,
            this.btnZoomOut,
            this.btnZoomExt,
            this.btnZoomPrev,
            this.btnPan,
            this.btnPrevLink});
            this.toolStrip1.Location = new System.Drawing.Point(3, 24);
            this.toolStrip1.Name = "toolStrip1";
            this.toolStrip1.Size = new System.Drawing.Size(300, 25);
            this.toolStrip1.TabIndex = 1;
            this.toolStrip1.Text = "toolStrip1";
            //
            // btnOpen
            //
            this.btnOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.btnOpen.Image = ((System.Drawing.Image)(resources.GetObject("btnOpen.Image")));
            this.btnOpen.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnOpen.Name = "btnOpen";
            this.btnOpen.Size = new System.Drawing.Size(23, 22);
            this.btnOpen.Text = "&Open";
            this.btnOpen.ToolTipText = "Open Drawing";
            this.btnOpen.Click += new System.EventHandler(this.btnOpen_Click);
            //
            // btnLaunchGalriNex
            //
            this.btnLaunchGalriNex.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.btnLaunchGalriNex.Image = ((System.Drawing.Image)(resources.GetObject("btnLaunchGalriNex.Image")));
            this.btnLaunchGalriNex.ImageTransparentColor = System.Drawing.Color.White;
            this.btnLaunchGalriNex.Name = "btnLaunchGalriNex";
            this.btnLaunchGalriNex.Size = new System.Drawing.Size(23, 22);
            this.btnLaunchGalriNex.Text = "Launch GalriNex";
            this.btnLaunchGalriNex.Click += new System.EventHandler(this.btnLaunchGalriNex_Click);
            //
            // btnPrint
            //
            this.btnPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.btnPrint.Image = ((System.Drawing.Image)(resources.GetObject("btnPrint.Image")));
            this.btnPrint.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnPrint.Name = "btnPrint";
            this.btnPrint.Size = new System.Drawing.Size(23, 22);
            this.btnPrint.Text = "&Print";
            this.btnPrint.Click += new System.EventHandler(this.btnPrint_Click);
            //
            // btnLayouts
            //
            this.btnLayouts.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.btnLayouts.Image = ((System.Drawing.Image)(resources.GetObject("btnLayouts.Image")));
            this.btnLayouts.ImageTransparentColor = System.Drawing.Color.White;
            this.btnLayouts.Name = "btnLayouts";
            this.btnLayouts.Size = new System.Drawing.Size(23, 22);
            this.btnLayouts.Text = "Layouts...";
            this.btnLayouts.Click += new System.EventHandler(this.btnLayouts_Click);
            //
            // toolStripSeparator
            //
            this.toolStripSeparator.Name = "toolStripSeparator";
            this.toolStripSeparator.Size = new System.Drawing.Size(6, 25);
            //
            // btnRedOn
            //
            this.btnRedOn.CheckOnClick = true;
            this.btnRedOn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.btnRedOn.Image = ((System.Drawing.Image)(resources.GetObject("btnRedOn.Image")));
            this.btnRedOn.ImageTransparentColor = System.Drawing.Color.White;
            this.btnRedOn.Name = "btnRedOn";
            this.btnRedOn.Size = new System.Drawing.Size(23, 22);
            this.btnRedOn.Text = "View Redlining";
            this.btnRedOn.Click += new System.EventHandler(this.btnRedOn_Click);
            //
            // btnLinkingOn
            //
            this.btnLinkingOn.CheckOnClick = true;
            this.btnLinkingOn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.btnLinkingOn.Image = ((System.Drawing.Image)(resources.GetObject("btnLinkingOn.Image")));
            this.btnLinkingOn.ImageTransparentColor = System.Drawing.Color.White;
            this.btnLinkingOn.Name = "btnLinkingOn";
            this.btnLinkingOn.Size = new System.Drawing.Size(23, 22);
            this.btnLinkingOn.Text = "ToolStripButton2";
            this.btnLinkingOn.ToolTipText = "View Linking";
            this.btnLinkingOn.Click += new System.EventHandler(this.btnLinkingOn_Click);
            //
            // ToolStripSeparator2
            //
            this.ToolStripSeparator2.Name = "ToolStripSeparator2";
            this.ToolStripSeparator2.Size = new System.Drawing.Size(6, 25);
            //
            // btnZoomIn
            //
            this.btnZoomIn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.btnZoomIn.Image = ((System.Drawing.Image)(resources.GetObject("btnZoomIn.Image")));
            this.btnZoomIn.ImageTransparentColor = System.Drawing.Color.White;
            this.btnZoomIn.Name = "btnZoomIn";
            this.btnZoomIn.Size = new System.Drawing.Size(23, 22);
            this.btnZoomIn.Text = "ToolStripButton1";
            this.btnZoomIn.ToolTipText = "Zoom In 50%";
            this.btnZoomIn.Click += new System.EventHandler(this.btnZoomIn_Click);
            //
            // btnZoomOut
            //
            this.btnZoomOut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.btnZoomOut.Image = ((System.Drawing.Image)(resources.GetObject("btnZoomOut.Image")));
            this.btnZoomOut.ImageTransparentColor = System.Drawing.Color.White;
            this.btnZoomOut.Name = "btnZoomOut";
            this.btnZoomOut.Size = new System.Drawing.Size(23, 22);
            this.btnZoomOut.Text = "ToolStripButton2";
            this.btnZoomOut.ToolTipText = "Zoom Out 50%";
            this.btnZoomOut.Click += new System.EventHandler(this.btnZoomOut_Click);
            //
            // btnZoomExt
            //
            this.btnZoomExt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.btnZoomExt.Image = ((System.Drawing.Image)(resources.GetObject("btnZoomExt.Image")));
            this.btnZoomExt.ImageTransparentColor = System.Drawing.Color.White;
            this.btnZoomExt.Name = "btnZoomExt";
            this.btnZoomExt.Size = new System.Drawing.Size(23, 22);
            this.btnZoomExt.Text = "ToolStripButton1";
            this.btnZoomExt.ToolTipText = "Zoom to Extents";
            this.btnZoomExt.Click += new System.EventHandler(this.btnZoomExt_Click);
            //
            // btnZoomPrev
            //
            this.btnZoomPrev.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.btnZoomPrev.Image = ((System.Drawing.Image)(resources.GetObject("btnZoomPrev.Image")));
            this.btnZoomPrev.ImageTransparentColor = System.Drawing.Color.White;
            this.btnZoomPrev.Name = "btnZoomPrev";
            this.btnZoomPrev.Size = new System.Drawing.Size(23, 22);
            this.btnZoomPrev.Text = "ToolStripButton1";
            this.btnZoomPrev.ToolTipText = "Previous Zoom";
            this.btnZoomPrev.Click += new System.EventHandler(this.btnZoomPrev_Click);
            //
            // btnPan
            //
            this.btnPan.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.btnPan.Image = ((System.Drawing.Image)(resources.GetObject("btnPan.Image")));
            this.btnPan.ImageTransparentColor = System.Drawing.Color.White;
            this.btnPan.Name = "btnPan";
            this.btnPan.Size = new System.Drawing.Size(23, 22);
            this.btnPan.Text = "ToolStripButton1";
            this.btnPan.ToolTipText = "Pan";
            this.btnPan.Click += new System.EventHandler(this.btnPan_Click);
            //
            // btnPrevLink
            //
            this.btnPrevLink.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.btnPrevLink.Image = ((System.Drawing.Image)(resources.GetObject("btnPrevLink.Image")));
            this.btnPrevLink.ImageTransparentColor = System.Drawing.Color.White;
            this.btnPrevLink.Name = "btnPrevLink";
            this.btnPrevLink.Size = new System.Drawing.Size(23, 22);
            this.btnPrevLink.Text = "ToolStripButton1";
            this.btnPrevLink.ToolTipText = "Got to Previous Link";
            this.btnPrevLink.Click += new System.EventHandler(this.btnPrevLink_Click);
            //
            // Form1
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(443, 407);
            this.Controls.Add(this.toolStripContainer1);
            this.MainMenuStrip = this.menuStrip1;
            this.Name = "Form1";
            this.Text = "Form1";
            this.Load += new System.EventHandler(this.Form1_Load);
            this.Activated += new System.EventHandler(this.Form1_Activated);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.Form1_FormClosing);
            this.toolStripContainer1.ContentPanel.ResumeLayout(false);
            this.toolStripContainer1.TopToolStripPanel.ResumeLayout(false);
            this.toolStripContainer1.TopToolStripPanel.PerformLayout();
            this.toolStripContainer1.ResumeLayout(false);
            this.toolStripContainer1.PerformLayout();
            this.pnlButtons.ResumeLayout(false);
            this.menuStrip1.ResumeLayout(false);
            this.menuStrip1.PerformLayout();
            this.toolStrip1.ResumeLayout(false);
            this.toolStrip1.PerformLayout();
            this.ResumeLayout(false);

        }

        private System.Windows.Forms.ToolStripContainer toolStripContainer1;
        private System.Windows.Forms.ToolStrip toolStrip1;
        internal System.Windows.Forms.ToolStripButton btnOpen;
        internal System.Windows.Forms.ToolStripButton btnLaunchGalriNex;
        internal System.Windows.Forms.ToolStripButton btnPrint;
        internal System.Windows.Forms.ToolStripButton btnLayouts;
        internal System.Windows.Forms.ToolStripSeparator toolStripSeparator;
        internal System.Windows.Forms.ToolStripButton btnRedOn;
        internal System.Windows.Forms.ToolStripButton btnLinkingOn;
        internal System.Windows.Forms.ToolStripSeparator ToolStripSeparator2;
        internal System.Windows.Forms.ToolStripButton btnZoomIn;
        internal System.Windows.Forms.ToolStripButton btnZoomOut;
        internal System.Windows.Forms.ToolStripButton btnZoomExt;
        internal System.Windows.Forms.ToolStripButton btnZoomPrev;
        internal System.Windows.Forms.ToolStripButton btnPan;
        internal System.Windows.Forms.ToolStripButton btnPrevLink;
        private System.Windows.Forms.MenuStrip menuStrip1;
        internal System.Windows.Forms.ToolStripMenuItem FileToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem OpenToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem LaunchGalriNexToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem ExitToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem OptionsToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem ConfigurationToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem LinkingToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem mLinkingOn;
        internal System.Windows.Forms.ToolStripSeparator ToolStripMenuItem2;
        internal System.Windows.Forms.ToolStripMenuItem mSelectLink;
        internal System.Windows.Forms.ToolStripSeparator ToolStripSeparator3;
        internal System.Windows.Forms.ToolStripMenuItem btnLinkingBox;
        internal System.Windows.Forms.ToolStripMenuItem btnSymbolLink;
        internal System.Windows.Forms.ToolStripSeparator ToolStripMenuItem1;
        internal System.Windows.Forms.ToolStripMenuItem mMakeLinkAPI;
        internal System.Windows.Forms.ToolStripMenuItem mEditUserDefinedLink;
        internal System.Windows.Forms.ToolStripMenuItem RedliningToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem mRedlineOn;
        internal System.Windows.Forms.ToolStripSeparator ToolStripMenuItem3;
        internal System.Windows.Forms.ToolStripMenuItem mSelectRedline;
        internal System.Windows.Forms.ToolStripSeparator ToolStripMenuItem4;
        internal System.Windows.Forms.ToolStripMenuItem btnLine;
        internal System.Windows.Forms.ToolStripMenuItem btnBox;
        internal System.Windows.Forms.ToolStripMenuItem btnCircle;
        internal System.Windows.Forms.ToolStripMenuItem btnNote;
        internal System.Windows.Forms.ToolStripSeparator ToolStripMenuItem5;
        internal System.Windows.Forms.ToolStripMenuItem btnRedPreferences;
        internal System.Windows.Forms.ToolStripMenuItem HelpToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem mAPIHelp;
        internal System.Windows.Forms.Panel pnlButtons;
        internal System.Windows.Forms.Button btnListBlockAttribute;
        internal System.Windows.Forms.Button btnListTextEntities;
        internal System.Windows.Forms.Button btnBlockAttribute;
        internal System.Windows.Forms.Panel pnlGalriNex;

    }
}
