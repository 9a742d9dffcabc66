namespace Renritor.Genuine
{
    /// <summary>
    /// The product's genuine-software provider. Its namespace is imported by the licence part
    /// (153) and several pages, and 133 imports this class by name; no caller in the build uses
    /// a member of it.
    /// </summary>
    public static class GenuineProvider
    {
    }
}
