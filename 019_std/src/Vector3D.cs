/*
 * Sizes a native C++ value at 24 bytes; one double names 8, leaving 16.
 */
using System.Runtime.InteropServices;
using Microsoft.VisualC;
using System.Runtime.CompilerServices;

[StructLayout(LayoutKind.Sequential, Size = 24), NativeCppClass, MiscellaneousBits(64), DebugInfoInPDB]
internal struct Vector3D
{
	private double _Vector3D;
}
