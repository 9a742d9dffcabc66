/*
 * Adds connection-point details to AutoCAD's cursor tooltip. TurnOn attaches a PointMonitor
 * handler to the editor of every open document and subscribes to document creation and
 * destruction, so documents opened later gain the handler and closing ones drop it. TurnOff
 * removes all three subscriptions. The static m_bIsOn flag turns repeated calls into no-ops, which
 * keeps the handler from being attached twice. On each point-monitor event, valid connection-point
 * references under the cursor get their visible properties appended to the tooltip.
 */
using System;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Interop.ConnectionPoint
{
    /// <summary>
    /// To show Connection Point informations on AutoCAD tooltips
    /// </summary>
    internal class Tooltips
    {
        #region Private Members
        /// <summary>
        /// Shared across all documents and changed only by TurnOn and TurnOff.
        /// </summary>
        private static bool m_bIsOn;
        #endregion

        #region Public Methods
        /// <summary>
        /// Determines tooltips is on or off
        /// </summary>
        /// <returns></returns>
        public static bool IsOn
        {
            get { return m_bIsOn; }
        }

        /// <summary>
        /// Turn on Connection Point tooltips
        /// <para>
        /// Subscribe PointMonitor event
        /// </para>
        /// </summary>
        public static void TurnOn()
        {
            if (m_bIsOn)
                return;

            //All docs
            foreach (Document doc in Application.DocumentManager)
            {
                // Only documents open now are covered here; later ones are handled by
                // DocumentCreateHandler.
                doc.Editor.PointMonitor += new PointMonitorEventHandler(PointMonitorHandler);
            }
            //Create doc
            Application.DocumentManager.DocumentCreated += new DocumentCollectionEventHandler(DocumentCreateHandler);
            Application.DocumentManager.DocumentToBeDestroyed += new DocumentCollectionEventHandler(DocumentToBeDestroyedHandler);

            m_bIsOn = true;
        }

        /// <summary>
        /// Turn off Connection Point tooltips
        /// <para>
        /// Unsubscribe PointMonitor event
        /// </para>
        /// </summary>
        public static void TurnOff()
        {
            if (!m_bIsOn)
                return;

            //All docs
            foreach (Document doc in Application.DocumentManager)
            {
                // Removing with a new delegate works because delegates to the same static method
                // compare equal.
                doc.Editor.PointMonitor -= new PointMonitorEventHandler(PointMonitorHandler);
            }
            //Create doc
            Application.DocumentManager.DocumentCreated -= new DocumentCollectionEventHandler(DocumentCreateHandler);
            Application.DocumentManager.DocumentToBeDestroyed -= new DocumentCollectionEventHandler(DocumentToBeDestroyedHandler);

            m_bIsOn = false;
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// New document create handler
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="args"></param>
        private static void DocumentCreateHandler(object sender, DocumentCollectionEventArgs args)
        {
            // Runs only while tooltips are on, since TurnOff unsubscribes this handler.
            args.Document.Editor.PointMonitor += new PointMonitorEventHandler(PointMonitorHandler);
        }

        /// <summary>
        /// Document to be destroyed handler
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="args"></param>
        private static void DocumentToBeDestroyedHandler(object sender, DocumentCollectionEventArgs args)
        {
            args.Document.Editor.PointMonitor -= new PointMonitorEventHandler(PointMonitorHandler);
        }

        /// <summary>
        /// Display Connection Point infomations
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="args"></param>
        private static void PointMonitorHandler(object sender, PointMonitorEventArgs args)
        {
            // Fires on cursor movement, so this work repeats on every hover.
            FullSubentityPath[] paths = args.Context.GetPickedEntities();

            if (paths.Length > 0)
            {
                // The transaction is on the active document's database rather than the sender's
                // editor's document.
                using (Transaction trans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction())
                    try
                    {
                        foreach (FullSubentityPath path in paths)
                        {
                            // Only the first id of each picked path is opened and tested as a
                            // block reference.
                            Entity ent = (Entity)trans.GetObject(path.GetObjectIds()[0], OpenMode.ForRead);

                            BlockReference br = ent as BlockReference;
                            if (br != null)
                            {
                                ConnectionPointReferenceUtil util = new ConnectionPointReferenceUtil(br);
                                if (util.IsValid)
                                {
                                    // Each valid reference appends its own block starting with the
                                    // localized heading. Example: properties {guid key, Size: 2}
                                    // with the guid key hidden append "\nSize:  2" after the
                                    // heading.
                                    string strToolTips = LocalResources.IDS_ABC_TOOLTIP;
                                    System.Collections.Specialized.StringCollection hiddenProperties = ConnectorUtils.GetHiddenProperties();
                                    System.Collections.Generic.Dictionary<string, string> dict = util.GetProperties();
                                    foreach (System.Collections.Generic.KeyValuePair<string, string> pair in dict)
                                    {
                                        if (!hiddenProperties.Contains(pair.Key))
                                            strToolTips += string.Format("\n{0}:  {1}", pair.Key, pair.Value);
                                    }

                                    args.AppendToolTipText(strToolTips);
                                }
                            }
                        }
                    }
                    catch 
                    {
                    }
                    finally
                    {
                        trans.Commit();
                    }
            }
        }
        #endregion
    }
}
