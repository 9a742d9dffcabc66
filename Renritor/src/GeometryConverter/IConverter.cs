using System;
using System.Runtime.Serialization;
using Renritor.Exception;

namespace Renritor.GeometryConverter.API
{
    /// <summary>Dimensionality a converter is asked to work in.</summary>
    public enum Dimensionality
    {
        Dimension2d,
        Dimension3d,
        ALL
    }

    /// <summary>
    /// Converts between the geometry of an outside system (CAD entities, feature data) and
    /// <see cref="Renritor.Graphic.Geometry"/>, both ways.
    /// </summary>
    public interface IConverter
    {
        bool CanConvertFrom(object geometry, Type destinationType);
        bool CanConvertFrom(object geometry);
        Renritor.Graphic.Geometry ConvertFrom(object geometry, Type destinationType);
        Renritor.Graphic.Geometry ConvertFrom(object geometry);
        bool CanConvertTo(Renritor.Graphic.Geometry geometry, Type destinationType, Dimensionality dimensionality);
        bool CanConvertTo(Renritor.Graphic.Geometry geometry, Type destinationType);
        bool CanConvertTo(Renritor.Graphic.Geometry geometry);
        object ConvertTo(Renritor.Graphic.Geometry geometry, Type destinationType, Dimensionality dimensionality);
        object ConvertTo(Renritor.Graphic.Geometry geometry, Type destinationType);
        object ConvertTo(Renritor.Graphic.Geometry geometry);
    }

    /// <summary>A geometry could not be converted.</summary>
    [Serializable]
    public class ConversionException : RenritorException
    {
        public ConversionException(string message)
            : base(message)
        {
        }

        protected ConversionException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}
