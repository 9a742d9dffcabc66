using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Renritor.Data.Provider;

namespace Renritor.Map.Gws
{
    public delegate void GwsRegeneratingFeaturesEventHandler(GwsInterface sender, GwsRegeneratingFeaturesEventArgs e);

    /// <summary>
    /// The map service of one drawing: the feature info of its entities (read from their extended
    /// data), the data stores they name, the highlighting of whole features on selection, the
    /// modification services that write feature edits into the drawing, and the notice that
    /// features are being regenerated.
    /// </summary>
    [GwsGuidClass("{6F0C4B5E-2A71-4D0B-9E53-1C2B7A0D9F41}")]
    public class GwsInterface : IDisposable
    {
        private readonly Database database;
        private readonly Dictionary<string, GwsDataStoreConnection> connections = new Dictionary<string, GwsDataStoreConnection>();
        private SelectionHighlighter highlighter;

        public GwsInterface(Database database, bool verbose)
        {
            if (null == database)
            {
                throw new ArgumentNullException("database");
            }
            this.database = database;
            Verbose = verbose;
            highlighter = new SelectionHighlighter(this);
        }

        public Database Database
        {
            get { return database; }
        }

        /// <summary>Whether timings and progress are written to the command line.</summary>
        public bool Verbose { get; set; }

        public event GwsRegeneratingFeaturesEventHandler GwsRegeneratingFeatures;

        /// <summary>Writes a line to the command line of the drawing's document.</summary>
        public void PrintLine(string message)
        {
            Document document = Application.DocumentManager.GetDocument(database);
            if (null != document)
            {
                document.Editor.WriteMessage("\n" + message);
            }
        }

        /// <summary>The one connection object of the data store the identifier names.</summary>
        public GwsDataStoreConnection GetDataStoreConnection(ConnectionIdentifier identifier)
        {
            if (null == identifier)
            {
                throw new ArgumentNullException("identifier");
            }
            GwsDataStoreConnection connection;
            string key = GwsDataStoreConnection.Key(identifier);
            if (!connections.TryGetValue(key, out connection))
            {
                connection = new GwsDataStoreConnection(identifier);
                connections.Add(key, connection);
            }
            return connection;
        }

        /// <summary>A modification service writing the data store's feature edits into the drawing.</summary>
        public GwsModificationService GetModificationService(GwsDataStoreConnection connection)
        {
            return new GwsModificationService(this, connection);
        }

        /// <summary>The feature info of an entity that draws a feature; null for any other entity.</summary>
        public GwsFeatureInfo GetFeatureInfo(ObjectId objectId)
        {
            using (Transaction transaction = database.TransactionManager.StartTransaction())
            {
                Entity entity = transaction.GetObject(objectId, OpenMode.ForRead) as Entity;
                GwsFeatureInfo info = null == entity ? null : GetFeatureInfo(entity);
                transaction.Commit();
                return info;
            }
        }

        private GwsFeatureInfo GetFeatureInfo(Entity entity)
        {
            GwsXDataHandler handler = new GwsXDataHandler(entity);
            if (!handler.IsValid)
            {
                return null;
            }
            GwsRenritorGeometryAttributes geometryAttributes = GwsRenritorGeometryAttributes.Create(entity);
            GwsRenritorFeatureInfo renritorInfo = new GwsRenritorFeatureInfo(handler.Fid, handler.FeatureClass,
                GetDataStoreConnection(handler.Identifier), handler.FeatureClassType, handler.MapLayerName);
            // There is no native feature cache here, so no entity has a cache id.
            GwsAutoCadFeatureInfo autoCadInfo = new GwsAutoCadFeatureInfo(entity.ObjectId, -1, geometryAttributes.Geometry,
                null, handler.HasElevation, geometryAttributes.GwsAttributes);
            return new GwsFeatureInfo(renritorInfo, autoCadInfo);
        }

        /// <summary>Lets the user select entities and gives the feature info of those that draw features.</summary>
        public GwsFeatureInfoSelectionResult SelectFeatureInfos(string message)
        {
            Document document = Application.DocumentManager.GetDocument(database);
            PromptSelectionOptions options = new PromptSelectionOptions();
            options.MessageForAdding = message;
            PromptSelectionResult result = document.Editor.GetSelection(options);
            List<GwsFeatureInfo> infos = new List<GwsFeatureInfo>();
            if (result.Status == PromptStatus.OK)
            {
                foreach (ObjectId objectId in result.Value.GetObjectIds())
                {
                    GwsFeatureInfo info = GetFeatureInfo(objectId);
                    if (null != info)
                    {
                        infos.Add(info);
                    }
                }
            }
            return new GwsFeatureInfoSelectionResult(result.Status, infos);
        }

        /// <summary>
        /// The model space entities drawing the feature (of the data store, when one is given), outer
        /// rings before their holes.
        /// </summary>
        internal IList<Entity> FindFeatureEntities(Transaction transaction, string featureClass, long fid, GwsDataStoreConnection connection, OpenMode openMode)
        {
            BlockTable blockTable = (BlockTable)transaction.GetObject(database.BlockTableId, OpenMode.ForRead);
            BlockTableRecord modelSpace = (BlockTableRecord)transaction.GetObject(blockTable[BlockTableRecord.ModelSpace], OpenMode.ForRead);
            List<KeyValuePair<int, Entity>> found = new List<KeyValuePair<int, Entity>>();
            foreach (ObjectId objectId in modelSpace)
            {
                Entity entity = transaction.GetObject(objectId, openMode) as Entity;
                if (null == entity)
                {
                    continue;
                }
                GwsXDataHandler handler = new GwsXDataHandler(entity);
                if (handler.IsValid && handler.Fid == fid && handler.FeatureClass == featureClass
                    && (null == connection || GwsDataStoreConnection.Key(handler.Identifier) == GwsDataStoreConnection.Key(connection.Identifier)))
                {
                    found.Add(new KeyValuePair<int, Entity>(Math.Max(handler.RingNumber, 0), entity));
                }
            }
            return found.OrderBy(pair => pair.Key).Select(pair => pair.Value).ToList();
        }

        internal void OnRegeneratingFeatures(GwsDataStoreConnection connection, ICollection<long> fids)
        {
            GwsRegeneratingFeaturesEventHandler handler = GwsRegeneratingFeatures;
            if (null != handler)
            {
                handler(this, new GwsRegeneratingFeaturesEventArgs(connection, fids));
            }
        }

        public void Dispose()
        {
            if (null != highlighter)
            {
                highlighter.Dispose();
                highlighter = null;
            }
        }
    }
}
