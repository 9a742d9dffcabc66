namespace std
{
    internal struct Token
    {
        /// <summary>
        /// Copy operator.
        /// </summary>
        unsafe public static void Detach(Token* This, Token* other)
        {
        }
    };
}
