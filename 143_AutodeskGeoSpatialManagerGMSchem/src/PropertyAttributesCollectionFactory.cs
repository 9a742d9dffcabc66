/*
 * Maps an FDO property type to the matching dynamic attribute collection for the owning property.
 * Data, geometric, object and association types each get their own collection class.
 */
using OSGeo.FDO.Schema;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
	public class PropertyAttributesCollectionFactory
	{
		public PropertyAttributesCollectionFactory()
		{
		}
		
		
		public static PropertyAttributesCollection CreateAttributesCollection(PropertyType type, Property owner) {           
            switch (type) {
                case PropertyType.PropertyType_DataProperty:
                    return new DynamicDataPropertyAttributeCollection(owner);
                case PropertyType.PropertyType_GeometricProperty:
                    return new DynamicGeometryPropertyAttributeCollection(owner);
                case PropertyType.PropertyType_ObjectProperty:
                    return new DynamicObjectPropertyAttributesCollection(owner);
                case PropertyType.PropertyType_AssociationProperty:
                    return new DynamicAssociationPropertyAttributeCollection(owner);               
                default:
                    // Any other PropertyType value yields null instead of throwing, so callers
                    // receive null for unmapped types.
                    return null;
            }
		}
	}
}
