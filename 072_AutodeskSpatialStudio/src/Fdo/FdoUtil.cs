using System;
using System.Collections.Generic;

namespace Autodesk.Spatial.Studio.Fdo
{
    /// <summary>
    /// This utility class facilitates quick access to some FDO functionality.  Every FDO provider implementation
    /// should expose a class similar to this one.
    /// </summary>
    public partial class FdoUtil
    {
        // The path to the style pattern and line type files
        static string m_styleRampPath;

        // Cached items
        static unsafe IGWSLayerSourceSession* m_pLayerSession;
        /// <summary>
        /// Cached alongside m_pLayerSession as static state, so it is shared by every caller of
        /// FdoUtil rather than held per conversion.
        /// </summary>
        static unsafe FdoStringCollection* m_pPropertyNames;
        /// <summary>
        /// Property types keyed by name; being static, any entries stay in place between calls
        /// until replaced.
        /// </summary>
        static Dictionary<string, PropertyDefItem> m_pPropertyTypes;

        public static void SetStyleRampPath(string path)
        {
            // Only stores the path; nothing here checks that it exists, so a bad path surfaces
            // later when the files are read.
            FdoUtil.m_styleRampPath = path;
        }

        /// <summary>
        /// Convert a shapefile to a generalized SDF file
        /// </summary>
        /// <param name="srcFilePath">Source file path</param>
        /// <param name="destFilePath">Destination file path</param>
        /// <param name="defaultCoordSys">Default coordinate system</param>
        unsafe public static void ConvertShpToGeneralizedSdf(
            string srcFilePath,
            string destFilePath,
            string defaultCoordSys,
			double percentage,
			bool closedPolylinesAsPolygons)
        {
            // The shapefile path into PostProcess is the generalizing one (true); the percentage
            // and closed-polyline flag pass through unchanged.
            FdoUtil.PostProcess(
				srcFilePath,
				destFilePath,
                true,
				percentage,
				closedPolylinesAsPolygons,
				defaultCoordSys);
        }

        /// <summary>
        /// Convert a shapefile to a SDF file
        /// </summary>
        /// <param name="srcFilePath">Source file path</param>
        /// <param name="destFilePath">Destination file path</param>
        /// <param name="defaultCoordSys">Default coordinate system</param>
        unsafe public static void ConvertShpToSdf(
            string srcFilePath,
            string destFilePath,
            string defaultCoordSys)
        {
            // Plain conversion: generalization is off, so the percentage of 0.0 and the false
            // polygon flag are placeholders that go with it.
            FdoUtil.PostProcess(
				srcFilePath,
				destFilePath,
				false,
				0.0,
				false,
				defaultCoordSys);
        }

        /// <summary>
        /// Generalize a SDF file
        /// </summary>
        /// <param name="srcFilePath">Source file path</param>
        /// <param name="destFilePath">Destination file path</param>
        /// <param name="percentage">Percentage to generalize</param>
        /// <param name="closedPolylinesAsPolygons">Create polygons from closed polylines</param>
        unsafe public static void GeneralizeSdf(
            string srcFilePath,
            string destFilePath,
            double percentage, bool closedPolylinesAsPolygons)
        {
            // Passes null for the coordinate system, unlike the shapefile conversions, because the
            // source here is already an SDF file.
            FdoUtil.PostProcess(
				srcFilePath,
				destFilePath,
                true,
				percentage,
				closedPolylinesAsPolygons,
				null);
        }

        /// <summary>
        /// This method will release the memory allocated for a char pointer
        /// </summary>
        /// <param name="h">The char pointer to free</param>
        unsafe public static void FreeString(char* h)
        {
            // Only for strings allocated by the native side with the matching allocator; a managed
            // or already freed pointer must not reach here.
            free(h);
        }

        unsafe static void CreateSdfFile(string destFilePath, FdoIConnection* coordSysSource, string defaultCoordSys)
        {
        }
    }
}
