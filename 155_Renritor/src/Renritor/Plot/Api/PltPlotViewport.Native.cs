/*
 * Reports and sets whether the drawing works in model space through one layout viewport, kept by
 * its object id. The getter compares the CVPORT system variable with the viewport's number; the
 * setter either goes to paper space or turns TileMode off and makes the viewport current through
 * CVPORT.
 */
using System;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;

namespace Renritor.Plot.Api
{
    // The viewport's half that was native code in the product.
    public partial class PltPlotViewport
    {
        /// <summary>
        /// Whether the drawing works in model space through this viewport (paper space shown, the
        /// viewport current); setting it false makes the layout's paper space current.
        /// </summary>
        public bool ModelSpaceActive
        {
            get
            {
                Database database = m_document.Database;
                // With TileMode on, the model tab is shown, so no layout viewport can be active
                // and the viewport is not even opened.
                if (database.TileMode)
                    return false;
                using (new PltDocumentLocker(m_document))
                using (Transaction transaction = database.TransactionManager.StartTransaction())
                {
                    Viewport viewport = (Viewport)database.TransactionManager.GetObject(m_viewportObjectId, OpenMode.ForRead);
                    bool active = Convert.ToInt32(Application.GetSystemVariable("CVPORT")) == viewport.Number;
                    transaction.Commit();
                    return active;
                }
            }
            set
            {
                Database database = m_document.Database;
                // Going to paper space needs no viewport; on the model tab nothing is changed.
                if (!value)
                {
                    if (!database.TileMode)
                        m_document.Editor.SwitchToPaperSpace();
                    return;
                }
                using (new PltDocumentLocker(m_document))
                using (Transaction transaction = database.TransactionManager.StartTransaction())
                {
                    Viewport viewport = (Viewport)database.TransactionManager.GetObject(m_viewportObjectId, OpenMode.ForRead);
                    // The layout is shown before CVPORT is set, since the getter counts the
                    // viewport active only while TileMode is off.
                    if (database.TileMode)
                        database.TileMode = false;
                    Application.SetSystemVariable("CVPORT", (short)viewport.Number);
                    transaction.Commit();
                }
            }
        }
    }
}
