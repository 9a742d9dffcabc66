// Stand-in for the programs' native modules, managed side: the signatures of the map add-on's engine
// entries (MapHost) that the other hosts' entries do not share (see NativeEntries.cs for the codes).
using System;
using System.Runtime.InteropServices;

namespace CadHost.Native
{
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate bool Sig_B_PW(IntPtr a0, [MarshalAs(UnmanagedType.LPWStr)] string a1);
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate IntPtr Sig_P_LPPI(long a0, IntPtr a1, IntPtr a2, int a3);
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate IntPtr Sig_P_PLPPP(IntPtr a0, long a1, IntPtr a2, IntPtr a3, IntPtr a4);
}
