/*
 * Category attribute whose text is a resource key. The base class passes that key to
 * GetLocalizedString, which looks it up in the survey string table. An optional Order value
 * travels with the category and is Int32.MaxValue when not given.
 */
using System;
using Autodesk.Gis.Map.Survey.Resources;

namespace Autodesk.Gis.Map.Survey.UI.Utils
{
    /// <exclude/>
    [System.AttributeUsage(AttributeTargets.All), System.Security.Permissions.HostProtection(System.Security.Permissions.SecurityAction.LinkDemand, SharedState=true)]
    public class GlobalizedCategoryAttribute : System.ComponentModel.CategoryAttribute
    {
        int order = Int32.MaxValue;
        public GlobalizedCategoryAttribute(string descResId)
            : base(descResId)
        {
        }

        public GlobalizedCategoryAttribute(string descResId, int order)
            : base(descResId)
        {
            this.order = order;
        }

        public int Order { get { return order; } }

        protected override string GetLocalizedString(string value)
        {
            return LocalizedStrings.GetString(value);
        }
    }
}
