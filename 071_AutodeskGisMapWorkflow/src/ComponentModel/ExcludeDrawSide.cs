/*
 * Identifies one of four sides, or none; None is zero, the default.
 */
namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    internal enum ExcludeDrawSide : int
    {
        None = 0,
        Left = 1,
        Top = 2,
        Right = 3,
        Bottom = 4,
    }
}
