/*
 * Sizes a native C++ value at 8 bytes; one int names 4, leaving 4.
 */
using Microsoft.VisualC;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

[StructLayout(LayoutKind.Sequential, Size = 8), MiscellaneousBits(65), DebugInfoInPDB, NativeCppClass]
internal struct _Cvtvec
{
	private int __Cvtvec;
}
