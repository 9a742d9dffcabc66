using System;
using System.Runtime.CompilerServices;

// The native side of this mixed-mode part: the opaque native types its pointers point at and the
// native functions its managed halves call (the drawing's coordinate-system code read and set
// through the map add-on's host services, a surface's elevation at a point). Their code is native,
// compiled into the part's own module: declarations only.
namespace ManagedInternal
{
    [System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Size = 1)]
    public struct AcDbDatabase { }

    /// <summary>The CAD program's host services as the native code reaches them.</summary>
    internal unsafe class AcDbHostApplicationServices
    {
        [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
        public extern AcDbDatabase* workingDatabase();
    }

    /// <summary>The map add-on's host services (native singleton).</summary>
    internal class HostMapApplicationServices
    {
        [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
        public static extern HostMapApplicationServices GetInstance();

        [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
        public extern AcDbHostApplicationServices hostApplicationServices();
    }
}

namespace ManagedInternal.AsciiImportStarter
{
    partial class CoordinateSystemManagerImp
    {
        [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
        static extern unsafe void SetCoordsysCode(AcDbDatabase* pDb, char* coordSys);
    }
}

namespace ManagedInternal.CoordinateSystem
{
    public partial class CoordinateSystemHelper
    {
        [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
        static extern unsafe char* GetCoordsysCode(AcDbDatabase* pDb);
    }
}

namespace ManagedInternal.Surface
{
    public partial class SurfaceManager
    {
        [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
        public static extern double GetElevation(string layerName, ValueType pt, bool option);
    }
}
