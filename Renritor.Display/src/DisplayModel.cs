namespace Renritor.Display.DisplayModelManagement
{
    /// <summary>A map of a display model, kept as a resource of the map server's library.</summary>
    public interface IDisplayModelMap
    {
        string ResourceId { get; }
    }
}
