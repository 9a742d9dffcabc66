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
