/*
 * Holds the file list owned by a CommonItems object, using the base class's name matching and
 * change reports.
 */
namespace Autodesk.AutoCAD.Customization
{
    public class PartialCuiFileCollection : CuiFileCollectionBase
    {
        internal PartialCuiFileCollection() { }
        internal PartialCuiFileCollection(CommonItems owner)
        {
            Owner = owner;
        }

        internal virtual void PostProcessCollection(CommonItems owner)
        {
            Owner = owner;
        }
    }
}
