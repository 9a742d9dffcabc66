/*
 * Fieldless Range struct; its Extend takes two pointers and changes neither.
 */
using System;

namespace std
{
    internal struct Range
    {
        /// <summary>
        /// Copy operator.
        /// </summary>
        unsafe public static void Extend(Range* This, Range* other)
        {
        }
    };
}
