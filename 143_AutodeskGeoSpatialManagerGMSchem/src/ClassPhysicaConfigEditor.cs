/*
 * Builds a user control holding two labels, a table-name text box, a property grid with its
 * toolbar hidden, and a panel with one set-to-default button. Text, placement and sizes come from
 * the class's resources.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class ClassPhysicaConfigEditor : UserControl
    {
        private IContainer components;
        private TableLayoutPanel tableLayoutPanel1;
        private Label label1;
        private TextBox textBoxTableName;
        private Label label2;
        private PropertyGrid physicalPropertyGrid;
        private TableLayoutPanel tableLayoutPanel2;
        private Button setToDefaultButton;

        public ClassPhysicaConfigEditor()
        {
            InitializeComponent();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Layout is suspended on both panels and the control while children are added, then
        /// resumed once at the end.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(ClassPhysicaConfigEditor));
            this.tableLayoutPanel1 = new TableLayoutPanel();
            this.label1 = new Label();
            this.label2 = new Label();
            this.physicalPropertyGrid = new PropertyGrid();
            this.textBoxTableName = new TextBox();
            this.tableLayoutPanel2 = new TableLayoutPanel();
            this.setToDefaultButton = new Button();
            this.tableLayoutPanel1.SuspendLayout();
            this.tableLayoutPanel2.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanel1
            // 
            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this.label1, 1, 1);
            this.tableLayoutPanel1.Controls.Add(this.label2, 1, 3);
            this.tableLayoutPanel1.Controls.Add(this.physicalPropertyGrid, 1, 4);
            this.tableLayoutPanel1.Controls.Add(this.textBoxTableName, 1, 2);
            this.tableLayoutPanel1.Controls.Add(this.tableLayoutPanel2, 1, 5);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // physicalPropertyGrid
            // 
            resources.ApplyResources(this.physicalPropertyGrid, "physicalPropertyGrid");
            this.physicalPropertyGrid.Name = "physicalPropertyGrid";
            this.physicalPropertyGrid.ToolbarVisible = false;
            // 
            // textBoxTableName
            // 
            resources.ApplyResources(this.textBoxTableName, "textBoxTableName");
            this.textBoxTableName.Name = "textBoxTableName";
            // 
            // tableLayoutPanel2
            // 
            resources.ApplyResources(this.tableLayoutPanel2, "tableLayoutPanel2");
            this.tableLayoutPanel2.Controls.Add(this.setToDefaultButton, 0, 0);
            this.tableLayoutPanel2.Name = "tableLayoutPanel2";
            // 
            // setToDefaultButton
            // 
            resources.ApplyResources(this.setToDefaultButton, "setToDefaultButton");
            this.setToDefaultButton.Name = "setToDefaultButton";
            this.setToDefaultButton.UseVisualStyleBackColor = true;
            // 
            // ClassPhysicaConfigEditor
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "ClassPhysicaConfigEditor4Oracle";
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.tableLayoutPanel2.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
