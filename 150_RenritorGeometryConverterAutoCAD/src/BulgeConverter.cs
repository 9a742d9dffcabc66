/*
 * Computes a point on a bulged polyline segment from the segment's two end points and its bulge,
 * for turning AutoCAD arcs into three-point form. The single static method holds no state and
 * repeats PolylineConverter.Calculate3rdPoint step for step.
 */
using Renritor.GeometryConverter.API;
using Renritor.Graphic;
using TGeometry = Renritor.Graphic.Geometry;
using Quadator = Autodesk.AutoCAD;
using QuadatorExceptionServices = Autodesk.AutoCAD.ExceptionServices;
using QuadatorDBServices = Autodesk.AutoCAD.DatabaseServices;
using QuadatorGeometry = Autodesk.AutoCAD.Geometry;
using QuadatorEntity = Autodesk.AutoCAD.DatabaseServices.Entity;
using QuadatorPolyline = Autodesk.AutoCAD.DatabaseServices.Polyline;
using QuadatorPolyline3d = Autodesk.AutoCAD.DatabaseServices.Polyline3d;
using QuadatorRPolygon = Autodesk.AutoCAD.DatabaseServices.Region;
using QuadatorDBText = Autodesk.AutoCAD.DatabaseServices.DBText;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.DatabaseServices;
namespace Renritor.GeometryConverter.AutoCAD
{
  /// <summary>
  /// Description résumée de BulgeConverter.
  /// </summary>
  public class BulgeConverter
  {
    public static Point2d Calculate3rdPoint(Point2d pointN1, Point2d pointN2, double bulge)
    {
      Vector2d pn1 = new Vector2d(pointN1.X, pointN1.Y);
      Point2d nearCenter;
      Vector2d vectorToDo, delta, vectorToDo1;
      double halfLenght;

      Vector2d pn2 = new Vector2d(pointN2.X, pointN2.Y);
      vectorToDo = pn2 - pn1;
      // halfLenght is the sagitta, which is the bulge times half the chord, so a bulge of 0 yields
      // the chord midpoint. Example: (0,0) to (4,0) with bulge 0.5 gives a sagitta of 1, which
      // puts the point at x 2, one unit off the chord.
      halfLenght = vectorToDo.Length * bulge * 0.5;
      vectorToDo1 = vectorToDo.GetNormal().GetPerpendicularVector() * -halfLenght;
      delta = vectorToDo / 2;
      Vector2d pn = pn1 + delta + vectorToDo1;
      nearCenter = new Point2d(pn.X, pn.Y);
      return nearCenter;
    }

  }
}
