/*
 * Turns an image file into a symbol definition XML file. The image is re-encoded as PNG in memory,
 * base64-encoded and embedded together with its pixel width and height. It is then wrapped in
 * point, line and area usage sections whose values are %NAME% placeholders. Each placeholder has a
 * matching Parameter entry, built by CreateElement with a default value and display text, and the
 * finished element is saved to the given path.
 */
using System;
using System.Linq;
using System.IO;
using System.Xml.Linq;

using Bitmap = System.Drawing.Bitmap;
using ImageFormat = System.Drawing.Imaging.ImageFormat;

namespace Autodesk.Gis.Map.Utils
{
    public class ImageConverter
    {
        /// <summary>
        /// Throws when the image cannot be opened or the output cannot be written. The output file
        /// is only touched by the final Save, after the whole XML is built.
        /// </summary>
        public static void Convert(string ImageFileName, string SymbolFileName)
        {
            // The bitmap is disposed once its content has been read, releasing the image file.
            Bitmap b = new Bitmap(ImageFileName);
            string base64 = "";
            int width = 0;
            int height = 0;

            using (MemoryStream memory = new MemoryStream())
            {
                // Re-encoding means the embedded content is always PNG, whatever format Bitmap
                // read the source in. For example, a 32x16 image gives SizeX 32 and SizeY 16.
                b.Save(memory, ImageFormat.Png);
                width = b.Size.Width;
                height = b.Size.Height;
                byte[] bytes = memory.ToArray();
                base64 = System.Convert.ToBase64String(bytes);
            }
            b.Dispose();

            // Only the file-name part of the path is used, so C:\sym\arrow.png names the symbol
            // arrow.
            FileInfo f = new FileInfo(ImageFileName);
            // The symbol name is the file name without its extension, whatever its length.
            string filename = Path.GetFileNameWithoutExtension(f.Name);

            XElement el = new XElement("SimpleSymbolDefinition");
            el.Add(new XElement("Name", filename));

            // SizeX and SizeY hold pixel dimensions. The image is marked scalable and is placed
            // unrotated at position 0,0.
            XElement graphics = new XElement("Graphics",
                                            new XElement("Image",
                                                new XElement("Content", base64),
                                                new XElement("SizeX", width.ToString()),
                                                new XElement("SizeY", height.ToString()),
                                                new XElement("SizeScalable", "True"),
                                                new XElement("Angle", "0"),
                                                new XElement("PositionX", "0"),
                                                new XElement("PositionY", "0")
                                            )
                                       );

            el.Add(graphics);

            // Each %NAME% value refers to the Parameter below whose Identifier matches the text
            // between the percent signs; for example, %ROTATION_ANGLE% matches ROTATION_ANGLE,
            // whose default is 0.0.
            el.Add(new XElement("PointUsage",
                    new XElement("Angle", "%ROTATION_ANGLE%"),
                    new XElement("AngleControl", "%ANGLECONTROL%"),
                    new XElement("OriginOffsetX", "%ORIGINOFFSETX%"),
                    new XElement("OriginOffsetY", "%ORIGINOFFSETY%")
                )
            );


            // Repeat is a fixed 4 rather than a placeholder. Each of the three usages has its own
            // rotation parameter (ROTATION_ANGLE, ROTATION_ANGLE2, ROTATION_ANGLE3), but all three
            // share ANGLECONTROL.
            el.Add(new XElement("LineUsage",
                    new XElement("Angle2", "%ROTATION_ANGLE2%"),
                    new XElement("AngleControl", "%ANGLECONTROL%"),
                    new XElement("UnitsControl", "%UNITSCONTROL%"),
                    new XElement("StartOffset", "%STARTOFFSET%"),
                    new XElement("EndOffset", "%ENDOFFSET%"),
                    new XElement("Repeat", "4")
                )
            );

            el.Add(new XElement("AreaUsage",
                    new XElement("Angle3", "%ROTATION_ANGLE3%"),
                    new XElement("AngleControl", "%ANGLECONTROL%"),
                    new XElement("OriginControl", "%ORIGINCONTROL%"),
                    new XElement("ClippingControl", "%CLIPPINGCONTROL%"),
                    new XElement("OriginX", "%ORIGINX%"),
                    new XElement("OriginY", "%ORIGINY%"),
                    new XElement("RepeatX", "%REPEATX%"),
                    new XElement("RepeatY", "%REPEATY%")
                )
            );

            // String defaults such as 'FromAngle' carry single quotes inside the value, while
            // numeric defaults have none.
            el.Add(new XElement("ParameterDefinition",
                // This element can contain >= 0 <Parameter> elements
                    CreateElement("ROTATION_ANGLE", "0.0", "Angle to rotate symbol"),
                    CreateElement("ROTATION_ANGLE2", "0.0", "Angle to rotate symbol"),
                    CreateElement("ROTATION_ANGLE3", "0.0", "Angle to rotate symbol"),
                    CreateElement("ANGLECONTROL", "'FromAngle'", "Specifies how the symbol angle is defined.  This must be either FromAngle or FromGeometry"),
                    CreateElement("ORIGINOFFSETX", "0", "Specifies the horizontal offset to apply to the symbol origin, in mm.  This offset is applied before the symbol is scaled and rotated.  Defaults to 0."),
                    CreateElement("ORIGINOFFSETY", "0", "Specifies the vertical offset to apply to the symbol origin, in mm.  This offset is applied before the symbol is scaled and rotated.  Defaults to 0."),
                    CreateElement("UNITSCONTROL", "'Absolute'", "Specifies whether the distribution parameters are interpreted as absolute values (in mm) or parametric values.  This must evaluate to one of: Absolute (default) or Parametric."),
                    CreateElement("STARTOFFSET", "0", "Specifies where the symbol distribution begins, relative to the start of the feature.  If specified this must be greater than or equal to zero."),
                    CreateElement("ENDOFFSET", "0", "Specifies where the symbol distribution ends, relative to the end of the feature.  If specified this must be greater than or equal to zero."),
                    CreateElement("ORIGINCONTROL", "'Global'", "Specifies how the symbol grid origin is defined.  This must evaluate to one of: Global (default), Local, or Centroid."),
                    CreateElement("CLIPPINGCONTROL", "'Clip'", "Specifies the clipping behavior of the symbol at polygon boundaries.  This must evaluate to one of: Clip (default), Inside, or Overlap."),
                    CreateElement("ORIGINX", "0", "The x-coordinate of the symbol grid origin, in mm.  Only applies if OriginControl evaluates to Global or Local.  Defaults to 0."),
                    CreateElement("ORIGINY", "0", "The y-coordinate of the symbol grid origin, in mm.  Only applies if OriginControl evaluates to Global or Local.  Defaults to 0."),
                    CreateElement("REPEATX", "0", "The horizontal separation between symbols, in mm.  Defaults to 0."),
                    CreateElement("REPEATY", "0", "The vertical separation between symbols, in mm.  Defaults to 0.")
                )
            );

            // Save writes the finished element to SymbolFileName, replacing any existing file of
            // that name.
            el.Save(SymbolFileName);
        }

        /// <summary>
        /// Builds one Parameter entry whose children are Identifier, DefaultValue and DisplayName,
        /// in that order.
        /// </summary>
        private static XElement CreateElement(string idName, string defaultValue, string displayname)
        {
            return new XElement("Parameter",
                new XElement("Identifier", idName),
                new XElement("DefaultValue", defaultValue),
                new XElement("DisplayName", displayname)
                );
        }
    }
}
