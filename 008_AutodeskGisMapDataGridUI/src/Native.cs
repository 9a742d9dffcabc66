// Stands in for the native feature service (GWS) and feature data (FDO) types this mixed-mode part
// passes as pointers, and for the CAD program's native calls it imports. Each struct is a native cell
// holding a handle to the managed object it stands for (the data view's row, the document storage, the
// feature data stand-in's filter or property definition), so a pointer reaches that object.
using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

/// <summary>The native cells of managed objects: one per object, kept while the object lives.</summary>
internal static unsafe class NativeCells
{
    private static readonly ConditionalWeakTable<object, Cell> cells = new ConditionalWeakTable<object, Cell>();

    private sealed class Cell
    {
        public readonly IntPtr Pointer;
        public Cell(object target)
        {
            Pointer = Marshal.AllocHGlobal(IntPtr.Size);
            *(IntPtr*)Pointer = GCHandle.ToIntPtr(GCHandle.Alloc(target, GCHandleType.Weak));
        }
        ~Cell()
        {
            GCHandle.FromIntPtr(*(IntPtr*)Pointer).Free();
            Marshal.FreeHGlobal(Pointer);
        }
    }

    /// <summary>The cell of an object (null for none).</summary>
    public static void* Of(object target)
    {
        if (target == null)
            return null;
        return cells.GetValue(target, t => new Cell(t)).Pointer.ToPointer();
    }

    /// <summary>The object a cell stands for (null for a null pointer).</summary>
    public static T Target<T>(void* cell) where T : class
    {
        if (cell == null)
            return null;
        return (T)GCHandle.FromIntPtr(*(IntPtr*)cell).Target;
    }
}

/// <summary>The feature service of a drawing (the document storage's).</summary>
public struct IGWS { private IntPtr handle; }
public struct IGWSObject { private IntPtr handle; }
/// <summary>A feature: the data view's row.</summary>
public struct IGWSFeature { private IntPtr handle; }
public struct IGWSMutableFeature { private IntPtr handle; }
public struct IGWSFeatureIterator { private IntPtr handle; }
public struct IGWSLayerSource { private IntPtr handle; }
public struct IGWSFeatureReport { private IntPtr handle; }
public struct FdoIEnvelope { private IntPtr handle; }
public struct FdoFilter { private IntPtr handle; }
public struct FdoPropertyDefinition { private IntPtr handle; }
public struct HWND__ { private int unused; }
/// <summary>The map project's event sink, which the add-on's native module would register.</summary>
public struct MapProjectEventHandler { private IntPtr handle; }

/// <summary>The feature data library's data types, by its numbering.</summary>
public enum FdoDataType
{
    FdoDataType_Boolean = 0, FdoDataType_Byte = 1, FdoDataType_DateTime = 2, FdoDataType_Decimal = 3,
    FdoDataType_Double = 4, FdoDataType_Int16 = 5, FdoDataType_Int32 = 6, FdoDataType_Int64 = 7,
    FdoDataType_Single = 8, FdoDataType_String = 9, FdoDataType_BLOB = 10, FdoDataType_CLOB = 11
}

/// <summary>What changed in a layer source, as the feature service reports it.</summary>
public enum _EGwsLSAttributes
{
    GwsLSAttributes_SpatialUpdated = 1,
    GwsLSAttributes_NonSpatialUpdated = 2
}

/// <summary>The CAD program's native calls the part imports.</summary>
internal static class Module1
{
    /// <summary>Switches to the graphics screen: the CAD stand-in has only its drawing window.</summary>
    public static void acedGraphScr() { }

    public static unsafe HWND__* SetFocus(HWND__* hWnd)
    {
        System.Windows.Forms.Control control = System.Windows.Forms.Control.FromHandle(new IntPtr(hWnd));
        if (control != null)
            control.Focus();
        return null;
    }

    private static readonly IntPtr helpUrl = Marshal.StringToHGlobalUni("file:///support/quadator.chm");

    /// <summary>The help source of the grid's tool tips (the program's help file).</summary>
    public static unsafe char* eqs() { return (char*)helpUrl; }
}

namespace Autodesk.Gis.Map.DataGrid.UI
{
    internal static class Util
    {
        /// <summary>Redraws the drawing's display.</summary>
        public static void acedUpdateDisplay()
        {
            Autodesk.AutoCAD.ApplicationServices.Application.UpdateScreen();
        }
    }
}
