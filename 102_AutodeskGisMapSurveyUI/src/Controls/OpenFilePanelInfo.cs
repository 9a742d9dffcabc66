/*
 * A user control that fills its container with a split panel, a caption label in the top part and
 * a property grid below; SelectedObject passes straight through to that grid, so setting it is all
 * a caller does to show an object's properties.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using Autodesk.Gis.Map.Survey.Resources;

namespace Autodesk.Gis.Map.Survey.UI.Controls
{
    internal class OpenFilePanelInfo :UserControl
    {
        private PropertyGridCustomTooltip pgInfo;
        private Label lblProperties;
        private SplitContainer scPanel;

        public OpenFilePanelInfo()
            :base()
        {
            InitializeComponent();
            // Docking is set here, after InitializeComponent, so the control fills whatever
            // container it is placed in.
            this.Dock = DockStyle.Fill;
            pgInfo.ViewForeColor = Color.FromArgb(0, 0, 1);    
        }

        /// <summary>
        /// Object to visualize in the property grid.
        /// </summary>
        public Object SelectedObject
        {
            get
            {
                return pgInfo.SelectedObject;
            }
            set
            {
                pgInfo.SelectedObject = value;
            }
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.pgInfo = new PropertyGridCustomTooltip();
            this.scPanel = new System.Windows.Forms.SplitContainer();
            this.lblProperties = new System.Windows.Forms.Label();
            this.scPanel.Panel1.SuspendLayout();
            this.scPanel.Panel2.SuspendLayout();
            this.scPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // pgInfo
            // 
            this.pgInfo.CommandsVisibleIfAvailable = false;
            this.pgInfo.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pgInfo.Location = new System.Drawing.Point(0, 0);
            this.pgInfo.Name = "pgInfo";
            this.pgInfo.PropertySort = System.Windows.Forms.PropertySort.NoSort;
            this.pgInfo.Size = new System.Drawing.Size(397, 218);
            this.pgInfo.TabIndex = 0;
            this.pgInfo.ToolbarVisible = false;
            this.pgInfo.UseCompatibleTextRendering = false;
            // 
            // scPanel
            // 
            this.scPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.scPanel.FixedPanel = System.Windows.Forms.FixedPanel.Panel1;
            this.scPanel.Location = new System.Drawing.Point(0, 0);
            this.scPanel.Name = "scPanel";
            this.scPanel.Orientation = System.Windows.Forms.Orientation.Horizontal;
            // 
            // scPanel.Panel1
            // 
            this.scPanel.Panel1.Controls.Add(this.lblProperties);
            // 
            // scPanel.Panel2
            // 
            this.scPanel.Panel2.Controls.Add(this.pgInfo);
            this.scPanel.Size = new System.Drawing.Size(397, 247);
            this.scPanel.SplitterDistance = 25;
            this.scPanel.TabIndex = 2;
            // 
            // lblProperties
            // 
            this.lblProperties.AutoSize = true;
            this.lblProperties.Location = new System.Drawing.Point(4, 5);
            this.lblProperties.Name = "lblProperties";
            this.lblProperties.Size = new System.Drawing.Size(54, 13);
            this.lblProperties.TabIndex = 0;
            this.lblProperties.Text = LocalizedStrings.GetString("lblOpenFilePanelInfoProperties");
            // 
            // OpenFilePanelInfo
            // 
            this.Controls.Add(this.scPanel);
            this.Name = "OpenFilePanelInfo";
            this.Size = new System.Drawing.Size(397, 247);
            this.scPanel.Panel1.ResumeLayout(false);
            this.scPanel.Panel1.PerformLayout();
            this.scPanel.Panel2.ResumeLayout(false);
            this.scPanel.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion

    }
}
