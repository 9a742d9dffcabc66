/*
 * Sizes a native C++ value at 56 bytes; one int names 4, leaving 52.
 */
using System.Runtime.InteropServices;
using Microsoft.VisualC;
using System.Runtime.CompilerServices;

[DebugInfoInPDB, StructLayout(LayoutKind.Sequential, Size = 56), MiscellaneousBits(65), NativeCppClass]
internal struct tagTEXTMETRICA
{
	private int _tmHeight;
}
