using System.Reflection;

namespace Autodesk.Gis.Map.Workflow.Services.Utilities
{
    /// <summary>
    /// propertyInfo.GetAttribute&lt;T&gt;(), as the input editor calls ReflectionUtils.GetAttribute.
    /// </summary>
    public static class PropertyInfoExtensions
    {
        public static T GetAttribute<T>(this PropertyInfo propInfo)
        {
            return ReflectionUtils.GetAttribute<T>(propInfo);
        }
    }
}
