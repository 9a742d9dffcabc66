/*
 * Exposes one parameter of a symbol instance for data binding, chosen by its DataType: a label, a
 * value and whether it is configurable. Its starting default is read from the instance's text or
 * path symbol, or taken from the caller. If that default names a symbol-definition parameter, the
 * parameter's override value and display name, or its definition default, are used instead. After
 * that, each property looks up the instance's parameter overrides of the same DataType on every
 * call. The first match supplies the label and value, and writes go to all matches.
 */
using System;
using System.Linq;
using Autodesk.Gis.ObjectModels.SymbolDefinition;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel
{
    /// <summary>
    /// To support data-binding for parameter of specific property
    /// such as text content, path color.
    /// It is used in property page - get/set/is configurable.
    /// Get/Set are only for InstanceOverride.
    /// </summary>
    public class SpecificParameterViewModel : ViewModelBase
    {
        private SymbolInstanceViewModel _instance; //the instance of symbol which the property belongs to
        private DataType _parameterType; //parameter type of the property

        // the default parameter value - required for a definition
        private string _defaultValue;

        // the parameter display name - get it from a definition
        private string _parameterDisplayName = String.Empty;

        /// <summary>
        /// Construct the  view model with instance view model and parameter type
        /// </summary>
        /// <param name="instance"></param>
        /// <param name="type"></param>
        /// <param name="defaultValue"></param>
        public SpecificParameterViewModel(SymbolInstanceViewModel instance, DataType type, string defaultValue)
        {
            // The instance and type are stored first because the properties below query the
            // instance's overrides by this type.
            _instance = instance;
            _parameterType = type;
            SetDefaultValue(instance, type, defaultValue, ref _defaultValue, ref _parameterDisplayName);
            // If resolution gave an empty or null default, the caller's defaultValue is used.
            if (String.IsNullOrEmpty(_defaultValue))
                _defaultValue = defaultValue;
        }

        /// <summary>
        /// Resolves the default value and display name in two steps. First it reads from the text
        /// or path symbol by type. Then, if ParseOverridedParameter yields a parameter name and the
        /// instance has a definition, it uses the matching override or the definition default.
        /// parameterDisplayName is only written in that second step.
        /// </summary>
        public static void SetDefaultValue(SymbolInstanceViewModel instance, DataType type, string defaultValue, ref string outputDefaultValue, ref string parameterDisplayName)
        {
            string defVal = string.Empty;

            switch (type)
            {
                // All text-related types read from the instance's TextSymbol.
                case DataType.Content:
                case DataType.Markup:
                case DataType.FontHeight:
                case DataType.FontName:
                case DataType.Bold:
                case DataType.Italic:
                case DataType.Underlined:
                case DataType.Overlined:
                case DataType.HorizontalAlignment:
                case DataType.VerticalAlignment:
                case DataType.Justification:
                case DataType.LineSpacing:
                case DataType.TextColor:
                case DataType.GhostColor:
                case DataType.FrameFillColor:
                case DataType.FrameLineColor:
                    GetDefaultValueForText(instance.TextSymbol, type, defaultValue, ref defVal);
                    break;
                //Path parameters
                case DataType.LineWeight:
                case DataType.LineColor:
                case DataType.FillColor:
                    GetDefaultValueForPath(instance.PathSymbol, type, defaultValue, ref defVal);
                    break;
                // Any other type, such as a marker property, takes the caller's default without
                // reading a symbol.
                default:
                    //Marker properties
                    defVal = defaultValue;
                    break;
            }
            outputDefaultValue = defVal;
            // The value read from the symbol may refer to a definition parameter; a non-empty
            // result is that parameter's name.
            string parameterDefName = SpecificParameterViewModel.ParseOverridedParameter(defVal);
            if (!String.IsNullOrEmpty(parameterDefName) && instance.SimpleSymbolDefinition != null)
            {
                ParameterOverrideViewModel overrideParam = instance.GetOverridedParameter(instance.SimpleSymbolDefinition.Name, parameterDefName);
                if (overrideParam != null)
                {
                    outputDefaultValue = overrideParam.Value;
                    parameterDisplayName = overrideParam.DisplayName;
                }
                else
                {
                    // No override exists for this parameter, so the value and display name come
                    // from the parameter's definition.
                    outputDefaultValue = instance.GetDefalutValueFromParameterDefinition(parameterDefName, ref parameterDisplayName);
                }
            }
        }

        /// <summary>
        /// Reads the path property for the given type. A null path, or a type not listed here,
        /// gives the caller's default.
        /// </summary>
        private static void GetDefaultValueForPath(Autodesk.Gis.ObjectModels.SymbolDefinition.Path path, DataType type, string defaultValue, ref string outputDefaultValue)
        {
            if (path == null)
            {
                outputDefaultValue = defaultValue;
                return;
            }

            switch (type)
            {
                case DataType.LineWeight:
                    outputDefaultValue = path.LineWeight;
                    break;
                case DataType.LineColor:
                    outputDefaultValue = path.LineColor;
                    break;
                case DataType.FillColor:
                    outputDefaultValue = path.FillColor;
                    break;

                default:
                    outputDefaultValue = defaultValue;
                    break;
            }
        }

        /// <summary>
        /// Reads the text property for the given type. A null text, or an unlisted type, gives the
        /// caller's default.
        /// </summary>
        private static void GetDefaultValueForText(Autodesk.Gis.ObjectModels.SymbolDefinition.Text text, DataType type, string defaultValue, ref string outputDefaultValue)
        {
            if (text == null)
            {
                outputDefaultValue = defaultValue;
                return;
            }

            switch (type)
            {
                case DataType.Bold:
                    outputDefaultValue = text.Bold;
                    break;
                case DataType.Italic:
                    outputDefaultValue = text.Italic;
                    break;
                case DataType.Underlined:
                    outputDefaultValue = text.Underlined;
                    break;
                case DataType.Overlined:
                    outputDefaultValue = text.Overlined;
                    break;
                case DataType.Justification:
                    outputDefaultValue = text.Justification;
                    break;
                case DataType.HorizontalAlignment:
                    outputDefaultValue = text.HorizontalAlignment;
                    break;
                case DataType.VerticalAlignment:
                    outputDefaultValue = text.VerticalAlignment;
                    break;
                case DataType.LineSpacing:
                    outputDefaultValue = text.LineSpacing;
                    break;
                case DataType.TextColor:
                    outputDefaultValue = text.TextColor;
                    break;
                case DataType.FrameFillColor:
                    // Without a frame there is no frame fill color, so the value comes from
                    // GetNoColorString called on the current output string.
                    if (text.Frame != null)
                        outputDefaultValue = text.Frame.FillColor;
                    else
                        outputDefaultValue = outputDefaultValue.GetNoColorString();
                    break;
                case DataType.GhostColor:
                    outputDefaultValue = text.GhostColor;
                    break;
                case DataType.FrameLineColor:
                    if (text.Frame != null)
                        outputDefaultValue = text.Frame.LineColor;
                    else
                        outputDefaultValue = outputDefaultValue.GetNoColorString();
                    break;
                case DataType.Content:
                    outputDefaultValue = text.Content;
                    break;
                case DataType.Markup:
                    outputDefaultValue = text.Markup;
                    break;
                case DataType.FontHeight:
                    outputDefaultValue = text.Height;
                    break;
                case DataType.FontName:
                    outputDefaultValue = text.FontName;
                    break;

                default:
                    outputDefaultValue = defaultValue;
                    break;
            }
        }

        /// <summary>
        /// For data-binding - to support the label display for specific parameter
        /// </summary>
        public string ParameterName
        {
            get
            {
                // The first override of this type supplies the label. With none, the label is
                // built from the stored display name and the type.
                var paramOverrides = _instance.ParameterOverrides.Where(p => p.DataType == _parameterType);
                if (paramOverrides.Count() == 0)
                    return ParameterOverrideViewModel.getDisplayName(_parameterDisplayName, _parameterType);
                else
                    return paramOverrides.First().DisplayName;
            }
        }

        /// <summary>
        /// Searching all the override parameters - to know if the parameter is configurable
        /// </summary>
        public bool IsConfigurable
        {
             get
             {
                 // Configurable means at least one override has this DataType. IsEmptyValue below
                 // is its exact opposite.
                 var paramOverrides = _instance.ParameterOverrides.Where(p => p.DataType == _parameterType);
                 return paramOverrides.Count() > 0;
             }
        }

        /// <summary>
        /// To know if there is any value for this parameter type
        /// </summary>
        public bool IsEmptyValue
        {
            get
            {
                // True when no override has this DataType, the same condition under which Value
                // returns the stored default.
                var paramOverrides = _instance.ParameterOverrides.Where(p => p.DataType == _parameterType);
                return paramOverrides.Count() == 0;
            }
        }

        /// <summary>
        /// Get/Set for the parameter value
        /// </summary>
        public string Value
        {
            get
            {
                // The query runs again on each access. With no override the stored default is
                // returned. Otherwise the first override's Value is used, falling back to its
                // DefaultValue when Value is null.
                var paramOverrides = _instance.ParameterOverrides.Where(p => p.DataType == _parameterType);
                if (paramOverrides.Count() == 0)
                    return _defaultValue;
                else
                    if (paramOverrides.First().Value == null)
                        return paramOverrides.First().DefaultValue;
                    else
                        return paramOverrides.First().Value;
            }
            set
            {
                var paramOverrides = _instance.ParameterOverrides.Where(p => p.DataType == _parameterType);
                // A single override is set directly, and this class raises no change for Value
                // itself. When there are several, all are set and Value is raised once.
                if (paramOverrides.Count() == 1)
                {
                    paramOverrides.First().Value = value;
                }
                else if (paramOverrides.Count() > 1)
                {
                    // View updates are suspended while each override is written. The count
                    // returned here is passed back to ActivateUpdateView afterwards.
                    int suppressCount = _instance.SuppressUpdateView();
                    foreach (ParameterOverrideViewModel overrideparam in paramOverrides)
                    {
                        overrideparam.Value = value;
                    }
                    base.OnPropertyChanged("Value");
                    _instance.ActivateUpdateView(suppressCount);
                }
                else
                {
                    // With no override of this type the value is not stored anywhere and is
                    // dropped.
                    return;
                }
            }

        }
    }
}
