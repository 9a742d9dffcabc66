// Stand-in for the civil add-on's bookkeeping of its objects in a drawing: they are kept in the
// CAD program stand-in's database; this finds them by type, in the order they were added.
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Runtime;
using Exception = Autodesk.AutoCAD.Runtime.Exception;

namespace CivilHost
{
    internal static class Objects
    {
        public static IEnumerable<T> All<T>(Database database) where T : DBObject
        {
            return database.Objects.OfType<T>().Where(o => !o.IsErased).OrderBy(o => o.Handle.Value).ToList();
        }

        public static ObjectIdCollection Ids<T>(Database database, System.Func<T, bool> predicate = null) where T : DBObject
        {
            ObjectIdCollection ids = new ObjectIdCollection();
            foreach (T obj in All<T>(database))
                if (predicate == null || predicate(obj))
                    ids.Add(obj.ObjectId);
            return ids;
        }

        /// <summary>The object an id names, without a transaction (the add-on's own reads).</summary>
        public static T Get<T>(ObjectId id) where T : DBObject
        {
            DBObject obj = id.IsNull ? null : id.Database.Lookup(id.OldId);
            if (obj == null || obj.IsErased)
                throw new Exception(ErrorStatus.NullObjectId);
            return (T)obj;
        }

        /// <summary>Adds an entity to the drawing's model space.</summary>
        public static ObjectId AddToModelSpace(Database database, Entity entity)
        {
            BlockTableRecord modelSpace = (BlockTableRecord)database.Lookup(SymbolUtilityServices.GetBlockModelSpaceId(database).OldId);
            return modelSpace.AppendEntity(entity);
        }

        /// <summary>The layer's name; a layer of that name is added when the drawing has none.</summary>
        public static string EnsureLayer(Database database, string name)
        {
            if (string.IsNullOrEmpty(name))
                return ((SymbolTableRecord)database.Lookup(database.Clayer.OldId)).Name;
            LayerTable layers = (LayerTable)database.Lookup(database.LayerTableId.OldId);
            if (!layers.Has(name))
                layers.Add(new LayerTableRecord { Name = name });
            return name;
        }
    }
}
