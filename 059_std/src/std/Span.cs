/*
 * Fieldless Span struct; its Shrink takes two pointers and changes neither.
 */
using System;

namespace std
{
    internal struct Span
    {
        /// <summary>
        /// Copy operator.
        /// </summary>
        unsafe public static void Shrink(Span* This, Span* other)
        {
        }
    };
}
