/*
 * Converts Boolean values to and from two localized display strings. Each string in stringList
 * sits at the same index as its value in valueList, so "BoolString.True" pairs with true and
 * "BoolString.False" with false.
 */
using System;
using System.Collections.Generic;
using System.Data;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class BooleanTypeConverter : CustomTypeConverter
    {

        public BooleanTypeConverter()
        {
            customType = typeof(Boolean);
            stringList = new List<string>();
            stringList.Add(LocalizedStrings.GetString("BoolString.True"));
            stringList.Add(LocalizedStrings.GetString("BoolString.False"));
            valueList = new List<object>();
            valueList.Add(true);
            valueList.Add(false);
        }

        public override bool compare(object object1, object object2)
        {
            // Both arguments must be boxed Booleans, since each is unboxed before the two values
            // are compared.
            return (Boolean)object1 == (Boolean)object2;
        }

    }
}
