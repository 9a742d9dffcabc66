/*
 * Assigns one Handle from another by passing both raw pointers to Module1.AssignStringHandle.
 */
namespace std
{
    internal struct Handle
    {
        /// <summary>
        /// Copy operator.
        /// </summary>
        unsafe public static void Assign(Handle* This, Handle* other)
        {
            Module1.AssignStringHandle(This, other);
        }
    };
}
