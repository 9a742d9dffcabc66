namespace Autodesk.Gis.Map.DataConnect.Plugins
{
    partial class GenericProviderBrowseSchemaPlugin
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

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
            this.treeViewFdoSchema = new System.Windows.Forms.TreeView();
            this.labelSchema = new System.Windows.Forms.Label();
            this.buttonAddToMap = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // treeViewFdoSchema
            // 
            this.treeViewFdoSchema.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.treeViewFdoSchema.Location = new System.Drawing.Point(4, 20);
            this.treeViewFdoSchema.Name = "treeViewFdoSchema";
            this.treeViewFdoSchema.Size = new System.Drawing.Size(404, 226);
            this.treeViewFdoSchema.TabIndex = 0;
            this.treeViewFdoSchema.BeforeSelect += new System.Windows.Forms.TreeViewCancelEventHandler(this.treeViewFdoSchema_BeforeSelect);
            this.treeViewFdoSchema.ItemDrag += new System.Windows.Forms.ItemDragEventHandler(this.treeViewFdoSchema_ItemDrag);
            // 
            // labelSchema
            // 
            this.labelSchema.AutoSize = true;
            this.labelSchema.Location = new System.Drawing.Point(4, 4);
            this.labelSchema.Name = "labelSchema";
            this.labelSchema.Size = new System.Drawing.Size(49, 13);
            this.labelSchema.TabIndex = 1;
            this.labelSchema.Text = "&Schema:";
            // 
            // buttonAddToMap
            // 
            this.buttonAddToMap.Location = new System.Drawing.Point(332, 252);
            this.buttonAddToMap.Name = "buttonAddToMap";
            this.buttonAddToMap.Size = new System.Drawing.Size(75, 23);
            this.buttonAddToMap.TabIndex = 2;
            this.buttonAddToMap.Text = "&Add to Map";
            this.buttonAddToMap.UseVisualStyleBackColor = true;
            // 
            // GenericProviderBrowseSchemaPlugin
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.buttonAddToMap);
            this.Controls.Add(this.labelSchema);
            this.Controls.Add(this.treeViewFdoSchema);
            this.Name = "GenericProviderBrowseSchemaPlugin";
            this.Size = new System.Drawing.Size(411, 278);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.TreeView treeViewFdoSchema;
        private System.Windows.Forms.Label labelSchema;
        private System.Windows.Forms.Button buttonAddToMap;

    }
}
