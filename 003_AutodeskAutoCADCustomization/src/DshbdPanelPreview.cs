/*
 * Hosts a live preview of a panel. PreviewInit creates one DshbdPanelForm on the first call, bound
 * to the containing form and this control, and hands it the panel on every call. Most other
 * members do nothing until that form exists, and UpdatePreview and SelectButton also need a panel.
 * PreviewExit hides the form and drops the panel but keeps the form for reuse, and Dispose closes
 * it. Resizing redraws the current selection, and IsDirty compares the controls on the preview
 * form with the panel's tool panel contents.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// Summary description for Preview.
    /// </summary>
    public class DshbdPanelPreview : System.Windows.Forms.UserControl
    {
        private DshbdPanelForm       m_preview;
        private System.ComponentModel.Container components;
        private const int kEdge = 10;
        private Panel  m_previewPanel;

        public DshbdPanelPreview()
        {
            InitializeComponent();
        }

        protected override void Dispose( bool disposing )
        {
            if( disposing )
            {
                if (components != null) 
                {
                    components.Dispose();
                }

                // Fix OSNAP tab bug: when this is disposed it disposes its parent too
                // so the form thinks it is doing this user control wants to close
                // so force it away.
                if (m_preview != null)
                {
                    // Closing the preview form here stops the form from treating this control's
                    // disposal as its own close.
                    m_preview.Close();
                    m_preview = null;
                }
            }
            base.Dispose( disposing );
        }

        
        #region Component Designer generated code
        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            // 
            // Preview
            // 
            this.Name = "DshbdPanelPreview";
            this.Size = new System.Drawing.Size(376, 500);

            this.AutoScroll = false;
            this.HScroll = false;
            this.VScroll = false;

        }
        #endregion
        
        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            // Redraws the current selection at the new size; this does nothing before PreviewInit.
            ShowPreview();
        }

        public bool Active
        {
            // Stays true after PreviewExit because the form is only hidden, not released.
            get { return (null != m_preview); }
        }

        public void UpdatePreview()
		{
			if (m_preview != null && m_previewPanel != null)
			{
				// Re-renders while keeping the current selection.
				m_preview.UpdatePreview(m_preview.Selected);
			}
		}

        public void PreviewInit(Panel panel)
        {
            m_previewPanel = panel;
			if(m_preview == null)
			{
				// Created only once, so later calls reuse the same form with a new panel.
				m_preview = new DshbdPanelForm(this.FindForm(),this);
			}
            m_preview.PreviewInit(m_previewPanel);
        }
        public void SelectButton(ToolbarItemBase tbb)
        {
            if (m_preview != null && m_previewPanel != null)
                m_preview.SelectButton(tbb);
        }
        public void PreviewExit()
        {
            // The form is kept, so a later PreviewInit reuses it.
            HidePreview();

            if (m_previewPanel != null)
                m_previewPanel = null;
        }

        public void HidePreview()
        {
            if (m_preview != null)
            {
                m_preview.Hide();
            }
        }
 
        public void ShowPreview()
        {
            if (m_preview != null)
            {
                displayPanel(m_preview.Selected);
            }
        }

        public bool PreviewShow
        {
            get
            {
                return m_preview != null && m_preview.Visible;
            }
        }

        public Panel Panel
        {
            get 
            {
                return m_previewPanel;
            }
        }

        public bool IsDirty
        {
            get
            {
                // No panel gives false; whenever a panel is set, PreviewInit has already created
                // the preview form used below.
                if (m_previewPanel == null)
                    return false;

                int buttonCount = 0;
                int rowBreakCount = 0;

                // Counts item controls and row or end break controls on the preview form.
                foreach (Control c in m_preview.Controls)
                {
                    if (c is DshbdToolPanelItem)
                    {
                        buttonCount++;
                    }

                    if (c is DropDshbdRowBreak || c is DropDshbdToolPanelEndBreak)
                        rowBreakCount++;
                }
                int btnCount = 0;
                int rCount = 0;
                // Expected totals from both tool panels: for example, 4 items and 2 rows above
                // plus 3 items and 1 row below gives 7 and 3, so a preview with 7 items but only 2
                // breaks is dirty.
                if (m_previewPanel.UpperToolPanel != null)
                {
                    btnCount += m_previewPanel.UpperToolPanel.ToolbarItems.Count;
                    rCount += m_previewPanel.UpperToolPanel.Rows;
                }
                if (m_previewPanel.LowerToolPanel != null)
                {
                    btnCount += m_previewPanel.LowerToolPanel.ToolbarItems.Count;
                    rCount += m_previewPanel.LowerToolPanel.Rows;
                }
               
                if (btnCount != buttonCount || rCount!=rowBreakCount)
                    return true;
                return false;


            }
        }

        //Adjust minimum height of panels collection when a panel is added/deleted or when repositioned
        internal void SetMinimumHeight(int h)
        {
            
            // Acts only when the direct parent is a CollapsiblePanel; it sets both the minimum and
            // current height to h and expands the panel.
            CollapsiblePanel panel = this.Parent as CollapsiblePanel;
            if (panel != null)
            {
                panel.MinimumHeight = h;
                panel.Height = h;
                panel.Expand();
                
            }           

        }

        private void displayPanel(ToolbarItemBase selectButton)
        {
            if (m_preview != null)
            {
                m_preview.displayPanel(selectButton);
            }
        }
    }
}
