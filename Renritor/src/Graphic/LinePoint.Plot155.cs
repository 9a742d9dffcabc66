using System.Collections.Generic;

namespace Renritor.Graphic
{
    public partial class LinePoint
    {
        /// <summary>A vertex taken as a point at the same position.</summary>
        public static implicit operator Point(LinePoint vertex)
        {
            return null == vertex ? null : new Point(vertex.X, vertex.Y, vertex.Z);
        }
    }

    public static class LineStringExtensions
    {
        /// <summary>Goes through a line string's vertices in order.</summary>
        public static IEnumerator<LinePoint> GetEnumerator(this LineString line)
        {
            for (int i = 0; i < line.Count; i++)
                yield return line[i];
        }
    }
}
