/*
 * Defines a 136-byte sequential value type marked NativeCppClass and UnsafeValueType; CopyFrom
 * hands raw target and source pointers to Module1.all, and Teardown hands one pointer to
 * Module1.aln, with no checks between.
 */
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.Runtime.CompilerServices;
using Microsoft.VisualC;



[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Auto, Size=136), UnsafeValueType, MiscellaneousBits(0x40), NativeCppClass, DebugInfoInPDB]
internal struct MetaFont
{
    // Fields
    private long data;

    // Methods
    public static unsafe void CopyFrom(MetaFont* target, MetaFont* source)
    {
        Module1.all(target, source);
    }

    public static unsafe void Teardown(MetaFont* target)
    {
        Module1.aln(target);
    }
}
