using Autodesk.Map.Platform.Foundation;
using System;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using OSGeo.MapGuide;
using Renritor.Plot.Data;

namespace Renritor.Plot.Api
{
    /// <summary>
    ///     Provides a shortcut for directly outputing an active MapGuide map.
    /// </summary>
    public partial class PltMapToDwgExporter
    {
        /// <summary>
        ///     The drawing in which the current content is to be translated
        /// </summary>
        protected Document doc;

        /// <summary>
        ///     Initializes this object for doing mapguide-related stuff
        /// </summary>
        /// <param name="doc">
        ///     Specifies the Autocad document the exporter is working upon
        /// </param>
        public PltMapToDwgExporter(Document doc)
        {
            if (null == doc)
            {
                throw new ArgumentNullException("doc");
            }
            this.doc = doc;
        }

        /// <summary>
        /// Performs the actual export
        /// </summary>
        /// <param name="exportedFileUri">
        /// The uri of the file to export to
        /// </param>
        /// <param name="useTBExporter">
        /// Indicates whether the plot exporter is to be used
        /// </param>
        /// <returns>
        /// The result of the export
        /// </returns>
        public PlotApiResult ExportDatabase(String exportedFileUri, Boolean useTBExporter)
        {
            // The cast to String picks the three-parameter overload, with null as the second
            // argument.
            PlotApiResult bounds = this.ExportDatabase(exportedFileUri, (String)null, useTBExporter);

            return bounds;
        }
    }
}
