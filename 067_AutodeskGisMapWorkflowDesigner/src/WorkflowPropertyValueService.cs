using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing.Design;

namespace Autodesk.Gis.Map.Workflow.Designer
{
    /// <summary>
    /// The designer host's property value UI service: the property grid asks each registered
    /// handler for the glyphs of a property (for example the binding glyph of a bound property).
    /// </summary>
    internal class WorkflowPropertyValueService : IPropertyValueUIService
    {
        private PropertyValueUIHandler handlers;

        public event EventHandler PropertyUIValueItemsChanged;

        public void AddPropertyValueUIHandler(PropertyValueUIHandler newHandler)
        {
            handlers = (PropertyValueUIHandler)Delegate.Combine(handlers, newHandler);
        }

        public void RemovePropertyValueUIHandler(PropertyValueUIHandler newHandler)
        {
            handlers = (PropertyValueUIHandler)Delegate.Remove(handlers, newHandler);
        }

        public PropertyValueUIItem[] GetPropertyUIValueItems(ITypeDescriptorContext context, PropertyDescriptor propDesc)
        {
            ArrayList items = new ArrayList();
            if (handlers != null)
                handlers(context, propDesc, items);
            return (PropertyValueUIItem[])items.ToArray(typeof(PropertyValueUIItem));
        }

        public void NotifyPropertyValueUIItemsChanged()
        {
            if (PropertyUIValueItemsChanged != null)
                PropertyUIValueItemsChanged(this, EventArgs.Empty);
        }
    }
}
