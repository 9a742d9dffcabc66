/*
 * Sizes a native C++ value at 28 bytes; one int names 4, leaving 24.
 */
using System.Runtime.InteropServices;
using Microsoft.VisualC;
using System.Runtime.CompilerServices;

[NativeCppClass, DebugInfoInPDB, MiscellaneousBits(65), StructLayout(LayoutKind.Sequential, Size = 28)]
internal struct NativeRecord28
{
	private int _data;
}
