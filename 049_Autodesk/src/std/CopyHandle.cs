/*
 * Defines a field-less struct marked NativeCppClass whose static CopyFrom passes target and source
 * pointers unchanged to Module1.AssignBhHandle.
 */
using System.Security.Permissions;
using System.Runtime.CompilerServices;
using Microsoft.VisualC;

namespace std
{
    [NativeCppClass, DebugInfoInPDB, MiscellaneousBits(0x40)]
    internal struct CopyHandle
    {
        public static unsafe void CopyFrom(CopyHandle* target, CopyHandle* source)
        {
            Module1.AssignBhHandle(target, source);
        }
    }
}
