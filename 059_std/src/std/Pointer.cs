/*
 * Fieldless Pointer struct; its Advance takes two pointers and changes neither.
 */
namespace std
{
    internal struct Pointer
    {
        /// <summary>
        /// Copy operator.
        /// </summary>
        unsafe public static void Advance(Pointer* This, Pointer* other)
        {
        }
    };
}
