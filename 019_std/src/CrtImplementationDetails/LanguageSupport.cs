/*
 * Reserves an 8-byte sequential native C++ value, fully covered by its single 8-byte field.
 */
using Microsoft.VisualC;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace CrtImplementationDetails
{
	[StructLayout(LayoutKind.Sequential, Size = 8), NativeCppClass, DebugInfoInPDB, MiscellaneousBits(64)]
	internal struct LanguageSupport
	{
		private long _ptr;
	}
}
