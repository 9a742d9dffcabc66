/*
 * Sizes a native C++ value at 56 bytes; one long names 8, leaving 48.
 */
using Microsoft.VisualC;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

[MiscellaneousBits(65), DebugInfoInPDB, NativeCppClass, StructLayout(LayoutKind.Sequential, Size = 56)]
internal struct tagACTCTXW
{
	private long __ACTCTXW;
}
