/*
 * Declares the raster band queries and the two native copy helpers as extern methods with no
 * managed body, so every call goes straight to native code with raw pointers in and out; nothing
 * here checks a pointer, and the GisBand, NativeAssignable and NativeTransferable arguments are
 * passed through as given.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Security;

// The module's native import table: the raster band accessors and the native copy and move
// helpers that the wrappers call. Their code lives in the map add-on's native libraries, which
// are not here, so these are declarations only.
internal static unsafe partial class Module1
{
    /// <summary>
    /// SuppressUnmanagedCodeSecurity skips the unmanaged-code permission stack walk on each call,
    /// and PreserveSig returns the native result as is instead of turning it into an exception;
    /// every declaration below carries the same pair.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern int band_getDataType(GisBand* p0);
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern double band_getValueAsDouble(GisBand* p0, uint p1, uint p2);
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern uint band_getColorValue(GisBand* p0, uint p1, uint p2);
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern double band_getMean(GisBand* p0);
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern double band_getDeviation(GisBand* p0);
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern uint band_getXCount(GisBand* p0);
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern uint band_getYCount(GisBand* p0);
    /// <summary>
    /// The name and description come back as raw pointers to native characters; no managed string
    /// is made here, so a caller must copy the characters itself.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern char* band_getName(GisBand* p0);
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern char* band_getDescription(GisBand* p0);
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern double band_getMinZ(GisBand* p0);
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern double band_getMaxZ(GisBand* p0);
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern GisBand* band_getAspectBand(GisBand* p0);
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern GisBand* band_getSlopeBand(GisBand* p0);
    /// <summary>
    /// MarshalAs U1 reads the native result as a one-byte boolean; without it the marshaler would
    /// read four bytes.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [return: MarshalAs(UnmanagedType.U1)]
    public static extern bool band_isValid(GisBand* p0, uint p1, uint p2);
    /// <summary>
    /// Both helpers take two native pointers and return nothing, so success or failure cannot be
    /// seen from the managed side.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern void AssignNative(std.NativeAssignable* p0, std.NativeAssignable* p1);
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern void TransferNative(std.NativeTransferable* p0, std.NativeTransferable* p1);
}
