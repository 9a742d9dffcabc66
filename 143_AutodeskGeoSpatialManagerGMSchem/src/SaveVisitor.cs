using System;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    /// <summary>
    /// Save Visitor
    /// </summary>
    public class SaveVisitor : BaseVisitor, IVisitor
    {
        /// <summary>
        /// clone visitor
        /// </summary>
        /// <returns></returns>
        public IVisitor Clone()
        {
            SaveVisitor visitor = new SaveVisitor();
            visitor.target = this.target;
            return visitor;
        }
        /// <summary>
        /// visit Datastore.
        /// While datastore has no properties, the operation in the method is null
        /// operation should encapulate in save data store command
        /// </summary>
        /// <param name="store"></param>
        /// <param name="mode"></param>
        /// <param name="args"></param>
        /// <returns></returns>
        public bool VisitDataStore(DataStore store, OperatorMode mode, params object[] args)
        {
            return false;
        }
        /// <summary>
        /// visit Feature Class
        /// While feature has no properties, the operation in the method is null
        /// operation should encapulate in save data store command
        /// </summary>
        /// <param name="feature"></param>
        /// <param name="mode"></param>
        /// <param name="args"></param>
        /// <returns></returns>
        public bool VisitFeatureClass(FeatureClass feature, OperatorMode mode, params object[] args)
        {
            return false;
        }
        /// <summary>
        /// visit file provider (shp ...)
        /// While file provider has no properties, the operation in the method is null
        /// operation should encapulate in save data store command
        /// </summary>
        /// <param name="provider"></param>
        /// <param name="mode"></param>
        /// <param name="args"></param>
        /// <returns></returns>
        public bool VisitFileBasedProvider(FileBasedProvider provider, OperatorMode mode, params object[] args)
        {
            return false;
        }
        /// <summary>
        /// visit property
        /// While property has no properties, the operation in the method is null
        /// operation should encapulate in save data store command
        /// </summary>
        /// <param name="property"></param>
        /// <param name="mode"></param>
        /// <param name="args"></param>
        /// <returns></returns>
        public bool VisitProperty(Property property, OperatorMode mode, params object[] args)
        {
            return false;
        }
        /// <summary>
        /// visit rdbms provider (sql; mysql ...)
        /// </summary>
        /// <param name="provider"></param>
        /// <param name="mode"></param>
        /// <param name="args"></param>
        /// <returns></returns>
        public bool VisitRDBMSProvider(RDBMSProvider provider, OperatorMode mode, params object[] args)
        {
            return false;
        }
        /// <summary>
        /// visit schema
        /// </summary>
        /// <param name="schema"></param>
        /// <param name="mode"></param>
        /// <param name="args"></param>
        /// <returns></returns>
        public bool VisitSchema(Schema schema, OperatorMode mode, params object[] args)
        {
            // Without a live connection nothing is applied and the schema keeps its modified
            // state.
            if ( ((DataStore)schema.Parent).Connection == null)
                return false;
            try
            {
                OSGeo.FDO.Commands.Schema.IApplySchema apply =
                    (OSGeo.FDO.Commands.Schema.IApplySchema)((DataStore)schema.Parent).Connection.CreateCommand(OSGeo.FDO.Commands.CommandType.CommandType_ApplySchema);

                // The explicit conversion first pushes any pending class additions and removals
                // into the wrapped FDO schema, so the schema that is applied reflects the current
                // tree.
                OSGeo.FDO.Schema.FeatureSchema fdoschema = (OSGeo.FDO.Schema.FeatureSchema)schema;
                apply.FeatureSchema = fdoschema;
                apply.Execute();
                // The modified flags are cleared only after Execute returns. If FDO throws, the
                // schema stays marked as modified and the error is rethrown as ErrorException.
                schema.SetCascadModified(false);
                schema.IsCreated = true;
            }
            catch (OSGeo.FDO.Common.Exception ex)
            {
                throw new ErrorException(ex.Message);
            }

            return true;
        }
        /// <summary>
        /// visit schema file
        /// </summary>
        /// <param name="file"></param>
        /// <param name="mode"></param>
        /// <param name="args"></param>
        /// <returns></returns>
        public bool VisitSchemaFile(SchemaFile file, OperatorMode mode, params object[] args)
        {
            try
            {
                OSGeo.FDO.Schema.FeatureSchemaCollection fdoschemacollection = new OSGeo.FDO.Schema.FeatureSchemaCollection(null);
                // Children are read in order, and the loop stops at the first child that is not a
                // Schema. Schemas listed after such a child are not written.
                foreach (Item child in file.Children)
                {
                    if (!(child is Schema))
                        break;
                    Schema schema = (Schema)child;
                    OSGeo.FDO.Schema.FeatureSchema fdoschema = (OSGeo.FDO.Schema.FeatureSchema)schema;
                    fdoschemacollection.Add(fdoschema);
                }
                // The path comes from the file item. FDO errors here are logged and reported as
                // false instead of being thrown.
                fdoschemacollection.WriteXml(file.Path);
                file.IsCreated = true;
                file.SetCascadModified(false);
                return true;
            }
            catch (OSGeo.FDO.Common.Exception ex)
            {
                GMErrorHandler.Instance().ConsoleWriteLine(ex.ToString());
                return false;
            }
        }
        /// <summary>
        /// visit service
        /// While service has no properties, the operation in the method is null
        /// operation should encapulate in save data store command
        /// </summary>
        /// <param name="service"></param>
        /// <param name="mode"></param>
        /// <param name="args"></param>
        /// <returns></returns>
        public bool VisitService(Service service, OperatorMode mode, params object[] args)
        {
            return false;
        }
        /// <summary>
        /// visit schema file home
        /// While schema file home has no properties, the operation in the method is null
        /// operation should encapulate in save schema file command
        /// </summary>
        /// <param name="home"></param>
        /// <param name="mode"></param>
        /// <param name="args"></param>
        /// <returns></returns>
        public bool VisitSchemaFileHome(SchemaFileHome home, OperatorMode mode, params object[] args)
        {
            return false;
        }
    }
}
