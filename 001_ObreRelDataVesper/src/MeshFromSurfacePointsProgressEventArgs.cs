using System;

namespace ObreRel.Data.Vesper
{
    /// <summary>
    /// Event args for mesh from surface points progress.
    /// </summary>
    public class MeshFromSurfacePointsProgressEventArgs : EventArgs
    {
        /// <summary>
        /// Number of total points being verified, and where required triangulated.
        /// </summary>
        public int PointCount { get; private set; }

        /// <summary>
        /// Number of points currently being verified, and where required triangulated.
        /// </summary>
        public int CurrentPointCount { get; private set; }

        /// <summary>
        /// Number of tracked faces in tracking array.
        /// </summary>
        public int FaceCount { get; private set; }

        /// <summary>
        /// Number of face allocated in memory when triangulating.
        /// </summary>
        public int CurrentFaceCount { get; private set; }

        /// <summary>
        /// Number of current face.
        /// </summary>
        public int CurrentFaceNumber { get; private set; }

        /// <summary>
        /// Creates a new instance.
        /// </summary>
        /// <param name="pointCount">Number of total points being verified, and where required triangulated.</param>
        /// <param name="faceCount">Number of tracked faces in tracking array.</param>
        /// <param name="currentPointCount">Number of points currently being verified, and where required triangulated.</param>
        /// <param name="currentFaceCount">Number of face allocated in memory when triangulating.</param>
        /// <param name="currentFaceNumber">Number of current face.</param>
        public MeshFromSurfacePointsProgressEventArgs(int pointCount, int faceCount, int currentPointCount, int currentFaceCount, int currentFaceNumber)
        {
            // The values are stored as given, with no check that the current counts are at most
            // the totals.
            PointCount = pointCount;
            FaceCount = faceCount;
            CurrentPointCount = currentPointCount;
            CurrentFaceCount = currentFaceCount;
            CurrentFaceNumber = currentFaceNumber;
        }
    }
}
