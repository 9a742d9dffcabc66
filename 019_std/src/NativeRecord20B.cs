/*
 * Sizes a native C++ value at 20 bytes; one int names 4, leaving 16.
 */
using Microsoft.VisualC;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

[NativeCppClass, StructLayout(LayoutKind.Sequential, Size = 20), MiscellaneousBits(65), DebugInfoInPDB]
internal struct NativeRecord20B
{
	private int _data;
}
