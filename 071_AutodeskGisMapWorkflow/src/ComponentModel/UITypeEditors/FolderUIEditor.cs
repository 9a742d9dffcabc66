using System;
using System.Reflection;
using System.Windows;
using System.Workflow.ComponentModel;

using Autodesk.Gis.Map.Workflow.ComponentModel.UITypeEditors;

namespace Autodesk.Gis.Map.Workflow.ComponentModel.UITypeEditors
{
    /// <summary>
    /// Type editor for folder properties
    /// </summary>
    public class FolderUIEditor : UITypeEditor
    {
        public FolderUIEditor()
            : base()
        { }

        /// <summary>
        /// Create the custom control
        /// </summary>
        protected override void CreateControl(PropertyInfo propInfo, object value)
        {
            // The base Initialize sets PropertyInfo and PropertyValue before calling this, so the
            // base properties are used instead of the parameters.
            editor = new FolderEditor(this.PropertyInfo, PropertyValue);
        }

        /// <summary>
       /// Returns the element that determines the scope of the keyboard shortcut for hotkeys defined in the Accelerators section of the popup designer window.
        /// </summary>
        public override UIElement KeyboardShortcutTarget
        {
            get
            {
                // This is only valid after Initialize, because editor stays null until
                // CreateControl runs.
                return (editor as FolderEditor).KeyboardShortcutTarget;
            }
        }
    }

    /// <summary>
    /// A bindable folder browser that specifies that it is bindable
    /// </summary>
    public class BindableFolderUIEditor : FolderUIEditor
    {
        /// <summary>
        /// Bindable always reports true here, and its inherited setter has no effect on the result.
        /// </summary>
        public BindableFolderUIEditor()
            : base()
        {
        }
        /// <summary>
        /// Override the Bindable property, return true
        /// </summary>
        public override bool Bindable
        {
            get
            {
                return true;
            }
        }
    }
}
