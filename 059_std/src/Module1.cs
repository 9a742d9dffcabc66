using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Security;

// The module's native import table: the copy and release helpers of the native strings, buffers and handles the
// std structs and FdoStringP call. Their code lives in the map add-on's native libraries, which are not here, so
// these are declarations only (nothing in the build calls them).
internal static unsafe class Module1
{
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern void AssignFdoString(FdoStringP* target, FdoStringP* source);
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern void FreeFdoString(FdoStringP* target);
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern void CopyBuffer(std.Buffer* target, std.Buffer* source);
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern void AssignStringHandle(std.Handle* target, std.Handle* source);
}

/// <summary>The drawing's native object id (eight bytes), kept by the map and layer resources.</summary>
[StructLayout(LayoutKind.Sequential, Size = 8)]
internal struct AcDbObjectId
{
    private long data;
}
