using System.Linq;
using System.Windows;
using System.Windows.Controls;
using Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.View
{
    /// <summary>
    /// This is the main editor control which composes of a list of symbol instances
    /// on the left, a property table for editing all the symbol instance properties
    /// on the right.
    /// 
    /// The control is divided into 3 MVVM major groups:
    /// 
    /// XAMLs                   :       View descriptions.
    /// Controls                :       View implementations.
    /// ViewModel               :       Underlying data model. Converting EditorDataModel to ViewModel.
    ///                                 When something has been changed in EditorDataModel, it triggers 
    ///                                 the PropertyChanged event.
    /// Commands                :       Command implementations
    /// </summary>
    public partial class EnhancedStyleEditorControl : UserControl
    {
        #region Constructor

        public EnhancedStyleEditorControl()
        {
            // The selector is created before InitializeComponent, so XAML bindings to
            // TemplateSelector already find a value.
            _templateSelector = new GeometryTemplateSelector(this);
            InitializeComponent();
        }

        #endregion // Constructor

        #region Public Methods

        /// <summary>
        /// There is only 1 initialize method, all the other properties are set from the base class itself
        /// </summary>
        /// <param name="rule">composite rule view model composed of symbol collection</param>
        public void Initialize(CompositeRuleViewModel rule)
        {
            // The rule becomes the content, and data templates then render its symbols.
            EnhancedStyleEditor.IsLabelEditor = false;
            WindowContent.Content = rule;

            //try to select the first item so that the properties are automatically updated
            if (rule.Symbols.Count > 0)
                rule.SelectionChangedCommand.Execute(rule.Symbols.First());         
        }

        #endregion //public methods

        #region Properties

        public DataTemplateSelector TemplateSelector
        {
            get { return _templateSelector; }
        }
        #endregion //Properties

        #region Private members

        /// <summary>
        /// This template select controls the process of binding particular geometry type items with 
        /// its appropriate data templates
        /// </summary>
        GeometryTemplateSelector _templateSelector;

        #endregion //private members
    }

    /// <summary>
    /// Chooses the parameter editor template for a symbol instance from its text, image, line, area
    /// or point nature.
    /// </summary>
    class GeometryTemplateSelector : DataTemplateSelector
    {
        private UserControl _control;
        public GeometryTemplateSelector(UserControl control)
        {
            _control = control;
        }

        public override System.Windows.DataTemplate SelectTemplate(object item, System.Windows.DependencyObject container)
        {
            if (null == item)
                return null;

            // Throws if item is not a SymbolInstanceViewModel, since the null check comes only
            // before the cast.
            SymbolInstanceViewModel selectedItem = item as SymbolInstanceViewModel;

            if (selectedItem.IsTextSymbol)
            {
                //for mutlti-symbol text symbol, it could be an image symbol or a path symbol, so
                //we need to check each symbol definition
                foreach (var symbolDef in selectedItem.SubSymbolDefinitions)
                {
                    // The first image or path sub-symbol decides the template; any later
                    // sub-symbols are not checked.
                    if (symbolDef.IsImageSymbol)
                        return _control.Resources["ImageParameterOverrideEditorTemplate"] as DataTemplate;
                    else if (symbolDef.SimpleSymbolDefinition.Graphics.GraphicBases[0] is Autodesk.Gis.ObjectModels.SymbolDefinition.Path)
                       return SelectTemplateForPath(symbolDef); 
                }

                // The text template is used only when no sub-symbol is an image or a path.
                return _control.Resources["TextParameterOverrideEditorTemplate"] as DataTemplate;
            }
            else if (selectedItem.IsImageSymbol)
                return _control.Resources["ImageParameterOverrideEditorTemplate"] as DataTemplate;
            else
                return SelectTemplateForPath(selectedItem);
        }

        private DataTemplate SelectTemplateForPath(SymbolInstanceViewModel symbol)
        {
            if (symbol.IsLineSymbol)
            {
                // Standard point-on-line symbols are edited with the point template, not the line
                // template.
                if (symbol.SymbolDefinitionViewModel.IsStandardPointLineSymbols)
                    return _control.Resources["PointParameterOverrideEditorTemplate"] as DataTemplate;
                else if (symbol.GeometryContext == Autodesk.Gis.ObjectModels.LayerDefinition.GeometryContextType.Polygon)
                    return _control.Resources["PolygonBorderParameterOverrideEditorTemplate"] as DataTemplate;
                else
                    return _control.Resources["LineParameterOverrideEditorTemplate"] as DataTemplate;
            }
            else if (symbol.IsAreaSymbol)
            {
                // An area symbol that is also an image uses the image template.
                if (symbol.IsImageSymbol)
                    return _control.Resources["ImageParameterOverrideEditorTemplate"] as DataTemplate;
                else
                    return _control.Resources["AreaParameterOverrideEditorTemplate"] as DataTemplate;
            }
            else if (symbol.IsPointSymbol)
                return _control.Resources["PointParameterOverrideEditorTemplate"] as DataTemplate;
            else
                return null;
        }

    }
}
