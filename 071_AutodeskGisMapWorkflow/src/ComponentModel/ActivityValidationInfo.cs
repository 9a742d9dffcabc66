using System;
using System.Collections.Generic;

namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    /// <summary>
    /// The required properties of an activity, in groups: a group is filled when each of its
    /// properties has a value or a binding (see ActivityHelper.GetMissingRequiredParamInfo).
    /// </summary>
    public class ActivityValidationInfo
    {
        private List<ActivityValidationItems> requiredProperties = new List<ActivityValidationItems>();
        public List<ActivityValidationItems> RequiredProperties
        {
            get { return requiredProperties; }
        }
    }

    /// <summary>
    /// One group of required properties and the message shown when it is not filled.
    /// </summary>
    public class ActivityValidationItems
    {
        public string Message { get; set; }

        private List<ActivityValidationItem> items = new List<ActivityValidationItem>();
        public List<ActivityValidationItem> Items
        {
            get { return items; }
        }
    }

    /// <summary>
    /// A required property: its name, type and the message shown when it is empty.
    /// </summary>
    public class ActivityValidationItem
    {
        public string PropertyName { get; private set; }
        public Type PropertyType { get; private set; }
        public string Message { get; private set; }

        public ActivityValidationItem(string propertyName, Type propertyType, string message)
        {
            this.PropertyName = propertyName;
            this.PropertyType = propertyType;
            this.Message = message;
        }
    }

    /// <summary>
    /// A missing required property and its message.
    /// </summary>
    public class ErrorItem
    {
        public string PropertyName { get; private set; }
        public string Message { get; private set; }

        public ErrorItem(string propertyName, string message)
        {
            this.PropertyName = propertyName;
            this.Message = message;
        }
    }
}
