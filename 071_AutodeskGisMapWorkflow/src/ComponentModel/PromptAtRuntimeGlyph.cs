/*
 * Shows a clickable icon on a MapSequence that switches whether the sequence prompts for
 * parameters at runtime, picking one of two icons from that flag. A click flips the flag and then,
 * only for a DefaultMapActivityDesigner, revalidates the sequence and redraws. It then raises a
 * component-change notice for "PromptAtRuntime" and resets that designer's status to Initialized.
 */
using System;
using System.Windows;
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
    /// This glyph toggles whether the sequence prompts for parameters at runtime
    /// </summary>
    internal class PromptAtRuntimeGlyph : MapActivityDesignerGlyph
    {
        public PromptAtRuntimeGlyph(MapSequence activity, System.Drawing.Rectangle bounds)
            : base(activity, bounds, true, true)
        {
        }

        /// <summary>
        /// Get current image by given sequence object's state
        /// </summary>
        /// <returns></returns>
        protected override string GetImageResourceName()
        {
            return activity.PromptAtRuntime ? "Autodesk.Gis.Map.Workflow.Services.Resources.prompt_options.ico" : "Autodesk.Gis.Map.Workflow.Services.Resources.do_not_prompt_for_parameters.ico";
        }

        /// <summary>
        /// Toggle the sequence's prompt at runtime state
        /// </summary>
        protected override void OnActivate(ActivityDesigner designer)
        {
            MapSequence sequence = this.activity;
            // With no sequence, the click is ignored and no change notice is raised.
            if ( sequence == null)
                return;

            // The toggle must come first, because both the validation and the redraw below read
            // the new flag.
            sequence.PromptAtRuntime = !sequence.PromptAtRuntime;

            DefaultMapActivityDesigner mapDesigner = designer as DefaultMapActivityDesigner;
            if (mapDesigner != null)
            {
                // Validation runs before the redraw, so the redrawn designer reflects the result
                // of the new prompting setting.
                sequence.ValidateActivity();

                // refresh activity designer
                mapDesigner.RefreshDesigner();
            }

            IServiceProvider serviceProvider = base.GetServiceProvider(designer);
            // The old value is the negation of the current flag; turning prompting on reports old
            // false, new true.
            ActivityHelper.RaiseComponentChanged(serviceProvider, activity, "PromptAtRuntime", !sequence.PromptAtRuntime, sequence.PromptAtRuntime);

            // Only a DefaultMapActivityDesigner has its status reset; other designers still get
            // the toggle and the change notice.
            if (mapDesigner != null)
                mapDesigner.ActivityStatus = ActivityExecutionStatus.Initialized;
        }
    }
}
