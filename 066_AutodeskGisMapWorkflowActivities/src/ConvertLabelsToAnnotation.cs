/*
 * Declares a workflow activity whose designer shows a source layer, a target connection id and a
 * selection scope as inputs. Its SubExecute only calls the base implementation and never reads
 * these properties.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Windows.Forms;
using System.Workflow.ComponentModel.Compiler;
using System.Workflow.ComponentModel.Serialization;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Design;
using System.Workflow.Runtime;
using System.Workflow.Activities;
using System.Workflow.Activities.Rules;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Platform;
using Autodesk.Gis.Map.Platform.Managed;
using Autodesk.Gis.Map.Platform.Utils;
using Autodesk.Gis.Map.Workflow.Resource;
using Autodesk.Gis.Map.Workflow.Services;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    [VisibleActivityAttribute(true)]
    [ToolboxItem(typeof(ConvertLabelsToAnnotationToolboxItem))]
    public class ConvertLabelsToAnnotation : MapSequence
    {
        /// <summary>
        /// Bindable by the designer, and its BindingRules tag "Layer" matches AddGisLayer's
        /// LayerName output. It is categorized as a required input, yet no validation here enforces
        /// it.
        /// </summary>
        public static DependencyProperty SourceLayerProperty = DependencyProperty.Register("SourceLayer", typeof(string), typeof(ConvertLabelsToAnnotation));

        [Browsable(false)]
        [MapWorkflowDescriptionAttribute("NameOfTheGisLayer")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [MapCategoryAttribute("Required Input Parameters")]
        [MapWorkflowDisplayNameAttribute("Layer")]
        [BindEditorPropertyAttribute(true, false, true)]
        [BindingRulesAttribute(typeof(string), "Layer")]
        public string SourceLayer
        {
            get { return ((string)(base.GetValue(SourceLayerProperty))); }
            set { base.SetValue(SourceLayerProperty, value); }
        }



        /// <summary>
        /// Labeled and tagged as a connection id, but categorized as optional. It is bindable like
        /// the other properties.
        /// </summary>
        public static DependencyProperty TargetFeatureSourceProperty = DependencyProperty.Register("TargetFeatureSource", typeof(string), typeof(ConvertLabelsToAnnotation));

        [BindingRulesAttribute(typeof(string), "Connection ID")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [BindEditorPropertyAttribute(false, false, true)]
        [Bindable(true)]
        [MapWorkflowDescriptionAttribute("ConnectionId")]
        [MapCategoryAttribute("Optional Input Parameters")]
        [MapWorkflowDisplayNameAttribute("Label_ConnectionId")]
        [Browsable(false)]
        public string TargetFeatureSource
        {
            get { return ((string)(base.GetValue(TargetFeatureSourceProperty))); }
            set { base.SetValue(TargetFeatureSourceProperty, value); }
        }

        /// <summary>
        /// A plain field, so SelectionScope is serialized but cannot be bound, and until it is set
        /// it holds the enum's default value.
        /// </summary>
        private SelectionScopeEnum selectionScope;

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [MapCategoryAttribute("Required Input Parameters")]
        [Browsable(false)]
        [MapWorkflowDisplayNameAttribute("SelectionScope")]
        [MapWorkflowDescriptionAttribute("SelectionScopeDesc")]
        public SelectionScopeEnum SelectionScope
        {
            get { return selectionScope; }
            set { selectionScope = value; }
        }


        public ConvertLabelsToAnnotation()
        {
            this.InitializeComponent();
            this.DisplayName = LocalizedStrings.GetString("ConvertLabelsToAnnotation");
        }

        /// <summary>
        /// Defers entirely to the base class, so running this activity performs only what
        /// MapSequence.SubExecute does.
        /// </summary>
        protected override void SubExecute(ActivityExecutionContext executionContext)
        {
            base.SubExecute(executionContext);
        }

        /// <summary>
        /// Sets Name to "ConvertLabels", which differs from the localized DisplayName set in the
        /// constructor.
        /// </summary>
        [DebuggerNonUserCode]
        private void InitializeComponent()
        {
            this.Name = "ConvertLabels";
        }
    }

    /// <summary>
    /// Supplies the localized toolbox caption. Only the Type constructor is defined here.
    /// </summary>
    public class ConvertLabelsToAnnotationToolboxItem : ActivityToolboxItem
    {
        public ConvertLabelsToAnnotationToolboxItem(Type type)
            : base(type)
        {
            this.DisplayName = LocalizedStrings.GetString("ConvertLabelsToAnnotation");
        }
    }
}
