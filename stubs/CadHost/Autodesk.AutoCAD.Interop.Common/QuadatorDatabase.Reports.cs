// Stand-in for the CAD program's COM automation as the civil reports draw with it
// (Autodesk.AutoCAD.Interop.Common): circles, true colours (AcCmColor, made by
// GetInterfaceObject from its ProgId, made by QuadatorApplication.Export3D.cs) and the extend option of IntersectWith.
using System;
using System.Linq;
using System.Runtime.InteropServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.AutoCAD.Interop.Common
{
    public enum AcExtendOption { acExtendNone = 0, acExtendThisEntity = 1, acExtendOtherEntity = 2, acExtendBoth = 3 }

    /// <summary>A true colour, set from red, green and blue.</summary>
    [ProgId("AutoCAD.AcCmColor.24")]
    public class QuadatorAcCmColor
    {
        public int Red { get; private set; }
        public int Green { get; private set; }
        public int Blue { get; private set; }

        public void SetRGB(int red, int green, int blue)
        {
            Red = red;
            Green = green;
            Blue = blue;
        }
    }

    public partial class QuadatorEntity
    {
        public QuadatorAcCmColor TrueColor
        {
            get
            {
                QuadatorAcCmColor color = new QuadatorAcCmColor();
                System.Drawing.Color value = ((Entity)Object).Color == null ? System.Drawing.Color.White : ((Entity)Object).Color.ColorValue;
                color.SetRGB(value.R, value.G, value.B);
                return color;
            }
            set { ((Entity)Object).Color = Colors.Color.FromRgb((byte)value.Red, (byte)value.Green, (byte)value.Blue); }
        }
    }

    public class QuadatorCircle : QuadatorEntity
    {
        internal QuadatorCircle(ObjectId id) : base(id) { }
    }

    public partial class QuadatorModelSpace
    {
        public QuadatorCircle AddCircle(object center, double radius)
        {
            double[] c = ((System.Collections.IEnumerable)center).Cast<object>().Select(Convert.ToDouble).ToArray();
            // A centre of two values is taken here with Z set to 0, while the CAD program's
            // automation expects an array of three doubles for the centre.
            Circle circle = new Circle(new Point3d(c[0], c[1], c.Length > 2 ? c[2] : 0), Vector3d.ZAxis, radius);
            Add(circle);
            return new QuadatorCircle(circle.ObjectId);
        }
    }
}

namespace Autodesk.AutoCAD.Interop
{
    public partial interface IQuadatorApplication
    {
        object GetInterfaceObject(string progId);
    }
}

namespace Autodesk.AutoCAD.DatabaseServices
{
    /// <summary>A circle; its parameter is the angle from the X axis.</summary>
    [Serializable]
    public sealed class Circle : Curve
    {
        public Circle() { }

        /// <summary>
        /// The normal is ignored in this stub, so every circle lies parallel to the XY plane at
        /// Center.Z, unlike the CAD program's Circle, which keeps the given normal.
        /// </summary>
        public Circle(Point3d center, Vector3d normal, double radius)
        {
            Center = center;
            Radius = radius;
        }

        public Point3d Center { get; set; }

        public double Radius { get; set; }

        public override double EndParam { get { return 2 * Math.PI; } }

        public override Point3d GetPointAtParameter(double value) { return new Point3d(Center.X + Radius * Math.Cos(value), Center.Y + Radius * Math.Sin(value), Center.Z); }
    }
}

namespace Autodesk.AutoCAD.Geometry
{
    public partial class Point2dCollection
    {
        public void Clear() { points.Clear(); }

        public bool Contains(Point2d value) { return points.Contains(value); }
    }
}
