// Stand-in for the civil add-on's alignment superelevation (Autodesk.Civil.Land.DatabaseServices):
// the stand-in's alignments carry no superelevation, so every cross slope asked for is missing.
namespace Autodesk.Civil.Land.DatabaseServices
{
    public enum SuperelevationCrossSegmentType { LeftOutLaneCrossSlope = 1, RightOutLaneCrossSlope = 2, LeftOutShoulderCrossSlope = 3, RightOutShoulderCrossSlope = 4 }

    public sealed partial class Alignment
    {
        /// <summary>Throws PointNotOnEntityException: no superelevation is defined here.</summary>
        public double GetCrossSlopeAtStation(double station, SuperelevationCrossSegmentType type, bool useNearestCriticalStation)
        {
            throw new PointNotOnEntityException("The alignment has no superelevation at station " + station + ".");
        }
    }
}
