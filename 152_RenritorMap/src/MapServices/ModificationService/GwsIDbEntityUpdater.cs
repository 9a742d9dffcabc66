namespace Renritor.Map.MapServices.ModificationService
{
    using System.Collections.Generic;
    using Autodesk.AutoCAD.DatabaseServices;
    using Renritor.Data;
    using Renritor.Graphic;

    /// <summary>Writes a feature's edited geometry into the drawing entities that draw it, or deletes them.</summary>
    public interface GwsIDbEntityUpdater
    {
        void UpdateEntity(GwsTransactionContext transactionContext, IList<Entity> entities, Feature feature, Geometry transformedGeometry);

        void DeleteEntity(GwsTransactionContext transactionContext, IList<Entity> entities, FeatureClass featureClass, long fid);
    }
}
