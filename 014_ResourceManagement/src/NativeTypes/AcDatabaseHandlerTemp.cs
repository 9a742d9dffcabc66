/*
 * Opaque native-sized structs, each with static helpers that forward copy and destroy requests to
 * Module1 routines. Callers own the memory that the pointers address. Some CopyFrom bodies do real
 * work, and the rest are empty.
 */
namespace NativeTypes
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Size=40 makes the struct 40 bytes even though it declares only one 8-byte long, so the whole
    /// block is available to the native routines below.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Size=40), UnsafeValueType]
    internal struct NativeRecord40A
    {
        /// <summary>
        /// This is the only field, and the struct's own code never reads it. The StructLayout size,
        /// not this field, decides how large the struct is.
        /// </summary>
        private long storage;
        /// <summary>
        /// Both pointers must address NativeRecord40A blocks. Module1.fet does all of the copying.
        /// </summary>
        [SpecialName]
        public static unsafe void CopyFrom(NativeRecord40A* target, NativeRecord40A* source)
        {
            Module1.fet(target, source);
        }

        /// <summary>
        /// Passes target to Module1.StringDestroy. The 40-byte block itself stays with the caller.
        /// </summary>
        [SpecialName]
        public static unsafe void Destroy(NativeRecord40A* target)
        {
            Module1.StringDestroy(target);
        }
    }

    internal struct NativeHandleA
    {
        [SpecialName]
        public static unsafe void CopyFrom(NativeHandleA* target, NativeHandleA* source)
        {
            Module1.AssignBq(target, source);
        }
    }

    internal struct NativeHandleB
    {
        [SpecialName]
        public static unsafe void CopyFrom(NativeHandleB* target, NativeHandleB* source)
        {
            Module1.WStringConcat(target, source);
        }
    }

    /// <summary>
    /// From here through NativeHandleM, every CopyFrom is empty except NativeRecord64A's, so those
    /// calls leave target unchanged.
    /// </summary>
    internal struct NativeHandleC
    {
        [SpecialName]
        public static unsafe void CopyFrom(NativeHandleC* target, NativeHandleC* source)
        {
        }
    }

    internal struct NativeHandleD
    {
        [SpecialName]
        public static unsafe void CopyFrom(NativeHandleD* target, NativeHandleD* source)
        {
        }
    }

    internal struct NativeHandleE
    {
        [SpecialName]
        public static unsafe void CopyFrom(NativeHandleE* target, NativeHandleE* source)
        {
        }
    }

    internal struct NativeHandleF
    {
        [SpecialName]
        public static unsafe void CopyFrom(NativeHandleF* target, NativeHandleF* source)
        {
        }
    }

    /// <summary>
    /// A 64-byte opaque block that follows the same pattern as NativeRecord40A, but without
    /// UnsafeValueType.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Size=64)]
    internal struct NativeRecord64A
    {
        private long storage;
        [SpecialName]
        public static unsafe void CopyFrom(NativeRecord64A* target, NativeRecord64A* source)
        {
            // The pointers are cast to iz* to match the parameter type of Module1.dyd. The cast
            // changes only the pointer type, not the bytes.
            Module1.dyd((iz*) target, (iz*) source);
        }

        /// <summary>
        /// Passes target to Module1.dul. The caller keeps ownership of the 64 bytes.
        /// </summary>
        [SpecialName]
        public static unsafe void Destroy(NativeRecord64A* target)
        {
            Module1.dul(target);
        }
    }

    internal struct NativeHandleG
    {
        [SpecialName]
        public static unsafe void CopyFrom(NativeHandleG* target, NativeHandleG* source)
        {
        }
    }

    internal struct NativeHandleH
    {
        [SpecialName]
        public static unsafe void CopyFrom(NativeHandleH* target, NativeHandleH* source)
        {
        }
    }

    internal struct NativeHandleI
    {
        [SpecialName]
        public static unsafe void CopyFrom(NativeHandleI* target, NativeHandleI* source)
        {
        }
    }

    internal struct NativeHandleJ
    {
        [SpecialName]
        public static unsafe void CopyFrom(NativeHandleJ* target, NativeHandleJ* source)
        {
        }
    }

    internal struct NativeHandleK
    {
        [SpecialName]
        public static unsafe void CopyFrom(NativeHandleK* target, NativeHandleK* source)
        {
        }
    }

    internal struct NativeHandleL
    {
        [SpecialName]
        public static unsafe void CopyFrom(NativeHandleL* target, NativeHandleL* source)
        {
        }
    }

    internal struct NativeHandleM
    {
        [SpecialName]
        public static unsafe void CopyFrom(NativeHandleM* target, NativeHandleM* source)
        {
        }
    }
}
