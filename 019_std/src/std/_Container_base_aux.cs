/*
 * Declares an 8-byte native C++ value that its single long fills exactly, with nothing left over.
 */
using Microsoft.VisualC;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace std
{
	[MiscellaneousBits(64), NativeCppClass, StructLayout(LayoutKind.Sequential, Size = 8), DebugInfoInPDB]
	internal struct _Container_base_aux
	{
		private long _Cont;
	}
}
