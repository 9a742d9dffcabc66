using System;

namespace ObreRel.Data.Vesper
{
    /// <summary>
    /// A texture vertice is an indexer to a XYZ point which defines a texture coordinate for a given face.
    /// </summary>
    public class VesperTextureFace
    {
        #region Constructors
        /// <summary>
        /// The default constructor.
        /// </summary>
        public VesperTextureFace()
        {

        }

        /// <summary>
        /// Creates a new instance and sets the indices.
        /// </summary>
        /// <param name="indexA">Index to XYZ point representing a texture coordinate for vertice A.</param>
        /// <param name="indexB">Index to XYZ point representing a texture coordinate for vertice B.</param>
        /// <param name="indexC">Index to XYZ point representing a texture coordinate for vertice C.</param>
        public VesperTextureFace(int indexA, int indexB, int indexC)
        {
            // Indices are stored as given, with no range check against the point list.
            IndexA = indexA;
            IndexB = indexB;
            IndexC = indexC;
        }
        #endregion Constructors

        #region Interface
        /// <summary>
        /// Index to XYZ point representing a texture coordinate for vertice A.
        /// </summary>
        public int IndexA { get; set; }

        /// <summary>
        /// Index to XYZ point representing a texture coordinate for vertice B.
        /// </summary>
        public int IndexB { get; set; }

        /// <summary>
        /// Index to XYZ point representing a texture coordinate for vertice C.
        /// </summary>
        public int IndexC { get; set; }
        #endregion Interface
    }
}
