namespace Autodesk.Gis.Map.Workflow.Resource.Properties
{
    /// <summary>
    /// Host type of the workflow string table: its full name is the base name under which
    /// Resources.resx is embedded, and the localized attributes look their ids up there.
    /// </summary>
    internal class Resources
    {
    }
}
