/*
 * Sequential class for marshaling a font description: five Int32 fields, eight SByte fields, then
 * a fixed-size face name.
 */
using System;
using System.Runtime.InteropServices;

[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Auto)]
class LogFont
{
    public Int32 lfHeight;
    public Int32 lfWidth;
    public Int32 lfEscapement;
    public Int32 lfOrientation;
    public Int32 lfWeight;
    public SByte lfItalic;
    public SByte lfUnderline;
    public SByte lfStrikeOut;
    public SByte lfCharSet;
    public SByte lfOutPrecision;
    public SByte lfClipPrecision;
    public SByte lfQuality;
    public SByte lfPitchAndFamily;
    /// <summary>
    /// The marshaler copies the name into an inline buffer of 32 characters, whose width
    /// CharSet.Auto sets.
    /// </summary>
    [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 32)]
    public String lfFaceName;
}
