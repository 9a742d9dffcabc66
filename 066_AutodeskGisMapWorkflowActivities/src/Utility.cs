using System;
using System.Workflow.Activities;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Compiler;
using System.Workflow.ComponentModel.Serialization;
using System.Workflow.Runtime;
using Autodesk.Gis.Map;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Activities;
using Autodesk.Gis.Map.Workflow.Resource;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.Windows;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Microsoft.Win32;
using OSGeo.MapGuide;
using System.Collections.Specialized;
using System.IO;

using Autodesk.Gis.Map.Platform;
using Autodesk.Gis.Map.Platform.Utils;

namespace Autodesk.Gis.Map.Workflow.Activities
{
#if THEME_SECOND_COPY // built from Theme.cs (README)
    enum Theme
    {
        NonVista,
        Vista_OtherStyle,
        /// <summary>
        /// Aero theme, used in Windows Vista and Windows 7
        /// </summary>
        Vista_Aero
    }
#endif

    class Utility
    {
        public const string WorkflowRegistryKey = "Applications\\AcMapWorkflow";

        /// <summary>
        /// Get the current theme.
        /// </summary>
        public static Theme CurrentTheme
        {
            get
            {
                if (Environment.OSVersion.Version.Major < 6)
                    return Theme.NonVista;

                if (String.Compare(
                     System.Windows.Forms.VisualStyles.VisualStyleInformation.DisplayName,
                        "Aero style", true) == 0)
                    return Theme.Vista_Aero;

                return Theme.Vista_OtherStyle;
            }
        }

        public static MgBatchPropertyCollection GetFeatures(MgClassDefinition classDef, MgFeatureReader reader)
        {
            StringCollection attributeNames = new StringCollection();

            // Read the property definition names which will be 
            // used to write the features.
            MgPropertyDefinitionCollection propertyDefinitions = classDef.GetProperties();
            foreach (MgPropertyDefinition propDef in propertyDefinitions)
            {
                attributeNames.Add(propDef.Name);
            }
            MgBatchPropertyCollection featCollection = new MgBatchPropertyCollection();

            while (reader.ReadNext())
            {
                featCollection.Add(Util.ReadFeature(reader, attributeNames));
            }

            reader.Close();

            return featCollection;
        }

        public static bool IsFileReadOnly(string fileName)
        {
            FileAttributes attrs = File.GetAttributes(fileName);
            return (FileAttributes.ReadOnly == (attrs & FileAttributes.ReadOnly));
        }

        public static MgLayerBase GetMgLayer(string layerName)
        {
            MgLayerCollection layers = AcMapMap.GetCurrentMap().GetLayers();
            return layers.Contains(layerName) ? layers.GetItem(layerName) : null;
        }

        /// <summary>
        /// Reads a stored value from the workflow registry key.
        /// </summary>
        /// <param name="valueName">The name of the registry value</param>
        /// <returns>The value data for the queried key</returns>
        public static object GetPasswordFromRegistry(string valueName)
        {
            try
            {
                string productKeyName = HostApplicationServices.Current.RegistryProductRootKey;

                productKeyName = productKeyName + @"\Applications\AcMapWorkflow";
                using (RegistryKey key = Registry.CurrentUser.OpenSubKey(productKeyName))

                if (key != null)
                {
                    object val = key.GetValue(valueName);
                    if (val != null)
                    {
                        return val;
                    }
                }
            }
            catch
            {
            }

            return null;
        }

        /// <summary>
        /// Writes a value to the workflow registry key.
        /// </summary>
        /// <param name="valueName">The name of the registry value</param>
        /// <param name="value">The string value data</param>
        public static void SetPasswordToRegistry(string valueName, string value)
        {
            try
            {
                string productKeyName = HostApplicationServices.Current.RegistryProductRootKey;

                productKeyName = productKeyName + @"\Applications\AcMapWorkflow";
                using (RegistryKey key = Registry.CurrentUser.CreateSubKey(productKeyName))
                if (key != null)
                {
                    key.SetValue(valueName, value);
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Removes a value from the workflow registry key.
        /// </summary>
        /// <param name="valueName">The name of the value to be deleted</param>
        public static void RemovePassordFromRegistry(string valueName)
        {
            try
            {
                string productKeyName = HostApplicationServices.Current.RegistryProductRootKey;
                productKeyName = productKeyName + @"\Applications\AcMapWorkflow";
                using (RegistryKey key = Registry.CurrentUser.OpenSubKey(productKeyName, true))

                if ((key != null) && (key.GetValue(valueName) != null))
                {
                    key.DeleteValue(valueName);
                }
            }
            catch (System.Exception exc) 
            {
                String.Compare(exc.Message, String.Empty); // to avoid empty catch block
            }
        }

   }
}
