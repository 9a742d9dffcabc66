// Stand-in for the CAD program's native module interface: the forwarder signatures the map add-on's
// engine stand-in (MapHost) adds to those of NativeEntries.cs.
using System;
using System.Runtime.InteropServices;

namespace CadHost.Native
{
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate bool Sig_B_PW(IntPtr a0, [MarshalAs(UnmanagedType.LPWStr)] string a1);
}
