/*
 * Shows a clickable icon on a MapSequence that switches the sequence's Enabled flag and draws an
 * enable or disable icon to match it. On a click it flips the flag, redraws a
 * DefaultMapActivityDesigner and raises a component-change notice for "Enabled". It then resets
 * that designer's status to Initialized.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Design;
using System.Workflow.Activities;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Design;
using System.Windows.Controls.Primitives;

using Autodesk.Gis.Map.Workflow.Services;
using Autodesk.Gis.Map.Workflow.Resource;


namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    /// <summary>
    /// This glyph toggles whether the sequence is enabled
    /// </summary>
    internal class EnableDisableGlyph : MapActivityDesignerGlyph
    {
        public EnableDisableGlyph(MapSequence activity, System.Drawing.Rectangle bounds)
            : base(activity, bounds, true, true)
        {
        }

        /// <summary>
        /// Get current image by given sequence object's state
        /// </summary>
        /// <returns></returns>
        protected override string GetImageResourceName()
        {
            return activity.Enabled ? "Autodesk.Gis.Map.Workflow.Services.Resources.enable_activity.ico" : "Autodesk.Gis.Map.Workflow.Services.Resources.disable_activity.ico";
        }

        /// <summary>
        /// Toggle the sequence's enabled state
        /// </summary>
        protected override void OnActivate(ActivityDesigner designer)
        {
            // With no sequence attached, the click does nothing and no change notice is raised.
            if (this.activity == null)
                return;

            // The flag is flipped before the redraw, so GetImageResourceName reads the new value.
            this.activity.Enabled = !this.activity.Enabled;

            DefaultMapActivityDesigner mapDesigner = designer as DefaultMapActivityDesigner;
            if (mapDesigner != null)
            {
                // refresh activity designer
                mapDesigner.RefreshDesigner();
            }

            IServiceProvider serviceProvider = base.GetServiceProvider(designer);
            // The flag is already flipped, so the old value is rebuilt as its negation: after a
            // true-to-false toggle this reports old true, new false.
            ActivityHelper.RaiseComponentChanged(serviceProvider, activity, "Enabled", !this.activity.Enabled, this.activity.Enabled);

            // Only a DefaultMapActivityDesigner gets the status reset; any other designer still
            // gets the flag flip and the change notice.
            if (mapDesigner != null)
                mapDesigner.ActivityStatus = ActivityExecutionStatus.Initialized;
        }
    }
}
