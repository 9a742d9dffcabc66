/*
 * Sizes a native C++ value at 36 bytes; one int names 4, leaving 32.
 */
using Microsoft.VisualC;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

[MiscellaneousBits(65), DebugInfoInPDB, NativeCppClass, StructLayout(LayoutKind.Sequential, Size = 36)]
internal struct NativeRecord36B
{
	private int _data;
}
