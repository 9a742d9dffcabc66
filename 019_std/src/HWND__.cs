/*
 * Declares a 4-byte native C++ value that its single int fills exactly.
 */
using System.Runtime.InteropServices;
using Microsoft.VisualC;
using System.Runtime.CompilerServices;

[StructLayout(LayoutKind.Sequential, Size = 4), DebugInfoInPDB, NativeCppClass, MiscellaneousBits(65)]
internal struct HWND__
{
	private int _HWND__;
}
