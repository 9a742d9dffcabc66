// Stand-in for the feature data access library's schema API (OSGeo.FDO.Schema): the associations a
// feature schema keeps between classes, and the data property type names of the map add-on's schemas.
using System.Collections.Generic;

namespace OSGeo.FDO.Schema
{
    public enum DataPropertyDefinitionType { DataPropertyType_String }

    public enum DeleteRule { DeleteRule_None, DeleteRule_Cascade, DeleteRule_Prevent, DeleteRule_Break }

    /// <summary>An association of a schema: the properties on one side matched to the reverse properties on the other.</summary>
    public class AssociationDefinition : SchemaElement
    {
        public AssociationDefinition(string name, string description) : base(name, description)
        {
            Properties = new PropertyDefinitionCollection(this);
            ReverseProperties = new PropertyDefinitionCollection(this);
        }
        public string ReverseName { get; set; }
        public bool LockCascade { get; set; }
        public DeleteRule DeleteRule { get; set; }
        public bool IsComposite { get; set; }
        public bool IsReferential { get; set; }
        public PropertyDefinitionCollection Properties { get; private set; }
        public PropertyDefinitionCollection ReverseProperties { get; private set; }
    }

    public class AssociationDefinitionCollection : SchemaElementCollectionBase<AssociationDefinition>
    {
        public AssociationDefinitionCollection(SchemaElement parent) : base(parent) { }
    }

    public partial class FeatureSchema
    {
        private AssociationDefinitionCollection associations;
        public AssociationDefinitionCollection Associations { get { return associations ?? (associations = new AssociationDefinitionCollection(this)); } }
    }
}
