/*
 * A modal Windows Forms dialog that wraps a RichTextEditor control and adds OK, Cancel and Help
 * buttons and a label for size units. Callers set the font scale, font, color, units text and
 * either one MText string or a token list, then call ShowDialog. After an OK result they read the
 * edited text back through the same properties. Each setter passes its value straight to the
 * editor, except that null or non-finite values are dropped and the editor keeps what it had.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;

using Autodesk.Windows.Forms.RichTextEditor;

namespace Autodesk.Gis.Map.RichTextEdit.UI
{
    /// <summary>
    /// Summary description for AcMapEditTextDialog.
    /// </summary>
    public class AcMapEditTextDialog : Form
    {
        private System.Windows.Forms.Panel panel_Content;
        private System.Windows.Forms.Button button_Help;
        private System.Windows.Forms.Button button_Cancel;
        private System.Windows.Forms.Button button_Ok;
        /// <summary>
        /// The editor that every MText property reads from and writes to; the dialog keeps no copy
        /// of the text itself.
        /// </summary>
        private RichTextEditor richTextEditor1;
        private TableLayoutPanel tableLayoutPanel1;
        private TableLayoutPanel tableLayoutPanel2;
        private Panel panel1;
        private Label Label_UnitsSize;
        private System.Windows.Forms.Label label1;
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        public AcMapEditTextDialog()
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            try
            {
                if( disposing )
                {
                    if (components != null) 
                    {
                        components.Dispose();
                    }
                }
            }
            finally
            {
                // This runs in finally so the form's own resources are released even if disposing
                // the components container throws.
                base.Dispose( disposing );
            }
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AcMapEditTextDialog));
            this.panel_Content = new System.Windows.Forms.Panel();
            this.richTextEditor1 = new Autodesk.Windows.Forms.RichTextEditor.RichTextEditor();
            this.button_Help = new System.Windows.Forms.Button();
            this.button_Cancel = new System.Windows.Forms.Button();
            this.button_Ok = new System.Windows.Forms.Button();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.tableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel();
            this.panel1 = new System.Windows.Forms.Panel();
            this.Label_UnitsSize = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.panel_Content.SuspendLayout();
            this.tableLayoutPanel1.SuspendLayout();
            this.tableLayoutPanel2.SuspendLayout();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel_Content
            // 
            resources.ApplyResources(this.panel_Content, "panel_Content");
            this.panel_Content.Controls.Add(this.richTextEditor1);
            this.panel_Content.Name = "panel_Content";
            // 
            // richTextEditor1
            // 
            resources.ApplyResources(this.richTextEditor1, "richTextEditor1");
            this.richTextEditor1.MText = "";
            System.Drawing.Color clr = System.Drawing.Color.Black;
            this.richTextEditor1.MTextColor = clr;
            this.richTextEditor1.MTextFont = new System.Drawing.Font("Algerian", 8F);
            this.richTextEditor1.MTextFontScale = 140D;
            this.richTextEditor1.Name = "richTextEditor1";
            this.richTextEditor1.PlainText = "";
            this.richTextEditor1.RTFText = @"{\rtf1\ansi\ansicpg1252\deff0\deflang1033{\fonttbl{\f0\fnil\fcharset0 Microsoft Sans Serif;}}
\viewkind4\uc1\pard\f0\fs17\par
}
";
            this.richTextEditor1.ToolbarEnabled = true;
            this.richTextEditor1.ToolBarVisible = true;
            // 
            // button_Help
            // 
            resources.ApplyResources(this.button_Help, "button_Help");
            this.button_Help.Name = "button_Help";
            this.button_Help.UseVisualStyleBackColor = true;
            this.button_Help.Click += new System.EventHandler(this.Button_Help_Click);
            // 
            // button_Cancel
            // 
            resources.ApplyResources(this.button_Cancel, "button_Cancel");
            this.button_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.button_Cancel.Name = "button_Cancel";
            this.button_Cancel.UseVisualStyleBackColor = true;
            // 
            // button_Ok
            // 
            resources.ApplyResources(this.button_Ok, "button_Ok");
            this.button_Ok.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.button_Ok.Name = "button_Ok";
            this.button_Ok.UseVisualStyleBackColor = true;
            this.button_Ok.Click += new System.EventHandler(this.Button_Ok_Click);
            // 
            // tableLayoutPanel1
            // 
            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this.button_Ok, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.button_Cancel, 1, 0);
            this.tableLayoutPanel1.Controls.Add(this.button_Help, 2, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            // 
            // tableLayoutPanel2
            // 
            resources.ApplyResources(this.tableLayoutPanel2, "tableLayoutPanel2");
            this.tableLayoutPanel2.Controls.Add(this.panel1, 0, 0);
            this.tableLayoutPanel2.Controls.Add(this.tableLayoutPanel1, 0, 2);
            this.tableLayoutPanel2.Controls.Add(this.panel_Content, 0, 1);
            this.tableLayoutPanel2.Name = "tableLayoutPanel2";
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.Label_UnitsSize);
            this.panel1.Controls.Add(this.label1);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // Label_UnitsSize
            // 
            resources.ApplyResources(this.Label_UnitsSize, "Label_UnitsSize");
            this.Label_UnitsSize.Name = "Label_UnitsSize";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // AcMapEditTextDialog
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.button_Cancel;
            this.Controls.Add(this.tableLayoutPanel2);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "AcMapEditTextDialog";
            this.ShowIcon = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
            this.panel_Content.ResumeLayout(false);
            this.panel_Content.PerformLayout();
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.tableLayoutPanel2.ResumeLayout(false);
            this.tableLayoutPanel2.PerformLayout();
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.ResumeLayout(false);

        }
        #endregion

#region Public Methods / Properties

        /// <summary>
        /// Get or set the text of this RichTextEditor control as a string.
        /// This property is safe for use and data binding.
        /// </summary>
        public String MText
        {
            get { return richTextEditor1.MText; }
            set 
            {
                // A null value is ignored, so the editor keeps its current text; this includes the
                // empty default set during initialization.
                if (value != null)
                    richTextEditor1.MText = value;
            }
        }

        /// <summary>
        /// Gets or sets the tokens and their associated edit flags.
        /// This property is safe for use and data binding.
        /// </summary>        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IList<StringToken> MTextTokens
        {
            // Returns whatever list the editor holds at the time of the call, so reading it after
            // OK gives the tokens as they were edited.
            get { return richTextEditor1.MTextTokens; }
            set
            {
                if (value != null)
                    richTextEditor1.MTextTokens = value;
            }
        }

        /// <summary>
        /// Get or set the font scale for this RichTextEditor control.
        /// This property is safe for use and data binding.
        /// </summary>
        public double MTextFontScale
        {
            get { return richTextEditor1.MTextFontScale; }
            set 
            {
                // NaN and infinity are rejected. TextTokenManager replaces a zero font height with
                // 24 before it divides, so that case arrives here as 24 / 24 = 1.0 and never as
                // infinity.
                if (!Double.IsNaN(value) && !Double.IsInfinity(value))
                    richTextEditor1.MTextFontScale = value; 
            }
        }

        /// <summary>
        /// Get or set the font for this RichTextEditor control.
        /// This property is safe for use and data binding.
        /// </summary>
        public System.Drawing.Font MTextFont
        {
            get { return richTextEditor1.MTextFont; }
            set 
            { 
                if (value != null)
                    richTextEditor1.MTextFont = value; 
            }
        }

        /// <summary>
        /// Get or set the color for this RichTextEditor control.
        /// This property is safe for use and data binding.
        /// </summary>
        public System.Drawing.Color MTextColor
        {
            get { return richTextEditor1.MTextColor; }
            set { richTextEditor1.MTextColor = value; }
        }

        /// <summary>
        /// Shows or hides the panel that holds the editor; the buttons and the units label stay
        /// visible either way.
        /// </summary>
        public Boolean Content
        {
            get { return panel_Content.Visible; }
            set { panel_Content.Visible = value; }
        }

        public string SizeUnitsContext
        {
            get {return Label_UnitsSize.Text;}
            set {Label_UnitsSize.Text = value;}
        }
#endregion

#region Protected Methods / Properties

        protected unsafe void Help()
        {
            // Builds a managed string from the help path and opens the edit_text_dialog_box topic
            // through the AutoCAD application.
            string chm = new string(HelpResources.GetHelpFilePath()); // F1 help uses chm file
            Autodesk.AutoCAD.ApplicationServices.Application.InvokeHelp(chm, "edit_text_dialog_box");
        }


#endregion

        void Button_Ok_Click(object sender, EventArgs e)
        {
            // Copying the button's OK result onto the form ends ShowDialog with OK, and that
            // result is what callers test before they read values back.
            this.DialogResult = button_Ok.DialogResult;
        }

        void Button_Help_Click(object sender, EventArgs e)
        {
            Help();
        }
    }
}
