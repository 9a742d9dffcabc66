/*
 * Sizes a native C++ value at 28 bytes; one int names 4, leaving 24.
 */
using System.Runtime.InteropServices;
using Microsoft.VisualC;
using System.Runtime.CompilerServices;

[StructLayout(LayoutKind.Sequential, Size = 28), MiscellaneousBits(65), NativeCppClass, DebugInfoInPDB]
internal struct _s__ThrowInfo
{
	private int _attributes;
}
