/*
 * Exports Civil 3D corridor feature lines as 3D polylines in the current drawing, driven from a
 * WinForms panel. Loading fills the corridor list, picking a corridor fills the feature-line
 * codes, and the export button turns each checked code into polylines. Each polyline goes on
 * either a chosen layer or its style's plan layer. Depending on the options, the lines are then
 * joined end to end, and may be copied into a new DWG file and erased from the current drawing.
 * The handlers share the form controls and the C3DFunctions document objects, and
 * C3DFunctions.GetBaseObjects must return true before corridors are read.
 */
using System;
using System.Collections;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Civil.ApplicationServices;
using Autodesk.Civil.DatabaseServices;
using Autodesk.Civil.DatabaseServices.Styles;
using Autodesk.AutoCAD.ApplicationServices;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Windows.Forms;
using System.IO;
using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;
using OpenMode = Autodesk.AutoCAD.DatabaseServices.OpenMode;

namespace ExportForConstruction
{
    public partial class UC_ExportForConstruction
    {
        /// <summary>
        /// Resets the panel to its start state and lists every corridor of the Civil document after
        /// two fixed entries: "---" (nothing chosen) and "All Corridors". The fixed entries come
        /// first, so index 0 and 1 never name a real corridor.
        /// </summary>
        private void UC_FeaturLineReport_Load(object sender, EventArgs e)
        {
            try
            {
                // Shows the layer label and list only when the existing-layer option is already
                // checked; by default it is not, so both start hidden.
                if (CHK_ExistingLayer.Checked == false)
                {
                    Label5.Visible = false;
                    CBO_QUADATORLayer.Visible = false;
                }
                else
                {
                    Label5.Visible = true;
                    CBO_QUADATORLayer.Visible = true;
                }

                // All three lists are emptied so that loading the panel again does not add
                // corridors or codes a second time.
                CBO_Corridors.Items.Clear();
                LST_Codes.Items.Clear();
                CBO_QUADATORLayer.Items.Clear();

                CBO_Corridors.Items.Add("---");
                CBO_Corridors.Items.Add("All Corridors");
                CHK_NewDrawing.Visible = true;
                LBL_Exporting.Visible = false;
                TXT_NewDWG.Visible = false;
                BTN_CreateDWG.Visible = false;
                LBL_Exporting.Visible = false;
                CHK_openDWG.Visible = false;

                // Corridors are read only when GetBaseObjects returns true; otherwise the list
                // holds just the two fixed entries.
                if (C3DFunctions.GetBaseObjects())
                {
                    using var docLock = C3DFunctions.QuadatorDoc.LockDocument();
                    using var tr = Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction();
                    // The transaction only reads corridor names and is never committed, so ending
                    // it writes nothing back.
                    foreach (ObjectId objId in C3DFunctions.CivilDoc.CorridorCollection)
                    {
                        var myCorrido = (Corridor)tr.GetObject(objId, OpenMode.ForRead);
                        CBO_Corridors.Items.Add(myCorrido.Name);
                    }
                }

                // Selecting "---" raises CBO_Corridors_SelectedIndexChanged, which clears the code
                // list; no corridor name equals "---" unless one is named that, so no codes are
                // shown.
                CBO_Corridors.SelectedItem = "---";
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.Message, MsgBoxStyle.OkOnly);
            }
        }

        /// <summary>
        /// Fills the layer list with every layer name in the QuadatorDoc database while the option
        /// is checked, and empties it when unchecked.
        /// </summary>
        private void CHK_ExistingLayer_CheckedChanged(object sender, EventArgs e)
        {
            if (CHK_ExistingLayer.Checked == true)
            {
                Label5.Visible = true;
                CBO_QUADATORLayer.Visible = true;
                // The list is not cleared here. Unchecking clears it, and so does loading, which
                // keeps a later re-check from adding the same layer names twice.
                using var docLock = C3DFunctions.QuadatorDoc.LockDocument();
                using var tr = Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction();
                var acCurDataBase = C3DFunctions.QuadatorDoc.Database;
                var layTab = (LayerTable)tr.GetObject(acCurDataBase.LayerTableId, OpenMode.ForRead);
                foreach (ObjectId objId in layTab)
                {
                    var layTabRec = (LayerTableRecord)tr.GetObject(objId, OpenMode.ForRead);
                    CBO_QUADATORLayer.Items.Add(layTabRec.Name);
                }
            }
            else
            {
                // Clearing the items also clears the selection, so an export run after the option
                // is turned on again uses no stale layer.
                Label5.Visible = false;
                CBO_QUADATORLayer.Visible = false;
                CBO_QUADATORLayer.Items.Clear();
            }
        }

        /// <summary>
        /// Rebuilds the checkable code list from the feature-line codes of the selected corridor,
        /// or of all corridors with each code name listed once.
        /// </summary>
        private void CBO_Corridors_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                LST_Codes.Items.Clear();
                // CheckBoxes must be on before items are added so that Button1_Click can read each
                // item's Checked state.
                LST_Codes.CheckBoxes = true;

                if (C3DFunctions.GetBaseObjects())
                {
                    using var docLock = C3DFunctions.QuadatorDoc.LockDocument();
                    using var tr = Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction();
                    
                    // For a single corridor, every corridor whose name equals the selection
                    // contributes its codes, so two corridors sharing a name would both be listed,
                    // with no duplicate check.
                    if (!Equals(CBO_Corridors.SelectedItem, "All Corridors")) {
                        foreach (ObjectId objId in C3DFunctions.CivilDoc.CorridorCollection)
                        {
                            var myCorrido = (Corridor)tr.GetObject(objId, OpenMode.ForRead);
                            if (myCorrido.Name == CBO_Corridors.SelectedItem.ToString())
                            {
                                var featureLineCodes = myCorrido.FeatureLineCodeInfos;
                                foreach (FeatureLineCodeInfo featureLineCode in featureLineCodes)
                                    LST_Codes.Items.Add(featureLineCode.CodeName);
                                 }
                        }
                    }
                    else
                    {
                        // For "All Corridors", each code is compared with the text of every item
                        // already listed and added only if new. For example, corridors with codes
                        // {Top, Datum} and {Top, ETW} give the list Top, Datum, ETW.
                        foreach (ObjectId objId in C3DFunctions.CivilDoc.CorridorCollection)
                        {
                            var myCorrido = (Corridor)tr.GetObject(objId, OpenMode.ForRead);
                            var featureLineCodes = myCorrido.FeatureLineCodeInfos;
                            foreach (FeatureLineCodeInfo featureLineCode in featureLineCodes)
                            {
                                // Check for existing item to avoid duplicates
                                if (LST_Codes.Items.Count == 0)
                                    LST_Codes.Items.Add(featureLineCode.CodeName);
                                else
                                {
                                    bool found = false;
                                    for (int i = 0; i < LST_Codes.Items.Count; i++)
                                    {
                                        string itemText = LST_Codes.Items[i].Text;
                                        if (featureLineCode.CodeName == itemText)
                                        {
                                            found = true;
                                            break;
                                        }
                                    }

                                    if (!found)
                                        LST_Codes.Items.Add(featureLineCode.CodeName);
                                }
                            }
                        }
                    }
                }

                // Every code starts unchecked, so nothing is exported until the user ticks codes.
                foreach (ListViewItem li in LST_Codes.Items)
                    li.Checked = false;
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.Message, MsgBoxStyle.OkOnly);
            }
        }

        /// <summary>
        /// Runs the export. It first validates the output path, then creates the polylines in one
        /// transaction. After that come the optional join and the optional copy into a new drawing.
        /// Each later step works on the ids gathered in polyPlineCollection.
        /// </summary>
        private void Button1_Click(object sender, EventArgs e)
        {
            if (CHK_NewDrawing.Checked == true)
            {
                // With the new-drawing option on, a null or empty path stops the export before any
                // drawing change.
                if ((TXT_NewDWG.Text ?? "") == "")
                {
                    Interaction.MsgBox("Define a name and locationfor the new drawing", MsgBoxStyle.Critical);
                    return;
                }
            }

            // Show message
            LBL_Exporting.Visible = true;
            // Refresh forces the status label to paint now, since the long export that follows
            // runs on the UI thread and would otherwise delay the repaint.
            this.Refresh();

            // polyPlineCollection keeps every exported polyline id and is shrunk by the join step.
            // ThisArray holds the ids merged during one join pass.
            var polyPlineCollection = new ObjectIdCollection();
            var ThisArray = new ObjectIdCollection();
            var ListOFPolylines = new ObjectIdCollection();

            LBL_Exporting.Visible = true;

            var acCurDB = C3DFunctions.QuadatorDoc.Database;
            {
                try
                {
                    Autodesk.AutoCAD.DatabaseServices.Polyline3d pl3D = null;
                    string FLname = "";

                    // The document is locked because this handler runs from a form, not a command,
                    // and it writes to the drawing.
                    using var docLock = C3DFunctions.QuadatorDoc.LockDocument();
                    using var tr = Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction();
                    var blkTbl = (BlockTable)tr.GetObject(acCurDB.BlockTableId, OpenMode.ForRead);
                    // Model space is opened for write while the polylines are created.
                    var blk = (BlockTableRecord)tr.GetObject(blkTbl[BlockTableRecord.ModelSpace], OpenMode.ForWrite);
                    // Both branches below walk every corridor; the first acts only on the corridor
                    // named in the list, the second on all of them.
                    foreach (ObjectId objId in C3DFunctions.CivilDoc.CorridorCollection)
                    {
                        int j = 0;
                        var myCorrido = (Corridor)tr.GetObject(objId, OpenMode.ForRead);

                        // If CBO_Corridors selected item is not All Corridors
                        if (!Equals(CBO_Corridors.SelectedItem, "All Corridors"))
                        {
                            // When "---" is selected, no corridor normally matches, so nothing is
                            // exported and the transaction commits with no change.
                            if (myCorrido.Name == CBO_Corridors.SelectedItem.ToString())
                            {
                                // For each checked code, only the main baseline feature lines of
                                // each baseline are searched, matched by code name.
                                for (int i = 0; i < LST_Codes.Items.Count; i++)
                                {
                                    if (LST_Codes.Items[i].Checked)
                                    {
                                        FLname = LST_Codes.Items[i].Text;

                                        // Loop thru BaseLines
                                        foreach (Baseline B in myCorrido.Baselines)
                                        {
                                            var featureLines = B.MainBaselineFeatureLines.FeatureLineCollectionMap;
                                            // Loop thru Main BaseLine collection
                                            foreach (FeatureLineCollection featureLines1 in featureLines)
                                            {
                                                if (featureLines1.FeatureLineCodeInfo.CodeName == FLname)
                                                {
                                                    // Loop thru FeatureLines
                                                    foreach (CorridorFeatureLine FL in featureLines1)
                                                    {
                                                        // Each id returned by ExportAsPolyline3dCollection
                                                        // is opened as a Polyline3d for write and recorded
                                                        // for the join and copy steps.
                                                        foreach (object plyLinIDItem in FL.ExportAsPolyline3dCollection() as IEnumerable)
                                                        {
                                                            var plyLinID = (ObjectId)plyLinIDItem;
                                                            polyPlineCollection.Add(plyLinID);
                                                            ListOFPolylines.Add(plyLinID);
                                                            pl3D = new Autodesk.AutoCAD.DatabaseServices.Polyline3d();
                                                            pl3D.SetDatabaseDefaults();
                                                            pl3D.Dispose();
                                                            // make pline3d
                                                            var blkTblRecP  = (Polyline3d)tr.GetObject(plyLinID, OpenMode.ForWrite);
                                                            // Layer rule: with the existing-layer option on and
                                                            // a layer selected, that layer is used. Otherwise
                                                            // the layer comes from the feature line's style plan
                                                            // display. Convert.ToString of a null selection
                                                            // gives an empty string, which selects the style
                                                            // layer.
                                                            if (CHK_ExistingLayer.Checked)
                                                            {
                                                                if (!(Convert.ToString(CBO_QUADATORLayer.SelectedItem) == ""))
                                                                    blkTblRecP.Layer = CBO_QUADATORLayer.SelectedItem.ToString();
                                                                else
                                                                {
                                                                    // If the style id does not resolve to a
                                                                    // FeatureLineStyle, the cast gives null and the next
                                                                    // line throws, which lands in the outer catch.
                                                                    var style = tr.GetObject(FL.StyleId, OpenMode.ForRead) as FeatureLineStyle;
                                                                    blkTblRecP.Layer = style.GetFeatureLineDisplayStylePlan().Layer;
                                                                }
                                                            }
                                                            else
                                                            {
                                                                var style = tr.GetObject(FL.StyleId, OpenMode.ForRead) as FeatureLineStyle;
                                                                blkTblRecP.Layer = style.GetFeatureLineDisplayStylePlan().Layer;
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                        else
                        {
                            // Same export as the single-corridor branch, applied to every
                            // corridor, and the polylines are opened through the top transaction
                            // by ObjectId.GetObject.
                            for (int i = 0; i < LST_Codes.Items.Count; i++)
                            {
                                if (LST_Codes.Items[i].Checked)
                                {
                                    FLname = LST_Codes.Items[i].Text;

                                    // Loop thru BaseLines
                                    foreach (Baseline B in myCorrido.Baselines)
                                    {
                                        var featureLines = B.MainBaselineFeatureLines.FeatureLineCollectionMap;
                                        // Loop thru Main BaseLine collection
                                        foreach (FeatureLineCollection featureLines1 in featureLines)
                                        {
                                            if (featureLines1.FeatureLineCodeInfo.CodeName == FLname)
                                            {
                                                // Loop thru FeatureLines
                                                foreach (CorridorFeatureLine FL in featureLines1)
                                                {
                                                    var plyLinIDs = FL.ExportAsPolyline3dCollection();
                                                    foreach (object plyLinIDItem in plyLinIDs)
                                                    {
                                                        var plyLinID = (ObjectId)plyLinIDItem;
                                                        polyPlineCollection.Add(plyLinID);
                                                        ListOFPolylines.Add(plyLinID);
                                                        pl3D = new Polyline3d();
                                                        pl3D.Dispose();
                                                        var blkTblRecP = (Polyline3d)plyLinID.GetObject(OpenMode.ForWrite);
                                                        // SetDatabaseDefaults resets the exported line's
                                                        // layer, color, linetype and similar properties to
                                                        // the current database defaults before the layer
                                                        // rule below overrides the layer.
                                                        blkTblRecP.SetDatabaseDefaults();
                                                        if (CHK_ExistingLayer.Checked == true)
                                                        {
                                                            if (!(Convert.ToString(CBO_QUADATORLayer.SelectedItem) == ""))
                                                            {
                                                                blkTblRecP.Layer = CBO_QUADATORLayer.SelectedItem.ToString();
                                                            }
                                                            else
                                                            {
                                                                var style = tr.GetObject(FL.StyleId, OpenMode.ForRead) as FeatureLineStyle;
                                                                blkTblRecP.Layer = style.GetFeatureLineDisplayStylePlan().Layer;
                                                            }
                                                        }
                                                        else
                                                        {
                                                            var style = tr.GetObject(FL.StyleId, OpenMode.ForRead) as FeatureLineStyle;
                                                            blkTblRecP.Layer = style.GetFeatureLineDisplayStylePlan().Layer;
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }

                    // Any exception before this point skips the commit, so the export is undone
                    // when tr is disposed, and the join and copy steps are skipped.
                    tr.Commit();
                }
                catch (Exception ex)
                {
                    Interaction.MsgBox(ex.Message, MsgBoxStyle.OkOnly);
                    LBL_Exporting.Visible = false;
                    return;
                }

                // Joining works on the ids that were committed above; each merge gets its own
                // transaction so one failed join does not undo the others.
                if (CHK_Join.Checked == true)
                {
                    ListOFPolylines.Clear();
                    try
                    {
                        // The outer loop walks a copy of polyPlineCollection and skips ids that an
                        // earlier pass has already joined and removed.
                        var joinIds = new ObjectId[polyPlineCollection.Count];
                        polyPlineCollection.CopyTo(joinIds, 0);
                        foreach (ObjectId id in joinIds)
                        {
                            if (!polyPlineCollection.Contains(id))
                                continue;
                            // The inner loop tries to join every other remaining polyline into the
                            // current one. For ids [A, B, C] where only A and B touch, the pass
                            // for A absorbs and erases B, and C fails silently. The list becomes
                            // [A, C], and B is then skipped by the Contains check.
                            using var docLock = C3DFunctions.QuadatorDoc.LockDocument();
                            using var tr = Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction();
                            Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;
                            Autodesk.AutoCAD.DatabaseServices.Entity ent1 = (Autodesk.AutoCAD.DatabaseServices.Entity)tr.GetObject(id, OpenMode.ForRead);
                            for (int i = 0; i < polyPlineCollection.Count; i++)
                            {
                                try
                                {
                                    ObjectId ent2Id = polyPlineCollection[i];
                                    // An id is never joined to itself. polyPlineCollection is not
                                    // changed during this inner loop, so index i stays valid.
                                    if (ent2Id != id)
                                    {
                                        // JoinEntity extends the current polyline with ent2. The
                                        // absorbed polyline is then erased, and its id is kept so
                                        // it can be removed once the pass ends.
                                        using var tr2 = Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction();
                                        Autodesk.AutoCAD.DatabaseServices.Entity ent2 = (Autodesk.AutoCAD.DatabaseServices.Entity)tr2.GetObject(ent2Id, OpenMode.ForRead);
                                        var ent22 = (Autodesk.AutoCAD.DatabaseServices.Entity)tr2.GetObject(id, OpenMode.ForWrite);
                                        ent22.JoinEntity(ent2);
                                        ent2.UpgradeOpen();
                                        ent2.Erase();
                                        ThisArray.Add(ent2Id);
                                        tr2.Commit();
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // entity wrong type or failed
                                }
                            }

                            // Commits the outer transaction so the nested tr2 commits of this pass
                            // are kept.
                            tr.Commit();

                            // remove joined items from polyidcollection
                            foreach (ObjectId joinedId in ThisArray)
                                polyPlineCollection.Remove(joinedId);

                            ThisArray.Clear();
                        }

                        // The success message appears here only when no new drawing is made; the
                        // new-drawing path reports through its own messages instead.
                        if (!CHK_NewDrawing.Checked)
                            Interaction.MsgBox("Export For Construction completed succesfully!", MsgBoxStyle.OkOnly);
                    }
                    catch (Exception ex)
                    {
                        Interaction.MsgBox(ex.Message + " Joining Plines", MsgBoxStyle.OkOnly);
                    }
                }

                // When the new-drawing option is on, the remaining polylines are copied to a new
                // DWG and then erased from the current drawing. If the copy or save throws, the
                // outer catch skips the erase, so the lines stay in the current drawing.
                if (CHK_NewDrawing.Checked == true)
                {
                    try
                    {
                        var DbO = acCurDB;
                        // Database(true, true) builds a standalone database with default tables
                        // and no open document, and it is disposed after saving.
                        var newDB = new Database(true, true);
                        {
                            try
                            {
                                // Create a New Empty Database 
                                var OriginalBMS = SymbolUtilityServices.GetBlockModelSpaceId(DbO);
                                var NewBMS = SymbolUtilityServices.GetBlockModelSpaceId(newDB);
                                // WblockCloneObjects copies the polylines, with the layers and
                                // other records they reference, into the new model space. Replace
                                // makes copied records overwrite same-named ones already in the
                                // new database.
                                var idMap = new IdMapping();
                                // Wblock/Deep Clone objects from the current database to the new database 
                                DbO.WblockCloneObjects(polyPlineCollection, NewBMS, idMap, DuplicateRecordCloning.Replace, false);
                                // The file is written in the AC1027 DWG format to the path from
                                // the text box.
                                newDB.SaveAs(TXT_NewDWG.Text, DwgVersion.AC1027);
                            }
                            finally { newDB?.Dispose(); }
                        }

                        // A fresh transaction erases the originals only after the save has
                        // succeeded.
                        using var docLock1 = C3DFunctions.QuadatorDoc.LockDocument();
                        using var tr = Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction();
                        try
                        {
                            // After the copy, the source polylines are erased from the current
                            // drawing, so they exist only in the new file. A line that fails is
                            // skipped and counted, and the count is reported.
                            int failedErase = 0;
                            foreach (ObjectId item in polyPlineCollection)
                            {
                                try
                                {
                                    var pl = (Autodesk.AutoCAD.DatabaseServices.Polyline3d)tr.GetObject(item, OpenMode.ForWrite);
                                    pl.Erase();
                                }
                                catch (Exception) { failedErase++; }
                            }
                            if (failedErase > 0)
                                Interaction.MsgBox(failedErase + " polyline(s) could not be removed from the current drawing.", MsgBoxStyle.Exclamation);
                        }
                        catch (Exception ex) { }

                        // Committing makes the erasures permanent; any failure inside the block
                        // above has already been counted or swallowed.
                        tr.Commit();

                        // Opens the saved file only if it exists on disk, then calls ZoomExtents
                        // by late binding on the QuadatorApplication object. The member is
                        // resolved by name at run time, and a failure reaches the catch below.
                        if (CHK_openDWG.Checked)
                        {
                            // Open In AutoCAD
                            DocumentCollection acDocMgr = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager;
                            if (File.Exists(TXT_NewDWG.Text))
                            {
                                acDocMgr.Open(TXT_NewDWG.Text, false);
                                object quadatorApp = Autodesk.AutoCAD.ApplicationServices.Application.QuadatorApplication;
                                NewLateBinding.LateCall(quadatorApp, null, "ZoomExtents", new object[] { }, null, null, null, true);
                            }
                            else
                            {
                                acDocMgr.MdiActiveDocument.Editor.WriteMessage("File " + TXT_NewDWG.Text + " does not exist.");
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        // Any failure in copying, saving, erasing or opening ends here with one
                        // generic message.
                        Interaction.MsgBox("an error occured while creating the new dwg file!", MsgBoxStyle.Critical);
                    }
                }

                // The status label is hidden once all chosen steps have run, whether or not the
                // join or copy reported an error.
                LBL_Exporting.Visible = false;
            }
        }

        /// <summary>
        /// Shows the path box, browse button and open option only with the new-drawing option on,
        /// and clears the path either way so Button1_Click asks for a fresh one.
        /// </summary>
        private void CHK_NewDrawing_CheckedChanged(object sender, EventArgs e)
        {
            if (CHK_NewDrawing.Checked == true)
            {
                TXT_NewDWG.Visible = true;
                TXT_NewDWG.Text = "";
                BTN_CreateDWG.Visible = true;
                CHK_openDWG.Visible = true;
            }
            else
            {
                TXT_NewDWG.Visible = false;
                TXT_NewDWG.Text = "";
                BTN_CreateDWG.Visible = false;
                CHK_openDWG.Visible = false;
                // Unchecking also clears the open option, so a hidden checkbox cannot make
                // Button1_Click open a file.
                CHK_openDWG.Checked = false;
            }
        }

        /// <summary>
        /// Asks for the target DWG path and copies it into the text box.
        /// </summary>
        private void BTN_CreateDWG_Click(object sender, EventArgs e)
        {
            SaveFileDialog2.FileName = "";
            SaveFileDialog2.Filter = "AutoCAD drawing (*.dwg)|*.dwg";
            SaveFileDialog2.DefaultExt = "dwg";
            // The dialog result is not checked. FileName was cleared beforehand, so a cancel
            // leaves the path box empty and Button1_Click then refuses to export. DefaultExt adds
            // ".dwg" when the user types a name without an extension.
            SaveFileDialog2.ShowDialog();
            TXT_NewDWG.Text = SaveFileDialog2.FileName;
        }
    }
}
