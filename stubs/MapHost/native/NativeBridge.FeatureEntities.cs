// Stand-in for the map add-on's native engine: the feature entity service's layer entities. A layer's
// features are drawn in its drawing as one entity (its bulk entity, made when the layer is added to a
// map of the drawing): a point at the centre of the extents of the features its filter selects, in model
// space. The layer of an entity is the drawing's map layer it draws, none for any other entity.
using System;
using System.Linq;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.Gis.Map;
using Autodesk.Gis.Map.Project;
using CadHost.Native;
using OSGeo.MapGuide;

namespace MapHost
{
    public static partial class NativeBridge
    {
        [NativeEntry("CSharp_AcMapFeatureEntityService_GetBulkEntityIdInternal")]
        private static long GetBulkEntity(IntPtr handle)
        {
            MgLayerBase layer = Layer(handle);
            Draw(layer, MapHolding(layer));
            return StateOf(layer).BulkEntity.IsNull ? 0 : StateOf(layer).BulkEntity.Handle.Value;
        }

        /// <summary>Draws the layer of the map in the map's drawing (none for a map of no drawing), once. A layer
        /// whose features cannot be read is drawn where it has none, at the origin; the display tells why.</summary>
        internal static void Draw(MgLayerBase layer, EngineMap map)
        {
            LayerState state = StateOf(layer);
            Database drawing = map.Project.Database;
            if (!state.BulkEntity.IsNull || drawing == null)
                return;
            MgEnvelope extents;
            try
            {
                extents = Extents(layer);
            }
            catch (Exception e)
            {
                Application.DocumentManager.MdiActiveDocument?.Editor.WriteMessage("\n" + layer.GetName() + ": " + e.Message);
                extents = new MgEnvelope();
            }
            var point = new DBPoint(extents.IsNull() ? Point3d.Origin
                : new Point3d((extents.LowerLeft.X + extents.UpperRight.X) / 2, (extents.LowerLeft.Y + extents.UpperRight.Y) / 2, 0));
            using (Transaction transaction = drawing.TransactionManager.StartTransaction())
            {
                var model = (BlockTableRecord)transaction.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(drawing), OpenMode.ForWrite);
                state.BulkEntity = model.AppendEntity(point);
                transaction.AddNewlyCreatedDBObject(point, true);
                transaction.Commit();
            }
        }

        [NativeEntry("CSharp_AcMapFeatureEntityService_GetLayerInternal")]
        private static IntPtr GetLayerOfEntity(long entity)
        {
            var id = new ObjectId(new IntPtr(entity));
            MgLayerBase layer = HostMapApplicationServices.Application.Projects.Cast<ProjectModel>()
                .SelectMany(p => MapsOf(p)).SelectMany(m => m.Layers).Select(l => Target<MgLayerBase>(MgDisposable.getCPtr(l)))
                .FirstOrDefault(l => l != null && StateOf(l).BulkEntity == id);
            return Handle(layer, Platform + "AcMapLayer");
        }
    }
}
