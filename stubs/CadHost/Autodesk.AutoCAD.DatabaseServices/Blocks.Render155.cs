// Stand-in for the CAD program's typed enumerator over a block definition's entity ids
// (BlockTableRecord.GetEnumerator), as 155's layer exporter walks a block with it.
using System.Collections;
using System.Collections.Generic;

namespace Autodesk.AutoCAD.DatabaseServices
{
    /// <summary>Goes through the entities of a block definition by id.</summary>
    public sealed class BlockTableRecordEnumerator : IEnumerator<ObjectId>
    {
        private readonly IEnumerator inner;

        internal BlockTableRecordEnumerator(IEnumerator inner)
        {
            this.inner = inner;
        }

        public ObjectId Current { get { return (ObjectId)inner.Current; } }

        object IEnumerator.Current { get { return Current; } }

        public bool MoveNext() { return inner.MoveNext(); }

        public void Reset() { inner.Reset(); }

        public void Dispose() { }
    }
}

namespace Autodesk.AutoCAD.DatabaseServices
{
    using System.Collections.ObjectModel;

    /// <summary>A list of database objects (entities an explode gives, not in a database).</summary>
    public sealed class DBObjectCollection : Collection<DBObject>, System.IDisposable
    {
        public void Dispose() { }
    }

    public sealed partial class BlockReference
    {
        /// <summary>The block definition holding the reference (Null where it is in none).</summary>
        public ObjectId BlockId
        {
            get
            {
                if (Database == null)
                    return ObjectId.Null;
                foreach (DBObject obj in Database.Objects)
                {
                    BlockTableRecord owner = obj as BlockTableRecord;
                    if (owner != null && owner.Holds(ObjectId))
                        return owner.ObjectId;
                }
                return ObjectId.Null;
            }
        }

        /// <summary>Adds copies of the definition's entities, placed by the reference's transform, to the list.</summary>
        public void Explode(DBObjectCollection entitySet)
        {
            BlockTableRecord definition = (BlockTableRecord)Database.Lookup(BlockTableRecord.Value);
            foreach (ObjectId id in definition)
            {
                Entity entity = (Entity)Database.Copy(Database.Lookup(id.Value));
                entity.Attach(null, 0);
                entity.TransformBy(BlockTransform);
                entitySet.Add(entity);
            }
        }
    }

    public sealed partial class BlockTableRecord
    {
        internal bool Holds(ObjectId id) { return entities.Contains(id.Value); }
    }

    public sealed partial class LayerTableRecord
    {
        /// <summary>Layers of external references; the stand-in has none.</summary>
        public bool IsDependent { get { return false; } }
    }

    public static partial class SymbolUtilityServices
    {
        public static ObjectId GetLayerZeroId(Database database) { return database.LayerZero; }
    }
}
