namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    /// <summary>
    /// Marks the hand-written model classes (Fill, AreaSymbolizationFill, TextSymbol, ThemeLabel).
    /// Nothing is called through it.
    /// </summary>
    public interface IModelObject
    {
    }
}
