/*
 * Sizes a native C++ value at 36 bytes; one int names 4 of them.
 */
using Microsoft.VisualC;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

[DebugInfoInPDB, StructLayout(LayoutKind.Sequential, Size = 36), MiscellaneousBits(65), NativeCppClass]
internal struct tm
{
	private int tm_sec;
}
