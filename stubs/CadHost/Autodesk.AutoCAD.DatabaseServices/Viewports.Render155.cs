// Stand-in for the CAD program's paper space viewport entity and the database's ObjectAppended event
// (raised for the layers an inserted drawing adds), as 155's plot layout and map block import use them. The console host draws nothing: a viewport
// keeps the values its callers set.
namespace Autodesk.AutoCAD.DatabaseServices
{
    [System.Serializable]
    public sealed partial class Viewport : Entity
    {
    }

    public class ObjectEventArgs : System.EventArgs
    {
        public ObjectEventArgs(DBObject dbObject) { DBObject = dbObject; }

        public DBObject DBObject { get; private set; }
    }

    public delegate void ObjectEventHandler(object sender, ObjectEventArgs e);

    public sealed partial class Database
    {
        public event ObjectEventHandler ObjectAppended;

        /// <summary>
        /// Raises ObjectAppended, when disposed, for each layer added since this was made (the
        /// stand-in's insertion of a drawing adds layers through its symbol table).
        /// </summary>
        internal System.IDisposable WatchAppendedLayers() { return new LayerWatch(this); }

        private sealed class LayerWatch : System.IDisposable
        {
            private readonly Database database;
            private readonly System.Collections.Generic.HashSet<long> before = new System.Collections.Generic.HashSet<long>();

            public LayerWatch(Database database)
            {
                this.database = database;
                foreach (ObjectId id in (LayerTable)database.Lookup(LayerTableHandle))
                    before.Add(id.Value);
            }

            public void Dispose()
            {
                foreach (ObjectId id in (LayerTable)database.Lookup(LayerTableHandle))
                    if (!before.Contains(id.Value) && database.ObjectAppended != null)
                        database.ObjectAppended(database, new ObjectEventArgs(database.Lookup(id.Value)));
            }
        }
    }
}
