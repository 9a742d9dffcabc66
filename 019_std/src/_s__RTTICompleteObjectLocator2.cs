/*
 * Sizes a native C++ value at 36 bytes; its one int names 4, leaving 32 unnamed.
 */
using Microsoft.VisualC;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

[NativeCppClass, MiscellaneousBits(65), DebugInfoInPDB, StructLayout(LayoutKind.Sequential, Size = 36)]
internal struct _s__RTTICompleteObjectLocator2
{
	private int _signature;
}
