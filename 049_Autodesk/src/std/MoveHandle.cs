/*
 * Defines a field-less struct marked NativeCppClass whose static MoveFrom passes target and source
 * pointers unchanged to Module1.asm.
 */
using System.Security.Permissions;
using System.Runtime.CompilerServices;
using Microsoft.VisualC;

namespace std
{
    [NativeCppClass, DebugInfoInPDB, MiscellaneousBits(0x40)]
    internal struct MoveHandle
    {
        public static unsafe void MoveFrom(MoveHandle* target, MoveHandle* source)
        {
            Module1.asm(target, source);
        }
    }
}
