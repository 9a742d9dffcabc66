/*
 * Feeds a list converter with the spatial context names from SchemaEditorForm as display strings
 * and their matching values, using the names themselves as the values when SpatialContextValue is
 * empty.
 */
using System.Collections.Generic;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class SpatialContextTypeConverter : CustomTypeConverter
    {
        #region Constructors
        public SpatialContextTypeConverter()
        {
            customType = typeof(string);
            stringList = new List<string>(SchemaEditorForm.Instance().SpatialContext);

            valueList = new List<object>();
            foreach (string value in SchemaEditorForm.Instance().SpatialContextValue)
            {
                valueList.Add(value);
            }

            if (valueList.Count == 0)
            {
                foreach (string str in stringList)
                {
                    valueList.Add(str);
                }
            }
        }
        #endregion
    }
}
