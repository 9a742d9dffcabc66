/*
 * Static helpers and WPF value converters that let AEC ribbon controls run AutoCAD command macros
 * and read the state of the active drawing. SendStringToExecute is the shared exit point: it logs
 * the ribbon invocation when a ribbon palette exists, may prefix cancel characters, and then hands
 * the macro to the internal command runner. Other helpers query the active document for in-place
 * edit mode, the implied selection, wall cut lines, paper space, display representations and tag
 * blocks; the tag check uses a type loaded by reflection and cached in static fields. The
 * converters turn bound values into a checked state and, on ConvertBack, run an on or off macro
 * instead of returning a value. InitEditorNameIDDict fills EditorNameIDDict and should run once
 * before the dictionary is read.
 */
using System;
using System.IO;
using System.Reflection; // for assembly load
using System.Windows;
using System.Globalization;
using System.Collections.Generic; // for List

using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.Windows;
using Autodesk.AutoCAD.Windows.Data;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Windows.ToolPalette;
using Autodesk.AutoCAD.GraphicsInterface;

using Autodesk.Windows;
using Autodesk.Internal.Windows;

using Application = Autodesk.AutoCAD.ApplicationServices.Application;

namespace Autodesk.Aec.UI.Ribbon
{
    /**
     * ------------------------------------------------------------------------------------
     * 
     * AecRibbonUtils
     * 
     * ------------------------------------------------------------------------------------
     */
    public static class AecRibbonUtils
    {
        // ----------------------------------------------
        public static EditorNameID CachedEditorNameID = 0;             // Cached value for ACA editor name ID from our list of ACE editors.

        /// <summary>
        /// Null until InitEditorNameIDDict runs. It maps in-place editor class names to IDs, and
        /// more than one name can map to the same ID.
        /// </summary>
        public static Dictionary<string, EditorNameID> EditorNameIDDict;

        /// <summary>
        /// Members start at 1, so the default value 0 of CachedEditorNameID matches no member and
        /// IsACAEIPMode(nameID) returns false for every member.
        /// </summary>
        public enum EditorNameID
        {
            AecProfileEditCommandInProgressID		= 1,
            AecWallPlanModifierCommandInProgressID 	= 2,
            AecWallEndCapCommandInProgressID  		= 3,
            AecWallSweepCommandInProgressID 		= 4,
            AecWallRoofFloorlineCommandInProgressID = 5,
            AecWallCleanupIPECommandInProgressID 	= 6,
            AecSpaceIPECommandInProgressID  		= 7,
            AecSlabIPECommandInProgressID 			= 8,
            AecStructuralMemberIPECommandInProgressID = 9,
            AecStairIPECommandInProgressID 			= 10,
            AecMassGroupIPECommandInProgressID 		= 11,
            AecWallBodyModifierIPECommandInProgressID   = 12,
            AecMaterialBoundaryEIPCommandInProgressID	= 13,
            AecLineworkEIPCommandInProgressID			= 14,
            AecRailingProfileIPECommandInProgressID		= 15,
            AecSurfaceHatchIPECommandInProgressID		= 16,
            AecMaskBlockRefIPECommandInProgressID		= 17,
            AecSlabEdgeProfileIPECommandInProgressID	= 18,
            AecGridDivisionCommandInProgressID			= 19,
            AecGridAssemblyProfileCommandInProgressID	= 20,
            AecMassElementProfileIPECommandInProgressID = 21,
        };

        // send command to Autocad
        public static void SendStringToExecute(String sMacro, bool echoCommand, bool bCancelCurrentCmd, bool bRestoreSelection, bool bMenuMacro, String sPanelName)
        {
            // A null or empty macro does nothing; this also makes the sExecMacro[0] reads below
            // safe.
            if (String.IsNullOrEmpty(sMacro))
            {
                return;
            }

            // Without an active document the method returns before logging, so no macro is logged
            // or run.
            Document acDoc = Application.DocumentManager.MdiActiveDocument;

            if (acDoc == null)
                return;

            // create log utility
            if (Autodesk.AutoCAD.Ribbon.RibbonServices.RibbonPaletteSet != null)
            {
                // Logging happens only when both the palette set and its ribbon control exist;
                // without them the macro still runs, just unlogged.
                if (Autodesk.AutoCAD.Ribbon.RibbonServices.RibbonPaletteSet.RibbonControl != null)
                {
                    Autodesk.Windows.RibbonControl ribbonctrl = Autodesk.AutoCAD.Ribbon.RibbonServices.RibbonPaletteSet.RibbonControl;
                    string activetabName = "";
                    Autodesk.Internal.Windows.RibbonDock ribbondock = Autodesk.AutoCAD.Ribbon.RibbonServices.RibbonPaletteSet.DockState;
                    // Dock codes for the log are Top 1, Left 2, Right 3 and None 4. Any other dock
                    // state leaves 0.
                    int dockinfo = 0;

                    // get current docking
                    switch (ribbondock)
                    {
                        case Autodesk.Internal.Windows.RibbonDock.Top:
                            dockinfo = 1;
                            break;

                        case Autodesk.Internal.Windows.RibbonDock.Left:
                            dockinfo = 2;
                            break;

                        case Autodesk.Internal.Windows.RibbonDock.Right:
                            dockinfo = 3;
                            break;

                        case Autodesk.Internal.Windows.RibbonDock.None:
                            dockinfo = 4;
                            break;
                    }

                    // With no active tab, an empty title is logged.
                    if (ribbonctrl.ActiveTab != null)
                        activetabName = ribbonctrl.ActiveTab.Title;

                    // A null panel name is logged as an empty string.
                    Autodesk.AutoCAD.Internal.CipUtils.Instance().LogRibbonItemCommandExecute(sMacro, activetabName, (sPanelName != null) ? sPanelName : "", bMenuMacro, dockinfo);
                }
            }

            String sExecMacro = sMacro;
            if (bCancelCurrentCmd)
            {
                // The cancel prefix is skipped when the macro already starts with an apostrophe
                // (transparent command), an asterisk (repeating macro) or character code 3
                // (Ctrl+C), and also when it contains the text ^C anywhere. For example, "LINE "
                // becomes two Ctrl+C characters followed by "LINE ", while "^C^CLINE " is passed
                // unchanged.
                if (sExecMacro[0] != '\'' && sExecMacro[0] != '*' && sExecMacro[0] != 3)
                {
                    int iSpecial = sMacro.IndexOf("^C", 0);
                    if (iSpecial < 0)
                    {
                        // prefix the macro to cancel current commands
                        sExecMacro = String.Format(CultureInfo.InvariantCulture, "{0}{1}{2}",
                            System.Convert.ToChar(3), System.Convert.ToChar(3), sExecMacro);
                    }
                }
            }

#pragma warning disable 1634, 1691
            try
            {
                // echoCommand is passed negated. Only AutoCAD runtime exceptions are swallowed, so
                // a rejected macro does not surface to the ribbon binding; other exception types
                // still propagate.
                Autodesk.AutoCAD.Internal.Utils.Do_Cmd(sExecMacro, bRestoreSelection, bMenuMacro, !echoCommand, false);
            }
            catch (Autodesk.AutoCAD.Runtime.Exception)
            {
                // Do nothing
            }

#pragma warning restore 1634, 1691

        }


        // Fill the map from AEC in-place editor names to editor name IDs
        public static void InitEditorNameIDDict()
        {
            // The dictionary is created lazily, but every key is added unconditionally. A second
            // call therefore throws ArgumentException on the first duplicate key, so this must run
            // at most once per process.
            if (EditorNameIDDict == null)
            {
                EditorNameIDDict = new Dictionary<string, EditorNameID>();
            }

            // The ExplorerEditor which is the default InPlace Editor doesn't count.
            EditorNameIDDict.Add("AecDbOpeningShapeProfileEditor", EditorNameID.AecProfileEditCommandInProgressID);
            EditorNameIDDict.Add("AecDbWallModifierEditor", EditorNameID.AecWallPlanModifierCommandInProgressID);
            EditorNameIDDict.Add("AecDbWallEndcapEditor", EditorNameID.AecWallEndCapCommandInProgressID);
            EditorNameIDDict.Add("AecDbWallSweepModifierProfileEditor", EditorNameID.AecWallSweepCommandInProgressID);
            EditorNameIDDict.Add("AecDbCutLineEditor", EditorNameID.AecWallRoofFloorlineCommandInProgressID);
            EditorNameIDDict.Add("AecDbWallCleanupEditor", EditorNameID.AecWallCleanupIPECommandInProgressID);
            EditorNameIDDict.Add("AecDbSpaceBodyModifierEditor", EditorNameID.AecSpaceIPECommandInProgressID);
            EditorNameIDDict.Add("AecDbSlabBodyModifierEditor", EditorNameID.AecSlabIPECommandInProgressID);
            EditorNameIDDict.Add("AecsDbMemberBodyModifierEditor", EditorNameID.AecStructuralMemberIPECommandInProgressID);
            EditorNameIDDict.Add("AecDbStairBodyModifierEditor", EditorNameID.AecStairIPECommandInProgressID);
            EditorNameIDDict.Add("AecDbMassGroupEditor", EditorNameID.AecMassGroupIPECommandInProgressID);
            EditorNameIDDict.Add("AecDbWallBodyModifierEditor", EditorNameID.AecWallBodyModifierIPECommandInProgressID);

            EditorNameIDDict.Add("AecDb2dSectionHatchRegionProfEditor", EditorNameID.AecMaterialBoundaryEIPCommandInProgressID);
            EditorNameIDDict.Add("AecDb2dSectionVectorsEditor", EditorNameID.AecLineworkEIPCommandInProgressID);
            EditorNameIDDict.Add("AecDbRailingProfileEditor", EditorNameID.AecRailingProfileIPECommandInProgressID);
            EditorNameIDDict.Add("AecDbHatchOverrideEditor", EditorNameID.AecSurfaceHatchIPECommandInProgressID);
            EditorNameIDDict.Add("AecDbMaskBlockRefProfEditor", EditorNameID.AecMaskBlockRefIPECommandInProgressID);
            EditorNameIDDict.Add("AecDbSlabEdgeProfileEditor", EditorNameID.AecSlabEdgeProfileIPECommandInProgressID);
            EditorNameIDDict.Add("AecDbGridAssemblyGridEditor", EditorNameID.AecGridDivisionCommandInProgressID);
            EditorNameIDDict.Add("AecDbGridAssemblyEdgeProfileEditor", EditorNameID.AecGridAssemblyProfileCommandInProgressID);
            // The revolution and extrusion mass element profile editors share the same ID.
            EditorNameIDDict.Add("AecDbMassElemRevnProfEditor", EditorNameID.AecMassElementProfileIPECommandInProgressID);
            EditorNameIDDict.Add("AecDbMassElemExtrnProfEditor", EditorNameID.AecMassElementProfileIPECommandInProgressID);

            return;
        }


        // Returns true if an AEC object is in "Inplace ACA Edit Mode"
        public static bool IsACAEIPMode()
        {
            bool onmode = false;
            // Reads the database of the active document with no null check, so this needs an open
            // document.
            Database db = Application.DocumentManager.MdiActiveDocument.Database;

            // Edit mode means exactly this: the returned in-place editor id is not ObjectId.Null.
            ObjectId ipeId = Autodesk.Aec.DatabaseServices.InplaceEditorUtilities.InplaceEditorIdInInPlaceEditMode(db);
            if (!ipeId.Equals(ObjectId.Null))
                onmode = true;

            return onmode;
        }


        // Returns true if the cached ID matches the parameter name ID.
        public static bool IsACAEIPMode(EditorNameID nameID)
        {
            // A plain comparison with the cached value that does not query the database, unlike
            // the parameterless overload.
            if (CachedEditorNameID != nameID)
            {
                return false;
            }

            return true;
        }


        /// <summary>
        ///   get the current autocad selection set and return ObjectIdCollection
        /// </summary>
        static public ObjectIdCollection getCurrentSelectionSet()
        {
            // Every path returns a collection, never null. The result is empty when there is no
            // document, when SelectImplied (the pickfirst set) is not OK, or when the set holds no
            // ids.
            Document doc = Application.DocumentManager.MdiActiveDocument;

            if (doc == null)
                return new ObjectIdCollection();

            Editor ed = doc.Editor;
            ObjectId[] oids = null;
            PromptSelectionResult result = ed.SelectImplied();
            if (result.Status == PromptStatus.OK)
            {
                SelectionSet set = result.Value;
                oids = set.GetObjectIds();
                if (oids.Length > 0)
                    return new ObjectIdCollection(oids);
            }
            return new ObjectIdCollection();
        }

        /// <summary>
        ///   Take an editing obj id, and get the following, if possible:
        ///		(1) Set whether "Add Gable/Step" option should be included in the right click menu for selected cutlines
        /// <return>
        ///		Returns False if get data did not succeed!
        ///	</return>
        /// </summary>
        static public bool getEditingOperationData(
            ObjectId selObjId,
            ref bool addGableOrStepToRoofLine,
            ref bool addGableOrStepToFloorLine)
        {
            // The outputs describe the wall or curtain wall that owns the in-place edit entity,
            // not the selected entity itself.
            ObjectId parentId = Autodesk.Aec.DatabaseServices.InplaceEditorUtilities.FindParentEntityIdForInplaceEditEntityId(selObjId);

            Database db = Application.DocumentManager.MdiActiveDocument.Database;
            ObjectId ipeId = Autodesk.Aec.DatabaseServices.InplaceEditorUtilities.EntityIdInInPlaceEditMode(db);

            Autodesk.AutoCAD.DatabaseServices.TransactionManager transManager = db.TransactionManager;
            // A read-only query. Commit just ends the transaction; nothing is modified.
            using (Transaction trans = transManager.StartOpenCloseTransaction())
            {
                try
                {
                    // A parentId that cannot be opened throws inside the try, so the method
                    // returns false.
                    DBObject obj = trans.GetObject(parentId, OpenMode.ForRead, false) as DBObject;
                    // Returning here leaves the using block, whose Dispose ends the uncommitted
                    // transaction. The ref outputs stay untouched.
                    if (obj == null)
                        return false;

                    Autodesk.Aec.Arch.DatabaseServices.WallCutLine roofLine = null;
                    Autodesk.Aec.Arch.DatabaseServices.WallCutLine floorLine = null;

                    // Only Wall and CurtainWallLayout expose RoofLine and FloorLine here. Any
                    // other parent type returns false with the outputs unchanged.
                    if (obj is Autodesk.Aec.Arch.DatabaseServices.Wall)
                    {
                        Autodesk.Aec.Arch.DatabaseServices.Wall wall =
                            obj as Autodesk.Aec.Arch.DatabaseServices.Wall;

                        roofLine = wall.RoofLine;
                        floorLine = wall.FloorLine;
                    }
                    else if (obj is Autodesk.Aec.Arch.DatabaseServices.CurtainWallLayout)
                    {
                        Autodesk.Aec.Arch.DatabaseServices.CurtainWallLayout curtainWall =
                            obj as Autodesk.Aec.Arch.DatabaseServices.CurtainWallLayout;

                        roofLine = curtainWall.RoofLine;
                        floorLine = curtainWall.FloorLine;
                    }
                    else
                        return false;

                    // Set addCutLine values
                    // true == result allows 'add gable/step', false == no option
                    if (roofLine != null)
                        addGableOrStepToRoofLine = (roofLine.IsStandardCutLine) ? true : false;
                    else
                        addGableOrStepToRoofLine = false;

                    // A missing cut line counts as "no option". A standard cut line enables Add
                    // Gable/Step, and this rule applies to the roof line above as well.
                    if (floorLine != null)
                        addGableOrStepToFloorLine = (floorLine.IsStandardCutLine) ? true : false;
                    else
                        addGableOrStepToFloorLine = false;

                    trans.Commit();
                }
                catch
                {
                    // Any exception aborts the transaction and the method returns false, with the
                    // outputs possibly only partly set.
                    if (trans != null)
                        trans.Abort();
                    return false;
                }
            }

            // True means the parent was a wall or curtain wall and both outputs were
            // written.
            return true;
        }



        // ---- MgdReverse

        // Check for Secondary (Parallel Dimension) Tag, Pipe Symbol(s), and Duct Symbol(s)
        // AecMgdReverse.MvBlockRefUtils.IsMvBlockRefATag()
        //
        private static Type MvBlockRefUtils;
        /// <summary>
        /// The loaded assembly is shared by both type getters; whichever getter runs last stores
        /// it.
        /// </summary>
        private static Assembly aecMgdReverse;
       
        /// <summary>
        /// Returns false when the helper type cannot be loaded. Otherwise it passes the ObjectId of
        /// the IDataItem to the public static IsMvBlockRefATag and unboxes its bool result.
        /// </summary>
        public static bool IsTagObject(object selection)
        {
            bool isTagObj = false;

            Type typeMvBlkRefUtils = GetMvBlockRefUtils();

            if (typeMvBlkRefUtils != null)
            {
                IDataItem selItem = selection as IDataItem;
                ObjectId objId = selItem.ObjectId;

                object[] parms = { objId };
                object result = typeMvBlkRefUtils.InvokeMember("IsMvBlockRefATag",
                    BindingFlags.Static | // static method
                    BindingFlags.Public |   // Public
                    BindingFlags.DeclaredOnly | BindingFlags.InvokeMethod, null, null, parms);

                isTagObj = (bool)result;
            }

            return isTagObj;
        }
        
        /// <summary>
        /// Each item goes through IsTagObject, so the helper assembly is probed per item whenever
        /// it could not be loaded.
        /// </summary>
        public static bool AreAllTags(Selection selection)
        {
            bool isTagObj = false;

            foreach (var item in selection)
            {
                // True only when every item is a tag; an empty selection gives false.
                if (!IsTagObject(item))
                    return false;
                isTagObj = true;
            }
            
            return isTagObj;
        }


        /// <summary>
        /// A linear scan over the edges of face1 that stops at the first edge whose partner edge
        /// lies on face2. Faces with no edges give false.
        /// </summary>
        public static bool haveCommonEdges(Autodesk.Aec.Modeler.Face face1, Autodesk.Aec.Modeler.Face face2)
        {
            Autodesk.Aec.Modeler.EdgeCollection edges1 = face1.Edges;

            for (int i = 0; i < edges1.Count; i++)
            {
                // Does face1 and face2 share a face (that has the same reverse orientation)?
                if (edges1[i].Partner.Face == face2)
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Lazy load with caching. A missing assembly's FileNotFoundException is swallowed, and
        /// GetType returns null for an unknown type name. In both cases the field stays null and
        /// the load is retried on the next call. Other load exceptions propagate.
        /// </summary>
        private static Type GetMvBlockRefUtils()
        {
            if (MvBlockRefUtils == null)
            {
                try
                {
                    aecMgdReverse = System.Reflection.Assembly.Load("AecMgdReverse");
                    MvBlockRefUtils = aecMgdReverse.GetType("Autodesk.Aec.UI.Ribbon.MvBlockRefUtils");
                }

                catch (System.IO.FileNotFoundException)
                {
                }

            }

            return MvBlockRefUtils;
        }

        private static Type ToggleButtonUtils;
        /// <summary>
        /// Same lazy-load pattern as GetMvBlockRefUtils, caching its own type but overwriting the
        /// shared assembly field.
        /// </summary>
        private static Type GetToggleButtonUtils()
        {
            if (ToggleButtonUtils == null)
            {
                try
                {
                    aecMgdReverse = System.Reflection.Assembly.Load("AecMgdReverse");
                    ToggleButtonUtils = aecMgdReverse.GetType("Autodesk.Aec.UI.Ribbon.ToggleButtonUtils");
                }

                catch (System.IO.FileNotFoundException)
                {
                }
            }

            return ToggleButtonUtils;
        }
        
        // check if user selects multiple (at least two) objects that vary
        // vary defined as different object type
        public static bool IsMultipleVaryingObjects()
        {
            // An empty or single-object selection cannot vary, so it returns false.
            ObjectIdCollection selSet = getCurrentSelectionSet();
            if (selSet == null || selSet.Count <= 1)
                return false;

            ObjectId objId = selSet[0];

            bool hasVaryingObjs = false;

            // Each id is compared with the first one, including the first itself. For example,
            // wall, wall, door becomes true at the third id and stops scanning.
            foreach (ObjectId obj in selSet)
            {
                if (objId.ObjectClass != obj.ObjectClass)
                {
                    hasVaryingObjs = true;
                    break;
                }
            }

            return hasVaryingObjs;
        }

        /// <summary>
        /// TileMode set means the Model tab is active, so this is never paper space.
        /// </summary>
        public static bool IsPaperSpace(Database db)
        {
            if (db.TileMode) // model space
                return false;

            // On a layout tab, this is paper space only when the current viewport is the layout's
            // paper space viewport. Working inside a floating model viewport returns false.
            Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;
            if (db.PaperSpaceVportId == ed.CurrentViewportObjectId)
                return true;

            return false;
        }
   
        
        public static ObjectId GetDispRepId(string str)
        {
            Database db = Application.DocumentManager.MdiActiveDocument.Database;

            Autodesk.Aec.DatabaseServices.DisplayRepresentationManager dispRepMgr = new Autodesk.Aec.DatabaseServices.DisplayRepresentationManager(db);
            ObjectId dispRepId = ObjectId.Null;

            if (dispRepMgr == null)
                return dispRepId;

            // Display representations are found by name in a database dictionary whose id the
            // manager supplies.
            ObjectId dispRepDictId = Autodesk.Aec.DatabaseServices.DisplayRepresentationManager.GetDisplayRepresentationsDictionary(db);

            Autodesk.AutoCAD.DatabaseServices.TransactionManager tm = db.TransactionManager;
            using (Transaction trans = tm.StartOpenCloseTransaction())
            {
                try
                {
                    // Any exception while opening or looking up the entry is swallowed, and
                    // dispRepId keeps ObjectId.Null unless the lookup already succeeded.
                    DBDictionary dict = (DBDictionary)trans.GetObject(dispRepDictId, OpenMode.ForRead, false);
                    dispRepId = dict.GetAt(str);
                    trans.Commit();
                }
                catch
                {
                }
            }

            return dispRepId;
        }
    }   // end of AecRibbonUtils class definition



    /**
    * ------------------------------------------------------------------------------------
    * 
    *  CommandDrivenValueToBooleanConverter
    *  
    *  Value converter for ShowPropertiesButton - dirven by "PROPERTIES" command
    *  
    * ------------------------------------------------------------------------------------
    */
    public class CommandDrivenValueToBooleanConverter : System.Windows.Data.IValueConverter
    {
        /// <summary>
        /// Macros run by ConvertBack when the control becomes checked or unchecked. A null or empty
        /// macro means that direction does nothing.
        /// </summary>
        public String OnMacro	{get;set;}
        public String OffMacro	{get;set;}

        protected virtual Boolean IsChecked(Object value)
        {
            // Unboxes a short, such as a system variable value: 0 is unchecked and any other
            // value, including negatives, is checked. A boxed value of any other type, such as an
            // int, throws InvalidCastException.
            var curValue = (short)value;
            return (curValue != 0);
        }


        #region IValueConverter Members
        public Object	Convert(Object value, Type targetType, 	Object parameter, CultureInfo culture)
        {
            return IsChecked(value);
        }

        /// <summary>
        /// Runs the macro with echo on, current command cancelled, selection not restored, as a
        /// menu macro and with no panel name. The returned value is not the new state; the bound
        /// state changes only through the command the macro runs.
        /// </summary>
        public Object	ConvertBack(Object value, Type targetType, Object parameter, CultureInfo culture)
        {
            var isChecked = (Boolean)value;
            if (isChecked && !String.IsNullOrEmpty(OnMacro))
            {
                AecRibbonUtils.SendStringToExecute(OnMacro, true, true, false, true, null );
            }
            else if (!isChecked && !String.IsNullOrEmpty(OffMacro))
            {
                AecRibbonUtils.SendStringToExecute(OffMacro, true, true, false, true, null );
            }
            return DataBindings.DoNothing;
        }
        #endregion
    }


    /**
   * ------------------------------------------------------------------------------------
   * 
   *  SpaceEditSurfaceConverter
   *  
   *  Value converter for Space DrivenToolSetButton - dirven by "SPEDITSRF" command
   *  
   * ------------------------------------------------------------------------------------
   */
    public class SpaceEditSurfacesConverter : CommandDrivenValueToBooleanConverter
    {
        protected override Boolean IsChecked(Object value)
        {
            // Null and DependencyProperty.UnsetValue mean unchecked. Otherwise Convert.ToBoolean
            // decides, so 1 or "True" is checked and 0 is not.
            return (value != null && value != DependencyProperty.UnsetValue && System.Convert.ToBoolean( value ) );
        }
    }    


    /// <summary>
    /// A class that is used to for converting a value into a Boolean Converter,
    /// and vice-versa.  The value is converted with Convert.ToBoolean.
    /// </summary>
    public class ToggleButtonConverter : CommandDrivenValueToBooleanConverter
    {
        protected override Boolean IsChecked(Object value)
        {
            // Unlike the base class, this accepts any convertible type: Convert.ToBoolean returns
            // false for null and true for any nonzero number.
            return System.Convert.ToBoolean(value);
        }
    }



    /// <summary>
    /// A class that is used to for converting a value into a Boolean Converter,
    /// and vice-versa.  It converts a short, 0 then false
    /// and > 0 then true.
    /// </summary>
    public class ToggleButtonInt16ToBooleanConverter : CommandDrivenValueToBooleanConverter
    {
        protected override Boolean IsChecked(Object value)
        {
            if (value == null)
                return false;

            // Only positive values count as checked. For example, 2 gives true, while 0 and -1
            // give false, unlike the base class, which treats -1 as checked. Values outside the
            // Int16 range throw OverflowException.
            return System.Convert.ToInt16(value) > 0;
        }
    }
    
}
