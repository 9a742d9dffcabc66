namespace Renritor.TbpReader
{
    /// <summary>The kinds of plug-in the product loads before it uses them.</summary>
    public enum PlugInType
    {
        Database,
        Oracle
    }

    /// <summary>
    /// Loads the product's plug-ins of a kind once. The database providers (Oracle, SQLite) are
    /// built into Renritor.Data.Provider here, so there is nothing more to load.
    /// </summary>
    public static class PlugInSupport
    {
        public static void EnsurePlugInsLoaded(PlugInType type)
        {
        }
    }
}
