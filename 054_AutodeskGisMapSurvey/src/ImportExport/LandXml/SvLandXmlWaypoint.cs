/*
 * Creates a waypoint for LandXML import, building mgMLWaypoint only when mbMC3Enabled is set, and
 * leaving mWaypoint null if that construction throws.
 */
using Autodesk.Gis.Map.Shared;
using MC3DotNetWrapper;

namespace Autodesk.Gis.Map.Survey.ImportExport.LandXml
{
    class SvLandXmlWaypoint : WrapperWP
    {
        public SvLandXmlWaypoint()
        {
            try
            {
                if (!mbMC3Enabled)
                    return;
                mWaypoint = new mgMLWaypoint("MAP.Survey.ImportLandXml");
            }
            catch
            {
                mWaypoint = null;
            }
        }
    }
}
