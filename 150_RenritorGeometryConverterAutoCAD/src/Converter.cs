using System;
using Renritor.GeometryConverter.API;
using Renritor.Graphic;
using ApiGeometry = Renritor.Graphic.Geometry;
using Quadator = Autodesk.AutoCAD;
using QuadatorExceptionServices = Autodesk.AutoCAD.ExceptionServices;
using QuadatorDBServices = Autodesk.AutoCAD.DatabaseServices;
using QuadatorGeometry = Autodesk.AutoCAD.Geometry;
using QuadatorEntity = Autodesk.AutoCAD.DatabaseServices.Entity;
using QuadatorPolyline = Autodesk.AutoCAD.DatabaseServices.Polyline;
using QuadatorPolyline3d = Autodesk.AutoCAD.DatabaseServices.Polyline3d;
using System.Reflection;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;

namespace Renritor.GeometryConverter.AutoCAD
{
  public class Converter : IConverter
  {
    #region Attributes
    PolylineConverter m_LineStringConverter;
    #endregion
    #region Constructor
    public Converter()
    {
      m_LineStringConverter = new PolylineConverter();
    }
    #endregion
    #region IConverter Members

    /// <summary>
    /// Checks whether the specified geometry can be converted to the specified destination type. 
    /// </summary>
    public virtual bool CanConvertFrom(object geometry, Type destionationType)
    {
      // Performs the whole conversion only to test whether the result is non-null.
      return null != ConvertFrom( geometry, destionationType );
    }
    /// <summary>
    /// Checks whether the specified geometry can be converted to 
    /// the specified destination type.
    /// </summary>
    public virtual bool CanConvertFrom(object geometry)
    {
            return (null != ConvertFrom(geometry));
        }

    /// <summary>
    /// Converts the specified AutoCAD object to a Renritor.Graphic.Geometry of the specified type.
    /// Returns null if it can't convert to the specified type.
    /// </summary>
    public virtual Renritor.Graphic.Geometry ConvertFrom(object geometry, Type destionationType)
    {
      if(null == geometry)
      {
        throw new ArgumentNullException( "geometry" );
      }
      if(null == destionationType)
      {
        throw new ArgumentException( "destinationType" );
      }
      // The general conversion is tried first; a polygon is built only when its result type
      // differs from the one asked for.
      Renritor.Graphic.Geometry result = ConvertFrom( geometry );
      // The match is exact, so a subtype of destionationType does not count as a match.
      if( result == null || result.GetType() != destionationType )
      {
        //we handle special cases where a polyline can be a Polygon
        if ( geometry.GetType() == typeof( QuadatorPolyline ) 
          && destionationType == typeof( Polygon ))
        {
          return m_LineStringConverter.ToPolygonFromPolyline( geometry as QuadatorPolyline );
        } 
        else if ( geometry.GetType() == typeof( QuadatorPolyline3d )
          && destionationType == typeof( Polygon ) )
        {
          // Any other source or target combination falls through to null.
          return m_LineStringConverter.ToPolygonFromPolyline3d( geometry as QuadatorPolyline3d );
        }
      }
      else
      {
        return result;
      }
      return null;
    }

    /// <summary>
    /// Converts the specified AutoCAD object to a Renritor.Graphic.Geometry.
    /// Returns null if no structure in known for this object.
    /// </summary>
    public virtual Renritor.Graphic.Geometry ConvertFrom(object geometry)
    {
      if(null == geometry)
      {
        throw new ArgumentNullException( "geometry" );
      }
      Renritor.Graphic.Geometry result = null;
      DBObject entity = geometry as DBObject;
      if ( entity != null )
      {
        result = this.m_LineStringConverter.ConvertRenritorGeometry( entity );
      }
      return result;
    }

  /// <summary>
    /// Checks whether the specified geometry can be converted to 
    /// the specified destination type. But only for the specified dimensionality.
    /// </summary>
    public virtual bool CanConvertTo(Renritor.Graphic.Geometry geometry, Type destinationType, Dimensionality dimensionality)
    {
      if (Dimensionality.Dimension2d == dimensionality)
      {
        // Any other dimensionality is refused.
        return CanConvertTo(geometry, destinationType);
      }
      return false;
    }

    /// <summary>
    /// Checks whether the specified geometry can be converted to 
    /// the specified destination type.
    /// </summary>
    public virtual bool CanConvertTo(Renritor.Graphic.Geometry geometry, Type destinationType)
    {
      object result = ConvertTo(geometry , destinationType);
      IDisposable disposable = result as IDisposable;
      if (disposable != null) disposable.Dispose();
      return null!=result;
    }

    /// <summary>
    /// Determines if this instance can convert to.
    /// </summary>
    /// <param name="geometry">a renritor graphic object.</param>
    /// <returns>
    /// 	<c>true</c> if this instance can convert to the specified geometry and destination type; otherwise, <c>false</c>.
    /// </returns>
    public virtual bool CanConvertTo(Renritor.Graphic.Geometry geometry)
    {
      object result = ConvertTo(geometry );
      IDisposable disposable = result as IDisposable;
      if (disposable != null) disposable.Dispose();
      return null != result;
    }

    /// <summary>
    /// Converts the specified Renritor.Graphic.Geometry to an AutoCAD object of the specified type.
    /// Returns null if it can't convert to the specified type.
    /// </summary>
    public virtual object ConvertTo(Renritor.Graphic.Geometry geometry, Type destinationType, Dimensionality dimensionality)
    {
      if (Dimensionality.Dimension2d == dimensionality)
      {
        return ConvertTo(geometry, destinationType);
      }
      return null;
    }

    /// <summary>
    /// Converts the specified Renritor.Graphic.Geometry to an AutoCAD object of the specified type.
    /// Returns null if cannot convert to the specified type.
    /// </summary>
    public virtual object ConvertTo(Renritor.Graphic.Geometry geometry, Type destinationType)
    {
      if( null == (object)geometry)
      {
        throw new ArgumentNullException( "geometry" );
      }
      if(null == destinationType)
      {
        throw new ArgumentException( "destinationType" );
      }
      // A line string normally becomes a 2D Polyline; Polyline3d is built only when asked for by
      // type.
      object result = ConvertTo(geometry);
      if( result == null || result.GetType() != destinationType )
     {
       IDisposable disposable = result as IDisposable;
       if (disposable != null) disposable.Dispose();
       if ( geometry is LineString && destinationType == typeof( QuadatorPolyline3d ) )
       {
         LineString lineString = (LineString)geometry;
         return this.m_LineStringConverter.ToPolyline3d( lineString );
       }
     }
      else
      {
        return result;
      }
      return null;
    }

    public virtual object ConvertTo(Renritor.Graphic.Geometry geometry)
    {
      if( null == (object)geometry)
      {
        throw new ArgumentNullException( "geometry" );
      }
      // Polygon counts as a LineString here, so a polygon becomes a closed polyline.
      if( typeof(LineString).IsAssignableFrom( geometry.GetType() ) )
      {
        LineString lineString = (LineString)geometry;
        return this.m_LineStringConverter.Convert( lineString );
      }
      return null;
    }

    #endregion
  }

}
