/*
 * Holds the exported description of one subassembly (its style, code set, .NET or macro source,
 * layout-loop settings, and its roadway points, links and shapes) and moves it to and from a
 * binary stream. Write emits the element type name, then the base element data, then nine strings,
 * two booleans and a double, then three count-prefixed lists in the order links, points, shapes,
 * with each item writing itself. Read consumes the same layout in the same order, so any field
 * that is added or moved must be changed in both methods together. AsString renders a text dump
 * for inspection.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;

using Autodesk.AutoCAD.Interop;

using Autodesk.AECC.Interop.Land;

using QuadatorDbEnt           = Autodesk.AutoCAD.DatabaseServices;
using AecLand             = Autodesk.AECC.Interop.Land;

using ObreRel.Civil3D.Export.Resources;

namespace ObreRel.Civil3D.Export
{
    // This is the Sub Assembly of the Assembly.
    public class ExportSubAssembly : ExportElement
    {
        #region ExportElement
        /// <summary>
        /// Write puts this value's ToString text first on the stream, and Read reads that string
        /// back and discards it, so the caller must already know the element is a subassembly
        /// before calling Read.
        /// </summary>
        public override ExportElementType ElementType { get { return ExportElementType.C3DSubAssembly; } }
        #endregion

        public String CodeSetStyleName { get; set; }
        public String ContentLocation { get; set; }
        public Boolean DefaultLoopInLayoutMode { get; set; }
        public Double DefaultLoopOffsetInLayoutMode { get; set; }
        public String DotNetAssemblyName { get; set; }
        public String DotNetClassName { get; set; }
        public String GeometryGenerateMode { get; set; }
        public String MacroName { get; set; }
        public String MacroProject { get; set; }
        public String Material { get; set; }
        public String StyleName { get; set; }
        public Boolean UseEmbeddedProject { get; set; }

        /// <summary>
        /// The three lists are created once with the object and are only exposed through getters.
        /// Callers fill them by adding to the returned list, and Read appends to them rather than
        /// replacing them.
        /// </summary>
        public List<ExportRoadwayPoint> RoadwayPoints { get { return this.roadwayPoints; } }
        readonly List<ExportRoadwayPoint> roadwayPoints = new List<ExportRoadwayPoint>();

        public List<ExportRoadwayLink> RoadwayLinks { get { return this.roadwayLinks; } }
        readonly List<ExportRoadwayLink> roadwayLinks = new List<ExportRoadwayLink>();

        public List<ExportRoadwayShape> RoadwayShapes { get { return this.roadwayShapes; } }
        readonly List<ExportRoadwayShape> roadwayShapes = new List<ExportRoadwayShape>();

        // convenience method.
        public String EitherClassOrMacroName
        {
            get
            {
                // The .NET class name is preferred. The macro name is used only when the class
                // name is null or empty, and an empty string is returned when both are.
                if (!String.IsNullOrEmpty(this.DotNetClassName))
                    return this.DotNetClassName;
                else if (!String.IsNullOrEmpty(this.MacroName))
                    return this.MacroName;
                else
                    return String.Empty;
            }
        }

        // convenience method
        public String EitherBareClassOrMacroName
        {
            get
            {
                String result = String.Empty;

                // The name is chosen the same way as in EitherClassOrMacroName, and the case where
                // both names are empty returns before any splitting.
                if (!String.IsNullOrEmpty(this.DotNetClassName))
                    result = this.DotNetClassName;
                else if (!String.IsNullOrEmpty(this.MacroName))
                    result = this.MacroName;
                else
                    return result;

                // Only the text after the last dot is kept, so a qualified name such as
                // "Ns.Lanes.BasicLane" yields "BasicLane", while a name with no dot comes back
                // whole.
                String[] parts = result.Split('.');
                if (parts.Length == 0)
                    return result;

                return parts[parts.Length - 1];
            }
        }

        public override void Write(BinaryWriter bw)
        {
            WriteBinString(bw, this.ElementType.ToString());
            WriteElementData(bw);

            // StyleName is written before Material, unlike the property declaration order above,
            // and Read relies on exactly this sequence.
            WriteBinString(bw, this.CodeSetStyleName);
            WriteBinString(bw, this.ContentLocation);
            WriteBinString(bw, this.DotNetAssemblyName);
            WriteBinString(bw, this.DotNetClassName);
            WriteBinString(bw, this.GeometryGenerateMode);
            WriteBinString(bw, this.MacroName);
            WriteBinString(bw, this.MacroProject);
            WriteBinString(bw, this.StyleName);
            WriteBinString(bw, this.Material);

            // The fixed-width fields follow the strings: BinaryWriter encodes each Boolean as one
            // byte and the Double as eight bytes.
            bw.Write(this.UseEmbeddedProject);
            bw.Write(this.DefaultLoopInLayoutMode);
            bw.Write(this.DefaultLoopOffsetInLayoutMode);

            // Each list is prefixed by its Int32 count so that Read knows how many items to
            // construct. An empty list writes just a zero.
            bw.Write(this.roadwayLinks.Count);
			for (int i1 = 0; i1 < this.roadwayLinks.Count; i1++)
            {
                this.roadwayLinks[i1].Write(bw);
            }

			bw.Write(this.roadwayPoints.Count);
			for (int i2 = 0; i2 < this.roadwayPoints.Count; i2++)
            {
                this.roadwayPoints[i2].Write(bw);
            }

			bw.Write(this.roadwayShapes.Count);
			for (int i3 = 0; i3 < this.roadwayShapes.Count; i3++)
            {
                this.roadwayShapes[i3].Write(bw);
            }
        }

        public override void Read(BinaryReader br)
        {
            ReadBinString(br); // skip element type
            ReadElementData(br);

            // Strings are read in the order Write emitted them. Swapping two of these lines would
            // put values into the wrong properties without any error.
            this.CodeSetStyleName = ReadBinString(br);
            this.ContentLocation = ReadBinString(br);
            this.DotNetAssemblyName = ReadBinString(br);
            this.DotNetClassName = ReadBinString(br);
            this.GeometryGenerateMode = ReadBinString(br);
            this.MacroName = ReadBinString(br);
            this.MacroProject = ReadBinString(br);
            this.StyleName = ReadBinString(br);
            this.Material = ReadBinString(br);

            this.UseEmbeddedProject = br.ReadBoolean();
            this.DefaultLoopInLayoutMode = br.ReadBoolean();
            this.DefaultLoopOffsetInLayoutMode = br.ReadDouble();

            Int32 count;
            // Each count decides how many new items are built and read. Because items are
            // appended, reading into a fresh instance leaves exactly the stored links, points and
            // shapes in their stored order.
            count = br.ReadInt32();
            for (Int32 i = 0; i < count; i++)
            {
                ExportRoadwayLink roadwayLink = new ExportRoadwayLink();
                roadwayLink.Read(br);
                this.roadwayLinks.Add(roadwayLink);
            }

            count = br.ReadInt32();
            for (Int32 i = 0; i < count; i++)
            {
                ExportRoadwayPoint roadwayPoint = new ExportRoadwayPoint();
                roadwayPoint.Read(br);
                this.roadwayPoints.Add(roadwayPoint);
            }

            count = br.ReadInt32();
            for (Int32 i = 0; i < count; i++)
            {
                ExportRoadwayShape roadwayShape = new ExportRoadwayShape();
                roadwayShape.Read(br);
                this.roadwayShapes.Add(roadwayShape);
            }
        }

        public override string AsString()
        {
            StringBuilder sb = new StringBuilder();

            // The base element text comes first, followed by one aligned label-value line per
            // property.
            sb.Append(base.AsString());
            // The Assembly and Style Name lines are fixed text, and no value from this object is
            // printed for them.
            sb.Append("Assembly                           : (present in IAecc but not Export)\n");
            sb.AppendFormat("Name                               : {0}\n", this.Name);
            sb.AppendFormat("Code Set Style Name                : {0}\n", this.CodeSetStyleName);
            sb.Append("Style Name                         : (currently not being extracted because of exception issues)\n");
            sb.AppendFormat("Default Loop In Layout Mode        : {0}\n", this.DefaultLoopInLayoutMode);
            sb.AppendFormat("Default Loop Offset In Layout Mode : {0}\n", this.DefaultLoopOffsetInLayoutMode);
            sb.AppendFormat("Use Embedded Project               : {0}\n", this.UseEmbeddedProject);
            sb.AppendFormat("Geometry Generate Mode             : {0}\n", this.GeometryGenerateMode);
            sb.AppendFormat("Content Location                   : {0}\n", this.ContentLocation);
            sb.AppendFormat("Dot Net Assembly Name              : {0}\n", this.DotNetAssemblyName);
            sb.AppendFormat("Dot Net Class Name                 : {0}\n", this.DotNetClassName);
            sb.AppendFormat("Macro Name                         : {0}\n", this.MacroName);
            sb.AppendFormat("Macro Project                      : {0}\n", this.MacroProject);
            sb.AppendFormat("Material                           : {0}\n", this.Material);
            sb.AppendFormat("Roadway Points Count               : {0}\n", this.roadwayPoints.Count);
            sb.AppendFormat("Roadway Links Count                : {0}\n", this.roadwayLinks.Count);
            sb.AppendFormat("Roadway Shapes Count               : {0}\n", this.roadwayShapes.Count);

            // Only the roadway points are expanded item by item, each under its zero-based index.
            // Links and shapes appear only as counts above.
            sb.Append("\n--- Roadway Points ---\n");
            for (Int32 i = 0; i < this.roadwayPoints.Count; i++)
            {
                sb.AppendFormat("[{0}]\n", i);
                sb.Append(this.roadwayPoints[i].AsString());
            }

            return sb.ToString();
        }
    }
}
