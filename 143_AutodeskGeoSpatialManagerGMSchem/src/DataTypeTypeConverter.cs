/*
 * Builds the converter's display names and DataType values from the provider capabilities'
 * DataTypetable, one pair per row in row order, so the list matches whatever that table holds.
 */
using System.Collections.Generic;
using System.Data;
using OSGeo.FDO.Schema;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class DataTypeTypeConverter : CustomTypeConverter
	{
        public DataTypeTypeConverter()
        {
            customType = typeof(DataType);
            stringList = new List<string>();
            valueList = new List<object>();

            foreach (DataRow row in SchemaEditorForm.ProviderCapabilities.DataTypetable.Rows)
            {
                stringList.Add(row["name"].ToString());
                valueList.Add((DataType)row["value"]);
            }
        }

        public override bool compare(object object1, object object2)
        {
            // Both arguments are unboxed to int, so each must be a boxed DataType or int.
            return (int)object1 == (int)object2;
        }
    }
}
