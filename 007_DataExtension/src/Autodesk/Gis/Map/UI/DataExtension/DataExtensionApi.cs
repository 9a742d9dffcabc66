/*
 * Public static entry points that get, delete or rename a data extension on a feature source. Each
 * method first checks that every name is non-null and non-empty, throwing ArgumentException with
 * the parameter name if not. It then forwards the call to NativeMethods. Delete and rename wrap
 * their names in StringGasket instances and turn a false native result into an
 * InvalidOperationException.
 */
namespace Autodesk.Gis.Map.UI.DataExtension {
    using System;
    using System.Runtime.CompilerServices;

    public class DataExtensionApi
    {
        /// <summary>
        /// Returns the native extension pointer as is. Callers such as ConfirmUi compare it with
        /// null to detect a missing extension.
        /// </summary>
        public static unsafe MdfModel.Extension* GetExtension(string sFeatureSourceName, string sExtensionName)
        {
            if (string.IsNullOrEmpty(sFeatureSourceName))
                throw new ArgumentException("DataExtensionApi::GetExtension - Null or Empty", "sFeatureSourceName");
            if (string.IsNullOrEmpty(sExtensionName))
                throw new ArgumentException("DataExtensionApi::GetExtension - Null or Empty", "sExtensionName");

            return NativeMethods.FindExtension(sFeatureSourceName, sExtensionName);
        }

        public static void DeleteExtension(string sFeatureSourceName, string sExtensionName)
        {
            if (string.IsNullOrEmpty(sFeatureSourceName))
                throw new ArgumentException("DataExtensionApi::DeleteExtension - Null or Empty", "sFeatureSourceName");
            if (string.IsNullOrEmpty(sExtensionName))
                throw new ArgumentException("DataExtensionApi::DeleteExtension - Null or Empty", "sExtensionName");

            // The result is stored in a flag inside the using block, so each gasket is disposed
            // before any exception is thrown.
            bool bFailed;
            using (StringGasket extensionName = new StringGasket(sExtensionName))
            using (StringGasket featureSourceName = new StringGasket(sFeatureSourceName))
            {
                bFailed = !NativeMethods.RemoveExtension(featureSourceName, extensionName);
            }

            // The native call gives no reason for failing, so the exception carries a generic
            // message.
            if (bFailed)
                throw new InvalidOperationException("DataExtensionApi::DeleteExtension - Internal Operation failed.");
        }

        public static void RenameExtension(string sFeatureSourceName, string sOldExtensionName, string sNewExtensionName)
        {
            if (string.IsNullOrEmpty(sFeatureSourceName))
                throw new ArgumentException("DataExtensionApi::RenameExtension - Null or Empty", "sFeatureSourceName");
            if (string.IsNullOrEmpty(sOldExtensionName))
                throw new ArgumentException("DataExtensionApi::RenameExtension - Null or Empty", "sOldExtensionName");
            if (string.IsNullOrEmpty(sNewExtensionName))
                throw new ArgumentException("DataExtensionApi::RenameExtension - Null or Empty", "sNewExtensionName");

            bool bFailed;
            // Gaskets are disposed in the reverse of this order when the block exits, whether
            // normally or by exception.
            using (StringGasket newExtensionName = new StringGasket(sNewExtensionName))
            using (StringGasket oldExtensionName = new StringGasket(sOldExtensionName))
            using (StringGasket featureSourceName = new StringGasket(sFeatureSourceName))
            {
                // Arguments are passed as feature source, old name, new name, which is not the
                // order they are declared in.
                bFailed = !NativeMethods.ChangeExtensionName(featureSourceName, oldExtensionName, newExtensionName);
            }

            if (bFailed)
                throw new InvalidOperationException("DataExtensionApi::RenameExtension - Internal Operation failed.");
        }
    }
}
