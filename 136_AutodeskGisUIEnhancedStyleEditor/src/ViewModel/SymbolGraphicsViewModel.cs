using System;
using System.Linq;
using Autodesk.Gis.ObjectModels.SymbolDefinition;
using Autodesk.Gis.UI.StyleEditor.ViewModel;
using Autodesk.Gis.Utility;
using Autodesk.Gis.ObjectModels.LayerDefinition;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel
{
    /// <summary>
    /// View model for a single graphics node of a symbol. It edits a one-node copy of the
    /// definition and exposes only the overrides that this node references.
    /// </summary>
    public class SymbolGraphicsViewModel : SymbolInstanceViewModel
    {
        private SymbolInstanceViewModel _instance;
        private SimpleSymbolDefinition _symbolDef;
        private SimpleSymbolDefinition _symbolDefOriginal;

        /// <summary>
        /// Create a SymbolGraphicsViewModel based on a SymbolInstanceViewModel, for the
        /// graphics node at the given index.
        /// </summary>
        /// <param name="instance">The SymbolInstanceViewModel</param>
        /// <param name="graphicsIndex">The index of the graphics node</param>
        public SymbolGraphicsViewModel(SymbolInstanceViewModel instance, int graphicsIndex) :
            this(instance, instance.SimpleSymbolDefinition, graphicsIndex)
        {
        }

        /// <summary>
        /// Create a SymbolGraphicsViewModel based on a SymbolInstanceViewModel and its symbol definition,
        /// for the graphics node at the given index. The passed in symbol definition is not necessarily the
        /// symbol definition of the given instance. They may be two different symbol defintions.
        /// </summary>
        /// <param name="instance">The SymbolInstanceViewModel</param>
        /// <param name="symbolDef">The simple symbol definition</param>
        /// <param name="graphicsIndex">The index of the graphics node</param>
        public SymbolGraphicsViewModel(SymbolInstanceViewModel instance, SimpleSymbolDefinition symbolDef, int graphicsIndex) :
            base(instance)
        {
            // The parent is kept so callers can reach the full instance through ParentInstance.
            _instance = instance;
            _symbolDefOriginal = symbolDef;
            //work on a copy of the symbol definition to preserve the original
            if (null != symbolDef)
                _symbolDef = symbolDef.Clone() as SimpleSymbolDefinition;

            // A null definition, or a clone that is not a SimpleSymbolDefinition, leaves the
            // object with no graphics and no overrides. The node-based getters such as TextSymbol
            // would then throw.
            if (null == _symbolDef)
                return;

            //remove all graphics nodes but the one we are interested in
            GraphicBase node = _symbolDef.Graphics.GraphicBases[graphicsIndex];
            // The clone is cut down to one node, so the node getters below always read index 0.
            // graphicsIndex must be in range or the indexer above throws.
            _symbolDef.Graphics.GraphicBases.Clear();
            _symbolDef.Graphics.GraphicBases.Add(node);

            //serialize the graphics node
            string sXml = _symbolDef.Graphics.GraphicBases[0].ToXml();

            //load param overrides for each of the param definition
            foreach (var item in this.Instance.ParameterOverrides.Overrides)
            {
                // Overrides that belong to another symbol are skipped, which matters for instances
                // that hold several symbols.
                if (item.SymbolName != this._symbolDef.Name) //symbol must match
                    continue;
                foreach (var param in _symbolDef.ParameterDefinition.Parameters)
                {
                    if (param.Identifier != item.ParameterIdentifier)
                        continue;
                    // A plain substring test on the node's XML: the parameter counts only if
                    // "%Identifier%" appears there. For example, "%FILLCOLOR%" inside a fill
                    // attribute counts.
                    if (!sXml.Contains("%" + param.Identifier + "%")) //parameter must be referenced by graphic node
                        continue;
                    ParameterOverrideViewModel parameter = new ParameterOverrideViewModel(item, this.StyleEditorContext, this);
                    // At most one view model is added per override, and the inner loop stops at
                    // the first matching identifier whether or not that parameter is exposed.
                    if (null == parameter.Parameter) //not an exposed parameter
                        break;
                    ParameterOverrides.Add(parameter);
                    break;
                }
            }
        }

        #region Overrides

        /// <summary>
        /// Gets the parent SymbolInstanceViewModel
        /// </summary>
        public SymbolInstanceViewModel ParentInstance { get { return _instance; } }

        /// <summary>
        /// Gets the simple symbol definition.
        /// </summary>
        public override SimpleSymbolDefinition SimpleSymbolDefinition
        {
            get { return _symbolDef; }
        }

        /// <summary>
        /// Gets the original simple symbol definition.
        /// </summary>
        public SimpleSymbolDefinition SimpleSymbolDefinitionOriginal
        {
            get { return _symbolDefOriginal; }
        }

        /// <summary>
        /// Gets the first text graphics node, or null if none.
        /// </summary>
        internal override Text TextSymbol
        {
            // Reads index 0 because the constructor leaves exactly one node. It throws if
            // _symbolDef is null.
            get { return _symbolDef.Graphics.GraphicBases[0] as Text; }
        }

        /// <summary>
        /// Gets the first path graphics node, or null if none
        /// </summary>
        internal override Path PathSymbol
        {
            get { return _symbolDef.Graphics.GraphicBases[0] as Path; }
        }

        /// <summary>
        /// Gets the first image graphics node, or null if none
        /// </summary>
        internal override Image ImageSymbol
        {
            get { return _symbolDef.Graphics.GraphicBases[0] as Image; }
        }

        /// <summary>
        /// Gets the line usage of this symbol definition
        /// </summary>
        public override LineUsage LineUsage
        {
            get { return _symbolDef == null ? null : _symbolDef.LineUsage; }
        }

        /// <summary>
        /// Gets the point usage of this symbol definition
        /// </summary>
        public override PointUsage PointUsage
        {
            get { return _symbolDef == null ? null : _symbolDef.PointUsage; }
        }

        /// <summary>
        /// Gets the area usage of this symbol definition
        /// </summary>
        public override AreaUsage AreaUsage
        {
            get { return _symbolDef == null ? null : _symbolDef.AreaUsage; }
        }
        #endregion Overrides
    }
}
