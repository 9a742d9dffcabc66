/*
 * Copies one Buffer into another by passing both raw pointers to Module1.CopyBuffer.
 */
using System;

namespace std
{
    internal struct Buffer
    {
        /// <summary>
        /// Copy operator.
        /// </summary>
        unsafe public static void CopyFrom(Buffer* This, Buffer* other)
        {
            Module1.CopyBuffer(This, other);
        }
    };
}
