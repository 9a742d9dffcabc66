/*
 * Registers AutoCAD Map commands for survey data held by survey engines: digitizing a new survey
 * point, zooming to groups, surveys or projects, showing or hiding points, refreshing the survey
 * layer, deleting points and highlighting clipboard points. Every command except
 * MAPSURVEYSETEXCLUSIVELAYERVISIBLITY starts with GetEngine, which matches a typed feature source
 * string against the open engines. Most then read ids through GetGroup, GetProject or GetSurvey
 * and resolve them through that engine. Point visibility changes go through SetFeatureVisibility,
 * which passes a block of packed point ids built by LongArrayBuffer to the native display
 * management library for the layer's display element. Commands share state only through engine and
 * document extended properties such as "coordsyszoom", "DeletedPoints", "DocumentState" and
 * "ProcessVisibilityEvent", and longer work is bracketed by OnStartHeavyOperation and
 * OnEndHeavyOperation.
 */
using System;
using System.Linq;
using System.Text;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.EditorInput;
using OSGeo.MapGuide;
using Autodesk.Gis.Map.Platform;
using Autodesk.Gis.Map.Platform.Interop;
using System.Collections.Generic;
using OSGeo.FDO.Filter;
using OSGeo.FDO.Expression;
using Autodesk.Gis.Map.Survey.Resources;
using Autodesk.Gis.Map.Shared.AsciiImport;
using System.Collections;
using System.Runtime.InteropServices;
[assembly: CommandClass(typeof(Autodesk.Gis.Map.Survey.QuadatorSurveyCommands))]
namespace Autodesk.Gis.Map.Survey
{
    #region Quadator Survey Commands
    /// <summary>
    /// classs QuadatorSurveyCommands implements the member functions of the class
    /// IExtensionApplication
    /// </summary>
    public class QuadatorSurveyCommands : IExtensionApplication
    {
        //name of the main product module
        private const string m_MainModuleName = "AcMapLoader.arx";
        //internal state
        private bool b_MainAppLoaded;

        /// <summary>
        /// Native import for 64-bit processes. The EntryPoint string must match the library's
        /// export exactly. It is called only through SetFeatureVisibility.
        /// </summary>
        [DllImport("AcMapDisplayManagement.arx", EntryPoint = "?SetFeatureVisibility@AcMapDMUtilities@@YAXPEB_WPEA_JH_N@Z", CharSet = CharSet.Auto)]
        internal static extern void SetFeatureVisibility64(string acDbObjectId, IntPtr objectList, int count, bool visible);

        /// <summary>
        /// The 32-bit counterpart of SetFeatureVisibility64, with the same four arguments. It is
        /// called only through SetFeatureVisibility when pointers are 4 bytes wide.
        /// </summary>
        [DllImport("AcMapDisplayManagement.arx", EntryPoint = "?SetFeatureVisibility@AcMapDMUtilities@@YAXPB_WPA_JH_N@Z", CharSet = CharSet.Auto)]
        internal static extern void SetFeatureVisibility32(string acDbObjectId, IntPtr objectList, int count, bool visible);

        /// <summary>
        /// Passes a display element handle string (empty when the layer has none) and a pointer to
        /// count packed 64-bit ids, and sets those features shown or hidden. Every caller in this
        /// class fills objectList with LongArrayBuffer.AllocCoTaskMem and frees it in a finally
        /// block after the call returns.
        /// </summary>
        internal static void SetFeatureVisibility(string acDbObjectId, IntPtr objectList, int count, bool visible)
        {
            // IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and that choice alone
            // picks which import is called.
            if(4 == IntPtr.Size)
            {
                SetFeatureVisibility32(acDbObjectId, objectList, count, visible);
            }
            else
            {
                SetFeatureVisibility64(acDbObjectId, objectList, count, visible);
            }
        }

        /// <summary>
        /// Function to cancel the current AutoCAD command
        /// </summary>
        public static void CancelCurrentQuadatorCommand()
        {
            // The string is queued on the active document rather than run at once. The arguments
            // are activate false, wrapUpInactiveDoc true and echoCommand false, so nothing is
            // echoed to the command line.
            Application.DocumentManager.MdiActiveDocument.SendStringToExecute("\u0003\u0003", false, true, false);
        }

        /// <summary>
        /// function to digitize a point
        /// </summary>
        /// <returns>the geometry property of the digitized point</returns>
        private static MgGeometryProperty DigitizePoint(ref bool hasElevation)
        {
            // Any failure below, including one from the geometry factory or the AGF writer, is
            // rethrown as a single exception with the localized EngNewPointFail message and the
            // original exception as its inner exception.
            try
            {
                PromptPointOptions acCoordOptions =
                    new PromptPointOptions(LocalizedStrings.GetString("EngDigPointPrompt"));
                Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;
                //support for cursor cancel
                acCoordOptions.AllowNone = true;
                PromptPointResult acCoordResult;
                // The prompt runs under a document lock, which is released before the geometry is
                // built. Because AllowNone is set, pressing Enter gives PromptStatus.None, and
                // that is handled like Escape: the method returns null and leaves hasElevation
                // unchanged.
                using (DocumentLock doc = Application.DocumentManager.MdiActiveDocument.LockDocument())
                {
                    acCoordResult = ed.GetPoint(acCoordOptions);
                    if (acCoordResult.Status != PromptStatus.OK)
                    {
                        return null;
                    }
                }
                Autodesk.AutoCAD.Geometry.Point3d point = acCoordResult.Value;
                MgGeometryFactory factory = new MgGeometryFactory();
                // hasElevation is true only for a nonzero picked Z. For example, a pick at (100,
                // 200, 0) leaves it false, and CreateSurveyPoint then forces the stored point's Z
                // back to 0.
                hasElevation = (point.Z != 0);
                MgCoordinate pntCoord = factory.CreateCoordinateXYZ(
                    point.X, point.Y, point.Z);
                MgGeometry geometry = factory.CreatePoint(pntCoord);
                // The point is written as AGF bytes and wrapped in a property named Geometry,
                // which is the form CreateSurveyPoint adds to its insert property collection.
                MgAgfReaderWriter agfWriter = new MgAgfReaderWriter();
                MgByteReader geomByteReader = agfWriter.Write(geometry);
                MgGeometryProperty geomProperty = new MgGeometryProperty(
                    "Geometry", geomByteReader);
                return geomProperty;
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(LocalizedStrings.GetString("EngNewPointFail"), ex);
            }
        }

        /// <summary>
        /// function to get to the active survey engine
        /// </summary>
        /// <returns>The active survey engine</returns>
        private static SurveyEngine GetEngine()
        {
            string fsUri = "";
            Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;
            PromptResult promptResult = null;
            promptResult = ed.GetString(
                "\n" + LocalizedStrings.GetString("engCmdPromptFSD") + " ");
            if (promptResult.Status == PromptStatus.OK)
            {
                fsUri = promptResult.StringResult;
            }
            foreach (SurveyEngine srvEngine in SurveyEngine.SurveyEngines)
            {
                if (fsUri.Equals("fsd://" + srvEngine.FeatureSourceId.Name))
                {
                    return srvEngine;
                }
            }
            return null;
        }

        /// <summary>
        /// function to get SurveyPointGroup
        /// </summary>
        /// <param name="engine">the survey engine</param>
        /// <returns>The specified survey point group</returns>
        private static SurveyPointGroup GetGroup(SurveyEngine engine)
        {
            // -1 marks that no id was entered, so a cancelled prompt and a typed -1 both lead to a
            // null result.
            long groupid = -1;
            Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;
            PromptIntegerResult promptResult = ed.GetInteger(
                "\n" + LocalizedStrings.GetString("engCmdPromptGroupId") + " ");
            if (promptResult.Status == PromptStatus.OK)
            {
                groupid = promptResult.Value;
            }
            // The id prompt is issued before the null engine check, so a caller that passes a null
            // engine still consumes this input.
            if (engine == null)
                return null;
            if (groupid != -1)
            {
                return engine.PointGroup(groupid);
            }
            return null;
        }

        /// <summary>
        /// function to get SurveyProject
        /// </summary>
        /// <param name="engine">the survey engine</param>
        /// <returns>The specified survey project</returns>
        private static SurveyProject GetProject(SurveyEngine engine)
        {
            // As in GetGroup, -1 means no project: a cancel or a typed -1 returns null without a
            // lookup.
            long projectid = -1;
            Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;
            PromptIntegerResult promptResult = ed.GetInteger(
                "\n" + LocalizedStrings.GetString("engCmdPromptProjectId") + " ");
            if (promptResult.Status == PromptStatus.OK)
            {
                projectid = promptResult.Value;
            }
            // The project id is read even when engine is null, which keeps the order of prompts
            // the same on every path.
            if (engine == null)
                return null;
            if (projectid != -1)
            {
                return engine.Project(projectid);
            }
            return null;
        }

        /// <summary>
        /// function to get Survey
        /// </summary>
        /// <param name="engine">the survey engine</param>
        /// <returns>The specified survey </returns>
        private static Survey GetSurvey(SurveyEngine engine)
        {
            // As in GetGroup, -1 means no survey: a cancel or a typed -1 returns null without a
            // lookup.
            long surveyid = -1;
            Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;
            PromptIntegerResult promptResult = ed.GetInteger(
                "\n" + LocalizedStrings.GetString("engCmdPromptSurveyId") + " ");
            if (promptResult.Status == PromptStatus.OK)
            {
                surveyid = promptResult.Value;
            }
            // The survey id is read even when engine is null, so ZoomToSurvey consumes the same
            // inputs whether or not an engine was found.
            if (engine == null)
                return null;
            if (surveyid != -1)
            {
                return engine.Survey(surveyid);
            }
            return null;
        }

        /// <summary>
        /// function to get unclassified points indicator
        /// </summary>
        /// <returns>The unclassified indicator</returns>
        private static bool GetIsUnclassified()
        {
            Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;
            PromptResult promptResult = ed.GetString(
                "\n" + LocalizedStrings.GetString("engCmdPromptZoomTo") + " ");
            // Only the exact, case-sensitive reply Y returns true. Replies such as y, Yes or an
            // empty string, and a cancelled prompt, all return false.
            return (promptResult.Status == PromptStatus.OK &&
                promptResult.StringResult.Equals("Y"));
        }

        /// <summary>
        /// function to highlight survey points
        /// </summary>
        /// <param name="mapLayer">the layer</param>
        /// <param name="highlightFilter">the filter</param>
        private static void HighlightPoints(AcMapLayer mapLayer, string highlightFilter)
        {
            // Highlights features by making them the editor's implied selection. Every exception
            // is swallowed, so a filter that fails or a layer that cannot be queried simply leaves
            // nothing highlighted.
            try
            {
                AcMapMap map = AcMapMap.GetCurrentMap();
                Document doc = Application.DocumentManager.MdiActiveDocument;
                Transaction trans = doc.TransactionManager.StartTransaction();
                try
                {
                    Editor ed = doc.Editor;
                    PromptSelectionResult selres = ed.SelectImplied();
                    // Any current implied selection is cleared first, so only the matched features
                    // end up selected.
                    if (selres.Status != PromptStatus.Error)
                    {
                        ed.SetImpliedSelection(new ObjectId[0]);
                    }
                    // The filter is a feature query string. Examples are "<object id column> = 42"
                    // from CreateSurveyPoint and an IN list from HighlightClipboardPoints.
                    MgFeatureQueryOptions featureQuery = new MgFeatureQueryOptions();
                    featureQuery.SetFilter(highlightFilter);
                    AcMapSelection selectionSet = new AcMapSelection(map);
                    // Matching features are gathered into a map selection, and that selection is
                    // then converted into an AutoCAD selection set that can be handed to the
                    // editor.
                    selectionSet.AddFeatures(mapLayer, mapLayer.SelectFeatures(featureQuery), 0);
                    SelectionSet ss =
                        AcMapFeatureEntityService.AddFeaturesToSelectionSet(null, selectionSet);
                    Application.DocumentManager.MdiActiveDocument.Editor.SetImpliedSelection(ss);
                    trans.Commit();
                }
                catch (System.Exception)
                {
                    // On failure the transaction is aborted. The earlier selection may already
                    // have been cleared by then and is not restored.
                    trans.Abort();
                }
            }
            catch (System.Exception)
            {
            }
        }

        #region IExtensionApplication Members

        /// <summary>
        /// Runs when the extension loads. If the main module is not loaded yet, this loads it and
        /// records in b_MainAppLoaded whether the load worked. When the module was already loaded,
        /// the flag stays false.
        /// </summary>
        public void Initialize()
        {
            //make sure that main application is loaded
            if (!SystemObjects.DynamicLinker.IsModuleLoaded(m_MainModuleName))
            {
                SystemObjects.DynamicLinker.LoadModule(m_MainModuleName, true, true);
                // b_MainAppLoaded is set only here, so it is true only when this instance loaded
                // the module itself.
                b_MainAppLoaded = 
                  SystemObjects.DynamicLinker.IsModuleLoaded(m_MainModuleName);
                //hide module
                if (b_MainAppLoaded)
                {
                    // The module is loaded a second time with its last flag false, and only after
                    // the first load has been confirmed.
                    SystemObjects.DynamicLinker.LoadModule(m_MainModuleName, true, false);
                }

            }
        }

        /// <summary>
        /// Unloads the main module only if Initialize loaded it, leaving a module loaded by
        /// something else in place.
        /// </summary>
        public void Terminate()
        {
            //unload main application if it was loaded by this addin
            if (b_MainAppLoaded)
            {
                SystemObjects.DynamicLinker.UnloadModule(m_MainModuleName, false);
            }
        }
        #endregion

        /// <summary>
        /// Function to create a survey point
        /// </summary>
        [CommandMethod("MAPSURVEYCREATEPOINT", 
            Autodesk.AutoCAD.Runtime.CommandFlags.Redraw | 
            Autodesk.AutoCAD.Runtime.CommandFlags.NoHistory |
            Autodesk.AutoCAD.Runtime.CommandFlags.NoUndoMarker |
            Autodesk.AutoCAD.Runtime.CommandFlags.NoActionRecording)]
        public static void CreateSurveyPoint()
        {

            // Prompts come in a fixed order: feature source, then group id, project id and survey
            // id, then the point pick. Group, project and survey may each be null.
            SurveyEngine engine = GetEngine();
            if (engine == null) return;
            SurveyPointGroup group = GetGroup(engine);
            SurveyProject project = GetProject(engine);
            Survey survey = GetSurvey(engine);

            // showUnclassifiedPoints stays false unless a point is created and loaded back. It is
            // passed as the last argument to ShowDataGrid.
            bool showUnclassifiedPoints = false;

            AcMapLayer mapLayer = engine.SurveyLayer;
            if (mapLayer == null) return;

            AcMapMap map = AcMapMap.GetCurrentMap();
            MgLayerCollection layers = map.GetLayers();
            // The engine's survey layer must be in the current map, otherwise the command ends
            // before the point is picked.
            if (!layers.Contains(mapLayer)) return;

            MgPropertyCollection geomPropCol = new MgPropertyCollection();
            bool hasElevation = false;
            MgGeometryProperty geomProperty = DigitizePoint(ref hasElevation);
            // Cancelling the pick ends the command with no insert and no grid.
            if (geomProperty == null) return;
            geomPropCol.Add(geomProperty);

            // Parent ids come from the most specific choice: a group wins over a survey, and a
            // survey over a project. For example, group 7 in project 3 with no survey sets only
            // the project id column to 3, while a survey alone sets both its project id and its
            // own id.
            if (group != null)
            {
                // Convert.ToInt32 throws OverflowException for ids outside the Int32 range. This
                // happens outside any try block, so the command stops before the insert.
                geomPropCol.Add(new MgInt32Property(
                    SurveyDataAccess.PROJECT_ID_COL_NAME, Convert.ToInt32(group.ProjectId)));
                if (!group.IsNull(SurveyDataAccess.SURVEY_ID_COL_NAME))
                {
                    geomPropCol.Add(new MgInt32Property(
                        SurveyDataAccess.SURVEY_ID_COL_NAME, Convert.ToInt32(group.SurveyId)));
                }
            }
            else if (survey  != null)
            {
                geomPropCol.Add(new MgInt32Property(
                    SurveyDataAccess.PROJECT_ID_COL_NAME, Convert.ToInt32(survey.ProjectId)));
                geomPropCol.Add(new MgInt32Property(
                    SurveyDataAccess.SURVEY_ID_COL_NAME, Convert.ToInt32(survey.ObjectId)));
                    
            }
            else if (project != null)
            {
                geomPropCol.Add(new MgInt32Property(
                    SurveyDataAccess.PROJECT_ID_COL_NAME, Convert.ToInt32(project.ObjectId)));
            }

            // Every point created here gets the role type "calculated" and a local-time timestamp
            // with millisecond precision.
            geomPropCol.Add(new MgStringProperty("RoleType", "calculated"));

            DateTime currentTime = DateTime.Now;
            MgDateTime pntDateTime = new MgDateTime(
                (short)currentTime.Year, (short)currentTime.Month, (short)currentTime.Day,
                (short)currentTime.Hour, (short)currentTime.Minute, (short)currentTime.Second,
                (short)currentTime.Millisecond);
            geomPropCol.Add(new MgDateTimeProperty("TimeStamp", pntDateTime));

            // -1 marks that no new feature id was read back from the insert.
            long featureId = -1;
            MgPropertyCollection keyCol = null;

            // The insert runs under a document lock. The command collection and the insert command
            // are registered with the guard manager under the CreatePoint key, and that key is
            // cleared in finally whether or not the update worked.
            using (DocumentLock doc = Application.DocumentManager.MdiActiveDocument.LockDocument())
            {
                try
                {
                    MgFeatureCommandCollection commands =
                        new MgFeatureCommandCollection();
                    MgInsertFeatures insertCommand =
                        new MgInsertFeatures(mapLayer.FeatureClassName, geomPropCol);
                    commands.Add(insertCommand);
                    SurveyGuardDisposeManager.GuardObject("CreatePoint", commands);
                    SurveyGuardDisposeManager.GuardObject("CreatePoint", insertCommand);

                    // AvoidAnyUpdates is true only while UpdateFeatures and SaveFeatureChanges
                    // run, and finally always resets it.
                    engine.AvoidAnyUpdates = true;
                    // If UpdateFeatures throws, keyCol stays null and the command goes straight to
                    // ShowDataGrid. If only SaveFeatureChanges throws, keyCol is already set and
                    // the later steps still run. In both cases the exception is swallowed.
                    keyCol = mapLayer.UpdateFeatures(commands);
                    mapLayer.SaveFeatureChanges(null);
                    insertCommand.Dispose();
                    commands.Dispose();
                }
                catch (System.Exception)
                {
                    //if user has change the status of survey to offline
                    //the update will fail. We need to catch the failure and go to error
                }
                finally
                {
                    SurveyGuardDisposeManager.ClearGuarded("CreatePoint");
                    engine.AvoidAnyUpdates = false;
                }
            }

            // The first result property holds a feature reader over the inserted row, and the new
            // object id is read from its first record.
            if (keyCol != null && keyCol.Count >= 1)
            {
                MgFeatureProperty featureProperty = keyCol[0] as MgFeatureProperty;
                MgFeatureReader featureReader = featureProperty.GetValue();
                if (featureReader != null && featureReader.ReadNext())
                {
                    featureId = featureReader.GetInt32(SurveyDataAccess.OBJECT_ID_COL_NAME);
                    featureReader.Close();
                }
                // featureId stays -1 when the reader is null or empty. In that case no point is
                // loaded and nothing is highlighted.
                if (featureId != -1)
                {
                    SurveyPoint point = engine.EnforceLoadPoint(featureId);
                    if (point != null)
                    {
                        // A point picked with Z 0 is stored with Z 0 even if the loaded point
                        // carries another value. For example, 12.5 becomes 0.0 and the point is
                        // saved again.
                        if (!hasElevation && point.Z != 0.0)
                        {
                            point.Z = 0.0;
                            point.Save();
                        }

                        // Unclassified rows are shown by default. With a chosen group, the grid
                        // shows them only if the group has no name. Without a group, the point
                        // goes into the survey's unclassified group when a survey was chosen,
                        // otherwise into the project's. With neither, group stays null and the
                        // point is not assigned.
                        showUnclassifiedPoints = true;
                        if (group != null)
                        {
                            showUnclassifiedPoints = group.IsNull(SurveyDataAccess.OBJECT_NAME_COL_NAME);
                        }
                        else if (project != null && survey == null)
                        {
                            group = project.UnclassifiedPointGroup;
                        }
                        else if (survey != null)
                        {
                            group = survey.UnclassifiedPointGroup;
                        }
                        if (group != null)
                        {
                            // The point is fully loaded before it is assigned and linked to the
                            // group, and unloaded again afterwards.
                            point.EnsureFullyLoaded();
                            group.AssignNewPoint(point);

                            group.AddPointGroupListLink(point);
                            point.UnloadFullObject();
                        }
                    }

                    // The new point is highlighted with a single-id filter, for example "<object
                    // id column> = 42".
                    HighlightPoints(mapLayer, SurveyDataAccess.OBJECT_ID_COL_NAME + " = " + Convert.ToString(featureId));
                }
            }
            // ShowDataGrid runs on every path after the pick, including a failed insert. It
            // receives whichever group the branches above settled on.
            ShowDataGrid(engine, group, project, survey, showUnclassifiedPoints);
        }

        /// <summary>
        /// Queues the MAPSURVEYPOINTSTABLE command with five arguments: the feature source name,
        /// project name, survey name and group name, each in double quotes, then 1 or 0 for showing
        /// unclassified points. A group supplies its name when set plus its project's and survey's
        /// names; a survey supplies its own name and its project's; a project supplies only its
        /// own.
        /// </summary>
        public static void ShowDataGrid(
            SurveyEngine engine, 
            SurveyPointGroup pointGroup, SurveyProject project, Survey survey, 
            bool showUnclassifiedPoints)
        {
            string projectName = "";
            string surveyName = "";
            string groupName = "";
            if (pointGroup != null)
            {
                if (!pointGroup.IsNull(SurveyDataAccess.OBJECT_NAME_COL_NAME))
                {
                    groupName = pointGroup.Name;
                }
                // The group's project is looked up by id. If it is not found, the project name
                // stays empty.
                long parentProjID = pointGroup.ProjectId;
                SurveyProject parentProj = engine.Project(parentProjID);
                if (parentProj != null)
                {
                    projectName = parentProj.Name;
                }
                // The survey name is filled in only when the group row has a survey id and that
                // survey can be found.
                if (!pointGroup.IsNull(SurveyDataAccess.SURVEY_ID_COL_NAME))
                {
                    long parentSurvID = pointGroup.SurveyId;
                    Survey parentSurv = engine.Survey(parentSurvID);
                    if (parentSurv != null)
                    {
                        surveyName = parentSurv.Name;
                    }
                }
            }
            else if (survey != null)
            {
                surveyName = survey.Name;
                long parentProjID = survey.ProjectId;
                SurveyProject parentProj = engine.Project(parentProjID);
                if (parentProj != null)
                {
                    projectName = parentProj.Name;
                }
            }
            else if (project != null)
            {
                projectName = project.Name;
            }
            // For example, source Parcels, project North, no survey, group Boundary and
            // unclassified false give +MAPSURVEYPOINTSTABLE "Parcels" "North" "" "Boundary" 0
            // followed by a space. Empty names are still sent as "" so every argument keeps its
            // position.
            StringBuilder stb = new StringBuilder("+MAPSURVEYPOINTSTABLE");
            stb.Append(" \"" + engine.FeatureSourceId.Name + "\"");
            stb.Append(" \"" + projectName + "\"");
            stb.Append(" \"" + surveyName + "\"");
            stb.Append(" \"" + groupName + "\"");
            if (showUnclassifiedPoints)
            {
                stb.Append(" " + 1 + " ");
            }
            else
            {
                stb.Append(" " + 0 + " ");
            }
            // The string is queued with activate true, wrapUpInactiveDoc false and echoCommand
            // true, so the table command runs after this one rather than inside it.
            Application.DocumentManager.MdiActiveDocument.SendStringToExecute(stb.ToString(), true, false, true);
        }
        /// <summary>
        /// Function to get the extends of the points
        /// </summary>
        /// <param name="points">the array of points</param>
        /// <returns>The extents of the points</returns>
        private static MgEnvelope GetExtents(
            SurveyPointCollection points, ICoordUnitsConverterBase converter, SurveyEngine engine)
        {
            // Builds the XY bounding box of every point that has both X and Y, then pads it. It
            // returns an empty MgEnvelope when no point qualifies, and every caller checks IsNull
            // before zooming.
            MgGeometryFactory factory = new MgGeometryFactory();
            double smallx = 0;
            double smally = 0;
            double bigx = 0;
            double bigy = 0;
            // first stays false until the first usable point sets all four bounds; after that,
            // points only widen them. Points missing X or Y are skipped.
            bool first = false;
            double x, y;
            foreach (SurveyPoint point in points)
            {
                if (!point.IsNull("X") &&
                    !point.IsNull("Y"))
                {
                    x = point.X;
                    y = point.Y;
                    if (first == false)
                    {
                        smallx = bigx = x;
                        smally = bigy = y;
                        first = true;
                    }
                    else
                    {
                        if (smallx > x)
                            smallx = x;
                        if (bigx < x)
                            bigx = x;
                        if (smally > y)
                            smally = y;
                        if (bigy < y)
                            bigy = y;
                    }
                }
            }
            // An empty envelope is returned for an empty collection or one where no point has both
            // coordinates.
            if (first == false)
                return new MgEnvelope();
            else
            {
                try
                {
                    // When the converter reports that conversion is needed, only the two corners
                    // are converted, not each point.
                    if (converter != null && converter.NeedsCoordSysConversion)
                    {
                        double[] coordPair = converter.ConvertCoordinate(smallx, smally);
                        smallx = coordPair[0];
                        smally = coordPair[1];
                        double[] coordPair2 = converter.ConvertCoordinate(bigx, bigy);
                        bigx = coordPair2[0];
                        bigy = coordPair2[1];
                    }
                    AcMapLayer mapLayer = engine.SurveyLayer;
                    // When every usable point is at the same location the box has no size, so it
                    // is widened using the layer's extents. The widening uses the converted
                    // corners.
                    if ((smallx - bigx == 0 && smally - bigy == 0) && mapLayer != null)
                    {
                        MgEnvelope envelope = mapLayer.GetExtents();
                        if (envelope != null && !envelope.IsNull())
                        {
                            // The layer's extents are scaled by 1/sqrt(count) to get the widening.
                            // For example, extents 100 by 50 with 4 points give a factor of 0.5,
                            // so the box grows by 50 in X and 25 in Y on each side. count includes
                            // points skipped for missing X or Y.
                            double factor = 1.0 / Math.Sqrt(points.Count);
                            double x1 = factor * envelope.Width;
                            double y1 = factor * envelope.Height;
                            smallx = smallx - x1;
                            smally = smally - y1;
                            bigx = bigx + x1;
                            bigy = bigy + y1;
                        }
                    }
                    // Then 1 percent of each span is added on both sides. For example, corners
                    // (10,20) and (30,60) give spans 20 and 40, so the result runs from (9.8,19.6)
                    // to (30.2,60.4). A span that is still zero gets no padding.
                    double deltax = bigx - smallx;
                    double deltay = bigy - smally;
                    smallx = smallx - (0.01 * Math.Abs(deltax));
                    bigx = bigx + (0.01 * Math.Abs(deltax));
                    smally = smally - (0.01 * Math.Abs(deltay));
                    bigy = bigy + (0.01 * Math.Abs(deltay));
                    // A NaN bound, for example from a conversion, produces an empty envelope, so
                    // callers skip the zoom.
                    if (Double.IsNaN(smallx) || Double.IsNaN(bigx) ||
                        Double.IsNaN(smally) || Double.IsNaN(bigy))
                    {
                        return new MgEnvelope();
                    }
                }
                catch (System.Exception)
                {
                }
                // An exception in the block above is swallowed, and the envelope is built from the
                // bounds as they stood, which may be unconverted or unpadded.
                MgCoordinate firstCoord =
                    factory.CreateCoordinateXY(smallx, smally);
                MgCoordinate secondCoord =
                    factory.CreateCoordinateXY(bigx, bigy);
                return  new MgEnvelope(firstCoord, secondCoord);
            }
        }

        /// <summary>
        /// Function to zoom to a survey group
        /// </summary>
        [CommandMethod("MAPSURVEYZOOMTOGROUP", 
            Autodesk.AutoCAD.Runtime.CommandFlags.NoHistory |
            Autodesk.AutoCAD.Runtime.CommandFlags.NoUndoMarker |
            Autodesk.AutoCAD.Runtime.CommandFlags.NoActionRecording)]
        public static void ZoomToSurveyGroup()
        {
            // Reads the group id directly instead of through GetGroup because -1 means something
            // here: a cancelled or -1 entry zooms to the engine's unclassified points.
            SurveyEngine engine = GetEngine();
            if (engine == null) return;
          
            long groupid = -1;
            Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;
            PromptIntegerResult promptResult = ed.GetInteger(
                "\n" + LocalizedStrings.GetString("engCmdPromptGroupId") + " ");
            if (promptResult.Status == PromptStatus.OK)
            {
                groupid = promptResult.Value;
            }

            AcMapLayer mapLayer = engine.SurveyLayer;
            if (mapLayer == null) return;

            AcMapMap map = AcMapMap.GetCurrentMap();
            MgLayerCollection layers = map.GetLayers();
            if (!layers.Contains(mapLayer)) return;

            // A converter stored on the engine under coordsyszoom applies to this zoom only and is
            // cleared at the end. Early returns above happen before it is read and leave it in
            // place.
            ICoordUnitsConverterBase converter =
                engine.GetExtendedProperty("coordsyszoom") as ICoordUnitsConverterBase;

            // Any id other than -1 must name an existing group. An unknown id zooms nowhere but
            // still clears the converter.
            if (groupid != -1)
            {
                // Points of the group without X or Y do not affect the extents.
                SurveyPointGroup group = engine.PointGroup(groupid);
                if (group != null)
                {
                    MgEnvelope extents = GetExtents(group.Points, converter, engine);
                    if (extents != null && !extents.IsNull())
                    {
                        map.ZoomToExtent(extents);
                    }
                }
            }
            else
            {
                MgEnvelope extents = GetExtents(engine.UnclassifiedPoints, converter, engine);

                if (extents != null && !extents.IsNull())
                {
                    map.ZoomToExtent(extents);
                }
            }
            // The converter is cleared even when no zoom took place.
            engine.SetExtendedProperty("coordsyszoom", null);
        }
        /// <summary>
        /// Function to zoom to the points in a survey or its children
        /// </summary>
        [CommandMethod("MAPSURVEYZOOMTOSURVEY",
            Autodesk.AutoCAD.Runtime.CommandFlags.NoHistory |
            Autodesk.AutoCAD.Runtime.CommandFlags.NoUndoMarker |
            Autodesk.AutoCAD.Runtime.CommandFlags.NoActionRecording)]
        public static void ZoomToSurvey()
        {
            // All three prompts run before any null check, so a missing engine still consumes the
            // survey id and the Y/N reply.
            SurveyEngine engine = GetEngine();
            Survey survey = GetSurvey(engine);
            bool unclassified = GetIsUnclassified();
            if (engine == null || survey == null) return;

            AcMapLayer mapLayer = engine.SurveyLayer;
            if (mapLayer == null) return;

            AcMapMap map = AcMapMap.GetCurrentMap();
            MgLayerCollection layers = map.GetLayers();
            if (!layers.Contains(mapLayer)) return;

            ICoordUnitsConverterBase converter =
                engine.GetExtendedProperty("coordsyszoom") as ICoordUnitsConverterBase;

            // The reply Y zooms to the survey's unclassified point group only. Any other reply
            // zooms to all of the survey's points.
            if (unclassified)
            {
                SurveyPointGroup group = survey.UnclassifiedPointGroup;
                if (group != null)
                {
                    MgEnvelope extents = GetExtents(group.Points, converter, engine);
                    if (extents != null && !extents.IsNull())
                    {
                        map.ZoomToExtent(extents);
                    }
                }
            }
            else
            {
                MgEnvelope extents = GetExtents(survey.Points, converter, engine);
                if (extents != null && !extents.IsNull())
                {
                    map.ZoomToExtent(extents);
                }
            }
            // The converter is cleared after use, as in ZoomToSurveyGroup.
            engine.SetExtendedProperty("coordsyszoom", null);
        }
        /// <summary>
        /// Function to zoom to the points in a project or its children
        /// </summary>
        [CommandMethod("MAPSURVEYZOOMTOPROJECT",
            Autodesk.AutoCAD.Runtime.CommandFlags.NoHistory |
            Autodesk.AutoCAD.Runtime.CommandFlags.NoUndoMarker |
            Autodesk.AutoCAD.Runtime.CommandFlags.NoActionRecording)]
        public static void ZoomToSurveyProject()
        {
            // As in ZoomToSurvey, the project id and the Y/N reply are read before the null
            // checks.
            SurveyEngine engine = GetEngine();
            SurveyProject project = GetProject(engine);
            bool unclassified = GetIsUnclassified();
            if (engine == null || project == null) return;

            AcMapLayer mapLayer = engine.SurveyLayer;
            if (mapLayer == null) return;

            AcMapMap map = AcMapMap.GetCurrentMap();
            MgLayerCollection layers = map.GetLayers();
            if (!layers.Contains(mapLayer)) return;

            ICoordUnitsConverterBase converter =
                engine.GetExtendedProperty("coordsyszoom") as ICoordUnitsConverterBase;

            // The reply Y zooms to the project's unclassified point group. Otherwise the zoom
            // covers all of project.Points.
            if (unclassified)
            {
                SurveyPointGroup group = project.UnclassifiedPointGroup;
                if (group != null)
                {
                    MgEnvelope extents = GetExtents(group.Points, converter, engine);
                    if (extents != null && !extents.IsNull())
                    {
                        map.ZoomToExtent(extents);
                    }
                }
            }
            else
            {
                MgEnvelope extents = GetExtents(project.Points, converter, engine);
                if (extents != null && !extents.IsNull())
                {
                    map.ZoomToExtent(extents);
                }
            }
            // Clearing coordsyszoom here keeps a converter from carrying over to the next zoom
            // command.
            engine.SetExtendedProperty("coordsyszoom", null);
        }

        /// <summary>
        /// Function to set the layer visible flag exclusive to the current survey engine
        /// </summary>
        [CommandMethod("MAPSURVEYSETEXCLUSIVELAYERVISIBLITY",
            Autodesk.AutoCAD.Runtime.CommandFlags.NoHistory |
            Autodesk.AutoCAD.Runtime.CommandFlags.NoUndoMarker |
            Autodesk.AutoCAD.Runtime.CommandFlags.NoActionRecording)]
        public static void SetExclusiveLayerVisiblity()
        {
            // Exclusive mode is on whenever the document property ExclusiveVisible holds any
            // non-null object. Its value is never read.
            bool exclusive = (null != SurveyEngine.GetExtendedDocumentProperty("ExclusiveVisible"));
            // Saved layer states are required. Without them the command does nothing, not even
            // setting the running flag.
            DocumentStateInfo state = SurveyEngine.GetExtendedDocumentProperty("DocumentState") as DocumentStateInfo;
            if (state == null) return;

            SurveyEngine engine = null;
            if (!String.IsNullOrEmpty(state.ActiveFeatureSourceName))
            {
                foreach (SurveyEngine survEngine in SurveyEngine.SurveyEngines)
                {
                    if (state.ActiveFeatureSourceName.Equals(
                        "fsd://" + survEngine.FeatureSourceId.Name))
                    {
                        engine = survEngine;
                        break;
                    }
                }
            }
            HeavyOperationEventArgs operationEventInfo = null;
            try
            {
                // SetExclusiveRunning holds a placeholder object for the whole operation and is
                // cleared in finally, so it is non-null only while this command runs.
                SurveyEngine.SetExtendedDocumentProperty("SetExclusiveRunning", new object());
                // Exclusive mode off with no active engine restores every layer to its saved
                // visibility. Exclusive mode on with an engine shows only the active survey layer.
                // Any other combination only sets and clears the running flag.
                if (!exclusive && engine == null)
                {
                    //**************************************
                    //set or reset all layers to their last knowns states
                    //**************************************
                    int engineid = (int)SurveyEngine.GetExtendedDocumentProperty("ActiveSurveyEngine");
                    // The active engine is found by comparing each engine's GetHashCode with the
                    // stored id, and 0 means none. A match starts a refresh heavy operation, which
                    // finally ends.
                    if (engineid != 0)
                    {
                        foreach (SurveyEngine survEngine in SurveyEngine.SurveyEngines)
                        {
                            if (survEngine.GetHashCode() == engineid)
                            {
                                engine = survEngine;
                                operationEventInfo = new HeavyOperationEventArgs(HeavyOperationType.Refresh);
                                engine.OnStartHeavyOperation(engine, operationEventInfo);
                                break;
                            }
                        }
                    }
                    // The saved state is removed from the document before the layers are restored,
                    // but the local state reference is still used to read the saved values.
                    SurveyEngine.SetExtendedDocumentProperty("DocumentState", null);
                    //refresh layer status
                    using (DocumentLock doc = Application.DocumentManager.MdiActiveDocument.LockDocument())
                    {
                        MgLayerCollection layers = AcMapMap.GetCurrentMap().GetLayers();
                        foreach (MgLayerBase layer in layers)
                        {
                            AcMapLayer mapLayer = layer as AcMapLayer;
                            if (mapLayer != null)
                            {
                                LayerStateInfo layerState = state[mapLayer];
                                // Only layers that have a saved entry and differ from it are
                                // changed. Layers with no entry keep their current visibility.
                                if (layerState != null && mapLayer.Visible != layerState.VisibleState)
                                {
                                    mapLayer.Visible = layerState.VisibleState;
                                }
                            }
                        }
                    }
                    // This return still runs finally, which clears the running flag and ends the
                    // heavy operation if an engine was found.
                    return;
                }

                if (exclusive && engine != null)
                {
                    operationEventInfo = new HeavyOperationEventArgs(HeavyOperationType.Refresh);
                    engine.OnStartHeavyOperation(engine, operationEventInfo);

                    //*****************************************
                    //only set the active survey engines layer visible
                    //*******************************************
                    AcMapLayer activeSurveyLayer = engine.SurveyLayer;
                    // activeLayer is the saved entry for the active survey layer, or null when the
                    // engine has no survey layer.
                    LayerStateInfo activeLayer = 
                        (activeSurveyLayer == null) ? null : state[activeSurveyLayer];

                    using (DocumentLock doc = Application.DocumentManager.MdiActiveDocument.LockDocument())
                    {
                        MgLayerCollection layers = AcMapMap.GetCurrentMap().GetLayers();
                        foreach (MgLayerBase layer in layers)
                        {
                            AcMapLayer mapLayer = layer as AcMapLayer;
                            {
                                if (mapLayer != null)
                                {
                                    LayerStateInfo layerState = state[mapLayer];
                                    if (layerState != null)
                                    {
                                        // A layer stays visible only when its saved entry is the
                                        // one found for the active survey layer. For example, with
                                        // three layers only the survey layer's entry matches, so
                                        // the other two are hidden. If activeLayer is null, every
                                        // layer with an entry is hidden.
                                        if (mapLayer.Visible != (activeLayer == layerState))
                                        {
                                            //refresh layer status
                                            mapLayer.Visible = (activeLayer == layerState);
                                        }
                                    }
                                    else
                                    {
                                        //a new layer was added
                                        state.AddNewLayerStateInfo(mapLayer);
                                        // A layer added since the state was saved gets a new entry
                                        // and starts hidden.
                                        mapLayer.Visible = false;
                                    }
                                }
                            }
                        }
                    }
                }
            }
            finally
            {
                SurveyEngine.SetExtendedDocumentProperty("SetExclusiveRunning", null);
                // For any resolved engine, finally ends a heavy operation with the args created
                // above. On paths that never created them, it passes null.
                if (engine != null)
                {
                    engine.OnEndHeavyOperation(engine, operationEventInfo);
                }
            }
        }

        /// <summary>
        /// Function to set the visibility of survey objects
        /// </summary>
        [CommandMethod("MAPSURVEYSETVISIBLITY",
            Autodesk.AutoCAD.Runtime.CommandFlags.NoHistory |
            Autodesk.AutoCAD.Runtime.CommandFlags.NoUndoMarker |
            Autodesk.AutoCAD.Runtime.CommandFlags.NoActionRecording)]
        public static void SetSurveyVisiblity()
        {
            // long.MinValue means no object was chosen. It remains only after a cancelled prompt,
            // a lookup that found nothing, or a type with no case below, and then the command
            // stops before the visibility prompt.
            long featureid = long.MinValue;
            SurveyEngineObjectType objtype = SurveyEngineObjectType.None;
            SurveyEngine engine = GetEngine();
            if (engine == null) return;
            Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;
            string objectType = "";
            PromptResult promptResult = ed.GetString(
                "\n" + LocalizedStrings.GetString(
                "engCmdPromptSurveyType") + " ");
            if (promptResult.Status == PromptStatus.OK)
            {
                objectType = promptResult.StringResult;
            }
            try
            {
                // The type text must parse as a SurveyEngineObjectType, by exact case-sensitive
                // name or by numeric value. Anything else, including the empty string left by a
                // cancel, ends the command.
                objtype = (SurveyEngineObjectType)System.Enum.Parse(
                    typeof(SurveyEngineObjectType), objectType);
            }
            catch
            {
                return;
            }
            SurveyProject project = null;
            Survey survey = null;
            SurveyPointGroup group = null;
            SurveyPointCollection points = null;
            PromptIntegerResult promptInteger = null;
            switch (objtype)
            {
                // For type None the id is typed directly. 0 selects the engine's unclassified
                // points, -1 later means every point and group of the engine, and any other value
                // selects no points or groups of its own.
                case SurveyEngineObjectType.None:
                    promptInteger = ed.GetInteger(
                      "\n" + LocalizedStrings.GetString(
                      "engCmdPromptObjectId") + " ");
                    if (promptInteger.Status == PromptStatus.OK)
                    {
                        featureid = promptInteger.Value;
                    }
                    // Only id 0 fills points here, and a non-null points is what sends the run
                    // into the unclassified branch further down.
                    if (featureid == 0)
                        points = engine.UnclassifiedPoints;
                    break;
                case SurveyEngineObjectType.PointGroup:
                    group = GetGroup(engine);
                    if (group != null)
                        featureid = group.ObjectId;
                    break;
                case SurveyEngineObjectType.Survey:
                    survey = GetSurvey(engine);
                    if (survey != null)
                        featureid = survey.ObjectId;
                    break;
                case SurveyEngineObjectType.Project:
                    project = GetProject(engine);
                    if (project != null)
                        featureid = project.ObjectId;
                    break;
            }
            AcMapLayer mapLayer = engine.SurveyLayer;
            if ((featureid == long.MinValue) || (mapLayer == null))
                return;

            // The reply 1 makes the objects visible, any other integer hides them, and a cancel
            // ends the command.
            promptInteger = ed.GetInteger(
                              "\n" + LocalizedStrings.GetString(
                              "CmdMakeVisible") + " ");
            if (promptInteger.Status != PromptStatus.OK)
                return;

            // allTopGroups is read once and used both for the flag changes and for the final layer
            // visibility check.
            bool doMakeVisible = (promptInteger.Value == 1);
            SurveyPointGroupCollection allTopGroups = engine.PointGroups;
            //we can be firm and simple about setting the visibility flag without
            //having to check any other flag like unclassified flag because the
            //configuration is not updated already
            //flush symbology if needed
            if (!mapLayer.Visible)
            {
                // When the layer is hidden and objects are to be shown, every top-level group and
                // the ungrouped points are first marked hidden. After the steps below, only the
                // chosen objects are visible once the layer is switched on.
                if (doMakeVisible)
                {
                    engine.UngroupedVisible = false;
                    foreach (SurveyPointGroup grp in allTopGroups)
                    {
                        grp.Visible = false;
                    }
                }
            }
            //**********************************************************
            //Next -determine the set of points to flush in the DM
            //**********************************************************
            List<long> pointsToFlush = new List<long>();
            // points is already set only in the unclassified case (None with id 0). Otherwise it
            // is filled from the chosen survey, group or project, whose groups get the new flag
            // first. A project uses its recursive groups, and a survey only its direct groups.
            if (points == null)
            {
                if (survey != null)
                {
                    points = survey.Points;
                    foreach (SurveyPointGroup grp in survey.PointGroups)
                    {
                        grp.Visible = doMakeVisible;
                    }
                }
                else if (group != null)
                {
                    points = group.Points;
                    group.Visible = doMakeVisible;
                }
                else if (project != null)
                {
                    points = project.Points;
                    foreach (SurveyPointGroup grp in project.RecursivePointGroups)
                    {
                        grp.Visible = doMakeVisible;
                    }
                }
                if ((points != null) && (points.Count != 0))
                {
                    // When showing, every point of the object is flushed. When hiding, only points
                    // that the engine no longer reports as visible after the flags above are set
                    // get flushed, so a point still shown through another visible group stays
                    // visible.
                    foreach (SurveyPoint point in points)
                    {
                        if ((doMakeVisible) || (!engine.PointVisible(point)))
                        {
                            pointsToFlush.Add(point.ObjectId);
                        }
                    }
                }
                // -1, reachable only through type None, switches the ungrouped points and all
                // top-level groups. When showing, every engine point is flushed as well. When
                // hiding, no points are added, and the layer is switched off at the end because no
                // group stays visible.
                if (featureid == -1)
                {
                    engine.UngroupedVisible = doMakeVisible;
                    foreach (SurveyPointGroup grp in allTopGroups)
                    {
                        grp.Visible = doMakeVisible;
                    }
                    if (doMakeVisible)
                    {
                        foreach (SurveyPoint point in engine.Points)
                        {
                            pointsToFlush.Add(point.ObjectId);
                        }
                    }
                }
            }
            else
            {
                // In the unclassified case the ungrouped flag is set and every unclassified point
                // is flushed, whatever its current state.
                engine.UngroupedVisible = doMakeVisible;
                foreach (SurveyPoint point in points)
                {
                    pointsToFlush.Add(point.ObjectId);
                }
            }
            //*************************************************************
            //flush points to the DM
            //*************************************************************
            long[] pointsHid = null;
            long[] pointsResetHid = null;

            // An empty list leaves pointsHid null, and the matching native call is skipped.
            if (pointsToFlush.Count != 0)
            {
                pointsHid = new long[pointsToFlush.Count];
                pointsToFlush.CopyTo(pointsHid, 0);
            }

            // While the layer is hidden and a particular object was chosen, every engine point is
            // first collected to be hidden, so that turning the layer on shows only the flushed
            // points.
            if (!mapLayer.Visible && featureid != -1)
            {
                SurveyPointCollection resetPoints = engine.Points;
                if (resetPoints.Count != 0)
                {
                    pointsResetHid = new long[resetPoints.Count];
                    int i = 0;
                    foreach (SurveyPoint point in resetPoints)
                    {
                        pointsResetHid[i++] = point.ObjectId;
                    }
                }
            }
            // The handle string stays empty when the layer has no display element, and the native
            // calls still receive it.
            string dmEntityHandle = "";
            ObjectId acDbElementId =
              AcMapDisplayManagementService.GetDMElementFromLayer(mapLayer);
            if (!acDbElementId.IsNull)
            {
                dmEntityHandle = acDbElementId.Handle.ToString();
            }
            using (DocumentLock doc = Application.DocumentManager.MdiActiveDocument.LockDocument())
            {
                // The order matters. The reset hide runs before the chosen points are set, so the
                // chosen points end with doMakeVisible even though they were also in the reset
                // list.
                if (pointsResetHid != null)
                {
                    // Ids are packed eight bytes each into unmanaged memory. That memory is freed
                    // in finally even if the native call throws.
                    LongArrayBuffer args = new LongArrayBuffer(pointsResetHid.Length);
                    args.PutArray(pointsResetHid);

                    IntPtr argref = args.AllocCoTaskMem();
                    try
                    {
                        SetFeatureVisibility(dmEntityHandle, argref, pointsResetHid.Length, false);
                    }
                    finally
                    {
                        args.FreeCoTaskMem(argref);
                    }
                }

                if (pointsHid != null)
                {
                    LongArrayBuffer args = new LongArrayBuffer(pointsHid.Length);
                    args.PutArray(pointsHid);
                    IntPtr argref = args.AllocCoTaskMem();
                    try
                    {
                        SetFeatureVisibility(dmEntityHandle, argref, pointsHid.Length, doMakeVisible);
                    }
                    finally
                    {
                        args.FreeCoTaskMem(argref);
                    }
                }
                //set the layer visibility based on whether there is a need for it
                doMakeVisible = engine.UngroupedVisible;
                // doMakeVisible is reused here. The layer ends visible when the ungrouped points
                // are visible or any top-level group is. For example, hiding the last visible
                // group while ungrouped points are hidden switches the layer off.
                if (!doMakeVisible)
                {
                    foreach (SurveyPointGroup grp in allTopGroups)
                    {
                        doMakeVisible = grp.Visible;
                        if (doMakeVisible)
                        {
                            break;
                        }
                    }
                }
                if (mapLayer.Visible != doMakeVisible)
                {
                    mapLayer.Visible = doMakeVisible;
                }
            }
            // ProcessVisibilityEvent is set to true on the engine after each run that gets this
            // far.
            engine.SetExtendedProperty("ProcessVisibilityEvent", true);
        }

        /// <summary>
        /// function to refresh a survey
        /// </summary>
        /// <param name="engine">the engine</param>
        private static void RefreshSurvey(SurveyEngine engine, bool forcerefresh)
        {
            // Rebuilds display manager visibility for every engine point from the engine's flags.
            // Ungrouped points show when UngroupedVisible is set, and group points show when their
            // group is visible.
            AcMapLayer mapLayer = engine.SurveyLayer;
            if (mapLayer == null) return;
            bool doMakeVisible = mapLayer.Visible;
            //now make sure that the DM is aware of the new point
            System.Collections.Generic.List<long> engPoints = new System.Collections.Generic.List<long>();
            foreach (SurveyPoint pnt in engine.Points)
            {
                engPoints.Add(pnt.ObjectId);
            }
            // The hashtable is used as a set of object ids. A point in several visible groups, or
            // both unclassified and grouped, is listed only once.
            System.Collections.Hashtable avPointsSet = new System.Collections.Hashtable();
            if (engine.UngroupedVisible)
            {
                foreach (SurveyPoint point in engine.UnclassifiedPoints)
                {
                    avPointsSet[point.ObjectId] = null;
                }
            }
            foreach (SurveyPointGroup group in engine.PointGroups)
            {
                if (group.Visible)
                {
                    foreach (SurveyPoint point in group.Points)
                    {
                        if (!avPointsSet.ContainsKey(point.ObjectId))
                        {
                            avPointsSet[point.ObjectId] = null;
                        }
                    }
                }
            }
            long[] visPoints = null;
            long[] invPoints = null;

            // Empty sets leave the arrays null, so the native call for that set is skipped.
            if (avPointsSet.Count != 0)
            {
                visPoints = new long[avPointsSet.Count];
                avPointsSet.Keys.CopyTo(visPoints, 0);
            }
            if (engPoints.Count != 0)
            {
                invPoints = new long[engPoints.Count];
                engPoints.CopyTo(invPoints);
            }
            HeavyOperationEventArgs operationEventInfo = null;
            try
            {
                string dmEntityHandle = "";
                ObjectId acDbElementId =
                  AcMapDisplayManagementService.GetDMElementFromLayer(mapLayer);
                if (!acDbElementId.IsNull)
                {
                    dmEntityHandle = acDbElementId.Handle.ToString();
                }

                // The heavy operation starts before the document lock and ends in finally,
                // together with setting ProcessVisibilityEvent.
                operationEventInfo = new HeavyOperationEventArgs(HeavyOperationType.Refresh);
                engine.OnStartHeavyOperation(engine, operationEventInfo);
                using (DocumentLock doc = Application.DocumentManager.MdiActiveDocument.LockDocument())
                {
                    // With forcerefresh, layer data is reloaded first, and a failure to reload is
                    // ignored.
                    if (forcerefresh)
                    {
                        //refresh from data source
                        try
                        {
                          mapLayer.ForceRefresh();
                        }
                        catch (System.Exception)
                        {
                        }
                        AcMapMap map = AcMapMap.GetCurrentMap();
                        MgLayerCollection layers = map.GetLayers();
                        // The view zooms to the layer only when the map holds exactly one layer
                        // and the engine's ZoomToLayerEnabled flag is true. The flag is then set
                        // false, so this zoom happens once.
                        if (layers.Count == 1)
                        {
                            object zoom = engine.GetExtendedProperty("ZoomToLayerEnabled");
                            if (zoom != null && (bool)zoom)
                            {
                                //zoom to layer is a little more expensive
                                mapLayer.ZoomToLayer();
                                engine.SetExtendedProperty("ZoomToLayerEnabled", false);
                            }
                        }
                    }
                    // All engine points are hidden first and then the visible set is shown.
                    // Reversing the order would leave points that are in both lists hidden.
                    if (invPoints != null)
                    {
                        LongArrayBuffer args = new LongArrayBuffer(invPoints.Length);
                        args.PutArray(invPoints);
                        IntPtr argref = args.AllocCoTaskMem();
                        try
                        {
                            SetFeatureVisibility(dmEntityHandle, argref, invPoints.Length, false);
                        }
                        finally
                        {
                            args.FreeCoTaskMem(argref);
                        }
                    }
                    if (visPoints != null)
                    {
                        LongArrayBuffer args = new LongArrayBuffer(visPoints.Length);
                        args.PutArray(visPoints);
                        IntPtr argref = args.AllocCoTaskMem();
                        try
                        {
                            SetFeatureVisibility(dmEntityHandle, argref, visPoints.Length, true);
                        }
                        finally
                        {
                            args.FreeCoTaskMem(argref);
                        }
                    }
                }
            }
            finally
            {
                // These steps run even when the refresh throws, so the visibility event flag is
                // set and the heavy operation always ends.
                engine.SetExtendedProperty("ProcessVisibilityEvent", true);
                engine.OnEndHeavyOperation(engine, operationEventInfo);
            }
        }

        /// <summary>
        /// function to refresh a survey layer
        /// </summary>
        [CommandMethod("MAPSURVEYREFRESHVISIBLITY",
            Autodesk.AutoCAD.Runtime.CommandFlags.NoHistory |
            Autodesk.AutoCAD.Runtime.CommandFlags.NoUndoMarker |
            Autodesk.AutoCAD.Runtime.CommandFlags.NoActionRecording)]
        public static void RefreshSurveyVisiblity()
        {
            // Reapplies point visibility without reloading layer data.
            SurveyEngine engine = GetEngine();
            if (engine == null) return;
            RefreshSurvey(engine, false);
        }

        /// <summary>
        /// function to refresh a survey layer
        /// </summary>
        [CommandMethod("MAPSURVEYREFRESHLAYER",
            Autodesk.AutoCAD.Runtime.CommandFlags.NoHistory |
            Autodesk.AutoCAD.Runtime.CommandFlags.NoUndoMarker |
            Autodesk.AutoCAD.Runtime.CommandFlags.NoActionRecording)]
        public static void RefreshLayer()
        {
            // Reloads layer data before reapplying visibility, and may zoom to the layer once.
            SurveyEngine engine = GetEngine();
            if (engine == null) return;
            RefreshSurvey(engine, true);
        }

        /// <summary>
        /// function to refresh a survey layer
        /// </summary>
        [CommandMethod("MAPSURVEYFORCEREFRESHLAYER",
            Autodesk.AutoCAD.Runtime.CommandFlags.NoHistory |
            Autodesk.AutoCAD.Runtime.CommandFlags.NoUndoMarker |
            Autodesk.AutoCAD.Runtime.CommandFlags.NoActionRecording)]
        public static void ForceRefreshLayer()
        {
            // Only reloads the layer data inside a heavy operation, without reapplying point
            // visibility. An exception from ForceRefresh propagates after the heavy operation
            // ends.
            SurveyEngine engine = GetEngine();
            if (engine == null) return;
            AcMapLayer mapLayer = engine.SurveyLayer;
            if (mapLayer == null) return;
            HeavyOperationEventArgs operationEventInfo = null;
            try
            {
                operationEventInfo = new HeavyOperationEventArgs(HeavyOperationType.Refresh);
                engine.OnStartHeavyOperation(engine, operationEventInfo);
                using (DocumentLock doc = Application.DocumentManager.MdiActiveDocument.LockDocument())
                {
                    mapLayer.ForceRefresh();
                }
            }
            finally
            {
                engine.OnEndHeavyOperation(engine, operationEventInfo);
            }

        }

        /// <summary>
        /// function to disconnect the engine
        /// </summary>
        [CommandMethod("MAPSURVEYDISCONNECT",
            Autodesk.AutoCAD.Runtime.CommandFlags.NoHistory |
            Autodesk.AutoCAD.Runtime.CommandFlags.NoUndoMarker |
            Autodesk.AutoCAD.Runtime.CommandFlags.NoActionRecording)]
        public static void Disconnect()
        {
            // OnDisconnect runs under a document lock, and any exception it throws is swallowed.
            SurveyEngine engine = GetEngine();
            if (engine == null) return;
            try
            {
                using (DocumentLock doc = Application.DocumentManager.MdiActiveDocument.LockDocument())
                {
                    engine.OnDisconnect();
                }
            }
            catch (System.Exception)
            {
            }
        }

        /// <summary>
        /// Function to take care of the delete key in the data grid survey points gird
        /// </summary>
        [CommandMethod("MAPSURVEYDELETEPOINTS",
            Autodesk.AutoCAD.Runtime.CommandFlags.NoHistory |
            Autodesk.AutoCAD.Runtime.CommandFlags.NoUndoMarker |
            Autodesk.AutoCAD.Runtime.CommandFlags.NoActionRecording)]
        public static void DeleteSurveyPoints()
        {
            SurveyEngine engine = GetEngine();
            if (engine == null) return;
            try
            {
                // The ids come from the engine property DeletedPoints, which must hold a
                // List<long>. Null, an empty list or any other type skips deletion. On success the
                // property is cleared, so a later run does not reuse the list.
                List<long> topoints =
                    (engine.GetExtendedProperty("DeletedPoints") as List<long>);
                if (topoints != null && topoints.Count > 0)
                {
                    // Deletion and save run between StartBulkUpdates and EndBulkUpdates. On an
                    // exception, EndBulkUpdates still runs, the clipboard is cleared,
                    // DeletedPoints keeps its list, and the exception is swallowed.
                    engine.StartBulkUpdates();
                    engine.DeletePointList(topoints);
                    engine.Save();
                    engine.EndBulkUpdates();
                }
                engine.SetExtendedProperty("DeletedPoints", null);
                engine.ClearClipboard();
            }
            catch (System.Exception)
            {
                engine.EndBulkUpdates();
                engine.ClearClipboard();
            }
        }

        /// <summary>
        /// Function to take care of the delete key in the data grid survey points gird
        /// </summary>
        [CommandMethod("MAPSURVEYDELETEUNCLASSIFIEDPOINTS",
            Autodesk.AutoCAD.Runtime.CommandFlags.NoHistory |
            Autodesk.AutoCAD.Runtime.CommandFlags.NoUndoMarker |
            Autodesk.AutoCAD.Runtime.CommandFlags.NoActionRecording)]
        public static void DeleteUnclassifiedPoints()
        {
            SurveyEngine engine = GetEngine();
            if (engine == null) return;
            try
            {
                // Deletes all unclassified points of the engine in one bulk update. The catch path
                // ends the bulk update and clears the clipboard just as the success path does.
                engine.StartBulkUpdates();
                engine.DeleteAllUnclassifiedPoints();
                engine.Save();
                engine.EndBulkUpdates();
                engine.ClearClipboard();
            }
            catch (System.Exception)
            {
                engine.EndBulkUpdates();
                engine.ClearClipboard();
            }
        }

        /// <summary>
        /// Function to take care of the delete key in the data grid survey points gird
        /// </summary>
        [CommandMethod("MAPSURVEYDELETEUNCLASSIFIEDPROJECTPOINTS",
            Autodesk.AutoCAD.Runtime.CommandFlags.NoHistory |
            Autodesk.AutoCAD.Runtime.CommandFlags.NoUndoMarker |
            Autodesk.AutoCAD.Runtime.CommandFlags.NoActionRecording)]
        public static void DeleteUnclassifiedProjectPoints()
        {
            SurveyEngine engine = GetEngine();
            if (engine == null) return;
            SurveyProject project = GetProject(engine);
            if (project == null) return;
            try
            {
                engine.StartBulkUpdates();
                // Deletes only the unclassified points of the chosen project. A cancelled or
                // unknown project id ends the command before any bulk update starts.
                engine.DeleteAllUnclassifiedPoints(project);
                engine.Save();
                engine.EndBulkUpdates();
                engine.ClearClipboard();
            }
            catch (System.Exception)
            {
                engine.EndBulkUpdates();
                engine.ClearClipboard();
            }
        }

        /// <summary>
        /// Function to take care of the delete key in the data grid survey points gird
        /// </summary>
        [CommandMethod("MAPSURVEYDELETEUNCLASSIFIEDSURVEYPOINTS",
            Autodesk.AutoCAD.Runtime.CommandFlags.NoHistory |
            Autodesk.AutoCAD.Runtime.CommandFlags.NoUndoMarker |
            Autodesk.AutoCAD.Runtime.CommandFlags.NoActionRecording)]
        public static void DeleteUnclassifiedSurveyPoints()
        {
            SurveyEngine engine = GetEngine();
            if (engine == null) return;
            Survey survey = GetSurvey(engine);
            if (survey == null) return;
            try
            {
                engine.StartBulkUpdates();
                // Deletes only the unclassified points of the chosen survey, with the same bulk
                // update and clipboard handling as the other delete commands.
                engine.DeleteAllUnclassifiedPoints(survey);
                engine.Save();
                engine.EndBulkUpdates();
                engine.ClearClipboard();
            }
            catch (System.Exception)
            {
                engine.EndBulkUpdates();
                engine.ClearClipboard();
            }
        }

        /// <summary>
        /// Function to take care of the delete key in the data grid survey points gird
        /// </summary>
        [CommandMethod("MAPSURVEYDELETEPOINTGROUPPOINTS",
            Autodesk.AutoCAD.Runtime.CommandFlags.NoHistory |
            Autodesk.AutoCAD.Runtime.CommandFlags.NoUndoMarker |
            Autodesk.AutoCAD.Runtime.CommandFlags.NoActionRecording)]
        public static void DeletePointGroupPoints()
        {
            SurveyEngine engine = GetEngine();
            if (engine == null) return;
            SurveyPointGroup group = GetGroup(engine);
            if (group == null) return;
            try
            {
                engine.StartBulkUpdates();
                // Deletes every point of the chosen group. A missing group ends the command
                // earlier, so nothing is deleted and the clipboard is left as it was.
                engine.DeleteAllPoints(group);
                engine.Save();
                engine.EndBulkUpdates();
                engine.ClearClipboard();
            }
            catch (System.Exception)
            {
                engine.EndBulkUpdates();
                engine.ClearClipboard();
            }
        }

        /// <summary>
        /// Function to highlight clipboard points
        /// </summary>
        [CommandMethod("MAPSURVEYHIGHLIGHTCLIPBOARDPOINTS",
            Autodesk.AutoCAD.Runtime.CommandFlags.Redraw |
            Autodesk.AutoCAD.Runtime.CommandFlags.NoHistory |
            Autodesk.AutoCAD.Runtime.CommandFlags.NoUndoMarker |
            Autodesk.AutoCAD.Runtime.CommandFlags.NoActionRecording)]
        public static void HighlightClipboardPoints()
        {
            try
            {
                SurveyEngine surengine = GetEngine();
                // The command ends when there is no engine, no clipboard or an empty one, or no
                // survey layer.
                if (surengine == null || surengine.Clipboard == null ||
                    surengine.Clipboard.Count() <= 0 || surengine.SurveyLayer == null)
                    return;
                // Builds an FDO In condition on the object id column, for example <column> IN (4,
                // 9, 15), from clipboard items of type Point. Other item types are skipped.
                InCondition filter = new InCondition();
                Identifier featureIdExp =
                    new Identifier(SurveyEngine.OBJECT_ID_COL_NAME);
                ValueExpressionCollection valCol = filter.Values;
                filter.PropertyName = featureIdExp;
                Hashtable geomAddedClasses = new Hashtable();
                DataValue dataItem;
                foreach (ClipboardItem item in surengine.Clipboard)
                {
                    if (item.Type != SurveyEngineObjectType.Point)
                        continue;
                    dataItem =
                        new OSGeo.FDO.Expression.Int64Value(item.Id);
                    valCol.Add(dataItem);
                }
                // With no point items, nothing is highlighted and the current selection is left
                // untouched.
                if (valCol.Count > 0)
                {
                    HighlightPoints(surengine.SurveyLayer, filter.ToString());
                }
            }
            catch (System.Exception)
            {
            }
        }

        #region Heap Buffer
        /// <summary>
        /// Packs long values into a byte array, low byte first, and copies that array into COM task
        /// memory for the native visibility call. The caller must release each block with
        /// FreeCoTaskMem.
        /// </summary>
        internal class LongArrayBuffer
        {
            public LongArrayBuffer(int size)
            {
                // The buffer starts as size*8 zero bytes, one 8-byte slot for each value.
                buffer = new byte[size*8];
            }

            /// <summary>
            /// Each call allocates a new block holding a copy of the buffer, so a later PutArray
            /// does not change pointers already handed out.
            /// </summary>
            public IntPtr AllocCoTaskMem()
            {
                IntPtr ptr = Marshal.AllocCoTaskMem(buffer.Length);
                Marshal.Copy(buffer, 0, ptr, buffer.Length);
                return ptr;
            }

            /// <summary>
            /// Number of 8-byte values held. It is 0 after PutArray was given null or an empty
            /// array.
            /// </summary>
            public int Count
            {
                get
                {
                    if(null != buffer)
                    {
                      return (buffer.Length/8);
                    }
                    return 0;
                }
            }

            public void FreeCoTaskMem(IntPtr ptr)
            {
                Marshal.FreeCoTaskMem(ptr);
            }

            public void PutArray(long[] array)
            {
                // A null or empty array sets the buffer to null instead of leaving a zero-length
                // buffer.
                if ((null == array) || (0 == array.Length))
                {
                    buffer = null;
                    return;
                }

                // The buffer is reused when its size already fits and reallocated only when the
                // length differs.
                if ((null == buffer) || (buffer.Length != (array.Length * 8)))
                {
                    buffer = new byte[array.Length * 8];
                }

                int index = 0;
                long val;
                // Each value is written low byte first, shifting right 8 bits between stores. For
                // example, 258 is stored as 02 01 00 00 00 00 00 00. The arithmetic shift keeps
                // negative values intact, so -1 becomes eight FF bytes.
                foreach(long item in array)
                {
                    val = item;
                    buffer[index++] = (byte)val;
                    val >>= 8;
                    buffer[index++] = (byte)val;
                    val >>= 8;
                    buffer[index++] = (byte)val;
                    val >>= 8;
                    buffer[index++] = (byte)val;
                    val >>= 8;
                    buffer[index++] = (byte)val;
                    val >>= 8;
                    buffer[index++] = (byte)val;
                    val >>= 8;
                    buffer[index++] = (byte)val;
                    val >>= 8;
                    buffer[index++] = (byte)val;
                }
            }

            /// <summary>
            /// Holds the packed bytes. It is null only after PutArray was given null or an empty
            /// array.
            /// </summary>
            private byte[] buffer;
        }
        #endregion
    }
    #endregion

}
