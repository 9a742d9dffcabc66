/*
 * Menu strip item whose glyph is the record navigator icon.
 */
using System.Drawing;
using System.Windows.Forms;
using Autodesk.Map.Metadata.Common.UI;

namespace Autodesk.Map.Metadata.FGDC.Custom.Dialog
{
    public class RecordNavigatorMenuStripItem : BaseMenuStripItem
    {
        private Image _menuImage;

        public RecordNavigatorMenuStripItem(Control owner)
            : base(owner)
        {
            // The icon resource is converted to a bitmap once here; MenuImage can replace it.
            _menuImage = FGDCRes.record_navigator.ToBitmap();
        }

        public Image MenuImage
        {
            get { return _menuImage; }
            set { _menuImage = value; }
        }

        public override void DrawGlyph(Graphics g)
        {
            // Drawn at the item's bounds origin, 3 pixels lower; bounds at (10, 20) put the image
            // at (10, 23).
            g.DrawImage(_menuImage, new Point(_bounds.X, _bounds.Y + 3));
        }
    }
}
