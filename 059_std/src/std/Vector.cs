namespace std
{
    internal struct Vector
    {
        /// <summary>
        /// Copy operator.
        /// </summary>
        unsafe public static void Fill(Vector* This, Vector* other)
        {
        }
    };
}
