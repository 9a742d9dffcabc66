// Stand-in for the CAD program's ribbon data (Autodesk.AutoCAD.Windows.Data.Selection, IDataItem):
// what the ribbon hands to contextual-tab rules, one item per object of the pickfirst set.
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;

namespace Autodesk.AutoCAD.Windows.Data
{
    public interface IDataItem
    {
        ObjectId ObjectId { get; }
    }

    public sealed class DataItem : CustomTypeDescriptor, IDataItem
    {
        internal DataItem(ObjectId objectId) { ObjectId = objectId; }

        public ObjectId ObjectId { get; private set; }
    }

    public sealed partial class Selection : IEnumerable
    {
        private readonly List<DataItem> items;

        public Selection(IEnumerable<ObjectId> ids) { items = ids.Select(id => new DataItem(id)).ToList(); }

        /// <summary>The pickfirst set of the active document, as the ribbon sees it.</summary>
        public static Selection Current
        {
            get
            {
                PromptSelectionResult result = ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor.SelectImplied();
                return new Selection(result.Status == PromptStatus.OK ? result.Value.GetObjectIds() : new ObjectId[0]);
            }
        }

        public int Count { get { return items.Count; } }

        public object this[int index] { get { return items[index]; } }

        public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
    }
}
