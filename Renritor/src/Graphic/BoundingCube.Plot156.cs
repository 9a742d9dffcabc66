namespace Renritor.Graphic
{
    public partial class BoundingCube
    {
        /// <summary>The box's extent along X.</summary>
        public double Width
        {
            get { return MaxX - MinX; }
        }

        /// <summary>The box's extent along Y.</summary>
        public double Height
        {
            get { return MaxY - MinY; }
        }
    }
}
