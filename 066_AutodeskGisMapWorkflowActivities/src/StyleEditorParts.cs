// Pieces of the map add-on's style editor that the symbology step (ChangeGisLayerSymbology and its
// input editor) uses, written from their callers: the colour
// text of layer definitions (AARRGGBB hex) and back, the default mark and block symbols, the symbol
// picker dialog (mark shapes and the blocks of the active drawing), the line-style combo box, the
// transparency slider, and the symbol preview of the editor. The preview keeps the rule it shows;
// drawing it needs the add-on's style preview engine, which is not here.
using System;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Gis.ObjectModels.LayerDefinition;
using WpfControls = System.Windows.Controls;

namespace Autodesk.Spatial.Studio.UI
{
    public static class Conversion
    {
        /// <summary>A colour from its AARRGGBB hex text (RRGGBB is opaque).</summary>
        public static Color StringToColor(string text)
        {
            uint argb = uint.Parse(text.Trim(), NumberStyles.HexNumber, CultureInfo.InvariantCulture);
            if (text.Trim().Length <= 6)
                argb |= 0xFF000000;
            return Color.FromArgb(unchecked((int)argb));
        }

        public static string ColorToString(Color color)
        {
            return color.ToArgb().ToString("X8", CultureInfo.InvariantCulture);
        }
    }
}

namespace Autodesk.Spatial.Studio.UI.StyleEditor
{
    public static class StyleUIUtil
    {
        private static T Sized<T>(T symbol) where T : Symbol
        {
            symbol.Unit = LengthUnit.Centimeters;
            symbol.SizeContext = SizeContext.DeviceUnits;
            symbol.SizeX = "0.3";
            symbol.SizeY = "0.3";
            symbol.Rotation = "0";
            return symbol;
        }

        /// <summary>A mark of the shape, 0.3 cm in device units, red with a black edge.</summary>
        public static MarkSymbol CreateDefaultMarkSymbol(Shape shape)
        {
            MarkSymbol mark = Sized(new MarkSymbol());
            mark.Shape = shape;
            mark.Fill = new Fill { FillPattern = "Solid", ForegroundColor = Conversion.ColorToString(Color.Red), BackgroundColor = "FF000000" };
            mark.Edge = new Stroke { LineStyle = "Solid", Thickness = "0.0", Color = "FF000000", Unit = LengthUnit.Centimeters };
            return mark;
        }

        /// <summary>The block of the drawing as a symbol of the same size as the default mark.</summary>
        public static BlockSymbol CreateDefaultBlockSymbol(string drawingName, string blockName)
        {
            BlockSymbol block = Sized(new BlockSymbol());
            block.DrawingName = drawingName;
            block.BlockName = blockName;
            return block;
        }
    }

    /// <summary>Picks a symbol: one of the mark shapes, or a block of the active drawing.</summary>
    public class SymbolPicker : Form
    {
        private readonly ListBox list = new ListBox { Dock = DockStyle.Fill, Name = "listSymbols" };
        private string drawingName;

        public SymbolPicker()
        {
            Text = "Symbol";
            var ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
            Controls.Add(list);
            Controls.Add(ok);
            AcceptButton = ok;
        }

        /// <summary>Lists the mark shapes, then the drawing's blocks (not the spaces nor anonymous ones).</summary>
        public void GenerateSymbolList()
        {
            list.Items.Clear();
            foreach (Shape shape in Enum.GetValues(typeof(Shape)))
                list.Items.Add(shape);
            Database db = HostApplicationServices.WorkingDatabase;
            drawingName = db.Filename;
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                BlockTable blocks = (BlockTable)tr.GetObject(db.BlockTableId, OpenMode.ForRead);
                foreach (ObjectId id in blocks)
                {
                    BlockTableRecord block = (BlockTableRecord)tr.GetObject(id, OpenMode.ForRead);
                    if (!block.Name.StartsWith("*"))
                        list.Items.Add(block.Name);
                }
            }
            if (list.Items.Count > 0)
                list.SelectedIndex = 0;
        }

        public bool IsMarkSymbol { get { return list.SelectedItem is Shape; } }
        public Shape MarkSymbolShape { get { return IsMarkSymbol ? (Shape)list.SelectedItem : Shape.Square; } }
        public string DrawingName { get { return IsMarkSymbol ? null : drawingName; } }
        public string SymbolName { get { return IsMarkSymbol ? null : list.SelectedItem as string; } }
    }
}

namespace Autodesk.Gis.Map.Workflow.Activities
{
    /// <summary>The line styles of a stroke.</summary>
    public class LineStyleComboBox : WpfControls.ComboBox
    {
        public LineStyleComboBox()
        {
            foreach (string style in new[] { "Solid", "Dash", "Dot", "DashDot", "DashDotDot" })
                Items.Add(style);
            SelectedIndex = 0;
        }

        /// <summary>The chosen style; a style not listed yet is added.</summary>
        public string LineStyle
        {
            get { return (string)SelectedItem; }
            set
            {
                if (!Items.Contains(value))
                    Items.Add(value);
                SelectedItem = value;
            }
        }
    }

    /// <summary>The transparency of a fill, 0 (opaque) to 100 percent.</summary>
    public class TransparencySlider : WpfControls.Slider
    {
        public TransparencySlider()
        {
            Minimum = 0;
            Maximum = 100;
            IsSnapToTickEnabled = true;
            TickFrequency = 1;
            ValueChanged += delegate
            {
                if (TransparencyValueChanged != null)
                    TransparencyValueChanged(this, EventArgs.Empty);
            };
        }

        public event EventHandler TransparencyValueChanged;

        public double Transparency
        {
            get { return Value; }
            set { Value = value; }
        }
    }

    /// <summary>The preview of a rule's symbol in the symbology editor: it keeps the rule and tells
    /// when it changes.</summary>
    public class SymbolPreview : WpfControls.UserControl
    {
        private LayerDefinitionObject shown;

        public event EventHandler SymbolPreviewChanged;

        public bool ScaleToFit { get; set; }

        public LayerDefinitionObject Object
        {
            get { return shown; }
            set
            {
                if (shown == value)
                    return;
                shown = value;
                if (SymbolPreviewChanged != null)
                    SymbolPreviewChanged(this, EventArgs.Empty);
            }
        }
    }
}
