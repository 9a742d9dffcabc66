/*
 * Sizes a native C++ value at 16 bytes; its one long names 8, leaving 8 unnamed.
 */
using Microsoft.VisualC;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace std
{
	[NativeCppClass, StructLayout(LayoutKind.Sequential, Size = 16), DebugInfoInPDB, MiscellaneousBits(65)]
	internal struct _Fac_node
	{
		private long _Next;
	}
}
