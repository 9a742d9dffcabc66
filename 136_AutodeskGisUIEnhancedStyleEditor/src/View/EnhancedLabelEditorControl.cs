/*
 * Hosts the label editor: it shows a composite rule as the window content and picks an editor
 * template for each label. Initialize sets the shared IsLabelEditor flag, shows the rule, and
 * selects its first label through the rule's selection command when the rule has any labels.
 * LabelGeometryTemplateSelector looks up templates by key in this control's own resources. It
 * chooses image, point or text editors from the label's symbol definitions.
 */
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Shapes;
using Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel;
using Autodesk.Gis.UI.StyleEditor;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.View
{
    /// <summary>
    /// Interaction logic for EnhancedLabelEditorControl.xaml
    /// </summary>
    public partial class EnhancedLabelEditorControl : UserControl
    {
        public EnhancedLabelEditorControl()
        {
            // Created before InitializeComponent because the TemplateSelector property raises no
            // change notification. XAML that reads it while loading would otherwise get null.
            _templateSelector = new LabelGeometryTemplateSelector(this);
            this.InitializeComponent();
         }

        public void Initialize(CompositeRuleViewModel rule)
        {
            EnhancedStyleEditor.IsLabelEditor = true;
            this.WindowContent.Content = rule;
            if (rule.Labels.Count > 0)
            {
                rule.SelectionChangedCommand.Execute(rule.Labels.First());
            }
        }

        public DataTemplateSelector TemplateSelector { get { return _templateSelector; } }

        private LabelGeometryTemplateSelector _templateSelector;
    }

    /// <summary>
    /// Picks a parameter-override editor template for a label view model. Missing resource keys
    /// yield null through the "as" cast.
    /// </summary>
    internal class LabelGeometryTemplateSelector : DataTemplateSelector
    {
        public LabelGeometryTemplateSelector(UserControl control)
        { 
            _control = control;
        }

		/// <summary>
		/// When overridden in a derived class, allows the creation of a DataTemplate based on custom logic.
		/// </summary>
		/// <param name="item">The data object for which to select the template.</param>
		/// <param name="container">The data-bound object.</param>
		/// <returns>
		/// Returns a DataTemplate or null. The default value is null.
		/// </returns>
		public override DataTemplate SelectTemplate(object item, System.Windows.DependencyObject container)
		{
            if (item == null)
                return null;

            SymbolInstanceViewModel symbol = item as SymbolInstanceViewModel;

            // For text labels, the first sub-definition that matches decides the template. An
            // image symbol gives the image template. A sub-definition whose first graphic is a
            // Path gives the point template. Other sub-definitions are skipped, and if none match,
            // the text template is used. Reading GraphicBases[0] needs at least one graphic in
            // each sub-definition it checks.
            if (symbol.IsTextLabel)
            {
                foreach (var sub in symbol.SubSymbolDefinitions)
                {
                    if (sub.IsImageSymbol)
                        return _control.Resources["ImageParameterOverrideEditorTemplate"] as DataTemplate;
                    else if (sub.SimpleSymbolDefinition.Graphics.GraphicBases[0] is Autodesk.Gis.ObjectModels.SymbolDefinition.Path)
                        return _control.Resources["PointParameterOverrideEditorTemplate"] as DataTemplate;
                }
                return _control.Resources["TextParameterOverrideEditorTemplate"] as DataTemplate;
            }
            else if (symbol.IsSymbolLabel)
            {
                if (symbol.IsImageSymbol)
                    return _control.Resources["ImageParameterOverrideEditorTemplate"] as DataTemplate;
                else
                    return _control.Resources["PointParameterOverrideEditorTemplate"] as DataTemplate;
            }

            // Labels that are neither text nor symbol labels get no template.
            return null;
        }

        private UserControl _control;
    }
}
