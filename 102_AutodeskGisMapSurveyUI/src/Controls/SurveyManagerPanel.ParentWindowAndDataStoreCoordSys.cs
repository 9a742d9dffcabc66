/*
 * This part of SurveyManagerPanel holds a NativeWindow subclass that filters messages for a window
 * it is attached to, and a property that finds the coordinate system of the active survey data
 * store. The subclass forwards destroy and size messages to the owner panel's WndProcHolder. It
 * also lets through only one background erase per paint. The property reads the first active
 * spatial context of the active survey engine and converts its name and WKT into an
 * MgCoordinateSystem. On failure it pushes errors through DataConnectUtils and returns null.
 */
using System;
using System.Windows.Forms;
using OSGeo.MapGuide;
using Autodesk.Gis.Map.Shared;
using Autodesk.Gis.Map.Survey.Resources;
using Autodesk.Gis.Map.Survey.UI.Utils;
using Autodesk.Gis.Map.DataConnect.UI;

namespace Autodesk.Gis.Map.Survey.UI.Controls
{
    /// <summary>
    /// Summary description for SurveyManagerPanel
    /// </summary>
    public partial class SurveyManagerPanel : UserControl
    {
        #region Fields

        private delegate void LocalOnMessageRefreshUIDelegate();
        private delegate void LocalOnMessageSurveyEngineToBeRemovedDelegate(SurveyEngine eng);

        #endregion

        #region Window handling methods

        private class ParentWindow : NativeWindow
        {
            private const int WM_DESTROY = 0x0002;
            private const int WM_SIZE = 0x0005;
            private const int WM_PAINT = 0x000F;
            private const int WM_ERASEBKGND = 0x0014;

            private SurveyManagerPanel owner;
            /// <summary>
            /// Set to true by each WM_PAINT and to false after one WM_ERASEBKGND is handled, so
            /// later erase messages before the next paint are dropped without default processing.
            /// </summary>
            private bool allowEraseBkgnd = true;

            internal ParentWindow(SurveyManagerPanel owner)
            {
                this.owner = owner;
            }

            protected override void WndProc(ref System.Windows.Forms.Message m)
            {
                // Without an owner, every message gets default processing.
                if (owner != null)
                {
                    switch (m.Msg)
                    {
                        case WM_DESTROY:
                        case WM_SIZE:
                            // These messages go to the owner's WndProcHolder instead of
                            // DefWndProc.
                            owner.WndProcHolder(ref m);
                            break;
                        case WM_PAINT:
                            DefWndProc(ref m);
                            allowEraseBkgnd = true;
                            break;
                        case WM_ERASEBKGND:
                            if (allowEraseBkgnd)
                            {
                                DefWndProc(ref m);
                                // A zero result means the default handler did not erase the
                                // background, so the owner panel is refreshed to repaint itself.
                                if (m.Result == IntPtr.Zero)
                                    owner.Refresh();
                                allowEraseBkgnd = false;
                            }
                            break;
                        default:
                            DefWndProc(ref m);
                            break;
                    }
                }
                else
                    DefWndProc(ref m);
            }
        }

        /// <summary>
        /// Gets the coordinate system that matches the coordinate system 
        /// in the Survey Data Store.
        /// </summary>
        private MgCoordinateSystem DataStoreCoordSys
        {
            get
            {
                //get the active spatial context
                string csName = null;
                string csWkt = null;
                MgSpatialContextReader spatialContextReader = null;
                // Having no active engine returns null without pushing any error, unlike the
                // failure paths below.
                if (this.ActiveSurveyEngine == null)
                {
                    return null;
                }
                try
                {
                    spatialContextReader = this.ActiveSurveyEngine.ActiveSpatialContexts;
                    if (spatialContextReader != null)
                    {
                        // Only the first spatial context is read; if there is none, both strings
                        // stay null, and an error is pushed below.
                        if (spatialContextReader.ReadNext())
                        {
                            csName = spatialContextReader.CoordinateSystem;
                            csWkt = spatialContextReader.CoordinateSystemWkt;
                        }
                    }
                    spatialContextReader.Close();
                }
                catch (Exception ex)
                {
                    // Any exception while reading pushes the exception and a load-failure message,
                    // then returns null.
                    DataConnectUtils.PushErrorException(ex);
                    DataConnectUtils.PushError(LocalizedStrings.GetString("ExcTxtFailedLoadSpContext"));
                    return null;
                }
                // Conversion is tried when either the name or the WKT is present, and both are
                // passed.
                MgCoordinateSystem ret = (csName != null || csWkt != null) 
                    ? SvCoordSysUtils.CsCodeToMentorCode(csName, csWkt)
                    : null;
                              
                // A null result here covers both a missing context and a failed conversion; errors
                // are pushed but null is still returned.
                if (ret == null)
                {
                    DataConnectUtils.PushErrorException(new Exception(LocalizedStrings.GetString("ExcInvalidSpatialContext")));
                    DataConnectUtils.PushError(LocalizedStrings.GetString("ExcTxtFailedLoadSpContext"));
                }
                return ret;
            }
        }

        #endregion
    }
}
