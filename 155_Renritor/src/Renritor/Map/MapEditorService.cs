using System.Collections.Generic;
using System.Data;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Renritor.Data;
using Renritor.Map.Gws;
using Renritor.Services;

namespace Renritor.Map.MapServices.MapEditorService
{
    /// <summary>Editing the product's data in the drawings of the CAD session.</summary>
    public interface IMapEditorService
    {
        /// <summary>
        /// Whether the active drawing holds layers of the connection's feature classes (drawn by the
        /// map renderer, named after them); where it does, the drawing's map service (GwsInterface)
        /// is started and kept in the document's user data.
        /// </summary>
        bool HasRenritorLayers(TBConnection connection);
    }

    public class MapEditorService : IMapEditorService, IService
    {
        public bool HasRenritorLayers(TBConnection connection)
        {
            Document document = Application.DocumentManager.MdiActiveDocument;
            if (null == document || null == connection)
                return false;
            List<string> tables = new List<string>();
            using (IDbCommand command = connection.TBSysConnection.CreateCommand("SELECT name FROM sqlite_master WHERE type = 'table'"))
            using (IDataReader reader = command.ExecuteReader())
            {
                while (reader.Read())
                    tables.Add(reader.GetString(0).ToUpperInvariant());
            }
            bool found = false;
            Database database = document.Database;
            using (Transaction transaction = database.TransactionManager.StartTransaction())
            {
                LayerTable layers = (LayerTable)transaction.GetObject(database.LayerTableId, OpenMode.ForRead);
                foreach (ObjectId id in layers)
                {
                    LayerTableRecord layer = (LayerTableRecord)transaction.GetObject(id, OpenMode.ForRead);
                    if (tables.Contains(layer.Name.ToUpperInvariant()))
                        found = true;
                }
                transaction.Commit();
            }
            string key = GwsUtils.Instance.GetGwsClassGuid(typeof(GwsInterface));
            if (found && !document.UserData.Contains(key))
                document.UserData[key] = new GwsInterface(database, false);
            return found;
        }

        public bool IsCompatible(IService service)
        {
            return !(service is IMapEditorService);
        }

        public void RegisterRequiredServices()
        {
        }
    }
}
