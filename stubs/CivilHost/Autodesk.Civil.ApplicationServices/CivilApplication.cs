// Stand-in for the civil add-on's application and document objects
// (Autodesk.Civil.ApplicationServices.CivilApplication, CivilDocument): a civil document is the
// civil view of one drawing of the CAD program stand-in.
using System.Runtime.CompilerServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Civil.DatabaseServices;
using Autodesk.Civil.DatabaseServices.Styles;
using Autodesk.Civil.Land.DatabaseServices;
using Autodesk.Civil.Settings;
using CivilHost;
using AcadApplication = Autodesk.AutoCAD.ApplicationServices.Application;

namespace Autodesk.Civil.ApplicationServices
{
    public static class CivilApplication
    {
        /// <summary>The civil document of the active drawing.</summary>
        public static CivilDocument ActiveDocument
        {
            get { return CivilDocument.GetCivilDocument(AcadApplication.DocumentManager.MdiActiveDocument.Database); }
        }
    }

    public sealed class CivilDocument
    {
        private static readonly ConditionalWeakTable<Database, CivilDocument> documents = new ConditionalWeakTable<Database, CivilDocument>();

        private CivilDocument(Database database)
        {
            Database = database;
            Settings = new SettingsRoot();
            Styles = new StylesRoot(database);
        }

        public static CivilDocument GetCivilDocument(Database database)
        {
            return documents.GetValue(database, d => new CivilDocument(d));
        }

        internal Database Database { get; private set; }

        public SettingsRoot Settings { get; private set; }

        public StylesRoot Styles { get; private set; }

        public ObjectIdCollection GetSiteIds() { return Objects.Ids<Site>(Database); }

        public ObjectIdCollection GetAlignmentIds() { return Objects.Ids<Alignment>(Database); }

        public ObjectIdCollection GetSitelessAlignmentIds() { return Objects.Ids<Alignment>(Database, a => a.SiteId.IsNull); }

        public ObjectIdCollection GetSurfaceIds() { return Objects.Ids<Surface>(Database); }

        public ObjectIdCollection GetIntersectionIds() { return Objects.Ids<Autodesk.Civil.Roadway.DatabaseServices.Intersection>(Database); }

        /// <summary>The ids of the drawing's COGO points.</summary>
        public ObjectIdCollection GetAllPointIds() { return Objects.Ids<PointEntity>(Database); }

        public CorridorCollection CorridorCollection { get { return new CorridorCollection(Database); } }

        /// <summary>The corridor section editor and the drive command are not part of the stand-in,
        /// so neither is ever active.</summary>
        public bool IsCorridorSectionViewActive { get { return false; } }

        public bool IsDriveActive { get { return false; } }
    }
}
