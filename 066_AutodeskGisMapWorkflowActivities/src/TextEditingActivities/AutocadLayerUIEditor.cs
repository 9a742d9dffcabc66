/*
 * A UITypeEditor whose CreateControl builds an AutoCADLayerControl for the property, and whose
 * keyboard shortcut target is that control's layer combo box.
 */
using System.Windows;
using System.Reflection;
using Autodesk.Gis.Map.Workflow.ComponentModel.UITypeEditors;

namespace Autodesk.Gis.Map.Workflow.Activities.TextEditingActivities
{
    public class AutoCADLayerUIEditor : UITypeEditor
    {
        protected override void CreateControl(PropertyInfo propInfo, object value)
        {
            editor = new AutoCADLayerControl(propInfo, value);
        }

        public override UIElement KeyboardShortcutTarget
        {
            get { return (editor as AutoCADLayerControl).KeyboardShortcutTarget; }
        }
    }
}
