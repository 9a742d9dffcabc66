/*
 * A panel that asks for a data store name and a connection name and commits them through the base
 * control's commit handling. The constructor keeps the data store, builds the controls and applies
 * the changed flag. When the panel loads, the store's name is copied into the first text box.
 * DoCommit reads the two text boxes and takes every other setting (password, description,
 * coordinate system, extents, resolution and table space) from the kept DataStore before calling
 * CommitHandle. The two buttons route to the base class's Commit and Cancel.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class ConnectDataStore : BaseControl
    {
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Store being connected. DoCommit reads every setting except the two names from this
        /// object.
        /// </summary>
        private DataStore _store;

        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel2;
        private System.Windows.Forms.Button btnRollback;
        private System.Windows.Forms.Button btnCommit;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel3;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label label2;
        private TextBox txtDataStore;
        private TextBox txtConnName;
        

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

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ConnectDataStore));
            this.tableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel();
            this.btnCommit = new System.Windows.Forms.Button();
            this.btnRollback = new System.Windows.Forms.Button();
            this.tableLayoutPanel3 = new System.Windows.Forms.TableLayoutPanel();
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.txtDataStore = new System.Windows.Forms.TextBox();
            this.txtConnName = new System.Windows.Forms.TextBox();
            this.tableLayoutPanel2.SuspendLayout();
            this.tableLayoutPanel3.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanel2
            // 
            resources.ApplyResources(this.tableLayoutPanel2, "tableLayoutPanel2");
            this.tableLayoutPanel2.Controls.Add(this.btnCommit, 0, 0);
            this.tableLayoutPanel2.Controls.Add(this.btnRollback, 1, 0);
            this.tableLayoutPanel2.Name = "tableLayoutPanel2";
            // 
            // btnCommit
            // 
            resources.ApplyResources(this.btnCommit, "btnCommit");
            this.btnCommit.Name = "btnCommit";
            this.btnCommit.UseVisualStyleBackColor = true;
            this.btnCommit.Click += new System.EventHandler(this.btnConnect_Click);
            // 
            // btnRollback
            // 
            resources.ApplyResources(this.btnRollback, "btnRollback");
            this.btnRollback.Name = "btnRollback";
            this.btnRollback.UseVisualStyleBackColor = true;
            this.btnRollback.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // tableLayoutPanel3
            // 
            resources.ApplyResources(this.tableLayoutPanel3, "tableLayoutPanel3");
            this.tableLayoutPanel3.Controls.Add(this.tableLayoutPanel2, 1, 5);
            this.tableLayoutPanel3.Controls.Add(this.label1, 1, 1);
            this.tableLayoutPanel3.Controls.Add(this.label2, 1, 3);
            this.tableLayoutPanel3.Controls.Add(this.txtDataStore, 1, 2);
            this.tableLayoutPanel3.Controls.Add(this.txtConnName, 1, 4);
            this.tableLayoutPanel3.Name = "tableLayoutPanel3";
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
            // txtDataStore
            // 
            resources.ApplyResources(this.txtDataStore, "txtDataStore");
            this.txtDataStore.Name = "txtDataStore";
            // 
            // txtConnName
            // 
            resources.ApplyResources(this.txtConnName, "txtConnName");
            this.txtConnName.Name = "txtConnName";
            // 
            // ConnectDataStore
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanel3);
            this.Name = "ConnectDataStore";
            this.Load += new System.EventHandler(this.ConnectDataStore_Load);
            this.tableLayoutPanel2.ResumeLayout(false);
            this.tableLayoutPanel3.ResumeLayout(false);
            this.tableLayoutPanel3.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        /// <summary>
        /// The store is passed to the base as the source item, with null as the second item.
        /// </summary>
        public ConnectDataStore(SchemaEditorForm mainForm, DataStore store, Action.RollbackHandler rollback,
            Action.CommitHandler commit, bool isChanged)
            : base(mainForm, (Item)store, (Item)null, rollback, commit)
        {
            this._store = store;
            InitializeComponent();
            // Runs after InitializeComponent. The only shown caller, ConnectActionVisitor, passes
            // true for isChanged.
            SetLogicalOrPhysicalChanged(isChanged, this.IsPhysicalMappingChanged);
        }

        public override System.Windows.Forms.Button AcceptButton
        {
            get
            {
                return btnCommit;
            }
        }

        public override System.Windows.Forms.Button CancelButton
        {
            get
            {
                return btnRollback;
            }
        }

        public override void Clone(BaseControl control)
        {
            // The cast throws InvalidCastException if control is not a ConnectDataStore.
            _store = ((ConnectDataStore)control)._store;
            base.Clone(control);
        }

        protected override void InitializeDataValue()
        {
            // Only the store name is filled in. The connection name box keeps whatever the
            // designer resources give it.
            txtDataStore.Text = this.SourceItem.Name;
        }

        private void ConnectDataStore_Load(object sender, EventArgs e)
        {
            InitializeDataValue();
        }

        protected override bool DoCommit()
        {
            // The name comes from the text box, so an edit made by the user overrides the store's
            // own name.
            string name = this.txtDataStore.Text;
            string password = _store.Password;
            string description = _store.Description;
            string coordinateSys = _store.CoordinateSystem;
            int minX = _store.MinX;
            int minY = _store.MinY;
            int maxX = _store.MaxX;
            int maxY = _store.MaxY;
            Double resolution = _store.Resolution;
            string tableSpace = _store.TableSpace;
            // Can be empty if the user typed nothing into the connection name box.
            string connName = txtConnName.Text;

            // CommitHandle receives eleven values in this fixed order: name, password,
            // description, coordinate system, the four extents, resolution, table space and
            // connection name.
            return CommitHandle(name, password, description,
                coordinateSys, minX, minY, maxX, maxY, resolution, tableSpace, connName);
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            Cancel();
        }

        private void btnConnect_Click(object sender, EventArgs e)
        {
            Commit();
        }
    }

}
