using System;
using Renritor.GeometryConverter.API;

namespace Renritor.GeometryConverter.Factory
{
    /// <summary>Hands out a converter between Renritor geometry and an outside system's geometry.</summary>
    public class GeometryConverterFactory
    {
        /// <summary>The outside systems: the CAD program's entities, or feature data binary geometry.</summary>
        public enum ConverterType
        {
            Cad,
            API_TO_AutoCAD,
            OgcConverter,
            WKT
        }

        private static readonly GeometryConverterFactory instance = new GeometryConverterFactory();

        private GeometryConverterFactory()
        {
        }

        public static GeometryConverterFactory Instance
        {
            get { return instance; }
        }

        /// <summary>A new converter of the type.</summary>
        public IConverter CreateConverter(ConverterType type)
        {
            switch (type)
            {
                case ConverterType.Cad:
                case ConverterType.API_TO_AutoCAD:
                    return new Renritor.GeometryConverter.AutoCAD.Converter();
                case ConverterType.OgcConverter:
                    return new Renritor.GeometryConverter.Fdo.Converter();
                case ConverterType.WKT:
                    return new Renritor.GeometryConverter.Wkt.Converter();
                default:
                    throw new ArgumentOutOfRangeException("type");
            }
        }
    }
}
