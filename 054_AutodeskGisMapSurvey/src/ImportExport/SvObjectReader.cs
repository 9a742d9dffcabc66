/*
 * Walks a survey project, survey or point group as a sequence of export objects, using a stack of
 * pending entries in each reader. Constructors push the entries to visit, and ReadNext pops them;
 * an entry holding just a list is stepped through element by element, with ProcessCollectionObject
 * wrapping each element. GetObject returns the current wrapper, swapping in registered project,
 * units or coordinate system replacements, and GetNestedObjects builds a child reader over the
 * current object's contents. Every reader of one walk shares an ExportDescriptor whose point
 * tables pass state between readers, so output depends on the order nested readers are read.
 */
#region Using directives

using System;
using System.Collections.Generic;
using System.Collections;
using System.Text;

using Autodesk.Gis.Map.Survey.ImportExport.Utils;
using static Autodesk.Gis.Map.Survey.ImportExport.Utils.SvObjectLoader;
using Autodesk.Gis.Map.Survey.Resources;

#endregion Using directives

namespace Autodesk.Gis.Map.Survey.ImportExport
{

    public class SvObjectReader
    {
        /// <summary>
        /// Controls how list elements are handled: None records first sightings and flags repeats
        /// as references, AddRef flags every point as a reference and records it, and Ignore only
        /// wraps.
        /// </summary>
        private enum ObjectProcessType
        {
            None,
            AddRef,
            Ignore
        }
        /// <summary>
        /// One stack entry holds either a single object (MainObject set) or a list to step through
        /// (MainObject null, ChildObjects set); while a list is read, ReadNext overwrites
        /// MainObject with the current element's wrapper. A nameless point group carries both, so
        /// it is returned as one object and its list is read through GetNestedObjects.
        /// </summary>
        private class StackItemInfo
        {
            public SurveyIoObject MainObject;
            public IList ChildObjects;
            public StackItemInfo(SurveyIoObject mainObject, IList childObjects)
            {
                MainObject = mainObject;
                ChildObjects = childObjects;
            }
            public virtual ObjectProcessType ProcessType
            {
                get { return ObjectProcessType.None; }
            }
        }
        private class StackSvBaseItemInfo : StackItemInfo
        {
            public StackSvBaseItemInfo(SurveyIoObject mainObject, IList childObjects)
                : base(mainObject, childObjects)
            {
            }
            public override ObjectProcessType ProcessType
            {
                get { return ObjectProcessType.AddRef; }
            }
        }
        private class StackNoProcessItemInfo : StackItemInfo
        {
            public StackNoProcessItemInfo(SurveyIoObject mainObject, IList childObjects)
                :
                base(mainObject, childObjects)
            {
            }
            public override ObjectProcessType ProcessType
            {
                get { return ObjectProcessType.Ignore; }
            }
        }
        #region Fields

        private SurveyEngine engine;
        /// <summary>
        /// Because this is a stack, entries are read in the reverse of the order the constructors
        /// push them.
        /// </summary>
        private Stack<StackItemInfo> treeElements = new Stack<StackItemInfo>();
        private StackItemInfo activeObject;
        private IList activeObjectLst;
        /// <summary>
        /// -1 means no list is being stepped through; otherwise it is the index in activeObjectLst
        /// of the element now held in activeObject.MainObject.
        /// </summary>
        private int pointIndex = -1;
        private ExportDescriptor exportDescriptor;
        #endregion Fields

        #region Constructors
        /// <summary>
        /// Starts with the project itself as the only entry, so the first ReadNext yields the
        /// project and its contents come from GetNestedObjects; the Survey and point group
        /// constructors go straight to the contents instead.
        /// </summary>
        public SvObjectReader(SurveyEngine engine, SurveyProject svObject, 
            ExportDescriptor exportDescriptor)
        {
            this.engine = engine;
            this.exportDescriptor = exportDescriptor;
            treeElements.Push(new StackItemInfo(
                SurveyObjectCreator.GenerateIoObject(svObject), null));
        }
        public SvObjectReader(SurveyEngine engine, Survey svObject, 
            ExportDescriptor exportDescriptor) :
            this(engine, SurveyObjectCreator.GenerateIoObject(svObject), exportDescriptor, 
                ObjectProcessType.None)
        {
        }
        public SvObjectReader(SurveyEngine engine, SurveyPointGroup svObject, 
            ExportDescriptor exportDescriptor) :
            this(engine, SurveyObjectCreator.GenerateIoObject(svObject), exportDescriptor, 
                ObjectProcessType.None)
        {
        }
        private SvObjectReader(IList points, ExportDescriptor exportDescriptor) :
            this(points, exportDescriptor, ObjectProcessType.None)
        {
        }
        /// <summary>
        /// Reader over a plain list with no engine, used for point lists; a null or empty list
        /// leaves the stack empty, so the first ReadNext returns false.
        /// </summary>
        private SvObjectReader(IList points, 
            ExportDescriptor exportDescriptor, ObjectProcessType prType)
        {
            this.exportDescriptor = exportDescriptor;
            if (points != null && points.Count != 0)
            {
                switch (prType)
                {
                    case ObjectProcessType.None:
                        this.treeElements.Push(new StackItemInfo(null, points));
                        break;
                    case ObjectProcessType.AddRef:
                        this.treeElements.Push(new StackSvBaseItemInfo(null, points));
                        break;
                    case ObjectProcessType.Ignore:
                        this.treeElements.Push(new StackNoProcessItemInfo(null, points));
                        break;
                }               
            }
        }
        private SvObjectReader(SurveyEngine engine, ISurveyIoObject obj, ExportDescriptor exportDescriptor)
            :
            this(engine, obj, exportDescriptor, ObjectProcessType.None)
        {
        }
        private SvObjectReader(SurveyEngine engine, ISurveyIoObject obj, 
            ExportDescriptor exportDescriptor, ObjectProcessType prType)
        {
            this.engine = engine;
            this.exportDescriptor = exportDescriptor;
            // Project contents are pushed in this order: the first group with a null Name (with
            // its points), coordinate system, units, application, selected point groups, then
            // selected surveys. Popping reverses this, so surveys are read first and the nameless
            // group is reached last.
            if (obj.SurveyObjectType == SurveyObjectType.Project)
            {
                SurveyProject project = obj.SurveyObject as SurveyProject;
                SurveyPointGroupCollection pgs = project.PointGroups;
                SurveyPointGroup nullableName = null;
                // Only the first group with a null Name is taken; it is removed from the
                // collection so the selection loop below does not push it a second time.
                foreach(SurveyPointGroup pg in pgs)
                {
                    if (pg.IsNull("Name"))
                    {
                        nullableName = pg;
                        break;
                    }
                }
                if (nullableName != null)
                {
                    pgs.Remove(nullableName);
                    SurveyPointCollection points = nullableName.Points;
                    // Pushed with ProcessType None, so GetNestedObjects later exports the points
                    // in it that no earlier reader recorded, together with all points queued in
                    // RefAddedPoints.
                    this.treeElements.Push(new StackItemInfo(
                        SurveyObjectCreator.GenerateIoObject(nullableName), points));
                }
                SurveyCoordinateSystem cs = project.CoordinateSystem;
                if (cs != null)
                    this.treeElements.Push(new StackItemInfo(
                        SurveyObjectCreator.GenerateIoObject(cs), null));
                SurveyUnits uns = project.Units;
                if (uns != null)
                    this.treeElements.Push(new StackItemInfo(
                        SurveyObjectCreator.GenerateIoObject(uns), null));
                SurveyApplication app = project.Application;
                if (app != null)
                    this.treeElements.Push(new StackItemInfo(
                        SurveyObjectCreator.GenerateIoObject(app), null));
                
                // Without a descriptor, or on a full export, every group is pushed; otherwise only
                // groups with a non-null SelectedPointGroups entry are pushed.
                foreach (SurveyPointGroup pg in pgs)
                    if (exportDescriptor == null || exportDescriptor.IsFullExport ||
                        exportDescriptor.SelectedPointGroups[pg.ObjectId] != null)
                    this.treeElements.Push(new StackItemInfo(
                        SurveyObjectCreator.GenerateIoObject(pg), null));
                
                foreach (Survey form in project.Surveys)
                    if (exportDescriptor == null || exportDescriptor.IsFullExport ||
                        exportDescriptor.SelectedSurveys[form.ObjectId] != null)
                    this.treeElements.Push(new StackItemInfo(
                        SurveyObjectCreator.GenerateIoObject(form), null));
            }
            else if (obj.SurveyObjectType == SurveyObjectType.Survey)
            {
                Survey form = obj.SurveyObject as Survey;
                SurveyPointGroupCollection pgs = form.PointGroups;
                SurveyPointGroup nullableName = null;
                foreach (SurveyPointGroup pg in pgs)
                {
                    if (pg.IsNull("Name"))
                    {
                        nullableName = pg;
                        break;
                    }
                }
                // Inside a survey the nameless group is pushed only when it has points, and as
                // AddRef, so its points are flagged as references and queued in RefAddedPoints for
                // the project-level nameless group.
                if (nullableName != null)
                {
                    pgs.Remove(nullableName);
                    SurveyPointCollection points = nullableName.Points;
                    if (points.Count != 0)
                        this.treeElements.Push(new StackSvBaseItemInfo(
                            SurveyObjectCreator.GenerateIoObject(nullableName), points));
                }
                
                SurveyCoordinateSystem cs = form.CoordinateSystem;
                if (cs != null)
                    this.treeElements.Push(new StackItemInfo(
                        SurveyObjectCreator.GenerateIoObject(cs), null));
                SurveyUnits uns = form.Units;
                if (uns != null)
                    this.treeElements.Push(new StackItemInfo(
                        SurveyObjectCreator.GenerateIoObject(uns), null));
                SurveyGPSAntennaDetails antenna = form.GPSAntennaDetails;
                if (antenna != null)
                    this.treeElements.Push(new StackItemInfo(
                        SurveyObjectCreator.GenerateIoObject(antenna), null));
                SurveyGPSReceiverDetails receiver = form.GPSReceiverDetails;
                if (receiver != null)
                    this.treeElements.Push(new StackItemInfo(
                        SurveyObjectCreator.GenerateIoObject(receiver), null));
                SurveyInstrumentDetails insturment = form.InstrumentDetails;
                if (insturment != null)
                    this.treeElements.Push(new StackItemInfo(
                        SurveyObjectCreator.GenerateIoObject(insturment), null));
                SurveyFieldNoteCollection fn = form.FieldNotes;
                // Field notes are pushed as a bare list, so each note is read as a separate object
                // at this level.
                if (fn != null && fn.Count != 0)
                    this.treeElements.Push(new StackItemInfo(null, fn));
                
                // Survey point groups become AddRef entries without a list; GetNestedObjects
                // passes that process type on, so their points are exported as references and
                // queued.
                foreach (SurveyPointGroup pg in pgs)
                    if (exportDescriptor == null || exportDescriptor.IsFullExport ||
                        exportDescriptor.SelectedPointGroups[pg.ObjectId] != null)
                    this.treeElements.Push(new StackSvBaseItemInfo(
                        SurveyObjectCreator.GenerateIoObject(pg), null));
            }
            else if (obj.SurveyObjectType == SurveyObjectType.PointGroup)
            {
                SurveyPointGroup pointGroup = obj.SurveyObject as SurveyPointGroup;
                SurveyPointCollection points = pointGroup.Points;
                // A group without points pushes nothing, leaving the reader empty.
                if (points != null && points.Count != 0)
                {
                    switch(prType)
                    {
                        case ObjectProcessType.None:
                            this.treeElements.Push(new StackItemInfo(null, points));
                            break;
                        case ObjectProcessType.AddRef:
                            this.treeElements.Push(new StackSvBaseItemInfo(null, points));
                            break;
                        case ObjectProcessType.Ignore:
                            this.treeElements.Push(new StackNoProcessItemInfo(null, points));
                            break;
                    }                    
                }
            }
        }
        #endregion Constructors

        #region Public methods
        /// <summary>
        /// Moves to the next object and returns whether one is current. While a list entry is
        /// active, each call moves pointIndex forward and wraps the next element into the same
        /// entry; once the list runs out, the entry is cleared and the next stack entry is popped.
        /// Example: a list of 3 points yields them at indexes 0, 1 and 2, and the fourth call moves
        /// on to the next entry.
        /// </summary>
        public bool ReadNext()
        {
            if (activeObjectLst != null && activeObject != null)
            {
                pointIndex++;
                if (pointIndex < activeObjectLst.Count)
                {
                    activeObject.MainObject = 
                        ProcessCollectionObject(activeObjectLst[pointIndex], activeObject.ProcessType);
                    // A null wrapper makes this call return false even though elements may remain.
                    return activeObject.MainObject != null;
                }
                else
                {
                    // Reset so that the entry popped below starts a fresh pass; MainObject is
                    // cleared because it held the last element.
                    pointIndex = -1;
                    activeObjectLst = null;
                    activeObject.MainObject = null;
                }
            }

            object element = this.treeElements.Count != 0 ? this.treeElements.Pop() : null;
            activeObject = element as StackItemInfo;
            if (activeObject != null)
            {
                // An entry that has both a MainObject and a list is not stepped through here; its
                // list is used only by GetNestedObjects.
                if (activeObject.MainObject == null && activeObject.ChildObjects != null)
                {
                    activeObjectLst = activeObject.ChildObjects;
                    // An empty list leaves MainObject null, so the call returns false even if more
                    // entries remain on the stack.
                    if (activeObjectLst.Count != 0)
                    {
                        pointIndex = 0;
                        activeObject.MainObject =
                            ProcessCollectionObject(activeObjectLst[pointIndex], activeObject.ProcessType);
                    }
                }
            }
            return activeObject != null && activeObject.MainObject != null;
        }
        /// <summary>
        /// Wraps one list element for export. It uses the descriptor's converter, which the Ignore,
        /// AddRef and None paths all need; without a descriptor the plain wrapper is returned.
        /// </summary>
        private SurveyIoObject ProcessCollectionObject(object collObject, ObjectProcessType prType)
        {
            if (exportDescriptor == null)
                return SurveyObjectCreator.GenerateIoObject(collObject);
            SurveyBasePointIo newObj = null;
            switch(prType)
            {               
                case ObjectProcessType.Ignore:
                    newObj = SurveyObjectCreator.GenerateIoObject(collObject,
                        exportDescriptor.Converter) as SurveyBasePointIo;
                    break;
                case ObjectProcessType.AddRef:
                    newObj = SurveyObjectCreator.GenerateIoObject(collObject,
                        exportDescriptor.Converter) as SurveyBasePointIo;
                    if (newObj != null)
                    {
                        SurveyPoint point = collObject as SurveyPoint;
                        if (point != null)
                        {
                            // AddRef flags the point as a reference and records it in both tables,
                            // so later None readers treat it as already seen and the project-level
                            // nameless group still exports it.
                            newObj.IsReferencePoint = true;
                            exportDescriptor.RefAddedPoints[point.ObjectId] = point;
                            exportDescriptor.ProcessedPoints[point.ObjectId] = point;
                        }
                    }
                    break;  
                case ObjectProcessType.None:
                    newObj = SurveyObjectCreator.GenerateIoObject(collObject,
                        exportDescriptor.Converter) as SurveyBasePointIo;
                    if (newObj != null)
                    {
                        SurveyPoint point = collObject as SurveyPoint;
                        if (point != null)
                        {
                            // None records the first sighting of each point id, and any later
                            // sighting of the same id is flagged as a reference. Example: id 7
                            // read first in group A and then in group B is unflagged in A and
                            // flagged in B.
                            if (exportDescriptor.ProcessedPoints.ContainsKey(point.ObjectId))
                            {
                                //referenced point
                                newObj.IsReferencePoint = true;
                            }
                            else
                            {
                                exportDescriptor.ProcessedPoints[point.ObjectId] = point;
                            }
                        }
                    }
                    break;                
            }
            // Any element whose converter-aware wrapper is not a SurveyBasePointIo falls back to
            // the plain wrapper.
            if(newObj == null)
                return SurveyObjectCreator.GenerateIoObject(collObject);
            return newObj;
        }
        /// <summary>
        /// Returns the current object, or a registered replacement where one applies; throws when
        /// no object is current, such as before the first ReadNext or after it returned false.
        /// </summary>
        public SurveyIoObject GetObject()
        {
            if (activeObject == null || activeObject.MainObject == null)
                throw new Exception(LocalizedStrings.GetString("ExcInvalisReaderState"));
            if (exportDescriptor != null)
            {
                switch (activeObject.MainObject.SurveyObjectType)
                {
                    case SurveyObjectType.Project:
                        // The project replacement is looked up by the project's ObjectId and
                        // wrapped without further change.
                        if (exportDescriptor.IsAnyOverrideObject(SurveyObjectType.Project))
                        {
                            ISurveyIoObject proj = activeObject.MainObject;
                            SurveyProject svProject = proj.SurveyObject as SurveyProject;
                            if (svProject != null)
                            {
                                object overridenProject = exportDescriptor.GetOverrideObject(
                                    SurveyObjectType.Project, svProject.ObjectId);
                                if (overridenProject != null)
                                {
                                    return SurveyObjectCreator.GenerateIoObject(overridenProject);
                                }
                            }
                        }
                        break;
                    case SurveyObjectType.Units:
                        // Units replacements need a converter; the replacement is wrapped through
                        // the overload taking false and then updated from the converter's
                        // ExportUnits by SurveyObjectUpdater.UpdateFromTo.
                        if ( exportDescriptor.Converter != null
                            && exportDescriptor.IsAnyOverrideObject(SurveyObjectType.Units))
                        {
                            ISurveyIoObject proj = activeObject.MainObject;
                            SurveyUnits units = proj.SurveyObject as SurveyUnits;
                            if (units != null)
                            {
                                object overridenProject = exportDescriptor.GetOverrideObject(
                                    SurveyObjectType.Units, units.ObjectId);
                                if (overridenProject != null)
                                {
                                    SurveyIoObject ioProject =
                                        SurveyObjectCreator.GenerateIoObject(overridenProject, false);
                                    SvUnits fromUnits = exportDescriptor.Converter.ExportUnits;
                                    SurveyObjectUpdater.UpdateFromTo(fromUnits, ioProject);
                                    return ioProject;
                                }
                            }
                        }
                        break;
                    case SurveyObjectType.CoordinateSystem:
                        // GetOverrideObject returns null when nothing was registered, so without a
                        // replacement the original is returned; otherwise the replacement is
                        // updated from the converter's DestinationCoordSys.
                        if (exportDescriptor.Converter != null)
                        {
                            ISurveyIoObject proj = activeObject.MainObject;
                            SurveyCoordinateSystem cs = proj.SurveyObject as SurveyCoordinateSystem;
                            if (cs != null)
                            {
                                object overridenCoordSystem = exportDescriptor.GetOverrideObject(
                                    SurveyObjectType.CoordinateSystem, cs.ObjectId);
                                if (overridenCoordSystem != null)
                                {
                                    SurveyIoObject ioCS =
                                        SurveyObjectCreator.GenerateIoObject(overridenCoordSystem, false);
                                    SvCoordinateSystem coordSystem = exportDescriptor.Converter.DestinationCoordSys;
                                    SurveyObjectUpdater.UpdateFromTo(coordSystem, ioCS);
                                    return ioCS;
                                }
                            }
                        }
                        break;

                }
            }
            // Without a descriptor, or when no replacement applies, the wrapper produced by
            // ReadNext is returned unchanged.
            return activeObject.MainObject;
        }
        /// <summary>
        /// Tells whether GetNestedObjects can yield children: true for projects, surveys and point
        /// groups. It throws in the same states as GetObject.
        /// </summary>
        public bool IsNested()
        {
            if (activeObject == null || activeObject.MainObject == null)
                throw new Exception(LocalizedStrings.GetString("ExcInvalisReaderState"));
            SurveyObjectType t = activeObject.MainObject.SurveyObjectType;
            return t == SurveyObjectType.Project ||
                t == SurveyObjectType.Survey ||
                t == SurveyObjectType.PointGroup;
        }
        /// <summary>
        /// Builds a child reader for the current object that shares this reader's descriptor;
        /// returns null for object types without children, and also when there is nothing left to
        /// read.
        /// </summary>
        public SvObjectReader GetNestedObjects()
        {
            if (activeObject == null)
                throw new Exception(LocalizedStrings.GetString("ExcInvalisReaderState"));

            SvObjectReader reader = null;

            ISurveyIoObject svObject = activeObject.MainObject;
            if (svObject == null)
                return null;
            switch (svObject.SurveyObjectType)
            {
                case SurveyObjectType.Project:
                case SurveyObjectType.Survey:
                    // Uses the private constructor, which pushes the project's or survey's
                    // contents.
                    reader = new SvObjectReader(engine, svObject, exportDescriptor);
                    break;
                case SurveyObjectType.PointGroup:
                    if (activeObject.ChildObjects != null)
                    {
                        // A survey's nameless group carries its points and AddRef, so they are
                        // read as references.
                        if (activeObject.ProcessType == ObjectProcessType.AddRef)
                        {
                            reader = new SvObjectReader(activeObject.ChildObjects, exportDescriptor, 
                                ObjectProcessType.AddRef);
                        }
                        else
                        {
                            // Project-level nameless group: returns null at once when it has no
                            // points and nothing is queued.
                            if (activeObject.ChildObjects.Count == 0 && 
                                exportDescriptor.RefAddedPoints.Count == 0)
                                return null;
                            // Points of this group that no earlier reader recorded join the queued
                            // reference points; the queue is keyed by ObjectId, so each point
                            // appears once.
                            foreach (SurveyPoint point in activeObject.ChildObjects)
                            {
                                if (!exportDescriptor.ProcessedPoints.ContainsKey(point.ObjectId))
                                {
                                    exportDescriptor.RefAddedPoints[point.ObjectId] = point;
                                }
                            }
                            {
                                System.Collections.ArrayList points = 
                                    new System.Collections.ArrayList(exportDescriptor.RefAddedPoints.Values);
                                // The queue is copied and then cleared, so a later group starts
                                // empty; the copy is read with Ignore, so these points are neither
                                // flagged nor recorded again. If the copy is empty, null is
                                // returned.
                                exportDescriptor.RefAddedPoints.Clear();
                                if (points.Count != 0)
                                {
                                    reader = new SvObjectReader(points, exportDescriptor, 
                                        ObjectProcessType.Ignore);
                                }
                            }
                        }
                    }
                    else
                    {
                        // A group without a list rereads its own points with the entry's process
                        // type, which is None at project level and AddRef inside a survey.
                        reader = new SvObjectReader(engine, svObject, exportDescriptor, activeObject.ProcessType);
                    }
                    break;
            }

            return reader;
        }

        #endregion Public methods

        #region Internal method
        internal ExportDescriptor ExportDescriptor
        {
            get { return exportDescriptor; }
        }
        #endregion Internal methods
    }
}
