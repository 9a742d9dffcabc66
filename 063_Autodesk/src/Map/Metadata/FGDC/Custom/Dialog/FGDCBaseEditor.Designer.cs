using System;
using System.ComponentModel;

namespace Autodesk.Map.Metadata.FGDC.Custom.Dialog
{
    partial class FGDCBaseEditor
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components;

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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FGDCBaseEditor));
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this._btnHelp = new System.Windows.Forms.Button();
            this._btnCancel = new System.Windows.Forms.Button();
            this._btnSave = new System.Windows.Forms.Button();
            this.tableLayoutPanel3 = new System.Windows.Forms.TableLayoutPanel();
            this._spEditor = new System.Windows.Forms.SplitContainer();
            this._editorContainer = new System.Windows.Forms.Panel();
            this._elementDescriptorViewer = new Autodesk.Map.Metadata.ElementDescriptorViewer();
            this.tableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel();
            this.button1 = new System.Windows.Forms.Button();
            this.button2 = new System.Windows.Forms.Button();
            this._tlpEditorLayout = new System.Windows.Forms.TableLayoutPanel();
            this.tableLayoutPanel1.SuspendLayout();
            this.tableLayoutPanel3.SuspendLayout();
            this._spEditor.Panel1.SuspendLayout();
            this._spEditor.Panel2.SuspendLayout();
            this._spEditor.SuspendLayout();
            this.tableLayoutPanel2.SuspendLayout();
            this._tlpEditorLayout.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanel1
            // 
            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this._btnHelp, 5, 0);
            this.tableLayoutPanel1.Controls.Add(this._btnCancel, 3, 0);
            this.tableLayoutPanel1.Controls.Add(this._btnSave, 1, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.TabStop = true;
            // 
            // _btnHelp
            // 
            resources.ApplyResources(this._btnHelp, "_btnHelp");
            this._btnHelp.Name = "_btnHelp";
            this._btnHelp.UseVisualStyleBackColor = true;
            this._btnHelp.Click += new System.EventHandler(this._btnHelp_Click);
            // 
            // _btnCancel
            // 
            resources.ApplyResources(this._btnCancel, "_btnCancel");
            this._btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this._btnCancel.Name = "_btnCancel";
            this._btnCancel.UseVisualStyleBackColor = true;
            this._btnCancel.Click += new System.EventHandler(this._btnCancel_Click);
            // 
            // _btnSave
            // 
            resources.ApplyResources(this._btnSave, "_btnSave");
            this._btnSave.Name = "_btnSave";
            this._btnSave.UseVisualStyleBackColor = true;
            this._btnSave.Click += new System.EventHandler(this._btnSave_Click);
            // 
            // tableLayoutPanel3
            // 
            resources.ApplyResources(this.tableLayoutPanel3, "tableLayoutPanel3");
            this.tableLayoutPanel3.Controls.Add(this._spEditor, 1, 0);
            this.tableLayoutPanel3.Name = "tableLayoutPanel3";
            this.tableLayoutPanel3.TabStop = true;
            // 
            // _spEditor
            // 
            resources.ApplyResources(this._spEditor, "_spEditor");
            this._spEditor.FixedPanel = System.Windows.Forms.FixedPanel.Panel2;
            this._spEditor.Name = "_spEditor";
            // 
            // _spEditor.Panel1
            // 
            this._spEditor.Panel1.Controls.Add(this._editorContainer);
            // 
            // _spEditor.Panel2
            // 
            this._spEditor.Panel2.Controls.Add(this._elementDescriptorViewer);
            this._spEditor.TabStop = false;
            // 
            // _editorContainer
            // 
            resources.ApplyResources(this._editorContainer, "_editorContainer");
            this._editorContainer.Name = "_editorContainer";
            this._editorContainer.TabStop = true;
            // 
            // _elementDescriptorViewer
            // 
            resources.ApplyResources(this._elementDescriptorViewer, "_elementDescriptorViewer");
            this._elementDescriptorViewer.Name = "_elementDescriptorViewer";
            this._elementDescriptorViewer.TabStop = false;
            // 
            // tableLayoutPanel2
            // 
            resources.ApplyResources(this.tableLayoutPanel2, "tableLayoutPanel2");
            this.tableLayoutPanel2.Controls.Add(this.button1, 5, 0);
            this.tableLayoutPanel2.Name = "tableLayoutPanel2";
            // 
            // button1
            // 
            resources.ApplyResources(this.button1, "button1");
            this.button1.Name = "button1";
            this.button1.UseVisualStyleBackColor = true;
            // 
            // button2
            // 
            resources.ApplyResources(this.button2, "button2");
            this.button2.Name = "button2";
            this.button2.UseVisualStyleBackColor = true;
            // 
            // _tlpEditorLayout
            // 
            resources.ApplyResources(this._tlpEditorLayout, "_tlpEditorLayout");
            this._tlpEditorLayout.Controls.Add(this.tableLayoutPanel1, 0, 1);
            this._tlpEditorLayout.Controls.Add(this.tableLayoutPanel3, 0, 0);
            this._tlpEditorLayout.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this._tlpEditorLayout.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this._tlpEditorLayout.Name = "_tlpEditorLayout";
            // 
            // FGDCBaseEditor
            // 
            resources.ApplyResources(this, "$this");
            this.AcceptButton = this._btnSave;
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this._btnCancel;
            this.Controls.Add(this._tlpEditorLayout);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FGDCBaseEditor";
            this.ShowInTaskbar = false;
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.FGDCBaseEditor_FormClosing);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.tableLayoutPanel3.ResumeLayout(false);
            this._spEditor.Panel1.ResumeLayout(false);
            this._spEditor.Panel2.ResumeLayout(false);
            this._spEditor.ResumeLayout(false);
            this.tableLayoutPanel2.ResumeLayout(false);
            this._tlpEditorLayout.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Button _btnHelp;
        private System.Windows.Forms.Button _btnSave;
        private System.Windows.Forms.Button _btnCancel;
        private System.Windows.Forms.Panel _editorContainer;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel3;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel2;
        private System.Windows.Forms.Button button1;
        private System.Windows.Forms.Button button2;
        protected System.Windows.Forms.SplitContainer _spEditor;
        private System.Windows.Forms.TableLayoutPanel _tlpEditorLayout;
        protected ElementDescriptorViewer _elementDescriptorViewer;
    }
}
