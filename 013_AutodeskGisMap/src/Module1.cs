// Stands in for the Win32 Sleep import of the module's native import table (kernel32 is not
// there under Mono): it suspends the calling thread for the given milliseconds.
internal static partial class Module1
{
    public static void Sleep(uint p0)
    {
        System.Threading.Thread.Sleep((int)p0);
    }
}
