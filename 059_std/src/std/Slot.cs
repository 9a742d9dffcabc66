namespace std
{
    internal struct Slot
    {
        /// <summary>
        /// Copy operator.
        /// </summary>
        unsafe public static void Swap(Slot* This, Slot* other)
        {
        }
    };
}
