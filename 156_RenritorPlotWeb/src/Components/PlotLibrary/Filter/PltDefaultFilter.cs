namespace Renritor.Plot.Web.Components.PlotLibrary.Filter
{
  using System;

  using Renritor.Plot.Data;

  /// <summary>
  /// Each instance wraps one delegate; the static delegates below are the stock choices passed to
  /// the constructor.
  /// </summary>
  public class PltDefaultFilter : IPltFilter
  {
    // Filter delegate used with this filter
    private FilterDelegate filterDelegate;

    /// <summary>
    /// Filter delegate for web compatible templates
    /// </summary>
    public static FilterDelegate WebCompatibleTemplates = new FilterDelegate(delegate(IPlotLibraryItem libraryItem)
    {
      // We don't check anything right now that would make them incompatable
      return true;
    });

    /// <summary>
    /// Filter delegate for library groups
    /// </summary>
    public static FilterDelegate LibraryGroups = new FilterDelegate(delegate(IPlotLibraryItem libraryItem)
    {
      return libraryItem is IPlotGroup;
    });

    /// <summary>
    /// Filter delegate for library templates
    /// </summary>
    public static FilterDelegate PlotTemplates = new FilterDelegate(delegate(IPlotLibraryItem libraryItem)
    {
      // Library groups count as templates here so that the groups holding templates stay visible
      // and can still be opened.
      return libraryItem is IPlotTemplate ||
        libraryItem is IPlotLibraryGroup;
    });

    /// <summary>
    /// Filter delegate for groups that can contain templates
    /// </summary>
    public static FilterDelegate TemplateGroups = new FilterDelegate(delegate(IPlotLibraryItem libraryItem)
    {
      return libraryItem is IPlotTemplateGroup;
    });

    /// <summary>
    /// Constructor for PltDefaultFilter
    /// </summary>
    /// <param name="filterDelegate">The delegate used to determine if an item passes this filter</param>
    public PltDefaultFilter(FilterDelegate filterDelegate)
    {
      // A null delegate is rejected at construction so that Accept never has to check for it.
      if (filterDelegate == null)
      {
        throw new ArgumentException("filterDelegate");
      }
      this.filterDelegate = filterDelegate;
    }

    #region IPltFilter Members

    /// <summary>
    /// Returns true if the given item passes this filter, and false otherwise
    /// </summary>
    public bool Accept(IPlotLibraryItem item)
    {
      if (item == null)
      {
        // A null item throws rather than being filtered out, because the delegates test types and
        // would otherwise quietly reject it.
        throw new ArgumentNullException("item");
      }
      return this.filterDelegate(item);
    }

    #endregion
  }
}
