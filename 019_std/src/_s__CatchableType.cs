/*
 * Sizes a native C++ value at 36 bytes; one int names 4, leaving 32.
 */
using Microsoft.VisualC;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

[MiscellaneousBits(65), NativeCppClass, StructLayout(LayoutKind.Sequential, Size = 36), DebugInfoInPDB]
internal struct _s__CatchableType
{
	private int _properties;
}
