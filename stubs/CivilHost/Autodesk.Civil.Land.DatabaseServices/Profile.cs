// Stand-in for the civil add-on's profiles (Autodesk.Civil.Land.DatabaseServices.Profile): the
// elevations along an alignment, by points of vertical intersection joined by straight grades.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Civil.ApplicationServices;
using CivilHost;
using Entity = Autodesk.Civil.DatabaseServices.Entity;

namespace Autodesk.Civil.Land.DatabaseServices
{
    public enum ProfileType { EG = 0, FG = 2, OffsetProfile = 3, CurbReturnProfile = 4, DynamicOffsetProfile = 5 }

    public enum ProfileUpdateType { Static = 0, Dynamic = 1 }

    /// <summary>
    /// This stub's PVI holds only a station and an elevation, unlike the add-on's PVI, which also
    /// has grades and a vertical curve.
    /// </summary>
    [Serializable]
    public sealed class ProfilePVI
    {
        internal ProfilePVI(double station, double elevation) { Station = station; Elevation = elevation; }

        public double Station { get; set; }
        public double Elevation { get; set; }
    }

    /// <summary>The PVIs in station order.</summary>
    [Serializable]
    public sealed class ProfilePVICollection : IEnumerable
    {
        private readonly List<ProfilePVI> pvis = new List<ProfilePVI>();

        internal IList<ProfilePVI> Items { get { return pvis; } }

        public int Count { get { return pvis.Count; } }

        public ProfilePVI this[int index] { get { return pvis[index]; } }

        /// <summary>A PVI at a station that has one already moves that one.</summary>
        public ProfilePVI AddPVI(double station, double elevation)
        {
            ProfilePVI pvi = pvis.FirstOrDefault(p => Math.Abs(p.Station - station) < 1e-8);
            if (pvi != null)
            {
                pvi.Elevation = elevation;
                return pvi;
            }
            pvi = new ProfilePVI(station, elevation);
            pvis.Add(pvi);
            pvis.Sort((a, b) => a.Station.CompareTo(b.Station));
            return pvi;
        }

        public IEnumerator GetEnumerator() { return pvis.GetEnumerator(); }
    }

    [Serializable]
    public sealed partial class Profile : Entity
    {
        internal const string DxfName = "AECC_PROFILE";

        private readonly ProfilePVICollection pvis = new ProfilePVICollection();

        public ObjectId AlignmentId { get; internal set; }

        public ObjectId LabelSetId { get; set; }

        public ProfileType ProfileType { get; set; } = ProfileType.FG;

        public ProfileUpdateType UpdateMode { get; set; } = ProfileUpdateType.Static;

        public ProfilePVICollection PVIs { get { return pvis; } }

        public double StartingStation { get { return pvis.Count == 0 ? 0 : pvis[0].Station; } }

        public double EndingStation { get { return pvis.Count == 0 ? 0 : pvis[pvis.Count - 1].Station; } }

        /// <summary>A layout profile of the named alignment, with no PVIs yet.</summary>
        public static ObjectId CreateByLayout(string profileName, CivilDocument document, string alignmentName, string layerName, string styleName, string labelSetName)
        {
            Alignment alignment = Objects.All<Alignment>(document.Database).FirstOrDefault(a => a.Name == alignmentName);
            if (alignment == null)
                throw new ArgumentException("No alignment named " + alignmentName);
            return CreateByLayout(profileName, alignment.ObjectId, Objects.EnsureLayer(document.Database, layerName),
                document.Styles.ProfileStyles[styleName], document.Styles.LabelSetStyles.ProfileLabelSetStyles[labelSetName]);
        }

        internal static ObjectId CreateByLayout(string profileName, ObjectId alignmentId, string layer, ObjectId styleId, ObjectId labelSetId)
        {
            Profile profile = new Profile { Name = profileName, AlignmentId = alignmentId, StyleId = styleId, LabelSetId = labelSetId };
            profile.Layer = layer;
            return Objects.AddToModelSpace(alignmentId.Database, profile);
        }

        /// <summary>The elevation on the grade between the PVIs around the station.</summary>
        public double ElevationAt(double station)
        {
            // Elevations here are linear between neighboring PVIs, because this stub's PVIs have
            // no vertical curves; the add-on's profiles can have vertical curves at PVIs, which
            // bend the elevation near them. For example, PVIs (0, 10) and (100, 20) give 15 at
            // station 50 here.
            IList<ProfilePVI> items = pvis.Items;
            if (items.Count == 0 || station < items[0].Station - 1e-8 || station > items[items.Count - 1].Station + 1e-8)
                throw new PointNotOnEntityException("The station is not on the profile.");
            for (int i = 1; i < items.Count; i++)
                if (station <= items[i].Station)
                    return items[i - 1].Elevation + (items[i].Elevation - items[i - 1].Elevation) * (station - items[i - 1].Station) / (items[i].Station - items[i - 1].Station);
            return items[items.Count - 1].Elevation;
        }
    }
}
