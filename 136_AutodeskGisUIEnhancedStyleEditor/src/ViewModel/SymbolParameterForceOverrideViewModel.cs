using System;
using System.Reflection;
using Autodesk.Gis.ObjectModels.SymbolDefinition;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel
{
    /// <summary>
    /// A symbol parameter that stays editable where the definition holds a literal: the first
    /// value set turns the literal at the given path of the definition (for example
    /// "LineUsage.StartOffset") into a new parameter whose default is the literal, and the value is
    /// written as the instance's override of it.
    /// </summary>
    public class SymbolParameterForceOverrideViewModel : SymbolParameterViewModel
    {
        private string _path;

        public SymbolParameterForceOverrideViewModel(SymbolInstanceViewModel owner, SimpleSymbolDefinition symbolDefinition,
            string originalValue, string defaultValue, string path)
            : this(owner, symbolDefinition, originalValue, defaultValue, path,
                  ParameterDataType(symbolDefinition, originalValue, DataType.String), null)
        {
        }

        public SymbolParameterForceOverrideViewModel(SymbolInstanceViewModel owner, SimpleSymbolDefinition symbolDefinition,
            string originalValue, string defaultValue, string path, DataType dataType, string scale)
            : base(owner, symbolDefinition, originalValue, defaultValue, dataType, null, scale)
        {
            _path = path;
        }

        public override bool IsEditable
        {
            get { return _symbolDefinition != null || base.IsEditable; }
        }

        protected override bool SetOverride(string value)
        {
            if (ParameterIdentifier == null && _symbolDefinition != null)
            {
                string identifier = _path.Replace('.', '_').ToUpperInvariant();
                if (FindParameter(_symbolDefinition, identifier) == null)
                {
                    Parameter parameter = new Parameter();
                    parameter.Identifier = identifier;
                    parameter.DefaultValue = string.IsNullOrEmpty(_originalValue) ? _defaultValue : _originalValue;
                    parameter.DataType = _dataType;
                    if (_symbolDefinition.ParameterDefinition == null)
                        _symbolDefinition.ParameterDefinition = new ParameterDefinition();
                    _symbolDefinition.ParameterDefinition.Parameters.Add(parameter);
                }
                string reference = "%" + identifier + "%";
                if (!SetPathValue(reference))
                    return false;
                _originalValue = reference;
            }
            return base.SetOverride(value);
        }

        /// <summary>
        /// Writes the value to the property the path names, from the definition down.
        /// </summary>
        private bool SetPathValue(string value)
        {
            object target = _symbolDefinition;
            string[] names = _path.Split('.');
            for (int i = 0; i < names.Length; i++)
            {
                PropertyInfo property = target.GetType().GetProperty(names[i]);
                if (property == null)
                    return false;
                if (i == names.Length - 1)
                {
                    property.SetValue(target, value, null);
                    return true;
                }
                target = property.GetValue(target, null);
                if (target == null)
                    return false;
            }
            return false;
        }
    }

    /// <summary>
    /// The repeat of a line symbol: a change also changes the symbol's extent.
    /// </summary>
    public class RepeatParameterViewModel : SymbolParameterViewModel
    {
        public RepeatParameterViewModel(SymbolInstanceViewModel owner, SimpleSymbolDefinition symbolDefinition,
            string originalValue, string defaultValue, string scale)
            : base(owner, symbolDefinition, originalValue, defaultValue, DataType.Real, null, scale)
        {
        }

        protected override void OnValueChanged()
        {
            base.OnValueChanged();
            _owner.NotityRepeatValueChanged();
        }
    }

    /// <summary>
    /// The repeat of a line symbol whose definition holds a literal repeat.
    /// </summary>
    public class RepeatParameterForceOverrideViewModel : SymbolParameterForceOverrideViewModel
    {
        public RepeatParameterForceOverrideViewModel(SymbolInstanceViewModel owner, SimpleSymbolDefinition symbolDefinition,
            string originalValue, string defaultValue, string path, DataType dataType, string scale)
            : base(owner, symbolDefinition, originalValue, defaultValue, path, dataType, scale)
        {
        }

        protected override void OnValueChanged()
        {
            base.OnValueChanged();
            _owner.NotityRepeatValueChanged();
        }
    }
}
