using System;

namespace Renritor.Plot.Api
{
    /// <summary>
    /// This enum lists the possible Plot Api dwg view types. This lets the 
    /// plot api publicly define, which views to use while plotting
    /// </summary>
    [Flags]
    [Obsolete("Don't use - will be removed in TB2012")]
    public enum PltDwgViewType
    {
        //Shift
        GisEditView = 1,

        //CTRL
        PlotEditView = 2,

        //Command
        PlotCompleteView = PlotEditView + GisEditView
    }
}
