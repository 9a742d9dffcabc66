/*
 * Exports a data store's schemas to an XML file. VisitDataStore converts the store to an FDO
 * FeatureSchemaCollection, writes it to the path passed as the first argument, and records the
 * store as Target. Every other visit method does nothing and returns false, so only data store
 * items can be exported.
 */
using System;
using OSGeo.FDO;
using OSGeo.FDO.Connections;
using OSGeo.FDO.Commands;
using OSGeo.FDO.Commands.DataStore;
using OSGeo.FDO.Data;
using OSGeo.FDO.Expression;
using OSGeo.FDO.Filter;
using OSGeo.FDO.Schema;
using OSGeo.FDO.Common;
using OSGeo.FDO.Common.Xml;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    class ExportXMLVisitor : IVisitor
    {
        private Item _target;

        public Item Target
        {
            get { return _target; }
        }
        #region IVisitor Members

        /// <summary>
        /// The clone starts with no Target; a target is set only when VisitDataStore runs on it.
        /// </summary>
        public IVisitor Clone()
        {
            return new ExportXMLVisitor();
        }

        public bool VisitDataStore(DataStore store, OperatorMode mode, params object[] args)
        {
            try
            {
                _target = store;
                // args[0] must be a string path. An empty args array makes this throw before any
                // XML is written, but _target has already been set by then.
                string path = (string)args[0];
                OSGeo.FDO.Schema.FeatureSchemaCollection clone = (OSGeo.FDO.Schema.FeatureSchemaCollection)store;
                clone.WriteXml(path);
                return true;
            }
            catch (OSGeo.FDO.Common.Exception ex)
            {                
                // Only the FDO exception's message is carried into ErrorException; exceptions of
                // other types pass through unchanged.
                throw new ErrorException(ex.Message);
            }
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
            return false;
        }

        public bool VisitSchemaFileHome(SchemaFileHome home, OperatorMode mode, params object[] args)
        {
            return false;
        }

        #endregion
    }
}
