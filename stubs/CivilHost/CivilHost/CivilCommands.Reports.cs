// Stand-in for the civil add-on's commands that add a breakline to a surface (the surface, the
// breakline's name, then points x,y,z until an empty line) and make an existing-ground profile of
// an alignment from a surface (the alignment, the surface, the profile's name): its PVIs are where
// the alignment's tangents enter, cross the surface's triangle edges and leave it.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Civil.ApplicationServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Autodesk.Civil.Land.DatabaseServices;

namespace CivilHost
{
    public sealed partial class CivilCommands
    {
        [CommandMethod("CIVILHOST", "ADDBREAKLINE", CommandFlags.Modal)]
        public void BreaklineCommand()
        {
            TinSurface surface = Objects.Get<TinSurface>(AskObject<TinSurface>("Surface (handle): "));
            string name = Ask("Breakline name: ");
            if (name != null)
                surface.AddBreakline(name, AskNumbers("Point x,y,z: ").Select(p => new Point3d(p[0], p[1], p[2])));
        }

        [CommandMethod("CIVILHOST", "CREATEPROFILEFROMSURFACE", CommandFlags.Modal)]
        public void SurfaceProfileCommand()
        {
            ObjectId alignmentId = AskObject<Alignment>("Alignment: ");
            ObjectId surfaceId = AskObject<TinSurface>("Surface: ");
            string name = Ask("Profile name: ");
            if (name == null)
                return;
            Alignment alignment = Objects.Get<Alignment>(alignmentId);
            TinSurface surface = Objects.Get<TinSurface>(surfaceId);
            SortedDictionary<double, double> pvis = new SortedDictionary<double, double>();
            double station = alignment.StartingStation;
            foreach (Alignment.Part part in alignment.Parts)
            {
                Point3d start = new Point3d(part.Segment.Start.X, part.Segment.Start.Y, 0);
                foreach (Point3d p in surface.SampleElevations(start, new Point3d(part.Segment.End.X, part.Segment.End.Y, 0)).ToArray())
                    pvis[Math.Round(station + start.DistanceTo(new Point3d(p.X, p.Y, 0)), 9)] = p.Z;
                station += part.Segment.Length;
            }
            CivilDocument document = CivilDocument.GetCivilDocument(Document.Database);
            ObjectId id = Profile.CreateByLayout(name, alignmentId, alignment.Layer, document.Styles.ProfileStyles["Standard"],
                document.Styles.LabelSetStyles.ProfileLabelSetStyles["Standard"]);
            Profile profile = Objects.Get<Profile>(id);
            profile.ProfileType = ProfileType.EG;
            profile.SurfaceId = surfaceId;
            foreach (KeyValuePair<double, double> pvi in pvis)
                profile.PVIs.AddPVI(pvi.Key, pvi.Value);
            Show("Profile", id);
        }
    }
}
