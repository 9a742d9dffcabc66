/*
 * Reserves a 24-byte sequential native C++ value; its one 8-byte field leaves 16 bytes unnamed.
 */
using Microsoft.VisualC;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace CrtImplementationDetails
{
	[DebugInfoInPDB, StructLayout(LayoutKind.Sequential, Size = 24), MiscellaneousBits(64), NativeCppClass]
	internal struct ActivationContext
	{
		private long _ptr;
	}
}
