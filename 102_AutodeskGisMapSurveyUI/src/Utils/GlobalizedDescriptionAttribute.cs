/*
 * Description attribute that resolves its resource key once, at construction, and falls back to
 * the key itself when the lookup returns null or empty; the parameterless form leaves the
 * description empty.
 */
using System;
using Autodesk.Gis.Map.Survey.Resources;

namespace Autodesk.Gis.Map.Survey.UI.Utils
{
    /// <exclude/>
    [System.AttributeUsage(AttributeTargets.All), System.Security.Permissions.HostProtection(System.Security.Permissions.SecurityAction.LinkDemand, SharedState=true)]
    public class GlobalizedDescriptionAttribute : System.ComponentModel.DescriptionAttribute
    {
        public GlobalizedDescriptionAttribute()
            : base(string.Empty)
        {
        }
        public GlobalizedDescriptionAttribute(string descResId)
        {
            string val = LocalizedStrings.GetString(descResId);
            if (val == null || val.Length == 0)
            {
                val = descResId;
            }
            DescriptionValue = val;
        }
    }
}
