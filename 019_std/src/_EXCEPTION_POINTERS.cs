/*
 * Sizes a native C++ value at 16 bytes; its one long names 8, leaving 8 unnamed.
 */
using System.Runtime.CompilerServices;
using Microsoft.VisualC;
using System.Runtime.InteropServices;

[NativeCppClass, StructLayout(LayoutKind.Sequential, Size = 16), MiscellaneousBits(65), DebugInfoInPDB]
internal struct _EXCEPTION_POINTERS
{
	private long __EXCEPTION_POINTERS;
}
