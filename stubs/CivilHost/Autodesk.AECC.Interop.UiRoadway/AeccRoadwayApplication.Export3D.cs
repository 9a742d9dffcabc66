// Stand-in for the civil add-on's roadway COM automation application and document
// (Autodesk.AECC.Interop.UiRoadway AeccRoadwayApplication, ProgId AeccXUiRoadway.AeccRoadwayApplication,
// and AeccRoadwayDocument): the active drawing with its corridors, their assemblies and subassemblies,
// and its roadway database.
using System.Linq;
using System.Runtime.InteropServices;
using Autodesk.AECC.Interop.Roadway;
using Autodesk.AECC.Interop.UiLand;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Civil.DatabaseServices;
using CivilHost;
using AcadApplication = Autodesk.AutoCAD.ApplicationServices.Application;

namespace Autodesk.AECC.Interop.UiRoadway
{
    [ProgId("AeccXUiRoadway.AeccRoadwayApplication")]
    public class AeccRoadwayApplication : AeccApplication
    {
        public new AeccRoadwayDocument ActiveDocument
        {
            get { return new AeccRoadwayDocument(this, AcadApplication.DocumentManager.MdiActiveDocument.Database); }
        }
    }

    public class AeccRoadwayDocument : AeccDocument
    {
        internal AeccRoadwayDocument(AeccApplication application, Database database) : base(application, database) { }

        public AeccCorridors Corridors { get { return Database.Corridors; } }

        public new AeccRoadwayDatabase Database { get { return new AeccRoadwayDatabase(base.Database.Database); } }

        /// <summary>The assembly of each corridor.</summary>
        public AeccItems<IAeccAssembly> Assemblies
        {
            get { return new AeccItems<IAeccAssembly>(Objects.All<Corridor>(base.Database.Database).Select(c => new AeccCorridor(c.ObjectId).Assembly)); }
        }

        public AeccItems<IAeccSubassembly> Subassemblies
        {
            get { return new AeccItems<IAeccSubassembly>(Objects.All<Corridor>(base.Database.Database).SelectMany(c => new AeccCorridor(c.ObjectId).Assembly.Subassemblies)); }
        }
    }
}
