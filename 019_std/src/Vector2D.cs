/*
 * Sizes a native C++ value at 16 bytes; one double names 8, leaving 8.
 */
using Microsoft.VisualC;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

[MiscellaneousBits(64), NativeCppClass, StructLayout(LayoutKind.Sequential, Size = 16), DebugInfoInPDB]
internal struct Vector2D
{
	private double _Vector2D;
}
