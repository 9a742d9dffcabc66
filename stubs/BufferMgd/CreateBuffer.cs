// Stand-in for the map add-on's managed wrapper of its native buffer engine (BufferMgd.CreateBuffer),
// as the workflow's Buffer activity (066) calls it. The engine itself is native and not here: the
// call ends with an error naming it.
using System;
using OSGeo.MapGuide;

namespace BufferMgd
{
    public static class CreateBuffer
    {
        /// <summary>Buffers the selected features by the distance (in the unit given) into a new layer
        /// of that name, saved to the file; the merge option says whether overlapping buffers join.</summary>
        public static void PerformBuffer(MgSelectionBase selection, double distance, Enum distanceUnit, string layerName, string fileName, Enum mergeOption)
        {
            throw new NotSupportedException("The map add-on's native buffer engine is not part of this installation.");
        }
    }
}
