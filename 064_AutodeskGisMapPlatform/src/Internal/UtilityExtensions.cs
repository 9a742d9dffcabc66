/*
 * Converts AutoCAD MText entities into a MapGuide batch of annotation property collections, one
 * collection per MText. Each collection holds label text, scaled size, alignment strings,
 * orientation in degrees and an AGF-encoded insertion point. The SelectionSet overload forwards
 * its ids to the array overload. That overload reads the active drawing's meters-per-world-unit
 * and opens each id read-only inside one transaction. GetAlignment turns the attachment point into
 * the alignment strings declared in FieldNames.
 */
using System;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using OSGeo.MapGuide;


namespace Autodesk.Gis.Map.Platform.Internal
{
    public static class UtilityExtensions
    {
        /// <summary>
        /// Property names and alignment values written into every collection. Note that the
        /// vertical centre value is "Halfline", not "Center".
        /// </summary>
        public struct FieldNames
        {
            public readonly static string Geometry = "Geometry";
            public readonly static string LabelText = "LABEL_TEXT";
            public readonly static string HorizontalAlignment = "HORIZONTAL_ALIGNMENT";
            public readonly static string VerticalAlignment = "VERTICAL_ALIGNMENT";
            public readonly static string Size = "SIZE";
            public readonly static string Orientation  = "ORIENTATION";
            public readonly static string HorzAlignLeft = "Left";
            public readonly static string HorzAlignCenter = "Center";
            public readonly static string HorzAlignRight = "Right";
            public readonly static string VertAlignTop = "Top";
            public readonly static string VertAlignCenter = "Halfline";
            public readonly static string VertAlignBottom = "Bottom";
        }

        public static MgBatchPropertyCollection ConvertMTextToAnnotation(this SelectionSet selSet)
        {
            return ConvertMTextToAnnotation(selSet.GetObjectIds());
        }

        public static MgBatchPropertyCollection ConvertMTextToAnnotation(this ObjectId[] idCol)
        {
            MgBatchPropertyCollection annotationProps = new MgBatchPropertyCollection();

            AcMapMap currentMap = AcMapMap.GetCurrentMap();
            double viewScale = currentMap.GetViewScale();

            Document doc = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument;
            Database db = doc.Database;

            double metersPerWorldUnit = db.GetMetersPerWorldUnit();

            MgAgfReaderWriter agfRW = new MgAgfReaderWriter();
            MgGeometryFactory factory = new MgGeometryFactory();

            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                foreach (ObjectId id in idCol)
                {
                    // Ids that are not MText are skipped. The batch can therefore hold fewer
                    // collections than there are ids, and it is empty for empty input.
                    MText mText = tr.GetObject(id, OpenMode.ForRead) as MText;

                    if (null != mText)
                    {
                        MgPropertyCollection collection = new MgPropertyCollection();

                        MgStringProperty labelText =
                            new MgStringProperty(FieldNames.LabelText, mText.Contents);
                        collection.Add(labelText);

                        // The factor depends only on the drawing, so it is the same for every
                        // entity. For example, with 1 meter per world unit the factor is 1000 /
                        // 0.7158 ≈ 1397.04, and a text height of 2.5 becomes about 3492.6.
                        double scalabilityFactor = (metersPerWorldUnit * 1000.0) / 0.7158;
                        double scaledTextHeight = mText.TextHeight * scalabilityFactor;

                        MgDoubleProperty size =
                            new MgDoubleProperty(FieldNames.Size, scaledTextHeight);
                        collection.Add(size);

                        string hValue = string.Empty;
                        string vValue = string.Empty;
                        GetAlignment(mText, out hValue, out vValue);

                        MgStringProperty hAlign = new MgStringProperty(FieldNames.HorizontalAlignment, hValue);
                        collection.Add(hAlign);

                        MgStringProperty vAlign = new MgStringProperty(FieldNames.VerticalAlignment, vValue);
                        collection.Add(vAlign);

                        // Rotation is converted from radians to degrees, so π/2 becomes 90.
                        double scaledOrientation = mText.Rotation * 180.0 / (Math.PI);

                        MgDoubleProperty orientation =
                            new MgDoubleProperty(FieldNames.Orientation, scaledOrientation);
                        collection.Add(orientation);

                        // The full insertion point is kept, Z included, then written as AGF bytes
                        // into the Geometry property.
                        MgCoordinate coord =
                            factory.CreateCoordinateXYZ(
                                mText.Location.X,
                                mText.Location.Y,
                                mText.Location.Z);
                        MgPoint mgPoint = factory.CreatePoint(coord);

                        MgByteReader byteReader = agfRW.Write(mgPoint);

                        MgGeometryProperty geometry =
                            new MgGeometryProperty(FieldNames.Geometry, byteReader);
                        collection.Add(geometry);

                        annotationProps.Add(collection);
                    }
                }
            }
            return annotationProps;
        }

        /// <summary>
        /// Maps each row of the attachment point to Top, Halfline or Bottom, and each column to
        /// Left, Center or Right. The Center and Mid variants give the same result. Any attachment
        /// value not listed keeps the Center/Top defaults set first.
        /// </summary>
        internal static void GetAlignment(MText mtext, out string horzValue, out string vertValue)
        {
            horzValue = FieldNames.HorzAlignCenter;
            vertValue = FieldNames.VertAlignTop;

            switch (mtext.Attachment)
            {
                case AttachmentPoint.TopLeft:
                    horzValue = FieldNames.HorzAlignLeft;
                    vertValue = FieldNames.VertAlignTop;
                    break;

                case AttachmentPoint.TopCenter:
                case AttachmentPoint.TopMid:
                    horzValue = FieldNames.HorzAlignCenter;
                    vertValue = FieldNames.VertAlignTop;
                    break;

                case AttachmentPoint.TopRight:
                    horzValue = FieldNames.HorzAlignRight;
                    vertValue = FieldNames.VertAlignTop;
                    break;

                case AttachmentPoint.MiddleLeft:
                    horzValue = FieldNames.HorzAlignLeft;
                    vertValue = FieldNames.VertAlignCenter;
                    break;

                case AttachmentPoint.MiddleCenter:
                case AttachmentPoint.MiddleMid:
                    horzValue = FieldNames.HorzAlignCenter;
                    vertValue = FieldNames.VertAlignCenter;
                    break;

                case AttachmentPoint.MiddleRight:
                    horzValue = FieldNames.HorzAlignRight;
                    vertValue = FieldNames.VertAlignCenter;
                    break;

                case AttachmentPoint.BottomLeft:
                    horzValue = FieldNames.HorzAlignLeft;
                    vertValue = FieldNames.VertAlignBottom;
                    break;

                case AttachmentPoint.BottomCenter:
                case AttachmentPoint.BottomMid:
                    horzValue = FieldNames.HorzAlignCenter;
                    vertValue = FieldNames.VertAlignBottom;
                    break;

                case AttachmentPoint.BottomRight:
                    horzValue = FieldNames.HorzAlignRight;
                    vertValue = FieldNames.VertAlignBottom;
                    break;
            }
        }
    }
}
