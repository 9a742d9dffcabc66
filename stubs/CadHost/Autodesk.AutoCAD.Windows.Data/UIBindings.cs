// Stand-in for the CAD program's user-interface data bindings (Autodesk.AutoCAD.Windows.Data:
// Application.UIBindings, its collections, the selection's common properties, DataBindings): the
// selection is the active drawing's pickfirst set; a property is common when every selected object
// has it, and its value is shared only when all agree.
using System.ComponentModel;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.AutoCAD.Windows.Data
{
    public sealed class UIBindings
    {
        internal UIBindings() { }

        public DataItemCollections Collections { get; } = new DataItemCollections();
    }

    public sealed class DataItemCollections
    {
        internal DataItemCollections() { }

        public Selection Selection { get { return Selection.Current; } }
    }

    public static class DataBindings
    {
        /// <summary>What a converter returns to leave the bound value as it is.</summary>
        public static readonly object DoNothing = new object();
    }

    public sealed partial class Selection
    {
        public CommonProperties CommonProperties { get { return Count == 0 ? null : new CommonProperties(this); } }
    }

    public sealed class CommonProperties
    {
        private readonly Selection selection;

        internal CommonProperties(Selection selection) { this.selection = selection; }

        /// <summary>Null when an object of the selection has no property of the name.</summary>
        public CommonProperty this[string name]
        {
            get
            {
                object[] values = new object[selection.Count];
                for (int i = 0; i < values.Length; i++)
                {
                    DBObject obj = ((IDataItem)selection[i]).ObjectId.GetObject(OpenMode.ForRead);
                    PropertyDescriptor property = TypeDescriptor.GetProperties(obj)[name];
                    if (property == null)
                        return null;
                    values[i] = property.GetValue(obj);
                }
                return new CommonProperty(values.All(v => Equals(v, values[0])) ? values[0] : null);
            }
        }
    }

    public sealed class CommonProperty
    {
        private readonly object value;

        internal CommonProperty(object value) { this.value = value; }

        /// <summary>The value every selected object has, or null when they differ.</summary>
        public object GetValue() { return value; }
    }
}

namespace Autodesk.AutoCAD.ApplicationServices
{
    public static partial class Application
    {
        private static readonly Windows.Data.UIBindings uiBindings = new Windows.Data.UIBindings();

        public static Windows.Data.UIBindings UIBindings { get { return uiBindings; } }
    }
}
