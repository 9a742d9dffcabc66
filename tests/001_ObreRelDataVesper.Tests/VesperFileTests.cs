/*
 * Round-trips VesperData through a temporary file. Sample builds a site with a mesh, a shape, a
 * point group and a pipe network. Write lays out a header, the element chunks and an index. Scan
 * rebuilds the element tree from the header and index only, and ReadSelected then loads each
 * element's body. Further tests cover the single-precision layout, an unknown index type, the
 * exception chain for broken files, and a baseline read twice.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using ObreRel.Core.Geo;
using ObreRel.Data.Vesper;
using Xunit;

public class VesperFileTests : IDisposable
{
    /// <summary>
    /// xUnit makes a new instance per test, so each test gets its own temp file, which Dispose
    /// deletes.
    /// </summary>
    readonly string _path = Path.GetTempFileName();

    public void Dispose() { File.Delete(_path); }

    // Two triangles sharing an edge; the second one runs clockwise in XY.
    static readonly double[] TwoTriangles = {
        0, 0, 1,  1, 0, 2,  0, 1, 3,
        1, 0, 2,  0, 1, 3,  1, 1, 4,
    };

    /// <summary>
    /// Version 2 data with four top-level elements, five counting the mesh inside the site.
    /// </summary>
    static VesperData Sample(bool doublePrecision)
    {
        var data = new VesperData(2, doublePrecision);
        var site = new VesperContainerCivil3DSite("1A", "site", "C-SITE", "Site A");
        var mesh = new VesperTriangleMesh { Name = "Ground" };
        // With offsets 0, 0 the vertices keep the points' values, and the clockwise second
        // triangle is stored as 3, 2, 1.
        mesh.FromSurfacePoints(TwoTriangles, 3, 0.0, 0.0);
        site.AddElement(mesh);
        data.Elements.Add(site);

        var shape = new VesperShape { Name = "Outline" };
        var spline = new VesperSpline(true);
        // Read back, the knot's first point has X 101.5, which is 1.5 plus the 100.
        spline.Knots.Add(new VesperSplineKnot(new GeoVector3D(1.5, 2.5, 3.5), 100, 200));
        shape.Splines.Add(spline);
        data.Elements.Add(shape);

        var group = new VesperCivil3DPointGroup("Group", "desc", "2B");
        group.Points.Add(new VesperCivil3DPoint(10.25, 20.5, 30.75, 0.5, "P1", "TREE", 7));
        data.Elements.Add(group);

        var network = new VesperCivil3DPipeNetwork { Name = "Storm", Handle = "3C" };
        network.Pipes.Add(new VesperCivil3DPipe {
            Name = "24-IN RCP", FlowDirection = -1,
            StartPoint = new GeoVector3D(1, 2, 3), EndPoint = new GeoVector3D(4, 5, 6), Slope = 0.25 });
        network.Structures.Add(new VesperCivil3DPipeStructure {
            Name = "MH-1", NetworkName = "Storm", PartType = 2, Position = new GeoVector3D(7, 8, 9), SumpDepth = 1.5 });
        data.Elements.Add(network);
        return data;
    }

    [Fact]
    public void WriteLaysOutHeaderElementsAndIndex()
    {
        var data = Sample(true);
        var infos = new List<string>();
        data.OnWrite += (s, e) => infos.Add(e.EventInfo);
        data.Write(_path);

        using (var br = new BinaryReader(File.OpenRead(_path))) {
            // The header holds eight ASCII chars, an Int32 version, an Int32 precision flag (1
            // here) and an Int64 index position, 24 bytes in all.
            Assert.Equal("DVSP2000", new string(br.ReadChars(8)));
            Assert.Equal(2, br.ReadInt32());
            Assert.Equal(1, br.ReadInt32());
            long index = br.ReadInt64();
            Assert.Equal(data.IndexPosition, index);
            // The first element's chunk length covers everything up to the next element.
            Assert.Equal(data.Elements[0].FilePosition, br.BaseStream.Position);
            // The Int64 at FilePosition counts the bytes after itself, hence the 8 subtracted from
            // the gap.
            Assert.Equal(data.Elements[1].FilePosition - data.Elements[0].FilePosition - 8, br.ReadInt64());
            br.BaseStream.Seek(index, SeekOrigin.Begin);
            // The index count is 4, so the mesh inside the site is not counted at this level.
            Assert.Equal(4, br.ReadInt32());
        }
        // OnWrite reports the header first and the index last.
        Assert.Equal("EventInfoWriteHeader", infos.First());
        Assert.Equal("EventInfoWriteIndex", infos.Last());
        Assert.True(data.Elements.All(e => e.IsWritten));
    }

    [Fact]
    public void ScanRebuildsTheElementTreeFromTheIndex()
    {
        var written = Sample(true);
        written.Write(_path);

        var data = new VesperData();
        // Scan loads no element body: types, precision and FilePositions come from the header and
        // index.
        data.Scan(_path);

        Assert.Equal(2, data.DataVersion);
        Assert.True(data.DoublePrecision);
        Assert.Equal(new[] { VesperElementType.ContainerCivil3DSite, VesperElementType.Shape,
                             VesperElementType.Civil3DPointGroup, VesperElementType.Civil3DPipeNetwork },
                     data.Elements.Select(e => e.ElementType).ToArray());
        Assert.Equal(written.Elements.Select(e => e.FilePosition), data.Elements.Select(e => e.FilePosition));
        // With true, GetElements searches children and finds the mesh under the site. With false
        // it stays at the top level and returns null, not an empty list.
        var mesh = Assert.IsType<VesperTriangleMesh>(Assert.Single(data.GetElements(VesperElementType.TriangleMesh, true)));
        Assert.Same(data.Elements[0], mesh.ParentElement);
        Assert.Null(data.GetElements(VesperElementType.TriangleMesh, false));
        Assert.False(mesh.IsRead);
        Assert.Empty(mesh.Vertices);
    }

    [Fact]
    public void ReadSelectedLoadsEveryScannedElement()
    {
        Sample(true).Write(_path);
        var data = new VesperData();
        data.Scan(_path);
        // ReadSelected reads every scanned element's chunk, children included.
        data.ReadSelected();

        var site = (VesperContainerCivil3DSite)data.Elements[0];
        Assert.Equal("Site A", site.Name);
        var mesh = (VesperTriangleMesh)site.Elements[0];
        Assert.Equal(4.0, mesh.Vertices[3].Z);
        Assert.Equal(new[] { 3, 2, 1, 3 }, new[] { mesh.Faces[1].IndexA, mesh.Faces[1].IndexB, mesh.Faces[1].IndexC, mesh.Faces[1].MaterialId });

        var knot = ((VesperShape)data.Elements[1]).Splines.Single().Knots.Single();
        Assert.Equal(101.5, knot.Points[0].X);

        var point = ((VesperCivil3DPointGroup)data.Elements[2]).Points.Single();
        Assert.Equal(new[] { 10.25, 20.5, 30.75, 0.5 }, point.Point);

        var network = (VesperCivil3DPipeNetwork)data.Elements[3];
        Assert.Equal(6.0, network.Pipes.Single().EndPoint.Z);
        Assert.Equal(1.5, network.Structures.Single().SumpDepth);
        Assert.True(data.Elements.All(e => e.IsRead));
    }

    [Fact]
    public void SinglePrecisionUsesFourBytePositionsAndFloats()
    {
        var data = Sample(false);
        var group = (VesperCivil3DPointGroup)data.Elements[2];
        // 1234567.891 has more digits than a float holds, so it comes back as its float rounding.
        group.Points.Add(new VesperCivil3DPoint(1234567.891, 0, 0, 0, "P2", "", 8));
        data.Write(_path);

        using (var br = new BinaryReader(File.OpenRead(_path))) {
            // After the signature and version, the flag is 0 and the index position takes four
            // bytes, so the first element starts at 20, not 24.
            br.ReadBytes(12);
            Assert.Equal(0, br.ReadInt32());
            Assert.Equal((int)data.IndexPosition, br.ReadInt32());
            Assert.Equal(data.Elements[0].FilePosition, br.BaseStream.Position);
        }

        var read = new VesperData();
        read.Scan(_path);
        read.ReadSelected();
        Assert.False(read.DoublePrecision);
        var points = ((VesperCivil3DPointGroup)read.Elements[2]).Points;
        Assert.Equal((double)(float)1234567.891, points[1].Point[0]);
        Assert.Equal(4, ((VesperTriangleMesh)read.Elements[0].Elements[0]).Vertices.Count);
    }

    [Fact]
    public void UnknownIndexTypeBecomesAnUndefinedElementThatKeepsItsChildren()
    {
        var data = new VesperData();
        var shift = new VesperInfoSceneShift(2500123.75, 5600.5);
        shift.AddElement(new VesperInfoCivil3DSource("road.dwg", "c:\\work", "13.0"));
        data.Elements.Add(shift);
        data.Write(_path);

        // Rename the type in the index to one the reader does not know.
        var bytes = File.ReadAllBytes(_path);
        // Single fails unless the name occurs exactly once. Changing its last letter to X gives a
        // type the reader does not know.
        var name = Encoding.ASCII.GetBytes("InfoSceneShift");
        int at = Enumerable.Range(0, bytes.Length - name.Length).Single(i => bytes.Skip(i).Take(name.Length).SequenceEqual(name));
        bytes[at + name.Length - 1] = (byte)'X';
        File.WriteAllBytes(_path, bytes);

        var read = new VesperData();
        read.Scan(_path);
        read.ReadSelected();
        // The unknown entry becomes VesperUndefinedElement, and its known child is still read with
        // its fields.
        var undefined = Assert.IsType<VesperUndefinedElement>(Assert.Single(read.Elements));
        var source = Assert.IsType<VesperInfoCivil3DSource>(Assert.Single(undefined.Elements));
        Assert.Equal("road.dwg", source.DrawingFileName);
        Assert.Equal("13.0", source.ApplicationVersion);
    }

    [Fact]
    public void FormatErrorsRaiseVesperExceptions()
    {
        File.WriteAllText(_path, "NOTVESPERFILE-----------");
        // A wrong signature gives three nested VesperExceptions (reading, reading the header, bad
        // header), and the outer one has reason FileIO.
        var bad = Assert.Throws<VesperException>(() => new VesperData().Scan(_path));
        Assert.Equal(VesperExceptionReason.FileIO, bad.Reason);
        Assert.Equal("ExceptionReading", bad.Message);
        Assert.Equal("ExceptionReadingHeader", bad.InnerException.Message);
        Assert.Equal("ExceptionBadHeader", bad.InnerException.InnerException.Message);

        var data = new VesperData();
        data.Elements.Add(new VesperCivil3DPointGroup("Group", "desc", "2B"));
        data.Write(_path);
        var read = new VesperData();
        // Scan runs on the whole file, so the index is already in memory when the file is cut.
        read.Scan(_path);
        // Cut the file inside the point group's chunk.
        var bytes = File.ReadAllBytes(_path);
        // The cut keeps the chunk's 8-byte length and 4 bytes of its body.
        File.WriteAllBytes(_path, bytes.Take((int)read.Elements[0].FilePosition + 12).ToArray());
        var cut = Assert.Throws<VesperException>(() => read.ReadSelected());
        Assert.Equal(VesperExceptionReason.FileIO, cut.Reason);
        var element = Assert.IsType<VesperException>(cut.InnerException);
        // The element's wrapper names its type and holds the EndOfStreamException, and the element
        // stays unread.
        Assert.Equal("ExceptionReadingElement Civil3DPointGroup", element.Message);
        Assert.IsType<EndOfStreamException>(element.InnerException);
        Assert.False(read.Elements[0].IsRead);
    }

    [Fact]
    public void BaselineClearedAndReadAgainHoldsOnlyTheNewHandles()
    {
        var baseline = new DumpCivil3DCorridorBaseline { AlignmentHandle = "4A" };
        baseline.AssemblyHandles.Add("5B");
        var stream = new MemoryStream();
        baseline.Write(new BinaryWriter(stream));

        var read = new DumpCivil3DCorridorBaseline();
        // Writing left the stream at its end, and the first Read leaves it past the data, so
        // Position goes back to 0 before each Read.
        stream.Position = 0;
        read.Read(new BinaryReader(stream));
        // Clear(true) between the two Reads leaves one "5B" rather than two.
        read.Clear(true);
        stream.Position = 0;
        read.Read(new BinaryReader(stream));
        Assert.Equal(new[] { "5B" }, read.AssemblyHandles);
    }
}
