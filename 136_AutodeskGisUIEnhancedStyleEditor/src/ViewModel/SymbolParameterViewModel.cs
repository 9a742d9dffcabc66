/*
 * Lets the editor show and change one value of a symbol instance. The constructors all chain to
 * the last one, which stores the owner, definition, original value, default, data type, optional
 * instance property name and scale, and reads the owner's unit once. Reads resolve through
 * ValueParameter. Writes go either to a property of the instance by reflection or through
 * SetOverride into the owner's override lists, and OnValueChanged then raises every dependent
 * property. ValueWithScaleAndUnit and ShowExpressionDialog sit on top of ValueParameter,
 * converting between stored millimetres and the shown unit and scale.
 */
using System;
using System.Globalization;
using System.Reflection;
using Autodesk.Gis.ObjectModels.LayerDefinition;
using Autodesk.Gis.ObjectModels.SymbolDefinition;
using Autodesk.Gis.UI.ExpressionEditor;
using Autodesk.Gis.Utility;
using DialogResult = System.Windows.Forms.DialogResult;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel
{
    /// <summary>
    /// One editable value of a symbol instance. The value the symbol definition holds (the
    /// original value) is either a literal, shown but not editable, or a parameter reference
    /// ("%NAME%"), whose value is the instance's override of that parameter, else the parameter's
    /// default in the definition, else the given default; setting it writes the override. A value
    /// bound to a property of the symbol instance itself (InsertionOffsetX, PositioningAlgorithm)
    /// reads and writes that property. Lengths are kept in millimetres; ValueWithScaleAndUnit shows
    /// them multiplied by the instance's scale in the rule's unit.
    /// </summary>
    public class SymbolParameterViewModel : ViewModelBase
    {
        /// <summary>
        /// Up to four decimals without trailing zeros: 1/3 shows as 0.3333 and 2.50 as 2.5.
        /// </summary>
        private const string DoubleValueFormat = "0.####";

        protected SymbolInstanceViewModel _owner;
        protected SimpleSymbolDefinition _symbolDefinition;
        protected string _originalValue;
        protected string _defaultValue;
        protected DataType _dataType;
        private string _instancePropertyName;
        private string _scale;
        private LengthUnit _lengthUnit;
        /// <summary>
        /// A name set from outside, which takes precedence over the parameter's display name.
        /// </summary>
        private string _parameterName;

        public SymbolParameterViewModel(SymbolInstanceViewModel owner, SimpleSymbolDefinition symbolDefinition,
            string originalValue, string defaultValue)
            : this(owner, symbolDefinition, originalValue, defaultValue, null)
        {
        }

        /// <summary>
        /// The data type comes from the referenced parameter if one is found, else String.
        /// </summary>
        public SymbolParameterViewModel(SymbolInstanceViewModel owner, SimpleSymbolDefinition symbolDefinition,
            string originalValue, string defaultValue, string scale)
            : this(owner, symbolDefinition, originalValue, defaultValue,
                  ParameterDataType(symbolDefinition, originalValue, DataType.String), null, scale)
        {
        }

        public SymbolParameterViewModel(SymbolInstanceViewModel owner, SimpleSymbolDefinition symbolDefinition,
            string originalValue, string defaultValue, DataType dataType)
            : this(owner, symbolDefinition, originalValue, defaultValue, dataType, null, null)
        {
        }

        public SymbolParameterViewModel(SymbolInstanceViewModel owner, SimpleSymbolDefinition symbolDefinition,
            string originalValue, string defaultValue, DataType dataType, string scale)
            : this(owner, symbolDefinition, originalValue, defaultValue, dataType, null, scale)
        {
        }

        /// <summary>
        /// A value of the symbol's path or text picked by its data type (line weight, font height,
        /// line spacing).
        /// </summary>
        public SymbolParameterViewModel(SymbolInstanceViewModel owner, DataType dataType, string defaultValue, string scale)
            : this(owner, owner.SimpleSymbolDefinition, GraphicValue(owner, dataType), defaultValue, dataType, null, scale)
        {
        }

        public SymbolParameterViewModel(SymbolInstanceViewModel owner, SimpleSymbolDefinition symbolDefinition,
            string originalValue, string defaultValue, DataType dataType, string instancePropertyName, string scale)
        {
            _owner = owner;
            _symbolDefinition = symbolDefinition;
            _originalValue = originalValue;
            _defaultValue = defaultValue;
            _dataType = dataType;
            _instancePropertyName = instancePropertyName;
            _scale = scale;
            // The unit is copied here, so a later change of the owner's unit only shows once
            // LengthUnit is set.
            _lengthUnit = owner != null ? owner.Unit : LengthUnit.Millimeter;
        }

        /// <summary>
        /// Reads the literal or reference held by the owner's path or text symbol for the matching
        /// data type. Any other type, or a missing path or text symbol, gives a null original
        /// value.
        /// </summary>
        private static string GraphicValue(SymbolInstanceViewModel owner, DataType dataType)
        {
            switch (dataType)
            {
                case DataType.LineWeight:
                    return owner.PathSymbol != null ? owner.PathSymbol.LineWeight : null;
                case DataType.FontHeight:
                    return owner.TextSymbol != null ? owner.TextSymbol.Height : null;
                case DataType.LineSpacing:
                    return owner.TextSymbol != null ? owner.TextSymbol.LineSpacing : null;
            }
            return null;
        }

        /// <summary>
        /// The data type of the parameter the value refers to, else the given one.
        /// </summary>
        protected static DataType ParameterDataType(SimpleSymbolDefinition symbolDefinition, string originalValue, DataType dataType)
        {
            // A parameter the original value refers to decides the type; a literal or unknown
            // reference keeps the given type.
            Parameter parameter = FindParameter(symbolDefinition, ParseOverridedParameter(originalValue));
            return parameter != null ? parameter.DataType : dataType;
        }

        protected static Parameter FindParameter(SimpleSymbolDefinition symbolDefinition, string identifier)
        {
            // Null for a missing definition, an empty identifier or a definition without
            // parameters; otherwise the first parameter with an equal identifier.
            if (symbolDefinition == null || string.IsNullOrEmpty(identifier) || symbolDefinition.ParameterDefinition == null)
                return null;
            foreach (Parameter parameter in symbolDefinition.ParameterDefinition.Parameters)
            {
                if (parameter.Identifier == identifier)
                    return parameter;
            }
            return null;
        }

        #region Value

        /// <summary>
        /// The identifier of the parameter the original value refers to, or null for a literal.
        /// </summary>
        public string ParameterIdentifier
        {
            get { return ParseOverridedParameter(_originalValue); }
        }

        public DataType DataType { get { return _dataType; } }

        public virtual bool IsEditable
        {
            get
            {
                // A value bound to an instance property is always editable. Otherwise only a
                // parameter reference in a known definition is editable, so a literal stays
                // read-only here.
                return _instancePropertyName != null
                    || (_symbolDefinition != null && ParameterIdentifier != null);
            }
        }

        public bool IsExpression
        {
            get { return this.IsValueExpression(_dataType, ValueParameter); }
        }

        public string ValueParameter
        {
            get
            {
                string value;
                // Resolution order: instance property; else the instance's override; else the
                // parameter's default; else the literal itself. Any empty result falls back to the
                // given default.
                if (_instancePropertyName != null)
                {
                    // A property that is not a string reads as null here and so shows the given
                    // default.
                    value = InstanceProperty.GetValue(_owner.Instance, null) as string;
                }
                else
                {
                    string identifier = ParameterIdentifier;
                    if (identifier != null && _symbolDefinition != null)
                    {
                        ParameterOverrideViewModel parameterOverride = _owner.GetOverridedParameter(_symbolDefinition.Name, identifier);
                        // An override with an empty but non-null value is returned as is, not
                        // replaced by a default.
                        if (parameterOverride != null && parameterOverride.Value != null)
                            return parameterOverride.Value;
                        Parameter parameter = FindParameter(_symbolDefinition, identifier);
                        // For example, "%WIDTH%" with no override and a parameter default of ""
                        // ends up as the given default below.
                        value = parameter != null ? parameter.DefaultValue : null;
                    }
                    else
                    {
                        value = _originalValue;
                    }
                }
                return string.IsNullOrEmpty(value) ? _defaultValue : value;
            }
            set
            {
                // An unchanged value returns early, so no override is created and no notification
                // raised.
                if (ValueParameter == value)
                    return;
                if (_instancePropertyName != null)
                {
                    InstanceProperty.SetValue(_owner.Instance, value, null);
                }
                else if (!SetOverride(value))
                {
                    // A literal cannot be overridden: SetOverride returns false and nothing is
                    // notified.
                    return;
                }
                OnValueChanged();
            }
        }

        /// <summary>
        /// The same as ValueParameter, for the bindings that name it so.
        /// </summary>
        public string Value
        {
            get { return ValueParameter; }
            set { ValueParameter = value; }
        }

        private PropertyInfo InstanceProperty
        {
            // The property is found by name on each access.
            get { return typeof(SymbolInstance).GetProperty(_instancePropertyName); }
        }

        /// <summary>
        /// Writes the value as the instance's override of the parameter; false where the original
        /// value is no parameter.
        /// </summary>
        protected virtual bool SetOverride(string value)
        {
            string identifier = ParameterIdentifier;
            if (identifier == null || _symbolDefinition == null)
                return false;
            // An existing override is updated through its view model, which raises its own change.
            ParameterOverrideViewModel parameterOverride = _owner.GetOverridedParameter(_symbolDefinition.Name, identifier);
            if (parameterOverride != null)
            {
                parameterOverride.Value = value;
                return true;
            }
            // A new override goes into the instance's model list first and then into the owner's
            // view-model list, so that both lists hold it.
            Override newOverride = new Override();
            newOverride.SymbolName = _symbolDefinition.Name;
            newOverride.ParameterIdentifier = identifier;
            newOverride.ParameterValue = value;
            _owner.Instance.ParameterOverrides.Overrides.Add(newOverride);
            _owner.ParameterOverrides.Add(new ParameterOverrideViewModel(newOverride, _owner.StyleEditorContext, _owner));
            return true;
        }

        protected virtual void OnValueChanged()
        {
            // Raises every property derived from the stored value; the repeat subclasses add the
            // owner's extent update on top of this.
            OnPropertyChanged("ValueParameter");
            OnPropertyChanged("Value");
            OnPropertyChanged("IsExpression");
            NotifyValueWithUnitPropertyChanged();
        }

        public string ParameterName
        {
            get
            {
                if (_parameterName != null)
                    return _parameterName;
                // Only used while no name was set; setting null brings this lookup back.
                Parameter parameter = FindParameter(_symbolDefinition, ParameterIdentifier);
                return ParameterOverrideViewModel.getDisplayName(parameter != null ? parameter.DisplayName : null, _dataType);
            }
            set
            {
                _parameterName = value;
                OnPropertyChanged("ParameterName");
            }
        }

        #endregion

        #region Scale and unit

        /// <summary>
        /// The instance's scale the value is shown with: a number, an expression, or empty for none.
        /// </summary>
        public string ScaleStringValue
        {
            get { return _scale; }
            set
            {
                if (_scale != value)
                {
                    // Changing the scale leaves the stored value alone and only changes what is
                    // shown.
                    _scale = value;
                    NotifyValueWithUnitPropertyChanged();
                }
            }
        }

        public LengthUnit LengthUnit
        {
            get { return _lengthUnit; }
            set
            {
                if (_lengthUnit != value)
                {
                    // As with the scale, only the shown text changes.
                    _lengthUnit = value;
                    NotifyValueWithUnitPropertyChanged();
                }
            }
        }

        /// <summary>
        /// The value in the rule's unit, multiplied by the scale, as the user's locale writes
        /// numbers. Expressions are shown with the factors written into them.
        /// </summary>
        public string ValueWithScaleAndUnit
        {
            get
            {
                string value = ValueParameter;
                // An empty value is returned as is, without a unit or scale.
                if (string.IsNullOrEmpty(value))
                    return value;
                // This is the factor from the stored millimetres to the rule's unit; for
                // millimetres it is 1.
                double unitFactor = LengthConversion.MetersToUnit(_lengthUnit, 0.001);
                bool noScale = string.IsNullOrEmpty(_scale);
                if (IsNumber(value))
                {
                    // For example, in millimetres a value of 2.5 with scale "3" shows as 7.5. The
                    // string is formatted with the current culture, so it may show a decimal
                    // comma.
                    double data = ParseNumber(value) * unitFactor;
                    if (noScale)
                        return data.ToString(DoubleValueFormat);
                    if (IsNumber(_scale))
                        return (data * ParseNumber(_scale)).ToString(DoubleValueFormat);
                    // A numeric value with an expression scale becomes that expression multiplied
                    // by the converted number.
                    return ExpressionWithInternalFormat.ExpressionMultiplyDoubleVauleToUI(_scale, data);
                }
                // A value that is itself an expression gets the unit factor, times a numeric
                // scale, written into it.
                if (noScale || IsNumber(_scale))
                {
                    double factor = noScale ? unitFactor : unitFactor * ParseNumber(_scale);
                    return ExpressionWithInternalFormat.ExpressionMultiplyDoubleVauleToUI(value, factor);
                }
                // Both the value and the scale are expressions, so both are combined with the unit
                // factor in one expression.
                return ExpressionWithInternalFormat.ExpressionMultiplyScaleExpressionAndUnitfactorToUI(value, _scale, unitFactor);
            }
            set
            {
                if (string.IsNullOrEmpty(value))
                {
                    // An empty value is stored as it is, with no conversion.
                    ValueParameter = value;
                    NotifyValueWithUnitPropertyChanged();
                    return;
                }
                // This is the factor from the rule's unit back to millimetres.
                double unitFactor = LengthConversion.UnitToMeters(_lengthUnit, 1) * 1000;
                bool noScale = string.IsNullOrEmpty(_scale);
                // An expression scale counts as 1 here; that case takes the expression branch
                // below.
                double scale = noScale || !IsNumber(_scale) ? 1 : ParseNumber(_scale);
                // The value is typed in the user's locale; the symbol stores it in the invariant form.
                double typed = DataConversion.LocaleSpecificStringToDouble(value);
                // Text that does not parse as a number is taken as an expression.
                if (!double.IsNaN(typed))
                {
                    double data = typed * unitFactor;
                    if (noScale || IsNumber(_scale))
                        ValueParameter = (scale.EqualsZero() ? data : data / scale).ToString(CultureInfo.InvariantCulture);
                    else
                        ValueParameter = ExpressionWithInternalFormat.DoubleDivideScaleExpressionToData(data, _scale);
                }
                else
                {
                    // The typed expression is converted to millimetres and divided by the scale,
                    // with "1" standing for no scale.
                    ValueParameter = ExpressionWithInternalFormat.ExpressionMultiplyUnitfactorAndDivideScaleExpressionToData(
                        value, unitFactor, noScale ? "1" : _scale);
                }
                // Raised even when ValueParameter kept its value, so that bound text boxes re-read
                // the formatted text after any edit.
                NotifyValueWithUnitPropertyChanged();
            }
        }

        /// <summary>
        /// The text a text box shows: the value with scale and unit.
        /// </summary>
        public string ValueForTextBox
        {
            get { return ValueWithScaleAndUnit; }
        }

        public void NotifyValueWithUnitPropertyChanged()
        {
            OnPropertyChanged("ValueWithScaleAndUnit");
            OnPropertyChanged("ValueForTextBox");
        }

        private static bool IsNumber(string s)
        {
            double d;
            // The invariant culture and Float style mean "1,5" is not a number here and is handled
            // as an expression.
            return !string.IsNullOrEmpty(s) && double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, out d);
        }

        private static double ParseNumber(string s)
        {
            // Only called after IsNumber has accepted the string, which keeps this Parse from
            // throwing.
            return double.Parse(s, NumberStyles.Float, CultureInfo.InvariantCulture);
        }

        #endregion

        /// <summary>
        /// Lets the user write the value as an expression; the edited expression replaces it.
        /// </summary>
        public void ShowExpressionDialog()
        {
            ExpressionEditorUI editor = new ExpressionEditorUI(
                _owner.StyleEditorContext.ExpressionEditorContext, ValueWithScaleAndUnit);
            editor.SetExpressionEditorEvaluatorContext(_dataType);
            if (editor.ShowDialog() == DialogResult.OK)
                ValueWithScaleAndUnit = editor.ExpressionValue;
            editor.Dispose();
        }
    }
}
