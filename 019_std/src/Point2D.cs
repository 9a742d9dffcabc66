/*
 * Sizes a native C++ value at 16 bytes; one double names 8, leaving 8.
 */
using Microsoft.VisualC;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

[MiscellaneousBits(64), DebugInfoInPDB, NativeCppClass, StructLayout(LayoutKind.Sequential, Size = 16)]
internal struct Point2D
{
	private double _Point2D;
}
