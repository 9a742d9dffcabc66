using System;
using System.Windows.Forms;

// The entries of the import table that the commands and the join dialog name beyond those in
// Module1.cs: the join of an extension by name (a model read, like the accessors in Module1.cs), and
// the CAD program's document window and the window focus, answered by the CAD stand-in's window.
internal static partial class Module1
{
    /// <summary>The join (attribute relate) of that name in the extension; null when there is none.</summary>
    internal static unsafe MdfModel.AttributeRelate* FindAttributeRelate(MdfModel.Extension* pExtension, string joinName)
    {
        if (pExtension == null)
            return null;
        foreach (Autodesk.Gis.ObjectModels.FeatureSource.AttributeRelate relate in pExtension->Model.AttributeRelates)
            if (relate.Name == joinName)
                return (MdfModel.AttributeRelate*)MdfModel.Cells.Of(relate);
        return null;
    }

    /// <summary>The active document's window.</summary>
    internal static IntPtr adsw_quadatorDocWnd()
    {
        return Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Window.Handle;
    }

    /// <summary>Gives the window the keyboard focus; answers the window that had it.</summary>
    internal static IntPtr SetFocus(IntPtr hWnd)
    {
        Control previous = Control.FromHandle(GetFocused());
        Control.FromHandle(hWnd)?.Focus();
        return previous == null ? IntPtr.Zero : previous.Handle;
    }

    private static IntPtr GetFocused()
    {
        Form active = Form.ActiveForm;
        return active == null ? IntPtr.Zero : active.Handle;
    }
}
