namespace Renritor.Plot.Web.Components
{
  using Renritor.Plot.Data;
  using Renritor.Plot.Web.Map;

  /// <summary>
  /// Helper class to handle the various operations that occur while a
  /// user selects a map point to be used as the insertion point of a 
  /// plot while it is being printed
  /// </summary>
  public class PltCaptureMapHandler
  {
    #region Fields

    /// <summary>
    /// Plot map interface for rendering redlining
    /// </summary>
    private WebPlotMapInterface mapInterface;

    #endregion

    #region Constructor

    /// <summary>
    /// Constructs the handler with the given arguments
    /// </summary>
    /// <param name="mapInterface">The interface to the map that will be used to perform redlining</param>
    public PltCaptureMapHandler(WebPlotMapInterface mapInterface)
    {
      // The interface is kept without a null check; a null here fails only later, when a redlining
      // method is first called.
      this.mapInterface = mapInterface;
    }

    #endregion

    #region Public Methods

    /// <summary>
    /// Re-redlines the digitize string provided in model coordinates in the map window.
    /// </summary>
    /// <param name="digitizeString">The string to redline</param>
    /// <param name="insertionPoint">The insertion point associated with the digitize string</param>
    /// <param name="modelWidth">The width of the plot in model units, used to calculate the font size</param>
    public void RefreshRedlining(string digitizeString, PlotCaptureInsertionPoint insertionPoint, double modelWidth)
    {
      // Let the map interface do the work
      mapInterface.RedliningMap(digitizeString, insertionPoint, modelWidth);
    }

    /// <summary>
    /// Clears the redlining on the map
    /// </summary>
    public void ClearRedlining()
    {
      // Clearing goes straight to the map interface, so it can be called before any
      // RefreshRedlining without this handler tracking whether anything was drawn.
      this.mapInterface.ClearRedlining();
    }
    #endregion
  }
}
