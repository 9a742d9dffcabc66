using System.Windows.Forms;
using Microsoft.Win32;

namespace Autodesk.AutoCAD.Customization {
    # region Public Enums
    //The type of action the user has interacted with in the control
    public enum ButtonControlAction {
        /// <summary>
        /// First member, so it is the default value of this enum.
        /// </summary>
        IconSelected,
        EditButton,
        ExportButton
    }
    #endregion
}
