/*
 * Gives an elevation lookup by layer name and point that forwards to the three-argument overload,
 * always passing true.
 */
using System;

using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace ManagedInternal.Surface
{
    public partial class SurfaceManager
    {
        public static double GetElevation(string layerName, ValueType pt)
        {
            return GetElevation(layerName, pt, true);
        }
    }
}
