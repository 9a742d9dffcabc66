// Stand-in for the map add-on's native engine: the labels of the current map at a point of the screen.
// The stand-in draws each label of a visible layer (its layer definition's Label: the Text expression, a
// property name or a quoted literal, the height SizeY in its Unit and SizeContext) at the centre of the
// geometry of each feature its filter selects, level, on the drawing's view (CadHost's display of a fixed size).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using CadHost.Native;
using OSGeo.MapGuide;

namespace MapHost
{
    /// <summary>A label found at a point: its text, place, height, rotation and kind (0: a layer's label).</summary>
    internal sealed class EngineLabel
    {
        public string Text;
        public double X, Y, Height, Rotation;
        public short Type;
    }

    public static partial class NativeBridge
    {
        [NativeEntry("CSharp_AcMapMap_GetFeatureLabelFromPointInternal")]
        private static IntPtr GetFeatureLabelsFromPoint(int screenX, int screenY)
        {
            var document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument;
            ViewTableRecord view = document.Editor.GetCurrentView();
            System.Drawing.Size display = document.GraphicsManager.DisplaySize;
            double perPixel = view.Height / display.Height;
            double x = view.CenterPoint.X + (screenX - display.Width / 2.0) * perPixel;
            double y = view.CenterPoint.Y - (screenY - display.Height / 2.0) * perPixel;
            var labels = new List<EngineLabel>();
            foreach (MgLayerBase layer in CurrentMap.Layers)
            {
                MgLayerBase engineLayer = Layer(MgDisposable.getCPtr(layer));
                if (engineLayer.GetLayerDefinition() == null || !StateOf(engineLayer).Visible)
                    continue;
                XElement label = XDocument.Parse(ResourceService.GetResourceContent(engineLayer.GetLayerDefinition()).ToString())
                    .Descendants().FirstOrDefault(e => e.Name.LocalName == "Label" && e.Elements().Any(t => t.Name.LocalName == "Text"));
                if (label != null)
                    labels.AddRange(LabelsAt(engineLayer, label, x, y, perPixel, MetersPerUnit(CurrentMap.Project)));
            }
            return Handle(labels, Platform + "Internal.AcMapLabelInfoCollection");
        }

        private static IEnumerable<EngineLabel> LabelsAt(MgLayerBase layer, XElement label, double x, double y, double perPixel, double metresPerUnit)
        {
            Func<string, string> value = name => (string)label.Elements().FirstOrDefault(e => e.Name.LocalName == name);
            string expression = value("Text").Trim();
            // The height in its unit, on the screen (device units) or on the ground (mapping units, in
            // the drawing's units).
            double height = double.Parse(value("SizeY") ?? "0.3", CultureInfo.InvariantCulture);
            double[] metres = { 0.0254 / 72, 0.0254, 0.001, 0.01, 1, 0.3048, 1000 };
            int unit = Array.IndexOf(new[] { "Points", "Inches", "Millimeters", "Centimeters", "Meters", "Feet", "Kilometers" }, value("Unit") ?? "Points");
            height *= metres[Math.Max(0, unit)];
            height *= value("SizeContext") != "MappingUnits" ? 96 / 0.0254 * perPixel : 1 / metresPerUnit;
            MgFeatureReader reader = SelectShown(layer);
            string geometry = reader.GetClassDefinition().GetDefaultGeometryPropertyName();
            var agf = new MgAgfReaderWriter();
            var found = new List<EngineLabel>();
            try
            {
                while (!string.IsNullOrEmpty(geometry) && reader.ReadNext())
                {
                    if (reader.IsNull(geometry)) continue;
                    MgEnvelope extent = agf.Read(reader.GetGeometry(geometry)).Envelope();
                    string text = expression.StartsWith("'") ? expression.Trim('\'') : reader.IsNull(expression) ? "" : Text(reader, expression);
                    double centreX = (extent.LowerLeft.X + extent.UpperRight.X) / 2, centreY = (extent.LowerLeft.Y + extent.UpperRight.Y) / 2;
                    // A label's box: its height, and the width of its characters (0.6 of the height each).
                    if (Math.Abs(x - centreX) <= text.Length * height * 0.3 && Math.Abs(y - centreY) <= height / 2)
                        found.Add(new EngineLabel { Text = text, X = centreX, Y = centreY, Height = height });
                }
            }
            finally
            {
                reader.Close();
            }
            return found;
        }

        private static string Text(MgFeatureReader reader, string property)
        {
            switch (reader.GetPropertyType(property))
            {
                case MgPropertyType.String: return reader.GetString(property);
                case MgPropertyType.Int32: return reader.GetInt32(property).ToString(CultureInfo.InvariantCulture);
                case MgPropertyType.Int64: return reader.GetInt64(property).ToString(CultureInfo.InvariantCulture);
                case MgPropertyType.Double: return reader.GetDouble(property).ToString(CultureInfo.InvariantCulture);
                default: return "";
            }
        }

        [NativeEntry("CSharp_AcMapLabelInfoCollection_GetCount")]
        private static int LabelsGetCount(IntPtr handle) { return Target<List<EngineLabel>>(handle).Count; }

        [NativeEntry("CSharp_AcMapLabelInfoCollection_GetItem")]
        private static IntPtr LabelsGetItem(IntPtr handle, int index) { return Handle(Target<List<EngineLabel>>(handle)[index], Platform + "Internal.AcMapLabelInfo"); }

        [NativeEntry("CSharp_AcMapLabelInfo_GetText")]
        private static IntPtr LabelGetText(IntPtr handle) { return NativeEntries.String(Target<EngineLabel>(handle).Text); }

        [NativeEntry("CSharp_AcMapLabelInfo_GetX")]
        private static double LabelGetX(IntPtr handle) { return Target<EngineLabel>(handle).X; }

        [NativeEntry("CSharp_AcMapLabelInfo_GetY")]
        private static double LabelGetY(IntPtr handle) { return Target<EngineLabel>(handle).Y; }

        [NativeEntry("CSharp_AcMapLabelInfo_GetTextHeight")]
        private static double LabelGetTextHeight(IntPtr handle) { return Target<EngineLabel>(handle).Height; }

        [NativeEntry("CSharp_AcMapLabelInfo_GetRotation")]
        private static double LabelGetRotation(IntPtr handle) { return Target<EngineLabel>(handle).Rotation; }

        [NativeEntry("CSharp_AcMapLabelInfo_GetTextType")]
        private static short LabelGetTextType(IntPtr handle) { return Target<EngineLabel>(handle).Type; }
    }
}
