/*
 * Validates a ForEach activity at design time, adding one error to the base composite checks when
 * the loop does not have exactly one enabled child.
 */
using System;
using System.Workflow.Activities;
using System.Workflow.ComponentModel.Compiler;
using System.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Resource;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    internal sealed class MapForEachValidator : CompositeActivityValidator
    {
        public override ValidationErrorCollection Validate(ValidationManager manager, object obj)
        {
            // Errors from the base composite validation are kept, and the child-count check is
            // appended after them.
            ValidationErrorCollection validationErrors = new ValidationErrorCollection(base.Validate(manager, obj));

            ForEach forEach = obj as ForEach;
            if (forEach == null)
            {
                // An object that is not a ForEach throws instead of producing a validation error.
                throw new ArgumentException(LocalizedStrings.GetString("ObjectTypeNotExpected"), "obj");
            }

            // For for-each activity, there should be exactly one enabled child activity.
            if (forEach.EnabledActivities.Count != 1)
            {
                // Zero children and two or more children both produce this error. Disabled
                // children are not counted.
                validationErrors.Add(new ValidationError(LocalizedStrings.GetString("ForEachShouldHaveOneChild"), 1547));
            }

            return validationErrors;
        }

    }
}
