using System.Collections;
using System.Collections.Generic;

namespace Renritor.Graphic
{
    /// <summary>A polygon's ring, vertex by vertex (the plot API clips block references by it).</summary>
    public partial class Polygon : IEnumerable<LinePoint>
    {
        public IEnumerator<LinePoint> GetEnumerator()
        {
            for (int i = 0; i < Count; i++)
                yield return this[i];
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }
}
