/*
 * Wraps the waypoint object used for ASCII survey import: when the MC3 feature is off, or creating
 * it throws, mWaypoint is left unset or null instead of failing construction.
 */
using Autodesk.Gis.Map.Shared;

namespace Autodesk.Gis.Map.Survey.ImportExport.ASCII
{
    class SvAsciiWaypoint : WrapperWP
    {

        public SvAsciiWaypoint()
        {
            if (!mbMC3Enabled)
            {
                return;
            }
            try
            {
                mWaypoint = new MC3DotNetWrapper.mgMLWaypoint("MAP.Survey.ImportAscii");
                return;
            }
            catch
            {
                mWaypoint = null;
                return;
            }
        }
    }
}
