using System.Windows;
using System.Reflection;

namespace Autodesk.Gis.Map.Workflow.ComponentModel.UITypeEditors
{
    /// <summary>
    /// Provides UIEditor for numeric values. It converts string data passed into specified numeric format.
    /// </summary>
    public class NumericUIEditor : UITypeEditor
    {

        /// <summary>
        /// Constructor
        /// </summary>
        public NumericUIEditor()
            : base()
        {
            //No initializtion is reqd
        }

        /// <summary>
        /// Builds the editor from the base class's PropertyInfo and PropertyValue. The arguments
        /// passed to this method are not used.
        /// </summary>
        protected override void CreateControl(PropertyInfo propInfo, object value)
        {
            this.editor = new NumericEditor(this.PropertyInfo, this.PropertyValue);
        }

        /// <summary>
        /// Gets keyboard shortcut target, used for High Contrast Mode.
        /// </summary>
        public override UIElement KeyboardShortcutTarget
        {
            get
            {
                // Assumes editor is a NumericEditor, which CreateControl always creates.
                return (this.editor as NumericEditor).KeyboardShortcutTarget;
            }            
        }
    }
}
