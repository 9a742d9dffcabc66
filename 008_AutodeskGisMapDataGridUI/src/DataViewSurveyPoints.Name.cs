using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Gis.Map.Survey;

namespace Autodesk.Gis.Map.DataGrid.UI
{
    partial class DataViewSurveyPoints
    {
        public new SurveyPointsDataName DataName { get { return (SurveyPointsDataName)base.DataName; } }

        /// <summary>
        /// The survey points of the view's scope, read from the survey data store's tables: those of the
        /// project named, of its survey named, of the point group named (its point list); with no group and
        /// unclassified points asked for, those of the scope's unnamed point group (with no project, those
        /// in no point group). A name the store does not hold leaves no point.
        /// </summary>
        protected override void Query()
        {
            base.Query();
            SurveyPointsDataName name = DataName;
            long? project = null, survey = null, group = null;
            if (!string.IsNullOrEmpty(name.Project))
                project = IdOf(SurveyEngine.SURVEY_PROJECTCLASS_NAME, r => Is(r, SurveyEngine.OBJECT_NAME_COL_NAME, name.Project));
            if (!string.IsNullOrEmpty(name.Survey))
                survey = IdOf(SurveyEngine.SURVEY_SURVEYCLASS_NAME, r => Is(r, SurveyEngine.OBJECT_NAME_COL_NAME, name.Survey)
                    && Is(r, SurveyEngine.PROJECT_ID_COL_NAME, project));
            if (!string.IsNullOrEmpty(name.PointGroup))
                group = IdOf(SurveyEngine.SURVEY_POINTGROUPCLASS_NAME, r => Is(r, SurveyEngine.OBJECT_NAME_COL_NAME, name.PointGroup)
                    && (project == null || Is(r, SurveyEngine.PROJECT_ID_COL_NAME, project)) && (survey == null || Is(r, SurveyEngine.SURVEY_ID_COL_NAME, survey)));
            bool unclassified = name.ShowUnclassifiedPoints && string.IsNullOrEmpty(name.PointGroup);
            if (!string.IsNullOrEmpty(name.Project) && project == null || !string.IsNullOrEmpty(name.Survey) && survey == null
                || !string.IsNullOrEmpty(name.PointGroup) && group == null)
            {
                Rows.Clear();
                return;
            }
            if (project == null && survey == null && group == null && !unclassified)
                return;
            // A project's or survey's unclassified points are those of its unnamed point group.
            if (unclassified && (project != null || survey != null))
            {
                group = IdOf(SurveyEngine.SURVEY_POINTGROUPCLASS_NAME, r => (Is(r, SurveyEngine.OBJECT_NAME_COL_NAME, null) || Is(r, SurveyEngine.OBJECT_NAME_COL_NAME, ""))
                    && Is(r, SurveyEngine.PROJECT_ID_COL_NAME, project) && Is(r, SurveyEngine.SURVEY_ID_COL_NAME, survey)) ?? -1;
                unclassified = false;
            }
            List<Dictionary<string, object>> links = group != null || unclassified ? ReadClass(SurveyEngine.SURVEY_SCHEMA_NAME + ":" + SurveyEngine.SURVEY_POINTGROUPLISTCLASS_NAME) : null;
            HashSet<long> grouped = links == null ? null : new HashSet<long>(links.Where(l => group == null || Is(l, SurveyEngine.GROUP_ID_COL_NAME, group))
                .Select(l => Convert.ToInt64(l[SurveyEngine.POINT_ID_COL_NAME])));
            Rows.RemoveAll(r => project != null && !Is(r.Values, SurveyEngine.PROJECT_ID_COL_NAME, project)
                || survey != null && !Is(r.Values, SurveyEngine.SURVEY_ID_COL_NAME, survey)
                || group != null && !grouped.Contains(Convert.ToInt64(r.Values[SurveyEngine.OBJECT_ID_COL_NAME]))
                || unclassified && grouped.Contains(Convert.ToInt64(r.Values[SurveyEngine.OBJECT_ID_COL_NAME])));
        }

        /// <summary>The ObjectId of the first row of the store's class the test takes; null for none.</summary>
        private long? IdOf(string className, Func<Dictionary<string, object>, bool> test)
        {
            Dictionary<string, object> row = ReadClass(SurveyEngine.SURVEY_SCHEMA_NAME + ":" + className).FirstOrDefault(test);
            return row == null ? (long?)null : Convert.ToInt64(row[SurveyEngine.OBJECT_ID_COL_NAME]);
        }

        private static bool Is(Dictionary<string, object> row, string column, object value)
        {
            object held;
            if (!row.TryGetValue(column, out held) || held == null)
                return value == null;
            return value != null && (held is string ? held.Equals(value) : Convert.ToInt64(held) == Convert.ToInt64(value));
        }
    }
}
