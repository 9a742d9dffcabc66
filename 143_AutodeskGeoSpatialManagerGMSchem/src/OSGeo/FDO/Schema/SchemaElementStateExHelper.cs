/*
 * Adds a used marker on top of SchemaElementState by setting, clearing and testing the bit of
 * value 16. For example, state 4 becomes 20 with setUsed, returns to 4 with resetUsed, and test
 * reports true only for 20.
 */
using OSGeo.FDO.Schema;

namespace OSGeo.FDO.Schema
{
    public class SchemaElementStateExHelper
    {
        // Extra element state flag marking an element as used.
        private const int UsedFlag = 16;

        public static SchemaElementState setUsed(SchemaElementState st)
        {
            return (st | (SchemaElementState)UsedFlag);
        }

        public static SchemaElementState resetUsed(SchemaElementState st)
        {
            return (st & (~(SchemaElementState)UsedFlag));
        }
        
        public static bool test(SchemaElementState st)
        {
            return (((int)st & UsedFlag) != 0) ? true : false;
        }
    }
}
