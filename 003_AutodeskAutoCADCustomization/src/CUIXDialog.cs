using System.Windows.Forms;

using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Interop;
using Autodesk.AutoCAD.PlottingServices;
using Autodesk.AutoCAD.Windows;

namespace Autodesk.AutoCAD.Customization {
    #region Public Enums
    //The type of action the user wants to perform inside the dialog
    public enum EventAction {
        Edit,
        Reset,
        New,
        Rename,
        Delete,
        Dropped,
        Selected,
        DoubleClick,
        Find,
        Replace
    }
    #endregion
}
