/*
 * Pairs a member name with a display label in one value type.
 */
namespace Autodesk.AutoCAD.Customization {
    # region Public Structures
    public struct BooleanCollectionItem {
        public string memberName;
        public string label;
    }
    #endregion
}
