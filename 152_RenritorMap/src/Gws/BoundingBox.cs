/*
 * Stores a rectangle as minimum and maximum X and Y values, set once in the constructor and read
 * back only through get-only properties.
 */
namespace Renritor.Map.Gws
{
    internal class BoundingBox
    {
        private double minX;
        private double minY;
        private double maxX;
        private double maxY;

        /// <summary>
        /// Arguments are stored as given; nothing checks that minX is at most maxX or that minY is
        /// at most maxY.
        /// </summary>
        public BoundingBox(double minX, double minY, double maxX, double maxY)
        {
            this.minX = minX;
            this.minY = minY;
            this.maxX = maxX;
            this.maxY = maxY;
        }

        public double MinX
        {
            get { return minX; }
        }

        public double MinY
        {
            get { return minY; }
        }

        public double MaxX
        {
            get { return maxX; }
        }

        public double MaxY
        {
            get { return maxY; }
        }
    }
}
