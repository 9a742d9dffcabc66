/*
 * Wraps one parameter override of a symbol instance for binding. The constructor looks up, once,
 * the parameter the override targets among the simple definitions the owner's instance uses.
 * DataType, DefaultValue and DisplayName read that parameter and fall back when none was found.
 * Value reads and writes the override's own value directly.
 */
using System;
using System.Collections.Generic;
using Autodesk.Gis.ObjectModels.LayerDefinition;
using Autodesk.Gis.ObjectModels.SymbolDefinition;
using Autodesk.Gis.UI.StyleEditor;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel
{
    /// <summary>
    /// One parameter override of a symbol instance, bound to the parameter of the simple symbol
    /// definition it overrides (found by the override's symbol name and parameter identifier).
    /// Parameter stays null when the instance uses no such definition or parameter.
    /// </summary>
    public class ParameterOverrideViewModel : ViewModelBase
    {
        private Override _override;
        private IStyleEditorContext _context;
        private SymbolInstanceViewModel _owner;
        private Parameter _parameter;

        public ParameterOverrideViewModel(Override parameterOverride, IStyleEditorContext context, SymbolInstanceViewModel owner)
        {
            _override = parameterOverride;
            _context = context;
            _owner = owner;
            // The parameter is looked up only once, so a parameter added to the definition later
            // is not seen by this object.
            _parameter = FindParameter();
        }

        private Parameter FindParameter()
        {
            // A null context passes a null utility context on. Definitions without parameters are
            // skipped, and the first parameter with the override's symbol name and identifier
            // wins.
            IEnumerable<SimpleSymbolDefinition> definitions = SymbolizationHelper.GetSymbolsUsedByInstance(
                _context != null ? _context.UtilityContext : null, _owner.Instance);
            foreach (SimpleSymbolDefinition definition in definitions)
            {
                if (definition.Name != _override.SymbolName || definition.ParameterDefinition == null)
                    continue;
                foreach (Parameter parameter in definition.ParameterDefinition.Parameters)
                {
                    if (parameter.Identifier == _override.ParameterIdentifier)
                        return parameter;
                }
            }
            return null;
        }

        public Override Override { get { return _override; } }

        public Parameter Parameter { get { return _parameter; } }

        public IStyleEditorContext StyleEditorContext { get { return _context; } }

        public string SymbolName { get { return _override.SymbolName; } }

        public string ParameterIdentifier { get { return _override.ParameterIdentifier; } }

        public DataType DataType
        {
            // With no matching parameter, the override's value is treated as text.
            get { return _parameter != null ? _parameter.DataType : DataType.String; }
        }

        public string DefaultValue
        {
            get { return _parameter != null ? _parameter.DefaultValue : null; }
        }

        public string DisplayName
        {
            get { return getDisplayName(_parameter != null ? _parameter.DisplayName : null, DataType); }
        }

        public string Value
        {
            get { return _override.ParameterValue; }
            set
            {
                // An equal value writes nothing and raises no change notification.
                if (_override.ParameterValue != value)
                {
                    _override.ParameterValue = value;
                    OnPropertyChanged("Value");
                }
            }
        }

        /// <summary>
        /// The parameter's own display name where it has one, else the name of its data type.
        /// </summary>
        public static string getDisplayName(string displayName, DataType dataType)
        {
            // Without its own display name, the name is looked up as a resource keyed "DataType"
            // plus the enum name; for example, DataType.Real gives the key DataTypeReal. A missing
            // or empty resource leaves the bare enum name.
            if (!string.IsNullOrEmpty(displayName))
                return displayName;
            string name = Resource.ResourceManager.GetString("DataType" + dataType.ToString(), Resource.Culture);
            return string.IsNullOrEmpty(name) ? dataType.ToString() : name;
        }
    }
}
