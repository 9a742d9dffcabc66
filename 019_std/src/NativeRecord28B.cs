/*
 * Sizes a native C++ value at 28 bytes; one int names 4, leaving 24.
 */
using Microsoft.VisualC;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

[NativeCppClass, StructLayout(LayoutKind.Sequential, Size = 28), DebugInfoInPDB, MiscellaneousBits(65)]
internal struct NativeRecord28B
{
	private int _data;
}
