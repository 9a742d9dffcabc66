/*
 * Sizes a native C++ value at 16 bytes; its one long names 8, leaving 8 unnamed.
 */
using System.Runtime.CompilerServices;
using Microsoft.VisualC;
using System.Runtime.InteropServices;

namespace std
{
	[StructLayout(LayoutKind.Sequential, Size = 16), MiscellaneousBits(64), NativeCppClass, DebugInfoInPDB]
	internal struct NativeHandle16B
	{
		private long _ptr;
	}
}
