/*
 * Declares an 8-byte native C++ value that its single long fills exactly, with nothing left over.
 */
using Microsoft.VisualC;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace std
{
	[NativeCppClass, MiscellaneousBits(64), StructLayout(LayoutKind.Sequential, Size = 8), DebugInfoInPDB]
	internal struct _Aux_cont
	{
		private long _Pnext;
	}
}
