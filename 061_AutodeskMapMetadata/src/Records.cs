// Autodesk.Map.Metadata (061): missing classes of the metadata service (records a metadata provider hands out and
// its search filters), written from their callers in 061.
namespace Autodesk.Map.Metadata
{
    public interface IMetadataRecord { }
    public interface IEntityMetadataRecord : IMetadataRecord { }
    public interface IEntityAttributeMetadataRecord : IMetadataRecord { }
    public enum Metadata_Element { }
    public class FilterDefinition { }
    public class MetadataSearchFilter { }
}
