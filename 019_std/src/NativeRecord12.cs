/*
 * Sizes a native C++ value at 12 bytes; one int names 4, leaving 8.
 */
using Microsoft.VisualC;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

[NativeCppClass, DebugInfoInPDB, StructLayout(LayoutKind.Sequential, Size = 12), MiscellaneousBits(65)]
internal struct NativeRecord12
{
	private int _data;
}
