// Stand-in for the CAD program's symbol tables (Autodesk.AutoCAD.DatabaseServices.BlockTable,
// RegAppTable) and their records, block definitions among them.
using System;
using System.Collections;
using System.Collections.Generic;
using Autodesk.AutoCAD.Runtime;
using Exception = Autodesk.AutoCAD.Runtime.Exception;

namespace Autodesk.AutoCAD.DatabaseServices
{
    /// <summary>Records are looked up by name without regard to case.</summary>
    [Serializable]
    public abstract class SymbolTable : DBObject, IEnumerable
    {
        private readonly List<long> records = new List<long>();

        public bool Has(string key) { return Find(key) != null; }

        public ObjectId this[string key]
        {
            get
            {
                SymbolTableRecord record = Find(key);
                if (record == null)
                    throw new Exception(ErrorStatus.KeyNotFound);
                return record.ObjectId;
            }
        }

        public ObjectId Add(SymbolTableRecord value)
        {
            if (Has(value.Name))
                throw new Exception(ErrorStatus.DuplicateRecordName);
            ObjectId id = Database.AddObject(value);
            records.Add(id.Value);
            return id;
        }

        private IEnumerable<SymbolTableRecord> Records()
        {
            foreach (long handle in records)
            {
                SymbolTableRecord record = Database.Lookup(handle) as SymbolTableRecord;
                if (record != null && !record.IsErased)
                    yield return record;
            }
        }

        private SymbolTableRecord Find(string key)
        {
            foreach (SymbolTableRecord record in Records())
                if (string.Equals(record.Name, key, StringComparison.OrdinalIgnoreCase))
                    return record;
            return null;
        }

        public IEnumerator GetEnumerator()
        {
            foreach (SymbolTableRecord record in Records())
                yield return record.ObjectId;
        }
    }

    [Serializable]
    public abstract class SymbolTableRecord : DBObject
    {
        public string Name { get; set; }
    }

    [Serializable]
    public sealed partial class BlockTable : SymbolTable { }

    [Serializable]
    public sealed class RegAppTable : SymbolTable { }

    [Serializable]
    public sealed partial class LayerTable : SymbolTable { }

    /// <summary>A view: what part of the drawing the screen shows.</summary>
    [Serializable]
    public sealed partial class ViewTableRecord : SymbolTableRecord
    {
        public Geometry.Point2d CenterPoint { get; set; }
        public double Height { get; set; }
        public double Width { get; set; }
    }

    [Serializable]
    public sealed partial class LayerTableRecord : SymbolTableRecord { }

    [Serializable]
    public sealed class RegAppTableRecord : SymbolTableRecord { }

    /// <summary>A block definition: enumerating it gives the ids of its entities.</summary>
    [Serializable]
    public sealed partial class BlockTableRecord : SymbolTableRecord, IEnumerable
    {
        public const string ModelSpace = "*Model_Space";

        private readonly List<long> entities = new List<long>();

        /// <summary>External references are not supported by the stand-in.</summary>
        public bool IsFromExternalReference { get { return false; } }

        /// <summary>
        /// Unlike the CAD program, nothing checks that the block is open for write or that the
        /// entity is not already in a database.
        /// </summary>
        public ObjectId AppendEntity(Entity entity)
        {
            ObjectId id = Database.AddObject(entity);
            entities.Add(id.Value);
            return id;
        }

        public BlockTableRecordEnumerator GetEnumerator() { return new BlockTableRecordEnumerator(Entities()); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
        private IEnumerator Entities()
        {
            foreach (long handle in entities)
            {
                DBObject entity = Database.Lookup(handle);
                if (entity != null && !entity.IsErased)
                    yield return entity.ObjectId;
            }
        }

        /// <summary>The block references in this database that insert this definition.</summary>
        public ObjectIdCollection GetBlockReferenceIds(bool directOnly, bool forceValidity)
        {
            // Both arguments are ignored here: only references that insert this definition itself
            // are gathered, while the CAD program with directOnly false also returns references
            // reached through blocks nested in it.
            ObjectIdCollection ids = new ObjectIdCollection();
            foreach (DBObject obj in Database.Objects)
            {
                BlockReference reference = obj as BlockReference;
                if (reference != null && !reference.IsErased && reference.BlockTableRecord == ObjectId)
                    ids.Add(reference.ObjectId);
            }
            return ids;
        }
    }
}
