// Stand-in for the CAD program's single-line text height, which the block-to-symbol converter (149) reads.
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class DBText
    {
        public double Height { get; set; }
    }
}
