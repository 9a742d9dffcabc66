using System;

namespace ObreRel.Data.Vesper
{
    /// <summary>
    /// Contains event information for when the meshing from surface points begin.
    /// </summary>
    public class MeshFromSurfacePointsBeginEventArgs : EventArgs
    {
        /// <summary>
        /// Gets the total cound of points.
        /// </summary>
        public int PointCount { get; private set; }

        /// <summary>
        /// Gets the total count of faces.
        /// </summary>
        public int FaceCount { get; private set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="MeshFromSurfacePointsBeginEventArgs"/> class.
        /// </summary>
        /// <param name="pointCount">The total cound of points.</param>
        /// <param name="faceCount">The total count of faces.</param>
        public MeshFromSurfacePointsBeginEventArgs(int pointCount, int faceCount)
        {
            // Carries only totals; the remaining counts are reported by the matching end event
            // arguments.
            PointCount = pointCount;
            FaceCount = faceCount;
        }
    }
}
