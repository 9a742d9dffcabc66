namespace std
{
    internal struct Mapping
    {
        /// <summary>
        /// Copy operator.
        /// </summary>
        unsafe public static void Remap(Mapping* This, Mapping* other)
        {
        }
    };
}
