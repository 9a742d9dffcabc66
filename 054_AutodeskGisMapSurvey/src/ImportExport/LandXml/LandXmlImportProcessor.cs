/*
 * Turns a deserialized LandXML document into a tree of survey objects by driving the base class's
 * WriteHandler. The document arrives as version-specific object graphs typed only as object. Each
 * element opens an object with StartObject, is filled by
 * SvObjectLoader.SurveyObjectUpdater.UpdateFromTo and is closed with EndElement, so the nesting of
 * these calls becomes the nesting of the stored objects. RunProcess enters at ProcessLandXml,
 * which opens the project, walks the application, units, coordinate system, point groups and
 * surveys in that order, and then commits. Each Process method wraps its failures in a localized
 * message naming the object and passes them to HandleException, which either collects them in the
 * caller's list or rethrows. Version must be set before running whenever a default application or
 * coordinate system has to be built.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.Text;
using Autodesk.Gis.Map.Survey;
using Autodesk.Gis.Map.Survey.ImportExport.Utils;

namespace Autodesk.Gis.Map.Survey.ImportExport.LandXml
{
    /// <summary>
    ///  Provides the functionality to import LandXml data into Survey objects.
    /// </summary>
    class LandXmlImportProcessor : BaseImportExportProcessor, ILandXmlIeProcessor
    {
        /// <summary>
        /// Selects which LandXML class set (1.0, 1.1 or 1.2) GenerateDefaultApplication and
        /// GenerateDefaultCoordSys instantiate; any other value makes both of them throw.
        /// </summary>
        private LandXmlFormatType version;
        /// <summary>
        /// The caller's error list, replaced on each RunProcess; while it is null, HandleException
        /// rethrows every error even when accumulation is on.
        /// </summary>
        private ArrayList exceptions = null;

        public LandXmlImportProcessor()
        {
        }

        public LandXmlFormatType Version
        {
            get { return version; }
            set { version = value; }
        }

        /// <summary>
        /// ReadHandler is not relevant in this context. 
        /// </summary>
        public override SvObjectReader ReadHandler
        {
            // Always null, because this processor only writes through WriteHandler and never
            // reads.
            get
            {
                return null;
            }
            set
            {
                // Assigning a reader is rejected with a localized invalid-operation exception
                // rather than silently ignored.
                throw new Exception(Resources.LocalizedStrings.GetString("LandXmlImportInvalidOp"));
            }
        }

        /// <summary>
        /// Resource key of the message reported when the import is cancelled.
        /// </summary>
        public override string CancelExceptionIdResource
        {
            get { return "ExcImportOperationCanceled"; }
        }

        /// <summary>
        /// Central error policy for every Process method. A cancelled operation always rethrows, so
        /// cancellation ends the import. Otherwise the error is appended to exceptions when
        /// AccumulateExceptions is on and a list was given, and it is rethrown in every other case.
        /// A rethrow from a nested Process method lands in the enclosing method's catch and is
        /// wrapped again, so errors move outward one level at a time.
        /// </summary>
        public void HandleException(Exception exc)
        {
            if (IsOperationCanceled)
            {
                throw exc;
            }
            if (AccumulateExceptions && exceptions != null)
            {
                exceptions.Add(exc);
            }
            else
            {
                throw exc;
            }
        }

        /// <summary>
        /// Converts data read from the file input into survey objects
        /// </summary>
        /// <param name="name">file name</param>
        /// <param name="objToProcess">data to be processed</param>
        /// <param name="exceptionsList">list to save all exceptions to</param>
        /// <returns>True for success and False for failure</returns>
        public override bool RunProcess(string name, object objToProcess, ArrayList exceptionsList)
        {
            // Stored before the writer check, so HandleException sees the list for this call.
            exceptions = exceptionsList;
            // Without a writer nothing can be stored, so the call reports failure without touching
            // the data. Once processing starts it returns true even if errors were collected,
            // since those go to exceptionsList or are thrown.
            if (WriteHandler == null)
            {
                return false;
            }
            this.ProcessLandXml(WriteHandler, name, objToProcess);
            return true;
        }

        /// <summary>
        ///  Processes Survey object and persists the survey objects.
        /// </summary>
        /// <param name="handler">object to handle storing of objects to data store.  This object should not be null.</param>
        /// <param name="name"></param>
        /// <param name="landXml"></param>
        private void ProcessLandXml(SvObjectWriter handler, string name, object landXml)
        {
            // Both are declared outside the try. fileName lets the error message name the file,
            // and projectException defers reporting until after the commit below.
            string fileName = null;
            Exception projectException = null;
            try
            {
                CheckThrowOperationCancelled();

                fileName = System.IO.Path.GetFileName(name);

                SurveyIoObject project = handler.StartObject(SurveyObjectType.Project);
                // The root element's own values populate the project first; the Project item, when
                // present, then overlays its values on the same object.
                SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(landXml, project);

                LandXMLUtils.SetPropertyValue("FileName", fileName, project);

                object items = LandXMLUtils.GetTypeFromCollection("Items", "Project", landXml);
                if (items != null)
                    SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(items, project);
                
                //name is optional in the schema, so check its  not already set 
                if (project.IsNull(SurveyDataAccess.OBJECT_NAME_COL_NAME))
                {
                    // For example, a name of data\site.xml gives a FileName of "site.xml" and, if
                    // the project still has no name, a name of "site".
                    LandXMLUtils.SetPropertyValue(SurveyDataAccess.OBJECT_NAME_COL_NAME, System.IO.Path.GetFileNameWithoutExtension(name), project);
                }

                //check application type
                object application = LandXMLUtils.GetTypeFromCollection("Items", "Application", landXml);
                // Called even when no Application item exists, so a default application is written
                // in that case.
                ProcessApplication(application);

                object units = LandXMLUtils.GetTypeFromCollection("Items", "Units", landXml);
                // Missing Units is reported through HandleException. When errors are not
                // accumulated, that throw lands in the catch below and ends the whole project.
                if (units != null)
                    ProcessUnits(units);
                else
                    HandleException(new Exception(Resources.LocalizedStrings.GetString("ExcInvalidXMLSvUnitsNull")));

                object coordinateSys = LandXMLUtils.GetTypeFromCollection("Items", "CoordinateSystem", landXml);
                // Also called with null, in which case ProcessCoordinateSystem writes a generated
                // default.
                ProcessCoordinateSystem(coordinateSys);

                // Document-level point groups are written before the surveys, all as children of
                // the still-open project.
                object[] pointGroups = LandXMLUtils.GetObjTypeFromCollection("Items", "CgPoints", landXml);
                if (pointGroups != null)
                {
                    foreach (object pointGroup in pointGroups)
                    {
                        ProcessPointGroup(pointGroup);
                    }
                }
            
                
                //Process surveys
                object[] surveys = LandXMLUtils.GetObjTypeFromCollection("Items", "Survey", landXml);
                if (surveys != null)
                {
                    foreach (object survey in surveys)
                    {
                        ProcessSurvey(survey);
                    }
                }

                // Must come after every child so that all of them nest under the project.
                handler.EndElement();//end project
            }
            catch (Exception excProject)
            {
                // The original exception becomes the inner exception of a message naming the
                // project and the file.
                projectException = new Exception(String.Format(Resources.LocalizedStrings.GetString("ExcErrProcessingWNObj"), Resources.LocalizedStrings.GetString("StrProject"), fileName), excProject);
            }

            // we'll try and keep the data until the failure as much as possible.
            try
            {
                // The commit runs even after a failure, so objects written before the error are
                // kept.
                handler.CommitObjects();
                if (projectException != null)
                {
                    this.HandleException(projectException);
                }
            }
            catch (Exception exc)
            {
                // Reached when the commit fails or when HandleException above rethrows the project
                // error. In both cases the project error takes precedence over the commit error,
                // so the caller sees the processing cause rather than its consequence.
                if (projectException != null)
                {
                    this.HandleException(projectException);
                }
                else
                {
                    this.HandleException(new Exception(Resources.LocalizedStrings.GetString("ExcErrImportObjs"), exc));
                }
            }
        }

        /// <summary>
        /// Builds a placeholder Application from the class set matching version and names it with
        /// the localized no-name string; used for documents that carry no Application.
        /// </summary>
        private object GenerateDefaultApplication()
        {
            object defaultApp = null;
            switch (version)
            {
                case LandXmlFormatType.LandXml100:
                    defaultApp = new LandXML10.Application();
                    break;
                case LandXmlFormatType.LandXml110:
                    defaultApp = new LandXML11.Application();
                    break;
                case LandXmlFormatType.LandXml120:
                    defaultApp = new LandXML12.Application();
                    break;
                default:
                    throw new Exception(Resources.LocalizedStrings.GetString("ExclImportInvalidType"));
            }
            LandXMLUtils.SetValueAsString("name", Resources.LocalizedStrings.GetString("StrNoName"), defaultApp);
            return defaultApp;
        }

        /// <summary>
        /// Counterpart of GenerateDefaultApplication for CoordinateSystem, with the same version
        /// switch and placeholder name.
        /// </summary>
        private object GenerateDefaultCoordSys()
        {
            object coordSys = null;
            switch (version)
            {
                case LandXmlFormatType.LandXml100:
                    coordSys = new LandXML10.CoordinateSystem();
                    break;
                case LandXmlFormatType.LandXml110:
                    coordSys = new LandXML11.CoordinateSystem();
                    break;
                case LandXmlFormatType.LandXml120:
                    coordSys = new LandXML12.CoordinateSystem();
                    break;
                default:
                    throw new Exception(Resources.LocalizedStrings.GetString("ExclImportInvalidType"));
            }
            LandXMLUtils.SetValueAsString("name", Resources.LocalizedStrings.GetString("StrNoName"), coordSys);
            return coordSys;
        }

        /// <summary>
        /// Processes application object.
        /// </summary>
        /// <param name="application"></param>
        private void ProcessApplication(object application)
        {
            // NOTE:  We are not bothering to always extract the Application.  
            //   This data should be there, but to be really lazy, I've decided to provide a default one.
            //   If it is this difficult to extract then we are not spending time creating it.  The data should be there.
            try
            {
                // Here the cancellation check sits inside the try, so a cancellation is wrapped
                // with the application message before it reaches HandleException.
                CheckThrowOperationCancelled();
                
                //Handle empty application
                if (application == null)
                {
                    application = GenerateDefaultApplication();
                }
                
                // When StartObject returns null, both the filling and EndElement are skipped, so
                // nothing is left open.
                SurveyIoObject appObj = WriteHandler.StartObject(SurveyObjectType.Application);
                
                if (appObj != null)
                {
                    SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(application, appObj);
                    WriteHandler.EndElement();
                }
            }
            catch (Exception exc)
            {
                // The name is read from the source element, which may by now be the generated
                // default.
                string tmp = application == null ? "" : LandXMLUtils.GetValueAsString("name", application);
                HandleException(new Exception(String.Format(Resources.LocalizedStrings.GetString("ExcErrProcessingWNObj"), Resources.LocalizedStrings.GetString("StrApplication"), tmp), exc));
            }
        }

        /// <summary>
        /// Writes one Survey object and nests under it the units, coordinate system, field notes,
        /// point groups and equipment found in the survey or its SurveyHeader. The header's own
        /// values are merged into the same survey object rather than becoming a child.
        /// </summary>
        private void ProcessSurvey(object survey)
        {
            // Declared outside the try so the catch can name the survey from its header.
            object surveyHeader = null;
            try
            {
                CheckThrowOperationCancelled();
                SurveyIoObject surveyObj = WriteHandler.StartObject(SurveyObjectType.Survey);
                SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(survey, surveyObj);

                //SurveyHeader
                string name = null;
                surveyHeader = LandXMLUtils.GetValueAsObject("SurveyHeader", survey);
                if (surveyHeader != null)
                {
                    SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(surveyHeader, surveyObj);
                    name = LandXMLUtils.GetValueAsString("name", surveyHeader);
                }
                // Only the header's name is checked, so a Name taken from the survey element
                // itself is overwritten here. The fallback appends a sixteen-digit timestamp, from
                // two-digit year down to ten-thousandths of a second, to the localized prefix.
                if (name == null || name.Length == 0)
                {
                    LandXMLUtils.SetPropertyValue("Name", Resources.LocalizedStrings.GetString("TxtSurveyHeader" ) + DateTime.Now.ToString("yyMMddHHmmssffff"), surveyObj);
                }

                // Unlike at project level, a survey without Units or CoordinateSystem gets none
                // and no error is reported; any that exist are written as children of the survey.
                object units = LandXMLUtils.GetTypeFromCollection("Items", "Units", surveyHeader);
                if (units != null)
                    ProcessUnits(units);

                object coordSys = LandXMLUtils.GetTypeFromCollection("Items", "CoordinateSystem", surveyHeader);
                if (coordSys != null)
                    ProcessCoordinateSystem(coordSys);

                // Field Notes 
                object[] fieldNotes = LandXMLUtils.GetObjTypeFromCollection("Items", "FieldNote", survey);
                // Field notes are gathered from the survey first and then from its header, all as
                // children of the survey.
                if (fieldNotes != null)
                {
                    foreach (object fieldNote in fieldNotes)
                    {
                        ProcessFieldNote(fieldNote);
                    }
                }

                fieldNotes = LandXMLUtils.GetObjTypeFromCollection("Items", "FieldNote", surveyHeader);
                if (fieldNotes != null)
                {
                    foreach (object fieldNote in fieldNotes)
                    {
                        ProcessFieldNote(fieldNote);
                    }
                }

                //Head of power
                object[] headOfPowers = LandXMLUtils.GetObjTypeFromCollection("Items", "HeadOfPower", surveyHeader);
                // The values of the first entry are merged into the survey object itself, not into
                // a child object.
                if (headOfPowers != null && headOfPowers.Length != 0)
                {
                    //Per the schema only the first head of power may be processed.
                    SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(headOfPowers[0], surveyObj);
                }

                // CgPoints
                object[] pointGroups = LandXMLUtils.GetObjTypeFromCollection("Items", "CgPoints", survey);
                if (pointGroups != null)
                {
                    foreach (object pointGroup in pointGroups)
                    {
                        ProcessPointGroup(pointGroup);
                    }
                }

                // Equipment
                object equipment = LandXMLUtils.GetValueAsObject("Equipment", survey);
                // At most one equipment detail is written per survey, chosen in the order antenna,
                // receiver, instrument. Once one is found, the rest of Equipment is not examined.
                if (equipment != null)
                {
                    //  GPSAntennaDetails
                    object gpsAntennaDetails = LandXMLUtils.GetTypeShortName("Item", "GPSAntennaDetails", equipment);
                    if (gpsAntennaDetails != null)
                    {
                        ProcessGPSAntennaDetails(gpsAntennaDetails);
                    }
                    else
                    {
                        // GPSReceiverDetails
                        object gpsReceiverDetails = LandXMLUtils.GetTypeShortName("Item", "GPSReceiverDetails", equipment);
                        if (gpsReceiverDetails != null)
                        {
                            ProcessGPSReceiverDetails(gpsReceiverDetails);
                        }
                        else
                        {

                            // InstrumentDetails
                            object instrumentDetails = LandXMLUtils.GetTypeShortName("Item", "InstrumentDetails", equipment);
                            if (instrumentDetails != null)
                            {
                                ProcessInstrumentDetails(instrumentDetails);
                            }
                        }
                    }
                }

                // Closes the survey only after all of its children have been written.
                WriteHandler.EndElement();//end survey
            }
            catch (Exception excSurvey)
            {
                string tmp = surveyHeader == null ? "" : LandXMLUtils.GetValueAsString("name", surveyHeader);
                this.HandleException(new Exception(String.Format(Resources.LocalizedStrings.GetString("ExcErrProcessingWNObj"), Resources.LocalizedStrings.GetString("StrSurvey"), tmp), excSurvey));
            }
        }

        /// <summary>
        /// This method processes a PointGroup and associated points.
        /// </summary>
        /// <param name="pointGroup">PointGroup to process</param>
        private void ProcessPointGroup(object pointGroup)
        {
            // Without nested CgPoints1, the element becomes one PointGroup object with its CgPoint
            // children. With nesting, the tree is flattened: each nested group becomes its own
            // PointGroup object, and each ancestor receives references to the points of all its
            // descendants. This keeps group membership without storing nested groups.
            try
            {
                CheckThrowOperationCancelled();
                
                object[] points = LandXMLUtils.GetValueAsCollection("CgPoint", pointGroup);
                // In the nested case this object stays open into the loop below, where the root
                // entry closes it.
                SurveyIoObject pointGroupObj = WriteHandler.StartObject(SurveyObjectType.PointGroup);
                SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(pointGroup, pointGroupObj);

                //NOTE:  The schema does not place an order to the CgPoint elements and
                //   the CgPoints1 elements with respect to the CgPoints elements.
                //   
                //   We are currently assuming that the order of the points that
                //   are less aligned with the the Point Groups has no relevence
                //   in the decoding of the specification.
                //   

                if (points != null)
                {
                    //Process each Point. Points are pointed to by the point group using the "pntRef" attribute
                    foreach (object point in points)
                    {
                        // Direct points go inside the open group, either as full points or as
                        // references.
                        this.ProcessPoint(point);
                    }
                }

                //Check for flat Point Groups

                object[] pntGrps = LandXMLUtils.GetValueAsCollection("CgPoints1", pointGroup);
                if (pntGrps != null && pntGrps.Length != 0)
                {
                    List<PointGroupDefinition> pointGroups = new List<PointGroupDefinition>();
                    // The root entry's Points list stays empty because its direct points were
                    // already written above; it carries only RefPoints.
                    PointGroupDefinition root = new PointGroupDefinition(null, pointGroup);
                    pointGroups.Add(root);

                    foreach (object group in pntGrps)
                    {
                        // Fills pointGroups depth first, so afterwards the root comes first and
                        // each group precedes its children.
                        ProcessFlatPointGroups(pointGroups, root, group);
                    }

                    //Process Point Groups

                    foreach (PointGroupDefinition group in pointGroups)
                    {
                        string tmp = null;
                        try
                        {
                            // The first pass reuses the open root object. Every later group starts
                            // with pointGroupObj reset to null, so it gets a new PointGroup object
                            // filled from its own element.
                            if (pointGroupObj == null)
                            {
                                pointGroupObj = WriteHandler.StartObject(SurveyObjectType.PointGroup);
                                SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(group.PointGroup, pointGroupObj);
                            }
                            foreach (object point in group.Points)
                            {
                                this.ProcessPoint(point);
                            }
                            // For example, with root R, child A holding p1 and grandchild B
                            // holding p2: R gets references p1 and p2, A writes p1 and references
                            // p2, and B writes p2.
                            foreach (DictionaryEntry entry in group.RefPoints)
                            {
                                WriteHandler.AddReferenceToPoint(entry.Key.ToString());
                            }
                            WriteHandler.EndElement();
                        }
                        catch(Exception exception)
                        {
                            tmp = group.PointGroup == null ? "" : LandXMLUtils.GetValueAsString("name", group.PointGroup);
                            this.HandleException(new Exception(String.Format(Resources.LocalizedStrings.GetString("ExcErrProcessingWNObj"), Resources.LocalizedStrings.GetString("StrPointGroup"), tmp), exception));
                        }
                        // Reset after every group, including a failed one, so the next group opens
                        // its own object.
                        pointGroupObj = null;
                    }
                }
                else
                {
                    //If we don't have any references to point groups then we're done here.
                    WriteHandler.EndElement();
                }
            }
            catch (Exception exc)
            {
                string tmp = pointGroup == null ? "" : LandXMLUtils.GetValueAsString("name", pointGroup);
                this.HandleException(new Exception(String.Format(Resources.LocalizedStrings.GetString("ExcErrProcessingWNObj"), Resources.LocalizedStrings.GetString("StrPointGroup"), tmp), exc));
            }
        }

        /// <summary>
        /// Records a nested group and, recursively, its descendants in pre-order, then adds to
        /// parent.RefPoints the key of each of its own points and every key it collected from its
        /// children. Because the children run before this copy, keys climb the whole chain to the
        /// root.
        /// </summary>
        private void ProcessFlatPointGroups(List<PointGroupDefinition> pointGroups, PointGroupDefinition parent, object pointGroup)
        {
            CheckThrowOperationCancelled();
            
            PointGroupDefinition currentGroup = new PointGroupDefinition(parent, pointGroup);
            
            object[] points = LandXMLUtils.GetValueAsCollection("CgPoint", pointGroup);
            if (points != null && points.Length != 0)
            {
                currentGroup.Points.AddRange(points);
            }
            
            // Added before the recursion, so each group precedes its children in the list.
            pointGroups.Add(currentGroup);

            object[] childGroups = LandXMLUtils.GetValueAsCollection("CgPoints1", pointGroup);
                       
            //Check for more point group
            if (childGroups != null && childGroups.Length != 0)
            {
                //Recurse through the point group tree.
                foreach (object childGroup in childGroups)
                {
                    this.ProcessFlatPointGroups(pointGroups, currentGroup, childGroup);
                }
            }

            //Clean out any references that may reside in the current point group to in the parent point group
            //This is not a formal part of the schema, but if any are found they should be ignored.
            if (parent != null)
            {
                String tmp;
                foreach (object point in currentGroup.Points)
                {
                    // The key is the point's name, or its pntRef when it has no name; a point with
                    // neither is skipped.
                    tmp = LandXMLUtils.GetValueAsString("name", point);
                    if (tmp == null || tmp.Length == 0)
                    {
                        tmp = LandXMLUtils.GetValueAsString("pntRef", point);
                        if (tmp == null || tmp.Length == 0)
                        {
                            continue;
                        }
                    }
                    // The Hashtable indexer gives null for a missing key, and Add throws on a
                    // duplicate, so this check makes RefPoints behave as a set of keys.
                    if (parent.RefPoints[tmp] == null)
                    {
                        parent.RefPoints.Add(tmp, new Object());
                    }
                }
                foreach (DictionaryEntry entry in currentGroup.RefPoints)
                {
                    tmp = entry.Key.ToString();
                    if (parent.RefPoints[tmp] == null)
                    {
                        parent.RefPoints.Add(tmp, new Object());
                    }
                }
            }
        }

        /// <summary>
        /// This method process a single Point
        /// </summary>
        /// <param name="point">Point to process</param>
        private void ProcessPoint(object point)
        {
            try
            {
                // A point with a pntRef and no name only refers to a point defined elsewhere, so
                // it adds a reference to the open group. Any other point, including one with both
                // a pntRef and a name, is written as a full Point. For example, pntRef "12" with
                // no name gives reference "12", while pntRef "12" with name "12" gives a Point.
                CheckThrowOperationCancelled();

                //pntRef is optional and if point exists we want to persist as a point obj
                string tmp = LandXMLUtils.GetValueAsString("pntRef", point);
                if (tmp != null && tmp.Length != 0)
                {
                    string pointName = LandXMLUtils.GetValueAsString("name", point);
                    if (pointName == null || pointName.Length == 0)
                    {
                        WriteHandler.AddReferenceToPoint(tmp);
                        return;
                    }
                }

                SurveyIoObject point_io = WriteHandler.StartObject(SurveyObjectType.Point);
                SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(point, point_io);
                WriteHandler.EndElement();
            }
            catch (Exception exc)
            {
                string tmp = point == null ? "" : LandXMLUtils.GetValueAsString("name", point);
                this.HandleException(new Exception(String.Format(Resources.LocalizedStrings.GetString("ExcErrProcessingWNObj"), Resources.LocalizedStrings.GetString("StrPoint"), tmp), exc));
            }
        }

        private void ProcessCoordinateSystem(object coordSys)
        {
            // Outside the try, so a cancellation escapes to the caller's catch without the
            // coordinate-system message.
            CheckThrowOperationCancelled();

            try
            {
                if (coordSys == null)
                {
                    coordSys = GenerateDefaultCoordSys();
                }

                SurveyIoObject coordSys_io = WriteHandler.StartObject(SurveyObjectType.CoordinateSystem);
                if (coordSys_io != null)
                {
                    SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(coordSys, coordSys_io);
                    WriteHandler.EndElement();
                }
            }
            catch (Exception exc)
            {
                this.HandleException(new Exception(String.Format(Resources.LocalizedStrings.GetString("ExcErrProcessingObj"), Resources.LocalizedStrings.GetString("StrCoordinateSystem")), exc));
            }
        }

        private void ProcessUnits(object units)
        {
            CheckThrowOperationCancelled();

            try
            {
                // Only the Item value of Units is written; with no Item, no Units object is
                // created and nothing is reported.
                object unit = LandXMLUtils.GetValueAsObject("Item", units);
                if (unit == null)
                {
                    return;
                }
                SurveyIoObject unitsObj = WriteHandler.StartObject(SurveyObjectType.Units);
                if (unitsObj != null)
                {
                    SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(unit, unitsObj);
                    WriteHandler.EndElement();
                }
            }
            catch (Exception exc)
            {
                this.HandleException(new Exception(String.Format(Resources.LocalizedStrings.GetString("ExcErrProcessingObj"), Resources.LocalizedStrings.GetString("StrUnits")), exc));
            }
        }

        private void ProcessFieldNote(object fieldNote)
        {
            CheckThrowOperationCancelled();

            try
            {
                // Written as a child of whatever object is open, which is the survey when called
                // from ProcessSurvey.
                SurveyIoObject fieldNoteObj = WriteHandler.StartObject(SurveyObjectType.FieldNote);

                if (fieldNoteObj != null)
                {
                    SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(fieldNote, fieldNoteObj);
                    WriteHandler.EndElement();
                }
            }
            catch (Exception exc)
            {
                this.HandleException(new Exception(String.Format(Resources.LocalizedStrings.GetString("ExcErrProcessingObj"), Resources.LocalizedStrings.GetString("StrFieldNote")), exc));
            }
        }

        private void ProcessGPSAntennaDetails(object gpsAntennaDetails)
        {
            CheckThrowOperationCancelled();

            try
            {
                SurveyIoObject gpsAntennaDetailsObj = WriteHandler.StartObject(SurveyObjectType.GPSAntennaDetails);
                if (gpsAntennaDetailsObj != null)
                {
                    SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(gpsAntennaDetails, gpsAntennaDetailsObj);
                    WriteHandler.EndElement();
                }
            }
            catch (Exception exc)
            {
                // Equipment errors identify the element by its id rather than by a name.
                string tmp = gpsAntennaDetails == null ? "" : LandXMLUtils.GetValueAsString("id", gpsAntennaDetails);
                this.HandleException(new Exception(String.Format(Resources.LocalizedStrings.GetString("ExcErrProcessingWNObj"), Resources.LocalizedStrings.GetString("StrGPSAntennaDetails"), tmp), exc));
            }
        }

        // GPSReceiverDetails
        private void ProcessGPSReceiverDetails(object GPSReceiverDetails)
        {
            CheckThrowOperationCancelled();

            try
            {
                SurveyIoObject gpsReceiverDetailsObj = WriteHandler.StartObject(SurveyObjectType.GPSReceiverDetails);
                if (gpsReceiverDetailsObj != null)
                {
                    SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(GPSReceiverDetails, gpsReceiverDetailsObj);
                    WriteHandler.EndElement();
                }
            }
            catch (Exception exc)
            {
                string tmp = GPSReceiverDetails == null ? "" : LandXMLUtils.GetValueAsString("id", GPSReceiverDetails);
                this.HandleException(new Exception(String.Format(Resources.LocalizedStrings.GetString("ExcErrProcessingWNObj"), Resources.LocalizedStrings.GetString("StrGPSReceiverDetails"), tmp), exc));
            }
        }

        // InstrumentDetails
        private void ProcessInstrumentDetails(object instrumentDetails)
        {
            CheckThrowOperationCancelled();

            try
            {
                SurveyIoObject instrumentDetailsObj = WriteHandler.StartObject(SurveyObjectType.InstrumentDetails);
                if (instrumentDetailsObj != null)
                {
                    SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(instrumentDetails, instrumentDetailsObj);

                    // Corrections values are merged into the instrument details object rather than
                    // stored as a separate child.
                    object corrections = LandXMLUtils.GetValueAsObject("Corrections", instrumentDetails);
                    if (corrections != null)
                    {
                        SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(corrections, instrumentDetailsObj);
                    }

                    WriteHandler.EndElement();
                }
            }
            catch (Exception exc)
            {
                string tmp = instrumentDetails == null ? "" : LandXMLUtils.GetValueAsString("id", instrumentDetails);
                this.HandleException(new Exception(String.Format(Resources.LocalizedStrings.GetString("ExcErrProcessingWNObj"), Resources.LocalizedStrings.GetString("StrInstrumentDetails"), tmp), exc));
            }
        }
    }

    /// <summary>
    /// One node of the flattened CgPoints tree used by ProcessPointGroup. It holds the source
    /// element, its parent node, the CgPoint elements directly inside it and the keys of points
    /// found in its descendants.
    /// </summary>
    internal class PointGroupDefinition
    {
        private PointGroupDefinition parent;
        private object pointGroup;
        /// <summary>
        /// CgPoint elements written under this group's object, as full points or as references.
        /// </summary>
        private ArrayList points = new ArrayList();
        /// <summary>
        /// Keys are point names or pntRef strings; the values are placeholder objects and only the
        /// presence of a key matters.
        /// </summary>
        private Hashtable refPoints = new Hashtable();

        public PointGroupDefinition(PointGroupDefinition parent, object pointGroup)
        {
            this.pointGroup = pointGroup;
            this.parent = parent;
        }

        public PointGroupDefinition Parent
        {
            get
            {
                return parent;
            }
        }

        public object PointGroup
        {
            get
            {
                return pointGroup;
            }
        }

        public ArrayList Points
        {
            get
            {
                return points;
            }
        }

        public Hashtable RefPoints
        {
            get
            {
                return refPoints;
            }
        }
    }
}
