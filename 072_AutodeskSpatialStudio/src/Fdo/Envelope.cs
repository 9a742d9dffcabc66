namespace Autodesk.Spatial.Studio.Fdo
{
    /// <summary>
    /// This class contains all the information that is used to store the information related to the
    /// envelope for a given coordinate system.  This is referenced in the calcualtion of the empty data
    /// store.
    /// </summary>
    public class Envelope
	{
		/// <summary>
		/// All four bounds start at 0.0, so an untouched envelope is the single point at the
		/// origin; nothing enforces min not exceeding max.
		/// </summary>
		protected double minX, minY, maxX, maxY;

		public Envelope()
		{
			minX = minY = maxX = maxY = 0.0;
		}

		public double MinX
		{
			get { return minX; }
			set { minX = value; }
		}

		public double MinY
		{
			get { return minY; }
			set { minY = value; }
		}

		public double MaxX
		{
			get { return maxX; }
			set { maxX = value; }
		}

		public double MaxY
		{
			get { return maxY; }
			set { maxY = value; }
		}
    }
}
