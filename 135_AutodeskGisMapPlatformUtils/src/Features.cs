using System;
using System.Data;
using System.Collections.Specialized;
using OSGeo.MapGuide;

#pragma warning disable 1591
namespace Autodesk.Gis.Map.Platform.Utils
{
    public class Features : DataTable
    {
        private MgClassDefinition classDefinition;
        private MgBatchPropertyCollection features;
        private MgLayerBase layer;

        public MgClassDefinition ClassDefinition
        {
            get { return classDefinition; }
            set { classDefinition = value; }
        }

        public MgBatchPropertyCollection FeatureData
        {
            get { return features; }
            set { features = value; }
        }

        public MgLayerBase Layer
        {
            get { return layer; }
            set { layer = value; }
        }

        private bool PropertyDefExists(MgPropertyDefinitionCollection props, MgPropertyDefinition search)
        {
            foreach (MgPropertyDefinition p in props)
            {
                if (p.Name == search.Name)
                    return true;
            }
            return false;
        }

        public Features()
            : base()
        {
        }

        public Features(MgClassDefinition classDef, MgBatchPropertyCollection features, MgLayerBase layer)
        {
            this.classDefinition = classDef;
            this.features = features;
            this.layer = layer;

            try
            {
                MgPropertyDefinitionCollection propsDef = classDef.GetProperties();
                MgPropertyDefinitionCollection identityProps = classDef.GetIdentityProperties();
                Columns.Clear();
                //
                // Create the Columns with each property type
                // First create the columns of the table by iterating over the MgPropertyDefinitionCollection
                // The Unique field is set if the property is the sole class identity
                //
                foreach (MgPropertyDefinition propDef in propsDef)
                {
                    // Only data properties become columns; geometry, raster and association
                    // properties get no column.
                    MgDataPropertyDefinition pDef = propDef as MgDataPropertyDefinition;
                    if (pDef != null)
                    {
                        DataColumn col = new DataColumn();
                        // The column type comes from the provider's numeric type code through
                        // PropUtil; if Type.GetType returns null, the column type is left at the
                        // framework default.
                        col.DataType = Type.GetType(PropUtil.GetSystemType(pDef.GetDataType()));
                        col.ColumnName = propDef.Name;
                        // A sole identity property is matched by name and marked unique, so duplicate
                        // identity values make Rows.Add throw.
                        col.Unique = identityProps.Count == 1 && PropertyDefExists(identityProps, propDef);
                        Columns.Add(col);
                    }
                }
               //
                // now add raw data to the table
                // First, determine the primary keys, and add this info to the table
                //
                {
                    DataColumn[] primaryKeys = new DataColumn[identityProps.Count];
                    for (int i = 0; i < identityProps.Count; i++)
                    {
                        MgPropertyDefinition identityProp = identityProps[i];
                        // An identity property with no matching data column gives a null key entry
                        // here, which makes setting PrimaryKey throw.
                        primaryKeys[i] = Columns[identityProp.Name];
                    }
                    this.PrimaryKey = primaryKeys;
                }
                //
                // Now fetch the Feature Reader from the MgBatchPropertyCollection, and iterate over all the
                // rows, adding each row to the table data
                //
                {
                    MgPropertyDefinitionCollection classDefPropCol = classDef.GetProperties();
                    DataRow newRow = null;
                    foreach (MgPropertyCollection props in features)
                    {
                        newRow = NewRow();

                        for (int i = 0; i < classDefPropCol.Count; i++)
                        {
                            MgPropertyDefinition prop = classDefPropCol[i];
                            short type = prop.PropertyType;
                            if (MgFeaturePropertyType.DataProperty == type)
                            {
                                object value = null;
                                //
                                // only instantiate the property if we need to, to lessen memory usage
                                //
                                MgProperty mgProp = props.GetItem(prop.Name);
                                // A property that is missing, null or of an unexpected kind throws
                                // on the cast or GetValue; that is swallowed and the cell is left
                                // unset.
                                try
                                {
                                    //
                                    // Determine the type of this property, and cast between the Property and Value object
                                    //
                                    MgDataPropertyDefinition dp = prop as MgDataPropertyDefinition;
                                    int dataType = dp.DataType;
                                    switch (dataType)
                                    {
                                        case MgPropertyType.Boolean:
                                            value = ((MgBooleanProperty)mgProp).GetValue();
                                            break;
                                        case MgPropertyType.Byte:
                                            value = ((MgByteProperty)mgProp).GetValue();
                                            break;
                                        case MgPropertyType.DateTime:
                                            MgDateTime date = ((MgDateTimeProperty)mgProp).GetValue();
                                            value = new DateTime(date.Year, date.Month, date.Day, date.Hour, date.Minute, date.Second);
                                            break;
                                        case MgPropertyType.Double:
                                            value = ((MgDoubleProperty)mgProp).GetValue();
                                            break;
                                        case MgPropertyType.Int16:
                                            value = ((MgInt16Property)mgProp).GetValue();
                                            break;
                                        case MgPropertyType.Int32:
                                            value = ((MgInt32Property)mgProp).GetValue();
                                            break;
                                        case MgPropertyType.Int64:
                                            value = ((MgInt64Property)mgProp).GetValue();
                                            break;
                                        case MgPropertyType.Single:
                                            value = ((MgSingleProperty)mgProp).GetValue();
                                            break;
                                        case MgPropertyType.String:
                                            value = ((MgStringProperty)mgProp).GetValue();
                                            break;
                                    }
                                }
                                catch (Exception)
                                {
                                }
                                //
                                // if we have a vaild value, set the contents of the row
                                //
                                if (value != null)
                                {
                                    // The cell is only assigned when a value was read, so unread
                                    // cells keep the column default, normally DBNull.
                                    newRow[prop.Name] = value;
                                }
                            }
                        }

                        // Each row is added as soon as it is filled; an exception on a row is
                        // thrown on to the caller.
                        Rows.Add(newRow);
                    }
                }
            }
            catch (Exception)
            {
                throw;
            }


        }
        //
        // This method fetches and fills an MgBatchPropertyCollection with the data from the IFeatureReader
        //
        public static MgBatchPropertyCollection GetFeatures(MgClassDefinition classDef, MgFeatureReader reader)
        {
            //
            // Get all the properties of the class definition
            //
            StringCollection propertyNames = new StringCollection();
            MgPropertyDefinitionCollection propsDef = classDef.GetProperties();
            foreach (MgPropertyDefinition propDef in propsDef)
            {
                propertyNames.Add(propDef.Name);
            }

            //Iterate the reader and fetch the properties into the collection
            {
                MgBatchPropertyCollection batchPropCol = new MgBatchPropertyCollection();
                try
                {
                    //Loop through all features in reader
                    while (reader.ReadNext())
                    {
                        // All class properties are read by name for every feature, so the whole result
                        // set is held in memory.
                        batchPropCol.Add(Util.ReadFeature(reader, propertyNames));
                    }
                }
                finally
                {
                    // The reader is closed whether or not the read completes.
                    reader.Close();
                }
                return batchPropCol;
            }
        }
    }
}
