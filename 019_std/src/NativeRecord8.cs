/*
 * Declares an 8-byte native C++ value that its single long fills exactly.
 */
using Microsoft.VisualC;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

[MiscellaneousBits(65), NativeCppClass, StructLayout(LayoutKind.Sequential, Size = 8), DebugInfoInPDB]
internal struct NativeRecord8
{
	private long _data;
}
