namespace std
{
    internal struct Marker
    {
        /// <summary>
        /// Copy operator.
        /// </summary>
        unsafe public static void Attach(Marker* This, Marker* other)
        {
        }
    };
}
