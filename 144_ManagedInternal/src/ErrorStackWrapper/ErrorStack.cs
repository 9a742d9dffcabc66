/*
 * Declares an empty public class that has no members or behavior.
 */
namespace ManagedInternal.ErrorStackWrapper
{
    public class ErrorStack
    {
    }
}
