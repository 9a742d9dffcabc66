using System;
using System.Reflection;
using System.Windows;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Design;
using System.ComponentModel;
using Autodesk.Gis.Map.Platform;
using Autodesk.Gis.Map.Workflow.Activities;
using Autodesk.Gis.Map.Workflow.Services;
using Autodesk.Gis.Map.Workflow;
using Autodesk.Gis.Map.Workflow.Services.Utilities;
using Autodesk.Gis.Map.Workflow.Resource;
using OSGeo.FDO.Schema;
using OSGeo.FDO.Commands.Schema;

using OSGeo.MapGuide;
namespace Autodesk.Gis.Map.Workflow.ComponentModel.UITypeEditors
{
    /// <summary>
    /// This class extends base class UITypeEditor and provides UI for a feature class layer property.
    /// </summary>
    public class FeatureClassLayerUIEditor : UITypeEditor
    {
        /// <summary>
        /// Constructor
        /// </summary>
        public FeatureClassLayerUIEditor() : base()
        {
        }

        /// <summary>
        /// Create an instance of FeatureClassLayerEditor and passes all data to it.
        /// </summary>
        /// <param name="propInfo">PropertyInfo</param>
        /// <param name="value">Value of the property</param>
        protected override void CreateControl(PropertyInfo propInfo, Object value)
        {
            // The editor is built from the base class's stored PropertyInfo and PropertyValue, not
            // from the parameters passed to this method.
            editor = new FeatureClassLayerEditor(this.targetActivity, base.PropertyInfo, base.PropertyValue);
        }

        /// <summary>
        /// Specifies whether this UITypeEditor supports data binding.
        /// </summary>
        /// <returns><code>true</code> if data binding is supported; <code>false</code> otherwise.</returns>
        public override Boolean Bindable
        {
            get
            {
                return true;
            }
        }

        /// <summary>
        /// This property is used register a keyboard shortcut to the editor.
        /// </summary>
        /// <returns>Any valid shortcut target.</returns>
        public override UIElement KeyboardShortcutTarget
        {
            get
            {
                // Valid only after CreateControl has built a FeatureClassLayerEditor; before that,
                // editor holds no such editor and this throws.
                return (this.editor as FeatureClassLayerEditor).KeyboardShortcutTarget;
            }
        }
    }
}
