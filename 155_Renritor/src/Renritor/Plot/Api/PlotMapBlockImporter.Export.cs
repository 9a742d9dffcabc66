using System;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Renritor.Display.DisplayModelManagement;
using Renritor.Display.GraphicsGeneration;

namespace Renritor.Plot.Api
{
    /// <summary>
    /// The export half of the importer (native code in the product): a
    /// display model map is drawn by the map renderer into a new drawing, which gets the export's
    /// target layer and is saved under a new temporary name.
    /// </summary>
    internal partial class PlotMapBlockImporter
    {
        /// <summary>
        /// Draws the display model map into a new drawing with the layer targetLayerName and saves it
        /// to a temporary DWG file; returns the file's path. The new drawing becomes the active one
        /// (callers make their own drawing active again).
        /// </summary>
        public string ExportToDwg(IDisplayModelMap displayModelMap, string targetLayerName)
        {
            if (null == displayModelMap)
            {
                throw new ArgumentNullException("displayModelMap");
            }
            if (string.IsNullOrEmpty(targetLayerName))
            {
                throw new ArgumentException("Parameter must not be null or an empty string", "targetLayerName");
            }

            string fileName = CreateTemporaryDwgFileName();
            Database workingDatabase = HostApplicationServices.WorkingDatabase;
            try
            {
                Document exportDocument = Application.DocumentManager.Add(null);
                GraphicsGeneratorFactory.Instance.DrawMapsToDwg(new IDisplayModelMap[] { displayModelMap }, exportDocument, false);

                Database exportDatabase = exportDocument.Database;
                using (Transaction transaction = exportDatabase.TransactionManager.StartTransaction())
                {
                    LayerTable layers = (LayerTable)transaction.GetObject(exportDatabase.LayerTableId, OpenMode.ForWrite);
                    if (!layers.Has(targetLayerName))
                    {
                        LayerTableRecord layer = new LayerTableRecord();
                        layer.Name = targetLayerName;
                        layers.Add(layer);
                        transaction.AddNewlyCreatedDBObject(layer, true);
                    }
                    transaction.Commit();
                }
                exportDatabase.SaveAs(fileName, DwgVersion.Current);
            }
            finally
            {
                HostApplicationServices.WorkingDatabase = workingDatabase;
            }
            return fileName;
        }
    }
}
