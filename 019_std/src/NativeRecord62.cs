/*
 * Sizes a native value at 62 bytes, 54 beyond its long, flagged as an unmanaged buffer.
 */
using Microsoft.VisualC;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

[UnsafeValueType, DebugInfoInPDB, NativeCppClass, MiscellaneousBits(65), StructLayout(LayoutKind.Sequential, Size = 62)]
internal struct NativeRecord62
{
	private long _data;
}
