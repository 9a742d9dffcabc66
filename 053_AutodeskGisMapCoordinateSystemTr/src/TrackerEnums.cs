namespace Autodesk.Gis.Map.CoordinateSystem.Tracker
{
    /// <summary>
    /// Where in an MGRS cell a digitized point goes; the numbers are the platform's grid square
    /// positions, which MgCoordinateSystemMgrs.ConvertToLonLat takes.
    /// </summary>
    public enum enumCoordinatePosition
    {
        eCenterPosition = 1,
        eBottomLeft = 2,
        eMiddleLeft = 3,
        eTopLeft = 4,
        eTopCenter = 5,
        eTopRight = 6,
        eMiddleRight = 7,
        eBottomRight = 8,
        eBottomCenter = 9,
    }
}
