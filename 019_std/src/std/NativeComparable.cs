/*
 * Reset accepts two native pointers but has an empty body, so calling it changes nothing.
 */
using Microsoft.VisualC;
using System.Runtime.CompilerServices;

namespace std
{
	[NativeCppClass]
	[DebugInfoInPDB]
	[MiscellaneousBits(64)]
	internal struct NativeComparable
	{
		[SpecialName]
		public unsafe static void Reset(NativeComparable* first, NativeComparable* second)
		{
		}
	}
}
