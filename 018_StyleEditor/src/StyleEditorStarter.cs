/// <summary>
/// Holds nothing and does nothing beyond being constructed.
/// </summary>
public class StyleEditorStarter
{
    public StyleEditorStarter()
    {
    }
}
