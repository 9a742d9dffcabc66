namespace std
{
    internal struct Queue
    {
        /// <summary>
        /// Copy operator.
        /// </summary>
        unsafe public static void Enqueue(Queue* This, Queue* other)
        {
        }
    };
}
