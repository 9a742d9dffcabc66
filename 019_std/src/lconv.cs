/*
 * Sizes a native C++ value at 88 bytes; one long names 8, leaving 80.
 */
using System.Runtime.InteropServices;
using Microsoft.VisualC;
using System.Runtime.CompilerServices;

[NativeCppClass, MiscellaneousBits(65), StructLayout(LayoutKind.Sequential, Size = 88), DebugInfoInPDB]
internal struct lconv
{
	private long ___decimal_point;
}
