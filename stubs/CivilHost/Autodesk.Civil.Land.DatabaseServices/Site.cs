// Stand-in for the civil add-on's sites (Autodesk.Civil.Land.DatabaseServices.Site): a named group
// of alignments and feature lines.
using System;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Civil.ApplicationServices;
using CivilHost;

namespace Autodesk.Civil.Land.DatabaseServices
{
    [Serializable]
    public sealed class Site : Autodesk.Civil.DatabaseServices.Entity
    {
        public static ObjectId Create(CivilDocument document, string name)
        {
            return document.Database.AddObject(new Site { Name = name });
        }

        public ObjectIdCollection GetAlignmentIds() { return Objects.Ids<Alignment>(Database, a => a.SiteId == ObjectId); }

        public ObjectIdCollection GetFeaturelineIds() { return Objects.Ids<FeatureLine>(Database, f => f.SiteId == ObjectId); }
    }
}
