/*
 * Declares the native side of the data-exchange wrappers. The empty structs name the native
 * classes so that typed pointers to them can be written, and Module1 holds the extern accessors
 * for progress and feature events. The wrappers call these accessors with their own object
 * pointers and turn the results into managed values, such as counts, flags, an IntPtr for a
 * connection or a feature pointer. None of these methods has a managed body, so every call crosses
 * into native code.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Security;

// The native side of the data-exchange wrappers: the native classes they point at and the native
// accessors of progress and feature events. Their code lives in the map add-on's native data-exchange
// library, which is not here, so these are declarations only.
[StructLayout(LayoutKind.Sequential, Size = 1)] public struct AcDxDataExchangeService { }
/// <summary>
/// Size = 1 gives each field-less struct a non-zero size; the managed side only passes addresses of
/// these structs and never reads through them.
/// </summary>
[StructLayout(LayoutKind.Sequential, Size = 1)] public struct AcDxDataExchangeFeature { }
[StructLayout(LayoutKind.Sequential, Size = 1)] public struct AcDxDataExchangeFeatureEventArgs { }
[StructLayout(LayoutKind.Sequential, Size = 1)] public struct AcDxDataExchangeFeatureToBeEventArgs { }
[StructLayout(LayoutKind.Sequential, Size = 1)] public struct IAcDxDataExchangeProgressArgs { }
[StructLayout(LayoutKind.Sequential, Size = 1)] public struct AcDxMappingConfiguration { }
[StructLayout(LayoutKind.Sequential, Size = 1)] public struct AcDxMappingSchema { }
[StructLayout(LayoutKind.Sequential, Size = 1)] public struct AcDxMappingSchemaCollection { }
[StructLayout(LayoutKind.Sequential, Size = 1)] public struct AcDxMappingClass { }
[StructLayout(LayoutKind.Sequential, Size = 1)] public struct AcDxMappingClassCollection { }
[StructLayout(LayoutKind.Sequential, Size = 1)] public struct AcDxMappingProperty { }
[StructLayout(LayoutKind.Sequential, Size = 1)] public struct AcDxMappingPropertyCollection { }
[StructLayout(LayoutKind.Sequential, Size = 1)] public struct AcDxMappingIdentityProperty { }
[StructLayout(LayoutKind.Sequential, Size = 1)] public struct AcDxMappingIdentityPropertyCollection { }
[StructLayout(LayoutKind.Sequential, Size = 1)] public struct AcDxMappingAssociation { }
[StructLayout(LayoutKind.Sequential, Size = 1)] public struct AcDxMappingAssociationCollection { }
[StructLayout(LayoutKind.Sequential, Size = 1)] public struct AcDxMappingAssociationMapping { }
[StructLayout(LayoutKind.Sequential, Size = 1)] public struct AcDxMappingAssociationMappingCollection { }

/// <summary>
/// The class is unsafe because every accessor takes or returns a raw pointer to one of the structs
/// above.
/// </summary>
internal static unsafe class Module1
{
    /// <summary>
    /// MethodImplOptions.Unmanaged marks the body as native code. PreserveSig hands the return
    /// value back unchanged, and SuppressUnmanagedCodeSecurity skips the unmanaged-code permission
    /// check on each call.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern int IAcDxDataExchangeProgressArgs_GetNumberRead(IAcDxDataExchangeProgressArgs* p0);
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern int IAcDxDataExchangeProgressArgs_GetNumberInserted(IAcDxDataExchangeProgressArgs* p0);
    /// <summary>
    /// The status crosses as a plain int, and the caller casts its ProgressStatus enum to it.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern void IAcDxDataExchangeProgressArgs_SetStatus(IAcDxDataExchangeProgressArgs* p0, int p1);
    /// <summary>
    /// This accessor returns an untyped IntPtr, unlike the feature accessor, and the caller wraps
    /// it in a connection object.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern IntPtr AcDxDataExchangeFeatureEventArgs_GetConnection(AcDxDataExchangeFeatureEventArgs* p0);
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern AcDxDataExchangeFeature* AcDxDataExchangeFeatureEventArgs_GetFeature(AcDxDataExchangeFeatureEventArgs* p0);
    /// <summary>
    /// The flag arrives as a byte rather than a bool, and the caller counts any non-zero value as
    /// set.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern byte AcDxDataExchangeFeatureToBeEventArgs_GetCancelled(AcDxDataExchangeFeatureToBeEventArgs* p0);
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern byte AcDxDataExchangeFeatureToBeEventArgs_GetHandled(AcDxDataExchangeFeatureToBeEventArgs* p0);
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern void AcDxDataExchangeFeatureToBeEventArgs_SetCancelled(AcDxDataExchangeFeatureToBeEventArgs* p0);
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern void AcDxDataExchangeFeatureToBeEventArgs_SetHandled(AcDxDataExchangeFeatureToBeEventArgs* p0);
}
