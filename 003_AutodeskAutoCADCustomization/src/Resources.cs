using System.Resources;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>The plug-in's strings (LocalResources.resx); a key it does not hold is shown as itself.</summary>
    internal static class LocalResources
    {
        private static readonly ResourceManager resources = new ResourceManager("Autodesk.AutoCAD.Customization.LocalResources", typeof(LocalResources).Assembly);

        public static string GetString(string name)
        {
            return resources.GetString(name) ?? name;
        }
    }

    /// <summary>The plug-in's icons, images and cursor (GlobalResources.resx).</summary>
    internal static class GlobalResources
    {
        private static readonly ResourceManager resources = new ResourceManager("Autodesk.AutoCAD.Customization.GlobalResources", typeof(GlobalResources).Assembly);

        public static object GetObject(string name)
        {
            return resources.GetObject(name);
        }
    }
}
