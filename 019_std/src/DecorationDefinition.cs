/*
 * Sizes a native C++ value at 24 bytes; one 8-byte field leaves 16 unnamed.
 */
using Microsoft.VisualC;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

[NativeCppClass, DebugInfoInPDB, MiscellaneousBits(65), StructLayout(LayoutKind.Sequential, Size=24)]
internal struct DecorationDefinition
{
	private long _DecorationDefinition;
}
