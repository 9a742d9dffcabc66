using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Security;

// The native side of this wrapper: the opaque native types its pointers point at and the native
// functions it calls (the C runtime's free, the CAD program's help and UI-mode queries, the SDF
// post-processor and the native releases). Their code lives in native libraries that are not here,
// so these are declarations only.
namespace Autodesk.Spatial.Studio.Fdo
{
    [StructLayout(LayoutKind.Sequential, Size = 1)] public struct FdoIConnection { }
    [StructLayout(LayoutKind.Sequential, Size = 1)] public struct FdoStringCollection { }
    [StructLayout(LayoutKind.Sequential, Size = 1)] public struct FdoPropertyDefinition { }
    [StructLayout(LayoutKind.Sequential, Size = 1)] public struct IGWSLayerSourceSession { }
    [StructLayout(LayoutKind.Sequential, Size = 1)] public struct IGWSExtendedFeatureDescription { }
    [StructLayout(LayoutKind.Sequential, Size = 1)] public struct AcMapProgressIndicator { }

    public partial class FdoUtil
    {
        [SuppressUnmanagedCodeSecurity]
        [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
        static extern void PostProcess(string srcFilePath, string destFilePath, bool generalize, double percentage, bool closedPolylinesAsPolygons, string defaultCoordSys);

        [DllImport("msvcrt.dll", CallingConvention = CallingConvention.Cdecl)]
        static extern unsafe void free(void* p);
    }

    public partial class FdoFilterParser
    {
        [DllImport("msvcrt.dll", CallingConvention = CallingConvention.Cdecl)]
        static extern unsafe void free(void* p);
    }

    public partial class FdoExpressionParser
    {
        [DllImport("msvcrt.dll", CallingConvention = CallingConvention.Cdecl)]
        static extern unsafe void free(void* p);
    }

    public partial class PropertyDefItem
    {
        [SuppressUnmanagedCodeSecurity]
        [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
        extern void ReleaseNativeResources();
    }

    public partial class ProgressBar
    {
        [SuppressUnmanagedCodeSecurity]
        [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
        extern void ReleaseNativeResources();
    }

    public partial class SdfGeneralizer
    {
        [SuppressUnmanagedCodeSecurity]
        [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
        extern void ReleaseNativeResources();
    }
}

public partial class AcMapUtil
{
    [DllImport("accore.dll", CallingConvention = CallingConvention.Cdecl)]
    static extern unsafe char* acedGetContextHelpFile();

    [DllImport("accore.dll", CallingConvention = CallingConvention.Cdecl)]
    static extern int acedGetCProdUiMode();
}
