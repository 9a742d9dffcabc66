/*
 * Serializes one roadway point to and from a binary stream and formats it as text. Write emits a
 * fixed block (Index, IsLoopPoint, three doubles), then a count and that many strings through
 * ExportElement. Read consumes the same layout in the same order, so the two methods must change
 * together.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace ObreRel.Civil3D.Export
{
    /// <summary>Holds and processes info about one roadway control point</summary>
    public class ExportRoadwayPoint
    {
        /// <summary>
        /// Returns the array itself, so callers can change its three values in place.
        /// </summary>
        public double[] StationOffsetElevation
        {
            get { return stationOffsetElevation; }
        }

        public List<string> RoadwayCodes
        {
            get { return roadwayCodes; }
        }
        public long Index { get; set; }
        public bool IsLoopPoint { get; set; }

        public void Write(BinaryWriter bw)
        {
            // write a fixed size binary struct of data
            bw.Write(Index);
            bw.Write(IsLoopPoint);
            for (int i = 0; i < 3; i++)
                bw.Write(stationOffsetElevation[i]);

            // now write out the variable length list of feature codes
            bw.Write(roadwayCodes.Count);
            for (int i = 0; i < roadwayCodes.Count; i++)
                ExportElement.WriteBinString(bw, roadwayCodes[i]);
        }

        /// <summary>
        /// Read appends to the existing code list without clearing it, so calling it on a point
        /// that already has codes keeps the old codes ahead of the new ones.
        /// </summary>
        public void Read(BinaryReader br)
        {
            Index = br.ReadInt64();
            IsLoopPoint = br.ReadBoolean();
            for (int i = 0; i < 3; i++)
                stationOffsetElevation[i] = br.ReadDouble();

            int length = br.ReadInt32();
            for (int i = 0; i < length; i++)
                roadwayCodes.Add(ExportElement.ReadBinString(br));
        }

        public string AsString()
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendFormat("   Index / Codes : {0} / {1}\n", Index, roadwayCodes.Count);
            sb.AppendFormat("   S,O,E,IsLoop  : {0}, {1}, {2}, {3}\n",
                stationOffsetElevation[0], stationOffsetElevation[1], stationOffsetElevation[2], IsLoopPoint);
            for (int i = 0; i < roadwayCodes.Count; i++)
                sb.AppendFormat("   [{0}] : {1}\n", i, roadwayCodes[i]);
            return sb.ToString();
        }
        /// <summary>
        /// Index 0 holds station, 1 offset and 2 elevation, matching the order in AsString.
        /// </summary>
        private readonly double[] stationOffsetElevation = new double[3];
        private readonly List<string> roadwayCodes = new List<string>();
    }
}
