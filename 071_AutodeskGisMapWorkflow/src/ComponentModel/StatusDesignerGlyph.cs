/*
 * Status icons drawn on a workflow designer, one type for each status: executing, completed and
 * faulting. They share a base that passes no activity, so each icon is fixed and depends on
 * neither sequence nor state. Clicking the completed or faulting icon opens a status popup at the
 * mouse pointer. The completed popup shows a localized success message, and the faulting popup
 * shows the designer's own status text.
 */
using System;
using System.Drawing;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;

using Autodesk.Gis.Map.Workflow.Resource;

namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    /// <summary>
    /// Base class for workflow status glyphs
    /// </summary>
    abstract class StatusDesignerGlyph : MapActivityDesignerGlyph
    {
        /// <summary>
        /// No activity is passed to the base, so these glyphs draw only fixed icons and read any
        /// text from the designer argument.
        /// </summary>
        public StatusDesignerGlyph(Rectangle bounds)
            : base(null, bounds, true, false)
        {
        }
    }

    sealed class ExecutingStatusGlyph : StatusDesignerGlyph
    {
        public ExecutingStatusGlyph(Rectangle bounds)
            : base(bounds)
        {
        }

        protected override String GetImageResourceName()
        {
            return "Autodesk.Gis.Map.Workflow.Services.Resources.activity_in_progress.ico";
        }
    }

    sealed class CompletedStatusGlyph : StatusDesignerGlyph
    {
        public CompletedStatusGlyph(Rectangle bounds)
            : base(bounds)
        {
        }

        protected override String GetImageResourceName()
        {
            return "Autodesk.Gis.Map.Workflow.Services.Resources.successful_activity.ico";
        }

        protected override void OnActivate(System.Workflow.ComponentModel.Design.ActivityDesigner designer)
        {
            MapActivityDesignerStatusPopup popup = new MapActivityDesignerStatusPopup();
            // The success text is looked up in the localized strings, not read from the activity.
            popup.ActivityStatus = LocalizedStrings.GetString("ActivitySuccessStatus");

            // The popup is placed at the mouse pointer and set to close when focus leaves it. It
            // opens only after these two settings are made.
            popup.Placement = PlacementMode.MousePoint;
            popup.StaysOpen = false;
            popup.IsOpen = true;
        }
    }

    sealed class FaultingStatusGlyph : StatusDesignerGlyph
    {
        public FaultingStatusGlyph(Rectangle bounds)
            : base(bounds)
        {
        }

        protected override String GetImageResourceName()
        {
            return "Autodesk.Gis.Map.Workflow.Services.Resources.activity_error.ico";
        }

        protected override void OnActivate(System.Workflow.ComponentModel.Design.ActivityDesigner designer)
        {
            MapActivityDesignerStatusPopup popup = new MapActivityDesignerStatusPopup();

            DefaultMapActivityDesigner mapDesigner = designer as DefaultMapActivityDesigner;
            // The error message comes from the designer's StatusText, so it shows whatever text
            // that designer holds for its last run.
            popup.ActivityStatus = mapDesigner.StatusText;

            popup.Placement = PlacementMode.MousePoint;
            popup.StaysOpen = false;
            popup.IsOpen = true;
        }
    }
}
