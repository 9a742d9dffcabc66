/*
 * Highlights, or removes the highlight from, a set of map features as a workflow step.
 * SelectedFeatures is a bindable selection set. Highlight is a plain enum field that the
 * constructor sets to Highlight. At run time SubExecute checks that the selection is set and
 * passes it to the matching AcMapFeatureEntityService call. InitializeValidation also lists
 * SelectedFeatures as required for design-time checks.
 */
using System;
using OSGeo.MapGuide;
using System.Drawing;
using System.ComponentModel;
using System.Diagnostics;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Compiler;
using System.Workflow.ComponentModel.Serialization;
using System.Workflow.Activities;
using System.Workflow.Runtime;
using Autodesk.Gis.Map.Workflow.Services;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Resource;
using Autodesk.Gis.Map.Workflow.Services.Utilities;
using Autodesk.Gis.Map.Platform.Interop;
using Autodesk.Gis.Map.Platform.Utils;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    [ToolboxBitmap(typeof(HighlightFeatures), "Resources.HighlightFeatures.ico")]
    [Description("Highlights or unhighlights a set of FDO features")]
    [System.ComponentModel.ToolboxItem(typeof(HighlightFeaturesToolboxItem))]
    public class HighlightFeatures : MapSequence
    {
        /// <summary>
        /// Because this is a plain field, the choice is a fixed setting rather than a value bound
        /// from another activity. The constructor starts it at Highlight.
        /// </summary>
        private HighlightChoiceEnum highlight;
        /// <summary>
        /// Registered as a dependency property so the selection can be bound to the output of an
        /// earlier activity.
        /// </summary>
        public static DependencyProperty SelectedFeaturesProperty = DependencyProperty.Register("SelectedFeatures", typeof(MgSelectionBase), typeof(HighlightFeatures));

        /// <summary>
        /// The activity name is set while CanModifyActivities is opened, and the flag is closed
        /// again right after.
        /// </summary>
        [DebuggerNonUserCode()]
        private void InitializeComponent()
        {
            this.CanModifyActivities = true;
            this.Name = "HighlightFeatures";            
            this.CanModifyActivities = false;
        }

        [BindingRules(typeof(MgSelectionBase), "Selection Set")]
        [MapWorkflowDisplayName("SelectionSet")]
        [MapCategory("Required Input Parameters")]
        [System.ComponentModel.Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [BindEditorProperty(false, false, true)]
        [MapWorkflowDescription("FeatureHighlightOrUnhighlight")]
        public MgSelectionBase SelectedFeatures
        {
            get
            {
                return ((MgSelectionBase)(base.GetValue(HighlightFeatures.SelectedFeaturesProperty)));
            }
            set
            {
                base.SetValue(HighlightFeatures.SelectedFeaturesProperty, value);
            }
        } 		

        [Browsable(false)]
        [MapWorkflowDescription("HighlightFeatureOrNot")]
		[MapWorkflowDisplayName("Label_HighlightFeatureOrNot")]
        [MapCategory("Required Input Parameters")]
		public HighlightChoiceEnum Highlight
		{
			get
			{
				return highlight;
			}
			set
			{
				highlight = value;
			}
		}

		public HighlightFeatures()
		{
			this.InitializeComponent();            
            this.highlight = HighlightChoiceEnum.Highlight;
            base.DisplayName = LocalizedStrings.GetString("HighlightFeatures");
		}

        /// <summary>
        /// Adds SelectedFeatures to the required list before handing on to the base initialization.
        /// </summary>
        protected override void InitializeValidation()
        {
            ActivityValidationItems requiredPropertyList = new ActivityValidationItems();
            requiredPropertyList.Items.Add(new ActivityValidationItem("SelectedFeatures", typeof(string), LocalizedStrings.GetString("SelectedFeaturePropertyNotSet")));
            this.validationInfo.RequiredProperties.Add(requiredPropertyList);
            base.InitializeValidation();
        }

		protected override void SubExecute(ActivityExecutionContext executionContext)
		{
            // Checked again at run time because design-time validation does not guarantee that a
            // value is present when the activity executes.
            if (this.SelectedFeatures == null)
            {
                throw new ApplicationException(LocalizedStrings.GetString("SelectedFeaturePropertyNotSet"));
            }
            // Any value other than Highlight takes the unhighlight branch, not just an explicit
            // unhighlight choice.
            if (this.Highlight == HighlightChoiceEnum.Highlight)
            {
                AcMapFeatureEntityService.HighlightFeatures(this.SelectedFeatures);
            }
            else
            {
                AcMapFeatureEntityService.UnhighlightFeatures(this.SelectedFeatures);
            }                                      
		}		
    }
}
