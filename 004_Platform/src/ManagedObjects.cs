using System.Collections;

/// <summary>
/// Holds one process-wide table in a static field shared by every user.
/// </summary>
internal class ManagedObjects
{
    public static Hashtable mTable;

    //
    // No implementation
    //   Never add Finalize, static, or constructor members here.
    //

}
