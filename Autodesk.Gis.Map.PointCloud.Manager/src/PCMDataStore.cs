/*
 * Saves and loads manager rows as XML under a PCMData root, with one child element per kind
 * ("PointCloud" or "GridSurface") holding a Datum element per row. Save and Load map the shared
 * datum fields to attributes and child elements, and grid surface rows add a Grid element. Each
 * write reloads the file, replaces only its own kind and saves, so writing one kind keeps the
 * other. A missing file or kind reads as an empty list.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Autodesk.AutoCAD.Utilities.PointCloud;

namespace Autodesk.Gis.Map.PointCloud.Manager
{
    /// <summary>
    /// Keeps the rows of the point-cloud and surface managers between sessions, in an XML file
    /// in the user's application data folder.
    /// </summary>
    public class PCMDataStore
    {
        /// <summary>The store's file.</summary>
        public static string StoreFile
        {
            // The path is built anew on each read, from the current user's application data
            // folder.
            get
            {
                return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Autodesk", "Map", "PointCloudManager.xml");
            }
        }

        public List<PointCloud_Datum> ReadPointCloudData()
        {
            // Each Datum element becomes a new PointCloud_Datum filled in by Load.
            return Read("PointCloud").Select(e => Load(e, new PointCloud_Datum())).ToList();
        }

        public List<GridSurface_Datum> ReadGridSurfaceData()
        {
            return Read("GridSurface").Select(e =>
            {
                var datum = Load(e, new GridSurface_Datum());
                // Without a Grid element, GridParams stays null. With one, every attribute must be
                // present, because the non-nullable explicit casts of a missing XAttribute throw.
                XElement g = e.Element("Grid");
                if (g != null)
                {
                    datum.GridParams = new GridCreateParams
                    {
                        Type = (FileType)(int)g.Attribute("Type"),
                        CellSize = (double)g.Attribute("CellSize"),
                        SearchRadius = (double)g.Attribute("SearchRadius"),
                        Units = (CellUnits)(int)g.Attribute("Units"),
                        Interpolation = (InterpolationMethod)(int)g.Attribute("Interpolation"),
                        FillGaps = (bool)g.Attribute("FillGaps"),
                    };
                }
                return datum;
            }).ToList();
        }

        public bool WritePointCloudData(List<PointCloud_Datum> data)
        {
            return Write("PointCloud", data.Select(d => Save(d)));
        }

        public bool WriteGridSurfaceData(List<GridSurface_Datum> data)
        {
            return Write("GridSurface", data.Select(d =>
            {
                XElement e = Save(d);
                // GridParams must be set on every row written, since its fields are read here
                // without a null check.
                GridCreateParams p = d.GridParams;
                // Enums are stored as their int values, matching the int casts in
                // ReadGridSurfaceData.
                e.Add(new XElement("Grid", new XAttribute("Type", (int)p.Type), new XAttribute("CellSize", p.CellSize),
                    new XAttribute("SearchRadius", p.SearchRadius), new XAttribute("Units", (int)p.Units),
                    new XAttribute("Interpolation", (int)p.Interpolation), new XAttribute("FillGaps", p.FillGaps)));
                return e;
            }));
        }

        private static IEnumerable<XElement> Read(string kind)
        {
            if (!File.Exists(StoreFile)) return Enumerable.Empty<XElement>();
            // Only the first element of the kind under the root is read.
            XElement list = XDocument.Load(StoreFile).Root.Element(kind);
            return list == null ? Enumerable.Empty<XElement>() : list.Elements("Datum");
        }

        /// <summary>Replaces one kind's rows and keeps the other's.</summary>
        private static bool Write(string kind, IEnumerable<XElement> rows)
        {
            XDocument doc = File.Exists(StoreFile) ? XDocument.Load(StoreFile) : new XDocument(new XElement("PCMData"));
            // Every element of this kind is removed before the new one is added, so repeated
            // writes do not leave duplicate lists.
            doc.Root.Elements(kind).Remove();
            doc.Root.Add(new XElement(kind, rows));
            // The folder is created before the first save, when it does not yet exist.
            Directory.CreateDirectory(Path.GetDirectoryName(StoreFile));
            doc.Save(StoreFile);
            // The result is true whenever no exception occurred; load, directory and save errors
            // propagate to the caller.
            return true;
        }

        private static XElement Save(PointCloud_Datum d)
        {
            // Null names are stored as empty strings, so they load back as "" rather than null.
            var e = new XElement("Datum",
                new XAttribute("Group", d.GroupName ?? ""),
                new XAttribute("Output", d.OutputFile ?? ""),
                new XAttribute("EPSG", d.EPSGCode));
            // A creation time is written only when it holds a DateTime. The "o" format keeps its
            // Kind, which Load restores with RoundtripKind.
            if (d.CreationTime is DateTime)
                e.Add(new XAttribute("Created", ((DateTime)d.CreationTime).ToString("o", CultureInfo.InvariantCulture)));
            // Sources are written in index order and appended back in document order by Load, so
            // their order survives a round trip.
            for (int i = 0; i < d.SourceFileCount(); i++)
                e.Add(new XElement("Source", d.get_SourceFile(i)));
            if (d.Filter != null)
                foreach (SelectionDef def in d.Filter)
                    e.Add(new XElement("Filter", def.Save()));
            return e;
        }

        private static T Load<T>(XElement e, T d) where T : PointCloud_Datum
        {
            d.GroupName = (string)e.Attribute("Group");
            d.OutputFile = (string)e.Attribute("Output");
            // EPSG is read as an int and narrowed to ushort; a missing EPSG attribute throws.
            d.EPSGCode = (ushort)(int)e.Attribute("EPSG");
            XAttribute created = e.Attribute("Created");
            if (created != null)
                d.CreationTime = DateTime.Parse(created.Value, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind);
            foreach (XElement s in e.Elements("Source"))
                d.AppendSourceFile(s.Value);
            List<SelectionDef> filter = e.Elements("Filter").Select(f => SelectionDef.Load(f.Value)).ToList();
            // An empty filter list is not assigned, so a row with no Filter elements loads with
            // Filter left null.
            if (filter.Count > 0) d.Filter = filter;
            return d;
        }
    }
}
