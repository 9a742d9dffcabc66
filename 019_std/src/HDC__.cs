/*
 * Declares a 4-byte native C++ value that its single int fills exactly.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using Microsoft.VisualC;

[MiscellaneousBits(65), NativeCppClass, StructLayout(LayoutKind.Sequential, Size = 4), DebugInfoInPDB]
internal struct HDC__
{
	private int _HDC__;
}
