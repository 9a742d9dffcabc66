using System;
using System.Drawing;
using System.Windows.Forms;

using Autodesk.AutoCAD.Interop.Common;

namespace Autodesk.AutoCAD.Customization
{
  /// <summary>
  /// Summary description for ToolbarPreview.
  /// </summary>
  public class ToolbarPreview : UserControl
  {
    private const int kEdge = 10;      // border around contained toolbar

    private ToolbarForm m_preview;    // form to contain the toolbar
    
    private System.ComponentModel.Container components;

    private Toolbar m_previewToolbar;    // toolbar created for preview

    public ToolbarPreview()
    {
      InitializeComponent();
    }

    protected override void Dispose(bool disposing)
    {
      if(disposing)
      {
        if (components != null) 
        {
          components.Dispose();
        }

        // Closing here ties the preview form's lifetime to this control; it is not in components,
        // so it would otherwise stay alive.
        if (null != m_preview)
        {
          m_preview.Close();
          m_preview = null;
        }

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
      this.Name = "ToolbarPreview";
      this.Size = new System.Drawing.Size(376, 232);
      this.AutoScroll = false;
      this.HScroll = false;
      this.VScroll = false;
    }
    #endregion

    protected override void OnResize(EventArgs e)
    {
      base.OnResize (e);
      // The toolbar is only redrawn while the preview is visible, so a hidden preview does not pop
      // up on resize.
      if( PreviewShow )
        ShowPreview();
    }

    public bool Active
    {
      get { return null != m_preview; }
    }

    /// <summary>
    /// Should be called after the CUIFile we're showing in preview
    /// has changed.  This will encurr the overhead of re-creating
    /// the preview Toolbar
    /// </summary>
    public void UpdatePreview()
    {
      if( null != m_preview && null != m_previewToolbar )
      {
        m_preview.UpdatePreview(m_preview.Selected);
      }
    }

    /// <summary>
    /// Initializes preview form and all UI for an empty toolbar
    /// </summary>
    /// <param name="toolbar">AcCui Toolbar object to preview</param>
    public void PreviewInit(Toolbar toolbar)
    {
      // The toolbar is stored before the form exists so the checks in UpdatePreview and
      // SelectButton, which need both fields set, pass once this returns.
      if (null != m_previewToolbar)
      {
        m_previewToolbar.ToolbarNameChanged -= new ToolbarNameChangedEventHandler(setTitle);
      }
      m_previewToolbar = toolbar;
      if (null == m_preview)
      {
        // need to set Form calling this .Owner in order for tooltips to
        // appear on modal CUIX Import dialog
        m_preview = new ToolbarForm(FindForm(), this);
      }

      // A form created earlier may have no owner if FindForm returned null then; the owner is set
      // again once the control sits on a form.
      if (null != m_preview && null == m_preview.Owner)
      {
        m_preview.Owner = FindForm();
      }

      // resubscribe each time in case user decides to use different toolbar
      m_previewToolbar.ToolbarNameChanged += new ToolbarNameChangedEventHandler(setTitle);

      m_preview.PreviewInit(m_previewToolbar);      
    }

    /// <summary>
    /// This is public method for initial clicking on a toolbar button with out 
    /// </summary>
    /// <param name="tbb">toolbar button to simulate clicking on</param>
    public void SelectButton(ToolbarItemBase tbb)
    {
      if (null != m_preview && null != m_previewToolbar)
      {
        m_preview.SelectButton(tbb);
      }
    }

    public void PreviewExit()
    {
      // Hiding keeps the form, so Active stays true after exit; only Dispose closes it and clears
      // the field.
      HidePreview();

      if (null != m_previewToolbar)
      {
        // A new delegate for the same method and target compares equal, so this removes one
        // earlier subscription.
        m_previewToolbar.ToolbarNameChanged -= new ToolbarNameChangedEventHandler(setTitle);
        m_previewToolbar = null;
      }
    }
  
    /// <summary>
    /// Hide preview toolbar
    /// </summary>
    public void HidePreview() 
    {
      if( null != m_preview )
      {
        m_preview.Hide();
      }
    }

    public void ShowPreview()
    {
      if( null != m_preview )
      {
        displayToolbar(m_preview.Selected);
      }
    }

    public bool PreviewShow
    {
      get
      {
        return null != m_preview && m_preview.Visible;
      }
    }

    /// <summary>
    /// Returns the cached preview toolbar.
    /// </summary>
    public Toolbar Toolbar
    {
      get
      {
        return m_previewToolbar;
      }
    }

    /// <summary>
    /// Return true if the preview form has been modified.
    /// </summary>
    public bool IsDirty
    {
      get
      {
        if (null == m_previewToolbar)
          return false;

        // Dirty is judged only by count: the toolbar's item count against the number of controls
        // on the preview form, so a reorder or rename that keeps the count equal reads as clean.
        if( m_previewToolbar.ToolbarItems.Count !=
          m_preview.Controls.Count )
        {
          return true;
        }
        return false;
      }
    }

    /// <summary>
    /// Does nothing unless the direct parent is a CollapsiblePanel; the panel is sized to exactly h
    /// and then expanded.
    /// </summary>
    internal void SetMinimumHeight(int h)
    {
      CollapsiblePanel container = Parent as CollapsiblePanel;
      if( container != null )
      {
        container.MinimumHeight = h;
        container.Height = h;
        container.Expand();
      }
    }

    private void displayToolbar(ToolbarItemBase selectButton)
    {
      if( null != m_preview )
      {
        m_preview.displayToolbar(selectButton);
      }
    }

    private void setTitle(object sender, ToolbarNameChangedEventArgs e)
    {
      if( m_preview != null )
        m_preview.Text = e.ToolbarChanged.Name;
    }
  }
}
