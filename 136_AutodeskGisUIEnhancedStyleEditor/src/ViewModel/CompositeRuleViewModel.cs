/*
 * Presents one composite rule to the style editor as an observable list of symbol-instance view
 * models, and keeps the rule's own symbol-instance list in step with that list. The constructor
 * wraps each model instance. Four filtered collections (text labels, symbol labels, symbols,
 * labels) are built over that single shared list, so an edit made through any of them lands in the
 * same place. Whenever the shared list changes, a handler rewrites the model list and refreshes
 * the move and remove commands, and the add, remove, modify and merge methods then raise Reset on
 * every filtered view. Preview regeneration is batched by a key-based suppress and activate pair,
 * which raises RegenEvent once when the outermost holder releases it.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Gis.ObjectModels.LayerDefinition;
using Autodesk.Gis.UI.StyleEditor;
using System.Windows.Input;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using Autodesk.Gis.ObjectModels.SymbolDefinition;
using Autodesk.Gis.StylePreview;
using Autodesk.Gis.Utility;
using Autodesk.Gis.UI.EnhancedStyleEditor.View;
using Autodesk.Gis.UI.EnhancedStyleEditor.Command;
using Autodesk.Gis.UI.ExpressionEditor;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel
{
    public class CompositeRuleViewModel : ViewModelBase 
    {
        /// <summary>
        /// Default unit for newly constructed view models. It is read into _ruleUnit once, when an
        /// instance is created, so changing it later does not affect existing instances.
        /// </summary>
        internal static LengthUnit RuleUnitGlobal = LengthUnit.Millimeter;

        public event EventHandler RemoveAllSymbolEvent;
        public event EventHandler RegenEvent;
        public event FontHeightConvertion FontHeightConvertionEvent;

        bool _isSuppressRegen = false;
        /// <summary>
        /// The key counter only grows, so each suppression window gets a fresh key and a key from
        /// an earlier window cannot end a later one.
        /// </summary>
        int _suppressUpdateKey = 0;
        
        internal LengthUnit RuleUnit
        {
            get { return _ruleUnit; }
            set
            {
                // Only a real change is pushed to the symbol view models, so assigning the same
                // unit again notifies nothing.
                if (_ruleUnit == value)
                    return;

                _ruleUnit = value;
                foreach(var svm in SymbolInstances)
                {
                    svm.NotifyUnitChange(value);
                }
            }
        }

        /// <summary>
        /// Opens a suppression window and returns its key. If regeneration is already suppressed it
        /// returns 0, which never matches because the counter is at least 1 by then, so only the
        /// outermost caller can end the window. Example: the outer call gets 1 and a nested call
        /// gets 0; ActivateUpdateRegen(0) does nothing, and ActivateUpdateRegen(1) lifts
        /// suppression and raises RegenEvent.
        /// </summary>
        public int SuppressUpdateRegen()
        {
            if (IsSuppressRegen)
                return 0;

            SetIsSuppressRegen(true);
            _suppressUpdateKey++;
            return _suppressUpdateKey;
        }

        /// <summary>
        /// Ends suppression only for the key of the current window; any other key, including 0 from
        /// a nested call, is ignored.
        /// </summary>
        public void ActivateUpdateRegen(int key)
        {
			if (_suppressUpdateKey == key)
                SetIsSuppressRegen(false);
        }

		private void RaiseRegenEvent()
		{
			if (RegenEvent != null)
				RegenEvent(this, null);
		}

        /// <summary>
        /// RegenEvent fires only on the change from suppressed to active, so setting true, or
        /// setting false twice, raises nothing.
        /// </summary>
        private void SetIsSuppressRegen(bool value)
        {
            if (_isSuppressRegen != value)
            {
                _isSuppressRegen = value;
                if (!_isSuppressRegen)
                    RaiseRegenEvent();
            }
        }

        public bool IsSuppressRegen
        {
            get { return _isSuppressRegen; }
        }

        /// <summary>
        /// Returns the handler's converted height, or the input unchanged when nothing is
        /// subscribed. With several handlers attached, only the last one's return value is used, as
        /// for any delegate that returns a value.
        /// </summary>
        internal Double RaiseFontHeightConvertion(Double height, bool bToQuadator)
        {
            if( FontHeightConvertionEvent != null)
                return FontHeightConvertionEvent(height, bToQuadator);

            return height;
        }

		internal void RaiseRemoveAllSymbolEvent()
		{
			if (RemoveAllSymbolEvent != null)
				RemoveAllSymbolEvent(this, new EventArgs());
		}
        
        #region Public Properties

        public Autodesk.Gis.ObjectModels.LayerDefinition.CompositeRule CompositeRule { get { return _rule; } }

        public IStylePreviewContext StylePreviewContext { get { return _context.StylePreviewContext; } }

        /// <summary>
        /// Proxies the size context of the first entry in the shared list. An empty rule reads as
        /// SizeContext.None, and ignores writes without raising PropertyChanged.
        /// </summary>
        public SizeContext SizeContext
        {
            get
            {
                if( SymbolInstances.Count > 0 )
                    return SymbolInstances[0].SizeContext;
                return SizeContext.None;
            }
            set
            {
                if (SymbolInstances.Count > 0)
                {
                    SymbolInstances[0].SizeContext = value;
                    OnPropertyChanged("SizeContext");
                }
            }
        }

        /// <summary>
        /// A Multi geometry context counts as point, line and area at once, so all three of these
        /// properties can be true together.
        /// </summary>
        public bool IsPointRule
        {
            get
            {
                GeometryContextType geomContext = SymbolizationHelper.SymbolizationForSingleGeometry(CompositeSymbolization);
                return (geomContext == GeometryContextType.Multi) ||
                        (geomContext == GeometryContextType.Point);
            }
        }

        public bool IsLineRule
        {
            get
            {
                GeometryContextType geomContext = SymbolizationHelper.SymbolizationForSingleGeometry(CompositeSymbolization);
                return (geomContext == GeometryContextType.Multi) ||
                        (geomContext == GeometryContextType.LineString);
            }
        }

        public bool IsAreaRule
        {
            get
            {
                GeometryContextType geomContext = SymbolizationHelper.SymbolizationForSingleGeometry(CompositeSymbolization);
                return (geomContext == GeometryContextType.Multi) ||
                        (geomContext == GeometryContextType.Polygon);
            }
        }
        #endregion

        #region Constructor
        /// <summary>
        /// Each model instance is inserted at index 0, so the view-model list runs in the reverse
        /// of the model order. The CollectionChanged subscription comes last, so building the
        /// initial list does not trigger a rewrite of the model.
        /// </summary>
        public CompositeRuleViewModel(CompositeRule rule, IStyleEditorContext context)
        {
			_rule = rule;
            _context = context;
            _symbolInstances = new System.Collections.ObjectModel.ObservableCollection<SymbolInstanceViewModel>();
            foreach (var symbolInstance in _rule.CompositeSymbolization.SymbolInstances)
            {
                _symbolInstances.Insert(0, new SymbolInstanceViewModel(symbolInstance, _context, this));
            }
            _TextLabels = new TextLabelCollection(SymbolInstances);
            _SymbolLabels = new SymbolLabelCollection(SymbolInstances);
            _symbols = new SymbolCollection(SymbolInstances);
            _labels = new LabelCollection(SymbolInstances);
            _SelectionChangedCommand = new SelectionChangedCommand(this);

            _symbolInstances.CollectionChanged += new NotifyCollectionChangedEventHandler(SymbolInstances_CollectionChanged);
        }

        /// <summary>
        /// Rebuilds the model list from scratch on every change. Non-labels are inserted at the
        /// front, which reverses their order. Labels go through a stack, which enumerates the last
        /// one pushed first, so they are appended after all non-labels, also reversed. Example:
        /// view models [L1, S1, S2, L2] give the model [S2, S1, L2, L1]. It then makes the move and
        /// remove commands re-query CanExecute; reading those properties creates the commands if
        /// needed.
        /// </summary>
        void SymbolInstances_CollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            // Always update symbols because something changed
            _rule.CompositeSymbolization.SymbolInstances.Clear();
            
            // Always insert like stack on top
            Stack<SymbolInstanceViewModel> labels = new Stack<SymbolInstanceViewModel>();
            foreach (SymbolInstanceViewModel symbol in SymbolInstances)
            {
                if (!symbol.IsLabel)
                    _rule.CompositeSymbolization.SymbolInstances.Insert(0, symbol.Instance);
                else
                    labels.Push(symbol);                        
            }
            foreach(SymbolInstanceViewModel label in labels)
            {
                _rule.CompositeSymbolization.SymbolInstances.Add(label.Instance);
            }

            //Raise CanExecuteChanged for the commands
            ((MoveBackCommand)(this.MoveBackCommand)).RaiseCanExecuteChangedEvent();
            ((MoveFrontCommand)(this.MoveFrontCommand)).RaiseCanExecuteChangedEvent();
            ((RemoveSymbolCommand)(this.RemoveSymbolCommand)).RaiseCanExecuteChangedEvent();
        }

        /// <summary>
        /// Replaces the view model at its own index with a fresh one for the same SymbolInstance,
        /// carrying over only the advanced-panel expansion state. When the view model is not in the
        /// list, it changes nothing and returns null.
        /// </summary>
        public SymbolInstanceViewModel ModifySelectedSymbolViewModel(SymbolInstanceViewModel updateThisSymbolViewModel)
        {
            int index = _symbolInstances.IndexOf(updateThisSymbolViewModel);
            if(index >= 0)
            {
                SymbolInstanceViewModel newSymbolViewModel = new SymbolInstanceViewModel(updateThisSymbolViewModel.SymbolInstance, _context, this);
                newSymbolViewModel.IsAdvancedPanelExpanded = updateThisSymbolViewModel.IsAdvancedPanelExpanded;
                // RemoveAt and Insert each raise CollectionChanged, so the model list is rewritten
                // twice. Reusing the index keeps the item in the same position.
                _symbolInstances.RemoveAt(index);
                _symbolInstances.Insert(index, newSymbolViewModel);
                SymbolsCollectionChange();
                // Need to select it as well since the item is updated
                this.SelectionChangedCommand.Execute(newSymbolViewModel);

                return newSymbolViewModel;
            }
            else
                return null;
        }

        /// <summary>
        /// Works like AddSymbol but leaves the current selection alone. The direct add to the model
        /// list is followed by the shared-list add, whose CollectionChanged handler rebuilds the
        /// model list in view order anyway.
        /// </summary>
        public void AddSymbolButNotSelectIt(SymbolInstanceViewModel symbolInstanceViewModel)
        {
            _rule.CompositeSymbolization.SymbolInstances.Add(symbolInstanceViewModel.SymbolInstance);
            _symbolInstances.Add(symbolInstanceViewModel);

            SymbolsCollectionChange();
        }
        
        /// <summary>
        /// Appends to the end of the view-model list, so after the rebuild a non-label ends up at
        /// the front of the model list. The new entry is then selected.
        /// </summary>
        public void AddSymbol(SymbolInstanceViewModel symbolInstanceViewModel)
        {
            _rule.CompositeSymbolization.SymbolInstances.Add(symbolInstanceViewModel.SymbolInstance);
            _symbolInstances.Add(symbolInstanceViewModel);
            this.SelectionChangedCommand.Execute(symbolInstanceViewModel);

            SymbolsCollectionChange();
        }       

        public void AddSymbol(SymbolInstance instance)
        {
            _rule.CompositeSymbolization.SymbolInstances.Add(instance);
            SymbolInstanceViewModel svm = new SymbolInstanceViewModel(instance, _context, this);
            _symbolInstances.Add(svm);
            this.SelectionChangedCommand.Execute(svm);
            SymbolsCollectionChange();
        }

        /// <summary>
        /// Labels go to index 0 of the view-model list instead, so after the rebuild a label ends
        /// up last in the model list.
        /// </summary>
        public void AddLabel(SymbolInstance instance)
        {
            _rule.CompositeSymbolization.SymbolInstances.Add(instance);
            SymbolInstanceViewModel svm = new SymbolInstanceViewModel(instance, _context, this);
            _symbolInstances.Insert(0, svm);
            this.SelectionChangedCommand.Execute(svm);
            SymbolsCollectionChange();
        }

        /// <summary>
        /// After removal, the selection moves to the first entry of the filtered view that matches
        /// the editor mode (labels in the label editor, symbols otherwise), or to null when that
        /// view is empty.
        /// </summary>
        public void RemoveSymbol(SymbolInstanceViewModel symbolInstanceViewModel)
        {
            _rule.CompositeSymbolization.SymbolInstances.Remove(symbolInstanceViewModel.SymbolInstance);
            _symbolInstances.Remove(symbolInstanceViewModel);

            if (View.EnhancedStyleEditor.IsLabelEditor)
            {
                if (Labels.Count > 0)
                    SelectedInstance = Labels.First();
                else
                    SelectedInstance = null;
            }
            else if (Symbols.Count > 0)
                SelectedInstance = Symbols.First();
            else
                SelectedInstance = null;

            SymbolsCollectionChange();
        }

        /// <summary>
        /// Combines two items into one compound symbol placed at instance2's position. It returns
        /// before changing anything if either item's runtime type is a subclass rather than
        /// SymbolInstanceViewModel itself, or if either item is not in symbolCollection.
        /// </summary>
        internal void MergeSymbolInstance(SymbolInstanceViewModel instance1, SymbolInstanceViewModel instance2,
            ICollection<SymbolInstanceViewModel> symbolCollection)
        {
            if (instance1.GetType() != typeof(SymbolInstanceViewModel) || 
                instance2.GetType() != typeof(SymbolInstanceViewModel))
                return;

            if (!symbolCollection.Contains(instance1) ||
                !symbolCollection.Contains(instance2))
                return;

            // Regeneration is held off across the removals and the insert, so the preview
            // regenerates once at the end. If a caller had already suppressed it, the key is 0 and
            // the final activate leaves release to that caller.
            int key = this.SuppressUpdateRegen();

            // instance1 is removed first, so the index recorded for instance2 is its position
            // without instance1, and the merged item later goes back at that index.
            symbolCollection.Remove(instance1);
            int index = symbolCollection.IndexOfEx(instance2);
            symbolCollection.Remove(instance2);

            CompoundSymbolDefinition symbolDef = new CompoundSymbolDefinition();
            SymbolInstance symbolInst = new SymbolInstance();

            // Definitions used by instance2 come first, then those used by instance1, renamed
            // Symbol_1, Symbol_2 and so on with one shared counter. Each override that named a
            // definition's old name is cloned and pointed at the new name. Example: if instance2
            // uses A and B and instance1 uses C, they become Symbol_1, Symbol_2 and Symbol_3, and
            // an override on B becomes one on Symbol_2.
            var symbolDefs = SymbolizationHelper.GetSymbolsUsedByInstance(this.StyleEditorContext.UtilityContext, instance2.Instance);
            int i = 1;
            foreach(SimpleSymbolDefinition definition in symbolDefs)
            {
                SimpleSymbol symbol = new SimpleSymbol();
                string formerSymbolDefinitionName = definition.Name;
                definition.Name = string.Format("Symbol_{0}", i.ToString());
                symbol.SimpleSymbolDefinition = definition;
                symbolDef.SimpleSymbols.Add(symbol);
                i++;

                foreach(Override overrideit in instance2.Instance.ParameterOverrides.Overrides)
                {
                    if (overrideit.SymbolName == formerSymbolDefinitionName)
                    {
                        Override overrideAdd = overrideit.Clone() as Override;
                        overrideAdd.SymbolName = definition.Name;
                        symbolInst.ParameterOverrides.Overrides.Add(overrideAdd);
                    }
                }
            }

            symbolDefs = SymbolizationHelper.GetSymbolsUsedByInstance(this.StyleEditorContext.UtilityContext, instance1.Instance);
            foreach (SimpleSymbolDefinition definition in symbolDefs)
            {
                SimpleSymbol symbol = new SimpleSymbol();
                string formerSymbolDefinitionName = definition.Name;
                definition.Name = string.Format("Symbol_{0}", i.ToString());
                symbol.SimpleSymbolDefinition = definition;
                symbolDef.SimpleSymbols.Add(symbol);
                i++;

                foreach (Override overrideit in instance1.Instance.ParameterOverrides.Overrides)
                {
                    if (overrideit.SymbolName == formerSymbolDefinitionName)
                    {
                        Override overrideAdd = overrideit.Clone() as Override;
                        overrideAdd.SymbolName = definition.Name;
                        symbolInst.ParameterOverrides.Overrides.Add(overrideAdd);
                    }
                }
            }

            // All placement, scaling and rendering settings come from instance2; instance1
            // contributes only its symbol definitions and overrides.
            symbolDef.Name = Resource.CompoundSymbolName;
            symbolInst.CompoundSymbolDefinition = symbolDef;
            symbolInst.AddToExclusionRegion = instance2.Instance.AddToExclusionRegion;
            symbolInst.CheckExclusionRegion = instance2.Instance.CheckExclusionRegion;
            symbolInst.DrawLast = instance2.Instance.DrawLast;
            symbolInst.GeometryContext = instance2.Instance.GeometryContext;
            symbolInst.InsertionOffsetX = instance2.Instance.InsertionOffsetX;
            symbolInst.InsertionOffsetY = instance2.Instance.InsertionOffsetY;
            symbolInst.PositioningAlgorithm = instance2.Instance.PositioningAlgorithm;
            symbolInst.RenderingPass = instance2.Instance.RenderingPass;
            symbolInst.ScaleX = instance2.Instance.ScaleX;
            symbolInst.ScaleY = instance2.Instance.ScaleY;
            symbolInst.SizeContext = instance2.Instance.SizeContext;
            symbolInst.UsageContext = instance2.Instance.UsageContext;

            // Each filtered collection type has its own Insert(item, index), so the concrete type
            // decides which insert is called with the recorded index.
            if (symbolCollection is LabelCollection)
                ((LabelCollection)symbolCollection).Insert(new SymbolInstanceViewModel(symbolInst, this.StyleEditorContext, this), index);
            else if (symbolCollection is SymbolCollection)
                ((SymbolCollection)symbolCollection).Insert(new SymbolInstanceViewModel(symbolInst, this.StyleEditorContext, this), index);
            else if (symbolCollection is TextLabelCollection)
                ((TextLabelCollection)symbolCollection).Insert(new SymbolInstanceViewModel(symbolInst, this.StyleEditorContext, this), index);
            else if (symbolCollection is SymbolLabelCollection)
                ((SymbolLabelCollection)symbolCollection).Insert(new SymbolInstanceViewModel(symbolInst, this.StyleEditorContext, this), index);

            // Lifts suppression only if this call opened the window, which raises RegenEvent once.
            this.ActivateUpdateRegen(key);
        }

        /// <summary>
        /// Raises a Reset on all four filtered views, because one change to the shared list can
        /// change what each of them shows.
        /// </summary>
        private void SymbolsCollectionChange()
        {
            TextLabels.OnCollectionChanged();
            SymbolLabels.OnCollectionChanged();
            Symbols.OnCollectionChanged();
            Labels.OnCollectionChanged();            
        }


        #endregion

        #region Private Properties

        internal CompositeSymbolization CompositeSymbolization { get { return _rule.CompositeSymbolization; } }

        public GeometryContextType GeometryContextType { get { return SymbolizationHelper.SymbolizationForSingleGeometry(_rule.CompositeSymbolization); } }

        public IStyleEditorContext StyleEditorContext { get { return _context; } }

        public ObservableCollection<SymbolInstanceViewModel> SymbolInstances { get { return _symbolInstances; } }
        
        public TextLabelCollection TextLabels { get { return _TextLabels; } }

        public SymbolLabelCollection SymbolLabels { get { return _SymbolLabels; } }

        public SymbolCollection Symbols { get { return _symbols; } }

        public LabelCollection Labels { get { return _labels; } }

        /// <summary>
        /// The setter raises PropertyChanged on every assignment, even when the value is unchanged.
        /// </summary>
        public SymbolInstanceViewModel SelectedInstance
        {
            get
            {
                return _SelectedInstance;
            }
            set
            {
                _SelectedInstance = value;
                OnPropertyChanged("SelectedInstance");
            }
        }

        /// <summary>
        /// Created in the constructor, because the add and modify methods execute it directly.
        /// </summary>
        public ICommand SelectionChangedCommand { get { return _SelectionChangedCommand; } }

        /// <summary>
        /// This command and the two move commands are created on first read. The CollectionChanged
        /// handler casts these properties to their concrete types to raise CanExecuteChanged.
        /// </summary>
        public ICommand RemoveSymbolCommand
        {
            get
            {
                if (_removeSymbolCommand == null)
                    _removeSymbolCommand = new RemoveSymbolCommand(this);
                return _removeSymbolCommand;
            }
        }

        public ICommand MoveFrontCommand
        {
            get
            {
                if (_moveFrontCommand == null)
                    _moveFrontCommand = new MoveFrontCommand(this);
                return _moveFrontCommand;
            }
        }

        public ICommand MoveBackCommand
        {
            get
            {
                if (_moveBackCommand == null)
                    _moveBackCommand = new MoveBackCommand(this);
                return _moveBackCommand;
            }
        }
        #endregion

        #region Private Field

        CompositeRule _rule;
        IStyleEditorContext _context;
        ICommand _SelectionChangedCommand;
        /// <summary>
        /// The single shared list that all four filtered collections wrap. Within labels and within
        /// non-labels, its order is the reverse of the model's.
        /// </summary>
        ObservableCollection<SymbolInstanceViewModel> _symbolInstances;
        TextLabelCollection _TextLabels;
        SymbolLabelCollection _SymbolLabels;
        SymbolCollection _symbols;
        LabelCollection _labels;
        SymbolInstanceViewModel _SelectedInstance;
        RemoveSymbolCommand _removeSymbolCommand;
        MoveFrontCommand _moveFrontCommand;
        MoveBackCommand _moveBackCommand;
        LengthUnit _ruleUnit = RuleUnitGlobal;

        #endregion
    }
}
