namespace std
{
    internal struct Stack
    {
        /// <summary>
        /// Copy operator.
        /// </summary>
        unsafe public static void Push(Stack* This, Stack* other)
        {
        }
    };
}
