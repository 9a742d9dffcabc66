/*
 * Declares the handler signature for property-spec events and the two actions such an event can
 * request.
 */
using System.Resources;

namespace Autodesk.AutoCAD.Customization {
    # region Public Delegates
    public delegate void PropertySpecEventHandler(object sender, PropertySpecEventArgs e);
    #endregion

    #region enums

    public enum PropertyEventAction {
        PopulateWorkspace,
        ResetDefaults
    }
    #endregion

}
