/*
 * Declares two handler signatures: one for sub-item events, one for the end of a sub-item edit.
 */
namespace Autodesk.AutoCAD.Customization {
    #region Public Delegates

    public delegate void SubItemEndEditingEventHandler(object sender, SubItemEndEditingEventArgs e);

    public delegate void SubItemEventHandler(object sender, SubItemEventArgs e);

    #endregion
}
