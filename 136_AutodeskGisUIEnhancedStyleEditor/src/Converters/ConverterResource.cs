/*
 * Looks up the converters' display texts by key through one resource manager, which is built on
 * first use and then shared by every property.
 */
using System.Resources;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.Converters
{
    /// <summary>
    /// The texts the converters show (ConverterResource.resx).
    /// </summary>
    internal static class ConverterResource
    {
        private static ResourceManager _resourceManager;

        private static ResourceManager ResourceManager
        {
            get
            {
                // The base name must match the namespace-qualified name of the embedded resource;
                // if it does not, every lookup throws MissingManifestResourceException.
                if (_resourceManager == null)
                    _resourceManager = new ResourceManager("Autodesk.Gis.UI.EnhancedStyleEditor.Converters.ConverterResource", typeof(ConverterResource).Assembly);
                return _resourceManager;
            }
        }

        /// <summary>
        /// Each property looks up its key on every read, so the text follows the current UI
        /// culture; a key missing from the resources gives null.
        /// </summary>
        internal static string Expression { get { return ResourceManager.GetString("Expression"); } }
        internal static string Justification_Left { get { return ResourceManager.GetString("Justification_Left"); } }
        internal static string Justification_Center { get { return ResourceManager.GetString("Justification_Center"); } }
        internal static string Justification_Right { get { return ResourceManager.GetString("Justification_Right"); } }
        internal static string Justification_Justified { get { return ResourceManager.GetString("Justification_Justified"); } }
        internal static string Justification_FromAlignment { get { return ResourceManager.GetString("Justification_FromAlignment"); } }
    }
}
