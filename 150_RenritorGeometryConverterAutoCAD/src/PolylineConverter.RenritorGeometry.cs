using Renritor.Graphic;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace Renritor.GeometryConverter.AutoCAD
{
  partial class PolylineConverter
  {
    /// <summary>
    /// Creates the Renritor geometry of an AutoCAD object: a LineString for a polyline (arcs as
    /// start, middle and end points) or a 3D polyline (its vertices with Z; closed ones repeat
    /// their first vertex); null for any other object.
    /// </summary>
    internal Renritor.Graphic.Geometry ConvertRenritorGeometry( DBObject entity )
    {
      Polyline polyline = entity as Polyline;
      if ( polyline != null )
      {
        return this.CreateRenritorLineString( polyline );
      }
      Polyline3d polyline3d = entity as Polyline3d;
      if ( polyline3d != null )
      {
        LineString lineString = new LineString();
        int vertices = (int)polyline3d.EndParam + ( polyline3d.Closed ? 0 : 1 );
        for ( int i = 0; i < vertices; i++ )
        {
          Point3d point = polyline3d.GetPointAtParameter( i );
          lineString.Add( new LinePoint( point.X, point.Y, point.Z ) );
        }
        if ( polyline3d.Closed )
        {
          lineString.Add( new LinePoint( lineString[ 0 ].X, lineString[ 0 ].Y, lineString[ 0 ].Z ) );
        }
        return lineString;
      }
      return null;
    }
  }
}
