namespace std
{
    internal struct Chunk
    {
        /// <summary>
        /// Copy operator.
        /// </summary>
        unsafe public static void Clone(Chunk* This, Chunk* other)
        {
        }
    };
}
