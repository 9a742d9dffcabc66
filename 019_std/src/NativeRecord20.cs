/*
 * Sizes a native C++ value at 20 bytes; one int names 4, leaving 16.
 */
using Microsoft.VisualC;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

[DebugInfoInPDB, MiscellaneousBits(65), NativeCppClass, StructLayout(LayoutKind.Sequential, Size = 20)]
internal struct NativeRecord20
{
	private int _data;
}
