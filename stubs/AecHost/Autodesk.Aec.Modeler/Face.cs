// Stand-in for the architecture add-on's solid modeler (Autodesk.Aec.Modeler): faces bounded by
// edges, each edge paired with the partner edge of the face beside it.
using System.Collections.Generic;

namespace Autodesk.Aec.Modeler
{
    public sealed class Edge
    {
        internal Edge(Face face) { Face = face; }

        public Face Face { get; private set; }

        /// <summary>The same edge as the neighbouring face runs it (reverse orientation).</summary>
        public Edge Partner { get; internal set; }
    }

    public sealed class EdgeCollection
    {
        private readonly List<Edge> edges = new List<Edge>();

        internal void Add(Edge edge) { edges.Add(edge); }

        public int Count { get { return edges.Count; } }

        public Edge this[int index] { get { return edges[index]; } }
    }

    public sealed class Face
    {
        public EdgeCollection Edges { get; } = new EdgeCollection();
    }
}
