using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace Autodesk.Gis.Map.DataGrid.UI
{
  public class ToolStripEx : System.Windows.Forms.ToolStrip
  {
    private System.ComponentModel.Container components = null;
    static readonly int kWM_MOUSEACTIVATE = 0x0021;
    static readonly int kMA_ACTIVATE = 0x00000001, kMA_ACTIVATEANDEAT = 0x00000002, kMA_NOACTIVATE = 0x00000003, kMA_NOACTIVATEANDEAT = 0x00000004;

    public ToolStripEx()
		{
		}


    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    protected override void Dispose( bool disposing )
    {
      if( disposing )
      {
        if(components != null)
        {
          components.Dispose();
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
    }
#endregion


    /// <summary>
    /// <para>This addresses the issue that
    /// WinForms 2.0 disables the ToolBar when the Form is disabled,
    /// unless the parent toolbar is set to false.</para>
    /// </summary>
    protected override void WndProc(ref Message m) {
      // The base handler runs first so its result can be overridden below.
      base.WndProc(ref m);

      switch (m.Msg) {
        // When the base answers activate-and-eat (2), answer activate (1) instead, so the click
        // that activates the window also reaches the toolbar button rather than being swallowed.
        case 0x0021: //WM_MOUSEACTIVATE
          if (m.Result == (System.IntPtr)2) // MA_ACTIVATEANDEAT
            m.Result = (System.IntPtr)1; // MA_ACTIVATE
          break;
      }
    }
  }
}
