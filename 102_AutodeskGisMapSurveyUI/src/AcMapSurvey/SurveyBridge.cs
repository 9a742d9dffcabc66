using System;

namespace AcMapSurvey
{
  public class SurveyBridge
  {
    #region Private members

    /// <summary>
    /// The task panel for Survey manager.
    /// </summary>
    private static Autodesk.Gis.Map.Survey.UI.Controls.SurveyManagerPanel panel = null;

    #endregion Private members

    #region Constructors
    /// <summary>
    /// Prevents a default instance of the <see cref="SurveyBridge"/> class from being created. This disallows the class from being instantiated.
    /// </summary>
    private SurveyBridge()
    {
    }
    #endregion Constructors

    #region Public methods
    /// <summary>
    /// Create tast panel.
    /// </summary>
    /// <param name="parent">A handle for parent window.</param>
    /// <returns>A wrapped window HWND.</returns>
    public static IntPtr CreateTaskPanel(IntPtr parent)
    {
      // The panel is created only once. Later calls return the existing handle and ignore the
      // parent they pass.
      if (panel == null)
      {
        // NativeParent is assigned before the panel is constructed and initialized.
        Autodesk.Gis.Map.Survey.UI.Controls.SurveyManagerPanel.NativeParent = parent;
        panel = new Autodesk.Gis.Map.Survey.UI.Controls.SurveyManagerPanel();
        panel.InitializeObject();
      }
      // Reading Handle forces creation of the window handle if it does not exist yet.
      return panel.Handle;
    }

    /// <summary>
    /// Called when a new datawbase is opened.
    /// </summary>
    /// <returns>Successful.</returns>
    public static bool OnLoadDwg()
    {
      // The load, unload and refresh calls report false until CreateTaskPanel has run.
      if (panel == null)
        return false;

      return panel.OnLoadDwg();
    }

    /// <summary>
    /// Called when a database being unloaded.
    /// </summary>
    /// <returns>Successful.</returns>
    public static bool OnUnloadDwg()
    {
      if (panel == null)
        return false;

      return panel.OnUnloadDwg();
    }

    /// <summary>
    /// Force to refresh task panel.
    /// </summary>
    /// <returns>Successful.</returns>
    public static bool ForceRefresh()
    {
      if (panel == null)
        return false;

      return panel.ForceRefresh();
    }

    /// <summary>
    /// Sets the theme Back color of the Panel.
    /// </summary>
    /// <param name="backColor">The theme BackColor value of the task panel</param>
    public static void SetThemePanelColor(int backColor)
    {
      if (panel != null)
      {
        var colorRgb = System.Drawing.Color.FromArgb(backColor);
        // The incoming int is read as ARGB and its alpha is forced to 255. An RGB-only value such
        // as 0x00F4F4F4 therefore becomes an opaque (255, 244, 244, 244).
        panel.ThemePanelColor = System.Drawing.Color.FromArgb(255, colorRgb.R, colorRgb.G, colorRgb.B);
      }
    }
    #endregion Public methods
  }
}
