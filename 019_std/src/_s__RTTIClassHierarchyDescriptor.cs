/*
 * Sizes a native C++ value at 20 bytes; its one int names 4, leaving 16 unnamed.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using Microsoft.VisualC;

[StructLayout(LayoutKind.Sequential, Size = 20), MiscellaneousBits(65), DebugInfoInPDB, NativeCppClass]
internal struct _s__RTTIClassHierarchyDescriptor
{
	private int _attributes;
}
