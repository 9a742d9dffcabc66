/*
 * Shows the import dialog for a file and then runs the import. The current map's SRS, as WKT, is
 * turned into a coordinate system passed to the dialog. On OK, it wires a progress indicator with
 * cancel to the processor and sets the coordinate system through the static manager when the map
 * gave none. It estimates the third Import argument from the file's 2D extent when IsDefaultBlock
 * is set, then imports. Failures are pushed through DataConnectUtils, and the result is false
 * unless Import returns true.
 */
using System;
using System.Text;
using System.Windows.Forms;
using Autodesk.Gis.Map.UI;
using Autodesk.Gis.Map.DataConnect.UI;
using Autodesk.Gis.Map.HandleError;
using Autodesk.Gis.Map.Platform;

using OSGeo.MapGuide;

namespace Autodesk.Gis.Map.AsciiImport.UI
{
    /// <summary>
    /// AsciiImport class that show the AsciiImportUI form.
    /// </summary>
    public class AsciiImportBridge
    {
        /// <summary>
        /// Set by the host through CoordinateSystemManager; when it is null, the dialog's chosen
        /// coordinate system is not applied.
        /// </summary>
        static ICoordinateSystemManager coordinateSystemManager = null;

        /// <summary>
        /// Import Ascii file
        /// </summary>
        /// <param name="fileName"> file name to import</param>
        /// <returns>Return true if suceed</returns>
        public static bool ImportASCIIFile(string fileName)
        {
            DialogResult result = DialogResult.Cancel;
            AsciiImportProcessor aiProc = new AsciiImportProcessor();

            string csName = null;
            string wktValue = null;
            try
            {
                AcMapMap map = AcMapMap.GetCurrentMap();
                if (map != null)
                {
                    wktValue = map.MapSRS;
                }
            }
            catch(Exception e)
            {
                DataConnectUtils.PushErrorException(e);
                DataConnectUtils.PushError(LocalizedStrings.GetString("ExcTxtFailedLoadSpContext"));
                return false;
            }
            // csName is never assigned, so only the map's WKT decides whether a coordinate system
            // is built.
            MgCoordinateSystem userCS = ((csName != null) || (wktValue != null)) ? ImportCoordSysUtils.CsCodeToMentorCode(csName, wktValue) : null;
            bool bReturn = false;
            using (AsciiImportUI aiUI = new AsciiImportUI(fileName, aiProc, userCS))
            {
                result = aiUI.ShowDialog();
                if (result == DialogResult.OK)
                {
                    ProgressIndicator progress = new ProgressIndicator();
                    IOCancelHandler cancelObj = new IOCancelHandler(progress);

                    //Default to show all exceptions
                    aiProc.AccumulateExceptions = false;

                    //Set cancel handler for connecting to progress indicator
                    aiProc.CancelHandler = cancelObj;

                    try
                    {
                        // The dialog's choice is applied only when the map supplied no coordinate
                        // system.
                        if (userCS == null && coordinateSystemManager != null)
                        {
                            coordinateSystemManager.SetCoordinateSystem(aiUI.CoordSysName);
                        }

                        progress.ShowCancel = true;
                        progress.Start(LocalizedStrings.GetString("ImportASCIITitle"), LocalizedStrings.GetString("ImportASCIIMsgExtent"), 1);

                        double percent = 1d;
                        if (aiProc.IsDefaultBlock)
                        {
                            long count = 0;
                            double[] extent = aiProc.Get2DExtent(aiUI.FileName, aiUI.SelectedFormat, ref count);
                            if (extent != null && extent.Length == 4 && count != 0)
                                percent = Math.Sqrt((extent[2] - extent[0]) * (extent[3] - extent[1]) / count) * 1.1;
                            progress.Message = LocalizedStrings.GetString("ImportASCIIMessage");
                            percent = percent / 8d;
                            // This floor keeps the value positive even for a zero-area extent.
                            if (percent <= 4.94e-322)
                                percent = 4.94e-322;
                        }
                        bReturn = aiProc.Import(aiUI.FileName, aiUI.SelectedFormat, percent);
                    }
                    catch (Exception ex)
                    {
                        // On failure the progress indicator is ended here and nulled, so the check
                        // below does not end it a second time.
                        cancelObj.ReleaseProgress();
                        progress.End();
                        progress = null;
                        DataConnectUtils.PushErrorException(ex);
                    }
                    cancelObj.ReleaseProgress();
                    if (progress != null)
                    {
                        progress.End();
                    }
                    progress = null;
                }
            }
            return bReturn;
        }

        /// <summary>
        /// Get coordinate system manager
        /// </summary>
        public static ICoordinateSystemManager CoordinateSystemManager
        {
            get
            {
                return coordinateSystemManager;
            }
            set
            {
                coordinateSystemManager = value;
            }
        }
    }
}
