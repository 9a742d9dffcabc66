// The ASCII point import's shared pieces that the survey import (054) and the map's ASCII import
// (050) use beside the parser, written from their callers: a format's parser configuration, the
// point a parsed row makes, the preview reader, the cancel hook and the linear units.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Autodesk.Gis.Map.Shared.AsciiImport
{
    /// <summary>
    /// How one ASCII format is read: the column separator, the comment character, the type of each
    /// column in file order, and for the roles easting, northing, elevation, point number and
    /// description (in that order) the column index holding it, or -1 when the format lacks it.
    /// </summary>
    public class ParserConfig
    {
        public ParserConfig(char separatorChar, Type[] expectedTypes, int[] indexProps)
            : this(separatorChar, '#', expectedTypes, indexProps)
        {
        }

        public ParserConfig(char separatorChar, char commentChar, Type[] expectedTypes, int[] indexProps)
        {
            SeparatorChar = separatorChar;
            CommentChar = commentChar;
            ExpectedTypes = expectedTypes;
            IndexProps = indexProps;
        }

        public char SeparatorChar { get; set; }
        public char CommentChar { get; set; }
        public Type[] ExpectedTypes { get; set; }
        public int[] IndexProps { get; set; }
    }

    /// <summary>One parsed row as a point: its values picked from the row by the format's roles.</summary>
    public partial class AsciiPoint
    {
        public AsciiPoint(object[] values, int[] indexProps)
        {
            object Pick(int role) =>
                indexProps != null && role < indexProps.Length && indexProps[role] >= 0 && indexProps[role] < values.Length
                    ? values[indexProps[role]] : null;
            object v;
            if ((v = Pick(0)) != null) { X = Convert.ToDouble(v); XSpecified = true; }
            if ((v = Pick(1)) != null) { Y = Convert.ToDouble(v); YSpecified = true; }
            if ((v = Pick(2)) != null) { Z = Convert.ToDouble(v); ZSpecified = true; }
            if ((v = Pick(3)) != null) { Name = v.ToString(); NameSpecified = true; }
            if ((v = Pick(4)) != null) { Description = v.ToString(); DescriptionSpecified = true; }
        }

        public double X { get; set; }
        public bool XSpecified { get; set; }
        public double Y { get; set; }
        public bool YSpecified { get; set; }
        public double Z { get; set; }
        public bool ZSpecified { get; set; }
        public string Name { get; set; }
        public bool NameSpecified { get; set; }
        public string Description { get; set; }
        public bool DescriptionSpecified { get; set; }
    }

    /// <summary>Converts imported coordinates and elevations between coordinate systems and units.</summary>
    public interface ICoordUnitsConverterBase
    {
        bool NeedsUnitsConversion { get; }
        bool NeedsCoordSysConversion { get; }
        double ConvertUnits(double value);
        double[] ConvertCoordinate(double x, double y);
    }

    /// <summary>Tells a running import whether the user cancelled it.</summary>
    public interface ICancelHandler
    {
        bool IsOperationCanceled { get; }
    }

    /// <summary>A column of the preview.</summary>
    public partial class ColumnDescriptor
    {
        public ColumnDescriptor(string name, Type type)
        {
            Name = name;
            Type = type;
        }

        public string Name { get; private set; }
        public Type Type { get; private set; }
    }

    /// <summary>Reads the first rows of a file as the import would, for the preview list.</summary>
    public interface IPreviewDataReader
    {
        ColumnDescriptor[] PropertyNames { get; }
        bool ReadNext();
        object[] GetRowValues();
    }

    /// <summary>The preview over the ASCII parser; the columns are named "Property n".</summary>
    public class PreviewDataReader : IPreviewDataReader
    {
        private readonly AsciiParser parser;
        private readonly ColumnDescriptor[] columns;

        public PreviewDataReader(ParserConfig config, string fileName)
        {
            parser = new AsciiParser(config.SeparatorChar, config.CommentChar, config.ExpectedTypes);
            parser.FileName = fileName;
            List<ColumnDescriptor> list = new List<ColumnDescriptor>();
            for (int i = 0; i < config.ExpectedTypes.Length; i++)
            {
                list.Add(new ColumnDescriptor(LocalizedStrings.GetString("AscCustomProp" + i), config.ExpectedTypes[i]));
            }
            columns = list.ToArray();
        }

        public ColumnDescriptor[] PropertyNames
        {
            get { return columns; }
        }

        public bool ReadNext()
        {
            return parser.ReadNext();
        }

        public object[] GetRowValues()
        {
            return parser.GetRow();
        }
    }

    /// <summary>Linear units of point files (the LandXML names where the file writes them).</summary>
    public enum LinearType
    {
        [XmlEnum("meter")]
        Meter,
        [XmlEnum("USSurveyFoot")]
        USSurveyFoot,
        [XmlEnum("foot")]
        International_Foot_ft,
        [XmlEnum("chain")]
        Chain
    }
}

namespace Autodesk.Gis.Map.Shared
{
    /// <summary>
    /// Base of the add-on's usage waypoints (the MC3 telemetry): a waypoint is built only while
    /// the telemetry runs, and reaching it reports it to the telemetry.
    /// </summary>
    public class WrapperWP
    {
        protected static bool mbMC3Enabled =
            MC3DotNetWrapper.mgMLFacade.IsMC3Initialized() && MC3DotNetWrapper.mgMLFacade.IsMC3Active();
        protected MC3DotNetWrapper.mgMLWaypoint mWaypoint;

        public void WpReached()
        {
            if (mWaypoint != null)
            {
                MC3DotNetWrapper.mgMLFacade.WaypointReached(mWaypoint);
            }
        }
    }
}
