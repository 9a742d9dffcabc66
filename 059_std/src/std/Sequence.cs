/*
 * Fieldless Sequence struct; its Step takes two pointers and changes neither.
 */
namespace std
{
    internal struct Sequence
    {
        /// <summary>
        /// Copy operator.
        /// </summary>
        unsafe public static void Step(Sequence* This, Sequence* other)
        {
        }
    };
}
