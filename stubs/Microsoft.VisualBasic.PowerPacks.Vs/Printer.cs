// Stand-in for Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6.Printer (PowerPacks VB6 printing):
// the VB6 Printer object. Drawing calls are kept page by page in VB6 scale units and drawn onto a real
// System.Drawing.Printing.PrintDocument at EndDoc.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Printing;

namespace Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6
{
    public enum PrinterObjectConstants { vbPRORPortrait = 1, prPRORPortrait = 1, vbPRORLandscape = 2 }
    public enum ScaleModeConstants { vbUser = 0 }
    public enum DrawStyleConstants { vbSolid = 0 }
    public enum FillStyleConstants { vbFSSolid = 0, vbFSTransparent = 1 }

    public class Printer
    {
        // Everything is drawn in hundredths of an inch (measured at PageUnit Inch, PageScale 0.01).
        private readonly PrintDocument document = new PrintDocument();
        private readonly List<List<Action<Graphics>>> pages = new List<List<Action<Graphics>>>();
        private List<Action<Graphics>> page;
        private readonly Graphics measure;
        private Font font = new Font("Arial", 8.25f);
        private short orientation = 1, scaleMode = 1;
        private float originX, originY, userWidth, userHeight;

        public Printer()
        {
            measure = Graphics.FromImage(new Bitmap(1, 1));
            measure.PageUnit = GraphicsUnit.Inch;
            measure.PageScale = 0.01f;
            document.PrintPage += PrintPage;
            NewDocument();
        }

        /// <summary>Where EndDoc sends the pages; Nothing sends them to the printer.</summary>
        public PrintController PrintController { get; set; }

        public float CurrentX { get; set; }
        public float CurrentY { get; set; }
        public short DrawWidth { get; set; } = 1;
        public short DrawStyle { get; set; }
        public short FillStyle { get; set; } = 1;
        public int FillColor { get; set; }
        public int ForeColor { get; set; }

        public Font Font { get { return font; } set { font = value; } }
        public string FontName { get { return font.Name; } set { font = new Font(value, font.Size, font.Style); } }
        public float FontSize { get { return font.SizeInPoints; } set { font = new Font(font.FontFamily, value, font.Style); } }
        public bool FontBold { get { return font.Bold; } set { SetStyle(FontStyle.Bold, value); } }
        public bool FontItalic { get { return font.Italic; } set { SetStyle(FontStyle.Italic, value); } }
        public bool FontUnderline { get { return font.Underline; } set { SetStyle(FontStyle.Underline, value); } }

        private void SetStyle(FontStyle flag, bool on)
        {
            font = new Font(font, on ? font.Style | flag : font.Style & ~flag);
        }

        public short Orientation
        {
            get { return orientation; }
            set { orientation = value; }
        }

        private SizeF PageInches
        {
            get
            {
                float w = 8.5f, h = 11f;
                if (document.PrinterSettings.IsValid)
                {
                    w = document.DefaultPageSettings.PaperSize.Width / 100f;
                    h = document.DefaultPageSettings.PaperSize.Height / 100f;
                }
                return orientation == 2 ? new SizeF(h, w) : new SizeF(w, h);
            }
        }

        public string DeviceName
        {
            get { return document.PrinterSettings.PrinterName; }
            set { document.PrinterSettings.PrinterName = value; }
        }

        public int Width { get { return (int)(PageInches.Width * 1440); } }
        public int Height { get { return (int)(PageInches.Height * 1440); } }
        /// <summary>
        /// Fixed at 15 twips (a 96-pixel inch) in this stub, whereas the library gives the value
        /// for the selected printer's own resolution.
        /// </summary>
        public short TwipsPerPixelX { get { return 15; } }

        // Units per inch of each VB6 ScaleMode; 0 is the user scale set by Scale().
        private float PerInchX(int mode) { return mode == 0 ? userWidth / PageInches.Width : mode == 4 ? 12 : PerInch(mode); }
        private float PerInchY(int mode) { return mode == 0 ? userHeight / PageInches.Height : mode == 4 ? 6 : PerInch(mode); }

        private static float PerInch(int mode)
        {
            switch (mode)
            {
                case 1: return 1440;
                case 2: return 72;
                case 3: return 96;
                case 5: return 1;
                case 6: return 25.4f;
                case 7: return 2.54f;
                case 8: return 2540;
                default: throw new ArgumentException("Invalid property value", "ScaleMode");
            }
        }

        public short ScaleMode
        {
            get { return scaleMode; }
            set
            {
                if (value == 0 && scaleMode != 0) { userWidth = ScaleWidth; userHeight = ScaleHeight; }
                if (value != 0) originX = originY = 0;
                scaleMode = value;
            }
        }

        public float ScaleWidth { get { return PageInches.Width * PerInchX(scaleMode); } }
        public float ScaleHeight { get { return PageInches.Height * PerInchY(scaleMode); } }

        public void Scale(double x1, double y1, double x2, double y2)
        {
            originX = (float)x1; originY = (float)y1; userWidth = (float)(x2 - x1); userHeight = (float)(y2 - y1); scaleMode = 0;
        }

        public float ScaleX(double value, short fromScale = 8, short toScale = -1)
        {
            if (toScale == -1) toScale = scaleMode;
            return (float)value * PerInchX(toScale) / PerInchX(fromScale);
        }

        public float ScaleY(double value, short fromScale = 8, short toScale = -1)
        {
            if (toScale == -1) toScale = scaleMode;
            return (float)value * PerInchY(toScale) / PerInchY(fromScale);
        }

        // Scale units to hundredths of an inch on the page, and back for lengths.
        private float X(float x) { return (x - originX) / PerInchX(scaleMode) * 100; }
        private float Y(float y) { return (y - originY) / PerInchY(scaleMode) * 100; }
        private float FromWidth(float w) { return w / 100 * PerInchX(scaleMode); }
        private float FromHeight(float h) { return h / 100 * PerInchY(scaleMode); }

        private Pen MakePen(int color)
        {
            var pen = new Pen(ColorTranslator.FromOle(color), DrawWidth * 100f / 96f);
            if (DrawWidth == 1 && DrawStyle >= 1 && DrawStyle <= 4) pen.DashStyle = (DashStyle)DrawStyle;
            return pen;
        }

        private SizeF Measure(string text)
        {
            if (text.Trim().Length == 0)
            {
                var w = measure.MeasureString("W", font);
                var s = measure.MeasureString(text + "W", font);
                return new SizeF(s.Width - w.Width, s.Height);
            }
            return measure.MeasureString(text, font);
        }

        public float TextWidth(string text) { return FromWidth(Measure(text ?? "").Width); }
        public float TextHeight(string text) { return FromHeight(Measure(text ?? "").Height); }

        private string Join(object[] args)
        {
            string s = "";
            if (args != null) foreach (var a in args) s += Convert.ToString(a);
            return s;
        }

        // Write leaves the position after the text; Print moves to the start of the next line.
        public void Write(params object[] args)
        {
            string text = Join(args);
            DrawText(text);
            CurrentX += TextWidth(text);
        }

        public void Print(params object[] args)
        {
            string text = Join(args);
            DrawText(text);
            CurrentX = originX;
            CurrentY += TextHeight(text);
        }

        private void DrawText(string text)
        {
            if (text.Length == 0) return;
            float x = X(CurrentX), y = Y(CurrentY);
            var f = font;
            var brush = new SolidBrush(ColorTranslator.FromOle(ForeColor));
            page.Add(g => g.DrawString(text, f, brush, x, y, StringFormat.GenericTypographic));
        }

        public void Line(double x2, double y2) { Line(true, 0, 0, false, x2, y2); }
        public void Line(double x1, double y1, double x2, double y2, int color = -1, bool box = false, bool fill = false) { Line(false, x1, y1, false, x2, y2, color, box, fill); }

        public void Line(bool relativeStart, double x1, double y1, bool relativeEnd, double x2, double y2, int color = -1, bool box = false, bool fill = false)
        {
            if (color == -1) color = ForeColor;
            if (relativeStart) { x1 += CurrentX; y1 += CurrentY; }
            if (relativeEnd) { x2 += x1; y2 += y1; }
            CurrentX = (float)x2; CurrentY = (float)y2;
            float px1 = X((float)x1), py1 = Y((float)y1), px2 = X((float)x2), py2 = Y((float)y2);
            var pen = MakePen(color);
            if (!box)
            {
                page.Add(g => g.DrawLine(pen, px1, py1, px2, py2));
                return;
            }
            var r = RectangleF.FromLTRB(Math.Min(px1, px2), Math.Min(py1, py2), Math.Max(px1, px2), Math.Max(py1, py2));
            Brush brush = fill ? new SolidBrush(ColorTranslator.FromOle(color)) : FillStyle == 0 ? new SolidBrush(ColorTranslator.FromOle(FillColor)) : null;
            page.Add(g =>
            {
                if (brush != null) g.FillRectangle(brush, r);
                g.DrawRectangle(pen, r.X, r.Y, r.Width, r.Height);
            });
        }

        public void PSet(double x, double y, int color = -1)
        {
            if (color == -1) color = ForeColor;
            CurrentX = (float)x; CurrentY = (float)y;
            float px = X(CurrentX), py = Y(CurrentY), d = DrawWidth * 100f / 96f;
            var brush = new SolidBrush(ColorTranslator.FromOle(color));
            page.Add(g => g.FillRectangle(brush, px - d / 2, py - d / 2, d, d));
        }

        public void Circle(double x, double y, double radius, int color = -1)
        {
            if (color == -1) color = ForeColor;
            CurrentX = (float)x; CurrentY = (float)y;
            float px = X(CurrentX), py = Y(CurrentY), r = Math.Abs((float)radius / PerInchX(scaleMode) * 100);
            var pen = MakePen(color);
            Brush brush = FillStyle == 0 ? new SolidBrush(ColorTranslator.FromOle(FillColor)) : null;
            page.Add(g =>
            {
                if (brush != null) g.FillEllipse(brush, px - r, py - r, 2 * r, 2 * r);
                g.DrawEllipse(pen, px - r, py - r, 2 * r, 2 * r);
            });
        }

        public void PaintPicture(Image picture, double x1, double y1, double width1, double height1, double x2 = 0, double y2 = 0)
        {
            var image = (Image)picture.Clone();
            var dest = RectangleF.FromLTRB(X((float)x1), Y((float)y1), X((float)(x1 + width1)), Y((float)(y1 + height1)));
            var source = new RectangleF((float)x2, (float)y2, image.Width - (float)x2, image.Height - (float)y2);
            page.Add(g => g.DrawImage(image, dest, source, GraphicsUnit.Pixel));
        }

        public void NewPage()
        {
            page = new List<Action<Graphics>>();
            pages.Add(page);
            CurrentX = originX; CurrentY = originY;
        }

        private int printing;

        private void PrintPage(object sender, PrintPageEventArgs e)
        {
            var g = e.Graphics;
            // libgdiplus draws no line or fill at a PageScale other than 1, and draws text as if in pixels
            // whatever the page unit: hundredths of an inch are pixels scaled by the world transform.
            g.PageUnit = GraphicsUnit.Pixel;
            g.ScaleTransform(g.DpiX / 100, g.DpiY / 100);
            g.SmoothingMode = SmoothingMode.AntiAlias;
            foreach (var draw in pages[printing]) draw(g);
            e.HasMorePages = ++printing < pages.Count;
        }

        // Sends the document to the printer. Mono's PrintDocument.Print refuses to start without an
        // installed printer, so there the page loop is run here through the given PrintController.
        public void EndDoc()
        {
            printing = 0;
            document.DefaultPageSettings.Landscape = orientation == 2;
            if (PrintController != null) document.PrintController = PrintController;
            try
            {
                if (document.PrinterSettings.IsValid || PrintController == null) document.Print();
                else PrintPages();
            }
            finally
            {
                NewDocument();
            }
        }

        private void PrintPages()
        {
            var settings = new PageSettings(document.PrinterSettings);
            var size = PageInches;
            var bounds = new Rectangle(0, 0, (int)(size.Width * 100), (int)(size.Height * 100));
            var args = new PrintEventArgs();
            PrintController.OnStartPrint(document, args);
            bool more = true;
            while (more)
            {
                var pageArgs = new PrintPageEventArgs(null, bounds, bounds, settings);
                var g = PrintController.OnStartPage(document, pageArgs);
                pageArgs = new PrintPageEventArgs(g, bounds, bounds, settings);
                PrintPage(document, pageArgs);
                PrintController.OnEndPage(document, pageArgs);
                more = pageArgs.HasMorePages;
            }
            PrintController.OnEndPrint(document, args);
        }

        private void NewDocument()
        {
            pages.Clear();
            NewPage();
        }
    }
}
