using System.Collections.Generic;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Compiler;
using Autodesk.Gis.Map.Workflow.Services;

namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    /// <summary>
    /// Validates a map activity: besides the base rules, each missing required property of its
    /// validation info is an error, under the property's name.
    /// </summary>
    public class MapPropertyValidator : ActivityValidator
    {
        public override ValidationErrorCollection Validate(ValidationManager manager, object obj)
        {
            ValidationErrorCollection errors = base.Validate(manager, obj);
            Activity activity = obj as Activity;
            if (activity == null)
                return errors;
            foreach (KeyValuePair<string, List<ErrorItem>> group in ActivityHelper.GetMissingRequiredParamInfo(activity))
            {
                foreach (ErrorItem item in group.Value)
                {
                    errors.Add(ValidationError.GetNotSetValidationError(item.PropertyName));
                }
            }
            return errors;
        }
    }
}
