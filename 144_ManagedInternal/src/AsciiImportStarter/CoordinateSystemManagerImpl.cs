/*
 * Hands a managed coordinate-system string to native code for the host's working database. The
 * string is copied into a null-terminated UTF-16 buffer in unmanaged memory, and that buffer goes
 * to SetCoordsysCode along with the working database pointer. The buffer is freed afterwards, even
 * if that call throws.
 */
using System;

using Autodesk.Gis.Map.AsciiImport.UI;

namespace ManagedInternal.AsciiImportStarter
{
    partial class CoordinateSystemManagerImp : ICoordinateSystemManager
    {
        public CoordinateSystemManagerImp()
            :
        base()
        {
        }

        public virtual void SetCoordinateSystem(string coordSys)
        {
            unsafe
            {
                // Starting at null lets the finally block tell whether a buffer was ever
                // allocated.
                char* pSourceCoordSys = null;

                try
                {
                    // A null coordSys yields IntPtr.Zero, so the pointer stays null and nothing is
                    // freed.
                    IntPtr pCoordSys = System.Runtime.InteropServices.Marshal.StringToHGlobalUni(coordSys);
                    pSourceCoordSys = (char*)pCoordSys.ToPointer();

                    AcDbDatabase* pDb = (AcDbDatabase*)HostMapApplicationServices.GetInstance().hostApplicationServices().workingDatabase();
                    SetCoordsysCode(pDb, pSourceCoordSys);
                }
                finally
                {
                    if (null != pSourceCoordSys)
                    {
                        IntPtr pCoordSys = new IntPtr(pSourceCoordSys);
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(pCoordSys);
                    }
                }
            }
        }
    }
}
