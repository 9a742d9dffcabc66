/*
 * Sizes a native C++ value at 64 bytes; its one long names 8, leaving 56 unnamed.
 */
using System.Runtime.InteropServices;
using Microsoft.VisualC;
using System.Runtime.CompilerServices;

[StructLayout(LayoutKind.Sequential, Size = 64), DebugInfoInPDB, NativeCppClass, MiscellaneousBits(65)]
internal struct _TP_CALLBACK_ENVIRON
{
	private long __TP_CALLBACK_ENVIRON;
}
