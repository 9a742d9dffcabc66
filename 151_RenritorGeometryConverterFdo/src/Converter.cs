/*
 * Converts geometries in both directions between FDO forms and the Renritor Geometry model, using
 * a new PolygonRingReader for each call so that no state is shared between calls. ConvertFrom
 * accepts a boxed IntPtr, an FDO IGeometry or an FGF byte array, and returns null for any other
 * input. ConvertTo handles Polygon, LineString and Point, and returns a boxed IntPtr from the
 * reader built with the requested dimensionality. Each Can* method runs the matching conversion
 * and only tests the result for null, so it costs as much as a real conversion.
 */
using OSGeo.FDO.Geometry;
using System;
using System.Runtime.InteropServices;
using Renritor.GeometryConverter.API;
using Renritor.Graphic;
using Dimensionality = Renritor.GeometryConverter.API.Dimensionality;

namespace Renritor.GeometryConverter.Fdo
{
	public partial class Converter : IConverter
	{
		/// <summary>
		/// Returns true only when the typed ConvertFrom yields non-null; a null geometry or a null
		/// type still throws rather than returning false.
		/// </summary>
		[return: MarshalAs(UnmanagedType.U1)]
		public virtual bool CanConvertFrom(object geometry, Type destionationType)
		{
			bool result;
			if (null == ConvertFrom(geometry, destionationType))
			{
				result = false;
			}
			else
			{
				result = true;
			}
			return result;
		}

		[return: MarshalAs(UnmanagedType.U1)]
		public virtual bool CanConvertFrom(object geometry)
		{
			bool result;
			if (null == ConvertFrom(geometry))
			{
				result = false;
			}
			else
			{
				result = true;
			}
			return result;
		}

		/// <summary>
		/// The match is on the exact runtime type, so a subclass does not count: asking for a base
		/// type of the converted result yields null.
		/// </summary>
		public virtual Geometry ConvertFrom(object geometry, Type destinationType)
		{
			if (null == geometry)
			{
				throw new ArgumentNullException("geometry");
			}
			if (destinationType == null)
			{
				throw new ArgumentException("destinationType");
			}
			Geometry geometry2 = ConvertFrom(geometry);
			if (geometry2 != null && geometry2.GetType() == destinationType)
			{
				return geometry2;
			}
			return null;
		}

		/// <summary>
		/// Input forms are tried in the order pointer, IGeometry, byte array; each match returns at
		/// once.
		/// </summary>
		public virtual unsafe Geometry ConvertFrom(object geometry)
		{
			if (null == geometry)
			{
				throw new ArgumentNullException("geometry");
			}
			PolygonRingReader fdoGeometryFactory = new PolygonRingReader();
			byte[] input;
			// Only a boxed IntPtr passes this test, and it is reinterpreted as an rp* pointer with
			// no further check.
			if (typeof(IntPtr).IsAssignableFrom(geometry.GetType()))
			{
				IntPtr intPtr = (IntPtr)geometry;
				return fdoGeometryFactory.ConvertRenritorGeometry((rp*)((void*)intPtr));
			}
			IGeometry geometry2 = geometry as IGeometry;
			if (null != geometry2)
			{
				// An IGeometry is first serialized to FGF bytes, so it ends up on the same
				// byte-array path as a raw byte[] input.
				FgfGeometryFactory fgfGeometryFactory = new FgfGeometryFactory();
				byte[] array = fgfGeometryFactory.GetFgf(geometry2);
				input = array;
				return fdoGeometryFactory.ConvertRenritorGeometry(input);
			}
			input = (geometry as byte[]);
			if (null != input)
			{
				return fdoGeometryFactory.ConvertRenritorGeometry(input);
			}
			// Unsupported input types give null instead of an exception, which is what lets
			// CanConvertFrom report false.
			return null;
		}

		[return: MarshalAs(UnmanagedType.U1)]
		public virtual bool CanConvertTo(Geometry geometry, Type destinationType, Dimensionality dimensionality)
		{
			bool result;
			if (null == ConvertTo(geometry, destinationType, dimensionality))
			{
				result = false;
			}
			else
			{
				result = true;
			}
			return result;
		}

		[return: MarshalAs(UnmanagedType.U1)]
		public virtual bool CanConvertTo(Geometry geometry, Type destinationType)
		{
			bool result;
			// Uses Dimensionality.ALL, the same default that the single-argument ConvertTo passes.
			if (null == ConvertTo(geometry, destinationType, Dimensionality.ALL))
			{
				result = false;
			}
			else
			{
				result = true;
			}
			return result;
		}

		[return: MarshalAs(UnmanagedType.U1)]
		public virtual bool CanConvertTo(Geometry geometry)
		{
			bool result;
			if (null == ConvertTo(geometry))
			{
				result = false;
			}
			else
			{
				result = true;
			}
			return result;
		}

		private unsafe object ConvertTo(Geometry geometry, Dimensionality dimensionality)
		{
			if (null == geometry)
			{
				throw new ArgumentNullException("geometry");
			}
			PolygonRingReader fdoGeometryFactory = new PolygonRingReader();
			// Dimensionality is assigned before any conversion call on this reader.
			fdoGeometryFactory.Dimensionality = dimensionality;
			// Polygon is tested first, then LineString, then Point; any other Geometry subtype
			// falls through to null.
			Polygon polygon = geometry as Polygon;
			if (null != polygon)
			{
				return new IntPtr((void*)fdoGeometryFactory.ConvertPolygon(polygon));
			}
			LineString lineString = geometry as LineString;
			if (null != lineString)
			{
				return new IntPtr((void*)fdoGeometryFactory.ConvertLineString(lineString));
			}
			Point point = geometry as Point;
			if (null != point)
			{
				return new IntPtr((void*)fdoGeometryFactory.ConvertPoint(point));
			}
			return null;
		}

		public virtual object ConvertTo(Geometry geometry, Type destinationType)
		{
			return ConvertTo(geometry, destinationType, Dimensionality.ALL);
		}

		public virtual object ConvertTo(Geometry geometry)
		{
			// Dimensionality.ALL is not a Type, so this call resolves to the private overload
			// above.
			return this.ConvertTo(geometry, Dimensionality.ALL);
		}
	}
}
