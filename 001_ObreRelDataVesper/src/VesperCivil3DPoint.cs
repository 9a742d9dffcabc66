/*
 * Holds one point as a name, raw description, number, rotation and a four-slot array of
 * coordinates. The parameterless constructor leaves every slot at 0 and the strings null.
 */
namespace ObreRel.Data.Vesper
{
    public class VesperCivil3DPoint
    {
        #region Attributes
        /// <summary>
        /// Slots 0 to 2 hold x, y and z, and slot 3 the rotation. The array is exposed by
        /// reference, so callers edit it in place, and setting Rotation later does not change slot
        /// 3.
        /// </summary>
        readonly double[] _point = new double[4];
        #endregion

        #region Properties

        public string Name { get; set; }

        public string RawDescription { get; set; }

        public int Number { get; set; }

        public double[] Point
        {
            get { return _point; }
        }

        public double Rotation { get; set; }

        #endregion

        #region Constructor

        public VesperCivil3DPoint()
        {
        }

        public VesperCivil3DPoint(double x, double y, double z, double rotation, string name, string rawDescription,
                                  int number)
        {
            _point[0] = x;
            _point[1] = y;
            _point[2] = z;
            // Rotation is stored in both the array and the Rotation property.
            _point[3] = rotation;
            Rotation = rotation;
            Number = number;
            Name = name;
            RawDescription = rawDescription;
        }

        #endregion
    }
}
