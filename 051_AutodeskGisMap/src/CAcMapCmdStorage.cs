using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Security;

// Stands in for the native command-settings storage class of the map add-on, whose DLL is not
// here. Only the members Storage calls are declared, as native imports; Storage's constructors
// leave its pointer null, so nothing here is reached without a native object handed in.
[NativeCppClass, StructLayout(LayoutKind.Sequential, Size = 8)]
internal struct CAcMapCmdStorage
{
    private long _data;

    /// <summary>
    /// Same numbers as Storage.StorageType, which Clear casts by value.
    /// </summary>
    internal enum StorageType
    {
        Parameter = 0,
        PerDocument = 1,
        PerSession = 2,
        PerWinUserPersist = 3,
    }

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern unsafe void Flush(CAcMapCmdStorage* storage);
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern unsafe void Free(CAcMapCmdStorage* storage);
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern unsafe void Delete(CAcMapCmdStorage* storage);
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern unsafe void Clear(CAcMapCmdStorage* storage, StorageType type);
}
