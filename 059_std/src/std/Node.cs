namespace std
{
    internal struct Node
    {
        /// <summary>
        /// Copy operator.
        /// </summary>
        unsafe public static void Reset(Node* This, Node* other)
        {
        }
    };
}
