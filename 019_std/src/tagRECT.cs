/*
 * Sizes a native C++ value at 16 bytes; one int names 4, leaving 12.
 */
using Microsoft.VisualC;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

[DebugInfoInPDB, StructLayout(LayoutKind.Sequential, Size = 16), NativeCppClass, MiscellaneousBits(65)]
internal struct tagRECT
{
	private int _left;
}
