namespace OSGeo.Map.BulkCopyManager.Component
{
    partial class PopupWindow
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

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.m_panelBottom = new System.Windows.Forms.Panel();
            this.m_timer = new System.Windows.Forms.Timer(this.components);
            this.m_panelBorderBox = new System.Windows.Forms.Panel();
            this.m_panelBorder = new System.Windows.Forms.Panel();
            this.m_lboxOptions = new System.Windows.Forms.ListBox();
            this.m_separateLine = new System.Windows.Forms.Label();
            this.m_panelBorderBox.SuspendLayout();
            this.m_panelBorder.SuspendLayout();
            this.SuspendLayout();
            // 
            // m_panelBottom
            // 
            this.m_panelBottom.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.m_panelBottom.Location = new System.Drawing.Point(0, 147);
            this.m_panelBottom.Margin = new System.Windows.Forms.Padding(0);
            this.m_panelBottom.Name = "m_panelBottom";
            this.m_panelBottom.Size = new System.Drawing.Size(170, 16);
            this.m_panelBottom.TabIndex = 1;
            this.m_panelBottom.MouseLeave += new System.EventHandler(this.m_panelBottom_MouseLeave);
            this.m_panelBottom.MouseDown += new System.Windows.Forms.MouseEventHandler(this.m_panelBottom_MouseDown);
            this.m_panelBottom.MouseMove += new System.Windows.Forms.MouseEventHandler(this.m_panelBottom_MouseMove);
            this.m_panelBottom.Paint += new System.Windows.Forms.PaintEventHandler(this.m_panelBottom_Paint);
            this.m_panelBottom.MouseUp += new System.Windows.Forms.MouseEventHandler(this.m_panelBottom_MouseUp);
            // 
            // m_timer
            // 
            this.m_timer.Interval = 30;
            this.m_timer.Tick += new System.EventHandler(this.timer_Tick);
            // 
            // m_panelBorderBox
            // 
            this.m_panelBorderBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.m_panelBorderBox.Controls.Add(this.m_panelBorder);
            this.m_panelBorderBox.Controls.Add(this.m_separateLine);
            this.m_panelBorderBox.Controls.Add(this.m_panelBottom);
            this.m_panelBorderBox.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_panelBorderBox.Location = new System.Drawing.Point(0, 0);
            this.m_panelBorderBox.Name = "m_panelBorderBox";
            this.m_panelBorderBox.Size = new System.Drawing.Size(172, 165);
            this.m_panelBorderBox.TabIndex = 3;
            // 
            // m_panelBorder
            // 
            this.m_panelBorder.Controls.Add(this.m_lboxOptions);
            this.m_panelBorder.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_panelBorder.Location = new System.Drawing.Point(0, 0);
            this.m_panelBorder.Name = "m_panelBorder";
            this.m_panelBorder.Size = new System.Drawing.Size(170, 146);
            this.m_panelBorder.TabIndex = 5;
            // 
            // m_lboxOptions
            // 
            this.m_lboxOptions.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.m_lboxOptions.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_lboxOptions.FormattingEnabled = true;
            this.m_lboxOptions.Location = new System.Drawing.Point(0, 0);
            this.m_lboxOptions.Name = "m_lboxOptions";
            this.m_lboxOptions.Size = new System.Drawing.Size(170, 143);
            this.m_lboxOptions.TabIndex = 0;
            this.m_lboxOptions.SelectedValueChanged += new System.EventHandler(this.m_lboxOptions_SelectedValueChanged);
            // 
            // m_separateLine
            // 
            this.m_separateLine.BackColor = System.Drawing.SystemColors.GradientInactiveCaption;
            this.m_separateLine.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.m_separateLine.Location = new System.Drawing.Point(0, 146);
            this.m_separateLine.Name = "m_separateLine";
            this.m_separateLine.Size = new System.Drawing.Size(170, 1);
            this.m_separateLine.TabIndex = 4;
            // 
            // PopupWindow
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Window;
            this.ClientSize = new System.Drawing.Size(172, 165);
            this.ControlBox = false;
            this.Controls.Add(this.m_panelBorderBox);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "PopupWindow";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Text = "Form4";
            this.TopMost = true;
            this.VisibleChanged += new System.EventHandler(this.PopupListForm_VisibleChanged);
            this.m_panelBorderBox.ResumeLayout(false);
            this.m_panelBorder.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion
        private System.Windows.Forms.Panel m_panelBottom;
        private System.Windows.Forms.Timer m_timer;
        private System.Windows.Forms.Panel m_panelBorderBox;
        private System.Windows.Forms.Panel m_panelBorder;
        private System.Windows.Forms.Label m_separateLine;
        private System.Windows.Forms.ListBox m_lboxOptions;
    }

}
