/*
 * Sizes a native C++ value at 8 bytes; its one int names 4, leaving 4 unnamed.
 */
using Microsoft.VisualC;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

[DebugInfoInPDB, NativeCppClass, MiscellaneousBits(65), StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Size = 8)]
internal struct _Collvec
{
	private int __Collvec;
}
