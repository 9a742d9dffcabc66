/*
 * Holds a single static map from string keys to integer values, shared across the assembly through
 * the class itself rather than through an instance.
 */
using System.Collections.Generic;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Drawing.Imaging;
using System.Resources;
using acAppServ = Autodesk.AutoCAD.ApplicationServices;
using acEditInput = Autodesk.AutoCAD.EditorInput;
using acInterOp = Autodesk.AutoCAD.Interop;
using acApp = Autodesk.AutoCAD.ApplicationServices.Application;

internal class MnemonicTable {
    /// <summary>
    /// Being static, one map is shared by every caller, and it stays null until some code assigns
    /// it.
    /// </summary>
    internal static Dictionary<string, int> mMnemonicDictionary;
}
