namespace Renritor.Map.Gws
{
    /// <summary>
    /// This object implements a window with the help of min and max values for X and Y.
    /// </summary>
    public class GwsWindow
    {
        /// <summary>
        /// Initializes an instance of GwsWindow with the window's bounds.
        /// </summary>
        /// <param name="minX">The minimum X value.</param>
        /// <param name="minY">The minimum Y value.</param>
        /// <param name="maxX">The maximum X value.</param>
        /// <param name="maxY">The maximum Y value.</param>
        public GwsWindow(double minX,
                         double minY,
                         double maxX,
                         double maxY)
        {
            // Swapping the bounds keeps MinX <= MaxX whatever order they were passed in; for
            // example (5, 0, 1, 2) gives MinX 1 and MaxX 5.
            if (minX < maxX)
            {
                m_minX = minX;
                m_maxX = maxX;
            }
            else
            {
                m_minX = maxX;
                m_maxX = minX;
            }

            // The Y bounds are normalised the same way; equal values go through the else branch
            // and give a zero-height window.
            if (minY < maxY)
            {
                m_minY = minY;
                m_maxY = maxY;
            }
            else
            {
                m_minY = maxY;
                m_maxY = minY;
            }
        }

        /// <summary>
        /// Returns the window's minimum X value.
        /// </summary>
        public double MinX
        {
            get { return m_minX; }
        }

        /// <summary>
        /// Returns the window's minimum Y value.
        /// </summary>
        public double MinY
        {
            get { return m_minY; }
        }

        /// <summary>
        /// Returns the window's maximum X value.
        /// </summary>
        public double MaxX
        {
            get { return m_maxX; }
        }

        /// <summary>
        /// Returns the window's maximum Y value.
        /// </summary>
        public double MaxY
        {
            get { return m_maxY; }
        }

        private double m_minX;
        private double m_minY;
        private double m_maxX;
        private double m_maxY;
    }
}
