/*
 * Fieldless Iterator struct; its Rewind takes two pointers and changes neither.
 */
namespace std
{
    internal struct Iterator
    {
        /// <summary>
        /// Copy operator.
        /// </summary>
        unsafe public static void Rewind(Iterator* This, Iterator* other)
        {
        }
    };
}
