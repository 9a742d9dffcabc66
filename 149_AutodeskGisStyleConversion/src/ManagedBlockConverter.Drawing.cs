using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.Gis.ObjectModels.SymbolDefinition;

namespace Autodesk.Gis.StyleConversion {
	// The native converter and drawing the wrapper's pointers name; their other halves (Init, the
	// block list, the conversion) are written below over the drawing the converter opens.
	internal struct BlockConverter { }
	internal struct AcDbDatabase { }
	internal struct AcDbHostApplicationServices { }

	/// <summary>
	/// Turns the blocks of a drawing file into simple symbol definitions: each curve of a block
	/// becomes a path, each single-line text a text element, scaled to fit the size asked for (mm)
	/// with the block's base point as the symbol's origin.
	/// </summary>
	public partial class ManagedBlockConverter {
		private readonly string m_dwg;
		private Database m_drawing;

		public ManagedBlockConverter(string dwg) {
			this.m_dwg = dwg;
			this.InitConverter();
			Database drawing = new Database(false, true);
			drawing.ReadDwgFile(dwg, FileShare.Read, true, null);
			this.m_drawing = drawing;
		}

		/// <summary>Releases the drawing that is open, leaving the converter as it starts.</summary>
		private void Init() {
			if (this.m_drawing != null)
				this.m_drawing.Dispose();
			this.m_drawing = null;
		}

		/// <summary>Adds the names of the drawing's blocks (not layouts or anonymous blocks); false when there are none.</summary>
		public bool GetBlockNames(List<string> names) {
			int count = names.Count;
			using (Transaction trans = this.m_drawing.TransactionManager.StartTransaction()) {
				BlockTable table = (BlockTable)trans.GetObject(this.m_drawing.BlockTableId, OpenMode.ForRead);
				foreach (ObjectId id in table) {
					string name = ((BlockTableRecord)trans.GetObject(id, OpenMode.ForRead)).Name;
					if (!name.StartsWith("*"))
						names.Add(name);
				}
			}
			return names.Count > count;
		}

		/// <summary>
		/// The symbol of one block, fitted into width x height (mm, keeping its proportions); the
		/// size it takes is written back. A block without curves or texts gives an empty symbol.
		/// </summary>
		public SymbolDefinitionBase Convert(string blockName, ref double width, ref double height) {
			var paths = new List<Point3d[]>();
			var texts = new List<DBText>();
			using (Transaction trans = this.m_drawing.TransactionManager.StartTransaction()) {
				BlockTable table = (BlockTable)trans.GetObject(this.m_drawing.BlockTableId, OpenMode.ForRead);
				BlockTableRecord block = (BlockTableRecord)trans.GetObject(table[blockName], OpenMode.ForRead);
				foreach (ObjectId id in block) {
					DBObject entity = trans.GetObject(id, OpenMode.ForRead);
					if (entity is Curve)
						paths.Add(Points((Curve)entity));
					else if (entity is DBText)
						texts.Add((DBText)entity);
				}
			}
			IEnumerable<Point3d> all = paths.SelectMany(p => p).Concat(texts.Select(t => t.Position));
			double extentX = all.Any() ? all.Max(p => Math.Abs(p.X)) : 0;
			double extentY = all.Any() ? all.Max(p => Math.Abs(p.Y)) : 0;
			double scale = Math.Min(extentX > 0 ? width / (2 * extentX) : double.MaxValue, extentY > 0 ? height / (2 * extentY) : double.MaxValue);
			if (scale == double.MaxValue)
				scale = 1;
			width = 2 * extentX * scale;
			height = 2 * extentY * scale;

			var graphics = new StringBuilder();
			foreach (Point3d[] path in paths) {
				string geometry = string.Join(" ", path.Select((p, i) => (i == 0 ? "M " : "L ") + Number(p.X * scale) + "," + Number(p.Y * scale)));
				graphics.Append("<Path><Geometry>" + geometry + "</Geometry><LineColor>ff000000</LineColor><LineWeight>0</LineWeight></Path>");
			}
			foreach (DBText text in texts)
				graphics.Append("<Text><Content>" + System.Security.SecurityElement.Escape(text.TextString) + "</Content><FontName>Arial</FontName>"
					+ "<Height>" + Number(text.Height * scale) + "</Height><Angle>" + Number(text.Rotation * 180 / Math.PI) + "</Angle>"
					+ "<PositionX>" + Number(text.Position.X * scale) + "</PositionX><PositionY>" + Number(text.Position.Y * scale) + "</PositionY></Text>");
			XmlDocument doc = new XmlDocument();
			doc.LoadXml("<SimpleSymbolDefinition><Name>" + System.Security.SecurityElement.Escape(blockName) + "</Name><Graphics>" + graphics
				+ "</Graphics><PointUsage><Angle>0</Angle></PointUsage></SimpleSymbolDefinition>");
			return new SimpleSymbolDefinition(doc.DocumentElement);
		}

		/// <summary>A line by its ends, other curves by 32 steps of their parameter.</summary>
		private static Point3d[] Points(Curve curve) {
			if (curve is Line)
				return new[] { curve.StartPoint, curve.EndPoint };
			const int steps = 32;
			return Enumerable.Range(0, steps + 1).Select(i => curve.GetPointAtParameter(curve.EndParam * i / steps)).ToArray();
		}

		private static string Number(double value) {
			return Math.Round(value, 4).ToString(CultureInfo.InvariantCulture);
		}
	}
}
