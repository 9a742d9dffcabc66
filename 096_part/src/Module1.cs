/*
 * Connects managed code to native geometry and runtime routines. It declares many Cdecl entry
 * points that pass raw pointers to polygon, segment, point, number, list and string structures,
 * and wraps a few of them in helpers that reinterpret container pointers as dlist. The error
 * handlers turn native char* messages into managed exceptions, one exception type per kind of
 * operation. The rest is module start-up and shutdown bookkeeping: static progress flags, a domain
 * counter raised inside constrained regions, a failure message kept through a GCHandle stored in
 * LanguageSupport, a reference-counted lock, and two exit lists whose start pointers are stored
 * encoded. Initialize sets the failure message before it raises the counter, so a failure reports
 * the latest text and is undone only if the counter actually went up.
 */
using Microsoft.VisualC;
using System;
using System.Diagnostics;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.ConstrainedExecution;
using System.Runtime.InteropServices;
using System.Security;
using System.Threading;
using c;
using leda;
using Renritor.Exception;
using Renritor.Graphic;
using Renritor.PlaneGeometry;
using Renritor.SpatialService;
using Renritor.SpaceGeometry;

internal partial class Module1
{
    /// <summary>
    /// FixedAddressValueType keeps this static value-type field at one address for its whole
    /// lifetime, so native code can keep a pointer to it across garbage collections. The same
    /// attribute is on every field below. ResetInitializedVtables puts this one back to
    /// Progress.State.NotStarted.
    /// </summary>
    [FixedAddressValueType]
    internal static Progress.State initializedVtables;

    /// <summary>
    /// Only ResetIsDefaultDomain writes this field, setting it to false.
    /// </summary>
    [FixedAddressValueType]
    internal static bool isDefaultDomain;

    [FixedAddressValueType]
    internal static Progress.State initializedNative;

    [FixedAddressValueType]
    internal static Progress.State initializedPerAppDomain;

    /// <summary>
    /// DomainUnload sets this to 1 with Interlocked.Exchange and acts only when the old value was
    /// 0, so its cleanup runs at most once until ResetUninitialized sets the field back to 0.
    /// </summary>
    [FixedAddressValueType]
    internal static int uninitialized;

    /// <summary>
    /// DomainUnload does nothing while this is 0, so an unload event that arrives before this field
    /// becomes nonzero skips the exit callbacks and the counter decrement.
    /// </summary>
    [FixedAddressValueType]
    internal static int initialized;

    [FixedAddressValueType]
    internal static Progress.State initializedPerProcess;

    /// <summary>
    /// Capacity of the per-domain exit list, counted in entries rather than bytes.
    /// _initatexit_app_domain sets it to 32 for a 256-byte block.
    /// </summary>
    [FixedAddressValueType]
    internal static ulong __exit_list_size_app_domain;

    /// <summary>
    /// Start of the per-domain exit list, stored in the form _encode_pointer returns. Right after
    /// _initatexit_app_domain, the end pointer is equal to it, meaning the list is empty.
    /// </summary>
    [FixedAddressValueType]
    internal unsafe static delegate*<void>* __onexitbegin_app_domain;

    [FixedAddressValueType]
    internal unsafe static delegate*<void>* __onexitend_app_domain;

    /// <summary>
    /// AddLockRef raises this count, and RemoveLockRef and ReleaseLock lower it. The call that
    /// brings it to exactly 0 triggers aef.
    /// </summary>
    [FixedAddressValueType]
    internal static int lockRefCount;

    /// <summary>
    /// GetLockObject reads this as a GCHandle value, and SetLockObject and AddLockRef set it to
    /// null before they call aed.
    /// </summary>
    [FixedAddressValueType]
    internal unsafe static void* lockHandle;

    /// <summary>
    /// Every entry point below uses the Cdecl convention, so the caller pops the arguments.
    /// SuppressUnmanagedCodeSecurity skips the runtime's check for unmanaged-code permission on
    /// each call. Arguments are raw addresses, so the memory they point to must stay valid for the
    /// whole call.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern r_circle_gen_polygon* aer(r_circle_gen_polygon* p0, r_circle_gen_polygon* p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern r_circle_polygon* aes(r_circle_polygon* p0, r_circle_polygon* p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern r_circle_segment* aet(r_circle_segment* p0, r_circle_segment* p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void aeu(r_circle_gen_polygon* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern r_circle_gen_polygon* aev(r_circle_gen_polygon* p0, r_circle_gen_polygon* p1, double p2);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern r_circle_gen_polygon* aex(r_circle_gen_polygon* p0, r_circle_gen_polygon* p1, r_circle_gen_polygon* p2);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern bj* aey(r_circle_gen_polygon* p0, bj* p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern bj* aez(bj* p0, bj* p1);

    /// <summary>
    /// This aer overload has the same name as those above and is told apart only by its parameter
    /// types: a bj* plus the two r_circle_gen_polygon enum values.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern r_circle_gen_polygon* aer(r_circle_gen_polygon* p0, bj* p1, r_circle_gen_polygon.CHECK_TYPE p2, r_circle_gen_polygon.RESPECT_TYPE p3);

    /// <summary>
    /// MarshalAs U1 reads the native return as one byte. Without it, bool would be marshalled as a
    /// four-byte value and the upper bytes would be read as well.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [return: MarshalAs(UnmanagedType.U1)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern bool afa(dlist* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern sbyte* afb(@string* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void afd(@string* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern dlink* afe(dlist* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern bd* aff(r_circle_gen_polygon* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern int afg(r_circle_gen_polygon* p0);

    /// <summary>
    /// afh, afi and afo all take a memory_manager* followed by a size, and afo also takes a block
    /// address. The sizes are passed as 64-bit values.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void afh(memory_manager* p0, ulong p1, int p2);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void* afi(memory_manager* p0, ulong p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void afj(r_circle_segment* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern r_circle_segment* afk(r_circle_segment* p0, r_circle_segment* p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void afl(void* p0);

    /// <summary>
    /// "delete" is an ordinary identifier in C#. DeleteFacetNode calls this with a node address
    /// when bit 0 of its flag is set.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void delete(void* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void afm(dlist* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void afn(dlist* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void afo(memory_manager* p0, void* p1, ulong p2);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void afp(void* p0, ulong p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern r_circle_gen_polygon* afq(r_circle_gen_polygon* p0, r_circle_gen_polygon* p1, r_circle_gen_polygon* p2);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void afr(std.bw* p0, char* p1, int p2, int p3);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void afs(std.bw* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern std.bx* aft(std.bx* p0, int p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void afu(std.bx* p0, char* p1, int p2, int p3);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void afv(std.bx* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void* afw(ulong p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern dlink* afx(dlist* p0, dlink* p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern dlink* afy(dlist* p0, int p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern std.bk* afz(std.bk* p0, r_circle_gen_polygon* p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern r_circle_gen_polygon* aer(r_circle_gen_polygon* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void aga(std.bw* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern std.ca* agb(std.ca* p0, std.ca* p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern std.bw* agc(std.bw* p0, int p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern std.bl* agd(std.bl* p0, r_circle_gen_polygon* p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void age(std.bx* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern real_point* agf(r_circle_segment* p0, real_point* p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern r_circle_point* agg(r_circle_segment* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern double agh(real_point* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern r_circle_point* agi(r_circle_segment* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern double agj(real_point* p0);

    /// <summary>
    /// This also returns a one-byte native bool through MarshalAs U1.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [return: MarshalAs(UnmanagedType.U1)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern bool agk(r_circle_segment* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern r_circle_segment* aet(r_circle_segment* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern bj* agl(r_circle_gen_polygon* p0, bj* p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern r_circle_gen_polygon* aer(r_circle_gen_polygon* p0, r_circle_polygon* p1, r_circle_gen_polygon.CHECK_TYPE p2, r_circle_gen_polygon.RESPECT_TYPE p3);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern int agm(r_circle_polygon* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern dlink* agn(dlist* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern r_circle_polygon* aes(r_circle_polygon* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern double ago(r_circle_gen_polygon* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern dlist* agp(dlist* p0, dlist* p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern r_circle_gen_polygon* agq(r_circle_gen_polygon* p0, ax* p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern r_circle_gen_polygon* agr(r_circle_gen_polygon* p0, r_circle_gen_polygon* p1);

    /// <summary>
    /// The same one-byte bool marshalling as afa and agk.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [return: MarshalAs(UnmanagedType.U1)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern bool ags(r_circle_gen_polygon* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern r_circle_segment* aet(r_circle_segment* p0, rat_point* p1, rat_point* p2, rat_point* p3);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern r_circle_segment* aet(r_circle_segment* p0, rat_point* p1, rat_point* p2);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern rat_point* agt(rat_point* p0, double p1, double p2, int p3);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern rat_point* agu(rat_point* p0, rat_point* p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern rat_point* agt(rat_point* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern r_circle_gen_polygon* agv(r_circle_gen_polygon* p0, r_circle_gen_polygon* p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern dlist* agp(dlist* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern r_circle_polygon* agw(r_circle_polygon* p0, r_circle_polygon* p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern dlink* agx(dlist* p0, dlink* p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern dlink* agy(dlink* p0, dlink* p1, dlink* p2);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void agz(real_point* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void aha(rat_point* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void ahb(r_circle_polygon* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern sbyte* ahc(std.ca* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void ahd(std.ca* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void ahe(std.exception* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern std.exception* ahf(std.exception* p0, std.exception* p1);

    /// <summary>
    /// The @ prefix lets the keyword new be used as a method name; the size is passed as a 64-bit
    /// unsigned value.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void* @new(ulong p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern @string* afc(@string* p0, @string* p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern integer* ahg(integer* p0, integer* p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void ahh(integer* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern rational* ahi(rational* p0, rational* p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void ahj(rational* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern rat_vector* ahk(rat_vector* p0, rat_vector* p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void ahl(rat_vector* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern rat_point* agt(rat_point* p0, rat_point* p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern r_circle_point* ahm(r_circle_point* p0, r_circle_point* p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern std.fv* ahn(std.fv* p0, std.fv* p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern real* aho(real* p0, real* p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void ahp(real* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern memory_manager_init* ahq(memory_manager_init* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void ahr(memory_manager_init* p0);

    /// <summary>
    /// PreserveSig is set and SetLastError is not, so the native return value comes back unchanged
    /// and no Win32 error code is captured after the call.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [PreserveSig]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("msvcr100.dll", CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void* _getFiberPtrId();

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("msvcr100.dll", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void _amsg_exit(int p0);

    [SuppressUnmanagedCodeSecurity]
    [PreserveSig]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("msvcr100.dll", CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void __security_init_cookie();

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("msvcr100.dll", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void Sleep(uint p0);

    /// <summary>
    /// These ahs overloads pass a managed string, and optionally an Exception, straight into an
    /// unmanaged declaration. Initialize calls the two-argument form from its catch block with the
    /// stored message.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("msvcr100.dll", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void ahs(string p0, Exception p1);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("msvcr100.dll", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void ahs(string p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("msvcr100.dll", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void aht();

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("msvcr100.dll", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void ahu(Exception p0, Exception p1);

    /// <summary>
    /// InitializeUninitializer passes DomainUnload to this as an EventHandler.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("msvcr100.dll", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void ahv(EventHandler p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("msvcr100.dll", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void _cexit();

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("msvcr100.dll", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern int __FrameUnwindFilter(_EXCEPTION_POINTERS* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("msvcr100.dll", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void terminate();

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("msvcp110.dll", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern std.locale.facet* ahx(std.locale.facet* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("msvcp110.dll", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void ahy(int p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("msvcp110.dll", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void ahz(int p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("msvcr100.dll", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void abort();

    /// <summary>
    /// _initatexit_m and _initatexit_app_domain store their list start pointers only in the form
    /// this returns.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("msvcr100.dll", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void* _encode_pointer(void* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("msvcr100.dll", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void* _decode_pointer(void* p0);

    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("msvcr100.dll", SetLastError = true, CallingConvention = CallingConvention.Cdecl)]
    public unsafe static extern void* _encoded_null();

    /// <summary>
    /// Copies the null-terminated native message into a managed string before throwing, so the
    /// exception does not depend on the native buffer. errorNumber is not used.
    /// </summary>
    internal unsafe static void BufferErrorHandler(int errorNumber, sbyte* msg)
    {
        throw new BufferOperationException(new string(msg));
    }

    /// <summary>
    /// The bd pointer is reinterpreted as a dlist, not converted, so the call depends on the bd
    /// memory being readable with the dlist layout. The one-byte bool comes straight from afa.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool IsEmpty(bd* a)
    {
        return afa((dlist*)a);
    }

    /// <summary>
    /// Returns afe's result for the same reinterpreted list pointer. Callers can pass it to
    /// MoveNext as the starting cursor.
    /// </summary>
    internal unsafe static dlink* First(bd* a)
    {
        return afe((dlist*)a);
    }

    internal unsafe static r_circle_polygon* Front(bd* a)
    {
        return xw(a);
    }

    /// <summary>
    /// Returns the constant 24 and never reads a. The overloads for ax, bd, fh, fm and fr return
    /// the same value.
    /// </summary>
    internal unsafe static int TypeId(bj* a)
    {
        return 24;
    }

    /// <summary>
    /// Returns 0 and never reads a, the same as every other ZeroId overload.
    /// </summary>
    internal unsafe static int ZeroId(bj* a)
    {
        return 0;
    }

    /// <summary>
    /// Passes the list to afn after the same reinterpreting cast. The Clear overloads for ax, bd,
    /// fh, fm and fr have identical bodies.
    /// </summary>
    internal unsafe static void Clear(bj* a)
    {
        afn((dlist*)a);
    }

    /// <summary>
    /// Always calls aeu first. Only bit 0 of i decides whether afp then runs with the size 8, and
    /// higher bits are ignored. For example, i = 0 runs only aeu, while i = 1 or i = 3 runs both.
    /// The same address is returned in every case.
    /// </summary>
    internal unsafe static void* DeletePolygon(r_circle_gen_polygon* a, uint i)
    {
        aeu(a);
        if ((i & 1u) != 0)
        {
            afp(a, 8uL);
        }
        return a;
    }

    internal unsafe static void DifferenceErrorHandler(int errorNumber, sbyte* msg)
    {
        // Same conversion as the buffer handler, but for difference operations. errorNumber is not used.
        throw new DifferenceOperationException(new string(msg));
    }

    /// <summary>
    /// Intersection failures become IntersectionOperationException, with the native text copied
    /// into a managed string. errorNumber is not used.
    /// </summary>
    internal unsafe static void IntersectionErrorHandler(int errorNumber, sbyte* msg)
    {
        throw new IntersectionOperationException(new string(msg));
    }

    /// <summary>
    /// Forwards the position i unchanged to afy. No range check happens here, so handling a
    /// negative or too-large i is left to afy.
    /// </summary>
    internal unsafe static dlink* ItemAt(ax* a, int i)
    {
        return afy((dlist*)a, i);
    }

    /// <summary>
    /// p holds a cursor read as a 64-bit link address. If it is nonzero, the cursor is replaced by
    /// afx(S, link) and the method returns true. If it is zero, the cursor is left at zero and the
    /// method returns false. The result tells whether the cursor was set on entry, not whether the
    /// new position is set: a cursor on the last link still returns true, and the next call returns
    /// false if afx returned zero.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool MoveNext(bd* S, void** p)
    {
        ulong link = *(ulong*)p;
        if (link != 0)
        {
            *(ulong*)p = (ulong)afx((dlist*)S, (dlink*)link);
            return true;
        }
        return false;
    }

    /// <summary>
    /// Same cursor step as the bd overload, with S reinterpreted from a bj list. Each call moves
    /// the cursor forward by one link.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool MoveNext(bj* S, void** p)
    {
        ulong link = *(ulong*)p;
        if (link != 0)
        {
            *(ulong*)p = (ulong)afx((dlist*)S, (dlink*)link);
            return true;
        }
        return false;
    }

    internal unsafe static int TypeId(ax* a)
    {
        return 24;
    }

    internal unsafe static int ZeroId(ax* a)
    {
        return 0;
    }

    internal unsafe static void Clear(ax* a)
    {
        afn((dlist*)a);
    }

    internal unsafe static int TypeId(bd* a)
    {
        return 24;
    }

    internal unsafe static int ZeroId(bd* a)
    {
        return 0;
    }

    internal unsafe static void Clear(bd* a)
    {
        afn((dlist*)a);
    }

    internal unsafe static void TransformErrorHandler(int errorNumber, sbyte* msg)
    {
        // Transform failures become GeometryTransformException. errorNumber is not used.
        throw new GeometryTransformException(new string(msg));
    }

    /// <summary>
    /// Returns a unchanged and never reads i, so no state moves from one container to the other.
    /// </summary>
    [SpecialName]
    internal unsafe static std._Container_base_aux* Assign(std._Container_base_aux* a, std._Container_base_aux* i)
    {
        return a;
    }

    internal unsafe static int ZeroId(fh* a)
    {
        return 0;
    }

    internal unsafe static int TypeId(fh* a)
    {
        return 24;
    }

    /// <summary>
    /// Empty body, so releasing one item of an fh list does nothing per item. The fm and fr
    /// overloads below are empty as well.
    /// </summary>
    internal unsafe static void ClearItem(fh* a, dlink* p)
    {
    }

    internal unsafe static int ZeroId(fm* a)
    {
        return 0;
    }

    internal unsafe static int TypeId(fm* a)
    {
        return 24;
    }

    internal unsafe static void ClearItem(fm* a, dlink* p)
    {
    }

    internal unsafe static int ZeroId(fr* a)
    {
        return 0;
    }

    internal unsafe static int TypeId(fr* a)
    {
        return 24;
    }

    internal unsafe static void ClearItem(fr* a, dlink* p)
    {
    }

    internal unsafe static void Clear(fh* a)
    {
        afn((dlist*)a);
    }

    internal unsafe static void Clear(fm* a)
    {
        afn((dlist*)a);
    }

    internal unsafe static void Clear(fr* a)
    {
        afn((dlist*)a);
    }

    /// <summary>
    /// Same emptiness test as the bd overload, through the reinterpreting cast to dlist.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool IsEmpty(ax* a)
    {
        return afa((dlist*)a);
    }

    internal unsafe static void UnionErrorHandler(int errorNumber, sbyte* msg)
    {
        // Union failures become UnionOperationException. errorNumber is not used.
        throw new UnionOperationException(new string(msg));
    }

    /// <summary>
    /// uint.MaxValue is the marker meaning no DllMain reason is recorded. Any other value,
    /// including 0, counts as being inside DllMain.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool IsInDllMain()
    {
        return __native_dllmain_reason != uint.MaxValue;
    }

    /// <summary>
    /// Under the standard Windows loader codes, reason 1 is process attach.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool IsInProcessAttach()
    {
        return __native_dllmain_reason == 1u;
    }

    /// <summary>
    /// Reason 0 is process detach in the same Windows loader codes.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool IsInProcessDetach()
    {
        return __native_dllmain_reason == 0u;
    }

    /// <summary>
    /// Uses the same uint.MaxValue marker as IsInDllMain, but on the vcclrit reason field.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool IsInVcclrit()
    {
        return __native_vcclrit_reason != uint.MaxValue;
    }

    /// <summary>
    /// Checks the cases in order. Outside DllMain the result is true. Inside DllMain with a vcclrit
    /// reason recorded, it is also true. Otherwise it is false only for attach (1) or detach (0),
    /// so a recorded reason of 2 or 3 gives true.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool IsSafeForManagedCode()
    {
        if (!IsInDllMain())
        {
            return true;
        }
        if (IsInVcclrit())
        {
            return true;
        }
        return !IsInProcessAttach() && !IsInProcessDetach();
    }

    /// <summary>
    /// Ignores cookie and returns 0, which matches the void* to int shape of
    /// UninitializeDefaultDomain. GC.KeepAlive here only receives a boxed constant.
    /// </summary>
    internal unsafe static int DoNothing(void* cookie)
    {
        GC.KeepAlive(int.MaxValue);
        return 0;
    }

    /// <summary>
    /// True when acp() holds and tu is false, or when acq() holds, tx is false and the native
    /// startup state is still __uninitialized. UninitializeDefaultDomain clears tu and tx and can
    /// reset that state, so this can become true again after an uninitialize.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool NeedsInitialization()
    {
        return (acp() && !tu) || (acq() && !tx && __native_startup_state == __enative_startup_state.__uninitialized);
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool NeedsUninitialization()
    {
        return tw;
    }

    /// <summary>
    /// Setting this to 0 makes DomainUnload skip its work until something sets initialized again.
    /// </summary>
    internal unsafe static void ResetInitialized()
    {
        initialized = 0;
    }

    /// <summary>
    /// Re-arms the one-time guard that DomainUnload sets through Interlocked.Exchange.
    /// </summary>
    internal unsafe static void ResetUninitialized()
    {
        uninitialized = 0;
    }

    internal unsafe static void ResetIsDefaultDomain()
    {
        isDefaultDomain = false;
    }

    /// <summary>
    /// This and the three Reset methods below return their progress fields to NotStarted. They
    /// change no other state.
    /// </summary>
    internal unsafe static void ResetInitializedVtables()
    {
        initializedVtables = Progress.State.NotStarted;
    }

    internal unsafe static void ResetInitializedPerAppDomain()
    {
        initializedPerAppDomain = Progress.State.NotStarted;
    }

    internal unsafe static void ResetInitializedPerProcess()
    {
        initializedPerProcess = Progress.State.NotStarted;
    }

    internal unsafe static void ResetInitializedNative()
    {
        initializedNative = Progress.State.NotStarted;
    }

    /// <summary>
    /// The message is stored before act runs, so any later GetMessage on a, such as the one in
    /// Initialize's catch block, returns this text until the next SetMessage.
    /// </summary>
    internal unsafe static void InitializeDefaultAppDomain(LanguageSupport* a)
    {
        SetMessage((hu*)a, "The C++ module failed to load while attempting to initialize the default appdomain.\n");
        act();
    }

    /// <summary>
    /// Sets the registration failure text first, then passes DomainUnload to ahv.
    /// </summary>
    [DebuggerStepThrough]
    internal unsafe static void InitializeUninitializer(LanguageSupport* a)
    {
        SetMessage((hu*)a, "The C++ module failed to load during registration for the unload events.\n");
        ahv(DomainUnload);
    }

    /// <summary>
    /// Runs only the per-domain exit callback. The domain counter and adl are left to DomainUnload
    /// and Cleanup.
    /// </summary>
    internal unsafe static void UninitializeAppDomain()
    {
        _app_exit_callback();
    }

    /// <summary>
    /// The order is fixed: _exit_callback runs first, then tu is cleared. If ug is set, _cexit
    /// runs, the native startup state goes back to __uninitialized and ug is cleared. tx is cleared
    /// last. Clearing both tx and the startup state lets NeedsInitialization report true again
    /// through its acq branch. cookie is ignored and the result is always 0.
    /// </summary>
    internal unsafe static int UninitializeDefaultDomain(void* cookie)
    {
        _exit_callback();
        tu = false;
        if (ug)
        {
            _cexit();
            __native_startup_state = __enative_startup_state.__uninitialized;
            ug = false;
        }
        tx = false;
        return 0;
    }

    /// <summary>
    /// PrePrepareMethod and the ReliabilityContract mark this handler for preparation ahead of time
    /// and promise that it will not corrupt state, so it can run during unload.
    /// </summary>
    [PrePrepareMethod]
    [ReliabilityContract(Consistency.WillNotCorruptState, Cer.Success)]
    internal unsafe static void DomainUnload(object source, EventArgs arguments)
    {
        // Both conditions must hold. The Exchange makes a second unload event for the same run do
        // nothing.
        if (initialized != 0 && Interlocked.Exchange(ref uninitialized, 1) == 0)
        {
            // lastDomain is computed before the exit callback runs. For example, ty going from 2
            // to 1 skips adl, and ty going from 1 to 0 runs it after the callback.
            bool lastDomain = Interlocked.Decrement(ref ty) == 0;
            _app_exit_callback();
            if (lastDomain)
            {
                adl();
            }
        }
    }

    [DebuggerStepThrough]
    [ReliabilityContract(Consistency.WillNotCorruptState, Cer.Success)]
    internal unsafe static void Cleanup(LanguageSupport* a, Exception innerException)
    {
        // Undoes one increment of ty made in Initialize. Like DomainUnload, it calls adl only when
        // the count reaches 0.
        try
        {
            bool lastDomain = Interlocked.Decrement(ref ty) == 0;
            UninitializeAppDomain();
            if (lastDomain)
            {
                adl();
            }
        }
        catch (Exception ex)
        {
            // A second failure during cleanup is not rethrown here. Both the original exception
            // and the new one go to ahu.
            ahu(innerException, ex);
        }
    }

    [DebuggerStepThrough]
    [ReliabilityContract(Consistency.WillNotCorruptState, Cer.Success)]
    internal unsafe static void Initialize(LanguageSupport* a)
    {
        // countRaised records whether ty was actually incremented, so the catch block undoes the
        // increment only when it happened.
        bool countRaised = false;
        // The empty try with work in its finally block keeps the increment and the flag update
        // together. Code in a finally block of a constrained region is not cut off by a thread
        // abort, so the count and countRaised cannot disagree.
        RuntimeHelpers.PrepareConstrainedRegions();
        try
        {
            // Set before anything else can fail, so an exception from this point on is reported
            // with this text unless a later SetMessage replaces it.
            SetMessage((hu*)a, "The C++ module failed to load.\n");
            RuntimeHelpers.PrepareConstrainedRegions();
            try
            {
            }
            finally
            {
                Interlocked.Increment(ref ty);
                countRaised = true;
            }
            adi(a);
        }
        catch (Exception ex)
        {
            // If SetMessage itself throws, countRaised is still false and Cleanup is skipped,
            // because ty was never raised.
            if (countRaised)
            {
                Cleanup(a, ex);
            }
            // Passes the most recent message stored in a together with the exception that was
            // caught.
            ahs(GetMessage((hu*)a), ex);
        }
    }

    /// <summary>
    /// Must run before SetMessage or GetMessage is used on a, because those read the handle stored
    /// in a's first eight bytes.
    /// </summary>
    internal unsafe static LanguageSupport* ConstructLanguageSupport(LanguageSupport* a)
    {
        AllocateMessage((hu*)a);
        return a;
    }

    /// <summary>
    /// Releases the handle that ConstructLanguageSupport allocated. Each construct call must be
    /// paired with one destruct call.
    /// </summary>
    internal unsafe static void DestructLanguageSupport(LanguageSupport* a)
    {
        FreeMessage((hu*)a);
    }

    [DebuggerStepThrough]
    internal unsafe static hu* AllocateMessage(hu* a)
    {
        // Allocates a normal GCHandle with no target and writes its 64-bit value into the first
        // eight bytes of a. GetMessage returns null until SetMessage assigns a string.
        IntPtr value = (IntPtr)GCHandle.Alloc(null);
        *(long*)a = (long)value;
        return a;
    }

    [DebuggerStepThrough]
    internal unsafe static void FreeMessage(hu* a)
    {
        // The slot must still hold a live handle from AllocateMessage. After Free, the slot is
        // zeroed so it no longer holds the released value.
        GCHandle gCHandle = (GCHandle)new nint(*(long*)a);
        gCHandle.Free();
        *(long*)a = 0L;
    }

    [DebuggerStepThrough]
    internal unsafe static hu* SetMessage(hu* a, string t)
    {
        // Only the handle's target changes. The slot in a keeps the same handle value, so earlier
        // copies of a still see the new text.
        GCHandle gCHandle = (GCHandle)new nint(*(long*)a);
        gCHandle.Target = t;
        return a;
    }

    /// <summary>
    /// Returns the string most recently set, or null if SetMessage was never called after
    /// AllocateMessage.
    /// </summary>
    internal unsafe static string GetMessage(hu* a)
    {
        GCHandle gCHandle = (GCHandle)new nint(*(long*)a);
        return (string)gCHandle.Target;
    }

    /// <summary>
    /// Any nonzero result from registering pf on the per-domain exit list calls abort, so a failed
    /// registration never returns to the caller.
    /// </summary>
    internal unsafe static void _AtModuleExit_m(delegate*<void> pf)
    {
        if (_atexit_m_appdomain(pf) != 0)
        {
            abort();
        }
    }

    /// <summary>
    /// Frees every node on the list held in vx while holding lock 0. The lock is taken inside a
    /// finally block, so locked is true exactly when ahy has returned.
    /// </summary>
    internal unsafe static void _Fac_tidy_m()
    {
        int lockId = 0;
        bool locked = false;
        RuntimeHelpers.PrepareConstrainedRegions();
        try
        {
            RuntimeHelpers.PrepareConstrainedRegions();
            try
            {
            }
            finally
            {
                ahy(lockId);
                locked = true;
            }
            // Each node's first field is read as the pointer to the next node. vx moves to that
            // next node before the current one is deleted, so vx never points at a freed node. The
            // loop ends when vx is null.
            while (vx != null)
            {
                std._Fac_node* node = vx;
                vx = *(std._Fac_node**)vx;
                // Flag 1 sets bit 0, so DeleteFacetNode calls delete after adx.
                DeleteFacetNode(node, 1u);
            }
        }
        finally
        {
            if (locked)
            {
                // Releases what ahy(lockId) took, even if deleting a node threw.
                ahz(lockId);
            }
        }
    }

    /// <summary>
    /// The same bit-0 rule as DeletePolygon: adx always runs, and delete runs only for odd i. The
    /// address is returned unchanged.
    /// </summary>
    internal unsafe static void* DeleteFacetNode(std._Fac_node* a, uint i)
    {
        adx(a);
        if ((i & 1u) != 0)
        {
            delete(a);
        }
        return a;
    }

    /// <summary>
    /// Like the other Assign, this returns a untouched and never reads i.
    /// </summary>
    [SpecialName]
    internal unsafe static std.dl* Assign(std.dl* a, std.dl* i)
    {
        return a;
    }

    [DebuggerStepThrough]
    internal unsafe static ValueType GetLockObject()
    {
        // With a handle stored, this returns the GCHandle struct itself, boxed as a ValueType, not
        // the object it refers to. Without one, it returns null.
        if (lockHandle != null)
        {
            nint value = (nint)lockHandle;
            return (ValueType)GCHandle.FromIntPtr(value);
        }
        return null;
    }

    [DebuggerStepThrough]
    internal unsafe static void SetLockObject(object value)
    {
        // lockHandle is cleared before aed receives the new object.
        lockHandle = null;
        aed(value);
    }

    [DebuggerStepThrough]
    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool IsLockInitialized()
    {
        // True exactly when aee returns a non-null value.
        if (aee() == null)
        {
            return false;
        }
        return true;
    }

    [DebuggerStepThrough]
    internal unsafe static void AddLockRef()
    {
        // The first call, or any call made while aee returns null, creates a fresh object, passes
        // it to aed and restarts the count at 0. For example, the first call leaves the count at 1
        // and a second call leaves it at 2.
        if (!IsLockInitialized())
        {
            object value = new object();
            lockHandle = null;
            aed(value);
            lockRefCount = 0;
        }
        lockRefCount++;
    }

    [DebuggerStepThrough]
    internal static void RemoveLockRef()
    {
        // The count is not checked before it is lowered. Only the call that takes it from 1 to 0
        // runs aef; going from 2 to 1 does not.
        lockRefCount--;
        if (lockRefCount == 0)
        {
            aef();
        }
    }

    [DebuggerStepThrough]
    internal unsafe static void EnterLock()
    {
        // Monitor.Enter throws ArgumentNullException if aee returns null, so AddLockRef or
        // InitializeLock must have run first.
        Monitor.Enter(aee());
    }

    [DebuggerStepThrough]
    internal unsafe static void ExitLock()
    {
        // Must be called on the thread that entered, with the same object from aee. Otherwise
        // Monitor.Exit throws.
        Monitor.Exit(aee());
    }

    [DebuggerStepThrough]
    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool TryEnterLock()
    {
        // Despite its name, this blocks in Monitor.Enter until the lock is free. It returns false
        // only when no lock object exists, and in that case it does not wait.
        bool result = false;
        if (IsLockInitialized())
        {
            Monitor.Enter(aee());
            result = true;
        }
        return result;
    }

    [DebuggerStepThrough]
    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool TryExitLock()
    {
        // Returns false without calling Monitor.Exit when no lock object exists.
        bool result = false;
        if (IsLockInitialized())
        {
            Monitor.Exit(aee());
            result = true;
        }
        return result;
    }

    [DebuggerStepThrough]
    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool InitializeLock()
    {
        // Adds one reference, creating the object if needed, and then reports whether aee now
        // returns something.
        AddLockRef();
        return IsLockInitialized();
    }

    [DebuggerStepThrough]
    internal unsafe static void ReleaseLock()
    {
        // Same body as RemoveLockRef: the decrement to 0 runs aef.
        lockRefCount--;
        if (lockRefCount == 0)
        {
            aef();
        }
    }

    [DebuggerStepThrough]
    internal unsafe static int _initatexit_m()
    {
        // Stays 0 when InitializeLock reports no lock object. In that case the list fields are
        // left as they were.
        int result = 0;
        if (InitializeLock())
        {
            // 256 bytes at 8 bytes per function pointer in a 64-bit process gives the capacity of
            // 32 written below. The begin pointer is stored encoded, and the end pointer starts
            // equal to it, which means the list is empty.
            IntPtr hGlobal = Marshal.AllocHGlobal(256);
            wg = (delegate*<void>*)_encode_pointer(hGlobal.ToPointer());
            wh = wg;
            wf = 32uL;
            result = 1;
        }
        return result;
    }

    [DebuggerStepThrough]
    internal unsafe static int _initatexit_app_domain()
    {
        // Same setup as _initatexit_m but for the per-domain fields. It returns 1 even when the
        // lock could not be set up and the list was not allocated.
        if (InitializeLock())
        {
            IntPtr hGlobal = Marshal.AllocHGlobal(256);
            __onexitbegin_app_domain = (delegate*<void>*)_encode_pointer(hGlobal.ToPointer());
            __onexitend_app_domain = __onexitbegin_app_domain;
            __exit_list_size_app_domain = 32uL;
        }
        return 1;
    }

    [DebuggerStepThrough]
    internal unsafe static ModuleHandle GetThisModuleHandle()
    {
        // Uses the module that defines ThisModule, so tokens resolved through this handle refer to
        // that module's metadata.
        return typeof(ThisModule).Module.ModuleHandle;
    }

    [DebuggerStepThrough]
    internal unsafe static delegate*<void*> ResolveFunctionPointer(delegate*<void*> methodToken)
    {
        // The value of methodToken is treated as a metadata method token, not called. It is
        // narrowed to int, resolved in this module, and the native entry address of the resolved
        // method is returned as a function pointer.
        return (delegate*<void*>)GetThisModuleHandle().ResolveMethodHandle((int)(nint)methodToken).GetFunctionPointer().ToPointer();
    }
}
