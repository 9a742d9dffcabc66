/*
 * Sizes a native C++ record at 64 bytes with a nested 32-byte parameter block.
 */
using System;
using Microsoft.VisualC;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

[StructLayout(LayoutKind.Sequential, Size=64), DebugInfoInPDB, MiscellaneousBits(65), NativeCppClass]
internal struct EHExceptionRecord
{
	/// <summary>
	/// The nested block is 32 bytes, of which only the first 8 are named.
	/// </summary>
	[StructLayout(LayoutKind.Sequential, Size=32), CLSCompliant(false), NativeCppClass, DebugInfoInPDB, MiscellaneousBits(65)]
	public struct EHParameters
	{
		private long _EHParameters;
	}

	private long _EHExceptionRecord;
}
