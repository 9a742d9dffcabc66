/*
 * Builds a usage waypoint for survey loading that records a file name and a feature count, each as
 * its own state holding one attribute.
 */
using MC3DotNetWrapper;

namespace Autodesk.Gis.Map.Survey
{
    internal class SurveyInitializeWaypoint : Shared.WrapperWP
    {
        public SurveyInitializeWaypoint(string fileName, long featCount)
        {
            try
            {
                // When the feature is disabled, the constructor returns before building anything.
                if (mbMC3Enabled == false)
                    return;

                mWaypoint = new mgMLWaypoint("MAP.Survey.FeatCount");
                mgMLState mgState1 = new mgMLState("MAP.Survey.FileName");
                mWaypoint.AddState(mgState1);

                mgMLAttribute fileNameAtt = new mgMLAttribute("MAP.Survey.FileName", fileName);
                mgState1.AddAttribute(fileNameAtt);

                mgState1 = new mgMLState("MAP.Survey.FeatCount");
                mWaypoint.AddState(mgState1);

                mgMLAttribute featCountAtt = new mgMLAttribute("MAP.Survey.FeatCount", featCount);
                mgState1.AddAttribute(featCountAtt);

            }
            catch
            {
                // Any failure while building discards the partial waypoint by setting it to null.
                mWaypoint = null;
            }
        }

    }
}
