/*
 * Translates between AutoCAD polylines and Renritor line strings in both directions. Toward
 * AutoCAD, Convert walks the Renritor points and folds each point marked Arc, together with the
 * point after it, into one bulged vertex whose bulge comes from Calculate. Toward Renritor,
 * ToPolygonFromPolyline and CreateRenritorLineString walk the vertices and expand each bulged
 * segment into a Line start, an Arc middle point from Calculate3rdPoint and an End point, sharing
 * each arc's end with the next arc's start. ToPolyline3d builds an open 3D polyline from the raw
 * coordinates. The two-argument Convert rewrites the polyline it is given, and the other builders
 * return new objects.
 */
using System;
using Renritor.GeometryConverter.API;
using Renritor.Graphic;
using ApiGeometry = Renritor.Graphic.Geometry;
using Quadator = Autodesk.AutoCAD;
using QuadatorExceptionServices=Autodesk.AutoCAD.ExceptionServices;
using QuadatorDBServices = Autodesk.AutoCAD.DatabaseServices;
using QuadatorGeometry = Autodesk.AutoCAD.Geometry;
using QuadatorEntity=Autodesk.AutoCAD.DatabaseServices.Entity;
using QuadatorPolyline=Autodesk.AutoCAD.DatabaseServices.Polyline;
using QuadatorPolyline3d = Autodesk.AutoCAD.DatabaseServices.Polyline3d;
using System.Reflection;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;

namespace Renritor.GeometryConverter.AutoCAD
{
  /// <summary>
  /// A converter from AutoCAD polylines to Renritor LineString and opposite.
  /// </summary>
	partial class PolylineConverter
	{
		/// <summary>
		/// Converts the specified renritor LineString in AutoCAD Polyline
		/// </summary>		
    public void Convert( QuadatorPolyline existingPolyline, Renritor.Graphic.LineString lineString )
    {
      // An empty line string returns at once and leaves the given polyline and its old vertices
      // untouched.
      int iToDo = lineString.Count;
      if ( iToDo > 0 )
      {
        // Clears the old vertices so the polyline holds only the points converted here, and vertex
        // indices below start at 0.
        existingPolyline.Reset(false, 0);

        LinePoint point = lineString[ 0 ];
        Autodesk.AutoCAD.Geometry.Point2d ActPoint = new Autodesk.AutoCAD.Geometry.Point2d( point.X, point.Y );

        // i indexes the Renritor points and j the polyline vertices. They drift apart by one for
        // every arc, because start, middle and end become only two vertices.
        int i = 1;
        int j = 0;
        while ( i < iToDo )
        {
          point = lineString[ i ];
          Autodesk.AutoCAD.Geometry.Point2d NextPoint = new Autodesk.AutoCAD.Geometry.Point2d( point.X, point.Y );
          double bulge = 0.0;
          // A point marked Arc is the middle of an arc, so the point after it is the arc's end.
          // The bulge goes on the start vertex and the end becomes the next start. Example: A
          // (Line), M (Arc), B (End) yields vertex A with the computed bulge, then vertex B.
          if ( point.Interpretation == Interpretations.Arc )
          {
            point = lineString[ ++i ];
            Autodesk.AutoCAD.Geometry.Point2d ArcPoint = new Autodesk.AutoCAD.Geometry.Point2d( point.X, point.Y );
            bulge = this.Calculate( ActPoint, NextPoint, ArcPoint );
            NextPoint = ArcPoint;
          }
          // Each vertex is the start of a segment and carries that segment's bulge, 0.0 for a
          // straight one.
          existingPolyline.AddVertexAt( j++, ActPoint, bulge, -1.0, -1.0 );
          ActPoint = NextPoint;
          i++;
        }
        // A Polygon drops its final point and is marked closed, so the closing segment runs back
        // to the first vertex; this relies on the ring's last point repeating its first. An open
        // line string instead gets its final point as a last vertex with zero bulge.
        if ( typeof( Polygon ).IsAssignableFrom( lineString.GetType() ) )
        {
          existingPolyline.Closed = true;
        }
        else 
          existingPolyline.AddVertexAt( j, ActPoint, 0.0, -1.0, -1.0 );
          
        existingPolyline.MinimizeMemory();
      }
    }

    /// <summary>
    /// Converts the specified renritor LineString in a new AutoCAD Polyline.
    /// </summary>		
    public QuadatorEntity Convert( Renritor.Graphic.LineString lineString )
    {

      // The polyline is created outside any database, so the caller owns it and must add it to one
      // or dispose of it.
      QuadatorPolyline aPoly = new QuadatorPolyline();
      this.Convert( aPoly, lineString );
      return aPoly;
    }

    /// <summary>
    /// Converts the specified AutoCAD polyline in a RenriTor Polygon.
    /// </summary>
    internal Renritor.Graphic.Polygon ToPolygonFromPolyline3d( Polyline3d polyline )
    {
      // Relies on ConvertRenritorGeometry returning a LineString for a Polyline3d; any other
      // result makes the cast throw.
      Polygon polygon = new Polygon( (LineString)this.ConvertRenritorGeometry( polyline ) );

      return polygon;
    }

    /// <summary>
    /// Converts the specified AutoCAD polyline in a RenriTor Polygon.
    /// </summary>
    internal Renritor.Graphic.Polygon ToPolygonFromPolyline( QuadatorPolyline polyline )
    {
      Polygon polygon = new Polygon();
      // Set when the next vertex has already been written as the End of the current arc, so its
      // own pass skips it once instead of adding it twice.
      bool lastPointWasARealPoint = false;

      Point2d point;
      for ( int iPoint = 0, iToDo = polyline.NumberOfVertices; iPoint < iToDo; ++iPoint )
      {
        point = polyline.GetPoint2dAt( iPoint );
        double bulge = polyline.GetBulgeAt( iPoint );
        if ( bulge == 0.0 )
        {
          if ( !lastPointWasARealPoint )
            polygon.Add( new LinePoint( point.X, point.Y ) );
          else
            lastPointWasARealPoint = false;
        }
        else
        {
          Point2d point2;
          Point2d point3;
          // The segment from the last vertex ends at vertex 0, which lets the closing segment of a
          // closed polyline be an arc.
          int iPoint2 = ( iPoint + 1 != iToDo ) ? ( iPoint + 1 ) : 0;
          point2 = polyline.GetPoint2dAt( iPoint2 );
          // The arc's middle point, so a bulged segment becomes start (Line), middle (Arc) and,
          // below, end (End).
          point3 = this.Calculate3rdPoint( point, point2, bulge );
          polygon.Add( new LinePoint( point.X, point.Y, Interpretations.Line ) );
          polygon.Add( new LinePoint( point3.X, point3.Y, Interpretations.Arc ) );

          bool bShouldStop = false;
          lastPointWasARealPoint = ( polyline.GetBulgeAt( iPoint2 ) == 0.0 ); // next is a linepoint 
          // When the next vertex is bulged too, its own pass writes it as the next arc's Line
          // start, so no End is added here. An open polyline whose next vertex is its last is the
          // exception: that vertex is written as End and the loop stops, so it never starts an
          // arc.
          if ( !lastPointWasARealPoint && iPoint2 != 0 )
          {
            bShouldStop = ( iPoint2 == iToDo - 1 ) && !polyline.Closed;
            if ( !bShouldStop )
              continue;
          }
          polygon.Add( new LinePoint( point2.X, point2.Y, Interpretations.End ) );
          if ( bShouldStop )
            break;
        }
      }
      // A polyline with no vertices ends here with a ConversionException rather than an empty
      // polygon.
      if ( polygon.Count == 0 )
      {
        throw new API.ConversionException( "The linestring created from a AutoCAD polyline does not contain any vertices" );
      }
      // Closed polyline A (bulge 0), B (bulge 0.5), C (bulge 0): the loop yields A, B, the arc
      // middle and C as End, then skips C's own pass. The first point A is appended here because C
      // differs from it.
      if ( polyline.Closed )
      {
        LinePoint firstPoint = polygon[ 0 ];
        LinePoint lastPoint = polygon[ polygon.Count - 1 ];
        //close polygon if needed
        if ( firstPoint.X != lastPoint.X || firstPoint.Y != lastPoint.Y )
          polygon.Add( new LinePoint( firstPoint.X, firstPoint.Y ) );
      }

      return polygon;
    }

    internal QuadatorEntity ToPolyline3d( LineString lineString )
    {
      // Only coordinates are copied and interpretations are ignored, so an arc's middle point
      // becomes an ordinary vertex joined by straight segments.
      QuadatorGeometry.Point3d[] points = new QuadatorGeometry.Point3d[lineString.Count];
      for ( int i = 0; i < lineString.Count; i++ )
      {
        LinePoint point = lineString.GetVertexAt( i );
        points[i] = new QuadatorGeometry.Point3d( point.X, point.Y, point.Z );
      }
      QuadatorGeometry.Point3dCollection points3d = new QuadatorGeometry.Point3dCollection( points );

      // Closed is passed as false, so the result is open even when the input is a Polygon, and
      // like Convert it sits in no database.
      Polyline3d poly = new Polyline3d( QuadatorDBServices.Poly3dType.SimplePoly, points3d, false );
      return poly;
    }
    
		/// <summary>
		/// Creates a RenriTor LineString based on an AutoCAD polyline
		/// </summary>
		protected Renritor.Graphic.LineString CreateRenritorLineString( Polyline polyline )
		{
      // Builds the same Line/Arc/End sequence as ToPolygonFromPolyline, but into a plain
      // LineString.
      Renritor.Graphic.LineString lineString = new Renritor.Graphic.LineString();
		  bool lastPointWasARealPoint = false;

      Point2d point;
      for ( int iPoint = 0, iToDo = polyline.NumberOfVertices; iPoint < iToDo; ++iPoint )
      {
        point = polyline.GetPoint2dAt( iPoint );
        // The last vertex of an open polyline starts no segment, so its stored bulge is treated as
        // zero and the vertex is added as a plain point.
        double bulge = ( iPoint + 1 == iToDo && !polyline.Closed ) ? 0.0 : polyline.GetBulgeAt( iPoint );
        if ( bulge == 0.0 )
        {
          if ( !lastPointWasARealPoint )
            lineString.Add( new LinePoint( point.X, point.Y ) );
          else
            lastPointWasARealPoint = false;
        }
        else
        {
          Point2d point2;
          Point2d point3;
          int iPoint2 = (iPoint+1!=iToDo)?(iPoint+1):0;
          point2 = polyline.GetPoint2dAt(iPoint2);
          point3 = this.Calculate3rdPoint(point, point2, bulge);
          lineString.Add( new LinePoint( point.X, point.Y, Interpretations.Line ) );
          lineString.Add( new LinePoint( point3.X, point3.Y, Interpretations.Arc ) );

          bool bShouldStop = false;
          // With B and C both bulged, B's pass adds only B and its middle point. C's pass then
          // adds C as Line, which serves as both the end of the first arc and the start of the
          // second.
          lastPointWasARealPoint = ( polyline.GetBulgeAt( iPoint2 ) == 0.0 ); // next is a linepoint 
          if ( !lastPointWasARealPoint && iPoint2 != 0 )
          {
            bShouldStop = (iPoint2 == iToDo - 1) && !polyline.Closed;
            if ( !bShouldStop )
              continue;
          }
          lineString.Add( new LinePoint( point2.X, point2.Y, Interpretations.End ) );
          if ( bShouldStop )
            break;
        }
      }
		  if ( lineString.Count == 0 )
		  {
        throw new API.ConversionException( "The linestring created from a AutoCAD polyline does not contain any vertices" );
		  }
      // A closed polyline ending on an arc already ends on its first point, because the End
      // written from vertex 0 repeats it, so no extra point is appended then.
      if ( polyline.Closed )
      {
        LinePoint firstPoint = lineString[ 0 ];
        LinePoint lastPoint = lineString[ lineString.Count - 1 ];
        //close polygon if needed
        if ( firstPoint.X != lastPoint.X || firstPoint.Y != lastPoint.Y )
          lineString.Add( new LinePoint( firstPoint.X, firstPoint.Y ) );
      }

      return lineString;
		}

    /// <summary>
    /// Calculates the point on the arc between 2 points from the bulge
    /// </summary>
    protected Point2d Calculate3rdPoint( Point2d pointN1, Point2d pointN2, double bulge )
    {
      Vector2d pn1 = new Vector2d( pointN1.X, pointN1.Y );
      Point2d nearCenter;
      Vector2d vectorToDo, delta, vectorToDo1;
      double halfLenght;

      Vector2d pn2 = new Vector2d( pointN2.X, pointN2.Y );
      vectorToDo = pn2 - pn1;
      // The result lies a sagitta's length (bulge times half the chord) from the chord midpoint
      // along the chord's normal, and the bulge sign chooses the side. Example: (0,0) to (2,0)
      // with bulge 1 gives a point one unit off the chord at x 1, the top of a semicircle.
      halfLenght = vectorToDo.Length * bulge * 0.5;
      vectorToDo1 = vectorToDo.GetNormal().GetPerpendicularVector() * -halfLenght;
      delta = vectorToDo / 2;
      Vector2d pn = pn1 + delta + vectorToDo1;
      nearCenter = new Point2d( pn.X, pn.Y );
      return nearCenter;
    }

    /// <summary>
    /// Calculates the bulge between 2 points
    /// </summary>
    private double Calculate( Point2d PointN1, Point2d PointN2, Point2d ArcPoint )
    {

      double r;
      bool positiveBulge;
      double num3;
      double num4;
      double num8;
      double num10;
      double centerX;
      double centerY;

      // arcDx and arcDy span start to arc point. Their length is also the divisor of the final
      // result, so the first stage only settles the sign.
      double arcDx = ArcPoint.X - PointN1.X;
      double arcDy = ArcPoint.Y - PointN1.Y;
      if ( arcDx == 0.0 )
      {
        // positiveBulge records on which side of the start-to-middle line the end point lies, which sets
        // the bulge sign.
        positiveBulge = ( ( PointN1.Y < ArcPoint.Y ) ^ ( PointN1.X > PointN2.X ) );
      }
      else
      {
        // A horizontal start-to-arc-point line needs no slope, and the side follows from comparing
        // coordinates.
        if ( arcDy == 0.0 )
        {
          positiveBulge = ( ( PointN1.X < ArcPoint.X ) ^ ( PointN1.Y < PointN2.Y ) );
        }
        else
        {
          double num5;
          double num6;
          // num8 is the slope of the start-to-arc-point line and num7 the slope perpendicular to
          // it. (num6, num4) ends up as the foot of the perpendicular dropped from the end point
          // onto that line.
          num8 = arcDy / arcDx;
          double num7 = -1.0 / num8;
          double num9 = PointN1.X * num8;
          double x = num9 - PointN1.Y;
          num10 = x - ( PointN2.X * num7 );
          num6 = ( PointN2.Y + num10 ) / ( num8 - num7 );
          num5 = ( num6 - PointN1.X ) * num8;
          num4 = PointN1.Y + num5;
          // Whether the end point lies above or below that foot, read together with the direction
          // of travel along x, fixes the sign.
          if ( PointN1.X < ArcPoint.X )
          {
            positiveBulge = ( PointN2.Y < num4 );
          }
          else
          {
            if ( PointN1.X > ArcPoint.X )
            {
              positiveBulge = ( PointN2.Y > num4 );
            }
            else
            {
              positiveBulge = ( ( PointN1.Y < ArcPoint.Y ) ^ ( num6 > PointN2.X ) );
            }
          }
        }
      }
      // The centre is where the perpendicular bisectors of start-to-end and end-to-arc-point meet.
      // Each bisector slope is the negative reciprocal of its chord's slope and becomes infinite
      // for a horizontal chord of non-zero length.
      double chordMidX = ( PointN1.X + PointN2.X ) * 0.5;
      double chordMidY = ( PointN1.Y + PointN2.Y ) * 0.5;
      double num15 = PointN1.X - PointN2.X;
      double chordBisectorSlope = num15 / ( PointN2.Y - PointN1.Y );
      double endArcMidX = ( PointN2.X + ArcPoint.X ) * 0.5;
      double endArcMidY = ( PointN2.Y + ArcPoint.Y ) * 0.5;
      double num19 = PointN2.X - ArcPoint.X;
      double endArcBisectorSlope = num19 / ( ArcPoint.Y - PointN2.Y );
      // Example: start (0,0), arc point (1,1), end (2,0). The first bisector is vertical, so
      // centerX is 1, and the second bisector, slope 1 through (1.5,0.5), gives centerY 0, a
      // centre of (1,0).
      if ( double.IsInfinity( chordBisectorSlope ) )
      {
        centerX = chordMidX;
        centerY = ( ( chordMidX - endArcMidX ) * endArcBisectorSlope ) + endArcMidY;
      }
      else
      {
        double num21;
        if ( double.IsInfinity( endArcBisectorSlope ) )
        {
          num21 = endArcMidX;
        }
        else
        {
          // The x where the two bisector lines cross, solved from their point-slope forms.
          num21 = ( ( ( chordMidX * chordBisectorSlope ) - chordMidY ) - ( endArcMidX * endArcBisectorSlope ) + endArcMidY ) / ( chordBisectorSlope - endArcBisectorSlope );
        }
        centerX = num21;
        centerY = ( ( centerX - chordMidX ) * chordBisectorSlope ) + chordMidY;
      }
      // (num4, num3) is the start-to-arc-point vector turned a quarter turn, in the direction
      // picked by the sign.
      if ( positiveBulge )
      {
        num4 = ArcPoint.Y - PointN1.Y;
        num3 = PointN1.X - ArcPoint.X;
      }
      else
      {
        num4 = PointN1.Y - ArcPoint.Y;
        num3 = ArcPoint.X - PointN1.X;
      }
      double startArcLength = System.Math.Sqrt( ( num3 * num3 ) + ( num4 * num4 ) );
      num10 = centerY - PointN2.Y;
      num8 = centerX - PointN2.X;
      // Scales that turned vector to the radius, which is the centre's distance from the end
      // point.
      double radiusRatio = System.Math.Sqrt( ( num10 * num10 ) + ( num8 * num8 ) ) / startArcLength;
      // num8 and num10 run from the point one radius out from the centre along the turned vector
      // to the midpoint of the start-to-arc-point chord. r below is the length of that offset.
      num8 = ( ( ( ( PointN1.X + ArcPoint.X ) * 0.5 ) - ( ( radiusRatio * num4 ) + centerX ) ) );
      num10 = ( ( ( ( PointN1.Y + ArcPoint.Y ) * 0.5 ) - ( ( radiusRatio * num3 ) + centerY ) ) );
      if ( positiveBulge )
      {
        // r is the signed distance from the centre to the chord between start and middle; positive
        // when positiveBulge is set.
        r = System.Math.Sqrt( ( num10 * num10 ) + ( num8 * num8 ) );
      }
      else
      {
        r = -System.Math.Sqrt( ( num10 * num10 ) + ( num8 * num8 ) );
      }

      // Result is twice r divided by the start-to-arc-point chord length, with its sign carried by
      // r.
      return ( r * 2.0 ) / System.Math.Sqrt( ( arcDy * arcDy ) + ( arcDx * arcDx ) );
    }
	}
}
