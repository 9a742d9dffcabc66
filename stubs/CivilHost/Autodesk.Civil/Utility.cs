// Stand-in for the civil add-on's geometry helpers (Autodesk.Civil.Utility).
using System;

namespace Autodesk.Civil
{
    public static class Utility
    {
        /// <summary>The point at the distance from the point (x, y[, z]) in the direction (radians
        /// from the x axis); z is kept.</summary>
        public static double[] PolarPoint(double[] point, double angle, double distance)
        {
            double[] result = (double[])point.Clone();
            result[0] = point[0] + distance * Math.Cos(angle);
            result[1] = point[1] + distance * Math.Sin(angle);
            return result;
        }
    }
}
