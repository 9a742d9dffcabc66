/*
 * Sizes a native value at 37 bytes, 29 beyond its long, flagged as an unmanaged buffer.
 */
using System.Runtime.CompilerServices;
using Microsoft.VisualC;
using System.Runtime.InteropServices;

[MiscellaneousBits(65), NativeCppClass, StructLayout(LayoutKind.Sequential, Size = 37), DebugInfoInPDB, UnsafeValueType]
internal struct NativeRecord37
{
	private long _data;
}
