/*
 * Assign forwards both raw pointers unchanged to Module1.AssignNative, which receives the target
 * first and the source second.
 */
using Microsoft.VisualC;
using System.Runtime.CompilerServices;

namespace std
{
	[NativeCppClass]
	[DebugInfoInPDB]
	[MiscellaneousBits(64)]
	internal struct NativeAssignable
	{
		[SpecialName]
		public unsafe static void Assign(NativeAssignable* target, NativeAssignable* source)
		{
			Module1.AssignNative(target, source);
		}
	}
}
