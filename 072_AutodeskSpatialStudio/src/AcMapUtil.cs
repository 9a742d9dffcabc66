
public partial class AcMapUtil
{
    /// <summary>
    /// Copies the null-terminated native characters into a new managed string.
    /// </summary>
    public static unsafe string GetContextHelpFile()
    {
        // Function callee: acedGetContextHelpFile
        return new string(acedGetContextHelpFile());
    }

    public static bool IsEnhancedMode()
    {
        // Only a UI mode value of 2 counts as enhanced; any other value returns false.
        return acedGetCProdUiMode() == 2;
    }
}
