using System.Reflection;
using System.Windows.Controls;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.ComponentModel.UITypeEditors;

namespace Autodesk.Gis.Map.Workflow.Services
{
    /// <summary>
    /// The bind editor of a bindable property in the input editor: the drop-down bind editor (value
    /// or binding to another activity's output), placed in the dock panel beside the property's own
    /// type editor when it has one.
    /// </summary>
    public class BindEditor : DropDownBindEditor
    {
        public BindEditor(PropertyInfo propInfo, MapSequence parentActivity, UITypeEditor uiTypeEditor, double windowWidth, DockPanel dockPanel, Label nameLabel)
            : base(propInfo, parentActivity, dockPanel)
        {
            this.WindowWidth = windowWidth;
            if (nameLabel != null)
                nameLabel.Target = this.KeyboardShortcutTarget;
        }

        /// <summary>
        /// The width of the input editor window, which the editor follows when it is resized.
        /// </summary>
        public double WindowWidth { get; set; }
    }
}
