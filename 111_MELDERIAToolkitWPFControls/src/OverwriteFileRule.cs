/*
 * Never fails validation. Both branches set IsPathValid to true, and an existing file at the
 * PathTextBox's path only adds the overwrite warning as the result's error content.
 */
using MELDERIA.Toolkit.WPF.Properties;
using System.Globalization;
using System.IO;
using System.Windows.Controls;

namespace MELDERIA.Toolkit.WPF.Controls
{
    class OverwriteFileRule : FilepathValidationRule
    {
        public OverwriteFileRule()
            : base(ValidationStep.UpdatedValue, true)
        {
        }

        public override ValidationResult Validate(object value, CultureInfo cultureInfo)
        {
            PathTextBox tb = ((System.Windows.Data.BindingExpression)value).ResolvedSource as PathTextBox;
            // An existing file is a warning, not an error.
            if (System.IO.File.Exists(tb.Text))
                return new ValidationResult(tb.IsPathValid = true, Resources.WarningFileOverwrite);

            return new ValidationResult(tb.IsPathValid = true, null);
        }
    }
}
