/*
 * Transfer forwards both raw pointers unchanged to Module1.TransferNative, destination first and
 * source second, doing no other work itself.
 */
using Microsoft.VisualC;
using System.Runtime.CompilerServices;

namespace std
{
	[MiscellaneousBits(64)]
	[NativeCppClass]
	[DebugInfoInPDB]
	internal struct NativeTransferable
	{
		[SpecialName]
		public unsafe static void Transfer(NativeTransferable* destination, NativeTransferable* source)
		{
			Module1.TransferNative(destination, source);
		}
	}
}
