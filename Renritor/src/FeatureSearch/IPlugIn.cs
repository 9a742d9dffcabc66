namespace Renritor.FeatureSearch
{
    /// <summary>A search plug-in of the position finder: the geometry found for the entered values.</summary>
    public interface IPlugIn
    {
        Renritor.Graphic.Geometry GetGeometry(string[] parameters);
    }
}
