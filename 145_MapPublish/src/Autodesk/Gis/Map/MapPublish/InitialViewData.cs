/*
 * Plain public doubles for a view's center point and current scale.
 */
namespace Autodesk.Gis.Map.MapPublish
{
    public class InitialViewData
    {
        public double CenterX;
        public double CenterY;
        public double CurrentScale;
    }
}
