/*
 * A dialog that makes a new link, or edits an existing one, through FLAPI calls on
 * Program.gChannel. The form's Tag string chooses the mode and must be set before the form is
 * shown, because both the Activated and Add Link handlers call Tag.ToString(). On first
 * activation, EditLink mode reads the current link's URL, caption, caption colour and two hide
 * flags into the controls. The Add Link button then either passes all the inputs to MakeLink at
 * once, or writes each field back separately with SetLinkData.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.Windows.Forms;

namespace GalriNexCsharp {
    public class MakeLinkForm : Form {

        public TextBox Text3;
        public CheckBox Check2;
        public CheckBox Check1;
        public TextBox Text2;
        public TextBox Text1;
        public Button btnCancel;
        public Button mAddLink;
        public ComboBox Combo1;
        public Label Label4;
        public Label Label3;
        public Label Label2;
        public Label Label1;

        private IContainer components = null;

        /// <summary>
        /// Handle of the link being edited. It is fetched only in EditLink mode and passed to every
        /// SetLinkData call; in MakeLink mode it stays 0.
        /// </summary>
        private int LinkHandle = 0;

        // Activated fires again each time the dialog regains focus; it is filled on the first only.
        private bool FirstActivate = true;

        public MakeLinkForm() {
            InitializeComponent();
            // Required for Windows Form Designer support
        }

        protected override void Dispose(bool disposing) {
            if (disposing && components != null) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent() {
            this.Text3 = new TextBox();
            this.Check2 = new CheckBox();
            this.Check1 = new CheckBox();
            this.Text2 = new TextBox();
            this.Text1 = new TextBox();
            this.btnCancel = new Button();
            this.mAddLink = new Button();
            this.Combo1 = new ComboBox();
            this.Label4 = new Label();
            this.Label3 = new Label();
            this.Label2 = new Label();
            this.Label1 = new Label();
            this.SuspendLayout();
            // 
            // Text3
            // 
            this.Text3.AcceptsReturn = true;
            this.Text3.BackColor = SystemColors.Window;
            this.Text3.Cursor = Cursors.IBeam;
            this.Text3.Font = new Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.Text3.ForeColor = SystemColors.WindowText;
            this.Text3.Location = new Point(65, 60);
            this.Text3.MaxLength = 0;
            this.Text3.Name = "Text3";
            this.Text3.RightToLeft = RightToLeft.No;
            this.Text3.Size = new Size(166, 20);
            this.Text3.TabIndex = 34;
            this.Text3.Text = "1";
            // 
            // Check2
            // 
            this.Check2.BackColor = SystemColors.Control;
            this.Check2.Cursor = Cursors.Default;
            this.Check2.Font = new Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.Check2.ForeColor = SystemColors.ControlText;
            this.Check2.Location = new Point(142, 93);
            this.Check2.Name = "Check2";
            this.Check2.RightToLeft = RightToLeft.No;
            this.Check2.Size = new Size(101, 15);
            this.Check2.TabIndex = 33;
            this.Check2.Text = "Hide Caption";
            this.Check2.UseVisualStyleBackColor = false;
            // 
            // Check1
            // 
            this.Check1.BackColor = SystemColors.Control;
            this.Check1.Cursor = Cursors.Default;
            this.Check1.Font = new Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.Check1.ForeColor = SystemColors.ControlText;
            this.Check1.Location = new Point(28, 93);
            this.Check1.Name = "Check1";
            this.Check1.RightToLeft = RightToLeft.No;
            this.Check1.Size = new Size(101, 17);
            this.Check1.TabIndex = 32;
            this.Check1.Text = "Hide Outline";
            this.Check1.UseVisualStyleBackColor = false;
            // 
            // Text2
            // 
            this.Text2.AcceptsReturn = true;
            this.Text2.BackColor = SystemColors.Window;
            this.Text2.Cursor = Cursors.IBeam;
            this.Text2.Font = new Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.Text2.ForeColor = SystemColors.WindowText;
            this.Text2.Location = new Point(65, 36);
            this.Text2.MaxLength = 0;
            this.Text2.Name = "Text2";
            this.Text2.RightToLeft = RightToLeft.No;
            this.Text2.Size = new Size(166, 20);
            this.Text2.TabIndex = 29;
            // 
            // Text1
            // 
            this.Text1.AcceptsReturn = true;
            this.Text1.BackColor = SystemColors.Window;
            this.Text1.Cursor = Cursors.IBeam;
            this.Text1.Font = new Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.Text1.ForeColor = SystemColors.WindowText;
            this.Text1.Location = new Point(66, 12);
            this.Text1.MaxLength = 0;
            this.Text1.Name = "Text1";
            this.Text1.RightToLeft = RightToLeft.No;
            this.Text1.Size = new Size(166, 20);
            this.Text1.TabIndex = 28;
            // 
            // btnCancel
            // 
            this.btnCancel.BackColor = SystemColors.Control;
            this.btnCancel.Cursor = Cursors.Default;
            this.btnCancel.Font = new Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.btnCancel.ForeColor = SystemColors.ControlText;
            this.btnCancel.Location = new Point(153, 160);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.RightToLeft = RightToLeft.No;
            this.btnCancel.Size = new Size(92, 21);
            this.btnCancel.TabIndex = 27;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.UseVisualStyleBackColor = false;
            this.btnCancel.Click += new EventHandler(this.btnCancel_Click);
            // 
            // mAddLink
            // 
            this.mAddLink.BackColor = SystemColors.Control;
            this.mAddLink.Cursor = Cursors.Default;
            this.mAddLink.Enabled = false;
            this.mAddLink.Font = new Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.mAddLink.ForeColor = SystemColors.ControlText;
            this.mAddLink.Location = new Point(30, 159);
            this.mAddLink.Name = "mAddLink";
            this.mAddLink.RightToLeft = RightToLeft.No;
            this.mAddLink.Size = new Size(100, 21);
            this.mAddLink.TabIndex = 26;
            this.mAddLink.Text = "Add Link";
            this.mAddLink.UseVisualStyleBackColor = false;
            this.mAddLink.Click += new EventHandler(this.mAddLink_Click);
            // 
            // Combo1
            // 
            this.Combo1.BackColor = SystemColors.Window;
            this.Combo1.Cursor = Cursors.Default;
            this.Combo1.DropDownStyle = ComboBoxStyle.DropDownList;
            this.Combo1.Font = new Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.Combo1.ForeColor = SystemColors.WindowText;
            this.Combo1.Location = new Point(116, 126);
            this.Combo1.Name = "Combo1";
            this.Combo1.RightToLeft = RightToLeft.No;
            this.Combo1.Size = new Size(141, 22);
            this.Combo1.TabIndex = 24;
            this.Combo1.SelectedIndexChanged += new EventHandler(this.Combo1_SelectedIndexChanged);
            // 
            // Label4
            // 
            this.Label4.AutoSize = true;
            this.Label4.BackColor = SystemColors.Control;
            this.Label4.Cursor = Cursors.Default;
            this.Label4.Font = new Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.Label4.ForeColor = SystemColors.ControlText;
            this.Label4.Location = new Point(17, 64);
            this.Label4.Name = "Label4";
            this.Label4.RightToLeft = RightToLeft.No;
            this.Label4.Size = new Size(32, 14);
            this.Label4.TabIndex = 35;
            this.Label4.Text = "Color";
            // 
            // Label3
            // 
            this.Label3.AutoSize = true;
            this.Label3.BackColor = SystemColors.Control;
            this.Label3.Cursor = Cursors.Default;
            this.Label3.Font = new Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.Label3.ForeColor = SystemColors.ControlText;
            this.Label3.Location = new Point(17, 40);
            this.Label3.Name = "Label3";
            this.Label3.RightToLeft = RightToLeft.No;
            this.Label3.Size = new Size(43, 14);
            this.Label3.TabIndex = 31;
            this.Label3.Text = "Caption";
            // 
            // Label2
            // 
            this.Label2.AutoSize = true;
            this.Label2.BackColor = SystemColors.Control;
            this.Label2.Cursor = Cursors.Default;
            this.Label2.Font = new Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.Label2.ForeColor = SystemColors.ControlText;
            this.Label2.Location = new Point(17, 15);
            this.Label2.Name = "Label2";
            this.Label2.RightToLeft = RightToLeft.No;
            this.Label2.Size = new Size(35, 14);
            this.Label2.TabIndex = 30;
            this.Label2.Text = "String";
            // 
            // Label1
            // 
            this.Label1.BackColor = SystemColors.Control;
            this.Label1.Cursor = Cursors.Default;
            this.Label1.Font = new Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.Label1.ForeColor = SystemColors.ControlText;
            this.Label1.Location = new Point(20, 128);
            this.Label1.Name = "Label1";
            this.Label1.RightToLeft = RightToLeft.No;
            this.Label1.Size = new Size(82, 23);
            this.Label1.TabIndex = 25;
            this.Label1.Text = "Entity Type";
            // 
            // MakeLinkForm
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(275, 199);
            this.Controls.Add(this.Text3);
            this.Controls.Add(this.Check2);
            this.Controls.Add(this.Check1);
            this.Controls.Add(this.Text2);
            this.Controls.Add(this.Text1);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.mAddLink);
            this.Controls.Add(this.Combo1);
            this.Controls.Add(this.Label4);
            this.Controls.Add(this.Label3);
            this.Controls.Add(this.Label2);
            this.Controls.Add(this.Label1);
            this.Name = "MakeLinkForm";
            this.Text = "MakeLinkForm";
            this.Activated += new EventHandler(this.MakeLinkForm_Activated);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private void MakeLinkForm_Activated(object sender, EventArgs e) {
            // A single buffer that GetLinkData writes each string field into, reused for the URL
            // and caption reads in turn.
            StringBuilder recvStr = new StringBuilder(256);

            if (!FirstActivate)
                return;
            FirstActivate = false;

            // Link Types
            Combo1.Items.Add("Box");
            Combo1.Items.Add("PolyLine");
            Combo1.Items.Add("Circle");
            Combo1.Items.Add("Cloud");
            Combo1.Items.Add("Symbol");
            // With the DropDownList style, setting Text selects the matching item, so the dialog
            // opens with Box chosen.
            Combo1.Text = "Box";


            int rcode;
            string type = this.Tag.ToString();

            // Only EditLink is handled here; any other Tag leaves the designer defaults: colour
            // "1", empty URL and caption, both boxes unchecked.
            switch (type) {

                case "EditLink":

                    LinkHandle = FLAPI.GetLinkHandle(Program.gChannel);

                    // Fill In Caption color
                    rcode = FLAPI.GetLinkData(Program.gChannel, LinkHandle, (int)FLAPI.FLLinkInfo.FLLinkICC, recvStr);
                    // For the colour, the return value of GetLinkData is itself the value shown,
                    // not the buffer.
                    Text3.Text = rcode.ToString();

                    // Fill in url
                    rcode = FLAPI.GetLinkData(Program.gChannel, LinkHandle, (int)FLAPI.FLLinkInfo.FLLinkStrURL, recvStr);
                    Text1.Text = recvStr.ToString();

                    // Fill In Caption
                    rcode = FLAPI.GetLinkData(Program.gChannel, LinkHandle, (int)FLAPI.FLLinkInfo.FLLinkStrCaption, recvStr);
                    Text2.Text = recvStr.ToString();

                    // Fill In Outline
                    rcode = FLAPI.GetLinkData(Program.gChannel, LinkHandle, (int)FLAPI.FLLinkInfo.FLLinkLBboxOutLine, recvStr);

                    // The outline and hide-caption flags are likewise read from the return value,
                    // where 1 means set.
                    if (rcode == 1) // check outline
                        Check1.CheckState = CheckState.Checked;
                    else
                        Check1.CheckState = CheckState.Unchecked;

                    // Caption
                    rcode = FLAPI.GetLinkData(Program.gChannel, LinkHandle, (int)FLAPI.FLLinkInfo.FLLinkLHideCaption, recvStr);
                    if (rcode == 1) // check hide caption
                        Check2.CheckState = CheckState.Checked;
                    else
                        Check2.CheckState = CheckState.Unchecked;

                    // The type list is locked because the edit path never sends a geometry value
                    // back.
                    Label1.Enabled = false;
                    Combo1.Enabled = false;

                    // The same click handler serves both modes; only the label changes.
                    mAddLink.Text = "Save";

                    break;
            }

        }

        private void mAddLink_Click(object sender, EventArgs e) {
            string url;
            string caption;
            double textHeight;
            int captionColor;
            int LinkType;
            int hideFlags = 0;
            int rcode;

            url = Text1.Text;
            caption = Text2.Text;
            textHeight = 0.0;

            // A colour that is not an integer keeps the dialog open and returns focus to the
            // colour box.
            if (!int.TryParse(Text3.Text, out captionColor)) {
                Text3.Focus();
                return;
            }

            // LinkType stays 0 if Combo1.Text matches none of the five names.
            LinkType = 0;
            switch (Combo1.Text) {
                case "Box":
                    LinkType = (int)FLAPI.FLLinkGeometry.FLLinkBoxProgram;
                    break;

                case "PolyLine":
                    LinkType = (int)FLAPI.FLLinkGeometry.FLLinkLineProgram;
                    break;

                case "Circle":
                    LinkType = (int)FLAPI.FLLinkGeometry.FLLinkCircleProgram;
                    break;

                case "Cloud":
                    LinkType = (int)FLAPI.FLLinkGeometry.FLLinkCloudProgram;
                    break;

                case "Symbol":
                    LinkType = (int)FLAPI.FLLinkGeometry.FLLinkSymbolProgram;
                    break;
            }



            // The two option values are added together; with both boxes checked, hideFlags is the
            // sum of both.
            if (Check1.CheckState == CheckState.Checked)
                hideFlags = (int)FLAPI.FLLinkOptions.FLLinkLBboxOutline; // Line on / off

            if (Check2.CheckState == CheckState.Checked)
                hideFlags = hideFlags + (int)FLAPI.FLLinkOptions.FLLinkLHidecaption;  // Caption on / off


            // MakeLink sends a text height of 0.0 and the combined hideFlags. EditLink instead
            // writes five fields one by one, sending each flag as "1" or "0", and rcode keeps only
            // the last result.
            switch (this.Tag.ToString()) {
                case "MakeLink":
                    rcode = FLAPI.MakeLink(Program.gChannel, url, caption, textHeight, captionColor, hideFlags, LinkType);
                    break;

                case "EditLink":

                    rcode = FLAPI.SetLinkData(Program.gChannel, LinkHandle, (int)FLAPI.FLLinkInfo.FLLinkICC, captionColor.ToString());
                    rcode = FLAPI.SetLinkData(Program.gChannel, LinkHandle, (int)FLAPI.FLLinkInfo.FLLinkStrCaption, caption);
                    rcode = FLAPI.SetLinkData(Program.gChannel, LinkHandle, (int)FLAPI.FLLinkInfo.FLLinkStrURL, url);
                    rcode = FLAPI.SetLinkData(Program.gChannel, LinkHandle, (int)FLAPI.FLLinkInfo.FLLinkLBboxOutLine, (Check1.CheckState == CheckState.Checked) ? "1" : "0");
                    rcode = FLAPI.SetLinkData(Program.gChannel, LinkHandle, (int)FLAPI.FLLinkInfo.FLLinkLHideCaption, (Check2.CheckState == CheckState.Checked) ? "1" : "0");
                    break;
                
            }
            // The dialog closes after either branch, and also when the Tag matches neither mode.
            this.Close();
        }

        private void Combo1_SelectedIndexChanged(object sender, EventArgs e) {
            // Add Link starts disabled, and any change of selection in the type list enables it.
            mAddLink.Enabled = true;
        }

        private void btnCancel_Click(object sender, EventArgs e) {
            // Closes without calling FLAPI, so no link is created or changed.
            this.Close();
        }
    }
}
