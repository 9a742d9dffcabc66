/*
 * Declares a 4-byte native C++ value that its single int fills exactly.
 */
using Microsoft.VisualC;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

[StructLayout(LayoutKind.Sequential, Size = 4), MiscellaneousBits(65), DebugInfoInPDB, NativeCppClass]
internal struct HINSTANCE__
{
	private int _HINSTANCE__;
}
