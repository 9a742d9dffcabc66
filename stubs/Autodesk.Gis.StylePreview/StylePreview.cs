// Stand-in for the map add-on's style preview engine (Autodesk.Gis.StylePreview), which draws a rule's or a
// symbol instance's stylization with the map server's renderer (not here). This one draws with
// System.Drawing: each simple symbol's paths (M, L, H, V, A and Z commands, an arc as a straight segment) in
// their line and fill colours, its texts (a content that is an expression shows the expression text), its
// images (inline content, else their frame), and a point rule's mark; %PARAMETER% values are taken from the
// instance's overrides, else the definition's defaults. Symbol units are millimetres, drawn at the dpi
// given, or scaled to fit the bitmap.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using Autodesk.Gis.ObjectModels.LayerDefinition;
using Autodesk.Gis.ObjectModels.SymbolDefinition;
using SymbolImage = Autodesk.Gis.ObjectModels.SymbolDefinition.Image;
using SymbolPath = Autodesk.Gis.ObjectModels.SymbolDefinition.Path;
using SymbolText = Autodesk.Gis.ObjectModels.SymbolDefinition.Text;

namespace Autodesk.Gis.StylePreview
{
    /// <summary>What the host hands the preview (the preview here asks it for nothing).</summary>
    public interface IStylePreviewContext
    {
    }

    /// <summary>Which symbol instances of a composite rule a preview shows (a label's graphics are texts only).</summary>
    public enum ShowSymbolsFor
    {
        /// <summary>
        /// CreateBitmap collects one Symbol per simple symbol definition. For a composite rule
        /// these are filtered by this enum: Symbols keeps the non-label symbols and Labels keeps
        /// the label symbols. A point rule's mark is turned into a one-path symbol by Mark. Draw
        /// unions the symbols' extents and shows the none text when there are none. Otherwise it
        /// starts at dpi/25.4 pixels per millimetre and, when fitting is requested or needed, uses
        /// the scale that fits the extent into the bitmap less 4 pixels instead. It then centres
        /// the extent and flips y before each symbol draws itself. Every string a Symbol reads
        /// passes through its %IDENTIFIER% substitution, and path geometry is parsed by Figures
        /// into polylines. For example, at 96 dpi the scale is about 3.78 pixels per millimetre.
        /// The default 5 mm square mark in a 32-pixel bitmap fits at 28/5 = 5.6, so it is drawn at
        /// 3.78 unless ScaleToFit is set.
        /// </summary>
        Both,
        Symbols,
        Labels
    }

    public class StylePreview
    {
        private readonly IStylePreviewContext _context;
        private readonly string _noneText;
        private readonly string _expressionText;
        private readonly int _dpi;
        private bool _scaleToFit;

        public StylePreview(IStylePreviewContext context, string noneText, string expressionText)
            : this(context, noneText, expressionText, 96)
        {
        }

        public StylePreview(IStylePreviewContext context, string noneText, string expressionText, int dpi)
        {
            _context = context;
            _noneText = noneText ?? "";
            _expressionText = expressionText ?? "";
            _dpi = dpi > 0 ? dpi : 96;
        }

        /// <summary>Whether symbols are scaled to fill the bitmap (else only those too large are shrunk).</summary>
        public void ScaleToFit(bool scaleToFit)
        {
            _scaleToFit = scaleToFit;
        }

        public Bitmap CreateBitmap(Rule rule, int width, int height, Color background)
        {
            return CreateBitmap(rule, width, height, background, ShowSymbolsFor.Both);
        }

        public Bitmap CreateBitmap(Rule rule, int width, int height, Color background, ShowSymbolsFor showWhat)
        {
            var symbols = new List<Symbol>();
            var composite = rule as CompositeRule;
            if (composite != null && composite.CompositeSymbolization != null)
                foreach (SymbolInstance instance in composite.CompositeSymbolization.SymbolInstances)
                    foreach (Symbol symbol in Symbols(instance))
                        if (showWhat == ShowSymbolsFor.Both || (showWhat == ShowSymbolsFor.Labels) == symbol.IsLabel)
                            symbols.Add(symbol);
            var point = rule as PointRule;
            if (point != null && point.PointSymbolization2D != null && point.PointSymbolization2D.Symbol is MarkSymbol)
                symbols.Add(Mark((MarkSymbol)point.PointSymbolization2D.Symbol));
            return Draw(symbols, width, height, background);
        }

        public Bitmap CreateBitmap(SymbolInstance instance, int width, int height, Color background)
        {
            return Draw(Symbols(instance).ToList(), width, height, background);
        }

        /// <summary>
        /// The extent of a symbol's graphics in symbol units, y upwards: Top is the larger y, so the
        /// rectangle's height is negative. False when it has no graphics.
        /// </summary>
        public bool GetSymbolExtents(SimpleSymbolDefinition symbolDefinition, ref RectangleF rect)
        {
            if (symbolDefinition == null)
                return false;
            RectangleF? extent = new Symbol(symbolDefinition, null).Extent();
            if (extent == null)
                return false;
            RectangleF e = extent.Value;
            rect = new RectangleF(e.Left, e.Bottom, e.Width, -e.Height);
            return true;
        }

        private static IEnumerable<Symbol> Symbols(SymbolInstance instance)
        {
            if (instance == null)
                yield break;
            if (instance.SimpleSymbolDefinition != null)
                yield return new Symbol(instance.SimpleSymbolDefinition, instance);
            if (instance.CompoundSymbolDefinition != null)
                foreach (SimpleSymbol simple in instance.CompoundSymbolDefinition.SimpleSymbols)
                    if (simple.SimpleSymbolDefinition != null)
                        yield return new Symbol(simple.SimpleSymbolDefinition, instance);
        }

        /// <summary>A mark symbol as a simple symbol of one path in its shape, size and colours.</summary>
        private static Symbol Mark(MarkSymbol mark)
        {
            double sx = Number(mark.SizeX, 5) / 2, sy = Number(mark.SizeY, 5) / 2;
            string geometry;
            switch (mark.Shape)
            {
                case Shape.Triangle: geometry = "M -1,-1 L 1,-1 L 0,1 Z"; break;
                case Shape.Cross: geometry = "M -1,0 L 1,0 M 0,-1 L 0,1"; break;
                case Shape.X: geometry = "M -1,-1 L 1,1 M -1,1 L 1,-1"; break;
                case Shape.Star: geometry = "M 0,1 L 0.3,0.3 L 1,0.3 L 0.4,-0.1 L 0.6,-1 L 0,-0.4 L -0.6,-1 L -0.4,-0.1 L -1,0.3 L -0.3,0.3 Z"; break;
                case Shape.Circle: geometry = "M -1,0 L -0.7,0.7 L 0,1 L 0.7,0.7 L 1,0 L 0.7,-0.7 L 0,-1 L -0.7,-0.7 Z"; break;
                default: geometry = "M -1,-1 L 1,-1 L 1,1 L -1,1 Z"; break;
            }
            geometry = Regex.Replace(geometry, @"(-?[0-9.]+),(-?[0-9.]+)", m =>
                (double.Parse(m.Groups[1].Value, CultureInfo.InvariantCulture) * sx).ToString(CultureInfo.InvariantCulture) + "," +
                (double.Parse(m.Groups[2].Value, CultureInfo.InvariantCulture) * sy).ToString(CultureInfo.InvariantCulture));
            var path = new SymbolPath { Geometry = geometry };
            if (mark.Fill != null)
                path.FillColor = mark.Fill.ForegroundColor;
            if (mark.Edge != null)
            {
                path.LineColor = mark.Edge.Color;
                path.LineWeight = mark.Edge.Thickness;
            }
            var definition = new SimpleSymbolDefinition { Graphics = new Autodesk.Gis.ObjectModels.SymbolDefinition.Graphics() };
            definition.Graphics.GraphicBases.Add(path);
            return new Symbol(definition, null);
        }

        private Bitmap Draw(List<Symbol> symbols, int width, int height, Color background)
        {
            var bitmap = new Bitmap(Math.Max(width, 1), Math.Max(height, 1));
            using (System.Drawing.Graphics g = System.Drawing.Graphics.FromImage(bitmap))
            {
                g.Clear(background);
                g.SmoothingMode = SmoothingMode.AntiAlias;
                RectangleF? all = null;
                foreach (Symbol symbol in symbols)
                    all = Union(all, symbol.Extent());
                if (all == null)
                {
                    DrawCentred(g, _noneText, bitmap.Size);
                    return bitmap;
                }
                // Millimetres to pixels; shrunk (or, to fit, grown) so the extent fills the bitmap less a margin.
                double scale = _dpi / 25.4;
                RectangleF e = all.Value;
                double fit = Math.Min((bitmap.Width - 4) / Math.Max(e.Width, 1e-6), (bitmap.Height - 4) / Math.Max(e.Height, 1e-6));
                if (_scaleToFit || fit < scale)
                    scale = fit;
                g.TranslateTransform(bitmap.Width / 2f, bitmap.Height / 2f);
                g.ScaleTransform((float)scale, (float)-scale);
                g.TranslateTransform(-(e.Left + e.Width / 2), -(e.Top + e.Height / 2));
                foreach (Symbol symbol in symbols)
                    symbol.Draw(g, (float)scale, _expressionText);
            }
            return bitmap;
        }

        private static void DrawCentred(System.Drawing.Graphics g, string text, Size size)
        {
            using (var font = new Font(FontFamily.GenericSansSerif, 8))
            {
                SizeF s = g.MeasureString(text, font);
                g.DrawString(text, font, Brushes.Black, (size.Width - s.Width) / 2, (size.Height - s.Height) / 2);
            }
        }

        private static RectangleF? Union(RectangleF? a, RectangleF? b)
        {
            if (a == null) return b;
            if (b == null) return a;
            return RectangleF.Union(a.Value, b.Value);
        }

        internal static double Number(string value, double fallback)
        {
            double d;
            return double.TryParse((value ?? "").Trim().Trim('\''), NumberStyles.Float, CultureInfo.InvariantCulture, out d) ? d : fallback;
        }

        /// <summary>A simple symbol definition with the values of its parameters in this instance.</summary>
        private class Symbol
        {
            private readonly SimpleSymbolDefinition _definition;
            private readonly SymbolInstance _instance;

            public Symbol(SimpleSymbolDefinition definition, SymbolInstance instance)
            {
                _definition = definition;
                _instance = instance;
            }

            private IEnumerable<GraphicBase> Graphics
            {
                get { return _definition.Graphics == null ? Enumerable.Empty<GraphicBase>() : _definition.Graphics.GraphicBases; }
            }

            public bool IsLabel
            {
                get { return Graphics.Any() && Graphics.All(g => g is SymbolText); }
            }

            /// <summary>A value with each %IDENTIFIER% replaced: the instance's override, else the parameter's default.</summary>
            private string Value(string value)
            {
                return Regex.Replace(value ?? "", "%([^%]+)%", m =>
                {
                    string id = m.Groups[1].Value;
                    if (_instance != null && _instance.ParameterOverrides != null)
                        foreach (Override o in _instance.ParameterOverrides.Overrides)
                            if (o.SymbolName == _definition.Name && o.ParameterIdentifier == id)
                                return o.ParameterValue;
                    if (_definition.ParameterDefinition != null)
                        foreach (Parameter p in _definition.ParameterDefinition.Parameters)
                            if (p.Identifier == id)
                                return p.DefaultValue;
                    return "";
                });
            }

            private double Number(string value, double fallback)
            {
                return StylePreview.Number(Value(value), fallback);
            }

            /// <summary>An ARGB colour as the documents write it (AARRGGBB, with or without 0x); null for none or an expression.</summary>
            private Color? ColorOf(string value)
            {
                string text = Value(value).Trim().Trim('\'');
                if (text.StartsWith("0x", StringComparison.OrdinalIgnoreCase))
                    text = text.Substring(2);
                uint argb;
                if (text.Length == 0 || !uint.TryParse(text, NumberStyles.HexNumber, CultureInfo.InvariantCulture, out argb))
                    return null;
                if (text.Length <= 6)
                    argb |= 0xff000000;
                return Color.FromArgb((int)argb);
            }

            public RectangleF? Extent()
            {
                RectangleF? extent = null;
                foreach (GraphicBase graphic in Graphics)
                {
                    RectangleF? e = null;
                    if (graphic is SymbolPath)
                    {
                        List<PointF> points = Figures(Value(((SymbolPath)graphic).Geometry)).SelectMany(f => f.Points).ToList();
                        if (points.Count > 0)
                            e = RectangleF.FromLTRB(points.Min(p => p.X), points.Min(p => p.Y), points.Max(p => p.X), points.Max(p => p.Y));
                    }
                    else if (graphic is SymbolText)
                        e = TextBox((SymbolText)graphic);
                    else if (graphic is SymbolImage)
                        e = ImageBox((SymbolImage)graphic);
                    extent = Union(extent, e);
                }
                return extent;
            }

            private RectangleF TextBox(SymbolText text)
            {
                float h = (float)Number(text.Height, 4);
                float w = h * 0.6f * Math.Max(ContentOf(text, "").Length, 1);
                float x = (float)Number(text.PositionX, 0), y = (float)Number(text.PositionY, 0);
                return new RectangleF(x - w / 2, y - h / 2, w, h);
            }

            private RectangleF ImageBox(SymbolImage image)
            {
                float w = (float)Number(image.SizeX, 1), h = (float)Number(image.SizeY, 1);
                float x = (float)Number(image.PositionX, 0), y = (float)Number(image.PositionY, 0);
                return new RectangleF(x - w / 2, y - h / 2, w, h);
            }

            /// <summary>A text's content: a quoted literal without its quotes, else (an expression) the text given.</summary>
            private string ContentOf(SymbolText text, string expressionText)
            {
                string content = Value(text.Content).Trim();
                if (content.Length >= 2 && content[0] == '\'' && content[content.Length - 1] == '\'')
                    return content.Substring(1, content.Length - 2).Replace("''", "'");
                return content.Length == 0 ? "" : expressionText;
            }

            public void Draw(System.Drawing.Graphics g, float scale, string expressionText)
            {
                foreach (GraphicBase graphic in Graphics)
                {
                    if (graphic is SymbolPath)
                        DrawPath(g, (SymbolPath)graphic, scale);
                    else if (graphic is SymbolText)
                        DrawText(g, (SymbolText)graphic, expressionText);
                    else if (graphic is SymbolImage)
                        DrawImage(g, (SymbolImage)graphic, scale);
                }
            }

            private void DrawPath(System.Drawing.Graphics g, SymbolPath path, float scale)
            {
                using (var gp = new GraphicsPath())
                {
                    foreach (Figure figure in Figures(Value(path.Geometry)))
                    {
                        gp.StartFigure();
                        if (figure.Points.Count > 1)
                            gp.AddLines(figure.Points.ToArray());
                        if (figure.Closed)
                            gp.CloseFigure();
                    }
                    Color? fill = ColorOf(path.FillColor);
                    if (fill != null)
                        using (var brush = new SolidBrush(fill.Value))
                            g.FillPath(brush, gp);
                    Color? line = ColorOf(path.LineColor);
                    if (line != null || fill == null)
                        using (var pen = new Pen(line ?? Color.Black, Math.Max((float)Number(path.LineWeight, 0), 1 / scale)))
                            g.DrawPath(pen, gp);
                }
            }

            private void DrawText(System.Drawing.Graphics g, SymbolText text, string expressionText)
            {
                RectangleF box = TextBox(text);
                string fontName = Value(text.FontName).Trim().Trim('\'');
                FontStyle style = FontStyle.Regular;
                if (Value(text.Bold).Trim().Equals("true", StringComparison.OrdinalIgnoreCase)) style |= FontStyle.Bold;
                if (Value(text.Italic).Trim().Equals("true", StringComparison.OrdinalIgnoreCase)) style |= FontStyle.Italic;
                if (Value(text.Underlined).Trim().Equals("true", StringComparison.OrdinalIgnoreCase)) style |= FontStyle.Underline;
                GraphicsState state = g.Save();
                // Text is drawn upright: flip back around the text's box.
                g.TranslateTransform(box.Left, box.Bottom);
                g.ScaleTransform(1, -1);
                using (var font = new Font(fontName.Length > 0 ? fontName : "Arial", box.Height, style, GraphicsUnit.World))
                using (var brush = new SolidBrush(ColorOf(text.TextColor) ?? Color.Black))
                    g.DrawString(ContentOf(text, expressionText), font, brush, 0, 0);
                g.Restore(state);
            }

            private void DrawImage(System.Drawing.Graphics g, SymbolImage image, float scale)
            {
                RectangleF box = ImageBox(image);
                try
                {
                    if (image.Content.Length > 0)
                        using (var stream = new MemoryStream(Convert.FromBase64String(image.Content)))
                        using (var picture = System.Drawing.Image.FromStream(stream))
                        {
                            GraphicsState state = g.Save();
                            g.TranslateTransform(box.Left, box.Bottom);
                            g.ScaleTransform(1, -1);
                            g.DrawImage(picture, 0, 0, box.Width, box.Height);
                            g.Restore(state);
                            return;
                        }
                }
                catch (FormatException) { }
                catch (ArgumentException) { }
                using (var pen = new Pen(Color.Gray, 1 / scale))
                    g.DrawRectangle(pen, box.Left, box.Top, box.Width, box.Height);
            }
        }

        private class Figure
        {
            public readonly List<PointF> Points = new List<PointF>();
            public bool Closed;
        }

        /// <summary>
        /// The figures of path commands: M/m, L/l, H/h, V/v, A/a (to its end point) and Z/z; lower case
        /// is relative to the current point.
        /// </summary>
        private static List<Figure> Figures(string geometry)
        {
            var figures = new List<Figure>();
            var tokens = Regex.Matches(geometry ?? "", @"[MmLlHhVvAaZz]|[-+]?(?:[0-9]+\.?[0-9]*|\.[0-9]+)(?:[eE][-+]?[0-9]+)?")
                .Cast<Match>().Select(m => m.Value).ToList();
            char command = 'M';
            float x = 0, y = 0;
            Figure figure = null;
            int i = 0;
            Func<float> next = () => (float)double.Parse(tokens[i++], CultureInfo.InvariantCulture);
            while (i < tokens.Count)
            {
                if (char.IsLetter(tokens[i][0]))
                {
                    command = tokens[i++][0];
                    if (char.ToUpperInvariant(command) == 'Z')
                    {
                        if (figure != null)
                            figure.Closed = true;
                        figure = null;
                        continue;
                    }
                }
                bool relative = char.IsLower(command);
                int needed = "Aa".IndexOf(command) >= 0 ? 7 : "HhVv".IndexOf(command) >= 0 ? 1 : 2;
                if (i + needed > tokens.Count || tokens.Skip(i).Take(needed).Any(t => char.IsLetter(t[0])))
                    break;
                switch (char.ToUpperInvariant(command))
                {
                    case 'H': x = next() + (relative ? x : 0); break;
                    case 'V': y = next() + (relative ? y : 0); break;
                    case 'A':
                        for (int k = 0; k < 5; k++) next();
                        goto default;
                    default:
                        float nx = next(), ny = next();
                        x = nx + (relative ? x : 0);
                        y = ny + (relative ? y : 0);
                        break;
                }
                if (char.ToUpperInvariant(command) == 'M' || figure == null)
                {
                    figure = new Figure();
                    figures.Add(figure);
                    // Further pairs after a move are lines.
                    if (char.ToUpperInvariant(command) == 'M')
                        command = relative ? 'l' : 'L';
                }
                figure.Points.Add(new PointF(x, y));
            }
            return figures;
        }
    }
}
