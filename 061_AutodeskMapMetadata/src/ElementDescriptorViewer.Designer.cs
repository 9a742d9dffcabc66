namespace Autodesk.Map.Metadata
{
    partial class ElementDescriptorViewer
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ElementDescriptorViewer));
            this._tlpOuter = new System.Windows.Forms.TableLayoutPanel();
            this._tlpInner = new System.Windows.Forms.TableLayoutPanel();
            this._labCaption = new System.Windows.Forms.Label();
            this._tbContent = new System.Windows.Forms.RichTextBox();
            this._tlpOuter.SuspendLayout();
            this._tlpInner.SuspendLayout();
            this.SuspendLayout();
            // 
            // _tlpOuter
            // 
            resources.ApplyResources(this._tlpOuter, "_tlpOuter");
            this._tlpOuter.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this._tlpOuter.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this._tlpOuter.Controls.Add(this._tlpInner, 0, 0);
            this._tlpOuter.Name = "_tlpOuter";
            // 
            // _tlpInner
            // 
            resources.ApplyResources(this._tlpInner, "_tlpInner");
            this._tlpInner.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this._tlpInner.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this._tlpInner.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this._tlpInner.Controls.Add(this._labCaption, 0, 0);
            this._tlpInner.Controls.Add(this._tbContent, 0, 1);
            this._tlpInner.Name = "_tlpInner";
            // 
            // _labCaption
            // 
            resources.ApplyResources(this._labCaption, "_labCaption");
            this._labCaption.Name = "_labCaption";
            // 
            // _tbContent
            // 
            this._tbContent.BackColor = System.Drawing.SystemColors.Control;
            this._tbContent.BorderStyle = System.Windows.Forms.BorderStyle.None;
            resources.ApplyResources(this._tbContent, "_tbContent");
            this._tbContent.Name = "_tbContent";
            this._tbContent.ReadOnly = true;
            // 
            // ElementDescriptorViewer
            // 
            this.Controls.Add(this._tlpOuter);
            this.Name = "ElementDescriptorViewer";
            resources.ApplyResources(this, "$this");
            this._tlpOuter.ResumeLayout(false);
            this._tlpInner.ResumeLayout(false);
            this._tlpInner.PerformLayout();
            this.ResumeLayout(false);

        }
        #endregion

        private System.Windows.Forms.TableLayoutPanel _tlpOuter;
        private System.Windows.Forms.TableLayoutPanel _tlpInner;
        private System.Windows.Forms.Label _labCaption;
        private System.Windows.Forms.RichTextBox _tbContent;
    }
}
