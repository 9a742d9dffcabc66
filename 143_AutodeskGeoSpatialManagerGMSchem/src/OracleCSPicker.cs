/*
 * A modal dialog that lists coordinate system names and reports which one was picked as an index.
 * The list is filled from the given ArrayList in its original order, so CSIndex indexes into that
 * same list. Clicking OK or double-clicking a row closes the dialog with DialogResult.OK only when
 * a row is selected; otherwise a warning is shown and the dialog stays open. Cancel closes it with
 * DialogResult.Cancel. The selection handler keeps the OK button enabled only while a row is
 * selected.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Data;
using System.Text;
using System.Windows.Forms;

using OSGeo.FDO.Common;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class OracleCSPicker : Form
    {
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Label lblCategory;
        private System.Windows.Forms.ComboBox comboBox1;
        private System.Windows.Forms.Label lblCoordinateSystem;
        private System.Windows.Forms.ListBox lstCoordinateSystem;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel2;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnProperties;
        private System.Windows.Forms.Button btnHelp;

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(OracleCSPicker));
            this.lblCategory = new System.Windows.Forms.Label();
            this.comboBox1 = new System.Windows.Forms.ComboBox();
            this.lblCoordinateSystem = new System.Windows.Forms.Label();
            this.lstCoordinateSystem = new System.Windows.Forms.ListBox();
            this.tableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnProperties = new System.Windows.Forms.Button();
            this.btnHelp = new System.Windows.Forms.Button();
            this.tableLayoutPanel2.SuspendLayout();
            this.SuspendLayout();
            // 
            // lblCategory
            // 
            resources.ApplyResources(this.lblCategory, "lblCategory");
            this.lblCategory.Name = "lblCategory";
            // 
            // comboBox1
            // 
            resources.ApplyResources(this.comboBox1, "comboBox1");
            this.comboBox1.FormattingEnabled = true;
            this.comboBox1.Name = "comboBox1";
            // 
            // lblCoordinateSystem
            // 
            resources.ApplyResources(this.lblCoordinateSystem, "lblCoordinateSystem");
            this.lblCoordinateSystem.Name = "lblCoordinateSystem";
            // 
            // lstCoordinateSystem
            // 
            resources.ApplyResources(this.lstCoordinateSystem, "lstCoordinateSystem");
            this.lstCoordinateSystem.FormattingEnabled = true;
            this.lstCoordinateSystem.Name = "lstCoordinateSystem";
            this.lstCoordinateSystem.DoubleClick += new System.EventHandler(this.lstCoordinateSystem_DoubleClick);
            this.lstCoordinateSystem.SelectedIndexChanged += new System.EventHandler(this.lstCoordinateSystem_SelectedIndexChanged);
            // 
            // tableLayoutPanel2
            // 
            resources.ApplyResources(this.tableLayoutPanel2, "tableLayoutPanel2");
            this.tableLayoutPanel2.Controls.Add(this.btnOK, 0, 0);
            this.tableLayoutPanel2.Controls.Add(this.btnCancel, 1, 0);
            this.tableLayoutPanel2.Controls.Add(this.btnProperties, 2, 0);
            this.tableLayoutPanel2.Controls.Add(this.btnHelp, 3, 0);
            this.tableLayoutPanel2.Name = "tableLayoutPanel2";
            // 
            // btnOK
            // 
            resources.ApplyResources(this.btnOK, "btnOK");
            this.btnOK.Name = "btnOK";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnProperties
            // 
            resources.ApplyResources(this.btnProperties, "btnProperties");
            this.btnProperties.Name = "btnProperties";
            this.btnProperties.UseVisualStyleBackColor = true;
            // 
            // btnHelp
            // 
            resources.ApplyResources(this.btnHelp, "btnHelp");
            this.btnHelp.Name = "btnHelp";
            this.btnHelp.UseVisualStyleBackColor = true;
            // 
            // OracleCSPicker
            // 
            this.AcceptButton = this.btnOK;
            this.CancelButton = this.btnCancel;
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.lblCategory);
            this.Controls.Add(this.comboBox1);
            this.Controls.Add(this.tableLayoutPanel2);
            this.Controls.Add(this.lblCoordinateSystem);
            this.Controls.Add(this.lstCoordinateSystem);
            this.HelpButton = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "OracleCSPicker";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.tableLayoutPanel2.ResumeLayout(false);
            this.tableLayoutPanel2.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        /// <summary>
        /// The caller must pass an ArrayList of strings; the order of that list defines the indexes
        /// that CSIndex returns.
        /// </summary>
        public OracleCSPicker(ArrayList lstCS)
        {
            InitializeComponent();
            // Return in the open list takes the entry (Mono's list leaves it to OK).
            comboBox1.PreviewKeyDown += (s, e) => e.IsInputKey |= e.KeyCode == Keys.Return && comboBox1.DroppedDown;
            InitializeCoordinateSystem(lstCS);
        }

        private void InitializeCoordinateSystem(ArrayList lstCS)
        {
            // Each element is cast to string by foreach, so a non-string element throws
            // InvalidCastException.
            foreach (string str in lstCS)
            {
                lstCoordinateSystem.Items.Add(str);
            }
        }

        /// <summary>
        /// Returns -1 when no row is selected. For a list of three names with the third one picked,
        /// it returns 2.
        /// </summary>
        public int CSIndex
        {
            get
            {
                return lstCoordinateSystem.SelectedIndex;
            }
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // OK is also the form's AcceptButton, so pressing Enter reaches this same check.
            if (lstCoordinateSystem.SelectedIndex != -1)
            {
                DialogResult = DialogResult.OK;
                Close();
            }
            else
            {
                // With no selection, the dialog stays open and DialogResult is left unset.
                GMErrorHandler.Instance().HandleWarning(this, LocalizedStrings.GetString("OracleCSPicker.CSWarning"));
            }
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            // btnCancel already carries DialogResult.Cancel from the designer; this handler sets
            // it explicitly before closing.
            DialogResult = DialogResult.Cancel;
            Close();
        }

        private void lstCoordinateSystem_DoubleClick(object sender, EventArgs e)
        {
            // Applies the same rule as OK: a row must be selected before the dialog closes.
            if (lstCoordinateSystem.SelectedIndex != -1)
            {
                DialogResult = DialogResult.OK;
                Close();
            }
            else
            {
                GMErrorHandler.Instance().HandleWarning(this, LocalizedStrings.GetString("OracleCSPicker.CSWarning"));
            }
        }

        private void lstCoordinateSystem_SelectedIndexChanged(object sender, EventArgs e)
        {
            // An index of -1 means no row is selected, which disables OK. Any other index enables
            // it.
            if (lstCoordinateSystem.SelectedIndex == -1)
            {
                btnOK.Enabled = false;
            }
            else
            {
                btnOK.Enabled = true;
            }
        }
    }
}
