/*
 * Sizes a native value at 16 bytes, 12 beyond its int, flagged as an unmanaged buffer.
 */
using Microsoft.VisualC;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

[DebugInfoInPDB, StructLayout(LayoutKind.Sequential, Size = 16), UnsafeValueType, MiscellaneousBits(65), NativeCppClass]
internal struct _GUID
{
	private int __GUID;
}
