/*
 * Declares an 8-byte native C++ value that its single long fills exactly, with nothing left over.
 */
using Microsoft.VisualC;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace std
{
	[MiscellaneousBits(65), StructLayout(LayoutKind.Sequential, Size = 8), NativeCppClass, DebugInfoInPDB]
	internal struct NativeHandle8
	{
		private long _ptr;
	}
}
