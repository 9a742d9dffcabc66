using System;
using System.Collections.Generic;
using System.Text;
using System.Collections;
using Autodesk.Gis.Map.Survey.ImportExport.Utils;
using System.Diagnostics;

namespace Autodesk.Gis.Map.Survey.ImportExport.LandXml
{
    class LandXmlExportProcessor : BaseImportExportProcessor, ILandXmlIeProcessor
    {
        /// <summary>
        /// Stacking the elements processed inside the tree processing.
        /// </summary>
        private Stack treeElements = new Stack();

        /// <summary>
        /// Hash table containing collections of read elements.
        /// Unused at present
        /// </summary>
        private Hashtable collections = new Hashtable();

        /// <summary>
        /// LandXML version
        /// </summary>
        private LandXmlFormatType version;

        /// <summary>
        /// List of accumulated exceptions
        /// </summary>
        private ArrayList exceptions;

        #region LandXmlIeProcessor Methods

        /// <summary>
        /// LandXmlExportProcessor constructor
        /// </summary>
        /// <param name="version">LandXML Version</param>
        public LandXmlExportProcessor(LandXmlFormatType version)
        {
            // The stack starts with a null sentinel so that TopElement returns null before any
            // Project is pushed.
            this.version = version;
            // Push a null entry in the stack
            treeElements.Push(null);
        }

        /// <summary>
        /// Gets or Sets LandXML version associated
        /// with the Export processor
        /// </summary>
        public LandXmlFormatType Version
        {
            get { return version; }
            set { version = value; }
        }

        /// <summary>
        /// WriteHandler is not valid for LandXML.
        /// </summary>
        public override SvObjectWriter WriteHandler
        {
            set
            {
                // LandXML output is built as a node tree and serialized in one piece, so a
                // per-object writer is refused.
                throw new Exception(Resources.LocalizedStrings.GetString("LandXmlExportInvalidOp"));
            }
            get
            {
                //Unused handler
                return null;
            }
        }

        /// <summary>
        /// Contains the key to the exception
        /// message to be set when the operation
        /// is cancelled by the user
        /// </summary>
        public override string CancelExceptionIdResource
        {
            get
            {
                return "ExcExportOperationCanceled";
            }
        }

        /// <summary>
        /// Callback to report exceptions
        /// </summary>
        /// <param name="exc">Exception to report</param>
        public void HandleException(Exception exc)
        {
            // Always handle the cancel exception
            if (IsOperationCanceled)
                throw exc;
            // An exception is only recorded when accumulation is on and RunProcess has been given
            // a list. Otherwise it is rethrown. A cancellation is always rethrown, so the walk
            // stops even when accumulating.
            if (AccumulateExceptions && exceptions != null)
                exceptions.Add(exc);
            else
                throw exc;
        }
        #endregion

        #region Converting Methods

        /// <summary>
        /// Converts a SurveyObject into a LandXML object than contains a LandXml
        /// node
        /// </summary>
        /// <param name="source">Source SvObject</param>
        /// <returns>the LandXml LandXml node</returns>
        public object CreateUpdateLandXml(SurveyIoObject source)
        {
            object target = null;

            switch (version)
            {
                case LandXmlFormatType.LandXml100:
                    target = new LandXML10.LandXML();
                    break;
                case LandXmlFormatType.LandXml110:
                    target = new LandXML11.LandXML();
                    break;
                case LandXmlFormatType.LandXml120:
                    target = new LandXML12.LandXML();
                    break;
                default:
                    // When accumulating, this does not throw, target stays null, and UpdateFromTo
                    // is still called with a null target. The same pattern holds in every
                    // CreateUpdate method below.
                    HandleException(new Exception(Resources.LocalizedStrings.GetString("ExclExportInvalidType")));
                    break;
            }

            // Update the target from the source
            SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(source, target);

            return target;
        }

        /// <summary>
        /// Converts a SurveyObject into a LandXML object than contains a Project
        /// node
        /// </summary>
        /// <param name="source">Source SvObject</param>
        /// <returns>the LandXml Project node</returns>
        public object CreateUpdateProjectXml(SurveyIoObject source)
        {
            object target = null;

            switch (version)
            {
                case LandXmlFormatType.LandXml100:
                    target = new LandXML10.Project();
                    break;
                case LandXmlFormatType.LandXml110:
                    target = new LandXML11.Project();
                    break;
                case LandXmlFormatType.LandXml120:
                    target = new LandXML12.Project();
                    break;
                default:
                    HandleException(new Exception(Resources.LocalizedStrings.GetString("ExclExportInvalidType")));
                    break;
            }

            // Update the target from the source
            SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(source, target);

            return target;
        }

        /// <summary>
        /// Converts a SurveyObject into a LandXML object than contains an Application
        /// node
        /// </summary>
        /// <param name="source">Source SvObject</param>
        /// <returns>the LandXml Application node</returns>
        public object CreateUpdateApplicationXml(SurveyIoObject source)
        {
            object target = null;
            switch (version)
            {
                case LandXmlFormatType.LandXml100:
                    target = new LandXML10.Application();
                    break;
                case LandXmlFormatType.LandXml110:
                    target = new LandXML11.Application();
                    break;
                case LandXmlFormatType.LandXml120:
                    target = new LandXML12.Application();
                    break;
                default:
                    HandleException(new Exception(Resources.LocalizedStrings.GetString("ExclExportInvalidType")));
                    break;
            }

            // Update the target from the source
            SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(source, target);

            return target;
        }

        /// <summary>
        /// Converts a SurveyObject into a LandXML object than contains a Units
        /// node
        /// </summary>
        /// <param name="source">Source SvObject</param>
        /// <returns>the LandXml Units node</returns>
        public object CreateUpdateUnitsXml(SurveyIoObject source)
        {
            object target = null;
            object unitTarget = null;

            string unitStr = LandXMLUtils.GetValueAsString("LinearUnit", source);

            switch (version)
            {
                case LandXmlFormatType.LandXml100:

                    LandXML10.Units units10 = new LandXML10.Units();
                    // The node is Metric only if the source's LinearUnit string converts to this
                    // version's metLinear enum. Any other value, including a missing one, produces
                    // Imperial.
                    if (UnivTypeConverter.ConvertToType(typeof(LandXML10.metLinear), unitStr) != null)
                        unitTarget = units10.Item = new LandXML10.Metric();
                    else
                        unitTarget = units10.Item = new LandXML10.Imperial();

                    target = units10;
                    break;

                case LandXmlFormatType.LandXml110:

                    LandXML11.Units units11 = new LandXML11.Units();
                    if (UnivTypeConverter.ConvertToType(typeof(LandXML11.metLinear), unitStr) != null)
                        unitTarget = units11.Item = new LandXML11.Metric();
                    else
                        unitTarget = units11.Item = new LandXML11.Imperial();

                    target = units11;
                    break;

                case LandXmlFormatType.LandXml120:

                    LandXML12.Units units12 = new LandXML12.Units();
                    if (UnivTypeConverter.ConvertToType(typeof(LandXML12.metLinear), unitStr) != null)
                        unitTarget = units12.Item = new LandXML12.Metric();
                    else
                        unitTarget = units12.Item = new LandXML12.Imperial();

                    target = units12;
                    break;
                default:
                    HandleException(new Exception(Resources.LocalizedStrings.GetString("ExclExportInvalidType")));
                    break;
            }

            // Update the target from the source
            SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(source, unitTarget);

            return target;
        }

        /// <summary>
        /// Converts a SurveyObject into a LandXML object than contains a CoordinateSystem
        /// node
        /// </summary>
        /// <param name="source">Source SvObject</param>
        /// <returns>the LandXml CoordinateSystem node</returns>
        public object CreateUpdateCoorSysXml(SurveyIoObject source)
        {
            object target = null;

            switch (version)
            {
                case LandXmlFormatType.LandXml100:
                    LandXML10.CoordinateSystem coordSys10 = new LandXML10.CoordinateSystem();
                    target = coordSys10;
                    break;
                case LandXmlFormatType.LandXml110:
                    LandXML11.CoordinateSystem coordSys11 = new LandXML11.CoordinateSystem();
                    target = coordSys11;
                    break;
                case LandXmlFormatType.LandXml120:
                    LandXML12.CoordinateSystem coordSys12 = new LandXML12.CoordinateSystem();
                    target = coordSys12;
                    break;
                default:
                    HandleException(new Exception(Resources.LocalizedStrings.GetString("ExclExportInvalidType")));
                    break;
            }

            // Update the target from the source
            SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(source, target);

            return target;
        }

        /// <summary>
        /// Converts a SurveyObject into a LandXML object than contains a Survey
        /// node
        /// </summary>
        /// <param name="source">Source SvObject</param>
        /// <returns>the LandXml Survey node</returns>
        public object CreateUpdateSurveyXml(SurveyIoObject source)
        {
            object target = null;
            switch (version)
            {
                case LandXmlFormatType.LandXml100:
                    LandXML10.Survey survey10 = new LandXML10.Survey();
                    survey10.SurveyHeader = new LandXML10.SurveyHeader();

                    // Update the target from the source
                    SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(source, survey10.SurveyHeader);

                    target = survey10;
                    break;
                case LandXmlFormatType.LandXml110:
                    LandXML11.Survey survey11 = new LandXML11.Survey();
                    survey11.SurveyHeader = new LandXML11.SurveyHeader();

                    // Update the target from the source
                    SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(source, survey11.SurveyHeader);

                    target = survey11;
                    break;
                case LandXmlFormatType.LandXml120:
                    LandXML12.Survey survey12 = new LandXML12.Survey();
                    survey12.SurveyHeader = new LandXML12.SurveyHeader();

                    // Update the target from the source
                    SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(source, survey12.SurveyHeader);

                    target = survey12;
                    break;
                default:
                    HandleException(new Exception(Resources.LocalizedStrings.GetString("ExclExportInvalidType")));
                    break;
            }

            // Update the target from the source
            SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(source, target);

            return target;
        }

        /// <summary>
        /// Converts a SurveyObject into a LandXML object than contains a CgPoints
        /// node
        /// </summary>
        /// <param name="source">Source SvObject</param>
        /// <returns>the LandXml Point Group node</returns>
        public object CreateUpdatePointGroupXml(SurveyIoObject source)
        {
            object target = null;

            switch (version)
            {
                case LandXmlFormatType.LandXml100:
                    target = new LandXML10.CgPoints();
                    break;
                case LandXmlFormatType.LandXml110:
                    target = new LandXML11.CgPoints();
                    break;
                case LandXmlFormatType.LandXml120:
                    target = new LandXML12.CgPoints();
                    break;
                default:
                    HandleException(new Exception(Resources.LocalizedStrings.GetString("ExclExportInvalidType")));
                    break;
            }

            // A null source is allowed here, and it yields an empty CgPoints node.
            if (source != null)
                // Update the target from the source
                SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(source, target);

            return target;
        }

        /// <summary>
        /// Converts a SurveyObject into a LandXML object than contains a CgPoint
        /// node
        /// </summary>
        /// <param name="source">Source SvObject</param>
        /// <returns>the LandXml Point node</returns>
        public object CreateUpdatePointXml(SurveyIoObject source)
        {
            object target = null;

            switch (version)
            {
                case LandXmlFormatType.LandXml100:
                    target = new LandXML10.CgPoint();
                    break;
                case LandXmlFormatType.LandXml110:
                    target = new LandXML11.CgPoint();
                    break;
                case LandXmlFormatType.LandXml120:
                    target = new LandXML12.CgPoint();
                    break;
                default:
                    HandleException(new Exception(Resources.LocalizedStrings.GetString("ExclExportInvalidType")));
                    break;
            }

            // Update the target from the source
            SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(source, target);

            return target;
        }

        /// <summary>
        /// Converts a SurveyObject into a LandXML object than contains a FieldNote
        /// node
        /// </summary>
        /// <param name="source">Source SvObject</param>
        /// <returns>the LandXml FieldNote node</returns>
        public object CreateUpdateFieldNoteXml(SurveyIoObject source)
        {
            object target = null;

            switch (version)
            {
                case LandXmlFormatType.LandXml100:
                    target = new LandXML10.FieldNote();
                    break;
                case LandXmlFormatType.LandXml110:
                    target = new LandXML11.FieldNote();
                    break;
                case LandXmlFormatType.LandXml120:
                    target = new LandXML12.FieldNote();
                    break;
                default:
                    HandleException(new Exception(Resources.LocalizedStrings.GetString("ExclExportInvalidType")));
                    break;
            }

            // Update the target from the source
            SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(source, target);

            return target;
        }

        /// <summary>
        /// Converts a SurveyObject into a LandXML object than contains an Equipment
        /// node with GPS Antenna Details
        /// </summary>
        /// <param name="source">Source SvObject</param>
        /// <returns>the LandXml Equipment node</returns>
        public object CreateUpdateGPSAntennaDetailsXml(SurveyIoObject source)
        {
            object target = null;
            object gpsAntennaTarget = null;

            switch (version)
            {
                case LandXmlFormatType.LandXml100:

                    LandXML10.Equipment equipment10 = new LandXML10.Equipment();
                    gpsAntennaTarget = equipment10.Item = new LandXML10.GPSAntennaDetails();
                    target = equipment10;
                    break;

                case LandXmlFormatType.LandXml110:

                    LandXML11.Equipment equipment11 = new LandXML11.Equipment();
                    gpsAntennaTarget = equipment11.Item = new LandXML11.GPSAntennaDetails();
                    target = equipment11;
                    break;

                case LandXmlFormatType.LandXml120:

                    LandXML12.Equipment equipment12 = new LandXML12.Equipment();
                    gpsAntennaTarget = equipment12.Item = new LandXML12.GPSAntennaDetails();
                    target = equipment12;
                    break;
                default:
                    HandleException(new Exception(Resources.LocalizedStrings.GetString("ExclExportInvalidType")));
                    break;
            }

            // Update the target from the source
            SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(source, gpsAntennaTarget);

            return target;
        }

        /// <summary>
        /// Converts a SurveyObject into a LandXML object than contains an Equipment
        /// node with GPS Receiver Details
        /// </summary>
        /// <param name="source">Source SvObject</param>
        /// <returns>the LandXml Equipment node</returns>
        public object CreateUpdateGPSReceiverDetailsXml(SurveyIoObject source)
        {
            object target = null;
            object gpsRecTarget = null;

            switch (version)
            {
                case LandXmlFormatType.LandXml100:

                    LandXML10.Equipment equipment10 = new LandXML10.Equipment();
                    gpsRecTarget = equipment10.Item = new LandXML10.GPSReceiverDetails();
                    target = equipment10;
                    break;

                case LandXmlFormatType.LandXml110:

                    LandXML11.Equipment equipment11 = new LandXML11.Equipment();
                    gpsRecTarget = equipment11.Item = new LandXML11.GPSReceiverDetails();
                    target = equipment11;
                    break;

                case LandXmlFormatType.LandXml120:

                    LandXML12.Equipment equipment12 = new LandXML12.Equipment();
                    gpsRecTarget = equipment12.Item = new LandXML12.GPSReceiverDetails();
                    target = equipment12;
                    break;
                default:
                    HandleException(new Exception(Resources.LocalizedStrings.GetString("ExclExportInvalidType")));
                    break;
            }

            // Update the target from the source
            SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(source, gpsRecTarget);

            return target;
        }

        /// <summary>
        /// Converts a SurveyObject into a LandXML object than contains an Equipment
        /// node with Instrument Details
        /// </summary>
        /// <param name="source">Source SvObject</param>
        /// <returns>the LandXml Equipment node</returns>
        public object CreateUpdateInstrumentDetailsXml(SurveyIoObject source)
        {
            object target = null;
            object instTarget = null;
            object corTarget = null;

            // If one correction attribute is not null the correction will be added
            bool attExist = !source.IsNull("RefractionCoefficient") ||
                !source.IsNull("ApplyRefractionCoefficient") ||
                !source.IsNull("Sphericity") ||
                !source.IsNull("PrismEccentricity");

            switch (version)
            {
                case LandXmlFormatType.LandXml100:
                    LandXML10.Equipment equipment10 = new LandXML10.Equipment();
                    LandXML10.InstrumentDetails instrumentDetails10 = new LandXML10.InstrumentDetails();
                    if (attExist)
                        corTarget = instrumentDetails10.Corrections = new LandXML10.Corrections();
                    instTarget = equipment10.Item = instrumentDetails10;
                    target = equipment10;
                    break;
                case LandXmlFormatType.LandXml110:
                    LandXML11.Equipment equipment11 = new LandXML11.Equipment();
                    LandXML11.InstrumentDetails instrumentDetails11 = new LandXML11.InstrumentDetails();
                    if (attExist)
                        corTarget = instrumentDetails11.Corrections = new LandXML11.Corrections();
                    instTarget = equipment11.Item = instrumentDetails11;
                    target = equipment11;
                    break;

                case LandXmlFormatType.LandXml120:
                    LandXML12.Equipment equipment12 = new LandXML12.Equipment();
                    LandXML12.InstrumentDetails instrumentDetails12 = new LandXML12.InstrumentDetails();
                    if (attExist)
                        corTarget = instrumentDetails12.Corrections = new LandXML12.Corrections();
                    instTarget = equipment12.Item = instrumentDetails12;
                    target = equipment12;
                    break;
                default:
                    HandleException(new Exception(Resources.LocalizedStrings.GetString("ExclExportInvalidType")));
                    break;
            }

            // Update the target from the source
            if (attExist && corTarget != null)
                SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(source, corTarget);

            SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(source, instTarget);

            return target;
        }

        /// <summary>
        /// Converts a SurveyObject into a LandXML object than contains a HeadOfPower
        /// node
        /// </summary>
        /// <param name="source">Source SvObject</param>
        /// <returns>the LandXml HeadOfPower node</returns>
        public object CreateUpdateHeadOfPowerXml(SurveyIoObject source)
        {
            object target = null;

            switch (version)
            {
                case LandXmlFormatType.LandXml100:
                    // this function should not be called for LandXML 1.0
                    HandleException(new Exception(Resources.LocalizedStrings.GetString("ExclExportInvalidType")));
                    break;
                case LandXmlFormatType.LandXml110:
                    // this function should not be called for LandXML 1.1
                    HandleException(new Exception(Resources.LocalizedStrings.GetString("ExclExportInvalidType")));
                    break;
                case LandXmlFormatType.LandXml120:
                    LandXML12.HeadOfPower head12 = new LandXML12.HeadOfPower();

                    // Update the target from the source
                    SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(source, head12);

                    target = head12;
                    break;
                default:
                    HandleException(new Exception(Resources.LocalizedStrings.GetString("ExclExportInvalidType")));
                    break;
            }

            // Update the target from the source
            SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(source, target);

            return target;
        }

        #endregion

        #region Structure Read processing

        /// <summary>
        /// Method provides a mechanism to read the SurveyObjects as a hierarchical
        /// tree from the specified data source. Derived classes can provide instances
        /// of sub-classes of SurveyObjReader to determine the actual source for
        /// the survey objects.
        /// </summary>
        /// <param name="name">
        /// Name that can be used for reading from   a file , or database
        /// </param>
        /// <returns> True on success and false on error.</returns>
        public override bool RunProcess(string name, object objToProcess, ArrayList exceptionsList)
        {
            // There is nothing to read without a reader, so the method fails before touching the
            // stack or the exceptions list.
            if (ReadHandler == null)
                return false;

            //Copy the reference to the exceptions list. Will be nulled at end of execution
            exceptions = exceptionsList;

            // The stack is reset to a single null sentinel, so TopElement returns null at the
            // first level. A Project is accepted only there, which keeps a second or nested
            // Project out of the tree.
            treeElements.Clear();
            // Push the first null element
            treeElements.Push(null);

            // Process the iteration
            ProcessActiveObject(ReadHandler);

            // Check the FIFO for the top object
            StackElementInfo topElem = TopElement;

            // It must be a project and the Xml object valid
            if ((topElem == null) || (topElem.ElementType != SurveyObjectType.Project) ||
                (topElem.XmlObject == null))
            {
                HandleException(new Exception(Resources.LocalizedStrings.
                    GetString("LandXmlExportInvalidExpObject")));

                // This is reached only when HandleException accumulates instead of throwing. The
                // Project frame, if any, is left on the stack; the next RunProcess clears it.
                return false;
            }

            // Update the parent object with its accumulated children
            UpdateTopElement();

            // Remove the parent
            treeElements.Pop();
            // Push the first null element
            treeElements.Push(null);

            // Try to serialize the LandXML object
            try
            {
                SvLandXmlIo.SerializeLandXML(topElem.XmlObject, name);
            }
            catch (Exception exc)
            {
                // A serialization failure goes through HandleException. When exceptions are being
                // accumulated, it is only recorded, and the method still returns true.
                HandleException(exc);
            }

            return true;
        }

        #endregion

        #region Helper Methods and Properties

        /// <summary>
        /// Helper Stack Info class containing the LandXml object
        /// and the type of SvObject processed
        /// </summary>
        private class StackElementInfo
        {
            /// <summary>
            /// Element type
            /// </summary>
            private SurveyObjectType elemType;

            /// <summary>
            /// Xml Element object
            /// </summary>
            private object xmlObject;

            /// <summary>
            /// List of sub elements 
            /// </summary>
            ArrayList subElements;

            /// <summary>
            /// List of main child elements 
            /// </summary>
            ArrayList mainElements;

            /// <summary>
            /// Constructor
            /// </summary>
            /// <param name="xmlObject">LandXml node object</param>
            /// <param name="elemType">Type of the coordinating SurveyObject</param>
            public StackElementInfo(object xmlObject, SurveyObjectType elemType)
            {
                this.elemType = elemType;
                this.xmlObject = xmlObject;
            }

            /// <summary>
            /// Type of the LandXml element
            /// </summary>
            public SurveyObjectType ElementType
            {
                get { return this.elemType; }
            }

            /// <summary>
            /// Contains the parent LandXml node
            /// </summary>
            public object XmlObject
            {
                get { return this.xmlObject; }
            }

            /// <summary>
            /// Contains the list of sub-child objects
            /// </summary>
            public ArrayList SubElements
            {
                // The lists are created on first use, so Point frames and other leaf frames that
                // never add children allocate nothing.
                get
                {
                    if (subElements == null)
                        subElements = new ArrayList();
                    return subElements;
                }
            }

            /// <summary>
            /// Contains the list of child objects
            /// </summary>
            public ArrayList MainElements
            {
                get
                {
                    if (mainElements == null)
                        mainElements = new ArrayList();
                    return mainElements;
                }
            }
        }

        /// <summary>
        /// Returns the element located on top of the FIFO treeElements
        /// </summary>
        private StackElementInfo TopElement
        {
            get
            {
                // Discard null entries
                return treeElements.Peek() as StackElementInfo;
            }
        }

        /// <summary>
        /// Processes a inner reader nested in some elements.
        /// </summary>
        /// <param name="Reader">inner reader nested</param>
        public void ProcessActiveObject(SvObjectReader reader)
        {
            if (reader == null)
                return;

            // Process only objects we are interested in
            // until we reach the bottom or it's time to leave.
            StackElementInfo topElem;

            while (reader.ReadNext())
            {
                CheckThrowOperationCancelled();

                // Get the next object on the reader
                SurveyIoObject dataObject = reader.GetObject();

                // Handle create/update the SvS Objects
                object target = null;

                switch (dataObject.SurveyObjectType)
                {
                    case SurveyObjectType.Project:
                        // You can't have another project at the first level
                        topElem = TopElement;
                        if (topElem != null)
                            HandleException(new Exception(Resources.LocalizedStrings.
                                GetString("LandXmlExportInvalidEntry")));
                        else
                        {
                            // Check if the project contains items to export
                            SvObjectReader subReaderProj = reader.GetNestedObjects();
                            // A project with no nested reader creates no LandXML node. RunProcess
                            // then finds no Project on top and reports an invalid export object.
                            if (subReaderProj != null)
                            {
                                // Create the parent LandXml node
                                object parent = CreateUpdateLandXml(dataObject);

                                // Create the element info to process this node
                                StackElementInfo newElemProj = new StackElementInfo(parent, SurveyObjectType.Project);
                                newElemProj.MainElements.Add(CreateUpdateProjectXml(dataObject));
                                //Push the element in the tree
                                treeElements.Push(newElemProj);

                                // Use the sub reader to process the nested items
                                ProcessActiveObject(subReaderProj);
                            }
                        }
                        break;

                    case SurveyObjectType.Survey:
                        // The parent should be a project
                        topElem = TopElement;
                        if (topElem == null || topElem.ElementType != SurveyObjectType.Project)
                            HandleException(new Exception(Resources.LocalizedStrings.
                                GetString("LandXmlExportInvalidEntry")));
                        else
                        {
                            // Check if the survey contains group items to export
                            SvObjectReader subReaderSurvey = reader.GetNestedObjects();
                            if (subReaderSurvey != null)
                            {
                                // Create the element info to process this node
                                target = CreateUpdateSurveyXml(dataObject);
                                StackElementInfo newElemSurvey = new StackElementInfo(target, SurveyObjectType.Survey);
                                // The Survey node is added to the parent Project's list before its
                                // own children are read. Because it is the same object, children
                                // set on it later still show up in the project.
                                topElem.MainElements.Add(target);

                                // HeadOfPower is added to the survey's SubElements, which
                                // UpdateTopElement writes into the SurveyHeader items.
                                if (version == LandXmlFormatType.LandXml120)
                                    newElemSurvey.SubElements.Add(CreateUpdateHeadOfPowerXml(dataObject));

                                //Push the element in the tree
                                treeElements.Push(newElemSurvey);

                                // Use the sub reader to process the nested items
                                ProcessActiveObject(subReaderSurvey);
                            }
                        }
                        break;

                    case SurveyObjectType.PointGroup:
                        // The parent should be a project or survey
                        topElem = TopElement;
                        if (topElem == null || (topElem.ElementType != SurveyObjectType.Project &&
                            topElem.ElementType != SurveyObjectType.Survey))
                            HandleException(new Exception(Resources.LocalizedStrings.
                                GetString("LandXmlExportInvalidEntry")));
                        else
                        {
                            // Check if the point group contains points items to export
                            SvObjectReader subReaderPntGrp = reader.GetNestedObjects();
                            if (subReaderPntGrp != null)
                            {
                                // Create the element info to process this node
                                target = CreateUpdatePointGroupXml(dataObject);
                                StackElementInfo newElemPntGrp = new StackElementInfo(target, SurveyObjectType.PointGroup);
                                topElem.MainElements.Add(target);

                                //Push the element in the tree
                                treeElements.Push(newElemPntGrp);

                                // Use the sub reader to process the nested items
                                ProcessActiveObject(subReaderPntGrp);
                            }
                        }
                        break;

                    case SurveyObjectType.Point:
                        // The parent should be a point group
                        topElem = TopElement;
                        if (topElem == null || (topElem.ElementType != SurveyObjectType.PointGroup))
                            HandleException(new Exception(Resources.LocalizedStrings.
                                GetString("LandXmlExportInvalidEntry")));
                        else
                        {
                            // Points are added to the point group's MainElements and written out
                            // as a typed CgPoint array when the group closes.
                            target = CreateUpdatePointXml(dataObject);
                            topElem.MainElements.Add(target);
                        }
                        break;

                    case SurveyObjectType.Application:
                        // The parent should be a project
                        topElem = TopElement;
                        if (topElem == null || topElem.ElementType != SurveyObjectType.Project)
                            HandleException(new Exception(Resources.LocalizedStrings.
                                GetString("LandXmlExportInvalidEntry")));
                        else
                        {
                            target = CreateUpdateApplicationXml(dataObject);
                            topElem.MainElements.Add(target);
                        }
                        break;

                    case SurveyObjectType.Units:
                        // The parent should be a project or survey
                        topElem = TopElement;
                        if (topElem == null || (topElem.ElementType != SurveyObjectType.Project &&
                            topElem.ElementType != SurveyObjectType.Survey))
                            HandleException(new Exception(Resources.LocalizedStrings.
                                GetString("LandXmlExportInvalidEntry")));
                        else
                        {
                            target = CreateUpdateUnitsXml(dataObject);
                            // Units and CoordinateSystem under a Project go into the project's
                            // items, but under a Survey they go into SubElements, which end up in
                            // the SurveyHeader.
                            if (topElem.ElementType == SurveyObjectType.Project)
                                topElem.MainElements.Add(target);
                            else
                                topElem.SubElements.Add(target);
                        }
                        break;

                    case SurveyObjectType.CoordinateSystem:
                        // The parent should be a project or survey
                        topElem = TopElement;
                        if (topElem == null || (topElem.ElementType != SurveyObjectType.Project &&
                            topElem.ElementType != SurveyObjectType.Survey))
                            HandleException(new Exception(Resources.LocalizedStrings.
                                GetString("LandXmlExportInvalidEntry")));
                        else
                        {
                            target = CreateUpdateCoorSysXml(dataObject);
                            if (topElem.ElementType == SurveyObjectType.Project)
                                topElem.MainElements.Add(target);
                            else
                                topElem.SubElements.Add(target);
                        }
                        break;

                    case SurveyObjectType.FieldNote:
                        // The parent should be a survey
                        topElem = TopElement;
                        if (topElem == null || topElem.ElementType != SurveyObjectType.Survey)
                            HandleException(new Exception(Resources.LocalizedStrings.
                                GetString("LandXmlExportInvalidEntry")));
                        else
                        {
                            target = CreateUpdateFieldNoteXml(dataObject);
                            // Field notes are collected as survey sub-elements and written into
                            // the SurveyHeader items.
                            topElem.SubElements.Add(target);
                        }
                        break;

                    case SurveyObjectType.GPSAntennaDetails:
                        // The parent should be a survey
                        topElem = TopElement;
                        if (topElem == null || topElem.ElementType != SurveyObjectType.Survey)
                            HandleException(new Exception(Resources.LocalizedStrings.
                                GetString("LandXmlExportInvalidEntry")));
                        else
                        {
                            target = CreateUpdateGPSAntennaDetailsXml(dataObject);

                            // Use the helper method to set the Equipment field with the GPS Antenna
                            LandXMLUtils.SetValueAsObject("Equipment", target, topElem.XmlObject);
                        }
                        break;

                    case SurveyObjectType.GPSReceiverDetails:
                        // The parent should be a survey
                        topElem = TopElement;
                        if (topElem == null || topElem.ElementType != SurveyObjectType.Survey)
                            HandleException(new Exception(Resources.LocalizedStrings.
                                GetString("LandXmlExportInvalidEntry")));
                        else
                        {
                            target = CreateUpdateGPSReceiverDetailsXml(dataObject);

                            // Use the helper method to set the Equipment field with the GPS Receiver
                            LandXMLUtils.SetValueAsObject("Equipment", target, topElem.XmlObject);
                        }
                        break;

                    case SurveyObjectType.InstrumentDetails:
                        // The parent should be a survey
                        topElem = TopElement;
                        if (topElem == null || topElem.ElementType != SurveyObjectType.Survey)
                            HandleException(new Exception(Resources.LocalizedStrings.
                                GetString("LandXmlExportInvalidEntry")));
                        else
                        {
                            target = CreateUpdateInstrumentDetailsXml(dataObject);

                            // Use the helper method to set the Equipment field with the Instrument
                            LandXMLUtils.SetValueAsObject("Equipment", target, topElem.XmlObject);
                        }
                        break;
                }
            }

            // Update the child element into the parent node
            topElem = TopElement;
            // Project is never popped here: RunProcess needs it left on the stack to check it and
            // serialize it. Survey and point group frames pop themselves inside UpdateTopElement,
            // so each nested reader closes exactly the frame it opened, and the parent becomes the
            // top again for the next sibling.
            if (topElem != null && topElem.ElementType != SurveyObjectType.Project)
                UpdateTopElement();
        }

        /// <summary>
        /// Returns the Array element type associated with the point group node
        /// </summary>
        /// <returns>Type of the array elements</returns>
        public Type GetArrayPointsType()
        {
            // The version decides which generated CgPoint type the point group array must use.
            Type arrType = null;

            switch (version)
            {
                case LandXmlFormatType.LandXml100:
                    arrType = typeof(LandXML10.CgPoint);
                    break;
                case LandXmlFormatType.LandXml110:
                    arrType = typeof(LandXML11.CgPoint);
                    break;
                case LandXmlFormatType.LandXml120:
                    arrType = typeof(LandXML12.CgPoint);
                    break;
                default:
                    HandleException(new Exception(Resources.LocalizedStrings.GetString("ExclExportInvalidType")));
                    break;
            }

            return arrType;
        }

        /// <summary>
        /// Updates the element located on top of the FIFO treeElements, inserting
        /// the accumulated nodes located on the node info elements into the
        /// target xml node object.
        /// </summary>
        private void UpdateTopElement()
        {
            StackElementInfo topElem = TopElement;

            // An empty stack, meaning only the sentinel remains, is reported as an invalid entry.
            if (topElem == null)
            {
                HandleException(new Exception(Resources.LocalizedStrings.
                    GetString("LandXmlExportInvalidEntry")));
                return;
            }

            switch (topElem.ElementType)
            {
                case SurveyObjectType.Project:
                    // Nothing is assigned when the list is empty, so the node's Items keep
                    // whatever UpdateFromTo set earlier.
                    if (topElem.MainElements.Count != 0)
                        LandXMLUtils.SetValueAsObject("Items",
                            topElem.MainElements.ToArray(), topElem.XmlObject);
                    break;
                case SurveyObjectType.Survey:
                    if (topElem.MainElements.Count != 0)
                        LandXMLUtils.SetValueAsObject("Items",
                            topElem.MainElements.ToArray(), topElem.XmlObject);

                    // Add the SubItems elements
                    if (topElem.SubElements.Count != 0)
                    {
                        // The sub-elements should be part of the Survey Header

                        // Get the Survey Header and populate the target
                        object surveyHeader = LandXMLUtils.GetValueAsObject("SurveyHeader",
                            topElem.XmlObject);

                        // Sub-elements are dropped if the Survey has no SurveyHeader.
                        // CreateUpdateSurveyXml always creates one.
                        if (surveyHeader != null)
                            LandXMLUtils.SetValueAsObject("Items",
                                topElem.SubElements.ToArray(), surveyHeader);
                    }

                    // Remove the parent
                    treeElements.Pop();
                    break;
                case SurveyObjectType.PointGroup:
                    if (topElem.MainElements.Count != 0)
                        LandXMLUtils.SetValueAsObject("CgPoint",
                            topElem.MainElements.ToArray(GetArrayPointsType()), topElem.XmlObject);

                    // Remove the parent
                    treeElements.Pop();
                    break;
                // Any other type on top is an error and is not popped.
                default:
                    HandleException(new Exception(Resources.LocalizedStrings.
                        GetString("LandXmlExportInvalidEntry")));
                    break;
            }
        }

        #endregion
    }
}
