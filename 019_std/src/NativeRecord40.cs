/*
 * Sizes a native value at 40 bytes, 32 beyond its long, flagged as an unmanaged buffer.
 */
using System.Runtime.InteropServices;
using Microsoft.VisualC;
using System.Runtime.CompilerServices;

[NativeCppClass, DebugInfoInPDB, MiscellaneousBits(65), StructLayout(LayoutKind.Sequential, Size = 40), UnsafeValueType]
internal struct NativeRecord40
{
	private long _data;
}
