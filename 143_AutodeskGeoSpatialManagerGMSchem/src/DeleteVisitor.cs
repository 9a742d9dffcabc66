/*
 * Calls Detach on feature class, property and schema nodes and reports true for them, while any
 * other node kind is left alone and reported as false. The visitor never sets target itself; Clone
 * only copies the one it already has.
 */
namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    /// <summary>
    /// Detach visitor, used for node detachment.
    /// </summary>
    internal class DeleteVisitor : BaseVisitor,IVisitor
    {
        private IGWS gws;

        public DeleteVisitor(IGWS gws)
        {
            this.gws = gws;
        }

        #region IVisitor Members

        public IVisitor Clone()
        {
            DeleteVisitor visitor = new DeleteVisitor(gws);
            visitor.target = this.target;
            return visitor;
        }

        public bool VisitDataStore(DataStore store, OperatorMode mode, params object[] args)
        {
            return false;
        }

        /// <summary>
        /// Detach is called unconditionally, and mode and args are ignored, as in the property and
        /// schema cases.
        /// </summary>
        public bool VisitFeatureClass(FeatureClass feature, OperatorMode mode, params object[] args)
        {
            feature.Detach();
            return true;
        }

        public bool VisitFileBasedProvider(FileBasedProvider provider, OperatorMode mode, params object[] args)
        {
            return false;  
        }

        public bool VisitProperty(Property property, OperatorMode mode, params object[] args)
        {
            property.Detach();
            return true;
        }

        public bool VisitRDBMSProvider(RDBMSProvider provider, OperatorMode mode, params object[] args)
        {
            return false;
        }

        public bool VisitSchema(Schema schema, OperatorMode mode, params object[] args)
        {
            schema.Detach();
            return true;
        }
        public bool VisitSchemaFile(SchemaFile file, OperatorMode mode, params object[] args)
        {
            return false;
        }

        public bool VisitService(Service service, OperatorMode mode, params object[] args)
        {
            return false;
        }

        public bool VisitSchemaFileHome(SchemaFileHome home, OperatorMode mode, params object[] args)
        {
            return false;
        }
        #endregion
    }
}
