/*
 * Offers item filtering both as an interface and as a matching delegate.
 */
using Renritor.Plot.Data;

namespace Renritor.Plot.Web.Components.PlotLibrary.Filter
{
    public interface IPltFilter
    {
        bool Accept(IPlotLibraryItem item);
    }

    public delegate bool FilterDelegate(IPlotLibraryItem item);
}
