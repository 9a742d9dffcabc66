/*
 * Imports feature schemas from an XMI file into a data store, the only item type it acts on. The
 * XMI is transformed into FDO schema XML in a temporary file and read back into a
 * FeatureSchemaCollection. It is then optionally checked against the provider's capabilities, and
 * a Schema is constructed for each feature schema with the store. Every other visit method returns
 * false.
 */
using System;
using Autodesk.Fdo.Fdo.Utilities.Schema;
using OSGeo.FDO.Common;
using OSGeo.FDO.Common.Io;
using OSGeo.FDO.Common.Xml;
using OSGeo.FDO.Schema;
using OSGeo.FDO.Connections;
using OSGeo.FDO.Expression;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    class ImportXMIVisitor : BaseVisitor, IVisitor
    {

        #region IVisitor Members

        /// <summary>
        /// Returns a fresh instance; no state, including target, carries over to the clone.
        /// </summary>
        public IVisitor Clone()
        {
            return new ImportXMIVisitor();
        }

        /// <summary>
        /// args[0] must be the XMI path as a string, and args[1], if present, an
        /// ImportSchemasTracking. An empty args array throws IndexOutOfRangeException, which the
        /// FDO catch below does not handle.
        /// </summary>
        public bool VisitDataStore(DataStore store, OperatorMode mode, params object[] args)
        {
            try
            {
                // DataStore never changes, it simply accepts;
                target = store;

                // get target xml file name;
                String xmiFileName = (String)args[0];
                // output file;
                FeatureSchemaCollection schemas;
                // log.txt and tmp.xml are relative paths, so they resolve against the process's
                // current directory.
                using (IoTextWriter mylog = new IoTextWriter("log.txt"))
                // open xmi file;
                using (XmlReader reader = new XmlReader(xmiFileName))
                {
                    XmlWriter writer = new XmlWriter("tmp.xml", true);
                    try
                    {
                        XmiSchemaTransform.XmiToFdo(reader, writer, mylog);
                    }
                    finally
                    {
                        // The writer is disposed before tmp.xml is read back, even when the
                        // transform throws.
                        writer.Dispose();
                    }

                    try
                    {
                        schemas = new FeatureSchemaCollection(null);
                        schemas.ReadXml("tmp.xml");
                    }
                    finally
                    {
                        // The temporary file is deleted whether or not ReadXml succeeds.
                        System.IO.File.Delete("tmp.xml");
                    }
                }
                // check schemas;
                bool isContinueLoading = true;
                // before loading, the provider checks whether 
                // it can load the according schema or not;
                if (args.Length > 1)
                {
                    ImportSchemasTracking tracking = (ImportSchemasTracking)args[1];
                    // check capabilities;
                    SchemaEditorForm.ProviderCapabilities.CheckLoadingSchemas(schemas, tracking);
                    // Loading goes ahead only when the capability check leaves eOk; without a
                    // tracking argument there is no check and loading always proceeds.
                    isContinueLoading = (tracking.ErrorCode == ImportSchemasErrorCode.eOk);
                }
                // result;
                if (isContinueLoading == true)
                {
                    foreach (FeatureSchema schema in schemas)
                    {
                        // The new Schema objects aren't kept here; the store and the feature
                        // schema are passed to each constructor.
                        new Schema(store, schema, null, false);
                    }
                }
                return isContinueLoading;
            }
            catch (OSGeo.FDO.Common.Exception e)
            {
                // Only FDO exceptions are rewrapped, keeping just their message; other exceptions
                // pass through unchanged.
                throw new ErrorException(e.Message);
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
