/*
 * Walks the item tree as a visitor whose only action is to close the FDO connections of the data
 * stores under a service. Every visit method except VisitService does nothing and returns false,
 * and VisitService closes each child's connection and returns true.
 */
namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    class DisconnectVisitor : BaseVisitor, IVisitor
    {
        IGWS gws = null;
        public DisconnectVisitor(IGWS gws)
            : base()
        {
            this.gws = gws;
        }

        #region IVisitor Members

        /// <summary>
        /// The copy shares this visitor's gws reference and its current target, so both objects
        /// point at the same objects afterwards.
        /// </summary>
        public IVisitor Clone()
        {
            DisconnectVisitor v = new DisconnectVisitor(this.gws);
            v.target = target;
            v.gws = gws;
            return v;
        }

        public bool VisitDataStore(DataStore store, OperatorMode mode, params object[] args)
        {
            return false;
        }

        public bool VisitFeatureClass(FeatureClass feature, OperatorMode mode, params object[] args)
        {
            return false;
        }

        public bool VisitFileBasedProvider(FileBasedProvider provider, OperatorMode mode, params object[] args)
        {
            return false;
        }

        public bool VisitProperty(Property property, OperatorMode mode, params object[] args)
        {
            return false;
        }

        public bool VisitRDBMSProvider(RDBMSProvider provider, OperatorMode mode, params object[] args)
        {
            return false;
        }

        public bool VisitSchema(Schema schema, OperatorMode mode, params object[] args)
        {
            return false;
        }

        public bool VisitSchemaFile(SchemaFile file, OperatorMode mode, params object[] args)
        {
            return false;
        }

        public bool VisitService(Service service, OperatorMode mode, params object[] args)
        {
            // Each child is cast to DataStore, so every child of a service must be one; a child of
            // any other type makes the cast throw InvalidCastException.
            foreach (Item item in service.Children)
            {
                DataStore ds = (DataStore)item;
                // A data store with a null FDOConnection is skipped. An empty Children list closes
                // nothing and the method still returns true.
                if (null != ds.FDOConnection)
                   ds.FDOConnection.Close();
            }

            return true;
        }

        public bool VisitSchemaFileHome(SchemaFileHome home, OperatorMode mode, params object[] args)
        {
            return false;
        }
        #endregion
    }
}
