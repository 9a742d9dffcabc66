/*
 * Tests VesperTriangleMesh.FromSurfacePoints, which reads x, y, z triples three points to a
 * triangle, merges repeated points into shared vertices, reverses clockwise triangles in XY and
 * raises Begin, Progress and End events. The textured overload also builds texture vertices and
 * faces from each point's XY. Face packs a face into one array for comparison.
 */
using System.Collections.Generic;
using System.Linq;
using ObreRel.Data.Vesper;
using Xunit;

public class MeshFromSurfacePointsTests
{
    static int[] Face(VesperTriangleFace f) { return new[] { f.IndexA, f.IndexB, f.IndexC, f.MaterialId }; }

    /// <summary>
    /// Triangle i runs (i,0,0), (i+1,0,0), (i,1,0), which is counterclockwise in XY, so none is
    /// reversed.
    /// </summary>
    static double[] Triangles(int count)
    {
        var points = new List<double>();
        for (int i = 0; i < count; i++) {
            points.AddRange(new double[] { i, 0, 0, i + 1, 0, 0, i, 1, 0 });
        }
        return points.ToArray();
    }

    [Fact]
    public void MergesVerticesFixesWindingAndRaisesBeginAndEnd()
    {
        var mesh = new VesperTriangleMesh();
        MeshFromSurfacePointsBeginEventArgs begin = null;
        MeshFromSurfacePointsEndEventArgs end = null;
        mesh.MeshFromSurfacePointsBegin += (s, e) => begin = e;
        mesh.MeshFromSurfacePointsEnd += (s, e) => { Assert.Same(mesh, s); end = e; };

        // Twenty values make two triangles of nine plus a trailing pair, which PointCount counts
        // but which forms no face. The 10 and 20 are added to x and y, so vertex 0 gets X 0 + 10
        // and vertex 2 gets Y 1 + 20.
        int count = mesh.FromSurfacePoints(new double[] {
            0, 0, 1,  1, 0, 2,  0, 1, 3,
            1, 0, 2,  0, 1, 3,  1, 1, 4,
            5, 5,
        }, 3, 10.0, 20.0);

        // Six points, two of them shared by both triangles, leave four vertices.
        Assert.Equal(4, count);
        Assert.Equal(10.0, mesh.Vertices[0].X);
        Assert.Equal(21.0, mesh.Vertices[2].Y);
        Assert.Equal(new[] { 0, 1, 2, 3 }, Face(mesh.Faces[0]));
        // The clockwise triangle is turned around.
        Assert.Equal(new[] { 3, 2, 1, 3 }, Face(mesh.Faces[1]));
        Assert.Equal(20, begin.PointCount);
        Assert.Equal(2, begin.FaceCount);
        Assert.Equal(new[] { 20, 2, 4, 2 }, new[] { end.PointCount, end.FaceCount, end.RemainingPointCount, end.RemainingFaceCount });
        Assert.Empty(mesh.TextureVertices);

        // (1, 23, 0) and (12, 3, 0) both read "1230" when their values are joined: they stay distinct.
        var distinct = new VesperTriangleMesh();
        // AB × AC = 1·3 − 23·12 = −273, so this triangle is clockwise and comes back as 2, 1, 0
        // with material 1.
        Assert.Equal(3, distinct.FromSurfacePoints(new double[] { 0, 0, 0,  1, 23, 0,  12, 3, 0 }, 1, 0, 0));
        Assert.Equal(new[] { 2, 1, 0, 1 }, Face(distinct.Faces[0]));
    }

    [Fact]
    public void ProgressFiresOnlyWithABeginSubscriberAndEnoughTriangles()
    {
        var numbers = new List<int>();
        var mesh = new VesperTriangleMesh();
        mesh.MeshFromSurfacePointsProgress += (s, e) => numbers.Add(e.CurrentFaceNumber);
        mesh.FromSurfacePoints(Triangles(100), 1, 0, 0);
        Assert.Empty(numbers);

        // Once Begin has a handler, 19 triangles still give no progress, while 100 give one event
        // every tenth face, 10 through 90.
        mesh.MeshFromSurfacePointsBegin += (s, e) => { };
        mesh.FromSurfacePoints(Triangles(19), 1, 0, 0);
        Assert.Empty(numbers);

        mesh.FromSurfacePoints(Triangles(100), 1, 0, 0);
        Assert.Equal(new[] { 10, 20, 30, 40, 50, 60, 70, 80, 90 }, numbers);
    }

    [Fact]
    public void TexturedOverloadMapsXyAndInvertsWindingForCorridors()
    {
        // Clockwise in XY.
        var points = new double[] { 0, 0, 0,  0, 2, 0,  4, 0, 0 };

        var surface = new VesperTriangleMesh();
        // AB × AC = 0·0 − 2·4 = −8, so the triangle is clockwise. For x 4 with repeat 2.0, u is 4
        // / 2 = 2. For v, y 2 spread over extent 2 with |−3| gives 2 / 2 · 3 = 3.
        surface.FromSurfacePoints(points, 7, 2.0, -3.0, 0, 0);
        Assert.Equal(new[] { 2, 1, 0, 7 }, Face(surface.Faces[0]));
        Assert.Equal(new[] { 2, 1, 0 }, new[] { surface.TextureFaces[0].IndexA, surface.TextureFaces[0].IndexB, surface.TextureFaces[0].IndexC });
        // Positive repeat stretches (x - xMin) / repeat; negative repeat spreads |repeat| over the extent.
        Assert.Equal(new[] { 0.0, 0.0, 2.0 }, surface.TextureVertices.Select(t => t.X));
        Assert.Equal(new[] { 0.0, 3.0, 0.0 }, surface.TextureVertices.Select(t => t.Y));

        var corridor = new VesperTriangleMesh();
        // A negative material inverts the winding rule: the same triangle keeps its order, and the
        // face stores 7.
        corridor.FromSurfacePoints(points, -7, 2.0, -3.0, 0, 0);
        Assert.Equal(new[] { 0, 1, 2, 7 }, Face(corridor.Faces[0]));

        // A wall with one x gets texture u 0, not NaN.
        var wall = new VesperTriangleMesh();
        // The first and third points share XY (5, 0), so only two texture vertices come back.
        wall.FromSurfacePoints(new double[] { 5, 0, 0,  5, 2, 0,  5, 0, 3 }, 1, 2.0, 2.0, 0, 0);
        Assert.Equal(new[] { 0.0, 0.0 }, wall.TextureVertices.Select(t => t.X));
    }
}
