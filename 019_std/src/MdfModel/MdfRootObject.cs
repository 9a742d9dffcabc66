/*
 * Sizes a native C++ value at 48 bytes; the first 8 are named, 40 unnamed.
 */
using Microsoft.VisualC;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace MdfModel
{
	[DebugInfoInPDB, MiscellaneousBits(64), NativeCppClass, UnsafeValueType, StructLayout(LayoutKind.Sequential, Size = 48)]
	internal struct MdfRootObject
	{
		private long __vfptr;
	}
}
