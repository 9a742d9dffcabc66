/*
 * Attribute carrying a display name that is resolved from a resource key when it is constructed or
 * when NameValue is set.
 */
using System;
using Autodesk.Gis.Map.Survey.Resources;

namespace Autodesk.Gis.Map.Survey.UI.Utils
{
    /// <exclude/>
    [System.AttributeUsage(AttributeTargets.All), System.Security.Permissions.HostProtection(System.Security.Permissions.SecurityAction.LinkDemand, SharedState=true)]
    public class GlobalizedNameAttribute : System.Attribute
    {
        string nameResId;
        string nameValue;

        public GlobalizedNameAttribute()
        {
        }

        public GlobalizedNameAttribute(string descResId)
        {
            this.nameResId = descResId;
            this.nameValue = LocalizedStrings.GetString(nameResId);
        }

        /// <summary>
        /// Returns the localized text; this is null when the attribute was built without a key.
        /// </summary>
        public virtual string Name
        {
            get
            {
                return this.nameValue;
            }
        }

        /// <summary>
        /// Reads back the resource key, not the localized text; setting it looks the text up again,
        /// so Name follows the new key.
        /// </summary>
        protected string NameValue
        {
            get
            {
                return nameResId;
            }
            set
            {
                nameResId = value;
                nameValue = LocalizedStrings.GetString(nameResId);
            }
        }
    }
}
