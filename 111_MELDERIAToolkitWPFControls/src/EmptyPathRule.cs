/*
 * Rejects a blank path after the bound value updates, recording the outcome on the bound
 * PathTextBox's IsPathValid as well as in the returned result.
 */
using MELDERIA.Toolkit.WPF.Properties;
using System;
using System.Globalization;
using System.Windows.Controls;

namespace MELDERIA.Toolkit.WPF.Controls
{
    class EmptyPathRule : FilepathValidationRule
    {
        public EmptyPathRule()
            : base(ValidationStep.UpdatedValue, true)
        {
        }

        public override ValidationResult Validate(object value, CultureInfo cultureInfo)
        {
            PathTextBox tb = ((System.Windows.Data.BindingExpression)value).ResolvedSource as PathTextBox;

            // Whitespace-only text also fails this check.
            if (String.IsNullOrWhiteSpace(tb.Text))
                return new ValidationResult(tb.IsPathValid = false, Resources.ErrorPathEmpty);

            return new ValidationResult(tb.IsPathValid = true, null);
        }
    }
}
