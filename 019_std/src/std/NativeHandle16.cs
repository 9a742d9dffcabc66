/*
 * Sizes a native C++ value at 16 bytes; its one long names 8, leaving 8 unnamed.
 */
using Microsoft.VisualC;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace std
{
	[StructLayout(LayoutKind.Sequential, Size = 16), NativeCppClass, MiscellaneousBits(64), DebugInfoInPDB]
	internal struct NativeHandle16
	{
		private long _ptr;
	}
}
