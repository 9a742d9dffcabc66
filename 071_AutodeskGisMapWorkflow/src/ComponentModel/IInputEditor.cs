using System.Collections.Specialized;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Design;
using System.Windows.Forms;
using System.Windows;
using System.Windows.Controls;

namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    /// <summary>
    /// Implemented by activities that supply their own embedded editor in place of the plain
    /// property grid.
    /// </summary>
    public interface IInputEditor
    {
        /// <summary>
        /// Called by the workflow designer to get the UI element holding the input editor of the map activity.
        /// </summary>
        /// <returns>The UI element containing the input editor for the activity</returns>
        FrameworkElement GetInputControl();
        /// <summary>
        /// A collection of properties which should not be displayed in the designer. Required for input editor which have
        /// custom embedded UI element which provide all the required functionality of the properties.
        /// </summary>
        StringCollection ExcludeProperties { get; }

        /// <summary>
        /// Gives the editor the host control that contains it.
        /// </summary>
        void SetHost(MapInputEditor inputEditor);
        
    }
}
