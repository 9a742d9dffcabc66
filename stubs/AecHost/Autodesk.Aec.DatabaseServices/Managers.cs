// Stand-in for the architecture add-on's drawing services (Autodesk.Aec.DatabaseServices):
// in-place editing (the stand-in has none: no object is ever in in-place edit mode), the display
// representations kept in a dictionary of the drawing ("Plan", "Model", "Reflected" in a new
// drawing), and the lookup of the drawing's objects by class.
using System;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.Aec.DatabaseServices
{
    public static class InplaceEditorUtilities
    {
        public static ObjectId InplaceEditorIdInInPlaceEditMode(Database database) { return ObjectId.Null; }

        public static ObjectId EntityIdInInPlaceEditMode(Database database) { return ObjectId.Null; }

        /// <summary>Only an in-place edit entity has a parent.</summary>
        public static ObjectId FindParentEntityIdForInplaceEditEntityId(ObjectId inplaceEditEntityId) { return ObjectId.Null; }
    }

    [Serializable]
    public sealed class DisplayRepresentation : DBObject
    {
        public string Name { get; set; }
    }

    public sealed class DisplayRepresentationManager
    {
        internal const string Key = "AEC_DISPLAY_REPRESENTATIONS";

        public DisplayRepresentationManager(Database database) { }

        public static ObjectId GetDisplayRepresentationsDictionary(Database database)
        {
            return ((DBDictionary)database.Lookup(database.NamedObjectsDictionaryId.OldId)).GetAt(Key);
        }

        internal static void AddDefaults(Database database)
        {
            DBDictionary representations = new DBDictionary();
            ((DBDictionary)database.Lookup(database.NamedObjectsDictionaryId.OldId)).SetAt(Key, representations);
            foreach (string name in new[] { "Plan", "Model", "Reflected" })
                representations.SetAt(name, new DisplayRepresentation { Name = name });
        }
    }

    public sealed class DBObjectRelationshipManager
    {
        private readonly Database database;

        public DBObjectRelationshipManager(Database database) { this.database = database; }

        /// <summary>The drawing's objects of the class (and, unless exactMatch, of classes derived from it).</summary>
        public ObjectIdCollection GetObjectsOfType(RXClass rxClass, bool exactMatch)
        {
            return new ObjectIdCollection(database.Objects.Where(o => !o.IsErased && (exactMatch ? RXObject.GetClass(o.GetType()) == rxClass : RXObject.GetClass(o.GetType()).IsDerivedFrom(rxClass)))
                .Select(o => o.ObjectId).ToArray());
        }
    }
}
