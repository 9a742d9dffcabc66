/*
 * Sizes a native C++ value at 48 bytes; one long names 8 of them.
 */
using System.Runtime.InteropServices;
using Microsoft.VisualC;
using System.Runtime.CompilerServices;

[StructLayout(LayoutKind.Sequential, Size = 48), NativeCppClass, DebugInfoInPDB, MiscellaneousBits(65)]
internal struct _iobuf
{
	private long _Ptr;
}
