using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using Autodesk.Gis.ObjectModels.LayerDefinition;
using Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel;
using Autodesk.Spatial.Studio.UI;

namespace Autodesk.Map.Ribbon
{
    /// <summary>
    /// A panel of the style tab that lists the symbols (or labels) of the current rule as radio
    /// buttons (SimpleSymbolDefinitions), with the scale range it shows and the symbol editing
    /// panel the picked one opens.
    /// </summary>
    public abstract class StyleTabPanelContextBase
    {
        protected StyleTabPanelContextBase(bool isForLabel)
        {
            VecScaleRangeContext = new VecScaleRangeContext(isForLabel);
            SymbolEditingPanelContext = new SymbolEditingPanelContext();
            SimpleSymbolDefinitions = new ObservableCollection<SimpleSymbolDefinitionContext>();
        }

        public VecScaleRangeContext VecScaleRangeContext { get; private set; }

        public SymbolEditingPanelContext SymbolEditingPanelContext { get; private set; }

        public ObservableCollection<SimpleSymbolDefinitionContext> SimpleSymbolDefinitions { get; private set; }

        /// <summary>The instances of the rule the panel lists.</summary>
        protected abstract IEnumerable<SymbolInstanceViewModel> Instances(CompositeRuleViewModel rule);

        /// <summary>The symbol or label picked before for the geometry, or -1.</summary>
        protected abstract int PreferredIndex(GeometryContextType geometry);

        /// <summary>
        /// Lists the symbols of the first rule of the current composite type style that draw the
        /// tab's geometry, and checks the one picked before (else the first).
        /// </summary>
        public virtual void OnCurrentLayerChanged(VectorLayerDefinition layerDef, int currentVectorScaleRangeIndex)
        {
            SimpleSymbolDefinitions.Clear();
            VecScaleRangeContext.ScaleRangeIndex = currentVectorScaleRangeIndex;
            CompositeTypeStyleViewModel style = LayerUtil.GetSelectedCompositeTypeStyle(false);
            if (layerDef == null || style == null || style.Rules.Count == 0)
                return;
            CompositeRuleViewModel rule = style.Rules[0];
            GeometryContextType geometry = GeometryTypeButtonContext.CurrentGeomType;
            int index = 0;
            foreach (SymbolInstanceViewModel instance in Instances(rule))
            {
                if (geometry != GeometryContextType.Unspecified && instance.GeometryContext != geometry)
                    continue;
                SimpleSymbolDefinitions.Add(new SimpleSymbolDefinitionContext(instance.SymbolDefinitionViewModel.Name,
                    instance.GeometryContext, instance, rule, SymbolEditingPanelContext, this, index++));
            }
            if (SimpleSymbolDefinitions.Count == 0)
                return;
            int preferred = PreferredIndex(geometry);
            SimpleSymbolDefinitions[preferred >= 0 && preferred < SimpleSymbolDefinitions.Count ? preferred : 0].IsChecked = true;
        }

        /// <summary>Opens the symbol editing panel on the picked symbol's geometry.</summary>
        public void UpdateSymbolEditingPanel(GeometryContextType geometry)
        {
            SymbolEditingPanelContext.GeometryType = geometry;
            SymbolEditingPanelContext.IsVisible = true;
        }
    }

    /// <summary>The style panel: the symbols of the current rule. It registers with the style tab.</summary>
    public class StyleTabStylePanelContext : StyleTabPanelContextBase
    {
        public StyleTabStylePanelContext() : base(false)
        {
            if (StyleRibbonTabContextManager.CurrentStyleTab != null)
                StyleRibbonTabContextManager.CurrentStyleTab.StylePanelContext = this;
        }

        protected override IEnumerable<SymbolInstanceViewModel> Instances(CompositeRuleViewModel rule)
        {
            return rule.Symbols;
        }

        protected override int PreferredIndex(GeometryContextType geometry)
        {
            return StyleRibbonInfoAccessor.GetCurrentSymbolIndexSelection(geometry);
        }
    }

    /// <summary>
    /// A label panel (named "LabelForVector" or "LabelForText": the tab shows the one for the
    /// current layer's kind): the labels of the current rule. It registers with the style tab.
    /// </summary>
    public class StyleTabLabelPanelContext : StyleTabPanelContextBase
    {
        public StyleTabLabelPanelContext(string name) : base(true)
        {
            Name = name;
            if (StyleRibbonTabContextManager.CurrentStyleTab != null)
                StyleRibbonTabContextManager.CurrentStyleTab.RegisterNewCreatedLabelPanel(this);
        }

        public string Name { get; private set; }

        protected override IEnumerable<SymbolInstanceViewModel> Instances(CompositeRuleViewModel rule)
        {
            return rule.Labels;
        }

        protected override int PreferredIndex(GeometryContextType geometry)
        {
            return StyleRibbonInfoAccessor.GetCurrentLabelIndexSelection(geometry);
        }
    }

    /// <summary>The scale range a panel shows, and whether the panel lists labels.</summary>
    public class VecScaleRangeContext
    {
        public VecScaleRangeContext(bool isForLabel)
        {
            IsForLabel = isForLabel;
            ScaleRangeIndex = -1;
        }

        public bool IsForLabel { get; private set; }

        public int ScaleRangeIndex { get; set; }
    }

    /// <summary>The symbol editing panel: the symbol picked on the ribbon, shown for its geometry.</summary>
    public class SymbolEditingPanelContext : INotifyPropertyChanged
    {
        private SimpleSymbolDefinitionContext _selected;
        private bool _isVisible;

        public event PropertyChangedEventHandler PropertyChanged;

        public SimpleSymbolDefinitionContext SelectedSimpleSymbolDefinition
        {
            get { return _selected; }
            set { _selected = value; Changed("SelectedSimpleSymbolDefinition"); }
        }

        public GeometryContextType GeometryType { get; set; }

        public bool IsVisible
        {
            get { return _isVisible; }
            set { _isVisible = value; Changed("IsVisible"); }
        }

        private void Changed(string name)
        {
            if (PropertyChanged != null)
                PropertyChanged(this, new PropertyChangedEventArgs(name));
        }
    }
}
