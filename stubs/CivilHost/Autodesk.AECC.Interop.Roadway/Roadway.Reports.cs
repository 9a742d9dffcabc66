// Stand-in for the civil add-on's COM automation of corridors (Autodesk.AECC.Interop.Roadway) as
// its reports read them, on the corridors of Roadway.Export3D.cs: the roadway database, the
// corridors and baselines as typed collections, the assembly applied at a station as a baseline's
// default property, and an applied assembly's points, links and shapes of one code. The
// stand-in's assemblies have no shapes.
using System.Collections.Generic;
using System.Linq;
using Autodesk.AECC.Interop.Land;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Civil.DatabaseServices;
using CivilHost;

namespace Autodesk.AECC.Interop.Roadway
{
    /// <summary>A drawing with its corridors, as the roadway automation gives it.</summary>
    public class AeccRoadwayDatabase : AeccDatabase
    {
        internal AeccRoadwayDatabase(Database database) : base(database) { }

        public AeccCorridors Corridors { get { return new AeccCorridors(Database); } }
    }

    public sealed class AeccCorridors : AeccItems<IAeccCorridor>
    {
        internal AeccCorridors(Database database) : base(Objects.All<Corridor>(database).Select(c => new AeccCorridor(c.ObjectId))) { }
    }

    public sealed class AeccBaselines : AeccItems<IAeccBaseline>
    {
        internal AeccBaselines(IEnumerable<IAeccBaseline> items) : base(items) { }
    }

    public partial interface IAeccBaseline
    {
        AeccAppliedAssembly this[double station] { get; }
    }

    public partial class AeccBaseline
    {
        /// <summary>The assembly applied at a station of the baseline.</summary>
        public AeccAppliedAssembly this[double station] { get { return new AeccAppliedAssembly(this, station); } }
    }

    public sealed partial class AeccAppliedAssembly
    {
        public AeccCalculatedPoints GetPointsByCode(string code) { return new AeccCalculatedPoints(Applied.SelectMany(a => a.Points).Where(p => p.CorridorCodes.Cast<string>().Contains(code))); }

        public AeccCalculatedLinks GetLinksByCode(string code) { return new AeccCalculatedLinks(Applied.SelectMany(a => a.Links).Where(l => l.CorridorCodes.Cast<string>().Contains(code))); }

        public AeccCalculatedShapes GetShapesByCode(string code) { return new AeccCalculatedShapes(new IAeccCalculatedShape[0]); }
    }

    /// <summary>A shape of an applied assembly; the stand-in's corridors make none.</summary>
    public sealed class AeccCalculatedShape : IAeccCalculatedShape
    {
        public AeccItems<string> CorridorCodes { get; } = new AeccItems<string>(new string[0]);

        public IAeccCalculatedLinks CalculatedLinks { get; } = new AeccCalculatedLinks(new IAeccCalculatedLink[0]);

        public double GetArea() { return 0; }
    }
}
