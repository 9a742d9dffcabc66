/*
 * Shows an execution-status glyph on map activity designers while a workflow is monitored. The
 * designer surface calls GetGlyphs for each activity designer, and the glyph chosen depends only
 * on the ActivityStatus that a DefaultMapActivityDesigner reports.
 */
using System;
using System.Collections.Generic;
using System.Workflow.ComponentModel.Design;

namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    public class WorkflowMonitorDesignerGlyphProvider : IDesignerGlyphProvider
    {
        private Dictionary<string, ActivityStatusInfo> activityStatusList;
        /// <summary>
        /// The dictionary is kept as the caller passed it; GetGlyphs reads status from the designer
        /// itself.
        /// </summary>
        public WorkflowMonitorDesignerGlyphProvider(Dictionary<string, ActivityStatusInfo> activityStatusList)
        {
            this.activityStatusList = activityStatusList;
        }

        #region IDesignerGlyphProvider Members

        ActivityDesignerGlyphCollection IDesignerGlyphProvider.GetGlyphs(ActivityDesigner activityDesigner)
        {
            ActivityDesignerGlyphCollection _glyphs = new ActivityDesignerGlyphCollection();
            DefaultMapActivityDesigner defEditor = activityDesigner as DefaultMapActivityDesigner;
            // Designers of any other type get an empty collection, so they show no status glyph.
            if (defEditor == null) return _glyphs;

            // Each status maps to at most one glyph drawn in StatusGlyphRect; Initialized,
            // Canceling and Compensating add nothing. Any exception is swallowed, and because the
            // Add call comes last, a failure returns an empty collection.
            try
            {
                if (defEditor.ActivityStatus == System.Workflow.ComponentModel.ActivityExecutionStatus.Closed)
                {
                    _glyphs.Add(new CompletedStatusGlyph(defEditor.StatusGlyphRect));
                }
                else if (defEditor.ActivityStatus == System.Workflow.ComponentModel.ActivityExecutionStatus.Executing)
                {
                    _glyphs.Add(new ExecutingStatusGlyph(defEditor.StatusGlyphRect));
                }
                else if (defEditor.ActivityStatus == System.Workflow.ComponentModel.ActivityExecutionStatus.Faulting)
                {
                    _glyphs.Add(new FaultingStatusGlyph(defEditor.StatusGlyphRect));
                }

            }
            catch (Exception )
            { }
             
            return _glyphs;
        }


        #endregion
    }
}
