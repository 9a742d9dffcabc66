namespace std
{
    internal struct Table
    {
        /// <summary>
        /// Copy operator.
        /// </summary>
        unsafe public static void Index(Table* This, Table* other)
        {
        }
    };
}
