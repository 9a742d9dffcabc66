/*
 * Shows a feature attribute table in a read-only grid and can export it to a delimited text file.
 * A caller creates the form and then calls one of the SetData overloads. SetData binds the table
 * to the grid and puts the row count in the status strip. When the table is a Features table,
 * SetData also caches its class definition and sets the window title. The Export button writes the
 * bound table column by column, leaving out any GwsId column, and then opens the written file
 * through the shell.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using OSGeo.MapGuide;
using Autodesk.Gis.Map.Platform;
using Autodesk.Gis.Map.Platform.Utils;
using Autodesk.Gis.Map.ConnectData;
using Autodesk.Gis.Map.Connect;
using System.Workflow.ComponentModel.Design;
using System.Diagnostics;
using System.IO;
using Autodesk.Gis.Map.Workflow.Resource;

namespace Autodesk.Gis.Map.Workflow.Activities
{

    public class AttributesForm : Form
    {
        /// <summary>
        /// Filled by SetData only when the table passed in is a Features table; otherwise these
        /// keep whatever values they already had.
        /// </summary>
        MgClassDefinition classDef;
        MgPropertyDefinitionCollection idPropDefs;
        MgPropertyDefinitionCollection propDefs;
        AcMapLayer layer;

        private IContainer components = null;
        private StatusStrip statusStrip1;
        private ToolStripStatusLabel toolStripStatusLabel1;
        private ToolStripStatusLabel noOfFeatures;
        private DataGridView dataGridViewFeatureAttributes;
        private ToolStrip toolStripMemu;
        private ToolStripContainer toolStripContainer1;
        private ToolStripButton exportButton;

        public AttributesForm()
        {
            InitializeComponent();
            this.dataGridViewFeatureAttributes.ReadOnly = true;
        }

        public void SetData(DataTable dt, string featureclass)
        {
            this.dataGridViewFeatureAttributes.DataSource = dt;
            // DataMember names the table by its own TableName. The title and cached definitions
            // below are set only for a Features table, so a plain DataTable keeps the title the
            // form already has.
            this.dataGridViewFeatureAttributes.DataMember = dt.TableName;

            Features features = dt as Features;
            if (features != null)
            {
                classDef = features.ClassDefinition;
                this.Text = string.Format(LocalizedStrings.GetString("AttibuteTableTitle"), featureclass);
                idPropDefs = classDef.GetIdentityProperties();
                propDefs = classDef.GetProperties();
            }

            // The count is read from the rows at bind time and is not refreshed anywhere else in
            // this form.
            noOfFeatures.Text = dt.Rows.Count.ToString();
        }


        public void SetData(DataTable dt, AcMapLayer layer)
        {
            this.dataGridViewFeatureAttributes.DataSource = dt;
            this.dataGridViewFeatureAttributes.DataMember = dt.TableName;

            // The layer is stored even when the table is not a Features table, and the title uses
            // the layer name instead of a feature class name.
            this.layer = layer;
                        
            Features features = dt as Features;
            if (features != null)
            {
                classDef = features.ClassDefinition;
                this.Text = string.Format(LocalizedStrings.GetString("AttibuteTableTitle"), layer.Name);
                idPropDefs = classDef.GetIdentityProperties();
                propDefs = classDef.GetProperties();
            }

            noOfFeatures.Text = dt.Rows.Count.ToString();
        }


        private void dataGridViewFeatureAttributes_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
        }

        /// <summary>
        /// Each value is followed by two tabs, a comma and a space, except the last one written on
        /// a line; the header and every row use the same column positions.
        /// </summary>
        private void exportButton_Click(object sender, EventArgs e)
        {
            SaveFileDialog dialog = new SaveFileDialog();
            dialog.Filter = "CSV (*.csv)|*.csv|All files (*.*)|*.*";
            if (dialog.ShowDialog() == DialogResult.OK)
            {
                FileStream fs = new FileStream(dialog.FileName, FileMode.Create);
                TextWriter writer = new StreamWriter(fs);
                try
                {
                Features dt = dataGridViewFeatureAttributes.DataSource as Features;
                int i = 0;
                // Example: with columns A, B, GwsId the count is 3 and last starts at 2; because
                // column 2 is GwsId, last becomes 1, so A gets a separator, B is written bare, and
                // GwsId is skipped.
                int last = dt.Columns.Count - 1;
                if (last >= 0 && dt.Columns[last].ColumnName == "GwsId") --last;
                foreach (DataColumn column in dt.Columns)
                {
                    if (column.ColumnName != "GwsId")
                    {
                        if (i != last)
                        {
                            writer.Write(column.ColumnName + "\t\t, ");
                        }
                        else
                        {
                            writer.Write(column.ColumnName);
                        }
                    }

                    // i counts every column, GwsId included, so it stays equal to the column index
                    // that last was computed from.
                    ++i;
                }
                writer.WriteLine();

                foreach (DataRow r in dt.Rows)
                {
                    i = 0;
                    foreach (DataColumn column in dt.Columns)
                    {
                        if (column.ColumnName != "GwsId")
                        {
                            if (i != last)
                            {
                                writer.Write(r[column].ToString() + "\t\t, ");
                            }
                            else
                            {
                                writer.Write(r[column].ToString());
                            }
                        }

                        ++i;
                    }
                    writer.WriteLine();
                }
                }
                finally
                {
                // The writer is closed before its underlying stream, so buffered text is flushed
                // even when writing throws.
                writer.Close();
                fs.Close();
                }
                // Runs only after the file is closed. UseShellExecute opens it in whatever
                // application the system associates with its extension.
                Process.Start(new ProcessStartInfo() { FileName = dialog.FileName, UseShellExecute = true });
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the status strip with the feature count label, the grid that fills the content
        /// panel with alternating row colours, and the toolbar holding the Export button, all
        /// inside a ToolStripContainer. Layout stays suspended while children are added and is
        /// resumed at the end.
        /// </summary>
        private void InitializeComponent()
        {
            DataGridViewCellStyle alternatingRowStyle = new DataGridViewCellStyle();
            ComponentResourceManager resources = new ComponentResourceManager(typeof(AttributesForm));
            this.statusStrip1 = new StatusStrip();
            this.toolStripStatusLabel1 = new ToolStripStatusLabel();
            this.noOfFeatures = new ToolStripStatusLabel();
            this.dataGridViewFeatureAttributes = new DataGridView();
            this.toolStripMemu = new ToolStrip();
            this.exportButton = new ToolStripButton();
            this.toolStripContainer1 = new ToolStripContainer();
            this.statusStrip1.SuspendLayout();
            ((ISupportInitialize)(this.dataGridViewFeatureAttributes)).BeginInit();
            this.toolStripMemu.SuspendLayout();
            this.toolStripContainer1.BottomToolStripPanel.SuspendLayout();
            this.toolStripContainer1.ContentPanel.SuspendLayout();
            this.toolStripContainer1.TopToolStripPanel.SuspendLayout();
            this.toolStripContainer1.SuspendLayout();
            this.SuspendLayout();
            // 
            // statusStrip1
            // 
            this.statusStrip1.Dock = DockStyle.None;
            this.statusStrip1.Items.AddRange(new ToolStripItem[] {
                this.toolStripStatusLabel1,
                this.noOfFeatures});
            this.statusStrip1.Location = new Point(0, 0);
            this.statusStrip1.Name = "statusStrip1";
            this.statusStrip1.Size = new Size(813, 22);
            this.statusStrip1.TabIndex = 0;
            this.statusStrip1.Text = "statusStrip1";
            // 
            // toolStripStatusLabel1
            // 
            this.toolStripStatusLabel1.Name = "toolStripStatusLabel1";
            this.toolStripStatusLabel1.Size = new Size(105, 17);
            this.toolStripStatusLabel1.Text = "Number of features:";
            // 
            // noOfFeatures
            // 
            this.noOfFeatures.Name = "noOfFeatures";
            this.noOfFeatures.Size = new Size(0, 17);
            // 
            // dataGridViewFeatureAttributes
            // 
            this.dataGridViewFeatureAttributes.AllowUserToOrderColumns = true;
            alternatingRowStyle.BackColor = Color.FromArgb(192, 192, 255);
            this.dataGridViewFeatureAttributes.AlternatingRowsDefaultCellStyle = alternatingRowStyle;
            this.dataGridViewFeatureAttributes.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridViewFeatureAttributes.Dock = DockStyle.Fill;
            this.dataGridViewFeatureAttributes.Location = new Point(0, 0);
            this.dataGridViewFeatureAttributes.Name = "dataGridViewFeatureAttributes";
            this.dataGridViewFeatureAttributes.Size = new Size(813, 387);
            this.dataGridViewFeatureAttributes.TabIndex = 1;
            this.dataGridViewFeatureAttributes.CellValueChanged += new DataGridViewCellEventHandler(this.dataGridViewFeatureAttributes_CellValueChanged);
            // 
            // toolStripMemu
            // 
            this.toolStripMemu.Dock = DockStyle.None;
            this.toolStripMemu.Items.AddRange(new ToolStripItem[] {
                this.exportButton});
            this.toolStripMemu.Location = new Point(3, 0);
            this.toolStripMemu.Name = "toolStripMemu";
            this.toolStripMemu.Size = new Size(112, 25);
            this.toolStripMemu.TabIndex = 2;
            this.toolStripMemu.Text = "toolStripMemu";
            // 
            // exportButton
            // 
            this.exportButton.Image = ((Image)(resources.GetObject("exportButton.Image")));
            this.exportButton.Name = "exportButton";
            this.exportButton.Size = new Size(71, 22);
            this.exportButton.Text = "Export...";
            this.exportButton.Click += new EventHandler(this.exportButton_Click);
            // 
            // toolStripContainer1
            // 
            this.toolStripContainer1.BottomToolStripPanel.Controls.Add(this.statusStrip1);
            this.toolStripContainer1.ContentPanel.Controls.Add(this.dataGridViewFeatureAttributes);
            this.toolStripContainer1.ContentPanel.Size = new Size(813, 387);
            this.toolStripContainer1.Dock = DockStyle.Fill;
            this.toolStripContainer1.Location = new Point(0, 0);
            this.toolStripContainer1.Name = "toolStripContainer1";
            this.toolStripContainer1.Size = new Size(813, 434);
            this.toolStripContainer1.TabIndex = 3;
            this.toolStripContainer1.Text = "toolStripContainer1";
            this.toolStripContainer1.TopToolStripPanel.Controls.Add(this.toolStripMemu);
            // 
            // AttributesForm
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(813, 434);
            this.Controls.Add(this.toolStripContainer1);
            this.Name = "AttributesForm";
            this.Text = "Attribute Table";
            this.statusStrip1.ResumeLayout(false);
            this.statusStrip1.PerformLayout();
            ((ISupportInitialize)(this.dataGridViewFeatureAttributes)).EndInit();
            this.toolStripMemu.ResumeLayout(false);
            this.toolStripMemu.PerformLayout();
            this.toolStripContainer1.BottomToolStripPanel.ResumeLayout(false);
            this.toolStripContainer1.BottomToolStripPanel.PerformLayout();
            this.toolStripContainer1.ContentPanel.ResumeLayout(false);
            this.toolStripContainer1.TopToolStripPanel.ResumeLayout(false);
            this.toolStripContainer1.TopToolStripPanel.PerformLayout();
            this.toolStripContainer1.ResumeLayout(false);
            this.toolStripContainer1.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
