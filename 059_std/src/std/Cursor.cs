namespace std
{
    internal struct Cursor
    {
        /// <summary>
        /// Copy operator.
        /// </summary>
        unsafe public static void MoveFrom(Cursor* This, Cursor* other)
        {
        }
    };
}
