/*
 * Sizes a native C++ value at 24 bytes; its one long names 8, leaving 16 unnamed.
 */
using System.Runtime.InteropServices;
using Microsoft.VisualC;
using System.Runtime.CompilerServices;

[MiscellaneousBits(65), NativeCppClass, DebugInfoInPDB, StructLayout(LayoutKind.Sequential, Size = 24)]
internal struct _SECURITY_ATTRIBUTES
{
	private long __SECURITY_ATTRIBUTES;
}
