namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    partial class EditDataStore
    {
        // Required designer variable.
        private System.ComponentModel.IContainer components = null;

        #region Component Designer generated code

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(EditDataStore));
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.EditName = new System.Windows.Forms.TextBox();
            this.label3 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.label5 = new System.Windows.Forms.Label();
            this.EditDescription = new System.Windows.Forms.TextBox();
            this.label6 = new System.Windows.Forms.Label();
            this.EditCoordinate = new System.Windows.Forms.TextBox();
            this.label7 = new System.Windows.Forms.Label();
            this.EditMinX = new System.Windows.Forms.TextBox();
            this.EditMinY = new System.Windows.Forms.TextBox();
            this.EditMaxX = new System.Windows.Forms.TextBox();
            this.EditMaxY = new System.Windows.Forms.TextBox();
            this.label12 = new System.Windows.Forms.Label();
            this.label13 = new System.Windows.Forms.Label();
            this.tableLayoutPanel4 = new System.Windows.Forms.TableLayoutPanel();
            this.EditPassword = new System.Windows.Forms.MaskedTextBox();
            this.EditConfirmPassword = new System.Windows.Forms.MaskedTextBox();
            this.tableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel();
            this.label10 = new System.Windows.Forms.Label();
            this.EditResolution = new System.Windows.Forms.TextBox();
            this.label11 = new System.Windows.Forms.Label();
            this.EditTableSpace = new System.Windows.Forms.TextBox();
            this.tableLayoutPanel3 = new System.Windows.Forms.TableLayoutPanel();
            this.btnRollback = new System.Windows.Forms.Button();
            this.btnCommit = new System.Windows.Forms.Button();
            this.tableLayoutPanel4.SuspendLayout();
            this.tableLayoutPanel2.SuspendLayout();
            this.tableLayoutPanel3.SuspendLayout();
            this.SuspendLayout();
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
            // EditName
            // 
            resources.ApplyResources(this.EditName, "EditName");
            this.EditName.Name = "EditName";
            this.EditName.TextChanged += new System.EventHandler(this.EditName_TextChanged);
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // label5
            // 
            resources.ApplyResources(this.label5, "label5");
            this.label5.Name = "label5";
            // 
            // EditDescription
            // 
            resources.ApplyResources(this.EditDescription, "EditDescription");
            this.EditDescription.Name = "EditDescription";
            this.EditDescription.TextChanged += new System.EventHandler(this.EditDescription_TextChanged);
            // 
            // label6
            // 
            resources.ApplyResources(this.label6, "label6");
            this.label6.Name = "label6";
            // 
            // EditCoordinate
            // 
            resources.ApplyResources(this.EditCoordinate, "EditCoordinate");
            this.EditCoordinate.Name = "EditCoordinate";
            this.EditCoordinate.TextChanged += new System.EventHandler(this.EditCoordinate_TextChanged);
            // 
            // label7
            // 
            resources.ApplyResources(this.label7, "label7");
            this.label7.Name = "label7";
            // 
            // EditMinX
            // 
            resources.ApplyResources(this.EditMinX, "EditMinX");
            this.EditMinX.Name = "EditMinX";
            this.EditMinX.TextChanged += new System.EventHandler(this.EditMinX_TextChanged);
            // 
            // EditMinY
            // 
            resources.ApplyResources(this.EditMinY, "EditMinY");
            this.EditMinY.Name = "EditMinY";
            this.EditMinY.TextChanged += new System.EventHandler(this.EditMinY_TextChanged);
            // 
            // EditMaxX
            // 
            resources.ApplyResources(this.EditMaxX, "EditMaxX");
            this.EditMaxX.Name = "EditMaxX";
            this.EditMaxX.TextChanged += new System.EventHandler(this.EditMaxX_TextChanged);
            // 
            // EditMaxY
            // 
            resources.ApplyResources(this.EditMaxY, "EditMaxY");
            this.EditMaxY.Name = "EditMaxY";
            this.EditMaxY.TextChanged += new System.EventHandler(this.EditMaxY_TextChanged);
            // 
            // label12
            // 
            resources.ApplyResources(this.label12, "label12");
            this.label12.Name = "label12";
            // 
            // label13
            // 
            resources.ApplyResources(this.label13, "label13");
            this.label13.Name = "label13";
            // 
            // tableLayoutPanel4
            // 
            resources.ApplyResources(this.tableLayoutPanel4, "tableLayoutPanel4");
            this.tableLayoutPanel4.Controls.Add(this.label1, 1, 0);
            this.tableLayoutPanel4.Controls.Add(this.label3, 1, 3);
            this.tableLayoutPanel4.Controls.Add(this.EditPassword, 1, 4);
            this.tableLayoutPanel4.Controls.Add(this.label4, 1, 5);
            this.tableLayoutPanel4.Controls.Add(this.label6, 1, 9);
            this.tableLayoutPanel4.Controls.Add(this.EditConfirmPassword, 1, 6);
            this.tableLayoutPanel4.Controls.Add(this.EditDescription, 1, 8);
            this.tableLayoutPanel4.Controls.Add(this.label5, 1, 7);
            this.tableLayoutPanel4.Controls.Add(this.tableLayoutPanel2, 1, 10);
            this.tableLayoutPanel4.Controls.Add(this.label10, 1, 11);
            this.tableLayoutPanel4.Controls.Add(this.EditResolution, 1, 12);
            this.tableLayoutPanel4.Controls.Add(this.label11, 1, 13);
            this.tableLayoutPanel4.Controls.Add(this.EditTableSpace, 1, 14);
            this.tableLayoutPanel4.Controls.Add(this.label7, 1, 15);
            this.tableLayoutPanel4.Controls.Add(this.EditCoordinate, 1, 16);
            this.tableLayoutPanel4.Controls.Add(this.tableLayoutPanel3, 1, 17);
            this.tableLayoutPanel4.Controls.Add(this.label2, 1, 1);
            this.tableLayoutPanel4.Controls.Add(this.EditName, 1, 2);
            this.tableLayoutPanel4.Name = "tableLayoutPanel4";
            // 
            // EditPassword
            // 
            resources.ApplyResources(this.EditPassword, "EditPassword");
            this.EditPassword.Name = "EditPassword";
            this.EditPassword.PasswordChar = '*';
            this.EditPassword.TextChanged += new System.EventHandler(this.EditPassword_TextChanged);
            // 
            // EditConfirmPassword
            // 
            resources.ApplyResources(this.EditConfirmPassword, "EditConfirmPassword");
            this.EditConfirmPassword.Name = "EditConfirmPassword";
            this.EditConfirmPassword.PasswordChar = '*';
            this.EditConfirmPassword.TextChanged += new System.EventHandler(this.EditConfirmPassword_TextChanged);
            // 
            // tableLayoutPanel2
            // 
            resources.ApplyResources(this.tableLayoutPanel2, "tableLayoutPanel2");
            this.tableLayoutPanel2.Controls.Add(this.label12, 0, 0);
            this.tableLayoutPanel2.Controls.Add(this.label13, 1, 0);
            this.tableLayoutPanel2.Controls.Add(this.EditMaxY, 1, 2);
            this.tableLayoutPanel2.Controls.Add(this.EditMinX, 0, 1);
            this.tableLayoutPanel2.Controls.Add(this.EditMaxX, 0, 2);
            this.tableLayoutPanel2.Controls.Add(this.EditMinY, 1, 1);
            this.tableLayoutPanel2.Name = "tableLayoutPanel2";
            // 
            // label10
            // 
            resources.ApplyResources(this.label10, "label10");
            this.label10.Name = "label10";
            // 
            // EditResolution
            // 
            resources.ApplyResources(this.EditResolution, "EditResolution");
            this.EditResolution.Name = "EditResolution";
            this.EditResolution.TextChanged += new System.EventHandler(this.EditResolution_TextChanged);
            // 
            // label11
            // 
            resources.ApplyResources(this.label11, "label11");
            this.label11.Name = "label11";
            // 
            // EditTableSpace
            // 
            resources.ApplyResources(this.EditTableSpace, "EditTableSpace");
            this.EditTableSpace.Name = "EditTableSpace";
            this.EditTableSpace.TextChanged += new System.EventHandler(this.EditTableSpace_TextChanged);
            // 
            // tableLayoutPanel3
            // 
            resources.ApplyResources(this.tableLayoutPanel3, "tableLayoutPanel3");
            this.tableLayoutPanel3.Controls.Add(this.btnRollback, 1, 0);
            this.tableLayoutPanel3.Controls.Add(this.btnCommit, 0, 0);
            this.tableLayoutPanel3.Name = "tableLayoutPanel3";
            // 
            // btnRollback
            // 
            resources.ApplyResources(this.btnRollback, "btnRollback");
            this.btnRollback.Name = "btnRollback";
            this.btnRollback.UseVisualStyleBackColor = true;
            this.btnRollback.Click += new System.EventHandler(this.button2_Click);
            // 
            // btnCommit
            // 
            resources.ApplyResources(this.btnCommit, "btnCommit");
            this.btnCommit.Name = "btnCommit";
            this.btnCommit.UseVisualStyleBackColor = true;
            this.btnCommit.Click += new System.EventHandler(this.button1_Click);
            // 
            // EditDataStore
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanel4);
            this.Name = "EditDataStore";
            this.tableLayoutPanel4.ResumeLayout(false);
            this.tableLayoutPanel4.PerformLayout();
            this.tableLayoutPanel2.ResumeLayout(false);
            this.tableLayoutPanel2.PerformLayout();
            this.tableLayoutPanel3.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.TextBox EditName;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.TextBox EditDescription;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.TextBox EditCoordinate;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.TextBox EditMinX;
        private System.Windows.Forms.TextBox EditMinY;
        private System.Windows.Forms.TextBox EditMaxX;
        private System.Windows.Forms.TextBox EditMaxY;
        private System.Windows.Forms.Label label12;
        private System.Windows.Forms.Label label13;
        private System.Windows.Forms.Label label11;
        private System.Windows.Forms.Label label10;
        private System.Windows.Forms.TextBox EditResolution;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel2;
        private System.Windows.Forms.MaskedTextBox EditPassword;
        private System.Windows.Forms.MaskedTextBox EditConfirmPassword;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel3;
        private System.Windows.Forms.Button btnCommit;
        private System.Windows.Forms.Button btnRollback;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel4;
        private System.Windows.Forms.TextBox EditTableSpace;
    }
}
