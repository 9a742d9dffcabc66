/*
 * Reads a database's coordinate-system code as a managed string. It returns an empty string for a
 * null database or a null native result.
 */
using System;

using Autodesk.AutoCAD.DatabaseServices;

namespace ManagedInternal.CoordinateSystem
{
    public partial class CoordinateSystemHelper
    {
        public static string GetCoordsysCode(Database database)
        {
            if (null == database)
            {
                return string.Empty;
            }

            unsafe
            {
                IntPtr pUnmanagedDb = database.UnmanagedObject;
                AcDbDatabase* pNativeDb = (AcDbDatabase*)pUnmanagedDb.ToPointer();

                char* coordsysCode = GetCoordsysCode(pNativeDb);
                if (0 != (int)coordsysCode)
                {
                    // new string(char*) copies characters up to the terminating null into a
                    // managed string.
                    return new string(coordsysCode);
                }
            }

            return string.Empty;
        }
    }
}
