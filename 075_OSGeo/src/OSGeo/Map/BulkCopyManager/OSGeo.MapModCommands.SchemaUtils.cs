/*
 * Converts MapGuide class and property definitions into FDO schema definitions.
 * GetFdoClassDefinition first reuses a class of the same name from the caller's list; if there is
 * none, it builds a new class, appends it to that list, and fills it by passing each property
 * through FillFdoClassProperties, GetFdoPropertyDefinition and the data or geometric converters.
 * Only data and geometric properties are converted, and other kinds are dropped. Identity and
 * default-geometry settings then point at the property objects already created, so the caller's
 * list is both a cache and an output.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using OSGeo.FDO.Schema;
using OSGeo.MapGuide;

namespace OSGeo.Map.BulkCopyManager
{
    public class SchemaUtils
    {
         /// <summary>
        /// Return the corresponding FDO class definition of a MapGuide class definition:
        /// </summary>
        /// <param name="mgClassDef"></param>
        /// <param name="fdoClassCol"></param>
        /// <returns></returns>
        public static ClassDefinition GetFdoClassDefinition(MgClassDefinition mgClassDef,
                                                                    List<OSGeo.FDO.Schema.ClassDefinition> fdoClassCol)
        {
            ClassDefinition cls;
            string ClsName = mgClassDef.GetName();
            // The name match is exact and case-sensitive, so a second call for the same class
            // returns the object built by the first call.
            foreach (ClassDefinition fdoCls in fdoClassCol)
            {
                if (fdoCls.Name == ClsName)
                {
                    return fdoCls;
                }
            }

            string defaultGeometryName = mgClassDef.GetDefaultGeometryPropertyName();

            bool hasGeometry = false;
            // A class counts as spatial if it names a default geometry property or, failing that,
            // has any property of geometric type.
            if (mgClassDef.DefaultGeometryPropertyName != "")
            {
                hasGeometry = true;
            }

            if ( !hasGeometry )
            {
                MgPropertyDefinitionCollection mgPropDefCol = mgClassDef.GetProperties();
                for (int i = 0; i < mgPropDefCol.Count; i++)
                {
                    MgPropertyDefinition mgPropDef = mgPropDefCol.GetItem(i);
                    int type = mgPropDef.PropertyType;
                    if (type == MgFeaturePropertyType.GeometricProperty)
                    {
                        hasGeometry = true;
                        break;
                    }
                }
            }
            
            if (hasGeometry)
            {
                // Spatial classes become FeatureClass so a GeometryProperty can be set on them;
                // the others become plain Class.
                cls = new FeatureClass();
            }
            else
            {
                cls = new OSGeo.FDO.Schema.Class();
            }

            PropertyDefinitionCollection fdoPropDefCol = cls.Properties;
            // The new class joins the caller's list before its name and properties are set. The
            // list grows by one even though the class is filled in afterwards.
            fdoClassCol.Add(cls);
            DataPropertyDefinitionCollection fdoIdentPropDefCol = cls.IdentityProperties;

            cls.Description = mgClassDef.Description;
            cls.Name = mgClassDef.Name;

            cls.IsComputed = mgClassDef.IsComputed();
            cls.IsAbstract = mgClassDef.IsAbstract();

            MgPropertyDefinitionCollection propDefCol = mgClassDef.GetProperties();
            // Identity properties are resolved by name against the properties just converted, not
            // converted a second time.
            MgPropertyDefinitionCollection identPropDefCol = mgClassDef.GetIdentityProperties();
            //Get all properties
            FillFdoClassProperties(fdoPropDefCol, propDefCol, fdoClassCol);
            //Get identity properties
            if (identPropDefCol != null)
            {
                int identCount = identPropDefCol.GetCount();
                for (int i = 0; i < identCount; i++)
                {
                    string identName = identPropDefCol.GetItem(i).GetName();
                    // The identity collection gets the same object that is in the property
                    // collection. A name that does not resolve to a data property is skipped.
                    DataPropertyDefinition identProp = fdoPropDefCol[identName] as DataPropertyDefinition;
                    if (identProp != null)
                    {
                        fdoIdentPropDefCol.Add(identProp);
                    }
                }
            }

            //Fill default geometry property of feature class:
            if ((defaultGeometryName != "") &&
                (fdoPropDefCol[defaultGeometryName] is GeometricPropertyDefinition))
            {
                //the default geometry only can occur in feature class:

                GeometricPropertyDefinition geoProp = (GeometricPropertyDefinition)fdoPropDefCol[defaultGeometryName];
                // Guards the cast. A default geometry is set only when the class was built as a
                // FeatureClass.
                if (cls is FeatureClass)
                {
                    FeatureClass fdoFeatCls = (FeatureClass)cls;
                    fdoFeatCls.GeometryProperty = geoProp;
                }
            }

            return cls;
        }

        public static void FillFdoClassProperties(PropertyDefinitionCollection fdoPropDefCol,
                                                          MgPropertyDefinitionCollection propDefCol,
                                                          List<OSGeo.FDO.Schema.ClassDefinition> fdoClassCol)
        {
            // A null source collection leaves the target unchanged.
            if (propDefCol == null)
            {
                return;
            }
            
            int lCount = propDefCol.GetCount();

            for (int i = 0; i < lCount; i++)
            {
                MgPropertyDefinition mgPropDef = propDefCol.GetItem(i);
                OSGeo.FDO.Schema.PropertyDefinition fdoPropDef = GetFdoPropertyDefinition(mgPropDef, fdoClassCol);

                // Association, object, raster and unknown property kinds convert to null and are
                // left out, so the FDO class can have fewer properties than the source.
                if (fdoPropDef != null)
                {
                    fdoPropDefCol.Add(fdoPropDef);
                }
            }
        }

        public static PropertyDefinition GetFdoPropertyDefinition(MgPropertyDefinition mgPropDef, List<OSGeo.FDO.Schema.ClassDefinition> fdoClassCol)
        {
            int propType = mgPropDef.GetPropertyType();

            // Dispatches on the MapGuide property kind. Only the data and geometric kinds produce
            // a definition, and each is cast to its specific MapGuide type first.
            switch (propType)
            {
                case MgFeaturePropertyType.DataProperty:
                    return GetDataPropertyDefinition((MgDataPropertyDefinition)mgPropDef);
                case (MgFeaturePropertyType.AssociationProperty):
                    return null;
                case (MgFeaturePropertyType.GeometricProperty):
                    return GetGeometricPropertyDefinition((MgGeometricPropertyDefinition)mgPropDef);
                case (MgFeaturePropertyType.ObjectProperty):
                    return null;
                case (MgFeaturePropertyType.RasterProperty):
                    return null;
                default:
                    return null;
            }
        }

        public static DataPropertyDefinition GetDataPropertyDefinition(MgDataPropertyDefinition mgPropDef)
        {
            if (mgPropDef == null)
            {
                return null;
            }
            
            DataPropertyDefinition mgCls = new DataPropertyDefinition();

            System.String name = mgPropDef.GetName();
            mgCls.Name = name;
            //MG extra information
            System.String defaultValue = mgPropDef.GetDefaultValue();
            int length = mgPropDef.GetLength();
            bool readOnly = mgPropDef.GetReadOnly();
            System.String description = mgPropDef.GetDescription();
            int precision = mgPropDef.GetPrecision();
            bool nullable = mgPropDef.GetNullable();
            System.String qualifiedName = mgPropDef.GetQualifiedName();
            int scale = mgPropDef.GetScale();
            bool isAutoField = mgPropDef.IsAutoGenerated();

            //fdo information
            OSGeo.FDO.Schema.DataType fdoDataType = GetFdoDataType(mgPropDef.DataType);

            mgCls.DataType = fdoDataType;

            // Default value and description are assigned only when not null, leaving the FDO
            // defaults in place otherwise.
            if (defaultValue != null)
            {
                mgCls.DefaultValue = defaultValue;
            }

            mgCls.Length = length;
            mgCls.ReadOnly = readOnly;

            if (description != null)
            {
                mgCls.Description = description;
            }

            mgCls.Precision = precision;
            mgCls.Nullable = nullable;
            mgCls.Scale = scale;
            mgCls.IsAutoGenerated = isAutoField;

            if (mgCls.IsAutoGenerated == false)
            {
                mgCls.ReadOnly = false;
            }

            return mgCls;
        }

        public static GeometricPropertyDefinition GetGeometricPropertyDefinition(MgGeometricPropertyDefinition mgPropDef)
        {
            System.String name = mgPropDef.GetName();

            // Description, geometry types, elevation, measure and spatial context association are
            // copied. Description and association are copied only when not null.
            GeometricPropertyDefinition mgCls = new GeometricPropertyDefinition();
            mgCls.Name = name;

            System.String description = mgPropDef.GetDescription();
            int geometryTypes = mgPropDef.GetGeometryTypes();
            bool hasElevation = mgPropDef.GetHasElevation();
            bool hasMeasure = mgPropDef.GetHasMeasure();
            string qualifiedName = mgPropDef.GetQualifiedName();
            bool ReadOnly = mgPropDef.GetReadOnly();
            string spatialCtxAssoication = mgPropDef.GetSpatialContextAssociation();


            if (description != null)
            {
                mgCls.Description = description;
            }

            mgCls.GeometryTypes = geometryTypes;
            mgCls.HasElevation = hasElevation;
            mgCls.HasMeasure = hasMeasure;
            // The converted geometry property is always writable, whatever the source flag says.
            mgCls.ReadOnly = false;

            if (spatialCtxAssoication != null)
            {
                mgCls.SpatialContextAssociation = spatialCtxAssoication;
            }

            return mgCls;
        }

        public static DataType GetFdoDataType(int awPropType)
        {
            // Each listed MapGuide type code maps to the FDO type of the same kind, such as Clob
            // to DataType_CLOB. Any code not listed falls to DataType_Boolean.
            switch (awPropType)
            {
                case (MgPropertyType.Boolean):
                    return OSGeo.FDO.Schema.DataType.DataType_Boolean;
                case (MgPropertyType.Byte):
                    return OSGeo.FDO.Schema.DataType.DataType_Byte;
                case (MgPropertyType.DateTime):
                    return OSGeo.FDO.Schema.DataType.DataType_DateTime;
                case (MgPropertyType.Double):
                    return OSGeo.FDO.Schema.DataType.DataType_Double;
                case (MgPropertyType.Single):
                    return OSGeo.FDO.Schema.DataType.DataType_Single;
                case (MgPropertyType.Int16):
                    return OSGeo.FDO.Schema.DataType.DataType_Int16;
                case (MgPropertyType.Int32):
                    return OSGeo.FDO.Schema.DataType.DataType_Int32;
                case (MgPropertyType.Int64):
                    return OSGeo.FDO.Schema.DataType.DataType_Int64;
                case (MgPropertyType.String):
                    return OSGeo.FDO.Schema.DataType.DataType_String;
                case (MgPropertyType.Blob):
                    return OSGeo.FDO.Schema.DataType.DataType_BLOB;
                case (MgPropertyType.Clob):
                    return OSGeo.FDO.Schema.DataType.DataType_CLOB;
                default:
                    return OSGeo.FDO.Schema.DataType.DataType_Boolean;
            }
        }

        /// <summary>
        /// Get all identity properties of class:
        /// </summary>
        /// <param name="fdoPropDefCol"></param>
        /// <param name="mgPropDefCol"></param>
        public static void FillFdoClassProperties(DataPropertyDefinitionCollection fdoPropDefCol,
                                                  MgPropertyDefinitionCollection mgPropDefCol)
        {
            // This overload fills an identity collection. Each definition is converted and then
            // cast to DataPropertyDefinition, and no class list is passed. Kinds that convert to
            // null are skipped.
            if (mgPropDefCol == null)
            {
                return;
            }
            
            int lCount = mgPropDefCol.GetCount();

            for (int i = 0; i < lCount; i++)
            {
                MgPropertyDefinition mgPropDef = mgPropDefCol.GetItem(i);

                DataPropertyDefinition fdoPropDef = (DataPropertyDefinition)GetFdoPropertyDefinition(mgPropDef, null);

                if (fdoPropDef != null)
                {
                    fdoPropDefCol.Add(fdoPropDef);
                }
            }
        }

        public static bool FdoClassExist(string name,List<OSGeo.FDO.Schema.ClassDefinition> clsCol)
        {
            // A null name is never found.
            if (name == null)
            {
                return false;
            }
            // Linear scan with the same exact, case-sensitive name test that GetFdoClassDefinition
            // uses for reuse.
            foreach (ClassDefinition cls in clsCol)
            {
                if (cls.Name == name)
                {
                    return true;
                }
            }

            return false;
        }
    }
}
