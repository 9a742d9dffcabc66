/*
 * Sizes a native C++ value at 24 bytes; one long names 8, leaving 16.
 */
using System.Runtime.InteropServices;
using Microsoft.VisualC;
using System.Runtime.CompilerServices;

[NativeCppClass, StructLayout(LayoutKind.Sequential, Size = 24), DebugInfoInPDB, MiscellaneousBits(65)]
internal struct _Ctypevec
{
	private long __Ctypevec;
}
