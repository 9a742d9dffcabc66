/*
 * Sizes a native value at 24 bytes, 16 beyond its long, flagged as an unmanaged buffer.
 */
using System.Runtime.InteropServices;
using Microsoft.VisualC;
using System.Runtime.CompilerServices;

[DebugInfoInPDB, NativeCppClass, UnsafeValueType, MiscellaneousBits(64), StructLayout(LayoutKind.Sequential, Size = 24)]
internal struct type_info
{
	private long __type_info_root_node;
}
