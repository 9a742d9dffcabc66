using System;
using OSGeo.MapGuide;
using Renritor.CoordinateSystem.API;
using Renritor.Data.UnitSupport;

namespace Renritor.CoordinateSystem.Factory
{
    /// <summary>Who asks for coordinate systems.</summary>
    public enum CallerType
    {
        Default,
        Plot
    }

    /// <summary>Makes the coordinate system dictionary of the map platform's catalog.</summary>
    public class CoordinateSystemFactory
    {
        public CoordinateSystemFactory(CallerType callerType)
        {
            CallerType = callerType;
        }

        public CallerType CallerType { get; private set; }

        public CoordinateSystemDictionary CoordinateSystems()
        {
            return new CoordinateSystemDictionary();
        }

        /// <summary>Turns the product's units into the map platform's unit codes.</summary>
        public UnitCodeConverter UnitCodeConverter { get { return UnitCodeConverter.Instance; } }
    }

    /// <summary>The map platform's code of a linear unit (meters only: the catalog's systems are metric or angular).</summary>
    public sealed class UnitCodeConverter
    {
        internal static readonly UnitCodeConverter Instance = new UnitCodeConverter();

        public const int MeterCode = 1;

        /// <summary>The unit's linear length code; false where the unit is no length the platform has.</summary>
        public bool TryConvertToLinearLengthUnitCode(MeasuringUnit unit, ref int unitCode)
        {
            if (MeasuringUnit.Meter != unit)
                return false;
            unitCode = MeterCode;
            return true;
        }
    }

    /// <summary>The coordinate systems of the catalog, by code.</summary>
    public sealed class CoordinateSystemDictionary : IDisposable
    {
        private readonly MgCoordinateSystemFactory factory = new MgCoordinateSystemFactory();

        /// <summary>The system of a code; CoordinateSystemException where the catalog has none.</summary>
        public CoordinateSystemInfo CreateFromCode(string code)
        {
            try
            {
                return new CoordinateSystemInfo(factory.CreateFromCode(code));
            }
            catch (MgException ex)
            {
                throw new CoordinateSystemException(ex.Message);
            }
        }

        /// <summary>The system a well-known text describes; CoordinateSystemException where it describes none.</summary>
        public CoordinateSystemInfo CreateFromWKT(string wkt)
        {
            try
            {
                return new CoordinateSystemInfo(factory.Create(wkt));
            }
            catch (ArgumentException ex)
            {
                throw new CoordinateSystemException(ex.Message);
            }
            catch (MgException ex)
            {
                throw new CoordinateSystemException(ex.Message);
            }
        }

        public void Dispose()
        {
            factory.Dispose();
        }
    }

    /// <summary>A coordinate system of the catalog and the unit of its coordinates.</summary>
    public sealed class CoordinateSystemInfo : ICoordinateSystem, IDisposable
    {
        private readonly MgCoordinateSystem system;

        internal CoordinateSystemInfo(MgCoordinateSystem system)
        {
            this.system = system;
        }

        public string Name { get { return system.GetCsCode(); } }

        /// <summary>Degrees for a geographic (lat/long) system, else meters.</summary>
        public MeasuringUnit Unit
        {
            get { return system.GetProjectionCode() == MgCoordinateSystemProjectionCode.LL ? MeasuringUnit.Degree : MeasuringUnit.Meter; }
        }

        public void Dispose()
        {
        }
    }
}

namespace Renritor.CoordinateSystem.API
{
    /// <summary>Compares coordinate system codes: any case, and no code (null or empty) equal to no code.</summary>
    public sealed class CodeEqualityComparer : System.Collections.Generic.IEqualityComparer<string>
    {
        public static readonly CodeEqualityComparer Instance = new CodeEqualityComparer();

        public bool Equals(string x, string y)
        {
            if (string.IsNullOrEmpty(x) || string.IsNullOrEmpty(y))
                return string.IsNullOrEmpty(x) && string.IsNullOrEmpty(y);
            return string.Equals(x.Trim(), y.Trim(), StringComparison.OrdinalIgnoreCase);
        }

        public int GetHashCode(string code)
        {
            return string.IsNullOrEmpty(code) ? 0 : StringComparer.OrdinalIgnoreCase.GetHashCode(code.Trim());
        }
    }
}
