using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Data.SqlClient;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    /// <summary>
    /// Placeholder panel shown for nodes that have no editor for the current action. It exposes
    /// neither an accept nor a cancel button.
    /// </summary>
    public class Welcome : BaseControl
    {
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Label label1;


        /// <summary>
        /// constructor
        /// </summary>
        public Welcome(SchemaEditorForm mainForm)
            : base(mainForm, null, null, null, null)
        {
            InitializeComponent();
            // The logical flag is cleared, and the current physical flag is passed back unchanged.
            SetLogicalOrPhysicalChanged(false, IsPhysicalMappingChanged);

        }

        public override Button AcceptButton
        {
            get { return null; }
        }

        public override Button CancelButton
        {
            get { return null; }
        }


        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise,
        /// false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Welcome));
            this.label1 = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // Welcome
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.label1);
            this.Name = "Welcome";
            this.ResumeLayout(false);

        }
    }
}
