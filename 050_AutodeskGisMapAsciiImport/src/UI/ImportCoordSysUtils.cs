using OSGeo.MapGuide;

using Autodesk.Gis.Map.Utilities;
using Autodesk.Gis.Map.DataConnect.UI;

namespace Autodesk.Gis.Map.AsciiImport.UI
{
	/// <summary>
	/// To provide utilities for coordinate system objects
	/// copy from DataConnect because the ascii import share the utils.
	/// </summary>
	public abstract class ImportCoordSysUtils
	{
        /// <summary>
        /// Created on first use by CoordinateSystemFactory and then shared by every caller,
        /// including CoordUnitsConverter.
        /// </summary>
        private static MgCoordinateSystemFactory factory = null;

        private ImportCoordSysUtils()
        {
        }

        /// <summary>
		/// Gets the coordinate systemFacory
		/// </summary>
        public static MgCoordinateSystemFactory CoordinateSystemFactory
        {
            get
            {
                // Lazy creation with no locking, so two threads reaching this together could each
                // build a factory; the last one assigned is kept.
                if (factory == null)
                    factory = new MgCoordinateSystemFactory();

                return factory;
            }
        }

        /// <summary>
		/// To translate the zh-cn AutoCAD CS code to zh-cn Mentor CS if the context is zh-cn
		/// </summary>
		/// <param name="csName">coordinate system name</param>
		/// <param name="wktValue">WKT value</param>
		/// <returns>Return the zh-cn mentor CS if the context is zh-cn</returns>
        public static MgCoordinateSystem CsCodeToMentorCode(string csName, string wktValue)
        {
            // Returns null when no matching code is found, and then no coordinate system is
            // created.
            string csCode = CoordSysUtils.CoordinateSystemCodeToMentorCode(csName, wktValue);
            if (csCode != null)
            {
                return CoordinateSystemFactory.CreateFromCode(csCode);
            }
            return null;
        }
	}

    /// <summary>
    /// Supplies the shared factory to the base converter. The one-argument form always passes true
    /// for isImport.
    /// </summary>
    class CoordUnitsConverter : Shared.AsciiImport.CoordUnitsConverterBase
    {
        public CoordUnitsConverter(MgCoordinateSystemTransform transform)
            : base(transform, true)
        {
        }

        public CoordUnitsConverter(MgCoordinateSystemTransform transform, bool isImport)
            : base(transform, isImport)
        {
        }

        protected override MgCoordinateSystemFactory CoordinateSystemFactory
        {
            get
            {
                return ImportCoordSysUtils.CoordinateSystemFactory;
            }
        }
    }
}
