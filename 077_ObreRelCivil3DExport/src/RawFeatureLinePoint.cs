namespace ObreRel.Civil3D.Export
{
    /// <summary>
    /// One point of a raw feature line: the calculated point at a station, link and point index of
    /// a strip, or a gap marker where stations were skipped. A point borrowed from the previous
    /// strip when lines are joined keeps that strip and its line.
    /// </summary>
    public class RawFeatureLinePoint
    {
        public bool IsGap { get; private set; }

        public int StationIndex { get; private set; }

        public int LinkIndex { get; private set; }

        public int PointIndex { get; private set; }

        public ExportCalculatedPoint Point { get; private set; }

        public RawFeatureLine SourceRawFeatureLine { get; private set; }

        public ExportCorridorStrip SourceStrip { get; private set; }

        public RawFeatureLinePoint(bool isGap)
        {
            IsGap = isGap;
        }

        public RawFeatureLinePoint(int stationIndex, int linkIndex, int pointIndex, ExportCalculatedPoint point)
        {
            StationIndex = stationIndex;
            LinkIndex = linkIndex;
            PointIndex = pointIndex;
            Point = point;
        }

        public RawFeatureLinePoint(int stationIndex, int linkIndex, int pointIndex, ExportCalculatedPoint point,
            RawFeatureLine sourceRawFeatureLine, ExportCorridorStrip sourceStrip)
            : this(stationIndex, linkIndex, pointIndex, point)
        {
            SourceRawFeatureLine = sourceRawFeatureLine;
            SourceStrip = sourceStrip;
        }
    }
}
