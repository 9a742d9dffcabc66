/*
 * Manages survey data held in SDF feature sources that are open in the map. Engines are registered
 * per drawing, in a static table keyed by the document's hash code, with one engine per feature
 * source name in each drawing. Engines are created when a feature source connects or a drawing
 * becomes current, and closed when the source disconnects or the drawing is destroyed. Each engine
 * loads every survey table into a SurveyDB dataset through SurveyDataAccess and writes changed
 * rows back through SurveyUpdateManager. Feature-service insert, update and delete events keep
 * that dataset in step and are re-raised as the engine's own object events; the flags
 * _ignoreFeatureServiceEvents and _avoidAnyUpdates mute those events during commits and during the
 * engine's own saves. Map work such as visibility, zoom, point creation and check-in is done by
 * queuing command strings on the active document, and the static helpers also create new survey
 * data stores.
 */
using System;
using System.Data;
using System.Collections;
using System.Collections.Specialized;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using OSGeo.FDO;
using OSGeo.FDO.Commands;
using OSGeo.FDO.Commands.DataStore;
using OSGeo.FDO.Commands.Feature;
using OSGeo.FDO.Commands.Schema;
using OSGeo.FDO.Commands.SpatialContext;
using OSGeo.FDO.Common;
using OSGeo.FDO.Common.Io;
using OSGeo.FDO.Connections;
using OSGeo.FDO.ClientServices;
using OSGeo.FDO.Expression;
using OSGeo.FDO.Runtime;
using OSGeo.FDO.Schema;
using OSGeo.MapGuide;
using Autodesk.Gis.Map.Platform;
using Autodesk.Gis.Map.Platform.Interop;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.DatabaseServices;
using System.Xml;
using System.Runtime.InteropServices;
using System.IO;
using System.Reflection;
using Autodesk.Gis.Map.Survey.Resources;
using Autodesk.Gis.Map.Survey.Utils;
using Autodesk.Gis.Map.Survey.ImportExport;
using CommandType = OSGeo.FDO.Commands.CommandType;
using ConnectionState = OSGeo.FDO.Connections.ConnectionState;
using DataTable = System.Data.DataTable;
using DataColumn = System.Data.DataColumn;
using static Autodesk.Gis.Map.Survey.ImportExport.Utils.SvObjectLoader;

namespace Autodesk.Gis.Map.Survey
{
    #region Delegates
    /// <summary>
    /// The first four delegates serve the static registry events: engine added, engine to be
    /// removed, context switch and context end. Context switch is raised with null when a whole
    /// drawing is rescanned, and with a specific engine when that engine's layer changes.
    /// </summary>
    public delegate void NewSurveyEngineAddedHandler(SurveyEngine engine);
    public delegate void SurveyEngineToBeRemovedHandler(SurveyEngine engine);
    public delegate void SurveyEngineContextSwitchHandler(SurveyEngine newEngine);
    public delegate void SurveyEngineContextEndHandler();
    public delegate void UngroupedPointsModifiedEventHandler(SurveyEngine engine);
    public delegate void LayerChangedContextHandler(object sender , EventArgs e);
    public delegate void TerminatedEventHandler(SurveyEngine engine);
    /// <summary>
    /// The object events carry the engine, the kind of object and its ObjectId. The
    /// layer-visibility handler raises ObjectUpdatedEvent with type None and id -1, meaning no
    /// single object changed.
    /// </summary>
    public delegate void ObjectRemovedEventHandler(SurveyEngine engine , SurveyEngineObjectType type , long objectId);
    public delegate void ObjectUpdatedEventHandler(SurveyEngine engine , SurveyEngineObjectType type, long objectId);
    public delegate void ObjectInsertedEventHandler(SurveyEngine engine , SurveyEngineObjectType type, long objectId);
    /// <summary>
    /// These are raised around bulk deletes and copies by OnStartHeavyOperation and
    /// OnEndHeavyOperation. Callers create the argument inside a try and raise the end event from
    /// finally, so a listener can receive null if creating the argument failed.
    /// </summary>
    public delegate void StartHeavyOperationContextHandler(object sender , HeavyOperationEventArgs e);
    public delegate void EndHeavyOperationContextHandler(object sender , HeavyOperationEventArgs e);
    #endregion

    /// <summary>
    /// Each instance is bound to one feature source identifier and owns one in-memory dataset. It
    /// implements IDirectUpdateModeStatus through DirectUpdateMode, and Initialize stores the
    /// instance in the dataset's ExtendedProperties under DIRECT_UPDATE_STATUS so that row-level
    /// code can ask it for the layer's edit mode.
    /// </summary>
    public class SurveyEngine : IDirectUpdateModeStatus
    {
        #region Private members
        /// <summary>
        /// Set only after the SurveyEngines getter has subscribed to the document and
        /// feature-service events and scanned the library. If any of those steps throws, the flag
        /// stays false and the next read of SurveyEngines tries the whole setup again.
        /// </summary>
        private static bool _initialized = false;

        /// <summary>
        /// Maps the int hash code of a Document to a List&lt;SurveyEngine&gt;. The current drawing
        /// is always looked up through QuadatorActiveDocument, so an engine is visible only while
        /// its drawing owns the working database.
        /// </summary>
        private static Hashtable _surveyEngineList = new Hashtable();
        /// <summary>
        /// Per-document bags of named values, keyed the same way as the engine table.
        /// ExclusiveVisible and DocumentStateInfo live here so that each drawing keeps its own
        /// exclusive-visibility state.
        /// </summary>
        private static Hashtable _extendedDocumentProperties = new Hashtable();
        /// <summary>
        /// Counters for default names are shared by every engine in every drawing. They keep their
        /// values between calls, so if the last generated project suffix was 3, the next search
        /// starts at 4 and does not go back to 1.
        /// </summary>
        private static uint _uniqueProjectPostfix = 0;
        private static uint _uniqueSurveyPostfix = 0;
        private static uint _uniquePointGroupPostfix = 0;
        #endregion


        #region Public Constant members
        /// <summary>
        /// Relation names registered on the dataset in Initialize. POINTGROUP_TO_LIST links
        /// PointGroup.ObjectId to PointGroupList.GroupId, LIST_TO_POINT links
        /// PointGroupList.PointId to SurveyPoint.ObjectId, and POINT_TO_LIST links
        /// SurveyPoint.ObjectId back to PointGroupList.PointId for child-row walks from a point.
        /// </summary>
        public static string POINTGROUP_TO_LIST_REL = "POINTGROUP_TO_LIST";
        public static string LIST_TO_POINT_REL = "LIST_TO_POINT";
        public static string POINT_TO_LIST_REL = "POINT_TO_LIST";
        #endregion
        #region Public Constant members

        /// <summary>
        /// Schema and class names passed to DescribeSchema and used to build qualified class names
        /// such as "Survey:SurveyPoint". The schema and one class share the name "Survey".
        /// </summary>
        public static string SURVEY_SCHEMA_NAME = "Survey";
        public static string SURVEY_POINTCLASS_NAME = "SurveyPoint";
        public static string SURVEY_PROJECTCLASS_NAME = "Project";
        public static string SURVEY_SURVEYCLASS_NAME = "Survey";
        public static string SURVEY_POINTGROUPCLASS_NAME = "PointGroup";
        public static string SURVEY_POINTGROUPLISTCLASS_NAME = "PointGroupList";

        public static string OBJECT_ID_COL_NAME = "ObjectId";
        public static string POINT_ID_COL_NAME = "PointId";
        public static string GROUP_ID_COL_NAME = "GroupId";
        public static string PROJECT_ID_COL_NAME = "ProjectId";
        public static string SURVEY_ID_COL_NAME = "SurveyId";
        public static string OBJECT_NAME_COL_NAME = "Name";

        /// <summary>
        /// Property and class names of the version record. CreateDataStore writes them and
        /// IsVersionValid reads them back.
        /// </summary>
        public static string VESRSION_MINOR_NAME = "MinorVersion";
        public static string VESRSION_MAJOR_NAME = "MajorVersion";
        public static string VESRSION_CLASS_NAME = "SchemaVersionInfo";

        /// <summary>
        /// The only version a store is accepted with is major 1, minor 0. A store whose version
        /// class holds no rows at all is also accepted, as IsVersionValid shows.
        /// </summary>
        private const short MinorVersion = 0;
        private const short MajorVersion = 1;

        /// <summary>
        /// Compared with AcMapLayer.EditMode. AddPoint refuses to run unless the layer is in this
        /// mode, and DirectUpdateMode reports whether it is.
        /// </summary>
        private const int DirectUpdateEditMode = 1;

        #endregion

        #region Events
        /// <summary>
        /// Static events are shared by all engines, so a listener added once hears about every
        /// engine in every drawing. The instance events below are per engine.
        /// </summary>
        public static event NewSurveyEngineAddedHandler NewSurveyEngineAdded;
        public static event SurveyEngineToBeRemovedHandler SurveyEngineToBeRemoved;
        public static event SurveyEngineContextSwitchHandler SurveyEngineContextSwitch;
        public static event SurveyEngineContextEndHandler SurveyEngineContextEnd;

        // Engine events
        public event TerminatedEventHandler TerminatedEvent;
        /// <summary>
        /// Raised from the feature-service handlers after the dataset has been updated, so
        /// listeners can already read the new or refreshed row by id.
        /// </summary>
        public event ObjectRemovedEventHandler ObjectRemovedEvent;
        public event ObjectUpdatedEventHandler ObjectUpdatedEvent;
        public event ObjectInsertedEventHandler ObjectInsertedEvent;
        /// <summary>
        /// Static, unlike the other object events. SendUngroupedPointsModifiedEvent raises it with
        /// the engine whose ungrouped points changed.
        /// </summary>
        public static event UngroupedPointsModifiedEventHandler UngroupedPointsModifiedEvent;
        /// <summary>
        /// Raised for every modification of the engine's own layer, before the check for a
        /// visibility change.
        /// </summary>
        public static event LayerChangedContextHandler LayerChangedEvent;
        public event StartHeavyOperationContextHandler StartHeavyOperationEvent;
        public event EndHeavyOperationContextHandler EndHeavyOperationEvent;

        #endregion

        #region Properties
        /// <summary>
        /// The first read wires the static handlers to the document manager and the feature service
        /// and builds engines for the current drawing through RefreshSurveyEngine. Every read
        /// returns a new list copied from the current drawing's engines, so callers may close
        /// engines while iterating the result without changing the list they walk.
        /// </summary>
        public static List<SurveyEngine> SurveyEngines
        {
            get
            {
                if (!_initialized)
                {
                    try
                    {
                        // These subscriptions are made on the first successful read of this
                        // property. They keep the registry in step with drawing switches, drawing
                        // teardown and feature-source connection changes.
                        Application.DocumentManager.DocumentBecameCurrent += new DocumentCollectionEventHandler(DocumentManager_DocumentBecameCurrent);
                        Application.DocumentManager.DocumentToBeDestroyed += new DocumentCollectionEventHandler(DocumentManager_DocumentToBeDestroyed);

                        AcMapFeatureService featureService = AcMapServiceFactory.GetService(MgServiceType.FeatureService) as AcMapFeatureService;
                        if (featureService != null)
                        {
                            featureService.FeatureSourceConnected += new FeatureSourceConnectedHandler(featureService_FeatureSourceConnected);
                            featureService.FeatureSourceDisconnected += new FeatureSourceDisconnectedHandler(featureService_FeatureSourceDisconnected);
                        }

                        // Engines for sources that were already connected before the first read
                        // are created here, because no connect event will arrive for them.
                        RefreshSurveyEngine(Application.DocumentManager.MdiActiveDocument);

                        _initialized = true;
                    }
                    catch (System.Exception)
                    {
                    }
                }
                List<SurveyEngine> lstSrvEng = new List<SurveyEngine>();
                // An empty list is returned rather than null, so callers can iterate without
                // checking.
                if (_surveyEngineList.Count == 0)
                {
                    return lstSrvEng;
                }

                // The key comes from the document that owns the working database, which is the
                // same key AddEngine used when the engine registered itself.
                int hcode = QuadatorActiveDocument.GetHashCode();
                if (_surveyEngineList.ContainsKey(hcode))
                {
                    List<SurveyEngine> engines = _surveyEngineList[hcode] as List<SurveyEngine>;

                    foreach (SurveyEngine aSE in engines)
                    {
                        lstSrvEng.Add(aSE);
                    }
                }

                return lstSrvEng;
            }
        }
        #endregion

        #region Event Handling Functions
        /// <summary>
        /// Closes every engine of the drawing being destroyed and then raises
        /// SurveyEngineContextEnd. Nothing happens at all when no engine exists in any drawing.
        /// Exceptions are swallowed, so an engine that fails to close stops the loop without
        /// reaching the caller.
        /// </summary>
        static void DocumentManager_DocumentToBeDestroyed(object sender, DocumentCollectionEventArgs e)
        {
            if (_surveyEngineList.Count == 0)
            {
                return;
            }
            try
            {
                int hcode = e.Document.GetHashCode();
                if (_surveyEngineList.ContainsKey(hcode))
                {
                    List<SurveyEngine> engines = _surveyEngineList[hcode] as List<SurveyEngine>;
                    if (engines.Count != 0)
                    {
                        // Close removes the engine from this same list through RemoveEngine, so
                        // iterating the live list would change it mid-loop. A copy is walked
                        // instead.
                        List<SurveyEngine> aTmpList = new List<SurveyEngine>(engines.Count);

                        foreach (SurveyEngine SE in engines)
                        {
                            aTmpList.Add(SE);
                        }
                        foreach (SurveyEngine SE in aTmpList)
                        {
                            // Passing false leaves the map layers and the library resource in
                            // place; only the registration, handlers and clipboard are dropped.
                            SE.Close(false);
                        }
                        aTmpList.Clear();
                    }
                }
                // Raised once the drawing's engines are gone, even when this particular drawing
                // had none, as long as the registry held any engine.
                if (SurveyEngineContextEnd != null)
                {
                    SurveyEngineContextEnd();
                }
            }
            catch (System.Exception)
            {
            }
        }
        /// <summary>
        /// Checks the resource through a temporary FDO connection. It needs an open connection, the
        /// SDF provider and a valid survey schema. It then skips the resource if the drawing
        /// already has an engine with the same feature source name. Otherwise it builds the engine,
        /// which registers itself during construction, and announces it. The quadatorDoc argument
        /// is used only for the duplicate test; registration goes to QuadatorActiveDocument.
        /// </summary>
        public static void StartANewEngine(MgResourceIdentifier resource, Document quadatorDoc)
        {
            AcMapFeatureService featureService = AcMapServiceFactory.GetService(MgServiceType.FeatureService) as AcMapFeatureService;
            // The connection serves only these checks and is disposed before the engine is built;
            // the engine opens its own access through SurveyDataAccess.
            using (IConnection conn = featureService.GetFdoConnection(resource))
            {
                // A connection that the feature service did not already open is not opened here;
                // such a resource is skipped without an error.
                if (conn.ConnectionState != ConnectionState.ConnectionState_Open)
                {
                    return;
                }

                if (!IsValidSurveySchema(conn))
                {
                    return;
                }
            }

            if (_surveyEngineList.Count != 0)
            {
                int hcode = quadatorDoc.GetHashCode();
                if (_surveyEngineList.ContainsKey(hcode))
                {
                    List<SurveyEngine> engines = _surveyEngineList[hcode] as List<SurveyEngine>;
                    foreach (SurveyEngine SE in engines)
                    {
                        // Sources are compared by resource name only, so two library paths with
                        // the same name count as one source.
                        if (SE.FeatureSourceId.Name.Equals(resource.Name))
                        {
                            //one survey engine per each feature source.
                            return;
                        }
                    }
                }
            }

            {
                SurveyEngine newEngine = new SurveyEngine(resource);
                if (SurveyEngine.NewSurveyEngineAdded != null)
                {
                    SurveyEngine.NewSurveyEngineAdded(newEngine);
                }
                // This is a no-op unless exclusive visibility is on for the active drawing.
                AddToExclusiveVisible(newEngine);
            }
        }
        public static void RefreshSurveyEngine(Document dwgDoc)
        {
            try
            {
                AcMapResourceService resourceService = AcMapServiceFactory.GetService(MgServiceType.ResourceService) as AcMapResourceService;
                MgByteReader svyFeatReader = resourceService.EnumerateResources(new MgResourceIdentifier("Library://"), 
                                                                                        0, "FeatureSource");

                XmlDocument doc = new XmlDocument();
                // With no resolver, external DTDs and entities referenced by the reply are not
                // fetched while the XML is parsed.
                doc.XmlResolver = null;
                doc.LoadXml(svyFeatReader.ToString());
                XmlNodeList nodeListResId = doc.GetElementsByTagName("ResourceId");
                string strID;

                foreach (XmlNode nodeResId in nodeListResId)
                {
                    strID = nodeResId.InnerText;
                    if (!String.IsNullOrEmpty(strID))
                    {
                        StartANewEngine(new MgResourceIdentifier(strID), dwgDoc);
                    }
                }
                // This counts listed resource ids, not engines that were started; a library of
                // only non-survey sources still raises the switch event.
                if (nodeListResId.Count > 0)
                {
                    if (SurveyEngineContextSwitch != null)
                    {
                        SurveyEngineContextSwitch(null);
                    }
                }
                else
                {
                    if (SurveyEngineContextEnd != null)
                    {
                        SurveyEngineContextEnd();
                    }
                }
            }
            catch (System.Exception)
            {
            }
        }

        /// <summary>
        /// Rescans on every drawing switch. StartANewEngine skips sources that already have an
        /// engine in that drawing, so only missing engines are created.
        /// </summary>
        static void DocumentManager_DocumentBecameCurrent(object sender, DocumentCollectionEventArgs e)
        {
            RefreshSurveyEngine(e.Document);
        }
        #endregion

        #region AcMapService Events
        /// <summary>
        /// Only FeatureSource resources start engines, and they are registered against the drawing
        /// that owns the working database. Exceptions are swallowed.
        /// </summary>
        static void featureService_FeatureSourceConnected(object sender, AcMapResourceEventArgs resource)
        {
            try
            {
                if (resource.GetResourceIdentifier().ResourceType.Equals("FeatureSource"))
                {
                    StartANewEngine(resource.GetResourceIdentifier(), QuadatorActiveDocument);
                }
            }
            catch (System.Exception)
            {
            }
        }

        /// <summary>
        /// Closes the first engine of the current drawing whose source name matches, keeping its
        /// layers and resource.
        /// </summary>
        static void featureService_FeatureSourceDisconnected(object sender, AcMapResourceEventArgs resource)
        {
            try
            {
                if (resource.GetResourceIdentifier().ResourceType.Equals("FeatureSource"))
                {
                    if (_surveyEngineList.Count != 0)
                    {
                        int hcode = QuadatorActiveDocument.GetHashCode();
                        if (_surveyEngineList.ContainsKey(hcode))
                        {
                            List<SurveyEngine> engines = _surveyEngineList[hcode] as List<SurveyEngine>;

                            foreach (SurveyEngine SE in engines)
                            {
                                if (SE.FeatureSourceId.Name.Equals(resource.GetResourceIdentifier().Name))
                                {
                                    SE.Close(false);
                                    // The return is required: Close removed the engine from the
                                    // list being enumerated, and continuing the foreach would
                                    // throw.
                                    return;
                                }
                            }
                        }
                    }
                }
            }
            catch (System.Exception)
            {
            }
        }
        #endregion

        #region Static Methods
        /// <summary>
        /// The drawing that owns HostApplicationServices.WorkingDatabase. Every static lookup of
        /// engines and document properties keys on this document's hash code.
        /// </summary>
        internal static Document QuadatorActiveDocument
        {
            get { return Application.DocumentManager.GetDocument(HostApplicationServices.WorkingDatabase); }
        }
        /// <summary>
        /// Appends the engine to the current drawing's list, creating the list for that drawing's
        /// first engine. The same engine object is not added twice, though another engine with the
        /// same source name could be.
        /// </summary>
        static void AddEngine(SurveyEngine eng)
        {
            List<SurveyEngine> enginesList = null;

            int hcode = QuadatorActiveDocument.GetHashCode();
            if (_surveyEngineList.ContainsKey(hcode))
            {
                enginesList = _surveyEngineList[hcode] as List<SurveyEngine>;
                if (enginesList != null && !enginesList.Contains(eng))
                {
                    enginesList.Add(eng);
                }
            }
            else
            {
                enginesList = new List<SurveyEngine>();
                enginesList.Add(eng);
                _surveyEngineList.Add(hcode, enginesList);
                enginesList = _surveyEngineList[hcode] as List<SurveyEngine>;
            }

            // Adds the engine's layer to the drawing's exclusive-visibility state when that mode
            // is on.
            AddToExclusiveVisible(eng);
        }

        /// <summary>
        /// The list of the document that holds the engine is searched (the active document's when
        /// none does). Matching is by feature source name, not reference. If several entries match,
        /// the last one found is removed, and removal listeners are notified before it is taken out.
        /// </summary>
        static void RemoveEngine(SurveyEngine eng)
        {
            // The current drawing is the fallback. The loop replaces it with the first drawing
            // whose list holds this exact engine object, so an engine can be removed after another
            // drawing became active.
            int hcode = QuadatorActiveDocument.GetHashCode();
            foreach (DictionaryEntry entry in _surveyEngineList)
            {
                List<SurveyEngine> owner = entry.Value as List<SurveyEngine>;
                if (owner != null && owner.Contains(eng))
                {
                    hcode = (int)entry.Key;
                    break;
                }
            }
            if (_surveyEngineList.ContainsKey(hcode))
            {
                SurveyEngine delEngine = null;

                List<SurveyEngine> engines = _surveyEngineList[hcode] as List<SurveyEngine>;
                if (engines != null)
                {
                    foreach (SurveyEngine SE in engines)
                    {
                        // No break here, so with several matching names the last one wins, which
                        // is the behaviour described above.
                        if (SE.FeatureSourceId.Name.Equals(eng.FeatureSourceId.Name))
                        {
                            delEngine = SE;
                        }
                    }

                    if (delEngine != null)
                    {
                        if (SurveyEngineToBeRemoved != null)
                        {
                            SurveyEngineToBeRemoved(delEngine);
                        }

                        engines.Remove(delEngine);
                    }
                }
            }
            // Runs even when no registered engine matched, so the exclusive-visibility state
            // always drops this engine.
            RemoveFromExclusiveVisible(eng);
        }

        /// <summary>
        /// IntPtr.Size is 8 in a 64-bit process, so the 64-bit entry point is used there and the
        /// 32-bit one otherwise. The argument is the handle string of the layer's
        /// display-management element, built by EditableFeaturesCount.
        /// </summary>
        internal static long LayerEditableFeaturesCount(string acDbObjectId)
        {
            if (IntPtr.Size != 8)
            {
                return LayerEditableFeaturesCount32(acDbObjectId);
            }

            return LayerEditableFeaturesCount64(acDbObjectId);
        }

        /// <summary>
        /// Only the import that matches the process bitness is ever called, through
        /// LayerEditableFeaturesCount; the other would not resolve in that process.
        /// </summary>
        [DllImport("AcMapDisplayManagement.arx", CharSet = CharSet.Auto, EntryPoint = "?LayerEditableFeaturesCount@AcMapDMUtilities@@YA_JPB_W@Z")]
        internal static extern long LayerEditableFeaturesCount32(string acDbObjectId);

        [DllImport("AcMapDisplayManagement.arx", CharSet = CharSet.Auto, EntryPoint = "?LayerEditableFeaturesCount@AcMapDMUtilities@@YA_JPEB_W@Z")]
        internal static extern long LayerEditableFeaturesCount64(string acDbObjectId);
        #endregion

        #region Constructors
        /// <summary>
        /// Wraps a feature source that already exists in the library. Initialize(false) adopts a
        /// map layer that uses the source but never creates one.
        /// </summary>
        public SurveyEngine(MgResourceIdentifier fsId)
        {
            _featureSourceId = fsId;
            Initialize(false);
        }

        /// <summary>
        /// Opens a survey file that is not yet in the library. It checks the file, picks a free
        /// library name, writes a feature source definition for the file, and then initializes with
        /// layer creation enabled. The exception thrown for an invalid file carries the file name
        /// in its localized message.
        /// </summary>
        public SurveyEngine(string fileName)
        {
            if (!IsValidSurveyDataStore(fileName))
            {
                throw new System.Exception(String.Format(LocalizedStrings.GetString("EngNotASurveyDataStoreError"), fileName)
                                            );
            }

            // Starts with no layer so that Initialize either finds a map layer bound to the new
            // source or creates one.
            _MapLayer = null;
            AcMapResourceService resourceService = AcMapServiceFactory.GetService(MgServiceType.ResourceService) as AcMapResourceService;
            string strDataStoreName;
            int iSftx = 0;
            do
            {
                strDataStoreName = Path.GetFileNameWithoutExtension(fileName);
                if (iSftx > 0)
                {
                    strDataStoreName = String.Format("{0} ({1})", strDataStoreName, iSftx.ToString());
                }
                _featureSourceId = new MgResourceIdentifier("Library://" +
                                                            strDataStoreName +
                                                            ".FeatureSource");
                iSftx++;
            } while (resourceService.ResourceExists(_featureSourceId));


            // The definition is built from a localized template; see GetFeatureSourceDefinition.
            MgByteReader byteReader = new MgByteReader(GetFeatureSourceDefinition(fileName), "text/xml");
            resourceService.SetResource(_featureSourceId, byteReader, null);

            AcMapFeatureService acMapSvc = AcMapServiceFactory.GetService(MgServiceType.FeatureService) as AcMapFeatureService;
            // Removing a delegate built from the same static method detaches the registry's
            // handler. The source this constructor connects therefore does not also run
            // StartANewEngine, which would try to build a second engine for it.
            acMapSvc.FeatureSourceConnected -= new FeatureSourceConnectedHandler(featureService_FeatureSourceConnected);
            try
            {
                Initialize(true);
            }
            finally
            {
                // Re-attached in finally, so the registry keeps hearing about other sources even
                // when Initialize throws.
                acMapSvc.FeatureSourceConnected += new FeatureSourceConnectedHandler(featureService_FeatureSourceConnected);
            }
        }
        #endregion

        #region Methods

        #region State Properties
        /// <summary>
        /// Forwards to EndHeavyOperationEvent subscribers. It is virtual so that a subclass can
        /// observe or replace the notification.
        /// </summary>
        public virtual void OnEndHeavyOperation(object sender , HeavyOperationEventArgs e)
        {
            if (EndHeavyOperationEvent != null)
            {
                EndHeavyOperationEvent(sender , e);
            }
        }
        public virtual void OnStartHeavyOperation(object sender , HeavyOperationEventArgs e)
        {
            if (StartHeavyOperationEvent != null)
            {
                StartHeavyOperationEvent(sender , e);
            }
        }

        /// <summary>
        /// Opens the file read-only with the SDF provider and applies the same schema test used for
        /// connected sources. A file that cannot be opened yields false; every FDO object here is
        /// disposed on the way out.
        /// </summary>
        public static bool IsValidSurveyDataStore(string fileName)
        {
            using (IConnectionManager connMgr = FeatureAccessManager.GetConnectionManager())
            {
                using (IConnection conn = connMgr.CreateConnection("OSGeo.SDF"))
                {
                    using (IConnectionInfo cinfo = conn.ConnectionInfo)
                    {
                        using (IConnectionPropertyDictionary dict = cinfo.ConnectionProperties)
                        {
                            dict.SetProperty("File", fileName);
                            dict.SetProperty("ReadOnly", "true");

                            if (conn.Open() != ConnectionState.ConnectionState_Open)
                            {
                                return false;
                            }

                            return IsValidSurveySchema(conn);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// True when the file's ReadOnly attribute is set. GetFeatureSourceDefinition passes this
        /// flag into the definition it builds.
        /// </summary>
        private static bool IsReadOnlySurveyDataStore(string fileName)
        {
            return ((File.GetAttributes(fileName) & System.IO.FileAttributes.ReadOnly) == System.IO.FileAttributes.ReadOnly);
        }

        /// <summary>
        /// An engine with no known file, for example before its dataset exists, is reported as
        /// read-only.
        /// </summary>
        public bool IsReadOnlySurveyDataStore()
        {
            if (String.IsNullOrEmpty(FileName))
            {
                return true;
            }
            return ((File.GetAttributes(FileName) & System.IO.FileAttributes.ReadOnly) == System.IO.FileAttributes.ReadOnly);
        }

        public static bool IsValidSurveyDataStore(IConnection conn)
        {
            return IsValidSurveySchema(conn);
        }

        /// <summary>
        /// A store counts as a survey store only when the provider name contains "OSGeo.SDF", the
        /// first described schema is named "Survey", it has a SurveyPoint class, and it has a
        /// SchemaVersionInfo class whose rows pass IsVersionValid. A missing version class or any
        /// exception yields false.
        /// </summary>
        private static bool IsValidSurveySchema(IConnection conn)
        {
            if (conn == null)
            {
                return false;
            }

            if (!conn.ConnectionInfo.ProviderName.Contains("OSGeo.SDF")) // NOXLATE
            {
                return false;
            }

            bool bIsValid = false;

            using (IDescribeSchema describeSchemaCmd = conn.CreateCommand(CommandType.CommandType_DescribeSchema) as IDescribeSchema)
            {
                try
                {
                    // DescribeSchema is narrowed to the two classes that matter, so the reply need
                    // not include the whole schema.
                    OSGeo.FDO.Common.StringCollection schCollection = new OSGeo.FDO.Common.StringCollection();
                    StringElement selement = new StringElement(SURVEY_POINTCLASS_NAME);
                    StringElement selement1 = new StringElement(VESRSION_CLASS_NAME);

                    schCollection.Add(selement);
                    schCollection.Add(selement1);

                    describeSchemaCmd.SchemaName = SURVEY_SCHEMA_NAME;
                    describeSchemaCmd.ClassNames = schCollection;

                    using (OSGeo.FDO.Schema.FeatureSchemaCollection schemas = describeSchemaCmd.Execute())
                    {
                        // An empty reply means the store has no "Survey" schema at all.
                        if (schemas.Count == 0)
                        {
                            return false;
                        }

                        using (OSGeo.FDO.Schema.FeatureSchema schm = schemas[0])
                        {
                            if (!schm.Name.Equals(SURVEY_SCHEMA_NAME))
                            {
                                return false;
                            }

                            bool hasPointClass = false;

                            using (OSGeo.FDO.Schema.ClassCollection classes = schm.Classes)
                            {
                                foreach (OSGeo.FDO.Schema.ClassDefinition cld in classes)
                                {
                                    using (cld)
                                    {
                                        if (cld.Name == SURVEY_POINTCLASS_NAME)
                                        {
                                            hasPointClass = true;
                                            break;
                                        }
                                    }
                                }
                                // The version class is searched only once the point class has been
                                // found; without it the result stays false.
                                if (hasPointClass)
                                {
                                    foreach (OSGeo.FDO.Schema.ClassDefinition cld in classes)
                                    {
                                        using (cld)
                                        {
                                            if (cld.Name == VESRSION_CLASS_NAME)
                                            {
                                                bIsValid = IsVersionValid(conn);
                                                break;
                                            }

                                        }

                                    }
                                }


                            }
                        }


                    }
                }
                catch (System.Exception)
                {
                    bIsValid = false;
                }
            }

            return bIsValid;

        }

        /// <summary>
        /// Reads every SchemaVersionInfo row and accepts the store as soon as one row holds major 1
        /// and minor 0. A row with a null in either column sets both locals to 0, so a table
        /// holding only such rows is rejected. A table with no rows leaves both at -1 and is
        /// accepted. For rows (major 2, minor 0), the loop ends with no match and values other than
        /// -1, so the result is false.
        /// </summary>
        private static bool IsVersionValid(IConnection conn)
        {
            bool isValid = false;
            using (ISelect selVersion = conn.CreateCommand(CommandType.CommandType_Select) as ISelect)
            {
                // The class name is qualified with SurveyDataAccess.SURVEY_SCHEMA_NAME, the
                // data-access layer's schema name.
                selVersion.SetFeatureClassName(SurveyDataAccess.SURVEY_SCHEMA_NAME + ":" + VESRSION_CLASS_NAME);
                using (IFeatureReader rdr = selVersion.Execute())
                {
                    short minorVesion = -1;
                    short majorVersion = -1;
                    while (rdr.ReadNext())
                    {
                        if (!rdr.IsNull(VESRSION_MINOR_NAME) &&
                            !rdr.IsNull(VESRSION_MAJOR_NAME))
                        {
                            minorVesion = rdr.GetInt16(VESRSION_MINOR_NAME);
                            majorVersion = rdr.GetInt16(VESRSION_MAJOR_NAME);

                            if (minorVesion == MinorVersion &&
                                majorVersion == MajorVersion)
                            {
                                isValid = true;
                                break;
                            }
                        }
                        else
                        {
                            majorVersion = minorVesion = 0;
                        }
                    }
                    rdr.Close();
                    // Only the untouched sentinel pair -1/-1, meaning no rows were read, turns a
                    // failed match into success.
                    if (!isValid &&
                        minorVesion == -1 &&
                        majorVersion == -1)
                    {
                        isValid = true;
                    }
                }
            }
            return isValid;
        }

        /// <summary>
        /// The file path is held by the update manager, which Initialize stored in the dataset's
        /// ExtendedProperties. The result is empty before Initialize has run.
        /// </summary>
        public string FileName
        {
            get
            {
                string fileName = String.Empty;
                if (_surveyDb != null)
                {
                    SurveyUpdateManager updMgr = _surveyDb.ExtendedProperties[SurveyDataAccess.DS_KEY_NAME] as SurveyUpdateManager;
                    fileName = updMgr.FileName;
                }
                return fileName;
            }
        }


        #endregion

        #region Disconnect, Close
        /// <summary>
        /// Reads the resource service's list of resources that reference this feature source. It
        /// throws a localized error naming the first reference that is another feature source.
        /// Layer definitions and the source's own id do not count, so a layer pointing at the
        /// source does not block a disconnect, but a second feature source that references it does.
        /// </summary>
        public void ValidateDisconnect()
        {
            AcMapResourceService resourceService = AcMapServiceFactory.GetService(MgServiceType.ResourceService) as AcMapResourceService;

            MgByteReader reader = resourceService.EnumerateReferences(this._featureSourceId);
            MgStringCollection references = new MgStringCollection();
            // The whole reply is read into one buffer before parsing. The length is cast to int
            // for Read.
            long bytesToRead = reader.GetLength();
            byte[] bytes = new byte[bytesToRead];
            reader.Read(bytes, (int)bytesToRead);
            XmlTextReader xmlReader = new XmlTextReader(new MemoryStream(bytes));
            xmlReader.XmlResolver = null;
            bool bRead = xmlReader.Read();
            while (bRead)
            {
                if (xmlReader.NodeType == XmlNodeType.Element)
                {
                    if (xmlReader.Name == "ResourceId") // NOXLATE
                    {
                        // ReadString returns the text content of the ResourceId element, which is
                        // the referencing resource's full id.
                        string resId = xmlReader.ReadString();
                        if (resId.Contains(".FeatureSource") && // NOXLATE
                            (resId != _featureSourceId.ToString()))
                        {
                            references.Add(resId);
                        }
                    }
                }
                bRead = xmlReader.Read();                                              
            }
            
            if (references.GetCount() > 0)
            {
                throw new System.Exception(String.Format(LocalizedStrings.GetString("EngFSReferencedbyFS"), 
                                                          references.GetItem(0))
                                            );
            }
        }

        /// <summary>
        /// Checks for blocking references, announces the removal, then queues an optional check-in
        /// followed by _MAPSURVEYDISCONNECT and the quoted fsd URI. The engine itself is not closed
        /// here; teardown is left to the queued command. Any failure is wrapped in the localized
        /// close error.
        /// </summary>
        public void Disconnect()
        {
            try
            {
                ValidateDisconnect();

                if (SurveyEngineToBeRemoved != null)
                {
                    SurveyEngineToBeRemoved(this);
                }

                StringBuilder cmd = new StringBuilder();
                cmd.Append(BuildMapCheckInCmdString());
                cmd.Append("_MAPSURVEYDISCONNECT"); // NOXLATE
                cmd.Append("\n"); // NOXLATE
                cmd.Append(QuotedFeatureSourceURI);
                cmd.Append("\n"); // NOXLATE
                // SendStringToExecute queues the text on the active document's command line; it
                // runs once the editor is free, not before this method returns.
                Application.DocumentManager.MdiActiveDocument.SendStringToExecute(cmd.ToString(), true, false, false);
            }
            catch (System.Exception e)
            {
                throw new System.Exception(LocalizedStrings.GetString("EngCloseError"), e);
            }
        }

        /// <summary>
        /// Closes the engine and removes its layers and library resource. Afterwards it raises
        /// context switch (with null) when a handler exists, and context end otherwise. Both happen
        /// only when the closed engine's dataset still lists at least one survey.
        /// </summary>
        internal void OnDisconnect()
        {
            try
            {
                Close(true);
                if (Surveys.Count > 0)
                {
                    if (SurveyEngineContextSwitch != null)
                    {
                        SurveyEngineContextSwitch(null);
                    }
                    else if (SurveyEngineContextEnd != null)
                    {
                        SurveyEngineContextEnd();
                    }
                }
            }
            catch (System.Exception e)
            {
                throw new System.Exception(LocalizedStrings.GetString("EngCloseError"), e);
            }
        }

        /// <summary>
        /// Tears the engine down in a fixed order. It leaves the registry first, then detaches its
        /// own feature-service handlers. When removeLayer is true it removes every map layer bound
        /// to this source and deletes the library resource. It then clears the clipboard and raises
        /// TerminatedEvent. Errors are rethrown wrapped, and in that case _featureSourceId is not
        /// reset.
        /// </summary>
        public void Close(bool removeLayer)
        {
            try
            {
                RemoveEngine(this);

                // A second Close finds the id already null and only repeats RemoveEngine.
                if (_featureSourceId != null)
                {
                    AcMapFeatureService acMapSvc = AcMapServiceFactory.GetService(MgServiceType.FeatureService) as AcMapFeatureService;
                    // A delegate built from the same instance method on this object matches the
                    // one added in Initialize, so only this engine's handlers are detached.
                    acMapSvc.FeatureInserted -= new FeatureInsertedHandler(featureService_FeatureInserted);
                    acMapSvc.FeatureToBeUpdated -= new FeatureToBeUpdatedHandler(featureService_FeatureToBeUpdated);
                    acMapSvc.FeatureUpdated -= new FeatureUpdatedHandler(featureService_FeatureUpdated);
                    acMapSvc.FeatureDeleted -= new FeatureDeletedHandler(featureService_FeatureDeleted);

                    if (removeLayer)
                    {
                        AcMapMap acMapblt = AcMapMap.GetCurrentMap();
                        MgLayerCollection LayersCollection = acMapblt.GetLayers();
                        // The map handlers are detached while layers are removed, so the removals
                        // below do not run currentMap_LayerRemoved; they are attached again
                        // afterwards.
                        acMapblt.LayerModified -= new LayerModifiedHandler(currentMap_LayerModified);
                        acMapblt.LayerRemoved -= new LayerRemovedHandler(currentMap_LayerRemoved);
                        AcMapLayer tLayer;
                        AcMapLayer layer;

                        using (QuadatorActiveDocument.LockDocument())
                        {
                            tLayer = null;
                            // After each removal the scan starts over, because indices shift once
                            // an item is gone. The loop ends after a full pass finds no match. For
                            // three matching layers, this makes three removal passes and one empty
                            // pass.
                            do
                            {
                                tLayer = null;
                                for (int iC = 0; iC < LayersCollection.Count(); iC++)
                                {
                                    layer = (AcMapLayer)LayersCollection[iC];
                                    // A layer matches by either the fsd URI or the library id, so
                                    // layers created with either form are removed.
                                    if (layer.FeatureSourceId.Equals(FeatureSourceURI.ToString()) ||
                                        layer.FeatureSourceId.Equals(FeatureSourceId.ToString()))
                                    {
                                        tLayer = layer;
                                        LayersCollection.Remove(tLayer);
                                        break;
                                    }
                                }
                            } while (tLayer != null);
                        }

                        acMapblt.LayerModified += new LayerModifiedHandler(currentMap_LayerModified);
                        acMapblt.LayerRemoved += new LayerRemovedHandler(currentMap_LayerRemoved);


                        AcMapResourceService resourceService = AcMapServiceFactory.GetService(MgServiceType.ResourceService) as AcMapResourceService;
                        resourceService.DeleteResource(_featureSourceId);
                    }

                    // The clipboard holds ids from this source, so it is emptied whether or not
                    // the layers go.
                    ClearClipboard();

                    if (TerminatedEvent != null)
                    {
                        TerminatedEvent(this);
                    }
                }
            }
            catch (System.Exception e)
            {
                throw new System.Exception(LocalizedStrings.GetString("EngCloseError"), e);
            }
            // A null id marks the engine as closed. FeatureInserted returns early on it,
            // QuotedFeatureSourceURI yields an empty string, and Save throws.
            _featureSourceId = null;
        }
        #endregion

        #region Startup
        /// <summary>
        /// Builds the dataset, data access and update manager, registers the relations, and loads
        /// all data. It then subscribes to feature and map events, registers the engine, and
        /// attaches a map layer. The layer is an existing one bound to the library id or, when
        /// addLayer is true, a new one. A new layer is followed by a queued command that adds
        /// calculated properties to it.
        /// </summary>
        private void Initialize(bool addLayer)
        {
            // Both suppression flags start cleared, so feature-service events are handled from the
            // start.
            _ignoreFeatureServiceEvents = false;
            _avoidAnyUpdates = false;

            _surveyDb = new SurveyDB();
            _dataAccess = new SurveyDataAccess(_featureSourceId);
            _updateManager = new SurveyUpdateManager(_featureSourceId, _dataAccess);
            // FileName, DeletePointList and row-level code look the update manager and this engine
            // up under these keys.
            _surveyDb.ExtendedProperties.Add(SurveyDataAccess.DS_KEY_NAME, _updateManager);
            _surveyDb.ExtendedProperties.Add(SurveyDataAccess.DIRECT_UPDATE_STATUS, this);
            // The commit events bracket the update manager's writes; see the handlers in the
            // BatchUpdate region.
            _updateManager.BeforeCommitEvent += new BeforeCommitSaveHandler(_updateManager_BeforeCommitEvent);
            _updateManager.AfterCommitEvent += new AfterCommitSaveHandler(_updateManager_AfterCommitEvent);
            DataColumn pointGroupObjectIdColumn = _surveyDb.PointGroup.ObjectIdColumn;
            DataColumn pointGroupListGroupIdColumn = _surveyDb.PointGroupList.GroupIdColumn;
            DataColumn surveyPointObjectIdColumn = _surveyDb.SurveyPoint.ObjectIdColumn;
            DataColumn pointGroupListPointIdColumn = _surveyDb.PointGroupList.PointIdColumn;

            // The final false means no unique or foreign-key constraints are created, so a list
            // row whose point or group is missing from the dataset does not raise an error.
            _surveyDb.Relations.Add(POINTGROUP_TO_LIST_REL, pointGroupObjectIdColumn, pointGroupListGroupIdColumn, false);
            _surveyDb.Relations.Add(LIST_TO_POINT_REL, pointGroupListPointIdColumn, surveyPointObjectIdColumn, false);
            _surveyDb.Relations.Add(POINT_TO_LIST_REL, surveyPointObjectIdColumn, pointGroupListPointIdColumn, false);

            // Starts true so that the first user toggle of the layer's visibility is handled by
            // currentMap_LayerModified.
            SetExtendedProperty("ProcessVisibilityEvent", true);
            _dataAccess.LoadAllData(_surveyDb);

            if (_surveyDb.Tables.Contains(SURVEY_POINTCLASS_NAME))
            {
                DataTable dbSurveyPnt = _surveyDb.Tables[SURVEY_POINTCLASS_NAME];
                if (dbSurveyPnt != null)
                {
                    // Reported with the file name and the number of point rows just loaded.
                    SurveyInitializeWaypoint wayPointToPut = new SurveyInitializeWaypoint(FileName , dbSurveyPnt.Rows.Count);
                    wayPointToPut.WpReached();
                }
            }

            AcMapFeatureService acMapSvc = AcMapServiceFactory.GetService(MgServiceType.FeatureService) as AcMapFeatureService;
            acMapSvc.FeatureInserted += new FeatureInsertedHandler(featureService_FeatureInserted);
            acMapSvc.FeatureToBeUpdated += new FeatureToBeUpdatedHandler(featureService_FeatureToBeUpdated);
            acMapSvc.FeatureUpdated += new FeatureUpdatedHandler(featureService_FeatureUpdated);
            acMapSvc.FeatureDeleted += new FeatureDeletedHandler(featureService_FeatureDeleted);

            AcMapMap acMapblt = AcMapMap.GetCurrentMap();
            acMapblt.LayerModified += new LayerModifiedHandler(currentMap_LayerModified);
            acMapblt.LayerRemoved += new LayerRemovedHandler(currentMap_LayerRemoved);

            // Registers under the drawing that owns the working database.
            AddEngine(this);
            // Detaching here keeps currentMap_LayerModified from adopting a layer while the lookup
            // and possible creation below are running; the handler is attached again at the end.
            acMapblt.LayerModified -= new LayerModifiedHandler(currentMap_LayerModified); // Just to be sure
            MgLayerCollection layers = acMapblt.GetLayers();
            foreach (object obj in layers)
            {
                AcMapLayer layer = obj as AcMapLayer;
                if (layer != null &&
                    layer.FeatureSourceId.Equals(FeatureSourceId.ToString()))
                {
                    _MapLayer = layer;
                    _IsLayerVisible = _MapLayer.Visible;
                    // The layer's current visibility is cached so that later modifications can
                    // tell a visibility flip from other changes.
                    AddToExclusiveVisible(this);

                    break;
                }
            }
            if (_MapLayer == null)
            {
                if (addLayer)
                {
                    CreateLayer();

                    // Each argument goes on its own line and is quoted. A layer named Pts gives
                    // _MAPSURVEYADDCALCULATEDPROPERTIES, then the quoted fsd URI, then "Survey",
                    // "SurveyPoint" and "Pts", each followed by a newline.
                    string cmd = "_MAPSURVEYADDCALCULATEDPROPERTIES\n";
                    cmd += QuotedFeatureSourceURI + "\n";
                    cmd += "\"" + SURVEY_SCHEMA_NAME + "\"\n";
                    cmd += "\"" + SURVEY_POINTCLASS_NAME + "\"\n";
                    cmd += "\"" + _MapLayer.Name + "\"\n";

                    Application.DocumentManager.MdiActiveDocument.SendStringToExecute(cmd, true, false, false);
                }
            }
            acMapblt.LayerModified += new LayerModifiedHandler(currentMap_LayerModified); // Just to be sure
        }

        /// <summary>
        /// When any layer is removed, every engine of the current drawing whose layer has that name
        /// loses its layer reference, and context switch is raised with the engine handling the
        /// event. Each engine has this handler attached, so a single removal is processed once per
        /// engine.
        /// </summary>
        private void currentMap_LayerRemoved(object sender, AcMapMappingEventArgs args)
        {
            try
            {
                List<SurveyEngine> engines = SurveyEngines;
                if (engines != null)
                {
                    foreach (SurveyEngine engine in engines)
                    {
                        if ((engine.SurveyLayer != null) && args.Name.Equals(engine.SurveyLayer.Name))
                        {
                            engine.SurveyLayer = null;
                            if (SurveyEngineContextSwitch != null)
                            {
                                SurveyEngineContextSwitch(this);
                            }
                        }
                    }
                }
            }
            catch (System.Exception)
            {
            }
        }

        /// <summary>
        /// Handles two cases. An engine with no layer adopts the modified layer when it is bound to
        /// this source, and then raises context switch and queues the calculated-properties
        /// command. An engine whose own layer changed raises LayerChangedEvent and then deals with
        /// visibility flips. Exceptions are swallowed.
        /// </summary>
        private void currentMap_LayerModified(object sender, AcMapMappingEventArgs args)
        {
            try
            {
                AcMapMap acMapblt;

                acMapblt = sender as AcMapMap;
                // This branch always returns, whether or not a layer was adopted, so a layerless
                // engine never reaches the visibility logic below.
                if (SurveyLayer == null && acMapblt != null)
                {
                    MgLayerCollection LayersCollection = acMapblt.GetLayers();
                    List<SurveyEngine> engines = SurveyEngines;
                    if (LayersCollection != null && engines != null && engines.Count > 0 && LayersCollection.Count > 0)
                    {
                        foreach (MgLayerBase layer in LayersCollection)
                        {
                            AcMapLayer layerItem = layer as AcMapLayer;
                            // Name, a non-null engine id and a non-empty layer source must all
                            // hold before the library ids are compared, because layers without a
                            // source are present in the same collection.
                            if (layerItem != null && args.Name.Equals(layerItem.Name) &&
                                (FeatureSourceId != null) && !String.IsNullOrEmpty(layerItem.FeatureSourceId) &&
                                layerItem.FeatureSourceId.Equals(FeatureSourceId.ToString()))
                            {
                                _MapLayer = layerItem;
                                _IsLayerVisible = _MapLayer.Visible;
                                AddToExclusiveVisible(this);

                                if (SurveyEngineContextSwitch != null)
                                {
                                    SurveyEngineContextSwitch(this);
                                }

                                string cmd = "_MAPSURVEYADDCALCULATEDPROPERTIES\n";
                                cmd += QuotedFeatureSourceURI + "\n";
                                cmd += "\"" + SURVEY_SCHEMA_NAME + "\"\n";
                                cmd += "\"" + SURVEY_POINTCLASS_NAME + "\"\n";
                                cmd += "\"" + SurveyLayer.Name + "\"\n";

                                Application.DocumentManager.MdiActiveDocument.SendStringToExecute(cmd, true, false, false);

                                return;
                            }
                        }
                    }
                    return;
                }

                if (_MapLayer != null && args.Name.Equals(_MapLayer.Name))
                {
                    if (LayerChangedEvent != null)
                    {
                        LayerChangedEvent(this , new EventArgs());
                    }
                    // Modifications that leave visibility unchanged stop here, after
                    // LayerChangedEvent.
                    if (_IsLayerVisible == _MapLayer.Visible)
                    {
                        return;
                    }
                    _IsLayerVisible = _MapLayer.Visible;
                    
                    // SetVisibility, RefreshVisibility and EndBulkUpdates set this to false before
                    // queuing their commands. The layer change their command causes then skips the
                    // block below, and the flag is set back to true at the end of this branch.
                    object evnt = GetExtendedProperty("ProcessVisibilityEvent");
                    if (ObjectUpdatedEvent != null)
                    {
                        if (evnt == null || (bool)evnt == true)
                        {
                            if (_IsLayerVisible)
                            {

                                SurveyPointGroupCollection ptGroupCollection = PointGroups;
                                // Turning the layer on while nothing inside it would show is
                                // treated as a request to show everything.
                                bool hasVisiles = UngroupedVisible;

                                // The groups are only scanned when ungrouped points are hidden.
                                // One visible group is enough to leave the state alone.
                                if (!hasVisiles)
                                {
                                    foreach (SurveyPointGroup gl in ptGroupCollection)
                                    {
                                        if (gl.Visible)
                                        {
                                            hasVisiles = true;
                                            break;
                                        }
                                    }
                                }
                                // With ungrouped points and every group hidden, all flags are set
                                // on and a whole-layer visibility command is queued, so that
                                // turning the layer on does not show an empty layer.
                                if (!hasVisiles)
                                {
                                    UngroupedVisible = true;
                                    foreach (SurveyPointGroup gl in ptGroupCollection)
                                    {
                                        gl.Visible = true;
                                    }

                                    SetVisibility(true);
                                }
                            }
                            // Raised with None and -1, meaning the view of the whole engine should
                            // be refreshed.
                            ObjectUpdatedEvent(this, SurveyEngineObjectType.None, -1);
                        }
                    }
                    // Reset on every visibility flip of this layer, whether or not the block above
                    // ran, so suppression covers only one event.
                    SetExtendedProperty("ProcessVisibilityEvent", true);

                    return;
                }
            }
            catch (System.Exception)
            {
            }
        }
        /// <summary>
        /// Fills the localized definition template. Slot 0 is the XML-escaped file path and slot 1
        /// is the read-only flag as "true" or "false" from XmlConvert.
        /// </summary>
        private string GetFeatureSourceDefinition(string fileName)
        {
            string defFSTemplate = LocalizedStrings.GetString("FeatureSourceDefinition");
            return String.Format(defFSTemplate, System.Security.SecurityElement.Escape(fileName), XmlConvert.ToString(IsReadOnlySurveyDataStore(fileName)));
        }

        /// <summary>
        /// Chooses the enhanced or classic symbology template according to the display mode, and
        /// fills it with the library id and the "Survey:" qualified point class name.
        /// </summary>
        private string SurveyLayerDefinition
        {
            get
            {
                bool isEnhanced = AcMapDisplayManagementService.IsEnhancedMode();

                string defLytmpltName;
                if (isEnhanced)
                {
                    defLytmpltName = LocalizedStrings.GetString("SurveyLayerEnhancedSymbology");
                }
                else
                {
                    defLytmpltName = LocalizedStrings.GetString("SurveyLayerSymbology");
                }
                string schemaClass = SurveyDataAccess.SURVEY_SCHEMA_NAME + @":" + _surveyDb.SurveyPoint.TableName;
                return String.Format(defLytmpltName, _featureSourceId.ToString(), schemaClass);
            }
        }
        /// <summary>
        /// A no-op unless the current drawing has the ExclusiveVisible marker and a
        /// DocumentStateInfo stored.
        /// </summary>
        private static void RemoveFromExclusiveVisible(SurveyEngine eng)
        {
            if (GetExtendedDocumentProperty("ExclusiveVisible") != null)
            {
                DocumentStateInfo docState = GetExtendedDocumentProperty("DocumentState") as DocumentStateInfo;
                if (docState != null)
                {
                    docState.RemoveLayerStateInfo(eng);
                }
            }
        }
        /// <summary>
        /// Same guard as RemoveFromExclusiveVisible, so engines and layers are tracked only while
        /// exclusive visibility is on.
        /// </summary>
        private static void AddToExclusiveVisible(SurveyEngine eng)
        {
            if (GetExtendedDocumentProperty("ExclusiveVisible") != null)
            {
                DocumentStateInfo docState = GetExtendedDocumentProperty("DocumentState") as DocumentStateInfo;
                if (docState != null)
                {
                    docState.AddNewLayerStateInfo(eng);
                }
            }
        }

        /// <summary>
        /// Reads as true only when the marker is set, a state object exists and that state is not
        /// empty.
        /// </summary>
        public static bool ExclusiveVisible
        {
            get 
            {
                bool IsExclusiveVisible = false;

                IsExclusiveVisible = GetExtendedDocumentProperty("ExclusiveVisible") != null;
                DocumentStateInfo docState = GetExtendedDocumentProperty("DocumentState") as DocumentStateInfo;

                return (IsExclusiveVisible && (docState != null) && !docState.IsEmpty);
            }

            // Turning the mode on builds a DocumentStateInfo from every engine of the drawing and
            // every AcMapLayer in the map, under a document lock. An empty result clears both
            // properties instead. Turning it off clears only the marker, keeps the state and calls
            // DisplayExclusive(null).
            set
            {
                if (value)
                {
                    // Already on, so the existing state is kept rather than rebuilt.
                    if (ExclusiveVisible)
                    {
                        return;
                    }
                    DocumentStateInfo docState = new DocumentStateInfo();

                    List<SurveyEngine> engineList = SurveyEngines;
                    using (QuadatorActiveDocument.LockDocument())
                    {
                        foreach (SurveyEngine eng in engineList)
                        {
                            docState.AddNewLayerStateInfo(eng);
                        }

                        {
                            MgLayerCollection layers = AcMapMap.GetCurrentMap().GetLayers();
                            foreach (MgLayerBase lyr in layers)
                            {
                                AcMapLayer tmpLayer = lyr as AcMapLayer;
                                if (tmpLayer != null)
                                {
                                    docState.AddNewLayerStateInfo(tmpLayer);
                                }
                            }
                        }
                    }
                    if (docState.IsEmpty)
                    {
                        SetExtendedDocumentProperty("ExclusiveVisible", null);
                        SetExtendedDocumentProperty("DocumentState", null);
                        return;
                    }

                    // Only the presence of the marker matters; any non-null object serves.
                    SetExtendedDocumentProperty("ExclusiveVisible", new object());
                    SetExtendedDocumentProperty("DocumentState", docState);
                }
                else
                {
                    SetExtendedDocumentProperty("ExclusiveVisible", null);
                    DisplayExclusive(null);
                }
            }
        }
        /// <summary>
        /// Acts only when a state exists and either the mode is on and an engine is given, or the
        /// mode is off and engine is null. Null clears the active source name and queues the
        /// visibility command without a check-in. An engine already recorded as active returns
        /// without queuing anything, so two calls for the same engine send the command once.
        /// </summary>
        public static void DisplayExclusive(SurveyEngine engine)
        {
            bool IsExclusiveVisible = GetExtendedDocumentProperty("ExclusiveVisible") != null;
            DocumentStateInfo docState = GetExtendedDocumentProperty("DocumentState") as DocumentStateInfo;

            if (docState != null)
            {
                if ((IsExclusiveVisible && engine != null) ||
                    (!IsExclusiveVisible && engine == null))
                {
                    if (engine == null)
                    {
                        docState.ActiveFeatureSourceName = String.Empty;
                    }
                    else if (docState.ActiveFeatureSourceName != engine.FeatureSourceURI)
                    {
                        docState.ActiveFeatureSourceName = engine.FeatureSourceURI;
                    }
                    else
                    {
                        return;
                    }
                    // Pending edits on the engine's layer are checked in ahead of the visibility
                    // command.
                    string cmdString = engine != null ? engine.BuildMapCheckInCmdString() : "";
                    Application.DocumentManager.MdiActiveDocument.SendStringToExecute(cmdString + "_MAPSURVEYSETEXCLUSIVELAYERVISIBLITY\n", true, false, false);
                }
            }
        }
        /// <summary>
        /// Setting the layer also records it in the exclusive-visibility state, even when the value
        /// is null.
        /// </summary>
        public AcMapLayer SurveyLayer
        {
            set
            {
                _MapLayer = value;
                AddToExclusiveVisible(this);
            }

            get
            {
                return _MapLayer;
            }
        }

        /// <summary>
        /// Returns -1 when there is no layer. Otherwise it passes the handle string of the layer's
        /// display-management element to the native count; an empty string is passed when that
        /// element's id is null.
        /// </summary>
        public long EditableFeaturesCount
        {
            get
            {

                if (_MapLayer == null)
                {
                    return -1;
                }

                string dmObjectId = "";
                ObjectId id = AcMapDisplayManagementService.GetDMElementFromLayer(_MapLayer);
                if (!id.IsNull)
                {
                    dmObjectId = id.Handle.ToString();
                }
                return LayerEditableFeaturesCount(dmObjectId);
            }
        }

        /// <summary>
        /// True only while a layer exists and its edit mode equals DirectUpdateEditMode. Any
        /// exception while reading the mode yields false.
        /// </summary>
        public bool DirectUpdateMode
        {
            get
            {
                try
                {
                    if (_MapLayer != null)
                    {
                        return (_MapLayer.EditMode == DirectUpdateEditMode);
                    }
                }
                catch (System.Exception)
                {
                }
                return false;
            }
        }

        /// <summary>
        /// Returns an empty string unless the layer has features awaiting check-in. The prefix is
        /// "-MAPCHECKIN", then L, and the quoted layer name only when the map holds more than one
        /// layer. With two layers and a layer named Pts, this gives -MAPCHECKIN, L and "Pts", each
        /// on its own line; callers put it in front of their own command.
        /// </summary>
        public string BuildMapCheckInCmdString()
        {
            StringBuilder cmd = new StringBuilder();
            if (_MapLayer != null && EditableFeaturesCount > 0)
            {
                cmd.Append("-MAPCHECKIN\nL\n");
                AcMapMap acMapblt = AcMapMap.GetCurrentMap();
                MgLayerCollection LayersCollection = acMapblt.GetLayers();
                if (LayersCollection.Count > 1)
                {
                    cmd.Append("\"" + SurveyLayer.Name + "\"\n");
                }
            }
            return cmd.ToString();
        }


        #endregion

        #region Bulk Updates
        /// <summary>
        /// The ZoomToLayerEnabled property is set to false before the update manager enters bulk
        /// mode.
        /// </summary>
        public void StartBulkUpdates()
        {
            SetExtendedProperty("ZoomToLayerEnabled", false);

            _updateManager.StartBulkUpdates();
        }

        /// <summary>
        /// Ends bulk mode and suppresses the next visibility event. It then queues an optional
        /// check-in followed by _MAPSURVEYREFRESHLAYER with the quoted fsd URI, so the map is
        /// redrawn once after the batch.
        /// </summary>
        public void EndBulkUpdates()
        {
            _updateManager.EndBulkUpdates();
            SetExtendedProperty("ProcessVisibilityEvent", false);

            StringBuilder cmd = new StringBuilder();
            if (EditableFeaturesCount > 0)
            {
                cmd.Append(BuildMapCheckInCmdString());
            }
            cmd.Append("_MAPSURVEYREFRESHLAYER ");
            cmd.Append(QuotedFeatureSourceURI);
            cmd.Append("\n");
            Application.DocumentManager.MdiActiveDocument.SendStringToExecute(cmd.ToString(), true, false, false);
        }

        /// <summary>
        /// Raises the static event, so listeners attached for any engine hear about this one.
        /// </summary>
        public void SendUngroupedPointsModifiedEvent()
        {
            if (UngroupedPointsModifiedEvent != null)
            {
                UngroupedPointsModifiedEvent(this);
            }
        }


        #endregion

        #region Point group.

        /// <summary>
        /// Returns the given name if no map layer has it. Otherwise it adds " (1)", " (2)" and so
        /// on; with layers "pts" and "pts (1)" present, the result is "pts (2)". The comparison is
        /// case-sensitive.
        /// </summary>
        private string GetUniqueLayerName(string defaultName)
        {
            AcMapMap acMapblt = AcMapMap.GetCurrentMap();
            System.Collections.Specialized.StringCollection layerNames = new System.Collections.Specialized.StringCollection();
            MgLayerCollection LayersCollection = acMapblt.GetLayers();
            foreach (MgLayerBase layer in LayersCollection)
            {
                layerNames.Add(layer.Name);
            }
            string layerName = defaultName;
            int i = 1;
            while (layerNames.IndexOf(layerName) >= 0)
            {
                layerName = String.Format("{0} ({1})", defaultName, i.ToString());
                i++;
            }
            return layerName;
        }

        /// <summary>
        /// Falls back to the localized no-name text in brackets when the resource has no name.
        /// </summary>
        public string SurveyLabel
        {
            get
            {
                string LABEL_NOT_SET = String.Format("[{0}]", LocalizedStrings.GetString("StrNoName"));
                if (_featureSourceId.Name == null)
                {
                    return LABEL_NOT_SET;
                }
                return _featureSourceId.Name;
            }
        }

        private void CreateLayer()
        {
            AcMapResourceService resourceService = AcMapServiceFactory.GetService(MgServiceType.ResourceService) as AcMapResourceService;
            AcMapMap acMapblt = AcMapMap.GetCurrentMap();
            MgLayerCollection LayersCollection = acMapblt.GetLayers();

            string fsName = _featureSourceId.ToString();
            int lastSlash = fsName.LastIndexOf('/');
            string folderPath = fsName.Substring(0, lastSlash + 1);
            string layerDefName = GetUniqueLayerName(Path.GetFileNameWithoutExtension(FileName));

            string layerDefPath = folderPath + layerDefName + ".LayerDefinition";
            MgResourceIdentifier layerId = new MgResourceIdentifier(layerDefPath);
            // The string is encoded as UTF-16 and then converted, which yields the same bytes as
            // encoding it straight to UTF-8.
            byte[] bytes = System.Text.Encoding.Unicode.GetBytes(SurveyLayerDefinition);

            byte[] utf8bytes = System.Text.Encoding.Convert(System.Text.Encoding.Unicode, System.Text.Encoding.UTF8, bytes);
            MgByteSource byteSource = new MgByteSource(utf8bytes, utf8bytes.Length);
            resourceService.SetResource(layerId, byteSource.GetReader(), null);

            AcMapLayer layer = AcMapLayer.Create(layerId, resourceService);
            layer.Name = layerDefName;
            layer.LegendLabel = layerDefName;
            // Index 0 puts the new layer first in the map's layer collection.
            LayersCollection.Insert(0, layer);
            _MapLayer = layer;
            AddToExclusiveVisible(this);
            // The view zooms to the layer only when it is the only layer in the map.
            if (LayersCollection.Count == 1)
            {
                layer.ZoomToLayer();
            }
        }
        #endregion

        #region Add point, COGO, and related operations

        /// <summary>
        /// Creates and saves, in this order: a project with a generated name, an application record
        /// from the product info, a coordinate system taken from the first active spatial context,
        /// and units derived from that system's unit code. Each child is assigned to the project
        /// before it is added and saved, and the project is returned.
        /// </summary>
        public SurveyProject CreateNewProjectDefinition()
        {
            SurveyProject newProject = NewProject();
            newProject.Name = GenerateUniqueName(Autodesk.Gis.Map.Survey.ImportExport.SurveyObjectType.Project);
            Add(newProject);

            newProject.TimeStamp = DateTime.Now;
            newProject.Save();

            SurveyApplication newApp = NewSurveyApplication();
            ProductInfo info = ProductInfo.GetProductInfo();
            newApp.VersionInfo = info.ProductVersion;
            newApp.Name = info.ProductName;
            newApp.Manufacturer = info.ProductCompany;
            newApp.ManufacturerUrl = info.ProductUrl;

            // A missing or empty product name is replaced with the localized no-name text.
            if (newApp.IsNull("Name") || 
                String.IsNullOrEmpty(newApp.Name))
            {
                newApp.Name = LocalizedStrings.GetString("StrNoName");
            }
            
            newApp.TimeStamp = DateTime.Now;
            newProject.AssignNewApplication(newApp);
            Add(newApp);
            newApp.Save();
            string activeCSName = String.Empty;
            string activeCSDesc = String.Empty;
            string activeCSCode = String.Empty;
            string activeCSWkt = String.Empty;
            MgSpatialContextReader ctxReader = null;
            try
            {
                // Only the first active spatial context is read. Any failure, including a missing
                // reader, leaves the four strings empty.
                ctxReader = ActiveSpatialContexts;
                if (ctxReader != null && 
                    ctxReader.ReadNext())
                {
                    activeCSName = ctxReader.Name;
                    activeCSDesc = ctxReader.Description;
                    activeCSCode = ctxReader.CoordinateSystem;
                    activeCSWkt = ctxReader.CoordinateSystemWkt;
                }
                ctxReader.Close();
            }
            catch (System.Exception) /* we only use the context for some information */
            {
            }

            SurveyCoordinateSystem newCoordSys = NewCoordinateSystem();
            // The placeholder name is in place while the record is assigned to the project. The
            // context's name replaces it straight after, and is empty when no context was read.
            newCoordSys.Name = LocalizedStrings.GetString("StrNoName");
            newProject.AssignNewCoordinateSystem(newCoordSys);
            newCoordSys.Name = activeCSName;
            newCoordSys.Description = activeCSDesc;
            newCoordSys.OgcWktCode = activeCSWkt;

            MgCoordinateSystemFactory csFactroy = new MgCoordinateSystemFactory();
            try
            {
                // Each step can fail on its own. If the EPSG conversion succeeds but creating the
                // system from its name fails, the EPSG code is kept and the datum and ellipsoid
                // stay unset.
                newCoordSys.EpsgCode = csFactroy.ConvertWktToEpsgCode(newCoordSys.OgcWktCode).ToString();
                MgCoordinateSystem mgCS = csFactroy.CreateFromCode(newCoordSys.Name);
                newCoordSys.Datum = mgCS.Datum;
                newCoordSys.EllipsoidName = mgCS.Ellipsoid;
            }
            catch (System.Exception) /* we only use the rest for some information */
            {
            }
            Add(newCoordSys);
            newCoordSys.Save();

            SurveyUnits newUnits = NewUnits();
            newProject.AssignNewUnits(newUnits);
            try
            {
                // The unit code of the system named after the context picks the stored unit names.
                // For example, code 7 gives centimeter and code 1007 gives meter with radians. A
                // code not listed leaves both units unset, while an exception sets meter and
                // decimal degrees.
                MgCoordinateSystem mgCS = csFactroy.CreateFromCode(newCoordSys.Name);
                MgCoordinateSystemCatalog unitCatalog = csFactroy.GetCatalog();
                unitCatalog.GetUnitInformation();
                int unitCode = mgCS.GetUnitCode();
                switch (unitCode)
                {
                    case 1:
                        newUnits.LinearUnit = @"meter";// NOXLATE
                        newUnits.AngularUnit = @"decimal degrees";// NOXLATE
                        break;
                    case 2:
                    case 4:
                    case 5:
                    case 37:
                    case 39:
                    case 40:
                    case 43:
                    case 44:
                    case 45:
                    case 46:
                        newUnits.LinearUnit = @"foot";// NOXLATE
                        newUnits.AngularUnit = @"decimal degrees";// NOXLATE
                        break;
                    case 3:
                    case 6:
                        newUnits.LinearUnit = @"inch";// NOXLATE
                        newUnits.AngularUnit = @"decimal degrees";// NOXLATE
                        break;
                    case 7:
                        newUnits.LinearUnit = @"centimeter";// NOXLATE
                        newUnits.AngularUnit = @"decimal degrees";// NOXLATE
                        break;
                    case 8:
                        newUnits.LinearUnit = @"kilometer";// NOXLATE
                        newUnits.AngularUnit = @"decimal degrees";// NOXLATE
                        break;
                    case 11:
                    case 13:
                        newUnits.LinearUnit = @"mile";// NOXLATE
                        newUnits.AngularUnit = @"decimal degrees";// NOXLATE
                        break;
                    case 19:
                        newUnits.LinearUnit = @"millimeter";// NOXLATE
                        newUnits.AngularUnit = @"decimal degrees";// NOXLATE
                        break;
                    case 16:
                    case 17:
                    case 1001:
                    case 1002:
                    case 1003:
                        newUnits.LinearUnit = @"meter";// NOXLATE
                        newUnits.AngularUnit = @"decimal degrees";// NOXLATE
                        break;
                    case 1007:
                        newUnits.LinearUnit = @"meter";// NOXLATE
                        newUnits.AngularUnit = @"radians";// NOXLATE
                        break;
                    default:
                        break;
                }
            }
            catch (System.Exception)
            {
                newUnits.LinearUnit = @"meter";// NOXLATE
                newUnits.AngularUnit = @"decimal degrees";// NOXLATE
            }

            Add(newUnits);
            newUnits.Save();


            SurveyPointGroup defaultGroup = newProject.UnclassifiedPointGroup;
            return newProject;
        }
        /// <summary>
        /// The leading apostrophe queues the function as a transparent command, and the trailing
        /// space ends the input. Last and any unlisted value, including None, map to "last".
        /// </summary>
        internal string COGOOperationToCmdString(SurveyEngineCOGOOperationType value)
        {
            switch (value)
            {
                case SurveyEngineCOGOOperationType.OrthogonalOffset:
                    return "'_mapcogofunction orthogonaloffset ";// NOXLATE
                case SurveyEngineCOGOOperationType.BearingBearing:
                    return "'_mapcogofunction bearingbearing "; // NOXLATE
                case SurveyEngineCOGOOperationType.DistanceDistance:
                    return "'_mapcogofunction distancedistance ";// NOXLATE
                case SurveyEngineCOGOOperationType.BearingDistance:
                    return "'_mapcogofunction bearingdistance ";// NOXLATE
                case SurveyEngineCOGOOperationType.AzimuthDistance:
                    return "'_mapcogofunction azimuthdistance ";// NOXLATE
                case SurveyEngineCOGOOperationType.DeflectionDistance:
                    return "'_mapcogofunction deflectiondistance ";// NOXLATE
                case SurveyEngineCOGOOperationType.AngleDistance:
                    return "'_mapcogofunction angledistance ";// NOXLATE
                case SurveyEngineCOGOOperationType.InverseReport:
                    return "'_mapcogofunction inversereport ";// NOXLATE
                case SurveyEngineCOGOOperationType.Last:
                default:
                    return "'_mapcogofunction last ";// NOXLATE
            }
        }
        /// <summary>
        /// Does nothing when the engine's layer is not in the map, and throws when the layer is not
        /// in direct-update mode. It builds the create-point command with the quoted fsd URI and
        /// the group, project and survey ids, using -1 for each missing one. An optional
        /// transparent COGO function follows, and the running command is cancelled first. For group
        /// 12, project 3 and no survey, the arguments read 12 3 -1.
        /// </summary>
        public void AddPoint(SurveyPointGroup pointGroup, SurveyProject project, Survey survey, SurveyEngineCOGOOperationType opType)
        {
            AcMapMap acMapblt = AcMapMap.GetCurrentMap();
            MgLayerCollection LayersCollection = acMapblt.GetLayers();
            if (!LayersCollection.Contains(_MapLayer))
            {
                return;
            }

            if (DirectUpdateEditMode != _MapLayer.EditMode)
            {
                throw new System.Exception(
                                            LocalizedStrings.GetString("EngDirectUpdateRequired")
                                          );
            }

            string msg = "_MAPSURVEYCREATEPOINT " + QuotedFeatureSourceURI;
            if (pointGroup != null)
            {
                msg += (" " + pointGroup.ObjectId);
            }
            else
            {
                msg += " -1";
            }

            // put in the project id and survey id for the unassigned point group
            if (project != null)
            {
                msg += (" " + project.ObjectId);
            }
            else
            {
                msg += " -1";
            }
            if (survey != null)
            {
                msg += (" " + survey.ObjectId);
            }
            else
            {
                msg += " -1";
            }

            msg += "\n";
            if (opType != SurveyEngineCOGOOperationType.None)
            {
                msg += COGOOperationToCmdString(opType);
            }

            QuadatorSurveyCommands.CancelCurrentQuadatorCommand();

            Application.DocumentManager.MdiActiveDocument.SendStringToExecute(msg, true, false, false);
        }
        public void AddPoint(SurveyPointGroup pointGroup, SurveyEngineCOGOOperationType opType)
        {
            // The project and survey come from the group's own columns. A null column, or an id
            // with no loaded row, sends -1 for that slot.
            AddPoint(pointGroup, pointGroup.IsNull(SurveyDataAccess.PROJECT_ID_COL_NAME) ? null : Project(pointGroup.ProjectId),
                                 pointGroup.IsNull(SurveyDataAccess.SURVEY_ID_COL_NAME) ? null : Survey(pointGroup.SurveyId), opType);
        }

        public void AddPoint(SurveyProject project, SurveyEngineCOGOOperationType opType)
        {
            AddPoint(null, project, null, opType);
        }
        public void AddPoint(Survey survey, SurveyEngineCOGOOperationType opType)
        {
            // The project is looked up from the survey's ProjectId and no group is passed.
            AddPoint(null, Project(survey.ProjectId), survey, opType);
        }
        public void AddPoint(SurveyEngineCOGOOperationType opType)
        {
            AddPoint(null, null, null, opType);
        }
        /// <summary>
        /// Sends the function alone, so it runs transparently inside whatever command is active.
        /// </summary>
        public void SendTransparentCOGOCommand(SurveyEngineCOGOOperationType cogoOp)
        {
            Application.DocumentManager.MdiActiveDocument.SendStringToExecute(COGOOperationToCmdString(cogoOp), true, false, false);
        }
        /// <summary>
        /// Returns the source's active spatial contexts only. The caller owns the reader and must
        /// close it.
        /// </summary>
        public MgSpatialContextReader ActiveSpatialContexts
        {
            get
            {
                AcMapFeatureService acMapSvc = AcMapServiceFactory.GetService(MgServiceType.FeatureService) as AcMapFeatureService;
                return acMapSvc.GetSpatialContexts(_featureSourceId, true);
            }
        }
        #endregion

        #region Pass throughs.

        public MgResourceIdentifier FeatureSourceId
        {
            get
            {
                return _featureSourceId;
            }
        }

        /// <summary>
        /// The fsd URI wrapped in double quotes, so names with spaces travel as one command
        /// argument. It is empty once the engine is closed.
        /// </summary>
        public string QuotedFeatureSourceURI
        {
            get
            {
                if (_featureSourceId == null)
                {
                    return String.Empty;
                }
                return "\"" + FeatureSourceURI + "\"";
            }
        }
        public string FeatureSourceURI
        {
            get
            {
                if (_featureSourceId == null)
                {
                    return String.Empty;
                }
                return "fsd://" + _featureSourceId.Name;
            }
        }

        #endregion

        #region BatchUpdate events handling

        /// <summary>
        /// Clears the flag set before the commit, so feature events are processed again.
        /// </summary>
        void _updateManager_AfterCommitEvent(object sender)
        {
            _ignoreFeatureServiceEvents = false;
        }

        /// <summary>
        /// While the update manager writes rows, the feature-service events those writes cause are
        /// ignored, so the engine does not reload or re-save its own changes.
        /// </summary>
        void _updateManager_BeforeCommitEvent(object sender)
        {
            _ignoreFeatureServiceEvents = true;
        }

        #endregion


        #region FeatureService Support


        /// <summary>
        /// Set around the handlers' own point saves so that the update and insert events caused by
        /// those saves are skipped. The delete handler does not check it.
        /// </summary>
        internal bool AvoidAnyUpdates
        {
            get
            {
                return _avoidAnyUpdates;
            }
            set
            {
                _avoidAnyUpdates = value;
            }
        }
        /// <summary>
        /// Gets the dataset table and ObjectId for a feature event. The class name is cut after its
        /// last '$', so "abc$SurveyPoint" becomes "SurveyPoint". The name must match a dataset
        /// table, and the feature must carry an Int32 ObjectId property. On any failure the result
        /// is false and objId stays -1.
        /// </summary>
        private bool GetObjectId(AcMapFeatureEventArgs args, out string className, out int objId)
        {
            AcMapFeature acMapFeature = args.GetFeature();
            objId = -1;

            className = acMapFeature.GetClassDefinition().GetName();
            if (className.Contains("$"))
            {
                className = className.Substring(className.LastIndexOf("$") + 1);
            }

            if (!_surveyDb.Tables.Contains(className))
            {
                return false;
            }

            MgPropertyCollection propCollection = acMapFeature.GetProperties();

            if (propCollection == null)
            {
                return false;
            }
            int index = propCollection.IndexOf(SurveyDataAccess.OBJECT_ID_COL_NAME);
            // IndexOf returns a negative value when the property is absent, and the upper bound
            // check guards GetItem.
            if ((index < 0) || (index >= propCollection.GetCount()))
            {
                return false;
            }
            MgProperty prop = propCollection.GetItem(index);
            if (prop.GetPropertyType() != (int)OSGeo.MapGuide.MgPropertyType.Int32)
            {
                return false;
            }
            MgInt32Property intProp = (MgInt32Property)prop;
            objId = intProp.GetValue();
            return true;
        }

        /// <summary>
        /// Ignores events during commits and events from other sources. Any deletion of a known
        /// class empties the clipboard. For a point, the local row and its group-list rows are
        /// deleted and saved through DeletePointList before Point is reported. For groups, surveys
        /// and projects only the event is raised and the local rows remain. Exceptions are
        /// swallowed.
        /// </summary>
        void featureService_FeatureDeleted(object sender, AcMapFeatureEventArgs args)
        {
            try
            {
                if (_ignoreFeatureServiceEvents)
                {
                    return;
                }

                if (!args.GetResourceIdentifier().Name.Equals(_featureSourceId.Name))
                {
                    return;
                }

                string className;
                int objId;
                if (!GetObjectId(args, out className, out objId))
                {
                    return;
                }

                ClearClipboard();


                // The table is read before the delete, so the removed-event type is still known
                // afterwards. Only for point features is the id deleted from the point table.
                DataTable dbTable = _surveyDb.Tables[className];
                if (dbTable is SurveyDB.SurveyPointDataTable)
                {
                    // DeletePointList raises its own heavy-operation events around this one-id
                    // delete.
                    this.DeletePointList(new System.Collections.Generic.List<long>(new long[] { objId }));
                    if (ObjectRemovedEvent != null)
                    {
                        ObjectRemovedEvent(this, SurveyEngineObjectType.Point, objId);
                    }
                }

                else if (dbTable is SurveyDB.PointGroupDataTable)
                {
                    if (ObjectRemovedEvent != null)
                    {
                        ObjectRemovedEvent(this, SurveyEngineObjectType.PointGroup, objId);
                    }
                }

                else if (dbTable is SurveyDB.SurveyDataTable)
                {

                    if (ObjectRemovedEvent != null)
                    {
                        ObjectRemovedEvent(this, SurveyEngineObjectType.Survey, objId);
                    }
                }

                else if (dbTable is SurveyDB.ProjectDataTable)
                {

                    if (ObjectRemovedEvent != null)
                    {
                        ObjectRemovedEvent(this, SurveyEngineObjectType.Project, objId);
                    }
                }

            }
            catch (System.Exception)
            {
            }
        }
        /// <summary>
        /// Runs before an update reaches the store. For a point, the current local X/Y or X/Y/Z is
        /// recorded under its id, or null when X or Y is missing, so that FeatureUpdated can tell
        /// whether the point moved.
        /// </summary>
        void featureService_FeatureToBeUpdated(object sender, AcMapFeatureToBeEventArgs args)
        {
            try
            {
                if (_ignoreFeatureServiceEvents ||
                    _avoidAnyUpdates)
                {
                    return;
                }

                if (!args.GetResourceIdentifier().Name.Equals(_featureSourceId.Name))
                {
                    return;
                }

                int objId = -1;
                string className = "";
                if (!GetObjectId(args, out className, out objId))
                {
                    return;
                }

                DataTable dbTable = _surveyDb.Tables[className];
                if (dbTable is SurveyDB.SurveyPointDataTable)
                {
                    SurveyPoint pt = Point(objId);
                    if (pt != null)
                    {
                        if (pt.IsNull("X") ||
                            pt.IsNull("Y"))
                        {
                            _modifiedPoints[objId] = null;
                        }
                        else
                        {
                            MgGeometryFactory geomFact = new MgGeometryFactory();

                            // Z is part of the snapshot only when the row holds one; otherwise a
                            // 2D coordinate is stored.
                            _modifiedPoints[objId] = (pt.IsNull("Z")) ?
                                                     (MgCoordinate)geomFact.CreateCoordinateXY(pt.X, pt.Y) :
                                                     (MgCoordinate)geomFact.CreateCoordinateXYZ(pt.X, pt.Y, pt.Z);
                        }
                    }
                }
            }
            catch (System.Exception)
            {
            }
        }

        /// <summary>
        /// Reloads the changed row with RefreshTable and then raises ObjectUpdatedEvent by table
        /// type. Work stops after the reload when nobody listens, so the moved-point handling below
        /// runs only while a listener is attached. Exceptions are swallowed.
        /// </summary>
        void featureService_FeatureUpdated(object sender, AcMapFeatureEventArgs args)
        {
            try
            {
                if (_ignoreFeatureServiceEvents ||
                    _avoidAnyUpdates)
                { return; }

                if (!args.GetResourceIdentifier().Name.Equals(_featureSourceId.Name))
                {
                    return;
                }

                string className;
                int objId;
                if (!GetObjectId(args, out className, out objId))
                {
                    return;
                }

                DataTable dbTable = _surveyDb.Tables[className];
                _dataAccess.RefreshTable(dbTable, objId);

                if (ObjectUpdatedEvent == null)
                {
                    return;
                }

                if (dbTable is SurveyDB.SurveyPointDataTable)
                {
                    AcMapFeatureService acMapSvc = AcMapServiceFactory.GetService(MgServiceType.FeatureService) as AcMapFeatureService;
                    SurveyPoint pt = Point(objId);
                    if (pt != null)
                    {
                        MgGeometryFactory geomFact = new MgGeometryFactory();
                        // A Hashtable gives null for a missing key, so a point without a snapshot
                        // is left as it is.
                        MgCoordinate coordModif = _modifiedPoints[objId] as MgCoordinate;
                        if (coordModif != null && !pt.IsNull("X") && !pt.IsNull("Y"))
                        {
                            bool isZNull = pt.IsNull("Z");
                            MgCoordinate newCoord = (isZNull) ?
                                                    (MgCoordinate)geomFact.CreateCoordinateXY(pt.X, pt.Y) :
                                                    (MgCoordinate)geomFact.CreateCoordinateXYZ(pt.X, pt.Y, pt.Z);
                            // Z is compared only when the refreshed row has one. A snapshot of
                            // (10, 20) against a refreshed (10, 25) counts as a move.
                            if (newCoord.X != coordModif.X || 
                                newCoord.Y != coordModif.Y ||
                                (!isZNull && (newCoord.Z != coordModif.Z)))
                            {
                                pt.EnsureFullyLoaded();
                                // A moved point is marked "calculated" and timestamped. The save
                                // runs with _avoidAnyUpdates set, so its own update event is
                                // skipped and this handler does not run again for it.
                                pt.RoleType = "calculated";
                                pt.TimeStamp = DateTime.Now;
                                try
                                {
                                    _avoidAnyUpdates = true;
                                    pt.Save();
                                }
                                finally
                                {
                                    _avoidAnyUpdates = false;
                                }
                                pt.UnloadFullObject();
                            }
                        }
                        // The snapshot is dropped whether or not the point moved, so the next
                        // update starts from a fresh one.
                        _modifiedPoints[objId] = null;
                    }

                    ObjectUpdatedEvent(this, SurveyEngineObjectType.Point, objId);
                }

                else if (dbTable is SurveyDB.PointGroupDataTable)
                {

                    ObjectUpdatedEvent(this, SurveyEngineObjectType.PointGroup, objId);
                }

                else if (dbTable is SurveyDB.SurveyDataTable)
                {
                    ObjectUpdatedEvent(this, SurveyEngineObjectType.Survey, objId);
                }

                else if (dbTable is SurveyDB.ProjectDataTable)
                {
                    ObjectUpdatedEvent(this, SurveyEngineObjectType.Project, objId);
                }
            }
            catch (System.Exception)
            {
            }
        }
        /// <summary>
        /// Loads the new row into the dataset and raises ObjectInsertedEvent by table type. A new
        /// point is first loaded in full, has its standard errors and latitude/longitude cleared,
        /// and is marked "calculated" with a timestamp. It is then saved while updates are
        /// suppressed. A closed engine ignores the event.
        /// </summary>
        void featureService_FeatureInserted(object sender, AcMapFeatureEventArgs args)
        {
            try
            {
                if (_ignoreFeatureServiceEvents || _featureSourceId == null ||
                    _avoidAnyUpdates)
                {
                    return;
                }

                if (!args.GetResourceIdentifier().Name.Equals(_featureSourceId.Name))
                {
                    return;
                }

                string className;
                int objId;
                if (!GetObjectId(args, out className, out objId))
                {
                    return;
                }

                DataTable dbTable = _surveyDb.Tables[className];
                _dataAccess.LoadObject(dbTable, objId);

                SurveyPoint pt = (dbTable is SurveyDB.SurveyPointDataTable) ? Point(objId) : null;
                if (pt != null)
                {
                    // The full row is needed before these columns can be set and saved;
                    // UnloadFullObject releases it afterwards.
                    pt.EnsureFullyLoaded();

                    pt.SetNull("EastingStdError");
                    pt.SetNull("NorthingStdError");
                    pt.SetNull("ElevationStdError");
                    pt.SetNull("Latitude");
                    pt.SetNull("Longitude");
                    pt.RoleType = "calculated";
                    pt.TimeStamp = DateTime.Now;

                    try
                    {
                        _avoidAnyUpdates = true;
                        pt.Save();
                    }
                    finally
                    {
                        _avoidAnyUpdates = false;
                    }

                    pt.UnloadFullObject();
                }

                if (ObjectInsertedEvent == null)
                {
                    return;
                }

                if (dbTable is SurveyDB.SurveyPointDataTable)
                {
                    ObjectInsertedEvent(this, SurveyEngineObjectType.Point, objId);
                }

                else if (dbTable is SurveyDB.PointGroupDataTable)
                {

                    ObjectInsertedEvent(this, SurveyEngineObjectType.PointGroup, objId);
                }

                else if (dbTable is SurveyDB.SurveyDataTable)
                {

                    ObjectInsertedEvent(this, SurveyEngineObjectType.Survey, objId);
                }

                else if (dbTable is SurveyDB.ProjectDataTable)
                {

                    ObjectInsertedEvent(this, SurveyEngineObjectType.Project, objId);
                }

            }
            catch (System.Exception)
            {
            }
        }



        void resourceService_ResourceRemoved(object sender, AcMapResourceEventArgs args)
        {
            try
            {
                MgResourceIdentifier id = args.GetResourceIdentifier();

                if (id.ResourceType.Equals("FeatureSource") &&
                    id.Name.Equals(_featureSourceId.Name))
                {
                    ClearClipboard();

                    if (TerminatedEvent != null)
                    {
                        TerminatedEvent(this);
                    }

                    _featureSourceId = null;
                }
            }
            catch (System.Exception)
            {
            }
        }

        #endregion
        #region Saving

        /// <summary>
        /// Does nothing when the dataset has no changes, and throws on a closed engine. Every row
        /// whose state is not Unchanged is saved through the update manager, in table order and
        /// then row order, with no reordering between parents and children.
        /// </summary>
        public void Save()
        {
            if (!_surveyDb.HasChanges())
            {
                return;
            }
            if (_featureSourceId == null)
            {
                throw new System.Exception(LocalizedStrings.GetString("EngDbNotOpen"));
            }
            foreach (DataTable dTable in _surveyDb.Tables)
            {
                foreach (DataRow dRow in dTable.Rows)
                {
                    if (dRow.RowState != DataRowState.Unchanged)
                    {
                        _updateManager.SaveRow(dRow);
                    }
                }
            }
        }
        #endregion
        #region Midlevel apis

        #region Static
        /// <summary>
        /// Refuses an existing file. It creates and opens an SDF store, reads the localized schema
        /// XML, adapts it for SDF and applies it. It then adds a spatial context named after the
        /// coordinate system and inserts the version record (minor 0, major 1, creation date and
        /// description). On every exit the finally block closes the connection if it is still set
        /// and deletes the temporary file, ignoring errors there.
        /// </summary>
        public static void CreateDataStore(string fileName, string csName, string csWkt, string csDesc)
        {
            string tmpFile = null;
            IConnection conn = null;
            if (File.Exists(fileName))
            {
                throw new System.Exception(LocalizedStrings.GetString("EngDbExists"));
            }
            try
            {
                IConnectionManager conMgr = FeatureAccessManager.GetConnectionManager();
                conn = conMgr.CreateConnection("OSGeo.SDF");
                ICreateDataStore createDataStoreCmd = conn.CreateCommand(CommandType.CommandType_CreateDataStore) as ICreateDataStore;
                createDataStoreCmd.DataStoreProperties.SetProperty("File", fileName);
                createDataStoreCmd.Execute();
                // The connection string has the form File=<path>, pointing at the store just
                // created.
                conn.ConnectionString = ("File=" + fileName);
                if (conn.Open() != ConnectionState.ConnectionState_Open)
                {
                    throw new System.Exception(LocalizedStrings.GetString("EngOpenFail"));
                }

                string defaultSchema = LocalizedStrings.GetString("FdoSurveySchema");
                // The schema text is written to a temporary file because IoTextReader is built
                // from a file path here.
                tmpFile = Path.GetTempFileName();

                StreamWriter schemaFile = new StreamWriter(tmpFile);
                schemaFile.Write(defaultSchema);
                schemaFile.Flush();
                schemaFile.Close();

                FeatureSchemaCollection schCollection = new FeatureSchemaCollection(null);
                using (IoTextReader schemaReader = new IoTextReader(tmpFile))
                {
                    schCollection.ReadXml(schemaReader);
                }
                FeatureSchema schema = schCollection[0];

                //Apply Schema Using Command
                IApplySchema applySchema = conn.CreateCommand(CommandType.CommandType_ApplySchema) as IApplySchema;
                applySchema.FeatureSchema = schema;
                // The schema held by the command is adjusted before it is executed.
                FixSchemaForSDF(applySchema.FeatureSchema, csName);
                applySchema.Execute();
                applySchema.Dispose();
                schCollection.Dispose();

                //Apply Spatial Context Using Command
                ICreateSpatialContext addSptlCntx = conn.CreateCommand(CommandType.CommandType_CreateSpatialContext) as ICreateSpatialContext;
                addSptlCntx.Name = csName;
                addSptlCntx.Description = csDesc;
                addSptlCntx.CoordinateSystem = csName;
                addSptlCntx.CoordinateSystemWkt = csWkt;
                addSptlCntx.Extent = new byte[4];
                addSptlCntx.XYTolerance = 0.0;
                addSptlCntx.ZTolerance = 0.0;
                addSptlCntx.Execute();

                // If the schema still reports changes after the first apply, it is applied again
                // through a new command.
                if (schema.ElementState != SchemaElementState.SchemaElementState_Unchanged)
                {
                    applySchema = conn.CreateCommand(CommandType.CommandType_ApplySchema) as IApplySchema;
                    applySchema.FeatureSchema = schema;
                    applySchema.Execute();
                }

                //Add Verstion Info
                using (IInsert insVer = conn.CreateCommand(CommandType.CommandType_Insert) as IInsert)
                {
                    // The qualified version class is filled with the same four properties that
                    // IsVersionValid and later readers expect.
                    insVer.SetFeatureClassName(SurveyDataAccess.SURVEY_SCHEMA_NAME + @":" + VESRSION_CLASS_NAME);

                    using (PropertyValueCollection props = insVer.PropertyValues)
                    {

                        using (PropertyValue newVal = BuildFdoVersionProperty(VESRSION_MINOR_NAME, DataType.DataType_Int16, MinorVersion))
                        {
                            props.Add(newVal);
                        }

                        using (PropertyValue newVal = BuildFdoVersionProperty(VESRSION_MAJOR_NAME, DataType.DataType_Int16, MajorVersion))
                        {
                            props.Add(newVal);
                        }

                        using (PropertyValue newVal = BuildFdoVersionProperty("CreationDate", DataType.DataType_DateTime, DateTime.Now))
                        {
                            props.Add(newVal);
                        }

                        using (PropertyValue newVal = BuildFdoVersionProperty("Description", DataType.DataType_String, LocalizedStrings.GetString("SurveyVersionDescription")))
                        {
                            props.Add(newVal);
                        }

                    }

                    using (IFeatureReader Reader = insVer.Execute())
                    {
                        Reader.Close();
                    }
                }

                conn.Close();
                conn.Dispose();
                // Setting the connection to null after a clean close tells the finally block there
                // is nothing left to close.
                conn = null;
            }
            finally
            {
                if (conn != null)
                {
                    try
                    {
                        if (conn.ConnectionState != ConnectionState.ConnectionState_Closed)
                        {
                            conn.Close();
                        }
                        conn.Dispose();
                    }
                    catch (System.Exception)
                    {
                    }
                }
                if (tmpFile != null)
                {
                    if (File.Exists(tmpFile))
                    {
                        try
                        {
                            if (File.Exists(tmpFile))
                            {
                                File.Delete(tmpFile);
                            }

                        }
                        catch (System.Exception)
                        {
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Wraps a value in the FDO value type for the given data type. Int16 needs a boxed short,
        /// DateTime a boxed DateTime and String a string; a box of another type throws
        /// InvalidCastException when unboxed. Any other data type yields a property with a null
        /// value.
        /// </summary>
        private static PropertyValue BuildFdoVersionProperty(string name, DataType dataType, object value)
        {
            PropertyValue val;
            switch (dataType)
            {
                case DataType.DataType_Int16:
                    using (Int16Value intVal = new Int16Value((short)value))
                    {
                        val = new PropertyValue(name, intVal);
                    }
                    break;

                case DataType.DataType_DateTime:
                    using (DateTimeValue dtVal = new DateTimeValue((DateTime)value))
                    {
                        val = new PropertyValue(name, dtVal);
                    }
                    break;

                case DataType.DataType_String:
                    using (StringValue strVal = new StringValue((string)value))
                    {
                        val = new PropertyValue(name, strVal);
                    }
                    break;

                default:
                    return new PropertyValue(name, null);
            }
            return val;

        }

        private static void FixSchemaForSDF(FeatureSchema schema, string determinedSCName)
        {
            foreach (ClassDefinition cld in schema.Classes)
            {
                ArrayList assocPropsToRemove = new ArrayList();
                foreach (PropertyDefinition prp in cld.Properties)
                {
                    switch (prp.PropertyType)
                    {
                        case PropertyType.PropertyType_DataProperty:

                            DataPropertyDefinition dp = prp as DataPropertyDefinition;
                            if (dp != null)
                            {
                                if (dp.IsAutoGenerated &&
                                    (dp.DataType == DataType.DataType_Int64))
                                {
                                    dp.DataType = DataType.DataType_Int32;
                                }
                            }
                            break;

                        case PropertyType.PropertyType_AssociationProperty:
                            AssociationPropertyDefinition asp = prp as AssociationPropertyDefinition;
                            if (asp != null)
                            {
                                assocPropsToRemove.Add(asp);
                            }
                            break;

                        case PropertyType.PropertyType_GeometricProperty:
                            GeometricPropertyDefinition gpd = prp as GeometricPropertyDefinition;
                            if (gpd != null)
                            {
                                gpd.SpatialContextAssociation = determinedSCName;
                            }
                            break;

                        default: break;
                    }

                }

                // Associations are collected first and removed after the scan, because removing
                // from the collection while it is enumerated would break the foreach.
                foreach (object obj in assocPropsToRemove)
                {
                    AssociationPropertyDefinition asp = obj as AssociationPropertyDefinition;
                    if (asp != null)
                    {
                        cld.Properties.Remove(asp);
                    }
                }
            }
        }


        #endregion

        #region Project

        /// <summary>
        /// Builds "&lt;localized base&gt; N" for projects, surveys or point groups, where N comes
        /// from the shared static counter for that kind. The loop compares the old counter value
        /// and then increments it, so the name uses the new value. If the counter was 0 and
        /// "&lt;base&gt; 1" is taken, the next try is "&lt;base&gt; 2"; if that is free it is
        /// returned and the counter stays at 2. A point yields an empty string, and an exhausted
        /// search throws.
        /// </summary>
        public string GenerateUniqueName(SurveyObjectType objectType)
        {
            string name = "";
            bool OkForNow = true;
            uint MAX_DEFAULT_PROJECT_NAMES = UInt32.MaxValue;
            switch (objectType)
            {
                case SurveyObjectType.Project:
                    // A counter that has reached UInt32.MaxValue - 1 is reset to 0, so the search
                    // starts over instead of overflowing.
                    if (_uniqueProjectPostfix >= MAX_DEFAULT_PROJECT_NAMES - 1)
                    {
                        _uniqueProjectPostfix = 0;
                    }
                    SurveyProjectCollection projColl = ProjectList;
                    while (_uniqueProjectPostfix++ < (MAX_DEFAULT_PROJECT_NAMES - 1))
                    {
                        OkForNow = true;
                        name = LocalizedStrings.GetString("SurveyDefaultProjectNameBase");
                        name = (name = name + String.Format(" {0:d}", _uniqueProjectPostfix));
                        foreach (SurveyProject prj in projColl)
                        {
                            if (prj.Name == name)
                            {
                                OkForNow = false;
                                break;
                            }
                        }
                        if (OkForNow)
                        {
                            break;
                        }
                    }
                    break;

                case SurveyObjectType.Survey:
                    if (_uniqueSurveyPostfix >= MAX_DEFAULT_PROJECT_NAMES - 1)
                    {
                        _uniqueSurveyPostfix = 0;
                    }
                    SurveyCollection srvColl = Surveys;
                    while (_uniqueSurveyPostfix++ < (MAX_DEFAULT_PROJECT_NAMES - 1))
                    {
                        OkForNow = true;
                        name = LocalizedStrings.GetString("SurveyDefaultSurveyNameBase");
                        name = (name = name + String.Format(" {0:d}", _uniqueSurveyPostfix));
                        foreach (Survey prj in srvColl)
                        {
                            if (prj.Name == name)
                            {
                                OkForNow = false;
                                break;
                            }
                        }
                        if (OkForNow)
                        {
                            break;
                        }
                    }
                    break;

                case SurveyObjectType.PointGroup:
                    if (_uniquePointGroupPostfix >= MAX_DEFAULT_PROJECT_NAMES - 1)
                    {
                        _uniquePointGroupPostfix = 0;
                    }
                    SurveyPointGroupCollection ptGroupColl = PointGroups;
                    while (_uniquePointGroupPostfix++ < (MAX_DEFAULT_PROJECT_NAMES - 1))
                    {
                        OkForNow = true;
                        name = LocalizedStrings.GetString("SurveyDefaultPointGroupNameBase");
                        name = (name = name + String.Format(" {0:d}", _uniquePointGroupPostfix));
                        foreach (SurveyPointGroup prj in ptGroupColl)
                        {
                            // Unnamed groups are skipped, since reading Name on a null column
                            // cannot be compared.
                            if (!prj.IsNull(SurveyDataAccess.OBJECT_NAME_COL_NAME) && prj.Name == name)
                            {
                                OkForNow = false;
                                break;
                            }
                        }
                        if (OkForNow)
                        {
                            break;
                        }
                    }
                    break;

                case SurveyObjectType.Point:
                    break;
            }
            if (!OkForNow)
            {
                throw new System.Exception(LocalizedStrings.GetString("ExcFailGenerateNonUniqueName"));
            }

            return name;
        }


        /// <summary>
        /// A point is unclassified when it has no PointGroupList child rows through POINT_TO_LIST.
        /// The aggregate filter tests exactly that, for example
        /// Count(Child(POINT_TO_LIST).PointId)=0. The wrappers refer to the live rows of the
        /// dataset.
        /// </summary>
        public SurveyPointCollection UnclassifiedPoints
        {
            get
            {
                SurveyPointCollection retPoints = new SurveyPointCollection();
                SurveyDB.SurveyPointDataTable dPoint = _surveyDb.SurveyPoint;
                string filter = String.Format("Count(Child({0}).{1})=0", POINT_TO_LIST_REL, _surveyDb.PointGroupList.PointIdColumn.ColumnName);
                DataRow[] retRows = dPoint.Select(filter);
                foreach (DataRow dr in retRows)
                {
                    retPoints.Add(new SurveyPoint((SurveyDB.SurveyPointRow)dr));
                }
                return retPoints;
            }
        }
        /// <summary>
        /// Deletes every unclassified point, saving each row straight away, between heavy-operation
        /// events. When there is nothing to delete, no events are raised.
        /// </summary>
        public void DeleteAllUnclassifiedPoints()
        {
            SurveyPointCollection unclassified = UnclassifiedPoints;
            if (unclassified.Count > 0)
            {
                HeavyOperationEventArgs e = null;
                try
                {
                    e = new HeavyOperationEventArgs(HeavyOperationType.DeleteUnclassifiedPoints);
                    OnStartHeavyOperation(this, e);

                    foreach (SurveyPoint pt in unclassified)
                    {
                        DataRow row = pt.Data;
                        row.Delete();
                        _updateManager.SaveRow(row);
                    }
                }
                finally
                {
                    OnEndHeavyOperation(this, e);
                }
            }
        }

        /// <summary>
        /// Delegates to the project between heavy-operation events. The end event is raised even
        /// when the delete throws.
        /// </summary>
        public void DeleteAllUnclassifiedPoints(SurveyProject project)
        {
            HeavyOperationEventArgs e = null;
            try
            {
                e = new HeavyOperationEventArgs(HeavyOperationType.DeleteProjectUnclassifiedPoints);
                OnStartHeavyOperation(this, e);

                project.DeleteAllUnclassifiedPoints();
            }
            finally
            {
                OnEndHeavyOperation(this, e);
            }
        }

        /// <summary>
        /// Same pattern as the project overload, with the survey deleting its own unclassified
        /// points.
        /// </summary>
        public void DeleteAllUnclassifiedPoints(Survey survey)
        {
            HeavyOperationEventArgs e = null;
            try
            {
                e = new HeavyOperationEventArgs(HeavyOperationType.DeleteSurveyUnclassifiedPoints);
                OnStartHeavyOperation(this, e);

                survey.DeleteAllUnclassifiedPoints();
            }
            finally
            {
                OnEndHeavyOperation(this, e);
            }
        }

        /// <summary>
        /// Deletes the group's points through the group, between heavy-operation events of the
        /// group-points kind.
        /// </summary>
        public void DeleteAllPoints(SurveyPointGroup pointGroup)
        {
            HeavyOperationEventArgs e = null;
            try
            {
                e = new HeavyOperationEventArgs(HeavyOperationType.DeletePointGroupPoints);
                OnStartHeavyOperation(this, e);


                pointGroup.DeleteAllPoints();
            }
            finally
            {
                OnEndHeavyOperation(this, e);
            }
        }

        /// <summary>
        /// Removes the given ids from the group, between heavy-operation events. What removal does
        /// to the point rows themselves is up to the group.
        /// </summary>
        public void RemovePoints(SurveyPointGroup pointGroup, long[] ids)
        {
            HeavyOperationEventArgs e = null;
            try
            {
                e = new HeavyOperationEventArgs(HeavyOperationType.RemovePointGroupPoints);
                OnStartHeavyOperation(this, e);

                pointGroup.RemovePoints(ids);
            }
            finally
            {
                OnEndHeavyOperation(this, e);
            }
        }

        /// <summary>
        /// Same as the group overload, delegated to the survey.
        /// </summary>
        public void RemovePoints(Survey survey, long[] ids)
        {
            HeavyOperationEventArgs e = null;
            try
            {
                e = new HeavyOperationEventArgs(HeavyOperationType.RemoveSurveyPoints);
                OnStartHeavyOperation(this, e);

                survey.RemovePoints(ids);
            }
            finally
            {
                OnEndHeavyOperation(this, e);
            }
        }

        /// <summary>
        /// Same as the group overload, delegated to the project.
        /// </summary>
        public void RemovePoints(SurveyProject project, long[] ids)
        {
            HeavyOperationEventArgs e = null;
            try
            {
                e = new HeavyOperationEventArgs(HeavyOperationType.RemoveProjectPoints);
                OnStartHeavyOperation(this, e);

                project.RemovePoints(ids);
            }
            finally
            {
                OnEndHeavyOperation(this, e);
            }
        }

        #endregion

        #region Clipboard

        /// <summary>
        /// The clipboard is a Hashtable keyed by ClipboardItem.Key. It is emptied by Close and by
        /// any feature deletion in this source.
        /// </summary>
        public bool IsClipboardEmpty
        {
            get
            {
                return (clipboard.Count == 0);
            }
        }
        /// <summary>
        /// Reports the type of whichever entry the hash order yields first, assuming all entries
        /// share one type. An empty clipboard reports Point.
        /// </summary>
        public SurveyEngineObjectType ClipboardType
        {
            get
            {
                SurveyEngineObjectType type = SurveyEngineObjectType.Point;
                if (clipboard.Count != 0)
                {
                    foreach (ClipboardItem val in clipboard.Values)
                    {
                        type = val.Type;
                        break;
                    }
                }
                return type;
            }
        }

        public void ClearClipboard()
        {
            clipboard.Clear();
        }
        /// <summary>
        /// Adding an item whose key is already present replaces the earlier item rather than adding
        /// a duplicate.
        /// </summary>
        public void AddToClipboard(ClipboardItem item)
        {
            clipboard[item.Key] = item;
        }
        /// <summary>
        /// Returns a new array in hash order, which does not follow insertion order; an empty
        /// clipboard gives an empty array.
        /// </summary>
        public ClipboardItem[] Clipboard
        {
            get
            {
                ClipboardItem[] items = new ClipboardItem[clipboard.Count];
                if (clipboard.Count != 0)
                {
                    clipboard.Values.CopyTo(items, 0);
                }
                return items;
            }
        }
        /// <summary>
        /// Needs a non-empty clipboard and a layer. It queues the highlight command with the quoted
        /// fsd URI on its own line.
        /// </summary>
        public void HighlightClipboardPointItems()
        {
            if (Clipboard == null ||
                Clipboard.Count() <= 0 ||
                SurveyLayer == null)
            {
                return;
            }

            StringBuilder cmd = new StringBuilder();
            cmd.Append("_MAPSURVEYHIGHLIGHTCLIPBOARDPOINTS");
            cmd.Append("\n");
            cmd.Append(QuotedFeatureSourceURI);
            cmd.Append("\n");
            Application.DocumentManager.MdiActiveDocument.SendStringToExecute(cmd.ToString(), true, false, false);
        }
        #endregion

        #region Copy Support.

        /// <summary>
        /// Copies a project's fields into a new row and makes the name unique by adding "_1", "_2"
        /// and so on to the original, so "Site" can become "Site_2". It then copies the
        /// application, coordinate system and units as new records, followed by every point group
        /// and survey. The nested copies pass false for the unclassified update. A null source
        /// returns null.
        /// </summary>
        public SurveyProject CopyProject(SurveyProject src)
        {
            if (src == null)
            {
                return null;
            }
            SurveyProject ret = NewProject();
            SurveyObjectUpdater.UpdateFromTo(
                                                             src,
                                                             ret);
            int seq = 1;
            string initName = ret.Name;
            // IsUniqueProjectName rejects an empty name, so an unnamed copy always ends up with a
            // suffix, such as "_1".
            while (!IsUniqueProjectName(ret.Name))
            {
                ret.Name = initName + @"_" + seq.ToString(); // NOXLATE
                seq++;
            }
            Add(ret);
            ret.Save();

            SurveyApplication app = src.Application;
            if (app != null)
            {
                SurveyApplication newApp = NewSurveyApplication();
                SurveyObjectUpdater.UpdateFromTo(
                                                                 app,
                                                                 newApp);

                ret.AssignNewApplication(newApp);
                Add(newApp);
                newApp.Save();
            }
            SurveyCoordinateSystem cs = src.CoordinateSystem;
            if (cs != null)
            {
                SurveyCoordinateSystem newCS = NewCoordinateSystem();
                SurveyObjectUpdater.UpdateFromTo(
                                                                 cs,
                                                                 newCS);

                ret.AssignNewCoordinateSystem(newCS);
                Add(newCS);
                newCS.Save();
            }
            SurveyUnits uns = src.Units;
            if (uns != null)
            {
                SurveyUnits newUns = NewUnits();
                SurveyObjectUpdater.UpdateFromTo(
                                                                 uns,
                                                                 newUns);

                ret.AssignNewUnits(newUns);
                Add(newUns);
                newUns.Save();
            }
            SurveyPointGroupCollection PGroups = src.PointGroups;
            foreach (SurveyPointGroup PGroup in PGroups)
            {
                CopyPointGroupTo(PGroup, ret, false);
            }

            SurveyCollection SCollecion = src.Surveys;
            foreach (Survey SObj in SCollecion)
            {
                CopySurveyTo(SObj, ret, false);
            }

            return ret;
        }
        /// <summary>
        /// Adds references from the group to existing points; no point rows are copied.
        /// Heavy-operation events are raised only when requested, and a null or empty id array adds
        /// nothing.
        /// </summary>
        public void CopyReferencePointsTo(long[] objectIds, SurveyPointGroup dest, System.Boolean sendOperationEvents)
        {
            HeavyOperationEventArgs e = null;
            try
            {
                if(sendOperationEvents)
                {
                    e = new HeavyOperationEventArgs(HeavyOperationType.CopyReferencePoints);
                    OnStartHeavyOperation(this, e);
                }

                if (objectIds != null &&
                    objectIds.Length != 0)
                {
                    dest.AddReferenceToPoints(objectIds, true);
                }
            }
            finally
            {
                if(sendOperationEvents)
                {
                    OnEndHeavyOperation(this,e);
                }
            }
        }
        /// <summary>
        /// Takes the ids from the keys of the source group's PointIds and adds references to them
        /// in the destination group.
        /// </summary>
        public void CopyReferencePointsTo(SurveyPointGroup src, SurveyPointGroup dest, System.Boolean sendOperationEvents)
        {
            HeavyOperationEventArgs e = null;
            try
            {
                if (sendOperationEvents)
                {
                    e = new HeavyOperationEventArgs(HeavyOperationType.CopyReferencePoints);
                    OnStartHeavyOperation(this, e);
                }

                Hashtable Ids = src.PointIds;
                if (Ids.Count != 0)
                {
                    long[] PointIds = new long[Ids.Count];
                    Ids.Keys.CopyTo(PointIds, 0);
                    dest.AddReferenceToPoints(PointIds, true);
                }
            }
            finally
            {
                if(sendOperationEvents)
                { OnEndHeavyOperation(this, e); }
            }
        }

        public SurveyPointGroup CopyPointGroupTo(SurveyPointGroup src, SurveyProject dest)
        {
            return CopyPointGroupTo(src, dest, true);
        }
        /// <summary>
        /// An unnamed source group becomes a new unnamed group, unless the project already has an
        /// unnamed project-level group; in that case the destination's unclassified group is reused
        /// and only point references are added. A named group is copied and given "_1", "_2" and so
        /// on until its name is unique among the project's project-level groups. New groups are
        /// saved before references are added.
        /// </summary>
        internal SurveyPointGroup CopyPointGroupTo(SurveyPointGroup src, SurveyProject dest, System.Boolean updateUnclassified)
        {
            if ((src == null) || (dest == null))
            {
                return null;
            }

            SurveyPointGroup ret = null;
            bool isNewPointGroup = true;

            if (src.IsNull(SurveyDataAccess.OBJECT_NAME_COL_NAME))
            {
                if (IsUniquePointGroupNameInProject(null, dest.ObjectId))
                {
                    ret = NewPointGroup();
                    SurveyObjectUpdater.UpdateFromTo(
                                                                     src,
                                                                     ret);
                }
                else
                {
                    isNewPointGroup = false;
                    ret = dest.UnclassifiedPointGroup;
                }
            }
            else
            {
                ret = NewPointGroup();
                SurveyObjectUpdater.UpdateFromTo(
                                                                 src,
                                                                 ret);

                int seq = 1;
                string initName = ret.Name;
                while (!IsUniquePointGroupNameInProject(ret.Name, dest.ObjectId))
                {
                    ret.Name = initName + @"_" + seq.ToString(); // NOXLATE
                    seq++;
                }
            }
            // A reused group already belongs to the project, so it is not assigned, added or saved
            // again.
            if (isNewPointGroup)
            {
                dest.AssignNewPointGroup(ret);
                Add(ret);
                ret.Save();
            }

            Hashtable Ids = src.PointIds;
            if (Ids.Count != 0)
            {
                long[] PointIds = new long[Ids.Count];
                Ids.Keys.CopyTo(PointIds, 0);
                ret.AddReferenceToPoints(PointIds, updateUnclassified);
            }

            return ret;

        }

        public SurveyPointGroup CopyPointGroupTo(SurveyPointGroup src, Survey dest)
        {
            return CopyPointGroupTo(src, dest, true);
        }
        /// <summary>
        /// Same rules as the project version, but names are checked within the survey and an
        /// existing group is taken from the survey's unclassified group.
        /// </summary>
        internal SurveyPointGroup CopyPointGroupTo(SurveyPointGroup src, Survey dest, System.Boolean updateUnclassified)
        {
            if ((src == null) || (dest == null))
            {
                return null;
            }

            SurveyPointGroup ret = null;

            bool isNewPointGroup = true;

            if (src.IsNull(SurveyDataAccess.OBJECT_NAME_COL_NAME))
            {
                // The survey's id is checked against the survey's unnamed groups.
                if (IsUniquePointGroupNameInSurvey(null, dest.ObjectId))
                {
                    ret = NewPointGroup();
                    SurveyObjectUpdater.UpdateFromTo(
                                                                     src,
                                                                     ret);
                }
                else
                {
                    isNewPointGroup = false;
                    ret = dest.UnclassifiedPointGroup;
                }
            }
            else
            {
                ret = NewPointGroup();
                SurveyObjectUpdater.UpdateFromTo(
                                                                 src,
                                                                 ret);

                int seq = 1;
                string initName = ret.Name;
                while (!IsUniquePointGroupNameInSurvey(ret.Name, dest.ObjectId))
                {
                    ret.Name = initName + @"_" + seq.ToString(); // NOXLATE
                    seq++;
                }
            }
            if (isNewPointGroup)
            {
                dest.AssignNewPointGroup(ret);
                Add(ret);
                ret.Save();
            }

            Hashtable Ids = src.PointIds;
            if (Ids.Count != 0)
            {
                long[] PointIds = new long[Ids.Count];
                Ids.Keys.CopyTo(PointIds, 0);
                ret.AddReferenceToPoints(PointIds, updateUnclassified);
            }

            return ret;

        }

        public Survey CopySurveyTo(Survey src, SurveyProject dest)
        {
            return CopySurveyTo(src, dest, true);
        }
        /// <summary>
        /// Copies the survey with a name unique within the destination project, using the "_n"
        /// suffix. It then copies the coordinate system, units, every field note, the GPS antenna
        /// and receiver details, the instrument details and every point group. Each child is
        /// assigned to the new survey before it is added and saved.
        /// </summary>
        internal Survey CopySurveyTo(Survey src, SurveyProject dest, System.Boolean updateUnclassified)
        {
            if ((src == null) || (dest == null))
            {
                return null;
            }

            Survey ret = NewSurvey();
            SurveyObjectUpdater.UpdateFromTo(
                                                             src,
                                                             ret);

            int seq = 1;
            string initName = ret.Name;
            // IsUniqueSurveyName rejects an empty name, so an unnamed survey copy is always
            // renamed with a suffix.
            while (!IsUniqueSurveyName(ret.Name, dest.ObjectId))
            {
                ret.Name = initName + @"_" + seq.ToString(); // NOXLATE
                seq++;
            }
            dest.AssignNewSurvey(ret);
            Add(ret);
            ret.Save();

            SurveyCoordinateSystem cs = src.CoordinateSystem;
            if (cs != null)
            {
                SurveyCoordinateSystem newCS = NewCoordinateSystem();
                SurveyObjectUpdater.UpdateFromTo(
                                                                 cs,
                                                                 newCS);
                ret.AssignNewCoordinateSystem(newCS);
                Add(newCS);
                newCS.Save();
            }
            SurveyUnits uns = src.Units;
            if (uns != null)
            {
                SurveyUnits newUns = NewUnits();
                SurveyObjectUpdater.UpdateFromTo(
                                                                 uns,
                                                                 newUns);
                ret.AssignNewUnits(newUns);
                Add(newUns);
                newUns.Save();
            }

            SurveyFieldNoteCollection Notes = src.FieldNotes;
            foreach (SurveyFieldNote Note in Notes)
            {
                SurveyFieldNote newNote = NewFieldNote();
                SurveyObjectUpdater.UpdateFromTo(
                                                                 Note,
                                                                 newNote);

                ret.AssignNewFieldNote(newNote);
                Add(newNote);
                newNote.Save();
            }
            SurveyGPSAntennaDetails AntDet = src.GPSAntennaDetails;
            if (AntDet != null)
            {
                SurveyGPSAntennaDetails newAntDet = NewGPSAntennaDetails();
                SurveyObjectUpdater.UpdateFromTo(
                                                                 AntDet,
                                                                 newAntDet);

                ret.AssignNewGPSAntennaDetails(newAntDet);
                Add(newAntDet);
                newAntDet.Save();
            }
            SurveyGPSReceiverDetails RecDet = src.GPSReceiverDetails;
            if (RecDet != null)
            {
                SurveyGPSReceiverDetails newRecDet = NewGPSReceiverDetails();
                SurveyObjectUpdater.UpdateFromTo(
                                                                 RecDet,
                                                                 newRecDet);

                ret.AssignNewGPSReceiverDetails(newRecDet);
                Add(newRecDet);
                newRecDet.Save();
            }

            SurveyInstrumentDetails InsDet = src.InstrumentDetails;
            if (InsDet != null)
            {
                SurveyInstrumentDetails newInsDet = NewInstrumentDetails();
                SurveyObjectUpdater.UpdateFromTo(
                                                                 InsDet,
                                                                 newInsDet);

                ret.AssignNewInstrumentDetails(newInsDet);
                Add(newInsDet);
                newInsDet.Save();
            }
            SurveyPointGroupCollection PointGroups = src.PointGroups;
            foreach (SurveyPointGroup ptGroup in PointGroups)
            {
                CopyPointGroupTo(ptGroup, ret, updateUnclassified);
            }

            return ret;
        }
        #endregion

        #region SurveyEngineViewer and Support

        /// <summary>
        /// Zooms locally without a command, and does nothing when there is no layer.
        /// </summary>
        public void ZoomToLayer()
        {
            if (_MapLayer != null)
            {
                _MapLayer.ZoomToLayer();
            }
        }
        /// <summary>
        /// Queues the zoom command with the quoted fsd URI and the group id, or -1 when no group is
        /// given.
        /// </summary>
        public void ZoomTo(SurveyPointGroup pointGroup)
        {
            string cmdName = "_MAPSURVEYZOOMTOGROUP " + QuotedFeatureSourceURI; // NOXLATE
            if (pointGroup != null)
            {
                cmdName += (" " + pointGroup.ObjectId);
            }
            else
            {
                cmdName += " -1"; // NOXLATE
            }

            cmdName += "\n";

            Application.DocumentManager.MdiActiveDocument.SendStringToExecute(cmdName, true, false, false);
        }

        /// <summary>
        /// The final Y or N asks the command to include or leave out unclassified points. For
        /// project 4, the arguments end in 4 Y.
        /// </summary>
        public void ZoomTo(SurveyProject project, bool bUnclassified)
        {
            string cmdName = "_MAPSURVEYZOOMTOPROJECT " + QuotedFeatureSourceURI; // NOXLATE
            if (project != null)
            {
                cmdName += (" " + project.ObjectId);
            }
            else
            {
                cmdName += " -1"; // NOXLATE
            }
            cmdName += bUnclassified ? " Y" : " N"; // NOXLATE

            cmdName += "\n";

            Application.DocumentManager.MdiActiveDocument.SendStringToExecute(cmdName, true, false, false);
        }

        /// <summary>
        /// Same format as the project zoom, with the survey id.
        /// </summary>
        public void ZoomTo(Survey survey, bool bUnclassified)
        {
            string cmdName = "_MAPSURVEYZOOMTOSURVEY " + QuotedFeatureSourceURI; // NOXLATE
            if (survey != null)
            {
                cmdName += (" " + survey.ObjectId);
            }
            else
            {
                cmdName += " -1"; // NOXLATE
            }
            cmdName += bUnclassified ? " Y" : " N"; // NOXLATE

            cmdName += "\n";

            Application.DocumentManager.MdiActiveDocument.SendStringToExecute(cmdName, true, false, false);
        }
        /// <summary>
        /// A plain flag that defaults to true. PointVisible and the layer-visibility handler read
        /// it; setting it queues no command.
        /// </summary>
        public bool UngroupedVisible
        {
            get
            {
                return _ungroupedVisible;
            }
            set
            {
                _ungroupedVisible = value;
            }
        }
        public bool LayerVisible
        {
            get
            {
                return _MapLayer != null && _MapLayer.Visible;
            }
        }

        /// <summary>
        /// A point in no group follows the ungrouped flag. A grouped point is visible when at least
        /// one of its groups is visible; the groups are reached through the point's PointGroupList
        /// rows and their parent group rows.
        /// </summary>
        internal bool PointVisible(SurveyPoint pnt)
        {
            DataRow[] parentPointGroups = pnt.Data.GetChildRows(POINT_TO_LIST_REL);
            if (parentPointGroups.Length == 0)
            {
                return _ungroupedVisible;
            }

            foreach (DataRow gl in parentPointGroups)
            {
                DataRow parentRow = gl.GetParentRow(POINTGROUP_TO_LIST_REL);
                SurveyDB.PointGroupRow ptGroup = parentRow as SurveyDB.PointGroupRow;
                if (ptGroup != null &&
                    ptGroup.Visible)
                {
                    return true;
                }
            }

            return false;
        }
        /// <summary>
        /// A whole-layer request is sent as type None with id -1.
        /// </summary>
        public void SetVisibility(bool visible)
        {
            SetVisibility(-1, SurveyEngineObjectType.None, visible);
        }

        public void SetVisibility(Survey survey, bool visible)
        {
            SetVisibility(survey.ObjectId, SurveyEngineObjectType.Survey, visible);
        }

        public void SetVisibility(SurveyPointGroup pointGroup, bool visible)
        {
            SetVisibility(pointGroup.ObjectId, SurveyEngineObjectType.PointGroup, visible);
        }

        public void SetVisibility(SurveyProject project, bool visible)
        {
            SetVisibility(project.ObjectId, SurveyEngineObjectType.Project, visible);
        }

        public void SetVisibility(long objectId, SurveyEngineObjectType type, bool visible)
        {
            // The enum name is the type token sent in the command, such as PointGroup.
            SetVisibility(objectId, type.ToString(), visible);
        }

        /// <summary>
        /// Does nothing without a layer. It queues an optional check-in followed by the
        /// set-visibility command: quoted fsd URI, type, id, and 1 or 0. For group 12 being shown,
        /// the arguments end in PointGroup 12 1. The next layer-visibility event is suppressed.
        /// </summary>
        public void SetVisibility(long objectId, string typeAsString, bool visible)
        {
            if (_MapLayer == null)
            {
                return;
            }

            StringBuilder cmd = new StringBuilder();
            if (EditableFeaturesCount > 0)
            {
                cmd.Append(BuildMapCheckInCmdString());
            }
            cmd.Append("_MAPSURVEYSETVISIBLITY "); // NOXLATE
            cmd.Append(QuotedFeatureSourceURI);
            cmd.Append(" ");
            cmd.Append(typeAsString);
            cmd.Append(" ");
            cmd.Append(objectId);

            if (visible)
            {
                cmd.Append(" 1\n"); // NOXLATE
            }
            else
            {
                cmd.Append(" 0\n"); // NOXLATE
            }
            SetExtendedProperty("ProcessVisibilityEvent", false);
            Application.DocumentManager.MdiActiveDocument.SendStringToExecute(cmd.ToString(), true, false, false);
        }

        /// <summary>
        /// The ids are stored under the DeletedPoints property for the queued command to read. The
        /// command and the quoted fsd URI go first, with the check-in string after them; no layer
        /// is required.
        /// </summary>
        public void DeletePoints(long[] objectIds)
        {
            List<long> ids = new List<long>();
            ids.AddRange(objectIds);
            SetExtendedProperty("DeletedPoints", ids);

            StringBuilder cmd = new StringBuilder();

            cmd.Append("_MAPSURVEYDELETEPOINTS");
            cmd.Append("\n");
            cmd.Append(QuotedFeatureSourceURI);
            cmd.Append("\n");
            cmd.Append(BuildMapCheckInCmdString());

            Application.DocumentManager.MdiActiveDocument.SendStringToExecute(cmd.ToString(), true, false, false);
        }

        /// <summary>
        /// Same format as SetVisibility without type, id or state. It also suppresses the next
        /// layer-visibility event.
        /// </summary>
        public void RefreshVisibility()
        {
            if (_MapLayer == null)
            {
                return;
            }

            StringBuilder cmd = new StringBuilder();
            if (EditableFeaturesCount > 0)
            {
                cmd.Append(BuildMapCheckInCmdString());
            }
            cmd.Append("_MAPSURVEYREFRESHVISIBLITY "); // NOXLATE
            cmd.Append(QuotedFeatureSourceURI);
            cmd.Append("\n");
            SetExtendedProperty("ProcessVisibilityEvent", false);
            Application.DocumentManager.MdiActiveDocument.SendStringToExecute(cmd.ToString(), true, false, false);
        }

        #endregion SurveyEngineViewer

        #region Utils
        /// <summary>
        /// Per-engine named values, such as ProcessVisibilityEvent, ZoomToLayerEnabled and
        /// DeletedPoints. Setting a name again overwrites it.
        /// </summary>
        public void SetExtendedProperty(string name, object value)
        {
            if (_extendedProperties == null)
            {
                _extendedProperties = new Hashtable();
            }
            _extendedProperties[name] = value;
        }

        /// <summary>
        /// Returns null both for a missing name and for a name stored with null, so the two cannot
        /// be told apart.
        /// </summary>
        public object GetExtendedProperty(string name)
        {
            if (_extendedProperties == null)
            {
                return null;
            }

            if (_extendedProperties.Contains(name))
            {
                return _extendedProperties[name];
            }
            return null;
        }

        /// <summary>
        /// Stores a value for the drawing that owns the working database, creating that drawing's
        /// bag on first use.
        /// </summary>
        public static void SetExtendedDocumentProperty(string name, object value)
        {
            int hcode = QuadatorActiveDocument.GetHashCode();
            Hashtable sessionProps = _extendedDocumentProperties[hcode] as Hashtable;
            if (sessionProps == null)
            {
                sessionProps = new Hashtable();
                _extendedDocumentProperties[hcode] = sessionProps;
            }
            sessionProps[name] = value;
        }

        /// <summary>
        /// Null when the drawing has no bag yet or the name is not set.
        /// </summary>
        public static object GetExtendedDocumentProperty(string name)
        {
            int hcode = QuadatorActiveDocument.GetHashCode();
            Hashtable sessionProps = _extendedDocumentProperties[hcode] as Hashtable;
            if (sessionProps != null)
            {
                return sessionProps[name];
            }
            return null;
        }

        /// <summary>
        /// Doubles single quotes for use inside a DataTable.Select string literal, so O'Neil
        /// becomes O''Neil. Null passes through, and concatenating it gives an empty literal.
        /// </summary>
        private static string EscapeFilterValue(string value)
        {
            if (value == null)
            {
                return null;
            }
            return value.Replace("'", "''");
        }
        #endregion

        #region Survey

        public Survey NewSurvey()
        {
            SurveyDB.SurveyRow row = _surveyDb.Survey.NewSurveyRow();
            return new Survey(row);
        }

        public void Add(Survey survey)
        {
            _surveyDb.Survey.Rows.Add(survey.Data);
        }

        /// <summary>
        /// Between heavy-operation events, this removes the survey's points, deletes each of its
        /// groups (each with its own nested events), then marks the survey row deleted and saves
        /// it. A null survey or a survey without a row raises only the events.
        /// </summary>
        public void Delete(Survey survey)
        {
            HeavyOperationEventArgs e = null;
            try
            {
                e = new HeavyOperationEventArgs(HeavyOperationType.DeleteSurvey);
                OnStartHeavyOperation(this, e);

                if ((null != survey) &&
                    (null != survey.Data))
                {
                    survey.RemoveAllPoints();
                    foreach (SurveyPointGroup grp in survey.PointGroups)
                    {
                        if (null != grp)
                        {
                            Delete(grp);
                        }
                    }
                    survey.Data.Delete();
                    survey.Save();
                }
            }
            finally
            {
                OnEndHeavyOperation(this, e);
            }
        }

        /// <summary>
        /// Returns the first survey row with this ObjectId, or null. The other lookups by id below
        /// work the same way on their own tables.
        /// </summary>
        public Survey Survey(long objectId)
        {
            string filterExpression = SurveyDataAccess.OBJECT_ID_COL_NAME + "=" + String.Format("{0:d}", objectId);
            DataRow[] retRows = _surveyDb.Survey.Select(filterExpression);
            if (retRows.GetLength(0) > 0)
            {
                return new Survey((SurveyDB.SurveyRow)retRows[0]);
            }
            return null;
        }

        /// <summary>
        /// Builds new wrappers over the table's current rows, in table order. The other collection
        /// properties below do the same for their tables.
        /// </summary>
        public SurveyCollection Surveys
        {
            get
            {
                SurveyCollection retCollection = new SurveyCollection();
                foreach (DataRow dr in _surveyDb.Survey.Rows)
                {
                    retCollection.Add(new Survey((SurveyDB.SurveyRow)dr));
                }
                return retCollection;
            }
        }

        #endregion Survey

        #region PointGroup

        public SurveyPointGroup NewPointGroup()
        {
            SurveyDB.PointGroupRow row = _surveyDb.PointGroup.NewPointGroupRow();
            return new SurveyPointGroup(row);
        }

        public void Add(SurveyPointGroup ptGroup)
        {
            _surveyDb.PointGroup.Rows.Add(ptGroup.Data);
        }

        /// <summary>
        /// Removes the group's points, marks the row deleted and saves it, between heavy-operation
        /// events.
        /// </summary>
        public void Delete(SurveyPointGroup ptGroup)
        {
            HeavyOperationEventArgs e = null;
            try
            {
                e = new HeavyOperationEventArgs(HeavyOperationType.DeletePointGroup);
                OnStartHeavyOperation(this, e);

                if ((null != ptGroup) &&
                    (null != ptGroup.Data))
                {
                    ptGroup.RemoveAllPoints();
                    ptGroup.Data.Delete();
                    ptGroup.Save();
                }
            }
            finally
            {
                OnEndHeavyOperation(this, e);
            }
        }
        /// <summary>
        /// Removes the points from the group but keeps the group row.
        /// </summary>
        public void RemoveAllPoints(SurveyPointGroup ptGroup)
        {
            HeavyOperationEventArgs e = null;
            try
            {
                e = new HeavyOperationEventArgs(HeavyOperationType.RemoveAllPointGroupPoints);
                OnStartHeavyOperation(this, e);

                if ((null != ptGroup) &&
                    (null != ptGroup.Data))
                {
                    ptGroup.RemoveAllPoints();
                }
            }
            finally
            {
                OnEndHeavyOperation(this, e);
            }
        }

        public SurveyPointGroup PointGroup(long objectId)
        {
            string filterExpression = SurveyDataAccess.OBJECT_ID_COL_NAME + "=" + String.Format("{0:d}", objectId);
            DataRow[] retRows = _surveyDb.PointGroup.Select(filterExpression);
            if (retRows.GetLength(0) > 0)
            {
                return new SurveyPointGroup((SurveyDB.PointGroupRow)retRows[0]);
            }
            return null;
        }
        public SurveyPointGroupCollection PointGroups
        {
            get
            {
                SurveyPointGroupCollection retCollection = new SurveyPointGroupCollection();
                foreach (DataRow dr in _surveyDb.PointGroup.Rows)
                {
                    retCollection.Add(new SurveyPointGroup((SurveyDB.PointGroupRow)dr));
                }
                return retCollection;
            }
        }
        #endregion PointGroup

        #region Points
        public SurveyPoint NewPoint()
        {
            SurveyDB.SurveyPointRow row = _surveyDb.SurveyPoint.NewSurveyPointRow();
            return new SurveyPoint(row);
        }

        public void Add(SurveyPoint pt)
        {
            _surveyDb.SurveyPoint.Rows.Add(pt.Data);
        }

        /// <summary>
        /// Does nothing, and raises no events, when the dataset has no update manager. For each id
        /// it deletes the point's PointGroupList rows and then the point row, saving every row as
        /// soon as it is deleted. Ids with no loaded row are skipped.
        /// </summary>
        public void DeletePointList(List<long> objectIds)
        {
            SurveyUpdateManager updMgr = _surveyDb.ExtendedProperties[SurveyDataAccess.DS_KEY_NAME] as SurveyUpdateManager;
            if (updMgr != null)
            {
                HeavyOperationEventArgs e = null;
                try
                {
                    e = new HeavyOperationEventArgs(HeavyOperationType.DeletePointList);
                    OnStartHeavyOperation(this, e);

                    DataTable groupListTable = _surveyDb.Tables[SurveyPointGroup.POINTGROUPLIST_NAME];
                    DataTable surveyPointTable = _surveyDb.SurveyPoint;

                    foreach (long ptId in objectIds)
                    {
                        string filterStr = SurveyDataAccess.OBJECT_ID_COL_NAME + "=" + String.Format("{0:d}", ptId);

                        DataRow[] surveyPntRows = surveyPointTable.Select(filterStr);

                        foreach (DataRow pntRow in surveyPntRows)
                        {
                            DataRow[] ptGrpListRows = pntRow.GetChildRows(POINT_TO_LIST_REL);
                            foreach (DataRow relRow in ptGrpListRows)
                            {
                                relRow.Delete();
                                updMgr.SaveRow(relRow);
                            }
                            pntRow.Delete();
                            updMgr.SaveRow(pntRow);
                        }
                    }
                }
                finally
                {
                    OnEndHeavyOperation(this, e);
                }
            }
        }
        /// <summary>
        /// Matches the exact name and project id. A quote in the name is escaped, so it cannot end
        /// the filter literal.
        /// </summary>
        public SurveyPoint Point(string pointName, long projectId)
        {
            string filterExpression = SurveyDataAccess.OBJECT_NAME_COL_NAME + @"='" + EscapeFilterValue(pointName) + @"' AND " +
                                        SurveyDataAccess.PROJECT_ID_COL_NAME + @"=" + projectId.ToString();
            DataRow[] retRows = _surveyDb.SurveyPoint.Select(filterExpression);
            if (retRows.GetLength(0) > 0)
            {
                return new SurveyPoint((SurveyDB.SurveyPointRow)retRows[0]);
            }
            return null;
        }

        /// <summary>
        /// Reads the row from the store into the point table first, so the lookup finds a point
        /// that was not loaded yet.
        /// </summary>
        internal SurveyPoint EnforceLoadPoint(long objectId)
        {
            DataTable tbl = _surveyDb.SurveyPoint;
            _dataAccess.LoadObject(tbl, objectId);
            return Point(objectId);
        }
        public SurveyPoint Point(long objectId)
        {
            string filterExpression = SurveyDataAccess.OBJECT_ID_COL_NAME + "=" + String.Format("{0:d}", objectId);
            DataRow[] retRows = _surveyDb.SurveyPoint.Select(filterExpression);
            if (retRows.GetLength(0) > 0)
            {
                return new SurveyPoint((SurveyDB.SurveyPointRow)retRows[0]);
            }
            return null;
        }
        /// <summary>
        /// Counts the rows held in the local point table, not the features in the store.
        /// </summary>
        public long NumberOfPoints
        {
            get
            {
                return _surveyDb.SurveyPoint.Rows.Count;
            }
        }
        public SurveyPointCollection Points
        {
            get
            {
                SurveyPointCollection retCollection = new SurveyPointCollection();
                foreach (DataRow dr in _surveyDb.SurveyPoint.Rows)
                {
                    retCollection.Add(new SurveyPoint((SurveyDB.SurveyPointRow)dr));
                }
                return retCollection;
            }
        }
        #endregion Points


        #region Project
        public SurveyProject NewProject()
        {
            SurveyDB.ProjectRow row = _surveyDb.Project.NewProjectRow();
            return new SurveyProject(row);
        }

        public void Add(SurveyProject pt)
        {
            _surveyDb.Project.Rows.Add(pt.Data);
        }

        /// <summary>
        /// Between heavy-operation events, this removes the project's points, deletes its groups
        /// and then its surveys (each with nested events), and finally deletes and saves the
        /// project row.
        /// </summary>
        public void Delete(SurveyProject project)
        {
            HeavyOperationEventArgs e = null;
            try
            {
                e = new HeavyOperationEventArgs(HeavyOperationType.DeleteProject);
                OnStartHeavyOperation(this, e);

                if ((null != project) &&
                    (null != project.Data))
                {
                    project.RemoveAllPoints();
                    foreach (SurveyPointGroup grp in project.PointGroups)
                    {
                        if (null != grp)
                        {
                            Delete(grp);
                        }
                    }
                    foreach (Survey srv in project.Surveys)
                    {
                        if (null != srv)
                        {
                            Delete(srv);
                        }
                    }
                    project.Data.Delete();
                    project.Save();
                }
            }
            finally
            {
                OnEndHeavyOperation(this, e);
            }
        }

        public SurveyProject Project(long objectId)
        {
            string filterExpression = SurveyDataAccess.OBJECT_ID_COL_NAME + "=" + String.Format("{0:d}", objectId);
            DataRow[] retRows = _surveyDb.Project.Select(filterExpression);
            if (retRows.GetLength(0) > 0)
            {
                return new SurveyProject((SurveyDB.ProjectRow)retRows[0]);
            }
            return null;
        }
        public SurveyProjectCollection ProjectList
        {
            get
            {
                SurveyProjectCollection retCollection = new SurveyProjectCollection();
                foreach (DataRow dr in _surveyDb.Project.Rows)
                {
                    retCollection.Add(new SurveyProject((SurveyDB.ProjectRow)dr));
                }
                return retCollection;
            }
        }

        /// <summary>
        /// Matches name and project id and returns the first hit.
        /// </summary>
        public Survey Survey(string name, long projectId)
        {
            string filterExpression = SurveyDataAccess.OBJECT_NAME_COL_NAME + @"='" + EscapeFilterValue(name) + @"' AND " +
                                        SurveyDataAccess.PROJECT_ID_COL_NAME + @"=" + projectId.ToString();
            DataRow[] retRows = _surveyDb.Survey.Select(filterExpression);
            if (retRows.GetLength(0) > 0)
            {
                return new Survey((SurveyDB.SurveyRow)retRows[0]);
            }
            return null;
        }

        /// <summary>
        /// Project names are matched across the whole table and the first hit is returned.
        /// </summary>
        public SurveyProject Project(string name)
        {
            string filterExpression = SurveyDataAccess.OBJECT_NAME_COL_NAME + @"='" + EscapeFilterValue(name) + @"'";
            DataRow[] retRows = _surveyDb.Project.Select(filterExpression);
            if (retRows.GetLength(0) > 0)
            {
                return new SurveyProject((SurveyDB.ProjectRow)retRows[0]);
            }
            return null;
        }



        /// <summary>
        /// Finds only project-level groups. IsNull(SurveyId, -1)=-1 accepts a null survey id, and
        /// also a stored -1.
        /// </summary>
        public SurveyPointGroup PointGroup(string name, long projectId)
        {
            string filterExpression = String.Format(@"{0} = '{1}' AND {2} = {3:d} AND IsNull({4}, -1)=-1",
                                                    SurveyDataAccess.OBJECT_NAME_COL_NAME, EscapeFilterValue(name), SurveyDataAccess.PROJECT_ID_COL_NAME, projectId, SurveyDataAccess.SURVEY_ID_COL_NAME);
            DataRow[] retRows = _surveyDb.PointGroup.Select(filterExpression);
            if (retRows.GetLength(0) > 0)
            {
                return new SurveyPointGroup((SurveyDB.PointGroupRow)retRows[0]);
            }
            return null;
        }

        /// <summary>
        /// Finds a group that belongs to the given survey within the given project.
        /// </summary>
        public SurveyPointGroup PointGroup(string name, long projectId, long surveyId)
        {
            string filterExpression = String.Format(@"{0} = '{1}' AND {2} = {3:d} AND {4} = {5:d}",
                                                    SurveyDataAccess.OBJECT_NAME_COL_NAME, EscapeFilterValue(name), SurveyDataAccess.PROJECT_ID_COL_NAME, projectId, SurveyDataAccess.SURVEY_ID_COL_NAME, surveyId);
            DataRow[] retRows = _surveyDb.PointGroup.Select(filterExpression);
            if (retRows.GetLength(0) > 0)
            {
                return new SurveyPointGroup((SurveyDB.PointGroupRow)retRows[0]);
            }
            return null;
        }
        #endregion Project

        #region SurveyApplication

        public SurveyApplication NewSurveyApplication()
        {
            SurveyDB.ApplicationRow row = _surveyDb.Application.NewApplicationRow();
            return new SurveyApplication(row);
        }

        public void Add(SurveyApplication pt)
        {
            _surveyDb.Application.Rows.Add(pt.Data);
        }

        /// <summary>
        /// The second argument is compared with the ProjectId column. The lookups by name with a
        /// landXmlId argument below do the same.
        /// </summary>
        public SurveyApplication SurveyApplication(string appName, long landXmlId)
        {
            string filterExpression = SurveyDataAccess.OBJECT_NAME_COL_NAME + @"='" + EscapeFilterValue(appName) + @"' AND " +
                                        SurveyDataAccess.PROJECT_ID_COL_NAME + @"=" + landXmlId.ToString();
            DataRow[] retRows = _surveyDb.Application.Select(filterExpression);
            if (retRows.GetLength(0) > 0)
            {
                return new SurveyApplication((SurveyDB.ApplicationRow)retRows[0]);
            }
            return null;
        }

        public SurveyApplication SurveyApplication(long objectId)
        {
            string filterExpression = SurveyDataAccess.OBJECT_ID_COL_NAME + "=" + String.Format("{0:d}", objectId);
            DataRow[] retRows = _surveyDb.Application.Select(filterExpression);
            if (retRows.GetLength(0) > 0)
            {
                return new SurveyApplication((SurveyDB.ApplicationRow)retRows[0]);
            }
            return null;
        }
        public SurveyApplicationCollection SurveyApplications
        {
            get
            {
                SurveyApplicationCollection retCollection = new SurveyApplicationCollection();
                foreach (DataRow dr in _surveyDb.Application.Rows)
                {
                    retCollection.Add(new SurveyApplication((SurveyDB.ApplicationRow)dr));
                }
                return retCollection;
            }
        }
        #endregion SurveyApplication

        #region SurveyCoordinateSystem

        public SurveyCoordinateSystem NewCoordinateSystem()
        {
            SurveyDB.CoordinateSystemRow row = _surveyDb.CoordinateSystem.NewCoordinateSystemRow();
            return new SurveyCoordinateSystem(row);
        }

        public void Add(SurveyCoordinateSystem pt)
        {
            _surveyDb.CoordinateSystem.Rows.Add(pt.Data);
        }

        public SurveyCoordinateSystem CoordinateSystem(string csName, long landXmlId)
        {
            string filterExpression = SurveyDataAccess.OBJECT_NAME_COL_NAME + @"='" + EscapeFilterValue(csName) + @"' AND " +
                                        SurveyDataAccess.PROJECT_ID_COL_NAME + @"=" + landXmlId.ToString();
            DataRow[] retRows = _surveyDb.CoordinateSystem.Select(filterExpression);
            if (retRows.GetLength(0) > 0)
            {
                return new SurveyCoordinateSystem((SurveyDB.CoordinateSystemRow)retRows[0]);
            }
            return null;
        }

        public SurveyCoordinateSystem CoordinateSystem(long objectId)
        {
            string filterExpression = SurveyDataAccess.OBJECT_ID_COL_NAME + "=" + String.Format("{0:d}", objectId);
            DataRow[] retRows = _surveyDb.CoordinateSystem.Select(filterExpression);
            if (retRows.GetLength(0) > 0)
            {
                return new SurveyCoordinateSystem((SurveyDB.CoordinateSystemRow)retRows[0]);
            }
            return null;
        }
        public SurveyCoordinateSystemCollection CoordinateSystems
        {
            get
            {
                SurveyCoordinateSystemCollection retCollection = new SurveyCoordinateSystemCollection();
                foreach (DataRow dr in _surveyDb.CoordinateSystem.Rows)
                {
                    retCollection.Add(new SurveyCoordinateSystem((SurveyDB.CoordinateSystemRow)dr));
                }
                return retCollection;
            }
        }
        #endregion SurveyCoordinateSystem

        #region SurveyFieldNote

        public SurveyFieldNote NewFieldNote()
        {
            SurveyDB.FieldNoteRow row = _surveyDb.FieldNote.NewFieldNoteRow();
            return new SurveyFieldNote(row);
        }

        public void Add(SurveyFieldNote pt)
        {
            _surveyDb.FieldNote.Rows.Add(pt.Data);
        }

        public SurveyFieldNote FieldNote(string noteName, long landXmlId)
        {
            string filterExpression = SurveyDataAccess.OBJECT_NAME_COL_NAME + @"='" + EscapeFilterValue(noteName) + @"' AND " +
                                        SurveyDataAccess.PROJECT_ID_COL_NAME + @"=" + landXmlId.ToString();
            DataRow[] retRows = _surveyDb.FieldNote.Select(filterExpression);
            if (retRows.GetLength(0) > 0)
            {
                return new SurveyFieldNote((SurveyDB.FieldNoteRow)retRows[0]);
            }
            return null;
        }

        public SurveyFieldNote FieldNote(long objectId)
        {
            string filterExpression = SurveyDataAccess.OBJECT_ID_COL_NAME + "=" + String.Format("{0:d}", objectId);
            DataRow[] retRows = _surveyDb.FieldNote.Select(filterExpression);
            if (retRows.GetLength(0) > 0)
            {
                return new SurveyFieldNote((SurveyDB.FieldNoteRow)retRows[0]);
            }
            return null;
        }
        public SurveyFieldNoteCollection FieldNotes
        {
            get
            {
                SurveyFieldNoteCollection retCollection = new SurveyFieldNoteCollection();
                foreach (DataRow dr in _surveyDb.FieldNote.Rows)
                {
                    retCollection.Add(new SurveyFieldNote((SurveyDB.FieldNoteRow)dr));
                }
                return retCollection;
            }
        }
        #endregion SurveyFieldNote

        #region GPSAntennaDetails

        public SurveyGPSAntennaDetails NewGPSAntennaDetails()
        {
            SurveyDB.GPSAntennaDetailsRow row = _surveyDb.GPSAntennaDetails.NewGPSAntennaDetailsRow();
            return new SurveyGPSAntennaDetails(row);
        }

        public void Add(SurveyGPSAntennaDetails pt)
        {
            _surveyDb.GPSAntennaDetails.Rows.Add(pt.Data);
        }

        public SurveyGPSAntennaDetails GPSAntennaDetails(string gpsName, long landXmlId)
        {
            string filterExpression = SurveyDataAccess.OBJECT_NAME_COL_NAME + @"='" + EscapeFilterValue(gpsName) + @"' AND " +
                                        SurveyDataAccess.PROJECT_ID_COL_NAME + @"=" + landXmlId.ToString();
            DataRow[] retRows = _surveyDb.GPSAntennaDetails.Select(filterExpression);
            if (retRows.GetLength(0) > 0)
            {
                return new SurveyGPSAntennaDetails((SurveyDB.GPSAntennaDetailsRow)retRows[0]);
            }
            return null;
        }

        public SurveyGPSAntennaDetails GPSAntennaDetails(long objectId)
        {
            string filterExpression = SurveyDataAccess.OBJECT_ID_COL_NAME + "=" + String.Format("{0:d}", objectId);
            DataRow[] retRows = _surveyDb.GPSAntennaDetails.Select(filterExpression);
            if (retRows.GetLength(0) > 0)
            {
                return new SurveyGPSAntennaDetails((SurveyDB.GPSAntennaDetailsRow)retRows[0]);
            }
            return null;
        }
        public SurveyGPSAntennaDetailsCollection GPSAntennaDetailss
        {
            get
            {
                SurveyGPSAntennaDetailsCollection retCollection = new SurveyGPSAntennaDetailsCollection();
                foreach (DataRow dr in _surveyDb.GPSAntennaDetails.Rows)
                {
                    retCollection.Add(new SurveyGPSAntennaDetails((SurveyDB.GPSAntennaDetailsRow)dr));
                }
                return retCollection;
            }
        }
        #endregion GPSAntennaDetails

        #region GPSReceiverDetails

        public SurveyGPSReceiverDetails NewGPSReceiverDetails()
        {
            SurveyDB.GPSReceiverDetailsRow row = _surveyDb.GPSReceiverDetails.NewGPSReceiverDetailsRow();
            return new SurveyGPSReceiverDetails(row);
        }

        public void Add(SurveyGPSReceiverDetails pt)
        {
            _surveyDb.GPSReceiverDetails.Rows.Add(pt.Data);
        }

        public SurveyGPSReceiverDetails GPSReceiverDetails(string gpsName, long landXmlId)
        {
            string filterExpression = SurveyDataAccess.OBJECT_NAME_COL_NAME + @"='" + EscapeFilterValue(gpsName) + @"' AND " +
                                        SurveyDataAccess.PROJECT_ID_COL_NAME + @"=" + landXmlId.ToString();
            DataRow[] retRows = _surveyDb.GPSReceiverDetails.Select(filterExpression);
            if (retRows.GetLength(0) > 0)
            {
                return new SurveyGPSReceiverDetails((SurveyDB.GPSReceiverDetailsRow)retRows[0]);
            }
            return null;
        }

        public SurveyGPSReceiverDetails GPSReceiverDetails(long objectId)
        {
            string filterExpression = SurveyDataAccess.OBJECT_ID_COL_NAME + "=" + String.Format("{0:d}", objectId);
            DataRow[] retRows = _surveyDb.GPSReceiverDetails.Select(filterExpression);
            if (retRows.GetLength(0) > 0)
            {
                return new SurveyGPSReceiverDetails((SurveyDB.GPSReceiverDetailsRow)retRows[0]);
            }
            return null;
        }
        public SurveyGPSReceiverDetailsCollection GPSReceiverDetailss
        {
            get
            {
                SurveyGPSReceiverDetailsCollection retCollection = new SurveyGPSReceiverDetailsCollection();
                foreach (DataRow dr in _surveyDb.GPSReceiverDetails.Rows)
                {
                    retCollection.Add(new SurveyGPSReceiverDetails((SurveyDB.GPSReceiverDetailsRow)dr));
                }
                return retCollection;
            }
        }
        #endregion GPSReceiverDetails

        #region InstrumentDetails

        public SurveyInstrumentDetails NewInstrumentDetails()
        {
            SurveyDB.InstrumentDetailsRow row = _surveyDb.InstrumentDetails.NewInstrumentDetailsRow();
            return new SurveyInstrumentDetails(row);
        }

        public void Add(SurveyInstrumentDetails pt)
        {
            _surveyDb.InstrumentDetails.Rows.Add(pt.Data);
        }

        public SurveyInstrumentDetails InstrumentDetails(string instName, long landXmlId)
        {
            string filterExpression = SurveyDataAccess.OBJECT_NAME_COL_NAME + @"='" + EscapeFilterValue(instName) + @"' AND " +
                                        SurveyDataAccess.PROJECT_ID_COL_NAME + @"=" + landXmlId.ToString();
            DataRow[] retRows = _surveyDb.InstrumentDetails.Select(filterExpression);
            if (retRows.GetLength(0) > 0)
            {
                return new SurveyInstrumentDetails((SurveyDB.InstrumentDetailsRow)retRows[0]);
            }
            return null;
        }

        public SurveyInstrumentDetails InstrumentDetails(long objectId)
        {
            string filterExpression = SurveyDataAccess.OBJECT_ID_COL_NAME + "=" + String.Format("{0:d}", objectId);
            DataRow[] retRows = _surveyDb.InstrumentDetails.Select(filterExpression);
            if (retRows.GetLength(0) > 0)
            {
                return new SurveyInstrumentDetails((SurveyDB.InstrumentDetailsRow)retRows[0]);
            }
            return null;
        }
        public SurveyInstrumentDetailsCollection InstrumentDetailss
        {
            get
            {
                SurveyInstrumentDetailsCollection retCollection = new SurveyInstrumentDetailsCollection();
                foreach (DataRow dr in _surveyDb.InstrumentDetails.Rows)
                {
                    retCollection.Add(new SurveyInstrumentDetails((SurveyDB.InstrumentDetailsRow)dr));
                }
                return retCollection;
            }
        }
        #endregion InstrumentDetails

        #region Units

        public SurveyUnits NewUnits()
        {
            SurveyDB.UnitsRow row = _surveyDb.Units.NewUnitsRow();
            return new SurveyUnits(row);
        }

        public void Add(SurveyUnits pt)
        {
            _surveyDb.Units.Rows.Add(pt.Data);
        }

        /// <summary>
        /// Unlike the other lookups by name, this returns a row only when exactly one matches; two
        /// matching rows give null.
        /// </summary>
        public SurveyUnits Units(string unitName, long landXmlId)
        {
            string filterExpression = SurveyDataAccess.OBJECT_NAME_COL_NAME + @"='" + EscapeFilterValue(unitName) + @"' AND " +
                                        SurveyDataAccess.PROJECT_ID_COL_NAME + @"=" + landXmlId.ToString();
            DataRow[] retRows = _surveyDb.Units.Select(filterExpression);
            if (retRows.GetLength(0) == 1)
            {
                return new SurveyUnits((SurveyDB.UnitsRow)retRows[0]);
            }
            return null;
        }

        public SurveyUnits Units(long objectId)
        {
            string filterExpression = SurveyDataAccess.OBJECT_ID_COL_NAME + "=" + String.Format("{0:d}", objectId);
            DataRow[] retRows = _surveyDb.Units.Select(filterExpression);
            if (retRows.GetLength(0) > 0)
            {
                return new SurveyUnits((SurveyDB.UnitsRow)retRows[0]);
            }
            return null;
        }
        public SurveyUnitsCollection Unitss
        {
            get
            {
                SurveyUnitsCollection retCollection = new SurveyUnitsCollection();
                foreach (DataRow dr in _surveyDb.Units.Rows)
                {
                    retCollection.Add(new SurveyUnits((SurveyDB.UnitsRow)dr));
                }
                return retCollection;
            }
        }
        #endregion Units

        #region Unique Tests.

        /// <summary>
        /// A null or empty name counts as not unique. The copy routines therefore always add a
        /// suffix to unnamed projects.
        /// </summary>
        public bool IsUniqueProjectName(string name)
        {
            if ((name == null) || (name.Length == 0))
            {
                return false;
            }

            string filterExpression = SurveyDataAccess.OBJECT_NAME_COL_NAME + @"='" + EscapeFilterValue(name) + @"'";
            DataRow[] retRows = _surveyDb.Project.Select(filterExpression);
            return retRows.Length == 0;
        }

        /// <summary>
        /// An unnamed or null project counts as unique. Otherwise the name must be unused, or be
        /// used only by this project's own row; two or more matches give false.
        /// </summary>
        public bool IsUniqueProjectName(SurveyProject project)
        {
            if ((project == null) || (project.IsNull(SurveyDataAccess.OBJECT_NAME_COL_NAME)))
            {
                return true;
            }

            string filterExpression = SurveyDataAccess.OBJECT_NAME_COL_NAME + @"='" + EscapeFilterValue(project.Name) + @"'";
            DataRow[] retRows = _surveyDb.Project.Select(filterExpression);
            if (retRows.Length == 0)
            {
                return true;
            }

            if (retRows.Length != 1)
            {
                return false;
            }

            return project.Data.Equals(retRows[0]);
        }

        /// <summary>
        /// With no name, it asks whether the project already has an unnamed project-level group
        /// (null or empty name, no survey id). With a name, it asks whether a project-level group
        /// already uses it. For project 5 holding one unnamed project-level group, (null, 5)
        /// returns false.
        /// </summary>
        public bool IsUniquePointGroupNameInProject(string name, long projectId)
        {

            if ((name == null) || (name.Length == 0))
            {
                string filterExpression = String.Format(@"IsNull({0}, '')='' AND {1}={2:d} AND IsNull({3}, -1)=-1",
                                                        SurveyDataAccess.OBJECT_NAME_COL_NAME,
                                                        SurveyDataAccess.PROJECT_ID_COL_NAME, projectId, SurveyDataAccess.SURVEY_ID_COL_NAME);
                DataRow[] retRows = _surveyDb.PointGroup.Select(filterExpression);
                return retRows.Length == 0;
            }

            string filterExpression1 = @"{0}='{1}' AND {2}={3:d} AND IsNull({4}, -1)=-1";
            string filterExpressionCal = String.Format(filterExpression1,
                                                        SurveyDataAccess.OBJECT_NAME_COL_NAME, EscapeFilterValue(name), SurveyDataAccess.PROJECT_ID_COL_NAME, projectId, SurveyDataAccess.SURVEY_ID_COL_NAME);
            DataRow[] retRowsCall = _surveyDb.PointGroup.Select(filterExpressionCal);
            return retRowsCall.Length == 0;
        }

        /// <summary>
        /// Has no survey-id filter, so groups in the project's surveys count as well. The group
        /// passed in may be the single match and still be unique.
        /// </summary>
        public bool IsUniquePointGroupNameInProject(string name, SurveyPointGroup pointGroup)
        {
            DataRow[] retRows = null;
            if ((name == null) || (name.Length == 0))
            {
                string filterExpression = String.Format(@"IsNull({0}, '')='' AND {1}={2:d}",
                                                        SurveyDataAccess.OBJECT_NAME_COL_NAME,
                                                        SurveyDataAccess.PROJECT_ID_COL_NAME, pointGroup.ProjectId);
                retRows = _surveyDb.PointGroup.Select(filterExpression);
            }
            else
            {
                string filterExpression1 = @"{0}='{1}' AND {2}={3:d}";
                string filterExpressionCal = String.Format(filterExpression1,
                                                            SurveyDataAccess.OBJECT_NAME_COL_NAME, EscapeFilterValue(name), SurveyDataAccess.PROJECT_ID_COL_NAME, pointGroup.ProjectId);
                retRows = _surveyDb.PointGroup.Select(filterExpressionCal);
            }

            if (retRows.Length == 0)
            {
                return true;
            }

            if (retRows.Length != 1)
            {
                return false;
            }

            return pointGroup.Data.Equals(retRows[0]);
        }

        /// <summary>
        /// Same test as the project version, restricted by SurveyId.
        /// </summary>
        public bool IsUniquePointGroupNameInSurvey(string name, long surveyId)
        {
            if ((name == null) || (name.Length == 0))
            {
                string filterExpression = String.Format(@"IsNull({0}, '')='' AND {1}={2:d}",
                                                        SurveyDataAccess.OBJECT_NAME_COL_NAME,
                                                        SurveyDataAccess.SURVEY_ID_COL_NAME, surveyId);

                DataRow[] retRows = _surveyDb.PointGroup.Select(filterExpression);
                return retRows.Length == 0;
            }

            string filterExpression1 = @"{0}='{1}' AND {2}={3:d}";
            string filterExpressionCal = String.Format(filterExpression1,
                                                        SurveyDataAccess.OBJECT_NAME_COL_NAME, EscapeFilterValue(name), SurveyDataAccess.SURVEY_ID_COL_NAME, surveyId);
            DataRow[] retRowsCall = _surveyDb.PointGroup.Select(filterExpressionCal);
            return retRowsCall.Length == 0;
        }

        /// <summary>
        /// The group passed in may be the single match within its survey.
        /// </summary>
        public bool IsUniquePointGroupNameInSurvey(string name, SurveyPointGroup pointGroup)
        {
            DataRow[] retRows = null;
            if ((name == null) || (name.Length == 0))
            {
                string filterExpression = String.Format(@"IsNull({0}, '')='' AND {1}={2:d}",
                                                        SurveyDataAccess.OBJECT_NAME_COL_NAME,
                                                        SurveyDataAccess.SURVEY_ID_COL_NAME, pointGroup.SurveyId);
                retRows = _surveyDb.PointGroup.Select(filterExpression);
            }
            else
            {
                string filterExpression1 = @"{0}='{1}' AND {2}={3:d}";
                string filterExpressionCal = String.Format(filterExpression1,
                                                            SurveyDataAccess.OBJECT_NAME_COL_NAME, EscapeFilterValue(name), SurveyDataAccess.SURVEY_ID_COL_NAME, pointGroup.SurveyId);
                retRows = _surveyDb.PointGroup.Select(filterExpressionCal);
            }

            if (retRows.Length == 0)
            {
                return true;
            }

            if (retRows.Length != 1)
            {
                return false;
            }

            return pointGroup.Data.Equals(retRows[0]);
        }

        /// <summary>
        /// A null or empty name counts as not unique; otherwise it must be unused within the
        /// project.
        /// </summary>
        public bool IsUniqueSurveyName(string name, long projectId)
        {
            if ((name == null) ||
                (name.Length == 0))
            {
                return false;
            }

            string filterExpression1 = @"{0}='{1}' AND {2}={3:d}";
            string filterExpressionCal = String.Format(filterExpression1,
                                                        SurveyDataAccess.OBJECT_NAME_COL_NAME, EscapeFilterValue(name), SurveyDataAccess.PROJECT_ID_COL_NAME, projectId);

            DataRow[] retRows = _surveyDb.Survey.Select(filterExpressionCal);
            return retRows.Length == 0;
        }

        /// <summary>
        /// An unnamed or null survey counts as unique. Otherwise the single match, if any, must be
        /// this survey's own row.
        /// </summary>
        public bool IsUniqueSurveyName(Survey survey)
        {
            if ((survey == null) ||
                (survey.IsNull(SurveyDataAccess.OBJECT_NAME_COL_NAME)))
            {
                return true;
            }

            string filterExpression1 = @"{0}='{1}' AND {2}={3:d}";
            string filterExpressionCal = String.Format(filterExpression1,
                                                        SurveyDataAccess.OBJECT_NAME_COL_NAME, EscapeFilterValue(survey.Name), SurveyDataAccess.PROJECT_ID_COL_NAME, survey.ProjectId);
            DataRow[] retRows = _surveyDb.Survey.Select(filterExpressionCal);

            if (retRows.Length == 0)
            {
                return true;
            }

            if (retRows.Length != 1)
            {
                return false;
            }

            return survey.Data.Equals(retRows[0]);
        }

        #endregion


        #endregion Midlevel apis

        #endregion

        /// <summary>
        /// Visibility of points in no group, read by PointVisible.
        /// </summary>
        private bool _ungroupedVisible = true;
        private Hashtable clipboard = new Hashtable();
        /// <summary>
        /// Coordinate snapshots keyed by point ObjectId. FeatureToBeUpdated fills them and
        /// FeatureUpdated compares and then clears them.
        /// </summary>
        private Hashtable _modifiedPoints = new Hashtable();
        private Hashtable _extendedProperties = new Hashtable();

        /// <summary>
        /// In-memory copy of every survey table for this engine, filled by LoadAllData and kept in
        /// step by the feature handlers.
        /// </summary>
        private SurveyDB _surveyDb;
        /// <summary>
        /// The library id of the source. Null means the engine is closed.
        /// </summary>
        private MgResourceIdentifier _featureSourceId;
        /// <summary>
        /// The map layer showing this source. It can be null when the layer was removed or never
        /// found.
        /// </summary>
        private AcMapLayer _MapLayer;
        /// <summary>
        /// The last visibility seen by currentMap_LayerModified, used to detect a flip.
        /// </summary>
        private bool _IsLayerVisible;
        private SurveyUpdateManager _updateManager;
        private SurveyDataAccess _dataAccess;
        /// <summary>
        /// True only between the update manager's before-commit and after-commit events.
        /// </summary>
        private bool _ignoreFeatureServiceEvents;
        /// <summary>
        /// True only while a handler saves a point, so that the events from that save are ignored.
        /// </summary>
        private bool _avoidAnyUpdates;
    }
}
