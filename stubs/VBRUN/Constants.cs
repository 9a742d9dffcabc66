// Stand-in for the VB6 runtime type library interop (VBRUN): the pen and fill style constants Express reads.
namespace VBRUN
{
    public enum PenStyleConstants { vbPSSolid = 0, vbPSDash = 1, vbPSDot = 2, vbPSDashDot = 3, vbPSDashDotDot = 4 }
    public enum FillStyleConstants { vbFSSolid = 0, vbFSTransparent = 1, vbHorizontalLine = 2, vbVerticalLine = 3, vbUpwardDiagonal = 4, vbDownwardDiagonal = 5, vbCross = 6, vbDiagonalCross = 7 }
}
