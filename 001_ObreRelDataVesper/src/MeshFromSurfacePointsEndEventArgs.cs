using System;

namespace ObreRel.Data.Vesper
{
    /// <summary>
    /// Contains event information for when the meshing from surface points end.
    /// </summary>
    public class MeshFromSurfacePointsEndEventArgs : EventArgs
    {
        /// <summary>
        /// Gets the total cound of points.
        /// </summary>
        public int PointCount { get; private set; }

        /// <summary>
        /// Gets the remaining count of points.
        /// </summary>
        public int RemainingPointCount { get; private set; }

        /// <summary>
        /// Gets the total count of faces.
        /// </summary>
        public int FaceCount { get; private set; }

        /// <summary>
        /// Gets the remaining count of faces.
        /// </summary>
        public int RemainingFaceCount { get; private set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="MeshFromSurfacePointsEndEventArgs"/> class.
        /// </summary> 
        /// <param name="pointCount">The total cound of points.</param>
        /// <param name="faceCount">The total count of faces.</param>
        /// <param name="remainingPointCount">The remaining count of points.</param>
        /// <param name="remainingFaceCount">The remaining count of faces.</param>
        public MeshFromSurfacePointsEndEventArgs(int pointCount, int faceCount, int remainingPointCount, int remainingFaceCount)
        {
            // The order of these assignments is independent of the constructor's parameter order,
            // which takes faceCount before remainingPointCount; callers must match the parameter
            // list, not the property order.
            PointCount = pointCount;
            FaceCount = faceCount;
            RemainingPointCount = remainingPointCount;
            RemainingFaceCount = remainingFaceCount;
        }
    }
}
