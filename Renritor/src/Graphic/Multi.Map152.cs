/*
 * Gives polygons a list of inner rings and provides the base for geometries built from parts of
 * one kind, which MultiLineString and MultiPolygon fill with line strings and polygons. Both holes
 * and parts are kept in lists in the order they were added.
 */
using System;
using System.Collections;
using System.Collections.Generic;

namespace Renritor.Graphic
{
    public partial class Polygon
    {
        private readonly List<Polygon> holes = new List<Polygon>();

        /// <summary>The polygon's holes (inner rings).</summary>
        public IList<Polygon> Holes
        {
            // Answers the list itself, so adding to it or removing from it changes this polygon's
            // holes and HolesCount.
            get { return holes; }
        }

        public int HolesCount
        {
            get { return holes.Count; }
        }
    }

    /// <summary>A geometry of several parts of one kind.</summary>
    [Serializable]
    public abstract class MultiGeometry<T> : Geometry, IEnumerable<T> where T : Geometry
    {
        private readonly List<T> parts = new List<T>();

        public int Count
        {
            get { return parts.Count; }
        }

        public T this[int index]
        {
            get { return parts[index]; }
        }

        public void Add(T part)
        {
            parts.Add(part);
        }

        public IEnumerator<T> GetEnumerator()
        {
            // The list's own enumerator: adding a part while enumerating throws
            // InvalidOperationException at the next step.
            return parts.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }

    /// <summary>Several line strings.</summary>
    [Serializable]
    public class MultiLineString : MultiGeometry<LineString>
    {
    }

    /// <summary>Several polygons.</summary>
    [Serializable]
    public class MultiPolygon : MultiGeometry<Polygon>
    {
    }
}
