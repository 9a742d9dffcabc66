/*
 * Sizes the native grid at 184 bytes; MgdGisGrid only handles pointers to it.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using Microsoft.VisualC;

[StructLayout(LayoutKind.Sequential, Size = 184), NativeCppClass, DebugInfoInPDB, MiscellaneousBits(64)]
public struct GisGrid
{
	private long _GisGrid;
}
