// Stand-in for the map add-on's display management (Autodesk.Gis.Map.DisplayManagement): the display
// manager of a project, its map manager kept in the drawing's named objects, the display maps, and
// layer elements that show a drawing layer's entities (picked by their acquisition statement).
using System;
using System.Collections;
using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Gis.Map.Project;

namespace Autodesk.Gis.Map.DisplayManagement
{
    public sealed class DisplayManager
    {
        internal const string MapManagerKey = "AcMapDisplayManager";

        private DisplayManager() { }

        public static DisplayManager Create(ProjectModel project)
        {
            if (null == project)
                throw new ArgumentNullException("project");
            return new DisplayManager();
        }

        /// <summary>The project's map manager (made with one current map where create is set); Null where there is none.</summary>
        public ObjectId MapManagerId(ProjectModel project, bool create)
        {
            Database database = project.Database;
            using (Transaction transaction = database.TransactionManager.StartTransaction())
            {
                DBDictionary named = (DBDictionary)transaction.GetObject(database.NamedObjectsDictionaryId, OpenMode.ForRead);
                ObjectId id = ObjectId.Null;
                if (named.Contains(MapManagerKey))
                    id = named.GetAt(MapManagerKey);
                else if (create)
                {
                    named = (DBDictionary)transaction.GetObject(database.NamedObjectsDictionaryId, OpenMode.ForWrite);
                    MapManager manager = new MapManager();
                    id = named.SetAt(MapManagerKey, manager);
                    transaction.AddNewlyCreatedDBObject(manager, true);
                    Map map = new Map();
                    manager.CurrentMapId = named.SetAt(MapManagerKey + "_Map_" + id.Handle.Value, map);
                    transaction.AddNewlyCreatedDBObject(map, true);
                }
                transaction.Commit();
                return id;
            }
        }
    }

    /// <summary>The display maps of a drawing and the current one.</summary>
    [Serializable]
    public sealed class MapManager : DBObject
    {
        public ObjectId CurrentMapId { get; set; }
    }

    /// <summary>An item of a display map.</summary>
    [Serializable]
    public abstract class Element : DBObject
    {
        public string Name { get; set; }
    }

    /// <summary>Picks the drawing layer whose entities a layer element shows.</summary>
    [Serializable]
    public sealed class LayerDataSourceDescriptor
    {
        private LayerDataSourceDescriptor() { }

        public static LayerDataSourceDescriptor Create() { return new LayerDataSourceDescriptor(); }

        /// <summary>The drawing layer's name.</summary>
        public string AcquisitionStatement { get; set; }
    }

    /// <summary>A layer of a display map, showing the entities its descriptor picks.</summary>
    [Serializable]
    public sealed class LayerElement : Element
    {
        private LayerElement() { }

        public static LayerElement Create() { return new LayerElement(); }

        public LayerDataSourceDescriptor AcquisitionCriteria { get; set; }
    }

    /// <summary>A display map: its elements in drawing order.</summary>
    [Serializable]
    public sealed class Map : DBObject
    {
        private readonly List<ObjectId> items = new List<ObjectId>();
        private int suspended;

        public IList<ObjectId> Items { get { return items.AsReadOnly(); } }

        /// <summary>Stops fixing the draw order while elements are added; gives the number of suspensions.</summary>
        public int SuspendFixingDrawOrder() { return ++suspended; }

        public int ResumeFixingDrawOrder(bool fixNow) { return suspended > 0 ? --suspended : 0; }

        /// <summary>Goes through the map's elements, from the top (or the bottom) of the order.</summary>
        public IEnumerator NewIterator(bool fromTop, bool recursive)
        {
            List<ObjectId> order = new List<ObjectId>(items);
            if (!fromTop)
                order.Reverse();
            return order.GetEnumerator();
        }

        /// <summary>Adds the element to the drawing and into the order where the iterator stands (at the top before it moves).</summary>
        public ObjectId AddItem(Element element, IEnumerator position)
        {
            DBDictionary named = (DBDictionary)Database.TransactionManager.TopTransaction.GetObject(Database.NamedObjectsDictionaryId, OpenMode.ForWrite);
            ObjectId id = named.SetAt(DisplayManager.MapManagerKey + "_Element_" + Guid.NewGuid().ToString("N"), element);
            items.Insert(0, id);
            return id;
        }
    }
}
