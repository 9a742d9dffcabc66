using System;
using Renritor.Plot.Data;

namespace Renritor.Plot.Api
{
    public partial class PlotterNotFoundException
    {
        /// <summary>The plot names no plotter (neither its layout nor its plot info).</summary>
        public PlotterNotFoundException(IPlotBase plotBase)
            : base(string.Format("The plot '{0}' names no printer", null == plotBase ? string.Empty : plotBase.Name))
        {
            m_PrinterName = string.Empty;
            m_PlotBaseName = (null == plotBase || null == plotBase.Name) ? string.Empty : plotBase.Name;
        }
    }
}
