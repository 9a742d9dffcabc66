/*
 * A view model for one simple symbol inside a parent symbol instance. It shares the parent's state
 * through the base constructor but answers definition, graphic and usage questions from its own
 * SimpleSymbolDefinition. On construction it keeps the parent's parameter overrides aimed at this
 * symbol's name and parameters. When the symbol has more than one graphic, it also lists one
 * graphics view model per graphic.
 */
using Autodesk.Gis.ObjectModels.LayerDefinition;
using Autodesk.Gis.ObjectModels.SymbolDefinition;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel
{
    public class SubSymbolInstanceViewModel : SymbolInstanceViewModel
    {
        
        private SymbolInstanceViewModel _instance;
        private SimpleSymbolDefinition _symbolDef;

        public SubSymbolInstanceViewModel(SymbolInstanceViewModel instance, SimpleSymbolDefinition symbolDef)
            : base(instance)
        {
            this._instance = instance;
            this._symbolDef = symbolDef;

            // An override is kept only when its SymbolName equals this definition's Name and its
            // ParameterIdentifier matches one of this definition's parameters. The inner break
            // stops at the first match, so each override adds at most one entry.
            foreach (Override o in Instance.ParameterOverrides.Overrides)
            {
                if (o.SymbolName == symbolDef.Name)
                {
                    foreach (Parameter param in _symbolDef.ParameterDefinition.Parameters)
                    {
                        if (param.Identifier == o.ParameterIdentifier)
                        {
                            ParameterOverrideViewModel parameter = new ParameterOverrideViewModel(o, StyleEditorContext, this);
                            // A view model whose Parameter comes back null is dropped, and the
                            // parameter search for that override ends.
                            if (parameter.Parameter == null)
                            {
                                break;
                            }

                            ParameterOverrides.Add(parameter);
                            break;
                        }
                    }
                }
            }

            // Add the sub symbol definitions                    
            if (_symbolDef.Graphics != null
                && _symbolDef.Graphics.GraphicBases.Count > 1)
            {
                for (int i = 0; i < _symbolDef.Graphics.GraphicBases.Count; i++)
                {
                    SubSymbolDefinitions.Add(new SymbolGraphicsViewModel(this, i));
                }
            }
        }

        public override SimpleSymbolDefinition SimpleSymbolDefinition
        {
            get { return _symbolDef; }
        }

        /// <summary>
        /// This and the next two getters look only at the first graphic. The `as` cast yields null
        /// when that graphic is of another kind, and Graphics must be non-null with at least one
        /// element.
        /// </summary>
        internal override Text TextSymbol
        {
            get
            {
                return _symbolDef.Graphics.GraphicBases[0] as Text;
            }
        }

        internal override Path PathSymbol
        {
            get { return _symbolDef.Graphics.GraphicBases[0] as Path; }
        }

        internal override Image ImageSymbol
        {
            get { return _symbolDef.Graphics.GraphicBases[0] as Image; }
        }

        /// <summary>
        /// The usage getters return null when no definition is held, rather than deferring to the
        /// parent instance.
        /// </summary>
        public override LineUsage LineUsage
        {
            get 
            { 
                if (_symbolDef != null)
                {
                    return _symbolDef.LineUsage;                    
                }
                return null;
            }          
        }
      
        public override PointUsage PointUsage
        {
            get 
            {
                if (_symbolDef != null)
                {
                    return _symbolDef.PointUsage;
                }
                return null; 
            }
         
        }

        public override AreaUsage AreaUsage
        {
            get 
            {
                if (_symbolDef != null)
                {
                    return _symbolDef.AreaUsage;
                }
                return null;               
            }
        }
    }
}
