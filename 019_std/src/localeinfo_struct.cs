/*
 * Sizes a native C++ value at 16 bytes; one long names 8, leaving 8.
 */
using Microsoft.VisualC;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

[StructLayout(LayoutKind.Sequential, Size = 16), MiscellaneousBits(65), DebugInfoInPDB, NativeCppClass]
internal struct localeinfo_struct
{
	private long refcount;
}
