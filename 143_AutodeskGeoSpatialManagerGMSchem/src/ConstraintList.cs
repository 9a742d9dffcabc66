/*
 * Holds a value-list constraint for a property. It keeps the allowed values as strings, the data
 * type, the current string length, and a pending new length with a flag saying whether to apply
 * it. A new instance starts as a string constraint of length 1 with isCreate set. Clone gives a
 * copy with its own list, and IsUpdated compares the values with a list from the editor to detect
 * edits.
 */
using System;
using System.Collections.Generic;
using System.Text;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class ConstraintList
    {
        public ConstraintList()
        {
            dataType = OSGeo.FDO.Schema.DataType.DataType_String;
            length = 1;
            updateStringLength = false;
            // The pending length starts equal to the current length, so with the flag off nothing
            // changes.
            newStringLength = length;
            isCreate = true;
        }

        public override string ToString()
        {
            return LocalizedStrings.GetString("ValueListDisplayName");
        }

        /// <summary>
        /// Copies the values, the length update flag, the new length and isCreate. The length and
        /// dataType are copied as well.
        /// </summary>
        public ConstraintList Clone()
        {
            ConstraintList result = new ConstraintList();
            foreach (string s in this.ConstraintValueList)
                result.ConstraintValueList.Add(s);
            result.updateStringLength = this.updateStringLength;
            result.newStringLength = this.newStringLength;
            result.isCreate = this.isCreate;
            result.length = this.length;
            result.dataType = this.dataType;
            return result;
        }

        /// <summary>
        /// Returns true when the lists differ in size or when some stored value is missing from
        /// ValueList. Order is ignored: stored [a,b] against [b,a] gives false, and [a,b] against
        /// [a,c] gives true at b.
        /// </summary>
        public bool IsUpdated(List<string> ValueList)
        {
            if (ConstraintValueList.Count != ValueList.Count)
                return true;
            bool result = false;
            // The loop stops at the first stored value that has no match, because result then
            // turns true.
            for (int index = 0; index < ConstraintValueList.Count && !(result);++index)
            {
                bool found = false;
                for (int j = 0; j < ValueList.Count && !found; ++j)
                {
                    if (ConstraintValueList[index].Equals(ValueList[j]))
                        found = true;
                }
                result = (!found);
            }
            return result;
        }
        
        public int length;
        public List<string> ConstraintValueList = new List<string>();
        public bool updateStringLength;
        public int newStringLength;
        public bool isCreate;
        public OSGeo.FDO.Schema.DataType dataType = OSGeo.FDO.Schema.DataType.DataType_String;
    }
}
