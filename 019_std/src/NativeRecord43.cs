/*
 * Sizes a native value at 43 bytes, 35 beyond its long, flagged as an unmanaged buffer.
 */
using Microsoft.VisualC;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

[UnsafeValueType, MiscellaneousBits(65), StructLayout(LayoutKind.Sequential, Size = 43), NativeCppClass, DebugInfoInPDB]
internal struct NativeRecord43
{
	private long _data;
}
