/*
 * Gives managed code one static surface for native calls: C runtime memory, string and file
 * routines, Win32 GDI, metafile, clipboard and file-mapping functions, and a Symbol and
 * SymbolLibrary API whose calls all take the object pointer first. Small managed wrappers sit
 * beside the externs, and they share one rule for teardown: release the object's contents, then
 * free its storage only when bit 0 of the flag argument is set. A second group of members tracks
 * module lifetime. That group covers the progress and exit fields, exit lists whose buffers are
 * stored encoded, a lock depth counted around an object reached through aru, and a GC handle whose
 * string target names the current load stage. Loading runs through InitializeNativeModule, which
 * raises abc before calling aqy and turns any failure into an exception that carries the stored
 * stage text. Unloading runs through OnAppDomainUnload, which runs the exit callback at most once
 * per registration and calls arb when abc falls to zero.
 */
using System;
using System.Diagnostics;
using System.Reflection;
using System.Runtime;
using System.Runtime.CompilerServices;
using System.Runtime.ConstrainedExecution;
using System.Runtime.InteropServices;

internal unsafe partial class Module1
{
    /// <summary>
    /// FixedAddressValueType keeps this static at one address for its whole lifetime, so native
    /// code holding its address keeps seeing the same storage; the same holds for every field
    /// marked this way below. ResetCurrentProgress puts it back to state 0.
    /// </summary>
    [FixedAddressValueType]
    internal static CrtImplementationDetails.Progress.State CurrentProgress;

    /// <summary>
    /// Only ResetInitialized writes this flag in the code shown, and it writes false.
    /// </summary>
    [FixedAddressValueType]
    internal static bool IsInitialized;

    /// <summary>
    /// Cleared to state 0 by ResetShutdownProgress; it follows the same reset pattern as
    /// LoadProgress and ExecuteProgress.
    /// </summary>
    [FixedAddressValueType]
    internal static CrtImplementationDetails.Progress.State ShutdownProgress;

    [FixedAddressValueType]
    internal static CrtImplementationDetails.Progress.State LoadProgress;

    /// <summary>
    /// Works as a run-once gate for the unload callback. OnAppDomainUnload swaps in 1 with
    /// Interlocked.Exchange and continues only if the old value was 0, so two concurrent unload
    /// events run the callback at most once. ResetExitCallbackEntered reopens the gate.
    /// </summary>
    [FixedAddressValueType]
    internal static int ExitCallbackEntered;

    /// <summary>
    /// While this stays 0, OnAppDomainUnload returns without touching the gate, the count or the
    /// callback; ResetExitRegistered puts it back to 0.
    /// </summary>
    [FixedAddressValueType]
    internal static int ExitRegistered;

    [FixedAddressValueType]
    internal static CrtImplementationDetails.Progress.State ExecuteProgress;

    /// <summary>
    /// Capacity of the app-domain exit list, counted in entries rather than bytes.
    /// _initatexit_app_domain sets it to 32 for a 256-byte buffer, which is 32 slots of 8 bytes
    /// each.
    /// </summary>
    [FixedAddressValueType]
    internal static ulong __exit_list_size_app_domain;

    /// <summary>
    /// Holds the value returned by _encode_pointer rather than the raw buffer address, so
    /// _decode_pointer is the matching call before the buffer is used.
    /// </summary>
    [FixedAddressValueType]
    internal static unsafe delegate*<void>* __onexitbegin_app_domain;

    /// <summary>
    /// Starts equal to __onexitbegin_app_domain, so a freshly set up list has begin == end and
    /// holds no entries.
    /// </summary>
    [FixedAddressValueType]
    internal static unsafe delegate*<void>* __onexitend_app_domain;

    /// <summary>
    /// Nesting count for EnsureManagedObject. EnsureManagedObject adds one per call, and
    /// DecrementLockDepth or LeaveLockDepth take one away, calling arv when the count reaches zero.
    /// Example: two Ensure calls give 2; two decrements give 1 and then 0, so arv runs once.
    /// </summary>
    [FixedAddressValueType]
    internal static int LockDepth;

    /// <summary>
    /// Raw value that GetCurrentManagedObject turns back into a GCHandle; null means there is
    /// nothing to convert. SetManagedObject and EnsureManagedObject both clear it to null.
    /// </summary>
    [FixedAddressValueType]
    internal static unsafe void* ManagedHandleValue;

    /// <summary>
    /// Native deallocation used by the Destroy helpers below, and only when bit 0 of their flag is
    /// set.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void delete(void* p0);

    /// <summary>
    /// The '@' prefix lets the C# keyword serve as a method name. The single argument is a byte
    /// count.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void* @new(ulong p0);

    /// <summary>
    /// Returns its argument untouched, so "constructing" this type does no work at all.
    /// </summary>
    internal static unsafe DwfStringUtil* IdentityStringUtil(DwfStringUtil* c)
    {
        return c;
    }

    /// <summary>
    /// Intentionally empty counterpart to IdentityStringUtil, so pairing the two calls has no
    /// effect on the pointed-to memory.
    /// </summary>
    internal static unsafe void DisposeStringUtil(DwfStringUtil* c)
    {
    }

    /// <summary>
    /// Takes a target std.ah and a second std.ah pointer. Each string built this way needs a
    /// matching DestroyNarrowString.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern std.ah* ConstructNarrowString(std.ah* p0, std.ah* p1);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void DestroyNarrowString(std.ah* p0);

    /// <summary>
    /// Returns the character buffer of a std.ah as signed bytes.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern sbyte* NarrowStringData(std.ah* p0);

    /// <summary>
    /// Ignores h and returns c, so this assignment leaves the target exactly as it was.
    /// </summary>
    [SpecialName]
    internal static unsafe std._Container_base_aux* AssignContainerBase(std._Container_base_aux* c, std._Container_base_aux* h)
    {
        return c;
    }

    /// <summary>
    /// Builds a std.ah-style wide string, std.aq, from a character pointer. The other overloads
    /// take an added length, another std.aq, or only the target. DestroyWideString releases any of
    /// them.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern std.aq* ConstructWideString(std.aq* p0, char* p1);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void DestroyWideString(std.aq* p0);

    /// <summary>
    /// Takes a target and a source MoveHandle pointer and returns the target pointer.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern std.MoveHandle* ConstructMoveHandle(std.MoveHandle* p0, std.MoveHandle* p1);

    /// <summary>
    /// Standard CRT stream calls: _wfopen opens a wide path with a wide mode string and returns
    /// null on failure, fread reads count items of the given size and returns the items read, and
    /// fclose closes the stream.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern int fclose(_iobuf* p0);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern ulong fread(void* p0, ulong p1, ulong p2, _iobuf* p3);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern _iobuf* _wfopen(char* p0, char* p1);

    /// <summary>
    /// _wstat64i32 fills a _stat64i32 for a wide path and returns 0 on success, -1 on failure.
    /// _waccess checks a path against an access mode with the same return convention.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern int _wstat64i32(char* p0, _stat64i32* p1);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern int _waccess(char* p0, int p1);

    /// <summary>
    /// Symbol calls have no DllImport; MethodImplOptions.Unmanaged marks their bodies as native,
    /// and PreserveSig keeps the declared signature as is. A symbol's storage is set up by
    /// SymbolConstruct or SymbolInitialize and torn down by SymbolDestroy.
    /// </summary>
    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern DwfSymbolToolkit.Symbol* SymbolConstruct(DwfSymbolToolkit.Symbol* p0);

    /// <summary>
    /// Takes the symbol, a double buffer, an int buffer and an int. Its shape matches
    /// SymbolAddPolygonSet further down.
    /// </summary>
    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern void SymbolAddPolygons(DwfSymbolToolkit.Symbol* p0, double* p1, int* p2, int p3);

    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern void SymbolAddPolyline(DwfSymbolToolkit.Symbol* p0, double* p1, int p2, int p3);

    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern void SymbolSetColor(DwfSymbolToolkit.Symbol* p0, int p1, int p2, int p3);

    /// <summary>
    /// SymbolClear takes only the symbol pointer and returns nothing.
    /// </summary>
    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern void SymbolClear(DwfSymbolToolkit.Symbol* p0);

    /// <summary>
    /// Besides the symbol, takes an untyped data pointer, two ints and four doubles.
    /// </summary>
    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern void SymbolAddImage(DwfSymbolToolkit.Symbol* p0, void* p1, int p2, int p3, double p4, double p5, double p6, double p7);

    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern void SymbolDestroy(DwfSymbolToolkit.Symbol* p0);

    /// <summary>
    /// Name, category and description each have a setter taking a wide string and a getter
    /// returning a char* for the symbol.
    /// </summary>
    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern void SymbolSetName(DwfSymbolToolkit.Symbol* p0, char* p1);

    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern char* SymbolGetName(DwfSymbolToolkit.Symbol* p0);

    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern char* SymbolGetFileName(DwfSymbolToolkit.Symbol* p0);

    /// <summary>
    /// Width and height each have a double setter and a matching double getter.
    /// </summary>
    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern void SymbolSetWidth(DwfSymbolToolkit.Symbol* p0, double p1);

    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern void SymbolSetHeight(DwfSymbolToolkit.Symbol* p0, double p1);

    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern double SymbolGetWidth(DwfSymbolToolkit.Symbol* p0);

    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern double SymbolGetHeight(DwfSymbolToolkit.Symbol* p0);

    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern void SymbolSetCategory(DwfSymbolToolkit.Symbol* p0, char* p1);

    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern char* SymbolGetCategory(DwfSymbolToolkit.Symbol* p0);

    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern void SymbolSetDescription(DwfSymbolToolkit.Symbol* p0, char* p1);

    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern char* SymbolGetDescription(DwfSymbolToolkit.Symbol* p0);

    /// <summary>
    /// Two initialization overloads: one takes a wide string, an untyped pointer and a 64-bit size,
    /// the other takes only the target.
    /// </summary>
    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern DwfSymbolToolkit.Symbol* SymbolInitialize(DwfSymbolToolkit.Symbol* p0, char* p1, void* p2, ulong p3);

    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern DwfSymbolToolkit.Symbol* SymbolInitialize(DwfSymbolToolkit.Symbol* p0);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void* NewArray(ulong p0);

    /// <summary>
    /// CopyException takes a target and a source std.exception; DestroyException releases it.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern std.exception* CopyException(std.exception* p0, std.exception* p1);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void DeleteArray(void* p0);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void DestroyException(std.exception* p0);

    /// <summary>
    /// The SymbolLibrary calls follow the same pointer-first native pattern as the Symbol calls.
    /// LibraryConstruct sets a library up and LibraryDestroy tears it down.
    /// </summary>
    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern void LibraryDestroy(DwfSymbolToolkit.SymbolLibrary* p0);

    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern void LibraryOpen(DwfSymbolToolkit.SymbolLibrary* p0, char* p1);

    /// <summary>
    /// Unlike LibraryOpen, this also takes a char** and an int alongside the path.
    /// </summary>
    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern void LibraryOpenFiltered(DwfSymbolToolkit.SymbolLibrary* p0, char* p1, char** p2, int p3);

    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern void SymbolIterRelease(DwfSymbolToolkit.SymbolIter* p0);

    /// <summary>
    /// Returns the next Symbol* from an iterator that LibraryGetIterator produced.
    /// </summary>
    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern DwfSymbolToolkit.Symbol* SymbolIterNext(DwfSymbolToolkit.SymbolIter* p0);

    /// <summary>
    /// Releases the iterator's contents through SymbolIterRelease first, then returns the storage
    /// with delete only when bit 0 of h is set. With h = 1 both steps run; with h = 0 only the
    /// release runs. Either way c comes back unchanged, and after the delete path it must not be
    /// dereferenced.
    /// </summary>
    internal static unsafe void* DestroySymbolIter(DwfSymbolToolkit.SymbolIter* c, uint h)
    {
        SymbolIterRelease(c);
        if ((h & 1U) != 0)
        {
            delete(c);
        }
        return c;
    }

    /// <summary>
    /// Iterators obtained here are torn down with DestroySymbolIter or SymbolIterRelease.
    /// </summary>
    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern DwfSymbolToolkit.SymbolIter* LibraryGetIterator(DwfSymbolToolkit.SymbolLibrary* p0);

    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern void LibrarySave(DwfSymbolToolkit.SymbolLibrary* p0, char* p1);

    /// <summary>
    /// LibraryFindSymbol looks up a symbol by wide-string name and returns a Symbol*.
    /// LibraryRenameSymbol takes the library and two wide strings.
    /// </summary>
    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern DwfSymbolToolkit.Symbol* LibraryFindSymbol(DwfSymbolToolkit.SymbolLibrary* p0, char* p1);

    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern void LibraryRenameSymbol(DwfSymbolToolkit.SymbolLibrary* p0, char* p1, char* p2);

    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern void LibraryAddSymbol(DwfSymbolToolkit.SymbolLibrary* p0, DwfSymbolToolkit.Symbol* p1);

    /// <summary>
    /// Three construction overloads: with a path, a char** and an int; with a path only; or with
    /// the target alone.
    /// </summary>
    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern DwfSymbolToolkit.SymbolLibrary* LibraryConstruct(DwfSymbolToolkit.SymbolLibrary* p0, char* p1, char** p2, int p3);

    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern DwfSymbolToolkit.SymbolLibrary* LibraryConstruct(DwfSymbolToolkit.SymbolLibrary* p0, char* p1);

    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern DwfSymbolToolkit.SymbolLibrary* LibraryConstruct(DwfSymbolToolkit.SymbolLibrary* p0);

    /// <summary>
    /// IsSymbolLibrary returns an int for a wide path. ListSymbolNames takes a path and an int
    /// pointer and returns a char**.
    /// </summary>
    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern int IsSymbolLibrary(char* p0);

    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern char** ListSymbolNames(char* p0, int* p1);

    /// <summary>
    /// MSVC runtime hooks that register, unregister, size, filter and detect rethrows of native C++
    /// exception objects.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void __CxxUnregisterExceptionObject(void* p0, int p1);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern int __CxxQueryExceptionSize();

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern int __CxxDetectRethrow(void* p0);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern int __CxxRegisterExceptionObject(void* p0, void* p1);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern int __CxxExceptionFilter(void* p0, void* p1, int p2, void* p3);

    /// <summary>
    /// Takes two wide strings and four double pointers, and returns nothing.
    /// </summary>
    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern void GetSymbolExtents(char* p0, char* p1, double* p2, double* p3, double* p4, double* p5);

    /// <summary>
    /// The length overload takes an explicit character count, so the source does not have to be
    /// read up to a terminator.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern std.aq* ConstructWideString(std.aq* p0, char* p1, ulong p2);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern std.aq* ConstructWideString(std.aq* p0, std.aq* p1);

    /// <summary>
    /// Assigns one std.aq from another. The overload at the later char* position assigns from a raw
    /// wide string instead.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern std.aq* AssignWideString(std.aq* p0, std.aq* p1);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern char* WideStringData(std.aq* p0);

    /// <summary>
    /// The bool is marshalled as a single byte (U1), matching a one-byte native bool rather than a
    /// four-byte BOOL.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [return: MarshalAs(UnmanagedType.U1)]
    public static extern bool IsWideStringEmpty(std.aq* p0);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern int GetTextCharset(HDC__* p0);

    /// <summary>
    /// LPtoDP converts the given number of points from logical to device coordinates in place,
    /// using the DC's mapping mode.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern int LPtoDP(HDC__* p0, tagPOINT* p1, int p2);

    /// <summary>
    /// wcstoul and wcstod parse a wide string; the char** receives the position where parsing
    /// stopped, and wcstoul's int is the numeric base.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern uint wcstoul(char* p0, char** p1, int p2);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern double wcstod(char* p0, char** p1);

    /// <summary>
    /// Compares a std.aq with a raw wide string and returns a one-byte bool.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [return: MarshalAs(UnmanagedType.U1)]
    public static extern bool WideStringEquals(std.aq* p0, char* p1);

    /// <summary>
    /// Sets or queries the CRT locale for the given category; a null locale string only queries.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern char* _wsetlocale(int p0, char* p1);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern char* wcsstr(char* p0, char* p1);

    /// <summary>
    /// GetPath copies the DC's current path into the point and type arrays; with a count of 0 it
    /// returns how many points are needed. FlattenPath turns the path's curves into line segments
    /// first.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern int GetPath(HDC__* p0, tagPOINT* p1, byte* p2, int p3);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern int FlattenPath(HDC__* p0);

    /// <summary>
    /// Returns OPAQUE (2) or TRANSPARENT (1), or 0 on failure.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern int GetBkMode(HDC__* p0);

    /// <summary>
    /// GetObjectType classifies a GDI handle. The next three calls read the DC's text alignment,
    /// text color and background color.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern uint GetObjectType(void* p0);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern uint GetTextAlign(HDC__* p0);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern uint GetTextColor(HDC__* p0);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern uint GetBkColor(HDC__* p0);

    /// <summary>
    /// Math.Abs throws OverflowException for int.MinValue, because +2147483648 does not fit in an
    /// int.
    /// </summary>
    internal static unsafe int AbsoluteValue(int _X)
    {
        return Math.Abs(_X);
    }

    /// <summary>
    /// Turns a comparison result where 0 means "equal" into a 1/0 flag: ali returning 0 gives 1,
    /// and any other value gives 0. BrushesEqual and FontsEqual below do the same with ald and amb.
    /// </summary>
    internal static unsafe int EdgePensEqual(MetaEdgePen* c, MetaEdgePen* pen)
    {
        return ali(c, pen) == 0 ? 1 : 0;
    }

    internal static unsafe int BrushesEqual(MetaBrush* c, MetaBrush* brush)
    {
        return ald(c, brush) == 0 ? 1 : 0;
    }

    internal static unsafe int FontsEqual(MetaFont* c, MetaFont* font)
    {
        return amb(c, font) == 0 ? 1 : 0;
    }

    /// <summary>
    /// The cast only reinterprets the pointer; nothing is converted, so amm reads the MetaEdgePen
    /// memory as if it were a MetaLinePen.
    /// </summary>
    internal static unsafe void ReleaseEdgePen(MetaEdgePen* c)
    {
        amm((MetaLinePen*)c);
    }

    /// <summary>
    /// Returns 1 only when the DC's background mode is OPAQUE (2). TRANSPARENT and a failed
    /// GetBkMode, which returns 0, both give 0.
    /// </summary>
    internal static unsafe int IsBkModeOpaque(Autodesk.Gis.DwfToolkit.EmfReader* c, HDC__* hEnumDC)
    {
        return GetBkMode(hEnumDC) == 2 ? 1 : 0;
    }

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern int GetObjectW(void* h, int c, void* pv);

    /// <summary>
    /// Forwards to the wide-character GetObjectW. With pv null, GetObjectW returns the buffer size
    /// needed; otherwise it returns the bytes written.
    /// </summary>
    internal static unsafe int GetObject(void* h, int c, void* pv)
    {
        return GetObjectW(h, c, pv);
    }

    /// <summary>
    /// Decodes a fixed-point int with six fraction bits. The low 6 bits count 64ths (0.015625
    /// each), and the arithmetic shift supplies the whole part. Example: 100 gives 36/64 + 1 =
    /// 1.5625. For -32, the low bits give 32/64 = 0.5 and -32 &gt;&gt; 6 gives -1, so the result is
    /// -0.5.
    /// </summary>
    internal static unsafe float FixedToFloat(GlyphPolygonizer* c, int val)
    {
        return (float)((val & 63) * 0.015625 + (val >> 6));
    }

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void* GetCurrentObject(HDC__* p0, uint p1);

    /// <summary>
    /// Forwards to the native single-precision cosf; SineF does the same with sinf.
    /// </summary>
    internal static float CosineF(float _X)
    {
        return cosf(_X);
    }

    /// <summary>
    /// A handle from FindFirstFileW has to be closed with FindClose. On failure it is
    /// INVALID_HANDLE_VALUE rather than null.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern int FindClose(void* p0);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void* FindFirstFileW(char* p0, _WIN32_FIND_DATAW* p1);

    /// <summary>
    /// CreateEnhMetaFileW returns a recording DC. CloseEnhMetaFile ends the recording and returns
    /// the metafile handle, which is later freed with DeleteEnhMetaFile.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern HENHMETAFILE__* CloseEnhMetaFile(HDC__* p0);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern HDC__* CreateEnhMetaFileW(HDC__* p0, char* p1, tagRECT* p2, char* p3);

    /// <summary>
    /// Fills a tagENHMETAHEADER of the given size from a metafile handle, as does GetEnhMetaFileW
    /// for a file on disk.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern uint GetEnhMetaFileHeader(HENHMETAFILE__* p0, uint p1, tagENHMETAHEADER* p2);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern int DeleteEnhMetaFile(HENHMETAFILE__* p0);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern HENHMETAFILE__* GetEnhMetaFileW(char* p0);

    /// <summary>
    /// Clipboard order: OpenClipboard, then IsClipboardFormatAvailable or GetClipboardData, then
    /// CloseClipboard. Handles from GetClipboardData belong to the clipboard and stay valid only
    /// while it is open.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern int CloseClipboard();

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void* GetClipboardData(uint p0);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern int IsClipboardFormatAvailable(uint p0);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern int OpenClipboard(HWND__* p0);

    /// <summary>
    /// The size field of the _OSVERSIONINFOW has to be set before the call, or the call fails.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern int GetVersionExW(_OSVERSIONINFOW* p0);

    /// <summary>
    /// Path bracket order: BeginPath, drawing calls such as MoveToEx, then EndPath. Only after that
    /// do FlattenPath and GetPath see the result.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern int EndPath(HDC__* p0);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern int MoveToEx(HDC__* p0, int p1, int p2, tagPOINT* p3);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern int BeginPath(HDC__* p0);

    /// <summary>
    /// wcsncpy adds no terminator when the source holds at least the given number of characters.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern char* wcsncpy(char* p0, char* p1, ulong p2);

    /// <summary>
    /// Plays one enhanced-metafile record into a DC using the handle table of the enumeration.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern int PlayEnhMetaFileRecord(HDC__* p0, tagHANDLETABLE* p1, tagENHMETARECORD* p2, uint p3);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern int GetCurrentPositionEx(HDC__* p0, tagPOINT* p1);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern int ReleaseDC(HWND__* p0, HDC__* p1);

    /// <summary>
    /// Called with a null buffer and size 0, this returns the buffer size the outline needs.
    /// GDI_ERROR signals failure.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern uint GetGlyphOutlineW(HDC__* p0, uint p1, uint p2, _GLYPHMETRICS* p3, uint p4, void* p5, _MAT2* p6);

    /// <summary>
    /// Returns the object that was selected before. That object should be selected back before the
    /// new one is deleted.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void* SelectObject(HDC__* p0, void* p1);

    /// <summary>
    /// A DC from GetDC is returned with ReleaseDC for the same window.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern HDC__* GetDC(HWND__* p0);

    /// <summary>
    /// Fonts from CreateFontIndirectW are freed with DeleteObject once they are no longer selected
    /// into any DC.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern HFONT__* CreateFontIndirectW(tagLOGFONTW* p0);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern int DeleteObject(void* p0);

    /// <summary>
    /// Case-insensitive wide string comparison returning &lt;0, 0 or &gt;0.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern int _wcsicmp(char* p0, char* p1);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern float sinf(float p0);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern float cosf(float p0);

    internal static unsafe float SineF(float _X)
    {
        return sinf(_X);
    }

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void free(void* p0);

    /// <summary>
    /// realloc returns null on failure and leaves the old block allocated.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void* realloc(void* p0, ulong p1);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void* malloc(ulong p0);

    /// <summary>
    /// Forwards to the CRT free, so only blocks from malloc or realloc belong here.
    /// </summary>
    internal static unsafe void FreeMemory(void* memPtr)
    {
        free(memPtr);
    }

    /// <summary>
    /// Rounds half away from zero. The cast truncates toward zero, so ±0.5 is added first.
    /// Examples: 2.5 → 3.0 → 3; -2.5 → -3.0 → -3; -2.4 → -2.9 → -2. Doubles outside int range give
    /// an unspecified value in an unchecked cast.
    /// </summary>
    internal static unsafe int RoundToInt(MetaTransform* c, double x)
    {
        int h;
        if (x < 0)
        {
            h = (int)(x - 0.5);
        }
        else
        {
            h = (int)(x + 0.5);
        }
        return h;
    }

    /// <summary>
    /// Builds an empty std.aq in the target storage, as AcquireAbcWidths uses it.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern std.aq* ConstructWideString(std.aq* p0);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern std.aq* AssignWideString(std.aq* p0, char* p1);

    /// <summary>
    /// With a null buffer, GetOutlineTextMetricsW returns the size that _OUTLINETEXTMETRICW needs.
    /// It fails for fonts without outlines.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern uint GetOutlineTextMetricsW(HDC__* p0, uint p1, _OUTLINETEXTMETRICW* p2);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern int GetTextMetricsW(HDC__* p0, tagTEXTMETRICW* p1);

    /// <summary>
    /// GetDeviceCaps reads one capability index of a DC, and GetSystemMetrics reads one system
    /// metric.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern int GetDeviceCaps(HDC__* p0, int p1);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern int GetSystemMetrics(int p0);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void* GetStockObject(int p0);

    /// <summary>
    /// Fills one _ABC per character in the inclusive first-to-last range. It works only for
    /// TrueType-style fonts.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern int GetCharABCWidthsW(HDC__* p0, uint p1, uint p2, _ABC* p3);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern int GetRasterizerCaps(_RASTERIZER_STATUS* p0, uint p1);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern uint GetVersion();

    /// <summary>
    /// Treats the start of a MetaABCWidthsInfo as a std.aq and destroys it, then frees the whole
    /// block only when bit 0 of h is set. With h = 0 it behaves like ReleaseAbcWidths.
    /// </summary>
    internal static unsafe void* DestroyAbcWidths(MetaABCWidthsInfo* c, uint h)
    {
        DestroyWideString((std.aq*)c);
        if ((h & 1U) != 0)
        {
            delete(c);
        }
        return c;
    }

    internal static unsafe void ReleaseAbcWidths(MetaABCWidthsInfo* c)
    {
        DestroyWideString((std.aq*)c);
    }

    /// <summary>
    /// Constructs the leading std.aq before anything else touches the object. ReleaseAbcWidths or
    /// DestroyAbcWidths has to follow, or the string's contents stay allocated.
    /// </summary>
    internal static unsafe MetaABCWidthsInfo* AcquireAbcWidths(MetaABCWidthsInfo* c)
    {
        ConstructWideString((std.aq*)c);
        return c;
    }

    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern int __crt_dll_initialize();

    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern int __crt_dll_terminate();

    /// <summary>
    /// Forwards to the wide-character GetTextMetricsW, which returns nonzero on success.
    /// </summary>
    internal static unsafe int GetTextMetrics(HDC__* hdc, tagTEXTMETRICW* lptm)
    {
        return GetTextMetricsW(hdc, lptm);
    }

    /// <summary>
    /// Reads one 16-bit unit and does not combine surrogate pairs, so a pair yields only its first
    /// half; the terminator yields 0.
    /// </summary>
    internal static unsafe uint _wcsnextc(char* _Cpc)
    {
        return *(ushort*)_Cpc;
    }

    /// <summary>
    /// Returns 1 (TRUE) for every reason code without looking at any argument.
    /// </summary>
    internal static unsafe int HandleDllMain(HINSTANCE__* hModule, uint dwReason, void* lpvReserved)
    {
        return 1;
    }

    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern void SymbolSetRotation(DwfSymbolToolkit.Symbol* p0, double p1);

    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern void SymbolSetScale(DwfSymbolToolkit.Symbol* p0, double p1);

    /// <summary>
    /// SymbolSetFilled and SymbolSetClosed marshal their bool as one byte (U1).
    /// </summary>
    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern void SymbolSetFilled(DwfSymbolToolkit.Symbol* p0, [MarshalAs(UnmanagedType.U1)] bool p1);

    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern void SymbolSetClosed(DwfSymbolToolkit.Symbol* p0, [MarshalAs(UnmanagedType.U1)] bool p1);

    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern void SymbolSetFont(DwfSymbolToolkit.Symbol* p0, char* p1);

    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern void SymbolAddText(DwfSymbolToolkit.Symbol* p0, double p1, double p2, char* p3);

    /// <summary>
    /// Besides the symbol, takes four doubles, an int and two more doubles.
    /// </summary>
    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern void SymbolAddArc(DwfSymbolToolkit.Symbol* p0, double p1, double p2, double p3, double p4, int p5, double p6, double p7);

    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern void SymbolAddPolygonSet(DwfSymbolToolkit.Symbol* p0, double* p1, int* p2, int p3);

    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern void SymbolAddPoints(DwfSymbolToolkit.Symbol* p0, double* p1, int p2, int p3);

    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern void SymbolSetLineWidth(DwfSymbolToolkit.Symbol* p0, double p1);

    /// <summary>
    /// File-mapping order: CreateFileW, then CreateFileMappingW, then MapViewOfFile. Teardown runs
    /// in reverse: UnmapViewOfFile, then CloseHandle on the mapping and on the file.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern int UnmapViewOfFile(void* p0);

    /// <summary>
    /// Converts old-style metafile bytes into an enhanced metafile handle, using the reference DC
    /// and the tagMETAFILEPICT for sizing.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern HENHMETAFILE__* SetWinMetaFileBits(uint p0, byte* p1, HDC__* p2, tagMETAFILEPICT* p3);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void* MapViewOfFile(void* p0, uint p1, uint p2, uint p3, ulong p4);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern int CloseHandle(void* p0);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void* CreateFileMappingW(void* p0, _SECURITY_ATTRIBUTES* p1, uint p2, uint p3, uint p4, char* p5);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void* CreateFileW(char* p0, uint p1, uint p2, _SECURITY_ATTRIBUTES* p3, uint p4, uint p5, void* p6);

    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern unsafe void* _getFiberPtrId();

    /// <summary>
    /// _amsg_exit reports a runtime error code and ends the process.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void _amsg_exit(int p0);

    [System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    public static extern void __security_init_cookie();

    /// <summary>
    /// Sleep pauses the calling thread for the given number of milliseconds.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void Sleep(uint p0);

    /// <summary>
    /// Native helpers that raise module-load exceptions. The nested form keeps both the original
    /// error and a later cleanup error.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void ThrowModuleLoadException(string p0, Exception p1);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void ThrowModuleLoadException(string p0);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void RaiseModuleLoadError();

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void ThrowNestedModuleLoadException(Exception p0, Exception p1);

    /// <summary>
    /// Used by RegisterUnloadEvents to hook OnAppDomainUnload.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void RegisterModuleUninitializer(EventHandler p0);

    /// <summary>
    /// Runs CRT exit processing without ending the process, so CleanupExitState can call it during
    /// teardown.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void _cexit();

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern int __FrameUnwindFilter(_EXCEPTION_POINTERS* p0);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void terminate();

    /// <summary>
    /// RegisterFacet takes a std.locale.facet pointer and returns one. LockitEnter and LockitLeave
    /// take a lock id, and _Fac_tidy_m pairs them.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern std.locale.facet* RegisterFacet(std.locale.facet* p0);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void LockitEnter(int p0);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void LockitLeave(int p0);

    /// <summary>
    /// Frees every node of the list headed by adn while holding lock 0. LockitEnter sits in the
    /// finally block of an empty try, so an abort cannot land between taking the lock and setting
    /// locked. The outer finally then leaves the lock only when it was actually taken.
    /// </summary>
    internal static unsafe void _Fac_tidy_m()
    {
        std._Fac_node* node;
        int lockId = 0;
        bool locked = false;
        System.Runtime.CompilerServices.RuntimeHelpers.PrepareConstrainedRegions();
        try
        {
            System.Runtime.CompilerServices.RuntimeHelpers.PrepareConstrainedRegions();
            try { }
            finally
            {
                LockitEnter(lockId);
                locked = true;
            }
            while (adn != null)
            {
                node = adn;
                // The first pointer-sized field of a node is read as the link to the next node.
                // adn moves forward before the current node is destroyed, because DestroyFacNode
                // with flag 1 frees that memory. On exit adn is null.
                adn = *(std._Fac_node**)adn;
                DestroyFacNode(node, 1U);
            }
        }
        finally
        {
            if (locked)
            {
                LockitLeave(lockId);
            }
        }
    }

    /// <summary>
    /// Same release-then-optional-delete pattern as DestroySymbolIter, with arn doing the release.
    /// </summary>
    internal static unsafe void* DestroyFacNode(std._Fac_node* c, uint h)
    {
        arn(c);
        if ((h & 1U) != 0)
        {
            delete(c);
        }
        return c;
    }

    /// <summary>
    /// Ignores h and returns c, leaving the target unchanged.
    /// </summary>
    [SpecialName]
    internal static unsafe std.CopyHandle* AssignBhHandle(std.CopyHandle* c, std.CopyHandle* h)
    {
        return c;
    }

    /// <summary>
    /// FromIntPtr rebuilds the GCHandle from the stored pointer, and the handle itself, a struct,
    /// comes back boxed as ValueType. When the pointer is null the result is null.
    /// </summary>
    [DebuggerStepThrough]
    internal static unsafe System.ValueType GetCurrentManagedObject()
    {
        if (ManagedHandleValue != null)
        {
            System.IntPtr intPtr = new System.IntPtr(ManagedHandleValue);
            return (System.ValueType)System.Runtime.InteropServices.GCHandle.FromIntPtr(intPtr);
        }
        return null;
    }

    /// <summary>
    /// Clears the stored pointer before handing the value to art.
    /// </summary>
    [DebuggerStepThrough]
    internal static unsafe void SetManagedObject(object value)
    {
        ManagedHandleValue = null;
        art(value);
    }

    /// <summary>
    /// True exactly when aru returns a non-null reference.
    /// </summary>
    [DebuggerStepThrough]
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool HasManagedObject()
    {
        int result;
        if (aru() == null)
        {
            result = 0;
        }
        else
        {
            result = 1;
        }
        return (byte)result != 0;
    }

    /// <summary>
    /// Creates and installs a fresh object only when none exists, and in that case resets LockDepth
    /// to 0. Every call then adds one, so the first call leaves depth 1. Each call must be balanced
    /// by DecrementLockDepth or LeaveLockDepth.
    /// </summary>
    [DebuggerStepThrough]
    internal static unsafe void EnsureManagedObject()
    {
        if (!HasManagedObject())
        {
            object value = new object();
            ManagedHandleValue = null;
            art(value);
            LockDepth = 0;
        }
        LockDepth = LockDepth + 1;
    }

    /// <summary>
    /// If decrements outnumber Ensure calls, the depth passes zero into negative values and arv is
    /// not called again.
    /// </summary>
    [DebuggerStepThrough]
    internal static void DecrementLockDepth()
    {
        LockDepth = LockDepth + -1;
        if (LockDepth == 0)
        {
            arv();
        }
    }

    /// <summary>
    /// Monitor.Enter throws ArgumentNullException when aru returns null, so this needs an object to
    /// exist already; TryEnterObjectLock checks first.
    /// </summary>
    [DebuggerStepThrough]
    internal static void EnterObjectLock()
    {
        System.Threading.Monitor.Enter(aru());
    }

    /// <summary>
    /// Monitor.Exit throws SynchronizationLockException unless the calling thread holds this
    /// object's lock, so it must pair with a prior enter on the same thread.
    /// </summary>
    [DebuggerStepThrough]
    internal static void ExitObjectLock()
    {
        System.Threading.Monitor.Exit(aru());
    }

    /// <summary>
    /// Returns whether the lock was actually taken. Callers should call TryExitObjectLock only when
    /// this returned true.
    /// </summary>
    [DebuggerStepThrough]
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool TryEnterObjectLock()
    {
        bool entered = false;
        if (HasManagedObject())
        {
            System.Threading.Monitor.Enter(aru());
            entered = true;
        }
        return entered;
    }

    [DebuggerStepThrough]
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool TryExitObjectLock()
    {
        bool exited = false;
        if (HasManagedObject())
        {
            System.Threading.Monitor.Exit(aru());
            exited = true;
        }
        return exited;
    }

    /// <summary>
    /// Always adds one to LockDepth through EnsureManagedObject, even when the check then returns
    /// false.
    /// </summary>
    [DebuggerStepThrough]
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool EnsureAndCheckManagedObject()
    {
        EnsureManagedObject();
        return HasManagedObject();
    }

    [DebuggerStepThrough]
    internal static void LeaveLockDepth()
    {
        LockDepth = LockDepth + -1;
        if (LockDepth == 0)
        {
            arv();
        }
    }

    /// <summary>
    /// Allocates 256 bytes (32 slots of 8) for the exit list. Begin and end (aew, aex) get the same
    /// encoded pointer, which marks the list as empty, and aev gets the capacity of 32. Returns 1
    /// on success and 0 when no object is present. AllocHGlobal throws OutOfMemoryException rather
    /// than returning null.
    /// </summary>
    [DebuggerStepThrough]
    internal static unsafe int _initatexit_m()
    {
        bool ready = EnsureAndCheckManagedObject();
        int result = 0;
        if (ready)
        {
            System.IntPtr intPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(256);
            aew = (delegate*<void>*)_encode_pointer(intPtr.ToPointer());
            aex = aew;
            aev = 32UL;
            result = 1;
        }
        return result;
    }

    /// <summary>
    /// Same setup for the app-domain list fields, except that it returns 1 even when no object was
    /// found and nothing was allocated.
    /// </summary>
    [DebuggerStepThrough]
    internal static unsafe int _initatexit_app_domain()
    {
        bool ready = EnsureAndCheckManagedObject();
        if (ready)
        {
            System.IntPtr intPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(256);
            __onexitbegin_app_domain = (delegate*<void>*)_encode_pointer(intPtr.ToPointer());
            __onexitend_app_domain = __onexitbegin_app_domain;
            __exit_list_size_app_domain = 32UL;
        }
        return 1;
    }

    /// <summary>
    /// A nonzero result from _atexit_m_appdomain counts as failure. In that case the process ends
    /// through abort instead of going on without the registration.
    /// </summary>
    internal static unsafe void _AtModuleExit_m(delegate*<void> pf)
    {
        if (_atexit_m_appdomain(pf) != 0)
        {
            abort();
        }
    }

    /// <summary>
    /// Takes the module of CrtImplementationDetails.ThisModule, which is the module whose tokens
    /// ResolveMethodPointer resolves.
    /// </summary>
    [DebuggerStepThrough]
    internal static System.ModuleHandle GetThisModuleHandle()
    {
        System.Type type = typeof(CrtImplementationDetails.ThisModule);
        return type.Module.ModuleHandle;
    }

    /// <summary>
    /// The incoming pointer value is read as a metadata token. Casting through nint to int keeps
    /// only its low 32 bits.
    /// </summary>
    [DebuggerStepThrough]
    internal static unsafe delegate*<void*> ResolveMethodPointer(delegate*<void*> methodToken)
    {
        System.IntPtr functionPointer;
        System.RuntimeMethodHandle handle;
        System.ModuleHandle moduleHandle = GetThisModuleHandle();
        // The token must belong to the module of CrtImplementationDetails.ThisModule. Otherwise ResolveMethodHandle
        // throws.
        handle = moduleHandle.ResolveMethodHandle((int)(nint)methodToken);
        // GetFunctionPointer yields the native entry point of the resolved method, and that
        // address is returned as the function pointer.
        functionPointer = handle.GetFunctionPointer();
        return (delegate*<void*>)functionPointer.ToPointer();
    }

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void abort();

    /// <summary>
    /// _encode_pointer hides a pointer value and _decode_pointer reverses it; _encoded_null gives
    /// the encoded form of null.
    /// </summary>
    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void* _encode_pointer(void* p0);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void* _decode_pointer(void* p0);

    [DllImport("", EntryPoint = "", SetLastError = true, CallingConvention = CallingConvention.Cdecl), System.Security.SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    public static extern void* _encoded_null();

    /// <summary>
    /// Returns false only when __native_dllmain_reason holds uint.MaxValue, and true for any other
    /// value.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool IsDllMainUnset()
    {
        int result;
        if (__native_dllmain_reason == uint.MaxValue)
        {
            result = 0;
        }
        else
        {
            result = 1;
        }
        return (byte)result != 0;
    }

    /// <summary>
    /// Reason 1 is DLL_PROCESS_ATTACH and reason 0 is DLL_PROCESS_DETACH; each of these two checks
    /// matches exactly one value.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool IsDllMainProcessAttach()
    {
        int result;
        if (__native_dllmain_reason == 1)
        {
            result = 1;
        }
        else
        {
            result = 0;
        }
        return (byte)result != 0;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool IsDllMainProcessDetach()
    {
        int result;
        if (__native_dllmain_reason == 0)
        {
            result = 1;
        }
        else
        {
            result = 0;
        }
        return (byte)result != 0;
    }

    /// <summary>
    /// True unless __native_vcclrit_reason holds uint.MaxValue.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool IsVcclritStarted()
    {
        int result;
        if (__native_vcclrit_reason == uint.MaxValue)
        {
            result = 0;
        }
        else
        {
            result = 1;
        }
        return (byte)result != 0;
    }

    /// <summary>
    /// Trace: if the DllMain reason is uint.MaxValue the answer is true. Otherwise, a vcclrit
    /// reason other than uint.MaxValue gives true. Otherwise, true only when the DllMain reason is
    /// neither 1 nor 0. Examples: DllMain 1 with vcclrit MaxValue gives false; DllMain 2 with
    /// vcclrit MaxValue gives true; DllMain 0 with vcclrit 5 gives true.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool CanRunNativeInit()
    {
        int result;
        int result2;
        if (__native_dllmain_reason == uint.MaxValue)
        {
            result2 = 0;
        }
        else
        {
            result2 = 1;
        }
        if ((byte)result2 == 0)
        {
            return true;
        }
        int result3;
        if (__native_vcclrit_reason == uint.MaxValue)
        {
            result3 = 0;
        }
        else
        {
            result3 = 1;
        }
        if ((byte)result3 != 0)
        {
            return true;
        }
        if (__native_dllmain_reason != 1 && __native_dllmain_reason != 0)
        {
            result = 1;
        }
        else
        {
            result = 0;
        }
        return (byte)result != 0;
    }

    /// <summary>
    /// Returns 0; apart from that, its only effect is GC.KeepAlive on a boxed int.
    /// </summary>
    internal static unsafe int KeepAliveCookie(void* cookie)
    {
        System.GC.KeepAlive(int.MaxValue);
        return 0;
    }

    /// <summary>
    /// &amp;&amp; binds tighter than ||, so the test reads (aqg() &amp;&amp; !aay) || (aqh()
    /// &amp;&amp; !abb &amp;&amp; agd == 0). Short-circuiting means aqh is not called when the
    /// first pair already holds.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool ShouldRunAppExit()
    {
        int result;
        if (aqg() && !aay || aqh() && !abb && (int)agd == 0)
        {
            result = 1;
        }
        else
        {
            result = 0;
        }
        return (byte)result != 0;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool GetExitFlag()
    {
        return aba;
    }

    /// <summary>
    /// The Reset methods write single fields back to zero or false; none of them touches the other
    /// fields.
    /// </summary>
    internal static void ResetExitRegistered()
    {
        ExitRegistered = 0;
    }

    internal static void ResetExitCallbackEntered()
    {
        ExitCallbackEntered = 0;
    }

    internal static void ResetInitialized()
    {
        IsInitialized = false;
    }

    internal static void ResetCurrentProgress()
    {
        CurrentProgress = (CrtImplementationDetails.Progress.State)0;
    }

    internal static void ResetLoadProgress()
    {
        LoadProgress = (CrtImplementationDetails.Progress.State)0;
    }

    internal static void ResetExecuteProgress()
    {
        ExecuteProgress = (CrtImplementationDetails.Progress.State)0;
    }

    internal static void ResetShutdownProgress()
    {
        ShutdownProgress = (CrtImplementationDetails.Progress.State)0;
    }

    /// <summary>
    /// The message goes into the handle before aqk runs, so anyone who reads the handle target
    /// after a failure sees this stage's text.
    /// </summary>
    internal static unsafe void ReportAppDomainInitFailure(CrtImplementationDetails.LanguageSupport* c)
    {
        SetGcHandleTarget((LongValue*)c, "The C++ module failed to load while attempting to initialize the default appdomain.\n");
        aqk();
    }

    /// <summary>
    /// The message is stored before registration so that a failure while hooking the unload event
    /// is reported with this text. OnAppDomainUnload becomes the handler.
    /// </summary>
    [DebuggerStepThrough]
    internal static unsafe void RegisterUnloadEvents(CrtImplementationDetails.LanguageSupport* c)
    {
        SetGcHandleTarget((LongValue*)c, "The C++ module failed to load during registration for the unload events.\n");
        EventHandler handler = new EventHandler(OnAppDomainUnload);
        RegisterModuleUninitializer(handler);
    }

    internal static void InvokeAppExitCallback()
    {
        _app_exit_callback();
    }

    /// <summary>
    /// Runs the exit callback and clears aay. _cexit runs only while abk is set, and abk is then
    /// cleared, so a second call skips CRT exit processing. agd goes back to 0 and abb is cleared;
    /// the result is always 0.
    /// </summary>
    internal static unsafe int CleanupExitState(void* cookie)
    {
        _exit_callback();
        aay = false;
        if (abk)
        {
            _cexit();
            agd = (__enative_startup_state)0;
            abk = false;
        }
        abb = false;
        return 0;
    }

    /// <summary>
    /// ReliabilityContract and PrePrepareMethod ask for this method to be prepared ahead of time,
    /// so it can run during unload without first being compiled.
    /// </summary>
    [ReliabilityContract(Consistency.WillNotCorruptState, Cer.Success), PrePrepareMethod]
    internal static void OnAppDomainUnload(object source, EventArgs arguments)
    {
        if (ExitRegistered != 0 && System.Threading.Interlocked.Exchange(ref ExitCallbackEntered, 1) == 0)
        {
            // abc is decremented before the callback runs, and only the caller that brings it to
            // zero calls arb afterward. Example: abc 1 → 0 means arb runs; abc 2 → 1 means it does
            // not.
            bool lastRelease = System.Threading.Interlocked.Decrement(ref abc) == 0;
            _app_exit_callback();
            if (lastRelease)
            {
                arb();
            }
        }
    }

    /// <summary>
    /// Undoes the increment from InitializeNativeModule and runs the exit callback without the
    /// ExitCallbackEntered gate. If that cleanup throws, the load error and the cleanup error are
    /// raised together as a nested exception.
    /// </summary>
    [ReliabilityContract(Consistency.WillNotCorruptState, Cer.Success), DebuggerStepThrough]
    internal static unsafe void ReleaseLoadLockOnFailure(CrtImplementationDetails.LanguageSupport* c, Exception innerException)
    {
        try
        {
            bool lastRelease = System.Threading.Interlocked.Decrement(ref abc) == 0;
            InvokeAppExitCallback();
            if (lastRelease)
            {
                arb();
            }
        }
        catch (Exception ccinternal)
        {
            ThrowNestedModuleLoadException(innerException, ccinternal);
        }
    }

    [ReliabilityContract(Consistency.WillNotCorruptState, Cer.Success), DebuggerStepThrough]
    internal static unsafe void InitializeNativeModule(CrtImplementationDetails.LanguageSupport* c)
    {
        // Tracks whether abc was actually raised, so the failure path undoes the increment only
        // when it happened.
        bool countRaised = false;
        System.Runtime.CompilerServices.RuntimeHelpers.PrepareConstrainedRegions();
        try
        {
            // The stage text is stored before any work, so the catch block can report it through
            // GetGcHandleTarget.
            SetGcHandleTarget((LongValue*)c, "The C++ module failed to load.\n");
            System.Runtime.CompilerServices.RuntimeHelpers.PrepareConstrainedRegions();
            // The count is raised inside an empty try's finally block. An abort therefore cannot
            // leave the count raised while countRaised stays false.
            try { }
            finally
            {
                System.Threading.Interlocked.Increment(ref abc);
                countRaised = true;
            }
            // aqy runs only after the count is raised, so an exception from it always finds
            // countRaised true.
            aqy(c);
        }
        catch (Exception ccinternal)
        {
            if (countRaised)
            {
                ReleaseLoadLockOnFailure(c, ccinternal);
            }
            // Always throws, whether or not cleanup ran, passing the stored stage message and the
            // original exception.
            ThrowModuleLoadException(GetGcHandleTarget((LongValue*)c), ccinternal);
        }
    }

    /// <summary>
    /// Stores a new GC handle in the first 8 bytes of c. This has to happen before
    /// SetGcHandleTarget or GetGcHandleTarget, and FreeGcHandleHolder releases it.
    /// </summary>
    internal static unsafe CrtImplementationDetails.LanguageSupport* CreateGcHandleHolder(CrtImplementationDetails.LanguageSupport* c)
    {
        AllocGcHandle((LongValue*)c);
        return c;
    }

    internal static unsafe void FreeGcHandleHolder(CrtImplementationDetails.LanguageSupport* c)
    {
        FreeGcHandle((LongValue*)c);
    }

    /// <summary>
    /// GCHandle.Alloc(null) makes a normal handle with no target. Its IntPtr form is written as a
    /// 64-bit value at c.
    /// </summary>
    [DebuggerStepThrough]
    internal static unsafe LongValue* AllocGcHandle(LongValue* c)
    {
        System.IntPtr intPtr = (System.IntPtr)System.Runtime.InteropServices.GCHandle.Alloc(null);
        *(long*)c = (long)intPtr;
        return c;
    }

    /// <summary>
    /// Frees the handle, then zeroes the slot. Converting zero back to a GCHandle throws
    /// InvalidOperationException, so a second free on the same slot fails instead of freeing twice.
    /// </summary>
    [DebuggerStepThrough]
    internal static unsafe void FreeGcHandle(LongValue* c)
    {
        System.IntPtr intPtr = new System.IntPtr(*(long*)c);
        System.Runtime.InteropServices.GCHandle value = (System.Runtime.InteropServices.GCHandle)intPtr;
        value.Free();
        *(long*)c = 0L;
    }

    /// <summary>
    /// Replaces the handle's target, so each stage message overwrites the previous one and a reader
    /// sees the latest stage. Returns c unchanged.
    /// </summary>
    [DebuggerStepThrough]
    internal static unsafe LongValue* SetGcHandleTarget(LongValue* c, string t)
    {
        System.IntPtr intPtr = new System.IntPtr(*(long*)c);
        System.Runtime.InteropServices.GCHandle gCHandle = (System.Runtime.InteropServices.GCHandle)intPtr;
        gCHandle.Target = t;
        return c;
    }

    /// <summary>
    /// Yields null if no message was ever set, since the handle starts with a null target. A
    /// non-string target would throw InvalidCastException, but only SetGcHandleTarget writes it,
    /// and always with a string.
    /// </summary>
    internal static unsafe string GetGcHandleTarget(LongValue* c)
    {
        System.IntPtr intPtr = new System.IntPtr(*(long*)c);
        System.Runtime.InteropServices.GCHandle gCHandle = (System.Runtime.InteropServices.GCHandle)intPtr;
        return (string)gCHandle.Target;
    }
}
