/*
 * Defines integer codes for coordinate-system units as public constants. Linear units are numbered
 * from 1 upward, angular units from 1001 upward, and 0 stands for an unknown unit. The class holds
 * no state and has no methods, so callers compare or pass these integers directly.
 */
namespace Autodesk.Gis.Map.Survey
{
    /// <summary>
    /// The class has no access modifier, so only code in the same assembly can use it. Because the
    /// values are const, they are compiled into each call site, and changing a number means
    /// rebuilding every user.
    /// </summary>
    class CoordinateSystemUnitCode
    {
        /// <summary>
        /// Linear
        /// </summary>
        public const int Meter = 1;
        /// <summary>
        /// Linear codes run consecutively from 1 to 50 with no gaps or repeats.
        /// </summary>
        public const int Foot = 2;
        public const int Inch = 3;
        public const int IFoot = 4;
        public const int ClarkeFoot = 5;
        public const int IInch = 6;
        public const int Centimeter = 7;
        public const int Kilometer = 8;
        public const int Yard = 9;
        public const int SearsYard = 10;
        public const int Mile = 11;
        public const int IYard = 12;
        public const int IMile = 13;
        public const int Knot = 14;
        public const int NautM = 15;
        public const int Lat66 = 16;
        public const int Lat83 = 17;
        public const int Decimeter = 18;
        public const int Millimeter = 19;
        public const int Dekameter = 20;
        public const int Hectometer = 21;
        public const int GermanMeter = 22;
        public const int CaGrid = 23;
        public const int ClarkeChain = 24;
        public const int GunterChain = 25;
        public const int BenoitChain = 26;
        public const int SearsChain = 27;
        public const int ClarkeLink = 28;
        public const int GunterLink = 29;
        public const int BenoitLink = 30;
        public const int SearsLink = 31;
        public const int Rod = 32;
        public const int Perch = 33;
        public const int Pole = 34;
        public const int Furlong = 35;
        public const int Rood = 36;
        public const int CapeFoot = 37;
        public const int Brealey = 38;
        public const int SearsFoot = 39;
        public const int GoldCoastFoot = 40;
        public const int MicroInch = 41;
        public const int IndianYard = 42;
        public const int IndianFoot = 43;
        public const int IndianFt37 = 44;
        public const int IndianFt62 = 45;
        public const int IndianFt75 = 46;
        public const int IndianYd37 = 47;
        /// <summary>
        /// Decameter (48) and Dekameter (20) are separate codes, so comparing one against the other
        /// never matches.
        /// </summary>
        public const int Decameter = 48;
        public const int InternationalChain = 49;
        public const int InternationalLink = 50;

        /// <summary>
        /// Angular
        /// </summary>
        public const int Degree = 1001;
        /// <summary>
        /// Angular codes run from 1001 to 1011, so the number alone tells angular codes apart from
        /// linear ones (1 to 50).
        /// </summary>
        public const int Grad = 1002;
        public const int Grade = 1003;
        public const int MapInfo = 1004;
        public const int Mil = 1005;
        public const int Minute = 1006;
        public const int Radian = 1007;
        public const int Second = 1008;
        public const int Decisec = 1009;
        public const int Centisec = 1010;
        public const int Millisec = 1011;

        /// <summary>
        /// Unknown is 0, which lies outside both ranges, so an int that was never assigned reads as
        /// Unknown.
        /// </summary>
        public const int Unknown = 0;
    }
}
