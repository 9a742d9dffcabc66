/*
 * Returns AutoCAD's current working database, read fresh from HostApplicationServices on every
 * call.
 */
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Map.Catalog.Resource.MapSession
{
    class MapSessionUtility
    {
        public static Database GetDb()
        {
            return HostApplicationServices.WorkingDatabase;
        }
    }
}
