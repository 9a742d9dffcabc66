/*
 * Lists the choices for handling a cloned macro: replace, rename, reuse existing, check, or reuse
 * for all.
 */
using System.Windows.Forms;
using System.Resources;

using Autodesk.AutoCAD.PlottingServices;

using acAppServ = Autodesk.AutoCAD.ApplicationServices;
using acInterOp = Autodesk.AutoCAD.Interop;


namespace Autodesk.AutoCAD.Customization {
    internal enum MacroCloneAction { Replace, Rename, UseExist, Check, UseExist_UseAll }
}
