/*
 * Sizes a native C++ value at 48 bytes; one long names 8, leaving 40.
 */
using Microsoft.VisualC;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

[NativeCppClass, StructLayout(LayoutKind.Sequential, Size = 48), MiscellaneousBits(65), DebugInfoInPDB]
internal struct tagMSG
{
	private long __MSG;
}
