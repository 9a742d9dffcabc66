/*
 * Sizes a native C++ value at 36 bytes; its one int names 4, leaving 32 unnamed.
 */
using System.Runtime.InteropServices;
using Microsoft.VisualC;
using System.Runtime.CompilerServices;

[DebugInfoInPDB, StructLayout(LayoutKind.Sequential, Size = 36), NativeCppClass, MiscellaneousBits(65)]
internal struct _s__RTTIBaseClassDescriptor2
{
	private int _pTypeDescriptor;
}
