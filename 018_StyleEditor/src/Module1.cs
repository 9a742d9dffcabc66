/*
 * Declares native entry points for the style editor's model, string, database, resource and C++
 * runtime code, then adds small managed helpers around them. Most helpers treat a native holder
 * struct as one 64-bit slot read or written through *(long*)h: attach helpers store a pointer
 * without releasing the old one, getters read it back, and release helpers free what the slot
 * points to. Dialog and ribbon requests are forwarded unchanged to the object returned by
 * StyleUIStarter.Instance(). Module load runs through InitializeManagedModule, which counts the
 * module in cwy before calling dvp and undoes that count through OnModuleLoadFailure if loading
 * throws. Unload arrives through OnDomainUnload, registered by RegisterUnloadEvents, which runs
 * the exit callbacks at most once per arming of ExitCallbackGuard.
 */
using System.Runtime.CompilerServices;
using System.Runtime.ConstrainedExecution;
using System.Runtime.InteropServices;
using System.Security;
using System;

internal partial class Module1
{
    /// <summary>
    /// FixedAddressValueType keeps this static at one fixed address for its lifetime, so native
    /// code can hold a pointer to it. The only code shown that touches it is ResetProgressStateA,
    /// which sets it back to NotBegun.
    /// </summary>
    [FixedAddressValueType]
    internal static CrtImplementationDetails.Progress.State ProgressStateA;
    /// <summary>
    /// Pinned static that ResetProgressFlag sets back to false; no other code shown reads or sets
    /// it.
    /// </summary>
    [FixedAddressValueType]
    internal static bool ProgressFlag;
    /// <summary>
    /// Pinned progress state that only ResetProgressStateC touches in the code shown, setting it to
    /// NotBegun.
    /// </summary>
    [FixedAddressValueType]
    internal static CrtImplementationDetails.Progress.State ProgressStateC;
    /// <summary>
    /// Pinned progress state that only ResetProgressStateB touches in the code shown, setting it to
    /// NotBegun.
    /// </summary>
    [FixedAddressValueType]
    internal static CrtImplementationDetails.Progress.State ProgressStateB;
    /// <summary>
    /// One-shot guard for OnDomainUnload. Interlocked.Exchange writes 1 and returns the old value,
    /// so only the first caller that sees 0 runs the exit callbacks. A second unload notification
    /// finds 1 and does nothing until ResetExitCallbackGuard writes 0 again.
    /// </summary>
    [FixedAddressValueType]
    internal static int ExitCallbackGuard;
    /// <summary>
    /// OnDomainUnload does nothing while this is 0, so it acts as the switch that allows the exit
    /// callbacks to run. ResetWsCount sets it to 0; no code shown raises it.
    /// </summary>
    [FixedAddressValueType]
    internal static int ExitCallbackCount;
    /// <summary>
    /// Pinned progress state that only ResetProgressStateD touches in the code shown, setting it to
    /// NotBegun.
    /// </summary>
    [FixedAddressValueType]
    internal static CrtImplementationDetails.Progress.State ProgressStateD;
    /// <summary>
    /// Capacity of the per-domain exit table, counted in entries rather than bytes.
    /// _initatexit_app_domain sets it to 32 for its 256-byte block, because 256 bytes divided by
    /// 8-byte function pointers gives 32 slots.
    /// </summary>
    [FixedAddressValueType]
    internal static ulong __exit_list_size_app_domain;
    /// <summary>
    /// Start of the per-domain exit table. It holds the value returned by _encode_pointer, not the
    /// raw address, so using it as an address requires the matching _decode_pointer.
    /// </summary>
    [FixedAddressValueType]
    internal static unsafe delegate*<void>* __onexitbegin_app_domain;
    /// <summary>
    /// End marker of the per-domain exit table. Right after _initatexit_app_domain it equals
    /// __onexitbegin_app_domain, which marks the table as empty.
    /// </summary>
    [FixedAddressValueType]
    internal static unsafe delegate*<void>* __onexitend_app_domain;
    /// <summary>
    /// Nesting depth for EnterManagedScope and EnsureManagedObject. Each exit lowers it by one, and
    /// dwm runs only when the depth lands exactly on 0. Every enter therefore needs exactly one
    /// matching exit.
    /// </summary>
    [FixedAddressValueType]
    internal static int ManagedLockDepth;
    /// <summary>
    /// Raw GCHandle value that GetManagedObject turns back into a handle. SetManagedObject and
    /// EnterManagedScope set it to null before calling dwk.
    /// </summary>
    [FixedAddressValueType]
    internal static unsafe void* ManagedHandle;

    /// <summary>
    /// These HT_ declarations have no DllImport; MethodImplOptions.Unmanaged marks them as native
    /// implementations, and PreserveSig keeps the native return value as-is. Each takes a target
    /// pointer and a source pointer and returns a pointer of the same type, which is the usual
    /// shape of a C++ copy construction into p0.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern unsafe HT_Image_Format* ConstructImageFormat(HT_Image_Format* p0, HT_Image_Format* p1);
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern unsafe HT_RenderBuffer_Type* ConstructRenderBufferType(HT_RenderBuffer_Type* p0, HT_RenderBuffer_Type* p1);
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern unsafe HT_RenderBuffer_Format* dummy(HT_RenderBuffer_Format* p0, HT_RenderBuffer_Format* p1);
    /// <summary>
    /// Takes one pointer only, so it initializes the palette at p0 in place and returns nothing.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern unsafe void ConstructPalette(HT_Palette* p0);
    /// <summary>
    /// Takes destination and source palettes in the same order as the constructors above it and
    /// returns the destination type.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern unsafe HT_Palette* MovePalette(HT_Palette* p0, HT_Palette* p1);
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern unsafe HT_Camera_Projection* ConstructCameraProjection(HT_Camera_Projection* p0, HT_Camera_Projection* p1);
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern unsafe HT_Font_Type* ConstructFontType(HT_Font_Type* p0, HT_Font_Type* p1);
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern unsafe HT_Font_Flags* ConstructFontFlags(HT_Font_Flags* p0, HT_Font_Flags* p1);
    /// <summary>
    /// From here on most imports name a C++ decorated symbol as EntryPoint, so the binding is by
    /// exact mangled name. For member functions the first pointer parameter is the object the call
    /// acts on. SetLastError=true makes the runtime capture the thread's last Win32 error after
    /// each call.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??1SymbolDefinitionResource@MapWizardAPI@@UEAA@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void DestroySymbolDefinitionResource(SymbolDefinitionResource* p0);
    /// <summary>
    /// Runs the native constructor on the memory at p0 and returns that same pointer. Paired in
    /// this module with DeleteCriticalSectionLock, which deletes the critical section stored at the
    /// start of the object.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??0CComCriticalSection@ATL@@QEAA@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe ATL.fk* ConstructCriticalSection(ATL.fk* p0);
    /// <summary>
    /// Two overloads share this name; both construct into the std.gi object at p0. This one takes a
    /// char-sized pointer as the source and the next takes another std.gi.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??$?0V?$allocator@G@std@@@?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@QEAA@$$QEAV01@@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe std.gi* ConstructNativeString(std.gi* p0, sbyte* p1);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??4?$_Node_alloc@$0A@@std@@QEAAAEAU01@$$QEAU01@@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe std.gi* ConstructNativeString(std.gi* p0, std.gi* p1);
    /// <summary>
    /// Takes a std.gi pointer although the bound symbol is a static lock function; it is only
    /// declared here, and no code shown calls it.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?_Lock@_Node_alloc@?$_Node_alloc@$0A@@std@@CAXXZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void LockNativeString(std.gi* p0);
    /// <summary>
    /// GetNativeStringChars and GetNativeStringSize read the character buffer and the length of a
    /// std.gi string. The length is returned as ulong to match the native 64-bit size type.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?c_str@?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@QEBAPEBSXZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe sbyte* GetNativeStringChars(std.gi* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?size@?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@QEBA_KXZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe ulong GetNativeStringSize(std.gi* p0);
    /// <summary>
    /// The std.NativeCopyBlock group wraps a native string of 16-bit characters. Constructors write
    /// into p0 and return it, so the caller supplies the storage. Each object built here must later
    /// be passed once to DestroyString.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??0?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@QEAA@PEBS@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe std.NativeCopyBlock* ConstructString(std.NativeCopyBlock* p0, char* p1);
    /// <summary>
    /// Builds the string at p0 from the one at p1 by the rvalue-reference constructor, so p1 must
    /// not be relied on to keep its content afterward.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??0?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@QEAA@$$QEAV01@@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe std.NativeCopyBlock* ConstructString(std.NativeCopyBlock* p0, std.NativeCopyBlock* p1);
    /// <summary>
    /// Runs the string destructor only; the storage is not freed. DestroyStringElement and
    /// DestroyStringAt call it alone, while DeleteString also frees the storage when bit 0 of its
    /// flag is set.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??1?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@QEAA@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void DestroyString(std.NativeCopyBlock* p0);
    /// <summary>
    /// Assignment overloads return p0 so calls can be chained the way C++ operator= allows. This
    /// one takes another string and the next takes a null-terminated char pointer.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??4?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@QEAAAEAV01@$$QEAV01@@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe std.NativeCopyBlock* AssignString(std.NativeCopyBlock* p0, std.NativeCopyBlock* p1);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??4?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@QEAAAEAV01@PEBS@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe std.NativeCopyBlock* AssignString(std.NativeCopyBlock* p0, char* p1);
    /// <summary>
    /// ReplaceString and ReplaceStringRange forward their position and count arguments unchanged;
    /// no bounds are checked on the managed side before the call.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?replace@?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@QEAAAEAV12@_KPEBS@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe std.NativeCopyBlock* ReplaceString(std.NativeCopyBlock* p0, ulong p1, char* p2);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?replace@?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@QEAAAEAV12@_K0AEBV12@@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe std.NativeCopyBlock* ReplaceStringRange(std.NativeCopyBlock* p0, ulong p1, ulong p2, std.NativeCopyBlock* p3);
    /// <summary>
    /// Returns a writable pointer into the string's buffer. The pointer is only valid until the
    /// string at p0 is changed or destroyed.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?data@?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@QEAAPEASXZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe char* GetStringData(std.NativeCopyBlock* p0, ulong p1);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?c_str@?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@QEBAPEBSXZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe char* GetStringChars(std.NativeCopyBlock* p0);
    /// <summary>
    /// The return is marshalled as U1, a single byte, to match the one-byte native bool; a default
    /// four-byte bool would read garbage in the upper bytes.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?empty@?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@QEBA_NXZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [return: MarshalAs(UnmanagedType.U1)]
    public static extern unsafe bool IsStringEmpty(std.NativeCopyBlock* p0);
    /// <summary>
    /// Both compare overloads return the native int result widened to ulong. Callers testing the
    /// sign must cast back to int, since a negative result shows up as a large ulong.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?compare@?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@QEBAH_K00PEBS1@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe ulong CompareStrings(std.NativeCopyBlock* p0, std.NativeCopyBlock* p1, ulong p2);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?compare@?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@QEBAH_K00G@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe ulong CompareStringChar(std.NativeCopyBlock* p0, [MarshalAs(UnmanagedType.U2)] char p1, ulong p2);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?assign@?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@QEAAAEAV12@AEBV12@_K1@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe std.NativeCopyBlock* AssignStringRange(std.NativeCopyBlock* p0, std.NativeCopyBlock* p1, ulong p2, ulong p3);
    /// <summary>
    /// The MdfModel accessors come in count and get-by-index pairs (line styles, feature type
    /// styles, scale ranges, parameters, symbol instances). A caller asks for the count and then
    /// walks indexes from 0 up to count minus one.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?getNumLineStyles@LineStyleDefinition@MdfModel@@QEBAHXZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe int GetLineStyleCount(MdfModel.jv* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?getLineStyle@LineStyleDefinition@MdfModel@@QEAAPEAVRule@2@H@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe MdfModel.Rule* GetLineStyle(MdfModel.jv* p0, int p1);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?getNumFeatureTypeStyles@FeatureTypeStyleCollection@MdfModel@@QEBAHXZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe int GetFeatureTypeStyleCount(MdfModel.jw* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?getFeatureTypeStyle@FeatureTypeStyleCollection@MdfModel@@QEAAPEAVFeatureTypeStyle@2@H@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe MdfModel.FeatureTypeStyle* GetFeatureTypeStyle(MdfModel.jw* p0, int p1);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?getNumVectorScaleRanges@VectorStyleDefinition@MdfModel@@QEBAHXZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe int GetVectorScaleRangeCount(MdfModel.jx* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?getVectorScaleRange@VectorStyleDefinition@MdfModel@@QEAAPEAVVectorScaleRange@2@H@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe MdfModel.VectorScaleRange* GetVectorScaleRange(MdfModel.jx* p0, int p1);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?getNumParameters@ForegroundMarkSymbol@MdfModel@@QEBAHXZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe int GetForegroundParameterCount(MdfModel.jy* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?getParameter@ForegroundMarkSymbol@MdfModel@@QEAAPEAVParameter@2@H@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe MdfModel.Parameter* GetForegroundParameter(MdfModel.jy* p0, int p1);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?getNumParameters@ScalableMarkSymbol@MdfModel@@QEBAHXZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe int GetScalableParameterCount(MdfModel.jz* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?getParameter@ScalableMarkSymbol@MdfModel@@QEAAPEAVParameter@2@H@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe MdfModel.SimpleSymbol* GetScalableSymbol(MdfModel.jz* p0, int p1);
    /// <summary>
    /// Native release for filter objects. ReleaseFilterHandle reaches it after casting an HT_Filter
    /// pointer to lh.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern unsafe void ReleaseFilter(lh* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?getNumSymbolInstances@CompositeSymbolization@MdfModel@@QEBAHXZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe int GetSymbolInstanceCount(MdfModel.qt* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?getSymbolInstance@CompositeSymbolization@MdfModel@@QEAAPEAVSymbolInstance@2@H@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe MdfModel.SymbolInstance* GetSymbolInstance(MdfModel.qt* p0, int p1);
    /// <summary>
    /// The symbol stream imports are built around MgSymbolInputStream: construct it over a byte
    /// source, obtain its reader, then close it.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??0MgSymbolInputStream@@QEAA@PEAVMgByteSource@@@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe rf* ConstructSymbolInputStream(rf* p0, MgByteSource* p1);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?Close@MgSymbolInputStream@@QEAAXXZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void CloseSymbolInputStream(rf* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?GetReader@MgSymbolInputStream@@QEAAPEAVMgByteReader@@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe rg* GetSymbolInputReader(rf* p0);
    /// <summary>
    /// CreateGeometry, FinalizeGeometry and GetGeometryReader act on the geometry object held at
    /// p0; the reader passed to CreateGeometry is the input it is built from.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?__CreateNative@MgAbstractGeometry@@KAPEAV1@PEAVMgByteReader@@@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe rh* CreateGeometry(rh* p0, MgByteReader* p1);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?OnFinalize@MgAbstractGeometry@@MEAAXXZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void FinalizeGeometry(rh* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?GetReader@MgAbstractGeometry@@MEBAPEAVMgByteReader@@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe MgByteReader* GetGeometryReader(rh* p0);
    /// <summary>
    /// The resource command group constructs a command into p0, reads or replaces its identifier,
    /// and destroys it. SetCommandIdentifier returns a resource identifier pointer.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??0MgResourceCommand@@QEAA@PEAVMgResourceService@@@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe rk* ConstructResourceCommand(rk* p0, MgResourceIdentifier* p1);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??1MgResourceCommand@@MEAA@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void DestroyResourceCommand(rk* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?GetIdentifier@MgResourceCommand@@QEBAPEAVMgResourceIdentifier@@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe MgResourceIdentifier* GetCommandIdentifier(rk* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?SetIdentifier@MgResourceCommand@@QEAAPEAVMgResourceIdentifier@@PEAV2@@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe MgResourceIdentifier* SetCommandIdentifier(rk* p0, MgResourceIdentifier* p1);
    /// <summary>
    /// Copy constructor for a native iterator; the result is written to p0 and returned, with p1 as
    /// the source.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??0?$reverse_iterator@V?$_Deque_iterator@V?$_List_const_iterator@V?$_List_val@U?$_List_simple_types@PEAVSymbolDefinition@MdfModel@@@std@@@std@@AEAPEAVSymbolDefinition@MdfModel@@PEAV3@AEAH@std@@QEAA@$$QEAV?$_Deque_const_iterator@V?$_List_const_iterator@V?$_List_val@U?$_List_simple_types@PEAVSymbolDefinition@MdfModel@@@std@@@std@@AEBPEAVSymbolDefinition@MdfModel@@PEBV3@AEBH@std@@@std@@@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe std.NativeValueRecord* CopySymbolIterator(std.NativeValueRecord* p0, std.NativeValueRecord* p1);
    /// <summary>
    /// Native release for cutting planes, reached from ReleaseCuttingPlaneHandle.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern unsafe void ReleaseCuttingPlane(ls* p0);
    /// <summary>
    /// The parameter setters take a native string by reference, so the managed caller must keep
    /// that string alive and unchanged for the duration of the call.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?setName@Parameter@MdfModel@@QEAAXAEBV?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void SetParameterName(MdfModel.Parameter* p0, std.NativeCopyBlock* p1);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?setValue@Parameter@MdfModel@@QEAAXAEBV?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void SetParameterValue(MdfModel.Parameter* p0, std.NativeCopyBlock* p1);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?getName@Parameter@MdfModel@@QEAAAEBV?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe std.NativeCopyBlock* GetParameterName(MdfModel.Parameter* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?getSimpleSymbol@SimpleSymbolDefinition@MdfModel@@QEAAPEAVSimpleSymbol@2@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe MdfModel.jy* GetSimpleSymbolMark(MdfModel.SimpleSymbolDefinition* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?getSymbolDefinition@SimpleSymbol@MdfModel@@QEAAPEAVSymbolDefinition@2@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe MdfModel.SimpleSymbolDefinition* GetSimpleSymbolDefinition(MdfModel.SimpleSymbol* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?getSymbols@CompoundSymbolDefinition@MdfModel@@QEAAPEAVCompositeSymbolization@2@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe MdfModel.jz* GetCompoundSymbols(MdfModel.CompoundSymbolDefinition* p0);
    /// <summary>
    /// The MdfParser entry points work on a SAX2Parser built by ConstructParser and torn down by
    /// DestroyParser. ParseBuffer and ParseWideBuffer feed it text, and functions such as
    /// ParseSymbolDefinition, ParseVectorLayer and ParseLayer take the resulting model object from
    /// it.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?getSymbol@MdfParser@@YAPEAVSymbolDefinition@MdfModel@@AEAVSAX2Parser@1@@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe MdfModel.SymbolDefinition* ParseSymbolDefinition(MdfParser.SAX2Parser* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?getSymbolDefinition@SymbolInstance@MdfModel@@QEAAPEAVSymbolDefinition@2@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe MdfModel.SymbolDefinition* GetInstanceSymbolDefinition(MdfModel.SymbolInstance* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?getSymbolName@SymbolInstance@MdfModel@@QEAAABV?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe std.NativeCopyBlock* GetInstanceSymbolName(MdfModel.SymbolInstance* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?getComposite@CompositeRule@MdfModel@@QEAAPEAVCompositeSymbolization@2@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe MdfModel.qt* GetCompositeSymbols(MdfModel.CompositeSymbolization* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?getParent@Rule@MdfModel@@QEAAPEAVFeatureTypeStyle@2@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe MdfModel.CompositeSymbolization* GetCompositeSymbolization(MdfModel.CompositeRule* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?getLineStyleDefinition@FeatureTypeStyle@MdfModel@@QEAAPEAVLineStyleDefinition@2@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe MdfModel.jv* GetLineStyleDefinition(MdfModel.FeatureTypeStyle* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?getStyle@VectorScaleRange@MdfModel@@QEAAPEAVVectorStyleDefinition@2@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe MdfModel.jw* GetScaleRangeStyle(MdfModel.VectorScaleRange* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?getVectorStyleDefinition@VectorLayerDefinition@MdfModel@@QEAAPEAVVectorStyleDefinition@2@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe MdfModel.jx* GetVectorStyleDefinition(MdfModel.VectorLayerDefinition* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?getLayer@MdfParser@@YAPEAVVectorLayerDefinition@MdfModel@@AEAVSAX2Parser@1@@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe MdfModel.VectorLayerDefinition* ParseVectorLayer(MdfParser.SAX2Parser* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?parse@SAX2Parser@MdfParser@@QEAAXPEBD@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void ParseBuffer(MdfParser.SAX2Parser* p0, sbyte* p1);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?getSymbolDefinition@SymbolDefinitionResource@MapWizardAPI@@QEBAPEAVSymbolDefinition@MdfModel@@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe MdfModel.SymbolDefinition* GetResourceSymbolDefinition(SymbolDefinitionResource* p0);
    /// <summary>
    /// Receives the resource through a double pointer. GetMapResourceAddress returns the slot
    /// address of an rp holder, so the native side can write the resource straight into it.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?getPatternDefinition@ResourceManager@ResourceManagement@@QEAA?AW4special_pattern_codes@1@PEAPEAVMapResource@1@AEBV?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe int GetPatternDefinition(ResourceManagement.ResourceManager* p0, ResourceManagement.rq** p1, std.NativeCopyBlock* p2);
    /// <summary>
    /// Creates a converter from a wide string, the host services object and a double, and returns a
    /// pointer of type std.iq.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?INidsIsittSttritrr@@YAPEAVPatternConverter@@PEB_WPEAVAcDbHostApplicationServices@@N@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe std.iq* CreatePatternConverter(char* p0, AcDbHostApplicationServices* p1, double p2);
    /// <summary>
    /// The PatternConverter imports work on an existing converter object at p0;
    /// DestroyPatternConverterData and DestroyPatternConverter release its parts.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?returnStorage@PatternConverter@@IEAA?AV?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@AEAY07Y06G@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe MdfModel.SymbolDefinition* ConvertPattern(PatternConverter* p0, std.NativeCopyBlock* p1);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?patD@PatternConverter@@UEAAXXZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void DestroyPatternConverterData(PatternConverter* p0, std.kj* p1);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void DestroyPatternConverter(PatternConverter* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??4PatternConverter@@QEAAAEAV0@AEBV0@@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe PatternConverter* AssignPatternConverter(PatternConverter* p0, std.NativeCopyBlock* p1);
    /// <summary>
    /// The operator+ style imports (ConcatStrings, JoinStrings) write their result into the string
    /// at p0, which the caller provides as return storage. The same pointer is returned, and the
    /// caller must destroy that result string.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?returnTempRef@PatternConverter@@QEAA?AV?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@AEAY07Y06GV34@@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe std.NativeCopyBlock* ConcatStrings(std.NativeCopyBlock* p0, std.NativeCopyBlock* p1, std.NativeCopyBlock* p2);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?setSymbolDefinition@MdfParser@@YAXPEAVMdfRootObject@MdfModel@@AEBV?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void SetSymbolDefinition(MdfModel.MdfRootObject* p0, std.NativeCopyBlock* p1);
    /// <summary>
    /// Passes the two doubles by pointer, so the callee can both read and write them.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?getBlock@BlockConverter@@IEAAPEAVSymbolDefinition@MdfModel@@AEBV?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@NN@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe MdfModel.SymbolDefinition* ConvertBlock(BlockConverter* p0, std.NativeCopyBlock* p1, double* p2, double* p3);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?blkD@BlockConverter@@UEAAXXZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe int DestroyBlockConverterData(BlockConverter* p0, std.kj* p1);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void DestroyBlockConverter(BlockConverter* p0);
    /// <summary>
    /// Constructs a block converter at p0 from a database pointer and a one-byte bool.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??0BlockConverter@@QEAA@PEAVAcDbDatabase@@_NAEAVservice_lib@@@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe BlockConverter* ConstructBlockConverter(BlockConverter* p0, AcDbDatabase* p1, [MarshalAs(UnmanagedType.U1)] bool p2);
    /// <summary>
    /// Passes the bool as U1 for the same one-byte reason as IsStringEmpty.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?getFileToString@@YAHPEAVAcDbDatabase@@PEBD_JPEAD0@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe int GetFileToString(AcDbDatabase* p0, char* p1, int p2, [MarshalAs(UnmanagedType.U1)] bool p3, char* p4);
    /// <summary>
    /// Takes two one-byte bool flags and returns a database pointer.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?open@AcDbDatabase@@QEAAPEAV1@_N0@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe AcDbDatabase* OpenDatabase(AcDbDatabase* p0, [MarshalAs(UnmanagedType.U1)] bool p1, [MarshalAs(UnmanagedType.U1)] bool p2);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??$operator+@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@YA?AV?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@0@PEBSAEBV10@@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe std.NativeCopyBlock* ConcatStrings(std.NativeCopyBlock* p0, char* p1, std.NativeCopyBlock* p2);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??$operator+@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@YA?AV?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@0@AEBV10@PEBS@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe std.NativeCopyBlock* ConcatStrings(std.NativeCopyBlock* p0, std.NativeCopyBlock* p1, char* p2);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??0MapWizardAPI@@UEAA@AEAVMdfRootObject@MdfModel@@AEAVResourceService@...@Bentley@@@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe MdfModel.SymbolDefinition* GetWizardSymbolDefinition(SymbolDefinitionResource* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?getServiceType@IMapResourceService@ResourceManagement@@UEAA?AW4ResourceServiceType@3@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe int GetServiceType(ResourceManagement.IMapResource* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?__unmanagedGet@BSTR@Bentley@@QEBAPEBGXZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe std.NativeCopyBlock* GetSymbolDefinitionText(MdfModel.SymbolDefinition* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??1BSTR@Bentley@@QEAA@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe std.NativeCopyBlock* ReleaseSymbolDefinitionText(MdfModel.SymbolDefinition* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?parseFile@SymbolDefinitionResource@MapWizardAPI@@QEAAABV?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@AEBV45@00AEA_NPEAVSymbolDefinition@MdfModel@@PEAVVersion@5@@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe SymbolDefinitionResource* ParseSymbolDefinitionFile(SymbolDefinitionResource* p0, ResourceManagement.IMapResourceService* p1, std.NativeCopyBlock* p2, std.NativeCopyBlock* p3, std.NativeCopyBlock* p4, [MarshalAs(UnmanagedType.U1)] bool p5, MdfModel.SymbolDefinition* p6, MdfModel.Version* p7);
    /// <summary>
    /// Like GetPatternDefinition, this writes its service through a double pointer and returns an
    /// int status; the string at p2 selects the service.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?getResourceService@ResourceManager@ResourceManagement@@QEAA?AW4ResourceServiceType@1@AEAPEAVIMapResourceService@1@AEBV?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe int GetMapResourceService(ResourceManagement.ResourceManager* p0, ResourceManagement.IMapResourceService** p1, std.NativeCopyBlock* p2);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?getResourceManager@ResourceManagement@@YAPEAVResourceManager@1@PEBG@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe ResourceManagement.ResourceManager* GetResourceManager(char* p0);
    /// <summary>
    /// Writes the details into the string at p1 and returns a string pointer.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?GetDetails@MgException@@QEBAPEBGXZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe std.NativeCopyBlock* GetExceptionDetails(MgException* p0, std.NativeCopyBlock* p1);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?acrxSysRegistry@@YAPEAVAcRxDictionary@@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe AcRxDictionary* acrxSysRegistry();
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?GetReader@MgByteSource@@QEAAPEAVMgByteReader@@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe MgByteReader* GetByteSourceReader(MgByteSource* p0);
    /// <summary>
    /// Wraps p2 bytes starting at p1 in a byte source built at p0. The buffer must stay valid as
    /// long as the byte source reads from it.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??0MgByteSource@@IEAA@PEAEH@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe MgByteSource* ConstructByteSource(MgByteSource* p0, byte* p1, int p2);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?readLayer@MdfParser@@YA?AV?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@AEAVSAX2Parser@1@AEBV45@PEAVLayerDefinition@MdfModel@@PEAVVersion@5@@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe std.gi* ReadLayer(MdfParser.SAX2Parser* p0, std.gi* p1, MdfModel.SymbolDefinition* p2, MdfModel.Version* p3);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void ClearParser(MdfParser.SAX2Parser* p0);
    /// <summary>
    /// Constructs the parser in caller-owned storage at p0. Any parser built here must later go
    /// through DestroyParser exactly once.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??0SAX2Parser@MdfParser@@QEAA@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe MdfParser.SAX2Parser* ConstructParser(MdfParser.SAX2Parser* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??$operator+@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@YA?AV?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@0@ABV10@1@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe std.NativeCopyBlock* JoinStrings(std.NativeCopyBlock* p0, std.NativeCopyBlock* p1, std.NativeCopyBlock* p2);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??4?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@QEAAAEAV01@AEAV01@@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe std.NativeCopyBlock* AssignNativeString(std.NativeCopyBlock* p0, std.gi* p1);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??0?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@QEAA@AEBV01@@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe std.gi* CopyNativeString(std.gi* p0, MgByteReader* p1);
    /// <summary>
    /// Returns a native byte reader built from a service, an identifier, an int and a string.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?GetContent@MgResourceService@@SAPEAVMgByteReader@@PEAV2@PEBGH@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe MgByteReader* GetContent(MgResourceService* p0, MgResourceIdentifier* p1, int p2, std.NativeCopyBlock* p3);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?CreateService@MgServiceManager@@AEAAPEAVMgService@@H@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe MgService* CreateService(int p0);
    /// <summary>
    /// The C++ runtime helper behind dynamic_cast on pointers. For pointer casts it returns null
    /// when the object is not of the requested type, so callers test the result before using it.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="__RTDynamicCast", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void* __RTDynamicCast(void* p0, int p1, void* p2, void* p3, int p4);
    /// <summary>
    /// Constructs an identifier at p0 from a native string.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??0MgResourceIdentifier@@QEAA@PEB_W@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe MgResourceIdentifier* ConstructResourceIdentifier(MgResourceIdentifier* p0, std.NativeCopyBlock* p1);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?handleFromObjectId@AcDbDatabase@@QEBAHAEBVAcDbObjectId@@@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe int HandleFromObjectId(AcDbDatabase* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?applyStylizationOffsetX@AcMapProject@@QEBANXZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe double GetStylizationOffsetX(AcMapProject* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?AcMapGetSession@@YAPEAVAcMapSession@@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe AcMapSession* AcMapGetSession();
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?acdbHostApplicationServices@@YAPEAVAcDbHostApplicationServices@@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe AcDbHostApplicationServices* acdbHostApplicationServices();
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?EISiIISdtt@@YAHHHPEAN@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe int QueryUnitFactor(int p0, int p1, double* p2);
    /// <summary>
    /// ConstructVersion initializes the version object at p0, and SetVersion then stores its three
    /// int parts and returns the same object.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??0Version@MdfModel@@QEAA@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void ConstructVersion(MdfModel.Version* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?setVersion@Version@MdfModel@@QEAAAEAV12@HHH@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe MdfModel.Version* SetVersion(MdfModel.Version* p0, int p1, int p2, int p3);
    /// <summary>
    /// Destructor only; callers free the memory afterward. ReleaseResource, ReleaseRegistryEntry
    /// and DeleteRegistryEntry each pair it with delete.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??1GiscLib@@UEAA@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void DestroyRegistryEntry(RegistryEntry* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe FdoStringP* AssignFdoString(FdoStringP* p0, FdoStringP* p1);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void DestroyFdoString(FdoStringP* p0);
    /// <summary>
    /// AllocateMemory forwards to NativeAlloc and FreeMemory forwards to NativeFree, so memory
    /// taken through one helper is given back through the other.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??3@YAXPEAX@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void NativeFree(void* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??_U@YAPEAX_K@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void* NativeAlloc(ulong p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?_invalid_parameter_noinfo@@YAXXZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void _invalid_parameter_noinfo();
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??_V@YAXPEAX@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void* NativeArrayNew(ulong p0);
    /// <summary>
    /// Exception construction and destruction follow the same in-place pattern as the string
    /// imports: they construct into p0 and return it.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??0exception@@QEAA@AEBV0@@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe std.exception* ConstructException(std.exception* p0, std.exception* p1);
    /// <summary>
    /// The C++ throw primitive: it raises the object at p0 described by the throw info at p1 and
    /// does not return.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="__CxxThrowException", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void _CxxThrowException(void* p0, _s__ThrowInfo* p1);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??0exception@@QEAA@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe std.exception* ConstructException(std.exception* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??1exception@@UEAA@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void DestroyException(std.exception* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??0exception@@QEAA@AEBQEBDH@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe std.exception* ConstructException(std.exception* p0, sbyte** p1);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??2@YAPEAX_K@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void* @new(ulong p0);
    /// <summary>
    /// Returns an HRESULT; CopyVariant passes it back unchanged.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("oleaut32.dll", SetLastError=true, CallingConvention=CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe int VariantCopy(tagVARIANT* p0, tagVARIANT* p1);
    /// <summary>
    /// These are C++ exception-handling support routines; they are declared here and no code shown
    /// calls them.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="__CxxUnregisterExceptionObject", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void __CxxUnregisterExceptionObject(void* p0, int p1);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="__CxxQueryExceptionSize", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern int __CxxQueryExceptionSize();
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="__CxxDetectRethrow", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe int __CxxDetectRethrow(void* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="__CxxRegisterExceptionObject", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe int __CxxRegisterExceptionObject(void* p0, void* p1);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="__CxxExceptionFilter", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe int __CxxExceptionFilter(void* p0, void* p1, int p2, void* p3);
    /// <summary>
    /// Used together by CopyBstr: SysStringByteLen reads the byte length of an existing BSTR, and
    /// SysAllocStringByteLen allocates a new BSTR holding that many bytes copied from the source.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="SysAllocStringByteLen", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe char* SysAllocStringByteLen(sbyte* p0, uint p1);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("oleaut32.dll", SetLastError=true, CallingConvention=CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe uint SysStringByteLen(char* p0);
    /// <summary>
    /// The Afx throw helpers raise native exceptions and do not return. ThrowOleError,
    /// AfxCrtErrorCheck and CheckedMemcpy rely on this to stop the current path.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?AfxThrowOleException@@YAXJ@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void AfxThrowOleException(int p0);
    /// <summary>
    /// Standard conversion from wide characters to a multibyte code page; it is declared here and
    /// no code shown calls it.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("kernel32.dll", SetLastError=true, CallingConvention=CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe int WideCharToMultiByte(uint p0, uint p1, char* p2, int p3, sbyte* p4, int p5, sbyte* p6, int* p7);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?AfxThrowMemoryException@@YAXXZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void AfxThrowMemoryException();
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??1FtlVector@Ncsg@csi@@QEAA@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void DestroyVector(void* p0);
    /// <summary>
    /// Called with one pointer by the release helpers to free blocks obtained from the native
    /// allocator.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??3@YAXPEAX_K@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void delete(void* p0);
    /// <summary>
    /// Case-insensitive compare of two null-terminated wide strings; it returns a negative, zero or
    /// positive int.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="_wcsicmp", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe int _wcsicmp(char* p0, char* p1);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?data@?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@QEAAPEASXZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe ulong GetNativeStringLength(std.gi* p0);
    /// <summary>
    /// Evaluates the element at p1 with two doubles and an int, filling the bounds at p5.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?evaluateElement@AcMapFeatureSymbolManager@@UEAAH_JNNHAEBSAEBURS_Bounds@@@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe int EvaluateElement(AcMapFeatureSymbolManager* p0, int p1, double p2, double p3, int p4, RS_Bounds* p5);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??0AcMapFeatureSymbolManager@@QEAA@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe AcMapFeatureSymbolManager* CreateFeatureSymbolManager();
    /// <summary>
    /// The bitmap renderer imports set a palette path, draw an image buffer, and construct a
    /// renderer at p0.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?setPalettePath@AcMapBitmapRenderer@@QEAAXAEBV?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void SetPalettePath(AcMapBitmapRenderer* p0, std.NativeCopyBlock* p1);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?DrawImageBuffer@AcMapBitmapRenderer@@UEAAXHHPEAX@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void DrawImageBuffer(AcMapBitmapRenderer* p0, int p1, int p2, void* p3);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??0AcMapBitmapRenderer@@QEAA@PEBD@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe AcMapBitmapRenderer* ConstructBitmapRenderer(AcMapBitmapRenderer* p0);
    /// <summary>
    /// Writes the reader's contents into the std.gi at p0 and returns it.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?GetContents@MgByteReader@@QEAA?AU?$auto_ptr@V?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@@std@@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe std.gi* GetReaderContents(std.gi* p0, MgByteReader* p1);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void ResetParser(MdfParser.SAX2Parser* p0);
    /// <summary>
    /// Passes the buffer together with its length, unlike ParseBuffer, which takes only a pointer.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?parse@SAX2Parser@MdfParser@@QEAAXPEB_W_K@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void ParseWideBuffer(MdfParser.SAX2Parser* p0, sbyte* p1, ulong p2);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??1SAX2Parser@MdfParser@@QEAA@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void DestroyParser(MdfParser.SAX2Parser* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?GetResourceContent@MgResourceService@@SAPEAVMgByteReader@@PEAV2@PEAVMgResourceIdentifier@@@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe MgByteReader* GetResourceContent(MgResourceService* p0, MgResourceIdentifier* p1);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?setNameOfLinkTemplate@LayerDefinition@MdfModel@@QEAAXAEBV?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void SetLinkTemplateName(MdfModel.LayerDefinition* p0, std.NativeCopyBlock* p1);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?getNameOfLinkTemplate@LayerDefinition@MdfModel@@QEAA?AV?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe std.NativeCopyBlock* GetLinkTemplateName(MdfModel.LayerDefinition* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??$?0GU?$char_traits@G@std@@V?$allocator@G@2@@?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@QEAA@$$QEAV01@@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe std.NativeCopyBlock* ConstructString(std.NativeCopyBlock* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?compare@?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@QEBAHPEBS@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe int CompareStringText(std.NativeCopyBlock* p0, char* p1);
    /// <summary>
    /// The generic object-open entry. OpenDMElement calls it with the class from GetElementClass so
    /// the open is checked against that class.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?internalCheckSubentOrEntGet@AcDbDatabase@@AEAAHPEAPEAVAcDbObject@@VAcDbObjectId@@HPEAVAcRxClass@@_N@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe int OpenObject(AcDbObject** p0, AcDbObjectId p1, int p2, AcRxClass* p3, [MarshalAs(UnmanagedType.U1)] bool p4);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?isKindOfEx@AcDbObject@@UEBAHPEBVAcRxClass@@@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe int IsKindOf(AcDbObject* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?objectId@AcDbObject@@QEBA?AVAcDbObjectId@@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe AcDbObjectId* GetObjectId(AcDbObject* p0, AcDbObjectId* p1);
    /// <summary>
    /// Allocation entries used through raw pointers; any memory from calloc or _recalloc is
    /// returned through free.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void* calloc(ulong p0, ulong p1);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void* _recalloc(void* p0, ulong p1, ulong p2);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?getTMSTENCODie@AcDbDatabase@@QEAANNH@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe double GetScaledValue(AcDbDatabase* p0, double p1, int p2);
    /// <summary>
    /// The GWSQualifiedName imports read its name, owner and text forms as wide-character pointers,
    /// or copy one qualified name into another.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?GetName@GWSQualifiedName@@QEBA_WXZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe char* GetQualifiedName(GWSQualifiedName* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?GetOwner@GWSQualifiedName@@QEBA_WXZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe char* GetQualifiedOwner(GWSQualifiedName* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?ToCollectionString@GWSQualifiedName@@QEBA_WXZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe char* ToCollectionString(GWSQualifiedName* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?ToString@GWSQualifiedName@@QEBA_WXZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void QualifiedNameToString(GWSQualifiedName* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??4GWSQualifiedName@@QEAAAEAV0@AEBV0@@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe GWSQualifiedName* AssignQualifiedName(GWSQualifiedName* p0, GWSQualifiedName* p1);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?GetFunctionCollection@RS_FeatureReader@@UEAAPEAVFdoExpressionEngineFunctionCollection@@AEAVRenderer@@@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe FdoExpressionEngineFunctionCollection* GetFunctionCollection(Renderer* p0, RS_FeatureReader* p1);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?_onLayerResourceChanged@DMScaleFactorReactor@AcMapDMScaleFactor@@QEAAXXZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void OnLayerResourceChanged(AcMapDMScaleFactor.DMScaleFactorReactor* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?cancel@DMScaleFactorReactor@AcMapDMScaleFactor@@UEAAXXZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void CancelScaleFactorReactor(AcMapDMScaleFactor.DMScaleFactorReactor* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?grid@AcMapDMGisGridElement@@QEAAPEAVGisGrid@@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe GisGrid* GetGrid(AcMapDMGisGridElement* p0);
    /// <summary>
    /// Takes three one-byte bools, each marshalled as U1.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?RenderTheme@StyleExtension@Ac_StyleExt@@QEAAHAEAVAcDbObjectId@@PEBVLayerDefinition@MdfModel@@_N3PEAD@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe int RenderTheme(AcDbObjectId* p0, MdfModel.LayerDefinition* p1, [MarshalAs(UnmanagedType.U1)] bool p2, [MarshalAs(UnmanagedType.U1)] bool p3, [MarshalAs(UnmanagedType.U1)] bool p4);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?busyScope@AcAxDocLock@@UEAAXW4ProgressState@79@@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void BusyScope(AcAxDocLock* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??1AcAxDocLock@@UEAA@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe AcAxDocLock* DestroyDocLock(AcAxDocLock* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?Get@Handle@Database@Autodesk@@QEBA_WXZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe char* GetHandleString(AcDbObjectId p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?readLayer@MdfParser@@YA?AV?$basic_string@GU?$char_traits@G@std@@V?$allocator@G@2@@std@@AEAVSAX2Parser@1@AEBV45@PEAVLayerDefinition@MdfModel@@PEAVVersion@5@@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe std.gi* ReadLayer(MdfParser.SAX2Parser* p0, std.gi* p1, MdfModel.LayerDefinition* p2, MdfModel.Version* p3);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?getLayer@MdfParser@@YAPEAVLayerDefinition@MdfModel@@AEAVSAX2Parser@1@@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe MdfModel.LayerDefinition* ParseLayer(MdfParser.SAX2Parser* p0);
    /// <summary>
    /// Each getter returns an AcRxClass pointer. GetElementClass feeds OpenDMElement's type check.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??BAcRxObject@@SAPEAVAcRxClass@@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe AcRxClass* GetObjectClass();
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??BMgDwfTransaction@@SAPEAVAcRxClass@@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe AcRxClass* GetTransactionClass();
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??BAcMapProject@@SAPEAVAcRxClass@@XZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe AcRxClass* GetElementClass();
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe int lstrlenA(sbyte* p0);
    /// <summary>
    /// Called by DeleteCriticalSectionLock on the start of a CComCriticalSection.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void DeleteCriticalSection(_RTL_CRITICAL_SECTION* p0);
    /// <summary>
    /// Read by ThrowLastWin32Error. Nothing may run between the failing call and this read, or the
    /// value may be overwritten.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("kernel32.dll", SetLastError=true, CallingConvention=CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern uint GetLastError();
    /// <summary>
    /// MoveHandle calls this on the handle it replaces; its result is not checked.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("kernel32.dll", SetLastError=true, CallingConvention=CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe int CloseHandle(void* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe int MultiByteToWideChar(uint p0, uint p1, sbyte* p2, int p3, char* p4, int p5);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="?AfxThrowInvalidArgException@@YAXXZ", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void AfxThrowInvalidArgException();
    /// <summary>
    /// FreeIfNotFixedBuffer and FreeIfNotFixedBufferW use this to release buffers that did not fit
    /// in a fixed stack buffer.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void free(void* p0);
    /// <summary>
    /// CheckedMemcpy wraps it and turns its error codes into exceptions.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe int memcpy_s(void* p0, ulong p1, void* p2, ulong p3);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe int lstrlenW(char* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe char* wcsstr(char* p0, char* p1);
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern unsafe void* _getFiberPtrId();
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void _amsg_exit(int p0);
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern void __security_init_cookie();
    [SuppressUnmanagedCodeSecurity]
    [DllImport("kernel32.dll", SetLastError=true, CallingConvention=CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void Sleep(uint p0);
    /// <summary>
    /// The runtime support imports raise load failures with the message taken from the
    /// language-support handle. RegisterModuleUninitializer is how RegisterUnloadEvents hooks
    /// OnDomainUnload to domain teardown.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("vcruntime140.dll", SetLastError=true, CallingConvention=CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void ThrowModuleLoadException(string p0, System.Exception p1);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("vcruntime140.dll", SetLastError=true, CallingConvention=CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void ThrowModuleLoadException(string p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("vcruntime140.dll", SetLastError=true, CallingConvention=CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void ThrowModuleLoadError();
    [SuppressUnmanagedCodeSecurity]
    [DllImport("vcruntime140.dll", SetLastError=true, CallingConvention=CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void ThrowNestedModuleLoadException(System.Exception p0, System.Exception p1);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("vcruntime140.dll", SetLastError=true, CallingConvention=CallingConvention.Cdecl)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void RegisterModuleUninitializer(System.EventHandler p0);
    /// <summary>
    /// ShutdownManagedModule calls this only when cxg is set, then clears cxg, so it runs at most
    /// once per set.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void _cexit();
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="__FrameUnwindFilter", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe int __FrameUnwindFilter(_EXCEPTION_POINTERS* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void terminate();
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="??_Gfacet@locale@std@@UEAAPEAXI@Z", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe std.locale.facet* DeleteFacet(std.locale.facet* p0);
    /// <summary>
    /// _Fac_tidy_m takes this lock before walking the facet list and releases it with UnlockMutex
    /// in a finally block.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="_Mtxlock", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void LockMutex(int p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="_Mtxunlock", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void UnlockMutex(int p0);
    /// <summary>
    /// _AtModuleExit_m calls this when registering an exit function fails.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void abort();
    /// <summary>
    /// _initatexit_m and _initatexit_app_domain store table addresses only in the form returned by
    /// _encode_pointer.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void* _encode_pointer(void* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void* _decode_pointer(void* p0);
    [SuppressUnmanagedCodeSecurity]
    [DllImport("", EntryPoint="", CallingConvention=CallingConvention.Cdecl, SetLastError=true)]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern unsafe void* _encoded_null();
    /// <summary>
    /// Placement form of new: it ignores the size and returns _Where, so no memory is allocated and
    /// the object lives in storage the caller already owns.
    /// </summary>
    internal static unsafe void* @new(ulong __unnamed000, void* _Where)
    {
        return _Where;
    }
    internal static unsafe void delete(void* h, void* p)
    {
    }
    /// <summary>
    /// Maps one HRESULT value to the memory exception and sends every other value, success codes
    /// included, to AfxThrowOleException. Because the Afx helpers do not return, the memory case
    /// never reaches the OLE throw.
    /// </summary>
    internal static void ThrowOleError(int hr)
    {
        if ((hr == -2147024882))
        {
            AfxThrowMemoryException();
        }
        AfxThrowOleException(hr);
    }
    /// <summary>
    /// Reads the BSTR pointer stored in the first slot of the CComBSTR. A null slot returns null
    /// without allocating. Otherwise a new BSTR is allocated with the same byte length and
    /// contents, and the caller owns that copy.
    /// </summary>
    internal static unsafe char* CopyBstr(ATL.CComBSTR* h)
    {
        ulong p = ((ulong)((*(long*)h)));
        if ((p == 0ul))
        {
            return ((char*)(0L));
        }
        if ((p != 0ul))
        {
            return SysAllocStringByteLen(((sbyte*)(((*(long*)h)))), SysStringByteLen(((char*)(p))));
        }
        return SysAllocStringByteLen(((sbyte*)(0L)), 0u);
    }
    /// <summary>
    /// True only when the stored BSTR pointer is 0; an allocated BSTR of length zero counts as not
    /// null.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool IsBstrNull(ATL.CComBSTR* h)
    {
        return ((*(long*)h) == 0L);
    }
    /// <summary>
    /// Uses the CComVariant memory directly as a tagVARIANT, which assumes the variant data starts
    /// at offset 0. It returns VariantCopy's HRESULT without throwing, so the caller must check it.
    /// </summary>
    internal static unsafe int CopyVariant(ATL.CComVariant* h, tagVARIANT* pSrc)
    {
        return VariantCopy(((tagVARIANT*)(h)), pSrc);
    }
    /// <summary>
    /// Copies the single 64-bit span value and returns h, so assignments can be chained.
    /// </summary>
    [SpecialName]
    internal static unsafe ATL.CFileTimeSpan* AssignFileTimeSpan(ATL.CFileTimeSpan* h, ATL.CFileTimeSpan* span)
    {
        (*(long*)h) = (*(long*)span);
        return h;
    }
    /// <summary>
    /// Returns 0 and does no work.
    /// </summary>
    internal static int _AfxInitManaged()
    {
        return 0;
    }
    /// <summary>
    /// Returns h without copying anything from dcSrc.
    /// </summary>
    [SpecialName]
    internal static unsafe CDumpContext* AssignDumpContext(CDumpContext* h, CDumpContext* dcSrc)
    {
        return h;
    }
    /// <summary>
    /// Stores the container's address in the first slot; GetAuxContainer reads it back unchanged.
    /// </summary>
    internal static unsafe std._Aux_cont* ConstructAuxCont(std._Aux_cont* h, std._Container_base_aux* _Pcont)
    {
        (*(long*)h) = (long)_Pcont;
        return h;
    }
    internal static unsafe std._Container_base_aux* GetAuxContainer(std._Aux_cont* h)
    {
        return (std._Container_base_aux*)(*(long*)h);
    }
    /// <summary>
    /// Both container-base constructors leave the memory untouched and return h; the copy overload
    /// ignores p.
    /// </summary>
    internal static unsafe std._Container_base_aux* ConstructContainerBase(std._Container_base_aux* h)
    {
        return h;
    }
    [SpecialName]
    internal static unsafe std._Container_base_aux* ConstructContainerBase(std._Container_base_aux* h, std._Container_base_aux* p)
    {
        return h;
    }
    internal static unsafe void DestroyContainerBase(std._Container_base_aux* h)
    {
    }
    /// <summary>
    /// Zeroes the slot so HasContainer reports false until AdoptContainer runs.
    /// </summary>
    internal static unsafe std._Iterator_base_aux* ConstructIteratorBase(std._Iterator_base_aux* h)
    {
        (*(long*)h) = 0L;
        return h;
    }
    /// <summary>
    /// Copies the first slot of the container, not the container's address. IsSameContainer
    /// compares these copied values, so two iterators match when they adopted containers whose
    /// first slots hold the same value, or when both are still zero.
    /// </summary>
    internal static unsafe void AdoptContainer(std._Iterator_base_aux* h, std._Container_base_aux* _Pcont)
    {
        (*(long*)h) = (*(long*)_Pcont);
    }
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool IsSameContainer(std._Iterator_base_aux* h, std._Iterator_base_aux* _Other)
    {
        return ((*(long*)h) == (*(long*)_Other));
    }
    /// <summary>
    /// True once AdoptContainer has stored a nonzero value.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool HasContainer(std._Iterator_base_aux* h)
    {
        return ((*(long*)h) != 0L);
    }
    internal static unsafe void* AllocateMemory(ulong size)
    {
        return NativeAlloc(size);
    }
    /// <summary>
    /// A null pointer is skipped, so freeing null is allowed; any other pointer must have come from
    /// AllocateMemory.
    /// </summary>
    internal static unsafe void FreeMemory(void* p)
    {
        if ((p != null))
        {
            NativeFree(p);
        }
    }
    /// <summary>
    /// Entity color and transparency both copy exactly 4 bytes, the size of their one int value,
    /// and return h.
    /// </summary>
    [SpecialName]
    internal static unsafe AcCmEntityColor* AssignEntityColor(AcCmEntityColor* h, AcCmEntityColor* color)
    {
        (*(int*)h) = (*(int*)color);
        return h;
    }
    internal static unsafe AcCmEntityColor* CopyEntityColor(AcCmEntityColor* h, AcCmEntityColor* color)
    {
        (*(int*)h) = (*(int*)color);
        return h;
    }
    [SpecialName]
    internal static unsafe AcCmTransparency* AssignTransparency(AcCmTransparency* h, AcCmTransparency* other)
    {
        (*(int*)h) = (*(int*)other);
        return h;
    }
    /// <summary>
    /// A zero slot is how IsNullId recognizes a null id.
    /// </summary>
    internal static unsafe AcDbObjectId* ConstructNullId(AcDbObjectId* h)
    {
        (*(long*)h) = 0L;
        return h;
    }
    internal static unsafe AcDbObjectId* CopyObjectId(AcDbObjectId* h, AcDbObjectId* p)
    {
        (*(long*)h) = (*(long*)p);
        return h;
    }
    /// <summary>
    /// Reads the RegistryEntry pointer, runs its destructor, then frees it. The slot is not zeroed,
    /// so the same holder must not be released twice.
    /// </summary>
    internal static unsafe void ReleaseResource(ii* h)
    {
        RegistryEntry* p = ((RegistryEntry*)(*(long*)h));
        if ((p != null))
        {
            DestroyRegistryEntry(p);
            delete(((void*)(p)));
        }
    }
    /// <summary>
    /// Overwrites the slot without releasing what it held; release the old entry through
    /// ReleaseResource first if it is owned.
    /// </summary>
    internal static unsafe ii* AttachResource(ii* h, RegistryEntry* p)
    {
        (*(long*)h) = (long)p;
        return h;
    }
    /// <summary>
    /// GetResourceService and GetResourcePointer read the same slot and only differ in the pointer
    /// type they return.
    /// </summary>
    internal static unsafe MgResourceService* GetResourceService(rn* h)
    {
        return (MgResourceService*)(*(long*)h);
    }
    internal static unsafe ro* GetResourcePointer(rn* h)
    {
        return (ro*)(*(long*)h);
    }
    /// <summary>
    /// Starts the holder at null so it can be passed as an out slot through GetMapResourceAddress.
    /// </summary>
    internal static unsafe ResourceManagement.rp* ConstructResourceHolder(ResourceManagement.rp* h)
    {
        (*(long*)h) = 0L;
        return h;
    }
    internal static unsafe ResourceManagement.rq* GetMapResource(ResourceManagement.rp* h)
    {
        return (ResourceManagement.rq*)(*(long*)h);
    }
    internal static unsafe ResourceManagement.rq* GetMapResourcePointer(ResourceManagement.rp* h)
    {
        return (ResourceManagement.rq*)(*(long*)h);
    }
    /// <summary>
    /// Returns the holder's own address as rq**, since the pointer is its first and only slot.
    /// GetPatternDefinition can then store the resource directly into the holder.
    /// </summary>
    internal static unsafe ResourceManagement.rq** GetMapResourceAddress(ResourceManagement.rp* h)
    {
        return ((ResourceManagement.rq**)(h));
    }
    /// <summary>
    /// The layer holder stores the VectorLayerDefinition pointer as given; both getters return it
    /// unchanged.
    /// </summary>
    internal static unsafe std.rr* ConstructLayerHolder(std.rr* h, MdfModel.VectorLayerDefinition* _Ptr)
    {
        (*(long*)h) = (long)_Ptr;
        return h;
    }
    internal static unsafe MdfModel.VectorLayerDefinition* GetVectorLayer(std.rr* h)
    {
        return (MdfModel.VectorLayerDefinition*)(*(long*)h);
    }
    internal static unsafe MdfModel.VectorLayerDefinition* GetVectorLayerPointer(std.rr* h)
    {
        return (MdfModel.VectorLayerDefinition*)(*(long*)h);
    }
    /// <summary>
    /// Frees the stored pointer but leaves the slot as it was; the holder must not be freed again
    /// afterward.
    /// </summary>
    internal static unsafe void ReleaseAuxBlock(std.sa* h)
    {
        delete((void*)(*(long*)h));
    }
    /// <summary>
    /// The HT_ release wrappers only reinterpret the handle as the parameter type of the native
    /// release and forward it.
    /// </summary>
    internal static unsafe void ReleaseFilterHandle(HT_Filter* h)
    {
        ReleaseFilter(((lh*)(h)));
    }
    internal static unsafe void ReleaseCuttingPlaneHandle(HT_Cutting_Plane* h)
    {
        ReleaseCuttingPlane(((ls*)(h)));
    }
    internal static unsafe void ReleaseAuxHolder(std.tg* h)
    {
        delete((void*)(*(long*)h));
    }
    /// <summary>
    /// Allocates an 8-byte block and links it both ways with the holder. The block's slot gets h's
    /// address, and h's slot gets the block's address. Example: with h at A and the block at B, *B
    /// = A and *A = B. If allocation returns null, h stores 0. _Al is not used.
    /// </summary>
    internal static unsafe std.sa* AllocateAuxContainer(std.sa* h, std.NativeStreamRecord* _Al)
    {
        void* m = @new(8ul);
        std._Aux_cont* _Ptr;
        std._Aux_cont* uRetVal = ((std._Aux_cont*)(m));
        bool kfe = false;
        try
        {
            if ((m != null))
            {
                ((*(long*)m)) = (long)h;
                _Ptr = ((std._Aux_cont*)(m));
            }
            else
            {
                _Ptr = null;
            }
            // Set as the last step of the try, so the finally block can tell a completed
            // construction from one cut short by an exception.
            kfe = true;
        }
        finally
        {
            if ((kfe == false))
            {
                // Reached only when the try did not finish; this calls the two-argument placement
                // delete.
                delete(((void*)(uRetVal)), m);
            }
        }
        (*(long*)h) = (long)_Ptr;
        return h;
    }
    /// <summary>
    /// Frees the linked block whose address AllocateAuxContainer stored in the holder.
    /// </summary>
    internal static unsafe void ReleaseAuxContainer(std.tr* h)
    {
        delete((void*)(*(long*)h));
    }
    /// <summary>
    /// The NativeStreamRecord constructors and the state, sync and task assignments copy nothing
    /// and return h; these record types carry no managed-visible data.
    /// </summary>
    internal static unsafe std.NativeStreamRecord* ConstructStreamRecord(std.NativeStreamRecord* h)
    {
        return h;
    }
    [SpecialName]
    internal static unsafe std.NativeStreamRecord* ConstructStreamRecord(std.NativeStreamRecord* h, std.NativeStreamRecord* p)
    {
        return h;
    }
    [SpecialName]
    internal static unsafe std.NativeStateRecord* AssignStateRecord(std.NativeStateRecord* h, std.NativeStateRecord* p)
    {
        return h;
    }
    [SpecialName]
    internal static unsafe std.NativeSyncRecord* AssignSyncRecord(std.NativeSyncRecord* h, std.NativeSyncRecord* p)
    {
        return h;
    }
    [SpecialName]
    internal static unsafe std.NativeTaskRecord* AssignTaskRecord(std.NativeTaskRecord* h, std.NativeTaskRecord* p)
    {
        return h;
    }
    /// <summary>
    /// Overwrites the slot like AttachResource, without releasing any previous entry.
    /// </summary>
    internal static unsafe uj* AttachRegistryEntry(uj* h, RegistryEntry* p)
    {
        (*(long*)h) = (long)p;
        return h;
    }
    internal static unsafe void ReleaseUniqueBlock(std.uk* h)
    {
        delete((void*)(*(long*)h));
    }
    /// <summary>
    /// Frees _Ptr regardless of the count argument, which is not used.
    /// </summary>
    internal static unsafe void DeallocateAuxCont(std.za* h, std._Aux_cont* _Ptr, ulong __unnamed001)
    {
        delete(((void*)(_Ptr)));
    }
    /// <summary>
    /// Returns a fixed constant, whatever h is.
    /// </summary>
    internal static unsafe ulong GetMaxSize(std.kj* h)
    {
        return 461168601842738790ul;
    }
    /// <summary>
    /// Same two-way link as the std.sa overload: the new block holds h's address and h holds the
    /// block's address. On a null allocation, h holds 0.
    /// </summary>
    internal static unsafe std.tr* AllocateAuxContainer(std.tr* h, std.NativeStreamRecord* _Al)
    {
        void* m = @new(8ul);
        std._Aux_cont* _Ptr;
        std._Aux_cont* uRetVal = ((std._Aux_cont*)(m));
        bool kfe = false;
        try
        {
            if ((m != null))
            {
                ((*(long*)m)) = (long)h;
                _Ptr = ((std._Aux_cont*)(m));
            }
            else
            {
                _Ptr = null;
            }
            kfe = true;
        }
        finally
        {
            if ((kfe == false))
            {
                delete(((void*)(uRetVal)), m);
            }
        }
        (*(long*)h) = (long)_Ptr;
        return h;
    }
    /// <summary>
    /// Frees the string storage only. Its destructor must already have run, through DestroyString
    /// or DestroyStringElement.
    /// </summary>
    internal static unsafe void DeallocateString(std.NativeStreamRecord* h, std.NativeCopyBlock* _Ptr, ulong __unnamed001)
    {
        delete(((void*)(_Ptr)));
    }
    [SpecialName]
    internal static unsafe std.NativeTupleRecord* AssignTupleRecord(std.NativeTupleRecord* h, std.NativeTupleRecord* p)
    {
        return h;
    }
    /// <summary>
    /// Does nothing, because the range holds raw SymbolDefinition pointers. Destroying the pointers
    /// leaves the objects they point to alive.
    /// </summary>
    internal static unsafe void DestroySymbolRange(std.iq* h, MdfModel.SymbolDefinition** _First, MdfModel.SymbolDefinition** _Last)
    {
    }
    /// <summary>
    /// Frees the pointer array itself; the symbol definitions it points to are not touched.
    /// </summary>
    internal static unsafe void DeallocateSymbols(std.zi* h, MdfModel.SymbolDefinition** _Ptr, ulong __unnamed001)
    {
        delete(((void*)(_Ptr)));
    }
    /// <summary>
    /// Both null-holder constructors zero their single slot.
    /// </summary>
    internal static unsafe std.aat* ConstructNullHolder(std.aat* h)
    {
        (*(long*)h) = 0L;
        return h;
    }
    internal static unsafe std.abm* ConstructNullHolder(std.abm* h)
    {
        (*(long*)h) = 0L;
        return h;
    }
    /// <summary>
    /// Returns the same fixed constant as the std.kj overload.
    /// </summary>
    internal static unsafe ulong GetMaxSize(std.NativeStreamRecord* h)
    {
        return 461168601842738790ul;
    }
    /// <summary>
    /// Every AssignRecord overload from here down returns h without reading p. Assigning one of
    /// these records never changes the target.
    /// </summary>
    [SpecialName]
    internal static unsafe std.NativeCellRecord* AssignRecord(std.NativeCellRecord* h, std.NativeCellRecord* p)
    {
        return h;
    }
    [SpecialName]
    internal static unsafe std.NativePathRecord* AssignRecord(std.NativePathRecord* h, std.NativePathRecord* p)
    {
        return h;
    }
    [SpecialName]
    internal static unsafe std.NativeZoneRecord* AssignRecord(std.NativeZoneRecord* h, std.NativeZoneRecord* p)
    {
        return h;
    }
    [SpecialName]
    internal static unsafe std.NativeDockRecord* AssignRecord(std.NativeDockRecord* h, std.NativeDockRecord* p)
    {
        return h;
    }
    [SpecialName]
    internal static unsafe std.NativeUnitRecord* AssignRecord(std.NativeUnitRecord* h, std.NativeUnitRecord* p)
    {
        return h;
    }
    [SpecialName]
    internal static unsafe std.NativeEdgeRecord* AssignRecord(std.NativeEdgeRecord* h, std.NativeEdgeRecord* p)
    {
        return h;
    }
    [SpecialName]
    internal static unsafe std.NativeOptionRecord* AssignRecord(std.NativeOptionRecord* h, std.NativeOptionRecord* p)
    {
        return h;
    }
    [SpecialName]
    internal static unsafe std.NativeYieldRecord* AssignRecord(std.NativeYieldRecord* h, std.NativeYieldRecord* p)
    {
        return h;
    }
    [SpecialName]
    internal static unsafe std.NativeFileRecord* AssignRecord(std.NativeFileRecord* h, std.NativeFileRecord* p)
    {
        return h;
    }
    [SpecialName]
    internal static unsafe std.NativeFrameRecord* AssignRecord(std.NativeFrameRecord* h, std.NativeFrameRecord* p)
    {
        return h;
    }
    [SpecialName]
    internal static unsafe std.NativeGroupRecord* AssignRecord(std.NativeGroupRecord* h, std.NativeGroupRecord* p)
    {
        return h;
    }
    [SpecialName]
    internal static unsafe std.NativeMapRecord* AssignRecord(std.NativeMapRecord* h, std.NativeMapRecord* p)
    {
        return h;
    }
    [SpecialName]
    internal static unsafe std.NativeWindowRecord* AssignRecord(std.NativeWindowRecord* h, std.NativeWindowRecord* p)
    {
        return h;
    }
    [SpecialName]
    internal static unsafe std.NativeHandleRecord* AssignRecord(std.NativeHandleRecord* h, std.NativeHandleRecord* p)
    {
        return h;
    }
    [SpecialName]
    internal static unsafe std.NativeQueueRecord* AssignRecord(std.NativeQueueRecord* h, std.NativeQueueRecord* p)
    {
        return h;
    }
    /// <summary>
    /// Same destroy-then-free sequence as ReleaseResource for uj holders; the slot is left holding
    /// the freed pointer.
    /// </summary>
    internal static unsafe void ReleaseRegistryEntry(uj* h)
    {
        RegistryEntry* p = ((RegistryEntry*)(*(long*)h));
        if ((p != null))
        {
            DestroyRegistryEntry(p);
            delete(((void*)(p)));
        }
    }
    /// <summary>
    /// Returns h and ignores p.
    /// </summary>
    internal static unsafe std.za* ConstructAuxAllocator(std.za* h, std.NativeStreamRecord* p)
    {
        return h;
    }
    /// <summary>
    /// Does nothing for the same reason as DestroySymbolRange: only raw pointers are held.
    /// </summary>
    internal static unsafe void DestroySymbols(MdfModel.SymbolDefinition** _First, MdfModel.SymbolDefinition** _Last, std.zi* _Al)
    {
    }
    /// <summary>
    /// Scalar deleting destructor. It always destroys the entry, and frees the memory only when bit
    /// 0 of p is set. Example: p=1 destroys and frees; p=0 only destroys, for storage the caller
    /// owns; p=3 also frees, because only bit 0 is tested. It returns h either way.
    /// </summary>
    internal static unsafe void* DeleteRegistryEntry(RegistryEntry* h, uint p)
    {
        DestroyRegistryEntry(h);
        if ((((p & 1u)) != 0u))
        {
            delete(((void*)(h)));
        }
        return ((void*)(h));
    }
    internal static unsafe RegistryEntry* GetRegistryEntry(uj* h)
    {
        return (RegistryEntry*)(*(long*)h);
    }
    /// <summary>
    /// Returns an empty tag value; the tag carries no data and is used only to pick an overload.
    /// </summary>
    internal static unsafe std._Nonscalar_ptr_iterator_tag GetStringIteratorTag(std.NativeCopyBlock** h, std.NativeCopyBlock** p)
    {
        std._Nonscalar_ptr_iterator_tag uRetVal = default(std._Nonscalar_ptr_iterator_tag);
        return uRetVal;
    }
    /// <summary>
    /// Yields the scalar-pointer tag that selects the four-argument DestroySymbols overload.
    /// </summary>
    internal static unsafe std._Scalar_ptr_iterator_tag GetSymbolIteratorTag(MdfModel.SymbolDefinition*** h, MdfModel.SymbolDefinition*** p)
    {
        std._Scalar_ptr_iterator_tag uRetVal = default(std._Scalar_ptr_iterator_tag);
        return uRetVal;
    }
    /// <summary>
    /// Does nothing, so elements in the range are not destroyed.
    /// </summary>
    internal static unsafe void DestroySymbols(MdfModel.SymbolDefinition** _First, MdfModel.SymbolDefinition** _Last, std.zi* _Al, std._Scalar_ptr_iterator_tag __unnamed003)
    {
    }
    /// <summary>
    /// Runs the destructor in place without freeing; DeallocateString frees the storage separately.
    /// </summary>
    internal static unsafe void DestroyStringElement(std.NativeStreamRecord* h, std.NativeCopyBlock* _Ptr)
    {
        DestroyString(_Ptr);
    }
    internal static unsafe void DestroyStringAt(std.NativeCopyBlock* _Ptr)
    {
        DestroyString(_Ptr);
    }
    /// <summary>
    /// Same bit-0 rule as DeleteRegistryEntry. With p=1 the string is destroyed and freed; with p=0
    /// it is only destroyed.
    /// </summary>
    internal static unsafe void* DeleteString(std.NativeCopyBlock* h, uint p)
    {
        DestroyString(h);
        if ((((p & 1u)) != 0u))
        {
            delete(((void*)(h)));
        }
        return ((void*)(h));
    }
    /// <summary>
    /// Stores the definition pointer as given; GetSymbolDefinition reads it back.
    /// </summary>
    internal static unsafe std.kn* ConstructSymbolHolder(std.kn* h, MdfModel.SymbolDefinition* _Ptr)
    {
        (*(long*)h) = (long)_Ptr;
        return h;
    }
    internal static unsafe MdfModel.SymbolDefinition* GetSymbolDefinition(std.kn* h)
    {
        return (MdfModel.SymbolDefinition*)(*(long*)h);
    }
    /// <summary>
    /// Both getters read the same slot as different pointer types.
    /// </summary>
    internal static unsafe AcMapResourceService* GetAcMapResourceService(ayu* h)
    {
        return (AcMapResourceService*)(*(long*)h);
    }
    internal static unsafe ayv* GetAcMapResourcePointer(ayu* h)
    {
        return (ayv*)(*(long*)h);
    }
    /// <summary>
    /// Values whose signed form is 0 or negative pass through unchanged, so 0 stays 0 and values
    /// with the top bit already set are left alone. Any other value keeps only its low 16 bits OR'd
    /// with 2147942400. Example: 5 gives 2147942405, which is -2147024891 as int. 0x12345 keeps
    /// only 0x2345.
    /// </summary>
    internal static int HRESULT_FROM_WIN32(uint x)
    {
        uint hr;
        if ((((int)(x)) <= 0))
        {
            hr = x;
        }
        else
        {
            hr = (((x & 65535u)) | 2147942400u);
        }
        return ((int)(hr));
    }
    /// <summary>
    /// Error codes 0 and 80 pass and are returned. Code 12 goes to the memory exception. Every
    /// other value, including 22 and 34, goes to the invalid-argument exception, so a return only
    /// happens for 0 or 80.
    /// </summary>
    internal static int AfxCrtErrorCheck(int error)
    {
        switch (error)
        {
        case 0:
        case 80:
        {
            break;
        }
        case 12:
        {
            AfxThrowMemoryException();
            break;
        }

        case 22:
        case 34:
        {
            AfxThrowInvalidArgException();
            break;
        }

        default:
        {
            AfxThrowInvalidArgException();
            break;
        }

        }
        return error;
    }
    /// <summary>
    /// Converts GetLastError the same way as HRESULT_FROM_WIN32 and hands the result to
    /// ThrowOleError. Since ThrowOleError has no success path, this throws even when the last error
    /// is 0.
    /// </summary>
    internal static void ThrowLastWin32Error()
    {
        uint hr = GetLastError();
        uint hrRetVal;
        if ((((int)(hr)) <= 0))
        {
            hrRetVal = hr;
        }
        else
        {
            hrRetVal = (((hr & 65535u)) | 2147942400u);
        }
        ThrowOleError(((int)(hrRetVal)));
    }
    /// <summary>
    /// Uses the same code table as AfxCrtErrorCheck but returns nothing. A normal return means
    /// memcpy_s reported 0 or 80.
    /// </summary>
    internal static unsafe void CheckedMemcpy(void* _S1, ulong _S1max, void* _S2, ulong _N)
    {
        int iter;
        iter = memcpy_s(_S1, _S1max, _S2, _N);
        switch(iter)
        {
        case 0:
        case 80:
        {
            break;
        }

        case 12:
        {
            AfxThrowMemoryException();
            break;
        }

        case 22:
        case 34:
        {
            AfxThrowInvalidArgException();
            break;
        }

        default:
        {
            AfxThrowInvalidArgException();
            break;
        }

        }
    }
    /// <summary>
    /// Treats the CComCriticalSection's first field as the Win32 critical section, deletes it, and
    /// returns 0 without checking anything.
    /// </summary>
    internal static unsafe int DeleteCriticalSectionLock(ATL.CComCriticalSection* h)
    {
        DeleteCriticalSection(((_RTL_CRITICAL_SECTION*)(h)));
        return 0;
    }

    /// <summary>
    /// Move assignment that transfers the raw handle from h to p and clears h, so only one CHandle
    /// ever owns it. Any handle that p already owns is closed before it is replaced.
    /// </summary>
    [SpecialName]
    internal static unsafe ATL.CHandle* MoveHandle(ATL.CHandle* p, ATL.CHandle* h)
    {
        // When p and h are the same holder, p is returned with its handle unchanged.
        if (p != h)
        {
            void* x = (void*)(*(long*)h);
            (*(long*)h) = 0L;
            void* old = (void*)(*(long*)p);
            // A zero slot means p owns no handle, so moving into an empty CHandle closes nothing.
            if (old != null)
            {
                CloseHandle(old);
            }
            (*(long*)p) = (long)x;
        }
        return p;
    }
    /// <summary>
    /// Overwrites the slot without closing the handle already there; the caller must detach or
    /// close it first.
    /// </summary>
    internal static unsafe void AttachHandle(ATL.CHandle* p, void* h)
    {
        (*(long*)p) = (long)h;
    }
    /// <summary>
    /// Returns the raw handle and zeroes the slot, so the caller now owns it and must close it.
    /// </summary>
    internal static unsafe void* DetachHandle(ATL.CHandle* h)
    {
        long value = ((*(long*)h));
        (*(long*)h) = 0L;
        return (void*)value;
    }

    /// <summary>
    /// Returns h without doing anything.
    /// </summary>
    internal static unsafe ATL.CAtlReleaseManagedClassFactories* ConstructReleaseFactories(ATL.CAtlReleaseManagedClassFactories* h)
    {
        return h;
    }
    /// <summary>
    /// Registers dri as a module exit function through _atexit_m.
    /// </summary>
    internal static unsafe void RegisterAtexitCallback()
    {
        _atexit_m(((delegate*<void>)(&dri)));
    }
    /// <summary>
    /// Null means the 64-bit id value is 0, the value ConstructNullId writes.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool IsNullId(AcDbObjectId* h)
    {
        return ((*(long*)h) == 0L);
    }
    internal static unsafe long GetIdValue(AcDbObjectId* h)
    {
        return (*(long*)h);
    }
    /// <summary>
    /// Overwrites the id value directly and returns h.
    /// </summary>
    internal static unsafe AcDbObjectId* SetIdValue(AcDbObjectId* h, long oldId)
    {
        (*(long*)h) = oldId;
        return h;
    }
    /// <summary>
    /// Each forwarder below calls the matching method on StyleUIStarter.Instance() and passes raw
    /// pointers through unchanged, without checking them for null here.
    /// </summary>
    internal static void PreprareThemeEditorForRibbon()
    {
        StyleUIStarter.Instance().PreprareThemeEditorForRibbon();
    }
    /// <summary>
    /// The layer name, XML text, tree item id, session and map scale go through as received.
    /// </summary>
    internal static unsafe void UpdateStyleRibbon(char* sLayerName, AcDbObjectId treeItemId, char* sXML, IGWSLayerSourceSession* pSession, double currentMapScale)
    {
        StyleUIStarter.Instance().UpdateStyleRibbon(sLayerName, treeItemId, sXML, pSession, currentMapScale);
    }
    internal static void UpdateTessellationRibbon()
    {
        StyleUIStarter.Instance().UpdateTessellationRibbon();
    }
    /// <summary>
    /// The callback pointers go through unchanged. Whatever lifetime the dialog needs from them
    /// must be arranged by the caller.
    /// </summary>
    internal static unsafe void ShowStyleDialog(char* sXML, IGWSLayerSourceSession* pSession, ISetLDFXMLObject* pCallback, char* path, IModifyScaleThresholds* pSTCallback)
    {
        StyleUIStarter.Instance().ShowDialog(sXML, pSession, pCallback, path, pSTCallback);
    }
    /// <summary>
    /// Wraps the raw grid pointer in Autodesk.Gis.MgdGisGrid through an IntPtr, then opens the grid
    /// dialog. Where ShowStyleDialog passes a session, this passes 0.
    /// </summary>
    internal static unsafe void ShowGridLayerStyleDialog(char* sXML, void* pGisGrid, ISetLDFXMLObject* pCallback, IColorSelection* pCSCallback, char* palettePath, IModifyScaleThresholds* pSTCallback)
    {
        Autodesk.Gis.MgdGisGrid grid = new Autodesk.Gis.MgdGisGrid(new System.IntPtr(pGisGrid));
        StyleUIStarter.Instance().ShowGridLayerDialog(sXML, 0, grid, pCallback, pCSCallback, palettePath, pSTCallback);
    }
    /// <summary>
    /// Passes the raw grid pointer, so the dialog context is reset by grid identity.
    /// </summary>
    internal static unsafe void ResetDialogContext(void* pGisGrid)
    {
        StyleUIStarter.Instance().ResetGridDialogContext(pGisGrid);
    }
    internal static void ReleaseDialogContext()
    {
        StyleUIStarter.Instance().ReleaseDialogContext();
    }
    /// <summary>
    /// Returns the dialog's answer about whether pLs is the layer source it is showing.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool IsCurrentDialogContext(IGWSLayerSource* pLs)
    {
        return StyleUIStarter.Instance().IsCurrentDialogContext(pLs);
    }
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool IsStyleDialogActive()
    {
        return StyleUIStarter.Instance().IsStyleDialogActive();
    }
    internal static void CloseStyleDialog()
    {
        StyleUIStarter.Instance().CloseStyleDialog();
    }
    /// <summary>
    /// Returns the stored pointer as a byte string without copying, so it is only valid while the
    /// owner keeps it.
    /// </summary>
    internal static unsafe sbyte* GetAnsiString(ATL.bcd* h)
    {
        return (sbyte*)(*(long*)h);
    }
    /// <summary>
    /// The layer-source holders store interface pointers as given. The attach helpers overwrite the
    /// slot without releasing the old pointer.
    /// </summary>
    internal static unsafe bcg* AttachLayerSourceSession(bcg* h, IGWSLayerSourceSession* lp)
    {
        (*(long*)h) = (long)lp;
        return h;
    }
    internal static unsafe IGWSLayerSourceSession* GetLayerSourceSession(bcg* h)
    {
        return (IGWSLayerSourceSession*)(*(long*)h);
    }
    /// <summary>
    /// Returns the holder's own address, so an out-parameter call can write the session pointer
    /// straight into the slot.
    /// </summary>
    internal static unsafe IGWSLayerSourceSession** GetLayerSourceSessionAddress(bcg* h)
    {
        return ((IGWSLayerSourceSession**)(h));
    }
    internal static unsafe bch* AttachLayerSource(bch* h, IGWSLayerSource* lp)
    {
        (*(long*)h) = (long)lp;
        return h;
    }
    internal static unsafe IGWSLayerSource* GetLayerSource(bch* h)
    {
        return (IGWSLayerSource*)(*(long*)h);
    }
    internal static unsafe bci* GetLayerSourcePointer(bch* h)
    {
        return (bci*)(*(long*)h);
    }
    /// <summary>
    /// Returns the stored wide-string pointer without copying.
    /// </summary>
    internal static unsafe char* GetWideString(ATL.bcj* h)
    {
        return (char*)(*(long*)h);
    }
    /// <summary>
    /// The function-collection, function, function-definition and GWS holders follow the same
    /// pattern: attach stores the pointer, and the getters reinterpret the slot as another pointer
    /// type.
    /// </summary>
    internal static unsafe bck* AttachFunctionCollection(bck* h, FdoExpressionEngineFunctionCollection* lp)
    {
        (*(long*)h) = (long)lp;
        return h;
    }
    internal static unsafe bcl* GetFunctionCollectionPointer(bck* h)
    {
        return (bcl*)(*(long*)h);
    }
    internal static unsafe bcm* AttachFunction(bcm* h, FdoExpressionEngineIFunction* lp)
    {
        (*(long*)h) = (long)lp;
        return h;
    }
    internal static unsafe bcn* GetExpressionFunction(bcm* h)
    {
        return (bcn*)(*(long*)h);
    }
    internal static unsafe us* AttachFunctionDefinition(us* h, FdoFunctionDefinition* lp)
    {
        (*(long*)h) = (long)lp;
        return h;
    }
    internal static unsafe bco* AttachGws(bco* h, IGWS* lp)
    {
        (*(long*)h) = (long)lp;
        return h;
    }
    internal static unsafe bcp* GetGwsPointer(bco* h)
    {
        return (bcp*)(*(long*)h);
    }
    /// <summary>
    /// Zeroes the slot so GetFeatureDescriptionAddress hands out an empty out slot.
    /// </summary>
    internal static unsafe bcq* ConstructFeatureDescriptionHolder(bcq* h)
    {
        (*(long*)h) = 0L;
        return h;
    }
    internal static unsafe IGWSExtendedFeatureDescription** GetFeatureDescriptionAddress(bcq* h)
    {
        return ((IGWSExtendedFeatureDescription**)(h));
    }
    internal static unsafe bcr* GetFeatureDescriptionPointer(bcq* h)
    {
        return (bcr*)(*(long*)h);
    }
    /// <summary>
    /// Frees only heap buffers. When a conversion fit into the fixed buffer, pBuff equals
    /// pszFixedBuffer and nothing is freed. The length parameter is not used.
    /// </summary>
    internal static unsafe void FreeIfNotFixedBuffer(sbyte* pBuff, sbyte* pszFixedBuffer, int nFixedBufferLength)
    {
        if (((nint)(pBuff) != (nint)(pszFixedBuffer)))
        {
            free(((void*)(pBuff)));
        }
    }
    /// <summary>
    /// Wide-character twin of FreeIfNotFixedBuffer, with the same pointer test.
    /// </summary>
    internal static unsafe void FreeIfNotFixedBufferW(char* pBuff, char* pszFixedBuffer, int nFixedBufferLength)
    {
        if (((nint)(pBuff) != (nint)(pszFixedBuffer)))
        {
            free(((void*)(pBuff)));
        }
    }
    /// <summary>
    /// Passes GetElementClass() as the required class, so the open is checked against that class.
    /// The status int from OpenObject comes back unchanged.
    /// </summary>
    internal static unsafe int OpenDMElement(AcMapDMElement** pObj, AcDbObjectId id, int mode, [MarshalAs(UnmanagedType.U1)] bool openErased)
    {
        return OpenObject(((AcDbObject**)(pObj)), id, mode, GetElementClass(), openErased);
    }
    /// <summary>
    /// uint.MaxValue is the sentinel meaning no reason recorded; any other value counts as
    /// attached.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool IsDllMainAttached()
    {
        return !((__native_dllmain_reason == 4294967295u));
    }
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool IsDllMainProcessAttach()
    {
        return (__native_dllmain_reason == 1u);
    }
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool IsDllMainProcessDetach()
    {
        return (__native_dllmain_reason == 0u);
    }
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool IsVcclritAttached()
    {
        return !((__native_vcclrit_reason == 4294967295u));
    }
    /// <summary>
    /// True when no DllMain reason is recorded, when a vcclrit reason is recorded, or when the
    /// DllMain reason is neither 1 nor 0. Example: reason 1 with vcclrit at uint.MaxValue gives
    /// false, while reason 2 gives true.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool IsRuntimeShuttingDown()
    {
        return ((__native_dllmain_reason == 4294967295u) || ((__native_vcclrit_reason != 4294967295u) || ((__native_dllmain_reason != 1u) && (__native_dllmain_reason != 0u))));
    }
    /// <summary>
    /// Returns 0; the cookie is not used.
    /// </summary>
    internal static unsafe int KeepManagedAlive(void* cookie)
    {
        System.GC.KeepAlive(int.MaxValue);
        return 0;
    }
    /// <summary>
    /// True when dux() holds and cwu is false, or when duy() holds, cwx is false and the native
    /// startup state is still uninitialized.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool ShouldRunShutdown()
    {
        return ((dux() && (cwu == false)) || (duy() && ((cwx == false) && (__native_startup_state == __enative_startup_state.__uninitialized))));
    }
    /// <summary>
    /// Returns cww as stored.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool IsInitialized()
    {
        return cww;
    }
    /// <summary>
    /// With ExitCallbackCount at 0, OnDomainUnload skips its callbacks entirely.
    /// </summary>
    internal static void ResetWsCount()
    {
        ExitCallbackCount = 0;
    }
    /// <summary>
    /// Re-arms OnDomainUnload, so one more unload can run the exit callbacks.
    /// </summary>
    internal static void ResetExitCallbackGuard()
    {
        ExitCallbackGuard = 0;
    }
    internal static void ResetProgressFlag()
    {
        ProgressFlag = false;
    }
    /// <summary>
    /// The progress resets each put one pinned state back to NotBegun; no code shown moves them
    /// further.
    /// </summary>
    internal static void ResetProgressStateA()
    {
        ProgressStateA = CrtImplementationDetails.Progress.State.NotBegun;
    }
    internal static void ResetProgressStateB()
    {
        ProgressStateB = CrtImplementationDetails.Progress.State.NotBegun;
    }
    internal static void ResetProgressStateD()
    {
        ProgressStateD = CrtImplementationDetails.Progress.State.NotBegun;
    }
    internal static void ResetProgressStateC()
    {
        ProgressStateC = CrtImplementationDetails.Progress.State.NotBegun;
    }
    /// <summary>
    /// The message is stored before dvb runs, so if dvb throws, the load failure reports this text.
    /// </summary>
    internal static unsafe void InitializeDefaultAppDomain(CrtImplementationDetails.LanguageSupport* h)
    {
        SetHandleMessage(((bdz*)(h)), "The C++ module failed to load while attempting to initialize the default appdomain.\n");
        dvb();
    }
    /// <summary>
    /// Sets the failure text first, then hooks OnDomainUnload so domain teardown runs the module's
    /// exit callbacks.
    /// </summary>
    [System.Diagnostics.DebuggerStepThrough]
    internal static unsafe void RegisterUnloadEvents(CrtImplementationDetails.LanguageSupport* h)
    {
        SetHandleMessage(((bdz*)(h)), "The C++ module failed to load during registration for the unload events.\n");
        RegisterModuleUninitializer(new System.EventHandler(OnDomainUnload));
    }
    internal static void RunAppExitCallback()
    {
        _app_exit_callback();
    }
    /// <summary>
    /// Runs the exit callbacks and clears cwu. If cxg is set, it runs _cexit, marks native startup
    /// as uninitialized, and clears cxg, so the CRT exit runs at most once per set. It then clears
    /// cwx and returns 0; the cookie is not used.
    /// </summary>
    internal static unsafe int ShutdownManagedModule(void* cookie)
    {
        _exit_callback();
        cwu = false;
        if (cxg)
        {
            _cexit();
            __native_startup_state = __enative_startup_state.__uninitialized;
            cxg = false;
        }
        cwx = false;
        return 0;
    }
    /// <summary>
    /// Runs only when ExitCallbackCount is nonzero and this is the first caller since the guard was
    /// armed. It lowers the shared module count cwy, and only the module that brings it to 0 calls
    /// dvs. Example: with two modules loaded, cwy goes 2 to 1 on the first unload and 1 to 0 on the
    /// second, which runs dvs.
    /// </summary>
    [PrePrepareMethod]
    [ReliabilityContract(Consistency.WillNotCorruptState, Cer.Success)]
    internal static void OnDomainUnload(object source, System.EventArgs arguments)
    {
        if (((ExitCallbackCount == 0) == false) && (System.Threading.Interlocked.Exchange(ref ExitCallbackGuard, 1) == 0))
        {
            bool isLastDll = (System.Threading.Interlocked.Decrement(ref cwy) == 0);
            _app_exit_callback();
            if (isLastDll)
            {
                dvs();
            }
        }
    }
    /// <summary>
    /// Undoes the count InitializeManagedModule added and runs the app exit callbacks. Any
    /// exception during that cleanup is raised together with the original load failure, so neither
    /// error is lost.
    /// </summary>
    [System.Diagnostics.DebuggerStepThrough]
    [ReliabilityContract(Consistency.WillNotCorruptState, Cer.Success)]
    internal static unsafe void OnModuleLoadFailure(CrtImplementationDetails.LanguageSupport* h, System.Exception innerException)
    {
        try
        {
            bool isLastDll = (System.Threading.Interlocked.Decrement(ref cwy) == 0);
            RunAppExitCallback();
            if (isLastDll)
            {
                dvs();
            }
        }
        catch (System.Exception e)
        {
            ThrowNestedModuleLoadException(innerException, e);
        }
        catch
        {
            ThrowNestedModuleLoadException(innerException, null);
        }
    }

    /// <summary>
    /// Increments cwy inside the finally of an empty try within a constrained region, so the
    /// increment and the flag set cannot be separated by an asynchronous abort.
    /// cleanupWasRegistered ensures OnModuleLoadFailure only undoes a load that was actually
    /// counted. Both catch paths end in ThrowModuleLoadException, carrying whatever message the
    /// handle holds at that point.
    /// </summary>
    [System.Diagnostics.DebuggerStepThrough]
    [ReliabilityContract(Consistency.WillNotCorruptState, Cer.Success)]
    internal static unsafe void InitializeManagedModule(CrtImplementationDetails.LanguageSupport* h)
    {
        bool cleanupWasRegistered = false;
        System.Runtime.CompilerServices.RuntimeHelpers.PrepareConstrainedRegions();
        try
        {
            // Sets the generic failure text before any step that can throw.
            SetHandleMessage(((bdz*)(h)), "The C++ module failed to load.\n");
            {
                System.Runtime.CompilerServices.RuntimeHelpers.PrepareConstrainedRegions();
                try
                {
                }
                finally
                {
                    System.Threading.Interlocked.Increment(ref cwy);
                    cleanupWasRegistered = true;
                }
                // Called after the module is counted, so a throw from dvp reaches the cleanup
                // branch.
                dvp(h);
            }
        }
        catch (System.Exception e)
        {
            if (cleanupWasRegistered)
            {
                OnModuleLoadFailure(h, e);
            }
            ThrowModuleLoadException(GetHandleMessage(((bdz*)(h))), e);
        }
        catch
        {
            if (cleanupWasRegistered)
            {
                OnModuleLoadFailure(h, null);
            }
            ThrowModuleLoadException(GetHandleMessage(((bdz*)(h))), null);
        }
    }

    /// <summary>
    /// Gives the language-support object a fresh GCHandle slot; FreeManagedHandle releases it.
    /// </summary>
    internal static unsafe CrtImplementationDetails.LanguageSupport* CreateManagedHandle(CrtImplementationDetails.LanguageSupport* h)
    {
        AllocManagedHandle(((bdz*)(h)));
        return h;
    }
    internal static unsafe void FreeManagedHandle(CrtImplementationDetails.LanguageSupport* h)
    {
        FreeHandleTarget(((bdz*)(h)));
    }
    /// <summary>
    /// Allocates a normal GCHandle with a null target and stores its raw value in the first slot.
    /// SetHandleMessage later replaces the target.
    /// </summary>
    [System.Diagnostics.DebuggerStepThrough]
    internal static unsafe bdz* AllocManagedHandle(bdz* h)
    {
        System.IntPtr x = ((System.IntPtr)(System.Runtime.InteropServices.GCHandle.Alloc(null)));
        (*(long*)h) = (long)x.ToPointer();
        return h;
    }
    /// <summary>
    /// Frees the handle and zeroes the slot. It must come after every SetHandleMessage and
    /// GetHandleMessage on that slot, because a zero value cannot be turned back into a GCHandle.
    /// </summary>
    [System.Diagnostics.DebuggerStepThrough]
    internal static unsafe void FreeHandleTarget(bdz* h)
    {
        System.IntPtr h2 = new System.IntPtr(((*(long*)h)));
        System.Runtime.InteropServices.GCHandle handle = ((System.Runtime.InteropServices.GCHandle)(h2));
        handle.Free();
        (*(long*)h) = 0L;
    }
    /// <summary>
    /// Replaces the handle's target with t, so only the most recent message survives.
    /// </summary>
    [System.Diagnostics.DebuggerStepThrough]
    internal static unsafe bdz* SetHandleMessage(bdz* h, string t)
    {
        System.IntPtr h2 = new System.IntPtr(((*(long*)h)));
        System.Runtime.InteropServices.GCHandle handle = ((System.Runtime.InteropServices.GCHandle)(h2));
        handle.Target = t;
        return h;
    }
    /// <summary>
    /// Returns the current target cast to string; that is null if nothing has been set since
    /// AllocManagedHandle.
    /// </summary>
    internal static unsafe string GetHandleMessage(bdz* h)
    {
        System.IntPtr h2 = new System.IntPtr(((*(long*)h)));
        System.Runtime.InteropServices.GCHandle handle = ((System.Runtime.InteropServices.GCHandle)(h2));
        return ((string)(handle.Target));
    }
    /// <summary>
    /// Any nonzero result from registration ends the process through abort.
    /// </summary>
    internal static unsafe void _AtModuleExit_m(delegate*<void> pf)
    {
        if (_atexit_m_appdomain(pf) != 0)
        {
            abort();
        }
    }
    /// <summary>
    /// Acquires the lock in the finally of an empty try, so acquiring it and setting the flag
    /// cannot be split. The loop reads each node's next pointer from its first slot before
    /// destroying the node, then frees the node through DestroyFacNode with flag 1. It leaves czh
    /// null and unlocks only if the lock was taken.
    /// </summary>
    internal static unsafe void _Fac_tidy_m()
    {
        bool locked = false;
        int lockId = 0;
        System.Runtime.CompilerServices.RuntimeHelpers.PrepareConstrainedRegions();
        try
        {
            System.Runtime.CompilerServices.RuntimeHelpers.PrepareConstrainedRegions();
            try
            {
            }
            finally
            {
                LockMutex(lockId);
                locked = true;
            }
            while (czh != null)
            {
                std._Fac_node* node = czh;
                czh = (std._Fac_node*)(*(long*)czh);
                DestroyFacNode(node, 1u);
            }
        }
        finally
        {
            if (locked)
            {
                UnlockMutex(lockId);
            }
        }
    }
    /// <summary>
    /// Calls dwe on the node, then frees it only when bit 0 of p is set, using the same convention
    /// as DeleteRegistryEntry. It returns h either way.
    /// </summary>
    internal static unsafe void* DestroyFacNode(std._Fac_node* h, uint p)
    {
        dwe(h);
        if ((((p & 1u)) != 0u))
        {
            delete(((void*)(h)));
        }
        return ((void*)(h));
    }
    /// <summary>
    /// Returns h without reading p.
    /// </summary>
    [SpecialName]
    internal static unsafe std.NativeCopyRecord* AssignRs(std.NativeCopyRecord* h, std.NativeCopyRecord* p)
    {
        return h;
    }
    /// <summary>
    /// GCHandle is a struct, so the cast boxes a handle rebuilt from ManagedHandle. It returns null
    /// when ManagedHandle is null.
    /// </summary>
    [System.Diagnostics.DebuggerStepThrough]
    internal static unsafe System.ValueType GetManagedObject()
    {
        if (ManagedHandle != null)
        {
            System.IntPtr handle = new System.IntPtr(ManagedHandle);
            return (System.ValueType)System.Runtime.InteropServices.GCHandle.FromIntPtr(handle);
        }
        return null;
    }
    /// <summary>
    /// Clears ManagedHandle before calling dwk, so GetManagedObject returns null unless
    /// ManagedHandle is set again.
    /// </summary>
    [System.Diagnostics.DebuggerStepThrough]
    internal static unsafe void SetManagedObject(object value)
    {
        ManagedHandle = null;
        dwk(value);
    }
    /// <summary>
    /// True when dwl() returns a non-null object.
    /// </summary>
    [System.Diagnostics.DebuggerStepThrough]
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool HasManagedObject()
    {
        return (dwl() != null);
    }
    /// <summary>
    /// On first use it creates a new lock object and resets the depth to 0 before the increment, so
    /// the first call leaves the depth at 1. Example: a fresh call gives 1, a second gives 2, and
    /// two ExitManagedScope calls bring it back to 0, which runs dwm.
    /// </summary>
    [System.Diagnostics.DebuggerStepThrough]
    internal static unsafe void EnterManagedScope()
    {
        if (!HasManagedObject())
        {
            object lockObject = new object();
            ManagedHandle = null;
            dwk(lockObject);
            ManagedLockDepth = 0;
        }
        ManagedLockDepth = ManagedLockDepth + 1;
    }
    /// <summary>
    /// Each call must match an earlier EnterManagedScope or EnsureManagedObject; dwm runs only when
    /// the depth reaches exactly 0.
    /// </summary>
    [System.Diagnostics.DebuggerStepThrough]
    internal static void ExitManagedScope()
    {
        ManagedLockDepth = ManagedLockDepth - 1;
        if (ManagedLockDepth == 0)
        {
            dwm();
        }
    }
    /// <summary>
    /// Enter and Exit must pair on the same object; these two do not check that a lock object
    /// exists.
    /// </summary>
    [System.Diagnostics.DebuggerStepThrough]
    internal static void LockManagedObject()
    {
        System.Threading.Monitor.Enter(dwl());
    }
    [System.Diagnostics.DebuggerStepThrough]
    internal static void UnlockManagedObject()
    {
        System.Threading.Monitor.Exit(dwl());
    }
    /// <summary>
    /// Checks HasManagedObject first, so Monitor.Enter never receives null. A false result means
    /// nothing was locked and the caller must not unlock.
    /// </summary>
    [System.Diagnostics.DebuggerStepThrough]
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool TryLockManagedObject()
    {
        bool locked = false;
        if (HasManagedObject())
        {
            System.Threading.Monitor.Enter(dwl());
            locked = true;
        }
        return locked;
    }
    /// <summary>
    /// Unlocks only when a lock object exists, mirroring TryLockManagedObject.
    /// </summary>
    [System.Diagnostics.DebuggerStepThrough]
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool TryUnlockManagedObject()
    {
        bool unlocked = false;
        if (HasManagedObject())
        {
            System.Threading.Monitor.Exit(dwl());
            unlocked = true;
        }
        return unlocked;
    }
    /// <summary>
    /// Always enters a scope, so each call raises ManagedLockDepth and needs a matching exit.
    /// </summary>
    [System.Diagnostics.DebuggerStepThrough]
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool EnsureManagedObject()
    {
        EnterManagedScope();
        return HasManagedObject();
    }
    /// <summary>
    /// Identical to ExitManagedScope.
    /// </summary>
    [System.Diagnostics.DebuggerStepThrough]
    internal static void ExitManagedScopeOnly()
    {
        ManagedLockDepth = ManagedLockDepth - 1;
        if (ManagedLockDepth == 0)
        {
            dwm();
        }
    }
    /// <summary>
    /// Allocates a 256-byte table, 32 slots at 8 bytes each. It stores the encoded start in daq,
    /// sets dar equal to it (an empty table), and records 32 in dap. It returns 1 only when a
    /// managed object exists, otherwise 0 with nothing allocated.
    /// </summary>
    [System.Diagnostics.DebuggerStepThrough]
    internal static unsafe int _initatexit_m()
    {
        int result = 0;
        if (EnsureManagedObject())
        {
            System.IntPtr table = System.Runtime.InteropServices.Marshal.AllocHGlobal(256);
            daq = (delegate*<void>*)_encode_pointer(table.ToPointer());
            dar = daq;
            dap = 32ul;
            result = 1;
        }
        return result;
    }
    /// <summary>
    /// Fills the per-domain table fields the same way as _initatexit_m, but returns 1 even when no
    /// managed object exists and nothing was allocated.
    /// </summary>
    [System.Diagnostics.DebuggerStepThrough]
    internal static unsafe int _initatexit_app_domain()
    {
        if (EnsureManagedObject())
        {
            System.IntPtr table = System.Runtime.InteropServices.Marshal.AllocHGlobal(256);
            __onexitbegin_app_domain = (delegate*<void>*)_encode_pointer(table.ToPointer());
            __onexitend_app_domain = __onexitbegin_app_domain;
            __exit_list_size_app_domain = 32ul;
        }
        return 1;
    }
    /// <summary>
    /// Uses a type from this module to reach the module, so method tokens resolve in this module's
    /// metadata.
    /// </summary>
    [System.Diagnostics.DebuggerStepThrough]
    internal static System.ModuleHandle GetThisModuleHandle()
    {
        return typeof(CrtImplementationDetails.ThisModule).Module.ModuleHandle;
    }
    /// <summary>
    /// Treats the pointer's value as a metadata token, keeping only its low 32 bits, resolves it in
    /// this module, and returns the native entry point of the method it names. A token not defined
    /// in this module makes ResolveMethodHandle throw.
    /// </summary>
    [System.Diagnostics.DebuggerStepThrough]
    internal static unsafe delegate*<void*> ResolveMethodPointer(delegate*<void*> methodToken)
    {
        System.ModuleHandle module = GetThisModuleHandle();
        System.RuntimeMethodHandle method = module.ResolveMethodHandle((int)(long)(void*)methodToken);
        System.IntPtr pointer = method.GetFunctionPointer();
        return (delegate*<void*>)pointer.ToPointer();
    }
}
