/*
 * Builds survey objects in a SurveyEngine from a stream of nested start and end calls, one per
 * LandXML element, keeping the open elements on a stack. StartObject checks that the element on
 * top of the stack is an allowed parent, commits that parent if it is not committed yet, then
 * creates a new engine object wrapped in an IO object and pushes it. EndElement adjusts the top
 * object, commits or saves it, and pops it. AddReferenceToPoint only records point names.
 * CommitObjects must run after every started element has been ended: it links the referenced
 * points, refreshes unclassified points, saves the engine and releases the points loaded during
 * the write.
 */
using System;
using System.Collections;
using Autodesk.Gis.Map.Survey.ImportExport.Utils;
using Autodesk.Gis.Map.Survey.Resources;

namespace Autodesk.Gis.Map.Survey.ImportExport
{
    /// <summary>
    /// Class to write the LandXML into map objects
    /// </summary>
    public class SvObjectWriter
    {
        /// <summary>
        /// Engine that creates new objects, adds them, looks up points and projects by id, checks
        /// name uniqueness and performs the final save.
        /// </summary>
        private SurveyEngine engine;
        /// <summary>
        /// Stack of open IO objects. The bottom entry is a null sentinel from the parentless
        /// constructor or the committed parent given to another constructor, and each successful
        /// Start pushes exactly one entry that EndElement later pops.
        /// </summary>
        private Stack treeElements = new Stack();
        /// <summary>
        /// Optional converter, checked for null before use; EndElement reads its source coordinate
        /// system and import units, and StartPoint hands it to each new point's IO object.
        /// </summary>
        private ICoordUnitsConverter converter;
        /// <summary>
        /// Pending point references, keyed by the referencing element's hash code, a colon and the
        /// point name, with the referencing element as value; they are resolved only in
        /// CommitObjects.
        /// </summary>
        private Hashtable refPoints = new Hashtable();
        /// <summary>
        /// Names of points committed under a parent during this write, mapped to the points; used
        /// to make point names unique and to unload those points at the end of CommitObjects.
        /// </summary>
        private Hashtable namePoints = new Hashtable();
        /// <summary>
        /// Id of the project the written objects belong to, -1 until known; set by a parent
        /// constructor or by committing a new project, and used to find referenced points and the
        /// project to refresh.
        /// </summary>
        private long landXmlId = -1;
        /// <summary>
        /// Set only by the parentless constructor; it lets a point be started and committed with no
        /// open element above it, and lets EndElement run with nothing open.
        /// </summary>
        private bool allowNullParent;

        /// <summary>
        /// Constructor of the writer for a specific element
        /// </summary>
        /// <param name="engine">Survey Engine</param>
        /// <param name="converter">Coordinate unit converter</param>
        public SvObjectWriter(SurveyEngine engine, ICoordUnitsConverter converter)
        {
            // The null sentinel pushed below is what StartLandXML requires on top, so only a
            // writer built this way can start a new project.
            allowNullParent = true;
            this.engine = engine;
            this.converter = converter;
            this.treeElements.Push(null);
        }

        /// <summary>
        /// Constructor of the writer for a specific element
        /// </summary>
        /// <param name="engine">Survey Engine</param>
        /// <param name="converter">Coordinate unit converter</param>
        public SvObjectWriter(SurveyEngine engine, SurveyProject parent, ICoordUnitsConverter converter)
        {
            this.engine = engine;
            this.converter = converter;
            // The parent is saved first so its id is valid before it is stored in landXmlId.
            parent.Save();
            // A project writer uses the project's own id as landXmlId, so point references resolve
            // inside that project.
            this.landXmlId = parent.ObjectId;
            ISurveyIoObject obj = SvObjectLoader.SurveyObjectCreator.GenerateIoObject(parent, false);
            // Marking the existing parent committed stops a child's Start call from running
            // CommitObjectAttributes on it, which would add and attach it again.
            obj.ObjectCommited = true;
            this.treeElements.Push(obj);
        }

        /// <summary>
        /// Constructor of the writer for a specific element
        /// </summary>
        /// <param name="engine">Survey Engine</param>
        /// <param name="converter">Coordinate unit converter</param>
        public SvObjectWriter(SurveyEngine engine, Survey parent, ICoordUnitsConverter converter)
        {
            this.engine = engine;
            this.converter = converter;
            parent.Save();
            // For a survey parent, landXmlId is the owning project's id, so referenced points are
            // searched in the whole project.
            this.landXmlId = parent.ProjectId;
            ISurveyIoObject obj = SvObjectLoader.SurveyObjectCreator.GenerateIoObject(parent, false);
            obj.ObjectCommited = true;
            this.treeElements.Push(obj);
        }

        /// <summary>
        /// Constructor of the writer for a specific element
        /// </summary>
        /// <param name="engine">Survey Engine</param>
        /// <param name="converter">Coordinate unit converter</param>
        public SvObjectWriter(SurveyEngine engine, SurveyPointGroup parent, ICoordUnitsConverter converter)
        {
            this.engine = engine;
            this.converter = converter;
            parent.Save();
            // As with a survey, a point group parent is tied to its project's id for reference
            // lookup and the unclassified-point refresh.
            this.landXmlId = parent.ProjectId;
            ISurveyIoObject obj = SvObjectLoader.SurveyObjectCreator.GenerateIoObject(parent, false);
            obj.ObjectCommited = true;
            this.treeElements.Push(obj);
        }

        /// <summary>
        /// Returns the element directly below the top. It pops the top, peeks at what is left, then
        /// pushes the top back; with the stack [sentinel, project, survey] it returns the project,
        /// and with only one entry it returns null.
        /// </summary>
        private ISurveyIoObject ParentTopElement
        {
            get {
                object temp = treeElements.Pop();
                ISurveyIoObject obj = treeElements.Count == 0 ? null : treeElements.Peek() as ISurveyIoObject;
                treeElements.Push(temp);
                return obj;
            }
        }

        /// <summary>
        /// Null when the stack top is the sentinel, so callers treat "nothing open" and "sentinel"
        /// alike.
        /// </summary>
        private ISurveyIoObject TopElement
        {
            get { return treeElements.Peek() as ISurveyIoObject; }
        }

        /// <summary>
        /// Allowed only when no element is open. Unlike the other Start methods, the new project is
        /// added to the engine here, while its naming and save wait for CommitObjectAttributes.
        /// </summary>
        private SurveyIoObject StartLandXML()
        {
            ISurveyIoObject obj = TopElement;
            if (obj != null)
                throw new Exception(LocalizedStrings.GetString("ExcInvalidElement"));
            SurveyProject newProject = engine.NewProject();
            SurveyIoObject retObj = SvObjectLoader.SurveyObjectCreator.GenerateIoObject(newProject, false);
            ISurveyIoObject newObj = retObj;
            this.engine.Add(newObj.SurveyObject as SurveyProject);
            treeElements.Push(newObj);
            return retObj;
        }

        private SurveyIoObject StartSurvey()
        {
            ISurveyIoObject obj = TopElement;
            if (obj == null || obj.SurveyObjectType != SurveyObjectType.Project)
                throw new Exception(LocalizedStrings.GetString("ExcInvalidElement"));

            // Committing the parent first means it is already added, attached and saved before any
            // child is linked to it; attributes set on the parent later are persisted by the Save
            // in EndElement.
            if (!obj.ObjectCommited)
                this.CommitObjectAttributes();

            Survey newSurvey = engine.NewSurvey();
            SurveyIoObject retObj = SvObjectLoader.SurveyObjectCreator.GenerateIoObject(newSurvey, false);
            treeElements.Push(retObj);
            return retObj;
        }

        /// <summary>
        /// A point group is accepted under a project, a survey or another point group, so groups
        /// can nest to any depth.
        /// </summary>
        private SurveyIoObject StartPointGroup()
        {
            ISurveyIoObject obj = TopElement;
            if (obj == null)
                throw new Exception(LocalizedStrings.GetString("ExcInvalidElement"));

            if (!obj.ObjectCommited)
                this.CommitObjectAttributes();
            
            SurveyPointGroup newPointGroup = engine.NewPointGroup();
            SurveyIoObject retObj = SvObjectLoader.SurveyObjectCreator.GenerateIoObject(newPointGroup, false);
            
            //Point Group must be within a Project, a Survey or another Point Group
            switch (obj.SurveyObjectType)
            {
                case SurveyObjectType.Project:
                case SurveyObjectType.Survey:
                case SurveyObjectType.PointGroup:
                    treeElements.Push(retObj);
                    break;
                default:
                    throw new Exception(LocalizedStrings.GetString("ExcInvalidElement"));
            }
            return retObj;
        }

        /// <summary>
        /// With allowNullParent set, a point may start with nothing open and its parent type is not
        /// checked; otherwise the top must be a point group.
        /// </summary>
        private SurveyIoObject StartPoint()
        {
            ISurveyIoObject obj = TopElement;
            if (obj == null && !allowNullParent)
                throw new Exception(LocalizedStrings.GetString("ExcInvalidElement"));

            if (obj != null && !obj.ObjectCommited)
                this.CommitObjectAttributes();
            
            SurveyPoint newPoint = engine.NewPoint();
            // The point's IO object receives the converter, unlike the other element kinds created
            // by the Start methods.
            SurveyIoObject retObj = SvObjectLoader.SurveyObjectCreator.GenerateIoObject(newPoint, converter, false);
            //Point must be within Point Group
            if (!allowNullParent)
            {
                switch (obj.SurveyObjectType)
                {
                    case SurveyObjectType.PointGroup:
                        break;
                    default:
                        throw new Exception(LocalizedStrings.GetString("ExcInvalidElement"));
                }
            }
            
            treeElements.Push(retObj);
            return retObj;
        }

        /// <summary>
        /// Coordinate systems are accepted under a project or a survey, but EndElement copies the
        /// converter's values only into one that sits directly under a project.
        /// </summary>
        private SurveyIoObject StartCoordinateSystem()
        {
            ISurveyIoObject obj = TopElement;
            if (obj == null || (obj.SurveyObjectType != SurveyObjectType.Project && obj.SurveyObjectType != SurveyObjectType.Survey))
                throw new Exception(LocalizedStrings.GetString("ExcInvalidElement"));

            if (!obj.ObjectCommited)
                this.CommitObjectAttributes();

            var coordSysItem = engine.NewCoordinateSystem();
            SurveyIoObject retObj = SvObjectLoader.SurveyObjectCreator.GenerateIoObject(coordSysItem, false);
            treeElements.Push(retObj);
            return retObj;
        }

        /// <summary>
        /// Units follow the same parent rules as coordinate systems, including the converter
        /// override applying only directly under a project.
        /// </summary>
        private SurveyIoObject StartUnits()
        {
            ISurveyIoObject obj = TopElement;
            if (obj == null || (obj.SurveyObjectType != SurveyObjectType.Project && obj.SurveyObjectType != SurveyObjectType.Survey))
                throw new Exception(LocalizedStrings.GetString("ExcInvalidElement"));

            if (!obj.ObjectCommited)
                this.CommitObjectAttributes();
                       
            SurveyUnits unitsItem = engine.NewUnits();
            SurveyIoObject retObj = SvObjectLoader.SurveyObjectCreator.GenerateIoObject(unitsItem, false);
            treeElements.Push(retObj);
            return retObj;
        }

        /// <summary>
        /// An application entry is accepted only directly under a project.
        /// </summary>
        private SurveyIoObject StartApplication()
        {
            ISurveyIoObject obj = TopElement;
            if (obj == null || obj.SurveyObjectType != SurveyObjectType.Project)
                throw new Exception(LocalizedStrings.GetString("ExcInvalidElement"));

            if (!obj.ObjectCommited)
                this.CommitObjectAttributes();

            SurveyApplication appItem = engine.NewSurveyApplication();
            SurveyIoObject retObj = SvObjectLoader.SurveyObjectCreator.GenerateIoObject(appItem, false);
            treeElements.Push(retObj);
            return retObj;
        }

        /// <summary>
        /// Field notes, GPS antenna details, GPS receiver details and instrument details are
        /// accepted only directly under a survey.
        /// </summary>
        private SurveyIoObject StartFieldNote()
        {
            ISurveyIoObject obj = TopElement;
            if (obj == null || obj.SurveyObjectType != SurveyObjectType.Survey)
                throw new Exception(LocalizedStrings.GetString("ExcInvalidElement"));

            if (!obj.ObjectCommited)
                this.CommitObjectAttributes();

            SurveyFieldNote fieldNoteItem = engine.NewFieldNote();
            SurveyIoObject retObj = SvObjectLoader.SurveyObjectCreator.GenerateIoObject(fieldNoteItem, false);
            treeElements.Push(retObj);
            return retObj;
        }

        private SurveyIoObject StartGPSAntennaDetails()
        {
            ISurveyIoObject obj = TopElement;
            if (obj == null || obj.SurveyObjectType != SurveyObjectType.Survey)
                throw new Exception(LocalizedStrings.GetString("ExcInvalidElement"));

            if (!obj.ObjectCommited)
                this.CommitObjectAttributes();

            SurveyGPSAntennaDetails gpsAntennaItem = engine.NewGPSAntennaDetails();
            SurveyIoObject retObj = SvObjectLoader.SurveyObjectCreator.GenerateIoObject(gpsAntennaItem, false);
            treeElements.Push(retObj);
            return retObj;
        }

        private SurveyIoObject StartGPSReceiverDetails()
        {
            ISurveyIoObject obj = TopElement;
            if (obj == null || obj.SurveyObjectType != SurveyObjectType.Survey)
                throw new Exception(LocalizedStrings.GetString("ExcInvalidElement"));

            if (!obj.ObjectCommited)
                this.CommitObjectAttributes();

            SurveyGPSReceiverDetails gpsRcvrItem = engine.NewGPSReceiverDetails();
            SurveyIoObject retObj = SvObjectLoader.SurveyObjectCreator.GenerateIoObject(gpsRcvrItem, false);
            treeElements.Push(retObj);
            return retObj;
        }

        private SurveyIoObject StartInstrumentDetails()
        {
            ISurveyIoObject obj = TopElement;
            if (obj == null || obj.SurveyObjectType != SurveyObjectType.Survey)
                throw new Exception(LocalizedStrings.GetString("ExcInvalidElement"));

            if (!obj.ObjectCommited)
                this.CommitObjectAttributes();

            SurveyInstrumentDetails instrumentItem = engine.NewInstrumentDetails();
            SurveyIoObject retObj = SvObjectLoader.SurveyObjectCreator.GenerateIoObject(instrumentItem, false);
            treeElements.Push(retObj);
            return retObj;
        }

        /// <summary>
        /// Start a new LandXML object of the given type below the current element
        /// </summary>
        /// <param name="type">LandXML object type</param>
        public SurveyIoObject StartObject(SurveyObjectType type)
        {
            // Types with no case here return null and push nothing, so the caller must not call
            // EndElement for them, since that would pop the parent instead.
            SurveyIoObject ret = null;

            switch (type)
            {
                case SurveyObjectType.Project:
                    // Create a project 
                    ret = StartLandXML(); // create a project 
                    break;
                case SurveyObjectType.Survey:
                    ret = StartSurvey();
                    break;
                case SurveyObjectType.PointGroup:
                    ret = StartPointGroup();
                    break;
                case SurveyObjectType.Point:
                    ret = StartPoint();
                    break;
                case SurveyObjectType.CoordinateSystem:
                    ret = StartCoordinateSystem();
                    break;
                case SurveyObjectType.Units:
                    ret = StartUnits();
                    break;
                case SurveyObjectType.Application:
                    ret = StartApplication();
                    break;
                case SurveyObjectType.FieldNote:
                    ret = StartFieldNote();
                    break;
                case SurveyObjectType.GPSAntennaDetails:
                    ret = StartGPSAntennaDetails();
                    break;
                case SurveyObjectType.GPSReceiverDetails:
                    ret = StartGPSReceiverDetails();
                    break;
                case SurveyObjectType.InstrumentDetails:
                    ret = StartInstrumentDetails();
                    break;
                default:
                    break;
            }
            return ret;
        }

        /// <summary>
        /// Add a reference to a point at Project, Survey or Point Group level
        /// This is used by survey readings for example
        /// </summary>
        /// <param name="pointName">Name of the point</param>
        public void AddReferenceToPoint(string pointName)
        {
            // The reference is not pushed onto the stack; it only records which open project,
            // survey or point group refers to which point name.
            ISurveyIoObject obj = TopElement;
            if (obj == null || 
                (obj.SurveyObjectType != SurveyObjectType.Project &&
                obj.SurveyObjectType != SurveyObjectType.PointGroup &&
                obj.SurveyObjectType != SurveyObjectType.Survey))
                throw new Exception(LocalizedStrings.GetString("ExcInvalidParentElement"));

            // For an element whose hash code is 1234 and the point "P1", the key is "1234:P1". The
            // same name referenced twice from the same element is stored once, while different
            // elements keep separate entries.
            string key = (obj.GetHashCode().ToString() + ":" + pointName);
            refPoints[key] = obj;
        }


        /// <summary>
        /// End the current type of LandXML object previously started
        /// </summary>
        public object EndElement()
        {
            // Returns the ended IO object, or null when nothing was open in a parentless writer.
            ISurveyIoObject obj = TopElement;
            if (obj == null && !allowNullParent)
                throw new Exception(LocalizedStrings.GetString("ExcInvalidElement"));

            object objRet = obj;

            try
            {
                if (obj != null)
                {
                    switch (obj.SurveyObjectType)
                    {
                        // When a converter supplies a source coordinate system and this element
                        // sits directly under a project, the element is updated from the
                        // converter's coordinate system.
                        case SurveyObjectType.CoordinateSystem:
                            if (converter != null)
                            {
                                SvCoordinateSystem cs = converter.SourceCoordSys;
                                if (cs != null && ParentTopElement.SurveyObjectType == SurveyObjectType.Project)
                                    SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(cs, obj);
                            }
                            break;

                        // Same rule for units: the converter's import units update the element
                        // only when its parent is a project.
                        case SurveyObjectType.Units:
                            if (converter != null)
                            {
                                SvUnits units = converter.ImportUnits;
                                if (units != null && ParentTopElement.SurveyObjectType == SurveyObjectType.Project)
                                    SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(units, obj);
                            }
                            break;

                        // A project or survey whose name column is null or whose name is empty
                        // gets the localized no-name string.
                        case SurveyObjectType.Project:
                            SurveyProject proj = obj.SurveyObject as SurveyProject;
                            if (proj.IsNull(SurveyDataAccess.OBJECT_NAME_COL_NAME) || String.IsNullOrEmpty(proj.Name))
                                proj.Name = LocalizedStrings.GetString("StrNoName");

                            SurveyPointGroup group = proj.UnclassifiedPointGroup;
                            break;

                        case SurveyObjectType.Survey:
                            Survey survey = obj.SurveyObject as Survey;
                            if (survey.IsNull(SurveyDataAccess.OBJECT_NAME_COL_NAME) || String.IsNullOrEmpty(survey.Name))
                                survey.Name = LocalizedStrings.GetString("StrNoName");
                            SurveyPointGroup group2 = survey.UnclassifiedPointGroup;
                            break;

                        // For point groups, this only renames a group whose name column is set but
                        // empty; a null name is left as it is here.
                        case SurveyObjectType.PointGroup:
                            SurveyPointGroup group1 = obj.SurveyObject as SurveyPointGroup;
                            if (!group1.IsNull(SurveyDataAccess.OBJECT_NAME_COL_NAME) && String.IsNullOrEmpty(group1.Name))
                                group1.Name = LocalizedStrings.GetString("StrNoName");
                            break;
                    }

                    // The first commit happens here unless a child's Start already forced it; in
                    // that case Save persists attributes set after that commit.
                    if (!obj.ObjectCommited)
                        this.CommitObjectAttributes();
                    else
                        obj.Save();
                }
            }
            finally
            {
                // Popping in finally keeps the stack balanced when committing throws, so the
                // caller can continue or finish.
                this.treeElements.Pop();
            }

            return objRet;
        }

        /// <summary>
        /// Commit all objects that are still pending
        /// </summary>
        /// <returns>True on success; errors on point references are thrown at the end</returns>
        public bool CommitObjects()
        {
            Exception retEx = null;
            bool ret = false;

            try
            {
                // Every started element must have been ended, leaving only the sentinel or the
                // parent given to the constructor.
                ISurveyIoObject obj = treeElements.Count > 1 ? TopElement : null;
                if (obj != null)
                    throw new Exception(LocalizedStrings.GetString("ExcInvalidElement"));

                try
                {
                    // Process all point references
                    foreach (DictionaryEntry item in refPoints)
                    {
                        ISurveyIoObject parent = item.Value as ISurveyIoObject;
                        string pKey = item.Key.ToString();
                        // The point name is the text after the first colon of the key, since the
                        // hash-code prefix is dropped.
                        pKey = pKey.Substring(pKey.IndexOf(':') + 1);
                        SurveyPoint point = engine.Point(pKey, landXmlId);
                        if (point == null)
                        {
                            // Each new error wraps the previous one as its inner exception, so the
                            // last missing name is outermost and all names stay reachable.
                            retEx = new Exception(LocalizedStrings.GetString("ExcInvalidRefPoint") + ":" + pKey, retEx);
                        }
                        else
                        {
                            parent.AddObject("AddPointGroupListLink", point);
                        }
                    }
                }
                finally
                {
                    // Now refresh all unclassified points
                    if (refPoints.Count > 0 && landXmlId != -1)
                    {
                        SurveyProject proj = engine.Project(landXmlId);
                        foreach (Survey survey in proj.Surveys)
                        {
                            try
                            {
                                survey.RefreshUnclassifiedPoints();
                            }
                            catch (Exception ex)
                            {
                                // A failing survey refresh is collected rather than thrown, so the
                                // remaining surveys and the project are still refreshed.
                                retEx = retEx == null ? ex : new Exception(ex.Message, retEx);
                            }
                        }

                        proj.RefreshUnclassifiedPoints();
                    }
                }

                // ret is set before the final save, so if that save throws, the catch block does
                // not try to save a second time.
                ret = true;
                engine.Save();
            }
            catch (Exception ex)
            {
                // When an earlier step failed, a save is still attempted, any error from it is
                // ignored, and the first error is thrown again.
                if (!ret)
                {
                    try
                    {
                        engine.Save();
                    }
                    catch (Exception)
                    {
                    }
                }
                throw ex;
            }
            finally
            {
                // Release all points
                foreach (SurveyPoint item in namePoints.Values)
                {
                    item.UnloadFullObject();
                }

                namePoints.Clear();
            }

            // Missing-reference and survey-refresh errors surface only after the links that did
            // succeed have been saved and the points released.
            if (retEx != null)
                throw retEx;

            return true;
        }

        #region Private Methods
        /// <summary>
        /// Commits the stack top: it adds the object to the engine, attaches it to the element
        /// below through a named AddObject action, makes its name unique where that applies, saves
        /// it and marks it committed. It is called from the Start methods for the parent and from
        /// EndElement.
        /// </summary>
        private void CommitObjectAttributes()
        {
            ISurveyIoObject obj = TopElement;
            if (obj == null && !allowNullParent)
                throw new Exception(LocalizedStrings.GetString("ExcInvalidElement"));

            ISurveyIoObject parent = ParentTopElement;

            switch (obj.SurveyObjectType)
            {
                case SurveyObjectType.Project:
                    // Only a new project is named and checked here. One given to a constructor has
                    // landXmlId set already and is just saved.
                    if (landXmlId == -1)
                    {
                        SurveyProject proj = obj.SurveyObject as SurveyProject;

                        int ind = 1;
                        if (proj.IsNull(SurveyDataAccess.OBJECT_NAME_COL_NAME))
                            proj.Name = LocalizedStrings.GetString("StrProject");

                        string originalName = proj.Name;
                        // Each suffix is added to the original name, so with "Site" taken the
                        // tries are "Site_1", "Site_2" and so on, not "Site_1_2".
                        while (!engine.IsUniqueProjectName(proj))
                        {
                            proj.Name = originalName + "_" + ind.ToString();
                            ind++;
                        }

                        proj.Save();

                        // Recorded so CommitObjects can find referenced points and refresh this
                        // project.
                        landXmlId = proj.ObjectId;
                    }
                    else
                    {
                        obj.Save();
                    }
                    break;
                case SurveyObjectType.Survey:
                    if (parent != null)
                    {
                        // The survey is added and assigned to its parent before the uniqueness
                        // loop, then saved under the final name.
                        Survey survey = obj.SurveyObject as Survey;
                        engine.Add(survey);
                        parent.AddObject("AssignNewSurvey", obj.SurveyObject);

                        int ind = 1;
                        if (survey.IsNull(SurveyDataAccess.OBJECT_NAME_COL_NAME))
                            survey.Name = LocalizedStrings.GetString("StrSurvey");

                        string originalName = survey.Name;
                        while (!engine.IsUniqueSurveyName(survey))
                        {
                            survey.Name = originalName + "_" + ind.ToString();
                            ind++;
                        }

                        obj.Save();
                    }
                    else
                    {
                        throw new Exception(LocalizedStrings.GetString("ExcInvalidElement"));
                    }
                    break;

                case SurveyObjectType.PointGroup:
                    if (parent != null)
                    {
                        SurveyPointGroup ptGroup = obj.SurveyObject as SurveyPointGroup;
                        engine.Add(ptGroup);
                        parent.AddObject("AssignNewPointGroup", obj.SurveyObject);

                        // With a null name column, the group is first checked for whether a null
                        // name is unique in its parent; if it is, the name stays null and the
                        // suffix loop is skipped, and otherwise it gets the localized default and
                        // goes through the loop. A set name always goes through the loop, so a
                        // second "Control" becomes "Control_1".
                        bool nameIsNull = true;
                        if (parent.SurveyObjectType == SurveyObjectType.Project)
                        {
                            if (ptGroup.IsNull(SurveyDataAccess.OBJECT_NAME_COL_NAME))
                            {
                                if (!engine.IsUniquePointGroupNameInProject(null, ptGroup))
                                    ptGroup.Name = LocalizedStrings.GetString("StrPointGroup");
                                else
                                    nameIsNull = false;
                            }

                            if (nameIsNull)
                            {
                                int ind = 1;
                                string originalName = ptGroup.Name;
                                while (!engine.IsUniquePointGroupNameInProject(ptGroup.Name, ptGroup))
                                {
                                    ptGroup.Name = originalName + "_" + ind.ToString();
                                    ind++;
                                }
                            }
                        }
                        else if (parent.SurveyObjectType == SurveyObjectType.Survey)
                        {
                            if (ptGroup.IsNull(SurveyDataAccess.OBJECT_NAME_COL_NAME))
                            {
                                if (!engine.IsUniquePointGroupNameInSurvey(null, ptGroup))
                                    ptGroup.Name = LocalizedStrings.GetString("StrPointGroup");
                                else
                                    nameIsNull = false;
                            }

                            if (nameIsNull)
                            {
                                int ind = 1;
                                string originalName = ptGroup.Name;
                                while (!engine.IsUniquePointGroupNameInSurvey(ptGroup.Name, ptGroup))
                                {
                                    ptGroup.Name = originalName + "_" + ind.ToString();
                                    ind++;
                                }
                            }
                        }

                        obj.Save();
                    }
                    else
                    {
                        throw new Exception(LocalizedStrings.GetString("ExcInvalidElement"));
                    }
                break;

                case SurveyObjectType.Point:
                    if (parent != null)
                    {
                        // Point names are made unique only against points committed by this
                        // writer, not against the engine; a second "P1" becomes "P1_1", and a
                        // third becomes "P1_2".
                        SurveyPoint item = obj.SurveyObject as SurveyPoint;

                        int ind = 1;
                        if (item.IsNull(SurveyDataAccess.OBJECT_NAME_COL_NAME))
                            item.Name = LocalizedStrings.GetString("StrPoint");

                        string originalName = item.Name;
                        while (namePoints.ContainsKey(item.Name))
                        {
                            item.Name = originalName + "_" + ind.ToString();
                            ind++;
                        }
                        namePoints[item.Name] = item;

                        // A point with no time stamp gets the current local time.
                        if (item.IsNull("TimeStamp"))
                            item.TimeStamp = DateTime.Now;

                        // Order matters: the point is added, assigned to its parent, saved, and
                        // only then given the list link to that parent.
                        engine.Add(item);
                        parent.AddObject("AssignNewPoint", obj.SurveyObject);
                        obj.Save();
                        parent.AddObject("AddPointGroupListLink", obj.SurveyObject);
                    }
                    else if (obj != null && allowNullParent)
                    {
                        SurveyPoint item = obj.SurveyObject as SurveyPoint;
                        if (item.IsNull("TimeStamp"))
                            item.TimeStamp = DateTime.Now;
                        engine.Add(item);
                        obj.Save();
                    }
                    else
                    {
                        throw new Exception(LocalizedStrings.GetString("ExcInvalidElement"));
                    }
                    break;

                // The remaining kinds all follow one pattern: add to the engine, attach through a
                // kind-specific AddObject action, save. Each requires a parent.
                case SurveyObjectType.Application:
                    if (parent != null)
                    {
                        engine.Add(obj.SurveyObject as SurveyApplication);
                        parent.AddObject("AssignNewApplication", obj.SurveyObject);
                        obj.Save();
                    }
                    else
                    {
                        throw new Exception(LocalizedStrings.GetString("ExcInvalidElement"));
                    }
                    break;

                case SurveyObjectType.CoordinateSystem:
                    if (parent != null)
                    {
                        engine.Add(obj.SurveyObject as SurveyCoordinateSystem);
                        parent.AddObject("AssignNewCoordinateSystem", obj.SurveyObject);
                        obj.Save();
                    }
                    else
                    {
                        throw new Exception(LocalizedStrings.GetString("ExcInvalidElement"));
                    }
                    break;

                case SurveyObjectType.Units:
                    if (parent != null)
                    {
                        engine.Add(obj.SurveyObject as SurveyUnits);
                        parent.AddObject("AssignNewUnits", obj.SurveyObject);
                        obj.Save();
                    }
                    else
                    {
                        throw new Exception(LocalizedStrings.GetString("ExcInvalidElement"));
                    }
                    break;

                case SurveyObjectType.GPSReceiverDetails:
                    if (parent != null)
                    {
                        engine.Add(obj.SurveyObject as SurveyGPSReceiverDetails);
                        parent.AddObject("AssignNewGPSReceiverDetails", obj.SurveyObject);
                        obj.Save();
                    }
                    else
                    {
                        throw new Exception(LocalizedStrings.GetString("ExcInvalidElement"));
                    }
                    break;

                case SurveyObjectType.GPSAntennaDetails:
                    if (parent != null)
                    {
                        engine.Add(obj.SurveyObject as SurveyGPSAntennaDetails);
                        parent.AddObject("AssignNewGPSAntennaDetails", obj.SurveyObject);
                        obj.Save();
                    }
                    else
                    {
                        throw new Exception(LocalizedStrings.GetString("ExcInvalidElement"));
                    }
                    break;

                case SurveyObjectType.InstrumentDetails:
                    if (parent != null)
                    {
                        engine.Add(obj.SurveyObject as SurveyInstrumentDetails);
                        parent.AddObject("AssignNewInstrumentDetails", obj.SurveyObject);
                        obj.Save();
                    }
                    else
                    {
                        throw new Exception(LocalizedStrings.GetString("ExcInvalidElement"));
                    }
                    break;

                case SurveyObjectType.FieldNote:
                    if (parent != null)
                    {
                        engine.Add(obj.SurveyObject as SurveyFieldNote);
                        parent.AddObject("AssignNewFieldNote", obj.SurveyObject);
                        obj.Save();
                    }
                    else
                    {
                        throw new Exception(LocalizedStrings.GetString("ExcInvalidElement"));
                    }
                    break;

                default:
                    throw new Exception(LocalizedStrings.GetString("ExcInvalidElement"));
            }

            // Reached only when no exception was thrown, so a failed commit leaves the flag false
            // and EndElement will try to commit again.
            obj.ObjectCommited = true;
        }
        #endregion
    }
}
