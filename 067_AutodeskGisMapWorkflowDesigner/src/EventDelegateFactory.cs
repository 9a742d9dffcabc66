#region Imports

using System;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Design;

#endregion

namespace Autodesk.Gis.Map.Workflow.Designer
{
    /// <summary>
    /// Event raised when the Pan value changed
    /// </summary>
    public delegate void PanStatusChangedEventHandler(object sender, PanEventArgs e);

    /// <summary>
    /// Event raised when the Zoom value changed
    /// </summary>
    public delegate void ZoomChangedEventHandler(object sender, EventArgs e);

    /// <summary>
    /// Event raised when the activity selection changed
    /// </summary>
    public delegate void ActivitySelectionChangedEventHandler(object sender, EventArgs e);
}
