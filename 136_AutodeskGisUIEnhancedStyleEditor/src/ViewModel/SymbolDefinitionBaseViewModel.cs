using System.Collections.Generic;
using System.Linq;
using Autodesk.Gis.ObjectModels.SymbolDefinition;
using Autodesk.Gis.UI.StyleEditor;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel
{
    /// <summary>
    /// A symbol definition a symbol instance holds inline (simple or compound), as the symbol
    /// lists show and pick it. An inline definition is edited in place.
    /// </summary>
    public class SymbolDefinitionBaseViewModel : ViewModelBase
    {
        private SymbolDefinitionBase _symbolDefinition;
        private IStyleEditorContext _context;

        public SymbolDefinitionBaseViewModel(SymbolDefinitionBase symbolDefinition, IStyleEditorContext context)
        {
            _symbolDefinition = symbolDefinition;
            _context = context;
        }

        public virtual SymbolDefinitionBase SymbolDefinitionBase { get { return _symbolDefinition; } }

        /// <summary>
        /// The library resource the definition is loaded from; empty for an inline one.
        /// </summary>
        public virtual string SymbolDefinitionReference { get { return string.Empty; } }

        public IStyleEditorContext StyleEditorContext { get { return _context; } }

        public virtual bool IsEditable { get { return true; } }

        public virtual string Name
        {
            get
            {
                SymbolDefinitionBase definition = SymbolDefinitionBase;
                if (definition is SimpleSymbolDefinition)
                    return ((SimpleSymbolDefinition)definition).Name;
                if (definition is CompoundSymbolDefinition)
                    return ((CompoundSymbolDefinition)definition).Name;
                return string.Empty;
            }
        }

        /// <summary>
        /// The simple definitions drawn: the definition itself, or those of a compound symbol
        /// (inline or loaded from their resources).
        /// </summary>
        public IEnumerable<SimpleSymbolDefinition> SimpleSymbolDefinitions
        {
            get
            {
                SymbolDefinitionBase definition = SymbolDefinitionBase;
                if (definition is SimpleSymbolDefinition)
                    return new SimpleSymbolDefinition[] { (SimpleSymbolDefinition)definition };
                return SymbolizationHelper.GetSimpleSymbols(UtilityContext, definition as CompoundSymbolDefinition);
            }
        }

        /// <summary>
        /// One of the standard line symbols that repeat a point symbol along the line: these are
        /// edited as point symbols.
        /// </summary>
        public bool IsStandardPointLineSymbols
        {
            get
            {
                SimpleSymbolDefinition simple = SymbolDefinitionBase as SimpleSymbolDefinition;
                return simple != null && simple.LineUsage != null && StandardSymbols.IsPointLineSymbol(simple.Name);
            }
        }

        protected IUtilityContext UtilityContext
        {
            get { return _context != null ? _context.UtilityContext : null; }
        }

        /// <summary>
        /// A copy over a copy of the definition, so the copy can be changed without changing this.
        /// </summary>
        public virtual SymbolDefinitionBaseViewModel Clone()
        {
            return new SymbolDefinitionBaseViewModel(_symbolDefinition.Clone(), _context);
        }

        public override bool Equals(object obj)
        {
            SymbolDefinitionBaseViewModel other = obj as SymbolDefinitionBaseViewModel;
            return other != null && other.Name == Name && other.SymbolDefinitionReference == SymbolDefinitionReference;
        }

        public override int GetHashCode()
        {
            return (Name ?? string.Empty).GetHashCode();
        }
    }

    /// <summary>
    /// A symbol definition a symbol instance refers to by its library resource: loaded through
    /// the utility context to be shown, never edited in place.
    /// </summary>
    public class ReferencedSymbolDefinitionViewModel : SymbolDefinitionBaseViewModel
    {
        private string _resourceId;
        private SymbolDefinitionBase _loaded;

        public ReferencedSymbolDefinitionViewModel(string resourceId, IStyleEditorContext context)
            : base(null, context)
        {
            _resourceId = resourceId;
        }

        public override SymbolDefinitionBase SymbolDefinitionBase
        {
            get
            {
                if (_loaded == null && !string.IsNullOrEmpty(_resourceId))
                    _loaded = SymbolizationHelper.GetSymbolFromResourceId(UtilityContext, _resourceId);
                return _loaded;
            }
        }

        public override string SymbolDefinitionReference { get { return _resourceId; } }

        public override bool IsEditable { get { return false; } }

        public override string Name
        {
            get
            {
                string name = base.Name;
                if (!string.IsNullOrEmpty(name) || string.IsNullOrEmpty(_resourceId))
                    return name;
                // Library://Folder/Name.SymbolDefinition gives Name
                string last = _resourceId.Substring(_resourceId.LastIndexOf('/') + 1);
                int dot = last.IndexOf('.');
                return dot > 0 ? last.Substring(0, dot) : last;
            }
        }

        public override SymbolDefinitionBaseViewModel Clone()
        {
            return new ReferencedSymbolDefinitionViewModel(_resourceId, StyleEditorContext);
        }
    }

    /// <summary>
    /// Makes the view model for a symbol definition held inline or referred to by resource.
    /// </summary>
    public static class SymbolDefinitionViewModelFactory
    {
        public static SymbolDefinitionBaseViewModel CreateViewModel(SymbolDefinitionBase symbolDefinition, IStyleEditorContext context)
        {
            return new SymbolDefinitionBaseViewModel(symbolDefinition, context);
        }

        public static SymbolDefinitionBaseViewModel CreateViewModel(string resourceId, IStyleEditorContext context)
        {
            return new ReferencedSymbolDefinitionViewModel(resourceId, context);
        }
    }
}
