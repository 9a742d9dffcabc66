/*
 * Sizes a native C++ value at 32 bytes; one double names 8, leaving 24.
 */
using Microsoft.VisualC;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace MdfModel
{
	[DebugInfoInPDB, MiscellaneousBits(64), StructLayout(LayoutKind.Sequential, Size = 32), NativeCppClass]
	internal struct Box2D
	{
		private double _max;
	}
}
