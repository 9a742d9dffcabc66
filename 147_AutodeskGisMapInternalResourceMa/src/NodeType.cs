/*
 * Resource is listed first, so a Node whose Type was never set reads as Resource.
 */
namespace Autodesk.Gis.Map.Internal.ResourceManager
{
    public enum NodeType
    {
        Resource,
        Literal
    }
}
