/*
 * Defines the clickable glyphs drawn on MapSequence activity designers. The abstract base holds
 * the activity, fixed bounds, and two flags: whether the glyph can be activated and whether it
 * slides out. Its OnPaint draws the icon named by the subclass, uncoloured when the glyph can't be
 * activated, and hidden for slide-out glyphs while the mouse is outside a
 * DefaultMapActivityDesigner. ShowInputGlyph opens the activity's input editor. DeleteGlyph asks
 * for confirmation, selects the activity and invokes the Delete command. Both cast the designer to
 * DefaultMapActivityDesigner and reset its ActivityStatus to Initialized.
 */
using System;
using System.ComponentModel.Design;
using System.Drawing;
using System.Text;
using System.Windows.Forms;

using System.Workflow.ComponentModel;
using System.Workflow.Runtime;
using System.Workflow.ComponentModel.Compiler;
using System.Workflow.ComponentModel.Design;

using System.ComponentModel;
using System.Reflection;
using System.Security;
using System.Workflow.ComponentModel.Serialization;


using Autodesk.Gis.Map.Workflow.Services;
using Autodesk.Gis.Map.Workflow.Services.Resources;
using Autodesk.Gis.Map.Workflow.Activities;
using Autodesk.Gis.Map.Workflow.Resource;


using System.Windows;
using Autodesk.Windows;

using System.Windows.Media.Animation;
using System.Windows.Media;
using Autodesk.Gis.Map.Workflow.Services.UI;
using Autodesk.Gis.Map.Workflow.ConfigRuleExport;


namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    internal abstract class MapActivityDesignerGlyph : DesignerGlyph
    {
        protected MapSequence activity = null;
        protected bool isSlideout = false;
        /// <summary>
        /// Manifest resource name of the icon, loaded from this glyph's assembly.
        /// </summary>
        protected abstract string GetImageResourceName();

        protected bool activatable = true;
        public MapActivityDesignerGlyph(MapSequence activity, Rectangle bounds, bool activatable, bool isSlideout)
        {
            this.activity = activity;
            this.activatable = activatable;
            this.bounds = bounds;
            this.isSlideout = isSlideout;
        }

        /// <summary>
        /// GetBounds returns this rectangle whether or not the glyph is activated.
        /// </summary>
        protected Rectangle bounds = new Rectangle();

        public override bool CanBeActivated
        {
            get
            {
                return this.activatable;
            }
        }

        public override Rectangle GetBounds(ActivityDesigner designer, bool activated)
        {
            return this.bounds;
        }

        protected override void OnPaint(Graphics graphics, bool activated, AmbientTheme ambientTheme, ActivityDesigner designer)
        {
            System.Drawing.Imaging.ImageAttributes imAttrs = null;
            if (!CanBeActivated)
            {
                imAttrs = new System.Drawing.Imaging.ImageAttributes();
                // Draws from a single channel, so a glyph that can't be activated shows without
                // its colours.
                imAttrs.SetOutputChannel(System.Drawing.Imaging.ColorChannelFlag.ColorChannelK, System.Drawing.Imaging.ColorAdjustType.Bitmap);
            }
            Rectangle boundsToUse = this.bounds;
            if (isSlideout)
            {
                DefaultMapActivityDesigner d = designer as DefaultMapActivityDesigner;
                if (d != null)
                {
                    if (!d.IsMouseIn)
                    {
                        // An empty rectangle draws nothing, which hides slide-out glyphs until the
                        // mouse enters the designer.
                        boundsToUse = new Rectangle();
                    }
                }
                
            }
            Image i = ImageResourceHelper.GetDrawingImage(System.Reflection.Assembly.GetAssembly(this.GetType()), this.GetImageResourceName());
            // The whole source image is scaled into the target rectangle.
            graphics.DrawImage(i, boundsToUse, 0, 0, i.Width, i.Height, GraphicsUnit.Pixel, imAttrs);
            if (imAttrs != null)
                imAttrs.Dispose();
        }
        /// <summary>
        /// Only a DefaultMapActivityDesigner's View is offered as the provider. For any other
        /// designer this returns null and callers skip their service work.
        /// </summary>
        protected IServiceProvider GetServiceProvider(ActivityDesigner designer)
        {
            DefaultMapActivityDesigner buttonedDesigner = designer as DefaultMapActivityDesigner;
            if (buttonedDesigner != null)
                return buttonedDesigner.View as IServiceProvider;
            return null;
        }
    }


    class ShowInputGlyph : MapActivityDesignerGlyph
    {
        public ShowInputGlyph(MapSequence activity, Rectangle bounds)
            : base(activity, bounds, true, true)
        {
        }

        protected override string GetImageResourceName()
        {
            return "Autodesk.Gis.Map.Workflow.Services.Resources.edit_activity_parameters.ico";
        }

 
        protected override void OnActivate(ActivityDesigner designer)
        {
            MapSequence activity = this.activity;
            if (activity == null)
                return;
            Rectangle r = this.GetBounds(designer, true);
            // The editor opens at the glyph's top-left corner.
            activity.DisplayInputEditor(new System.Drawing.Point(r.X, r.Y));

            ((DefaultMapActivityDesigner)designer).ActivityStatus = ActivityExecutionStatus.Initialized;

        }
    }



    class DeleteGlyph : MapActivityDesignerGlyph
    {
        public DeleteGlyph(MapSequence activity, Rectangle bounds)
            : base(activity, bounds, true, true)
        {
        }

        protected override string GetImageResourceName()
        {
            return "Autodesk.Gis.Map.Workflow.Services.Resources.delete_workflow_activity.ico";
        }

        protected override void OnActivate(ActivityDesigner designer)
        {
            if (this.activity == null)
                return;

            string headerTxt = LocalizedStrings.GetString("DeleteActivityPromptHeader");
            string contentTxt = string.Format(LocalizedStrings.GetString("DeleteActivityPromptText"), activity.DisplayName);
            int result = SimpleUserInteracting.ShowTaskDialog(headerTxt, contentTxt, TaskDialogIcon.Warning, TaskDialogCommonButtons.Yes | TaskDialogCommonButtons.No);

            // Only a dialog result of 6 proceeds to delete. The status reset below runs in every
            // case.
            if (result == 6)
            {
                IServiceProvider dProvider = GetServiceProvider(designer);
                if (dProvider != null)
                {
                    ISelectionService selService = dProvider.GetService(typeof(ISelectionService)) as ISelectionService;
                    if (selService != null)
                    {
                        // The activity is selected first so that Delete applies to it. If it is
                        // already selected, the selection stays as it is, even if it holds other
                        // components.
                        if (!selService.GetComponentSelected(this.activity))
                        {
                            selService.SetSelectedComponents(new object[] { this.activity });
                        }
                    }
                    IMenuCommandService invoker = dProvider.GetService(typeof(IMenuCommandService)) as IMenuCommandService;
                    if (invoker != null)
                    {
                        invoker.GlobalInvoke(StandardCommands.Delete);
                    }
                    // The change is raised after the Delete command has been invoked.
                    ActivityHelper.RaiseComponentChanged(dProvider, this.activity, null, null, null);
                }
            }
            ((DefaultMapActivityDesigner)designer).ActivityStatus = ActivityExecutionStatus.Initialized;
        }

    }
}
