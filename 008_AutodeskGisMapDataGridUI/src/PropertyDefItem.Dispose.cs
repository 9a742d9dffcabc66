/*
 * Disposal clears the item's stored definition pointer, whether or not disposing is set.
 */
namespace Autodesk.Gis.Map.DataGrid.UI
{
    partial class PropertyDefItem
    {
        protected virtual unsafe void Dispose(bool disposing)
        {
            m_pDef = null;
        }
    }
}
