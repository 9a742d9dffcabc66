/*
 * Holds the settings and shared bookkeeping that SvObjectReader reads while walking a survey
 * project: which point groups and surveys are selected, replacement objects keyed by type and id,
 * the units and coordinate converter, and two point tables. Nested readers get the same instance,
 * so these tables build up across the whole walk.
 */
#region Using directives

using System;
using System.Collections;

#endregion Using directives

namespace Autodesk.Gis.Map.Survey.ImportExport
{
    public class ExportDescriptor
    {
        #region Fields

        private ICoordUnitsConverter converter;
        private long landXmlId;
        private bool isFullExport;
        
        /// <summary>
        /// Callers fill these tables. The reader treats a group or survey as selected when the
        /// entry for its ObjectId is non-null, so a null value counts as unselected unless
        /// IsFullExport is set.
        /// </summary>
        private Hashtable selectedPointGroups = new System.Collections.Hashtable();
        private Hashtable selectedSurveys = new System.Collections.Hashtable();
        /// <summary>
        /// Two-level table that maps a survey object type to a Hashtable of object id and
        /// replacement object.
        /// </summary>
        private Hashtable overrideObjects = new System.Collections.Hashtable();
        /// <summary>
        /// Both tables are keyed by point ObjectId with the point as value. SvObjectReader fills
        /// them: processed points are those a None or AddRef reader has already wrapped, and
        /// ref-added points are queued for the project-level nameless group.
        /// </summary>
        private Hashtable processedPoints = new System.Collections.Hashtable();
        private Hashtable refAddedPoints = new System.Collections.Hashtable();
        #endregion Fields

        #region Constructors

        public ExportDescriptor(long landXmlId)
        {
            this.landXmlId = landXmlId;
        }

        #endregion Constructors

        #region Properties

        public Hashtable SelectedPointGroups
        {
            get { return selectedPointGroups; }
        }

        public Hashtable SelectedSurveys
        {
            get { return selectedSurveys; }
        }

        /// <summary>
        /// True once any replacement was added for the type, because the inner table is created on
        /// the first add and never removed.
        /// </summary>
        public bool IsAnyOverrideObject(SurveyObjectType type)
        {
            return overrideObjects[type] as Hashtable != null;
        }

        public void AddOverrideObject(SurveyObjectType type, long objectId, object value)
        {
            Hashtable objs = overrideObjects[type] as Hashtable;
            if (objs == null)
            {
                objs = new Hashtable();
                overrideObjects.Add(type, objs);
            }
            // The first value added for an id wins, and later adds for the same type and id are
            // ignored rather than throwing.
            if(!objs.ContainsKey(objectId))
                objs.Add(objectId, value);
        }

        public object GetOverrideObject(SurveyObjectType type, long objectId)
        {
            object res = null;
            Hashtable objs = overrideObjects[type] as Hashtable;
            // Returns null when nothing was registered for the type or the id, because the
            // Hashtable indexer yields null for a missing key.
            if (objs != null)
                res = objs[objectId];
            return res;
        }

        public ICoordUnitsConverter Converter
        {
            get { return converter; }
            set { converter = value; }
        }
        internal Hashtable ProcessedPoints
        {
            get { return processedPoints; }
        }
        internal Hashtable RefAddedPoints
        {
            get { return refAddedPoints; }
        }
        public bool IsFullExport
        {
            get { return isFullExport; }
            set { isFullExport = value; }
        }
        public long LandXmlId
        {
            get { return landXmlId; }
        }
        #endregion Properties
    }
}
