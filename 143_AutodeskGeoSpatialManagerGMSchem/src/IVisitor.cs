/*
 * Declares a visitor contract with one visit method per element kind, from service and providers
 * down to schemas, feature classes and properties; each takes the element, an OperatorMode and
 * optional extra arguments, and returns a bool.
 */
namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public interface IVisitor
    {
        IVisitor Clone();
        Item Target { get; }
        /// <summary>
        /// The params array lets callers pass zero or more extra arguments without separate
        /// overloads.
        /// </summary>
        bool VisitDataStore(DataStore store, OperatorMode mode, params object[] args);
        bool VisitFeatureClass(FeatureClass feature, OperatorMode mode, params object[] args);
        bool VisitFileBasedProvider(FileBasedProvider provider, OperatorMode mode, params object[] args);
        bool VisitProperty(Property property, OperatorMode mode, params object[] args);
        bool VisitRDBMSProvider(RDBMSProvider provider, OperatorMode mode, params object[] args);
        bool VisitSchema(Schema schema, OperatorMode mode, params object[] args);
        bool VisitSchemaFile(SchemaFile file, OperatorMode mode, params object[] args);
        bool VisitService(Service service, OperatorMode mode, params object[] args);
        bool VisitSchemaFileHome(SchemaFileHome home, OperatorMode mode, params object[] args);
    }
}
