/*
 * Holds one featureline point as a station, a break flag and X, Y, Z coordinates, serialized as
 * station, flag, then the three coordinates, which is 8 + 1 + 24 = 33 bytes per point with
 * BinaryWriter.
 */
using System;

using ObreRel.Data.Vesper;

namespace ObreRel.Civil3D.Export
{
    [Serializable]
    public class ExportFeatureLinePoint
    {
        /// <summary>
        /// The array reference is fixed, so callers set coordinates in place through XYZ and Read
        /// overwrites them.
        /// </summary>
        private readonly double[] xyz = new double[3];

        public double[] XYZ
        {
            get { return xyz; }
        }

        public double Station { get; set; }
        public bool IsBreak { get; set; }

        public void Write(System.IO.BinaryWriter bw)
        {
            bw.Write(Station);
            bw.Write(IsBreak);
            for (int i = 0; i < 3; i++)
                bw.Write(xyz[i]);
        }

        public void Read(System.IO.BinaryReader br)
        {
            Station = br.ReadDouble();
            IsBreak = br.ReadBoolean();
            for (int i = 0; i < 3; i++)
                xyz[i] = br.ReadDouble();
        }

        public string AsString()
        {
            return String.Format("{0} : {1}, {2}, {3}, {4}", Station, xyz[0], xyz[1], xyz[2], IsBreak);
        }

    }

}
