/*
 * Keeps the counts and enabled states inside the wall contextual ribbon tab's split buttons in
 * step with the drawing. When the tab is activated, a handler is hooked to each split button's
 * DropDownOpened event. Each time a drop-down opens, its handler reads walls in a short read-only
 * open-close transaction and hands the result to CommonProperties.UpdateCount, or toggles
 * sub-buttons directly. Sweeps and plan modifiers look only at the first selected item, body
 * modifiers and interference conditions require every selected wall to agree, and the cleanup
 * override buttons depend on every wall in the database.
 */
using System;
using System.Linq;
using Autodesk.Windows;
using Autodesk.AutoCAD.Ribbon;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Windows.Data;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Aec.Arch.DatabaseServices;
using Autodesk.Aec.DatabaseServices;
using Application = Autodesk.AutoCAD.ApplicationServices.Application;
using Database = Autodesk.AutoCAD.DatabaseServices.Database;
using Transaction = Autodesk.AutoCAD.DatabaseServices.Transaction;
using TransactionManager = Autodesk.AutoCAD.DatabaseServices.TransactionManager;

namespace Autodesk.Aec.UI.Ribbon.Data
{
    /// <summary>
    /// Holds no state beyond constant ribbon ids, so one instance can serve all handlers; the
    /// public split button ids are the ones looked up on the tab.
    /// </summary>
    public class WallProps
    {
        // contextual tab
        public const string WallContextualTabId = "AECID_ContextualWallTab";

        // sweeps
        public const string WallSweepSplitBtnId = "AECID_AecWallSweepSplitButton";

        /// <summary>
        /// Ids and resource name of the count entry inside the sweep drop-down, passed together to
        /// CommonProperties.UpdateCount.
        /// </summary>
        private const string WallSweepCountBtnId = "AECID_WallSweepsEdit";
        private const string WallSweepCountStrResId = "WallSweepCountString";

        // plan modifiers
        public const string WallPlanModifierSplitBtnId = "AECID_AecWallPlanModifierSplitButton";

        /// <summary>
        /// Same triple for the plan modifier drop-down.
        /// </summary>
        private const string WallPlanModifierCountBtnId = "AECID_AecPlanModifierDialog";
        private const string WallPlanModifierCountStrResId = "WallPlanModifierCountString";

        // body modifiers
        public const string WallBodyModifierSplitBtnId = "AECID_AecWallBodyModifierSplitButton";

        /// <summary>
        /// Same triple for the body modifier drop-down.
        /// </summary>
        private const string WallBodyModifierCountBtnId = "AECID_BODYMODIFIER";
        private const string WallBodyModifierCountStrResId = "WallBodyModifierCountString";

        // interference conditions
        public const string WallInterferenceConditionSplitBtnId = "AECID_AecWallInterferenceConditionSplitButton";

        /// <summary>
        /// Same triple for the interference condition drop-down.
        /// </summary>
        private const string WallInterferenceConditionCountBtnId = "AECID_WallInterferenceConditionsEdit";
        private const string WallInterferenceConditionCountStrResId = "WallInterferenceConditionCountString";

        // removal of EIP overrides
        public const string WallCleanUpEIPSplitBtnId = "AECID_AecRibbonCleanUpEIPSplitButton";

        /// <summary>
        /// Command buttons in the cleanup split button; both are enabled or disabled together by
        /// RefreshWallCleanUpEIPData.
        /// </summary>
        private const string WallCleanUpEIPRemoveSingleBtnId = "AECID_WallCleanupOverrideRemove";
        private const string WallCleanUpEIPRemoveAllBtnId = "AECID_WallCleanupOverrideRemoveAll";

        #region Functions
        /// <summary>
        /// Runs on tab activation, so the handlers are wired only once the tab exists. Any split
        /// button missing from the tab is simply skipped.
        /// </summary>
        public void WallTab_ActivatedEvent(object sender, EventArgs e)
        {
            RibbonTab WallTab = sender as RibbonTab;
            if (null != WallTab)
            {
                // Sweeps
                RibbonSplitButton WallSweepSplitBtn = WallTab.FindItem(WallSweepSplitBtnId) as RibbonSplitButton;
                // The handler is added on every activation without removing an earlier one, so a
                // button can end up with the same handler attached more than once.
                if (null != WallSweepSplitBtn)
                { WallSweepSplitBtn.DropDownOpened += WallSweepSplitBtn_DropDownOpened; }
                // Plan Modifiers
                RibbonSplitButton WallPlanModifierSplitBtn = WallTab.FindItem(WallPlanModifierSplitBtnId) as RibbonSplitButton;
                if (null != WallPlanModifierSplitBtn)
                { WallPlanModifierSplitBtn.DropDownOpened += WallPlanModifierSplitBtn_DropDownOpened; }
                // Body Modifiers
                RibbonSplitButton WallBodyModifierSplitBtn = WallTab.FindItem(WallBodyModifierSplitBtnId) as RibbonSplitButton;
                if (null != WallBodyModifierSplitBtn)
                { WallBodyModifierSplitBtn.DropDownOpened += WallBodyModifierSplitBtn_DropDownOpened; }
                // Interference Conditions
                RibbonSplitButton WallInterferenceConditionSplitBtn = WallTab.FindItem(WallInterferenceConditionSplitBtnId) as RibbonSplitButton;
                if (null != WallInterferenceConditionSplitBtn)
                { WallInterferenceConditionSplitBtn.DropDownOpened += WallInterferenceConditionSplitBtn_DropDownOpened; }
                // Removal of EIP overrides
                RibbonSplitButton WallCleanUpEIPSplitBtn = WallTab.FindItem(WallCleanUpEIPSplitBtnId) as RibbonSplitButton;
                if (null != WallCleanUpEIPSplitBtn)
                { WallCleanUpEIPSplitBtn.DropDownOpened += WallCleanUpEIPSplitBtn_DropDownOpened; }
            }
        }
        #region Sweeps
        public void WallSweepSplitBtn_DropDownOpened(object sender, EventArgs e)
        {
            // An empty selection returns before UpdateCount is reached, leaving the previous count
            // in place.
            Selection selection = Application.UIBindings.Collections.Selection;
            if (selection.Count == 0)
                return;
            int counter = 0;
            // Only the first selected item is read. If it is not an IDataItem, counter stays 0 and
            // 0 is reported.
            IDataItem item = selection[0] as IDataItem;
            if (null != item)
            {
                ObjectId objectID = item.ObjectId;
                Database db = objectID.Database;

                // An open-close transaction only reads objects here, which keeps the query light
                // while the drop-down opens.
                using (Transaction t = db.TransactionManager.StartOpenCloseTransaction())
                {
                    try
                    {
                        // Opened for read, with erased objects and locked layers refused. A
                        // non-wall yields null, which leaves counter at 0.
                        using (Wall w = t.GetObject(objectID, OpenMode.ForRead, false, false) as Wall)
                        {
                            if (null != w)
                                counter = w.WallCustomGeometrySweepCount;
                        }

                        t.Commit();
                    }
                    catch
                    {
                        // Any failure is swallowed after aborting, so the drop-down still opens
                        // and shows whatever counter held.
                        if (null != t)
                            t.Abort();
                    }
                }
            }
            // For example, a wall with three custom geometry sweeps passes 3, and a selected door
            // passes 0.
            CommonProperties.UpdateCount(WallSweepSplitBtnId, WallSweepCountBtnId, WallSweepCountStrResId, counter);
        }
        #endregion

        #region Plan Modifiers
        /// <summary>
        /// Follows the same first-item pattern as the sweep handler, but reads WallModifierCount.
        /// </summary>
        public void WallPlanModifierSplitBtn_DropDownOpened(object sender, EventArgs e)
        {
            Selection selection = Application.UIBindings.Collections.Selection;
            if (selection.Count == 0)
                return;
            int counter = 0;
            IDataItem item = selection[0] as IDataItem;
            if (null != item)
            {
                ObjectId objectID = item.ObjectId;
                Database db = objectID.Database;

                using (Transaction t = db.TransactionManager.StartOpenCloseTransaction())
                {
                    try
                    {
                        using (Wall w = t.GetObject(objectID, OpenMode.ForRead, false, false) as Wall)
                        {
                            if (null != w)
                                counter = w.WallModifierCount;
                        }

                        t.Commit();
                    }
                    catch
                    {
                        if (null != t)
                            t.Abort();
                    }
                }
            }
            CommonProperties.UpdateCount(WallPlanModifierSplitBtnId, WallPlanModifierCountBtnId, WallPlanModifierCountStrResId, counter);
        }
        #endregion

        #region Body Modifiers
        /// <summary>
        /// Reads every id in the current selection set rather than only the first item, in a fresh
        /// transaction per item.
        /// </summary>
        public void WallBodyModifierSplitBtn_DropDownOpened(object sender, EventArgs e)
        {
            ObjectIdCollection selIds = AecRibbonUtils.getCurrentSelectionSet();
            if (null == selIds || selIds.Count < 1)
            {
                return;
            }

            // Without an active document there is no database to read from, so nothing is updated.
            Document doc = Application.DocumentManager.MdiActiveDocument;

            if (null == doc)
            {
                return;
            }

            // The value -1 marks both "no wall read yet" and "ambiguous". For example, walls with
            // 2, 2 and 2 bodies give 2, while 2 then 3 gives -1. A non-wall anywhere also gives
            // -1.
            int counter = -1;
            Database db = doc.Database;
            TransactionManager tm = db.TransactionManager;
            foreach (ObjectId itemId in selIds)
            {
                using (Transaction t = tm.StartOpenCloseTransaction())
                {
                    try
                    {
                        using (Wall w = t.GetObject(itemId, OpenMode.ForRead, false, false) as Wall)
                        {
                            //If the wall is not valid or if not all the items have the same number of modifiers then it is ambiguous so disable
                            if (null == w || (-1 != counter && counter != w.WallCustomGeometryBodyCount))
                            {
                                // The break leaves the loop from inside the using blocks, so this
                                // transaction is disposed without reaching Commit.
                                counter = -1;
                                break;
                            }
                            // The first valid wall seeds counter. Later walls only confirm it.
                            counter = w.WallCustomGeometryBodyCount;
                        }

                        t.Commit();
                    }
                    catch
                    {
                        // An item that throws is aborted and skipped. Counter keeps its earlier
                        // value and the loop moves on to the next id.
                        if (null != t)
                        {
                            t.Abort();
                        }
                    }
                }
            }
            // Receives either the shared count or -1.
            CommonProperties.UpdateCount(WallBodyModifierSplitBtnId, WallBodyModifierCountBtnId, WallBodyModifierCountStrResId, counter);
        }
        #endregion

        #region Interference Conditions
        /// <summary>
        /// Uses the same all-selected-walls agreement rule as the body modifier handler, but
        /// compares WallInterferencesCount.
        /// </summary>
        public void WallInterferenceConditionSplitBtn_DropDownOpened(object sender, EventArgs e)
        {
            ObjectIdCollection selIds = AecRibbonUtils.getCurrentSelectionSet();
            if (null == selIds || selIds.Count < 1)
            {
                return;
            }

            Document doc = Application.DocumentManager.MdiActiveDocument;

            if (null == doc)
            {
                return;
            }

            // Same -1 sentinel: equal interference counts on all walls pass through, and any
            // mismatch or non-wall forces -1.
            int counter = -1;
            Database db = doc.Database;
            TransactionManager tm = db.TransactionManager;
            foreach (ObjectId itemId in selIds)
            {
                using (Transaction t = tm.StartOpenCloseTransaction())
                {
                    try
                    {
                        using (Wall w = t.GetObject(itemId, OpenMode.ForRead, false, false) as Wall)
                        {
                            //If the wall is not valid or if not all the items have the same number of modifiers then it is ambiguous so disable
                            if (null == w || (-1 != counter && counter != w.WallInterferencesCount))
                            {
                                counter = -1;
                                break;
                            }
                            counter = w.WallInterferencesCount;
                        }

                        t.Commit();
                    }
                    catch
                    {
                        if (null != t)
                        {
                            t.Abort();
                        }
                    }
                }
            }
            CommonProperties.UpdateCount(WallInterferenceConditionSplitBtnId, WallInterferenceConditionCountBtnId, WallInterferenceConditionCountStrResId, counter);
        }
        #endregion

        #region Removal of EIP Overrides
        /// <summary>
        /// Unlike the other handlers, the result does not depend on the selection.
        /// </summary>
        public void WallCleanUpEIPSplitBtn_DropDownOpened(object sender, EventArgs e)
        {
            RefreshWallCleanUpEIPData();
        }

        /// <summary>
        /// Enables the two removal buttons when at least one wall anywhere in the active drawing
        /// has component overrides. Otherwise both are disabled.
        /// </summary>
        private void RefreshWallCleanUpEIPData()
        {
            Database db = Application.DocumentManager.MdiActiveDocument.Database;
            TransactionManager tm = db.TransactionManager;
            DBObjectRelationshipManager dbObjRelatioshipMgr = new DBObjectRelationshipManager(db);
            // Collects wall ids from the whole database through the relationship manager, not from
            // the selection.
            ObjectIdCollection wallsCol = dbObjRelatioshipMgr.GetObjectsOfType(RXObject.GetClass(typeof(Wall)), false);
            // Stays false for a drawing with no walls or no overrides.
            bool bEnable = false;

            using (Transaction t = tm.StartOpenCloseTransaction())
            {
                try
                {
                    // One transaction covers the whole scan. It stops at the first wall with a
                    // non-zero WallComponentOverrides count, since one is enough to enable.
                    foreach (ObjectId wallId in wallsCol)
                    {
                        Wall wall = t.GetObject(wallId, OpenMode.ForRead, false) as Wall;
                        if (wall.WallComponentOverrides.Count > 0)
                        {
                            bEnable = true;
                            break;
                        }
                    }
                    t.Commit();
                }
                catch
                {
                    // If the scan throws, bEnable keeps the value reached so far, and the buttons
                    // are still updated below.
                    if (null != t)
                    {
                        t.Abort();
                    }
                }
            }

            // Both buttons receive the same flag.
            UpateSubButton(WallCleanUpEIPSplitBtnId, WallCleanUpEIPRemoveSingleBtnId, bEnable);
            UpateSubButton(WallCleanUpEIPSplitBtnId, WallCleanUpEIPRemoveAllBtnId, bEnable);
        }

        /// <summary>
        /// Finds the split button on whichever tab is active and sets IsEnabled on its direct item
        /// whose Id equals cmdBtnId.
        /// </summary>
        private void UpateSubButton(string splitBtnId, string cmdBtnId, bool value)
        {
            RibbonPaletteSet ribbonPalSet = RibbonServices.RibbonPaletteSet;
            RibbonControl ribbonControl = ribbonPalSet.RibbonControl;
            // Looks only at the active tab, so the split button must be on the tab that is showing
            // when its drop-down opens.
            RibbonTab ribbonTab = ribbonControl.ActiveTab;

            RibbonSplitButton subButton = ribbonTab.FindItem(splitBtnId) as RibbonSplitButton;
            // A split button absent from that tab leaves everything unchanged.
            if (null != subButton)
            {
                foreach (RibbonItem item in subButton.Items)
                {
                    if (item.Id == cmdBtnId)
                    {
                        RibbonCommandButton cmdButton = item as RibbonCommandButton;
                        cmdButton.IsEnabled = value;
                    }
                }
            }
        }
        #endregion
        #endregion
    }
}
