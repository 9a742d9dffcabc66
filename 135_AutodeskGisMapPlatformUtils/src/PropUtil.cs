using System;

namespace Autodesk.Gis.Map.Platform.Utils
{
    public class PropUtil
    {
        public static string GetSystemType(int type)
        {
            // Unknown type codes fall back to Int32.
            string ret = "System.Int32";
            switch (type)
            {
                case 1:
                    ret = "System.Boolean";
                    break; //MgBoolean
                case 2:
                    ret = "System.Byte";
                    break; //MgByte
                case 3:
                    // Date and time codes map to DateTime, so a column built from this type
                    // can hold a DateTime value.
                    ret = "System.DateTime";
                    break; //MgDateTime
                case 4:
                    ret = "System.Single";
                    break; //MgSingle
                case 5:
                    ret = "System.Double";
                    break; //MgDouble
                case 6:
                    ret = "System.Int16";
                    break; //MgInt16
                case 7:
                    ret = "System.Int32";
                    break; //MgInt32
                case 8:
                    ret = "System.Int64";
                    break; //MgInt64
                case 9:
                    ret = "System.String";
                    break; //MgString
                default:
                    break;
            }
            return ret;
        }
    }
}
