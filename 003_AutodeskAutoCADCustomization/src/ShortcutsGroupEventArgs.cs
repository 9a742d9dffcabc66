/*
 * Declares the handler signature for shortcut-group events and the five actions one can carry:
 * select, print, update, delete and new.
 */
using System.Resources;

namespace Autodesk.AutoCAD.Customization {
    #region Public Delegates

    public delegate void ShortcutsGroupEventHandler(object sender, ShortcutsGroupEventArgs ea);

    #endregion

    #region Public Enums
    public enum ShortcutsGroupAction {
        Select,
        Print,
        Update,
        Delete,
        New
    }
    #endregion
}
