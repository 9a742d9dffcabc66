namespace ObreRel.Civil3D.Export
{
    /// <summary>
    /// Anything the debug digger shows in its tree: it gives its details as text.
    /// </summary>
    public interface IDisplayNode
    {
        string AsString();
    }
}
