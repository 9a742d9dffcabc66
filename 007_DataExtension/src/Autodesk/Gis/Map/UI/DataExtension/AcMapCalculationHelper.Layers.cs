using System;
using System.Linq;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.Gis.Map.Platform;
using OSGeo.MapGuide;
using FS = Autodesk.Gis.ObjectModels.FeatureSource;

namespace Autodesk.Gis.Map.UI.DataExtension
{
    /// <summary>
    /// The helper's members that the commands and dialogs call: the map layer a
    /// command names by its handle (the current map's layer whose object id it is; an empty handle names
    /// no layer, the data alone), the extension behind a layer, and the calculation prompts.
    /// </summary>
    public partial class AcMapCalculationHelper
    {
        /// <summary>The current map's layer of that object id; null for an empty handle.</summary>
        private static MgLayerBase FindLayer(string layerHandle)
        {
            if (string.IsNullOrEmpty(layerHandle))
                return null;
            foreach (MgLayerBase layer in AcMapMap.GetCurrentMap().GetLayers())
                if (layer.GetObjectId() == layerHandle)
                    return layer;
            return null;
        }

        private static string FeatureSourceName(MgLayerBase layer)
        {
            return new MgResourceIdentifier(layer.GetFeatureSourceId()).GetName();
        }

        /// <summary>0 when the extension behind the layer may change (or no layer is named), 1 when the
        /// layer has edits not yet saved, -1 when its feature source is offline, 2 for no such layer.</summary>
        internal static int CanExtensionBeChanged(string layerHandle)
        {
            if (string.IsNullOrEmpty(layerHandle))
                return 0;
            MgLayerBase layer = FindLayer(layerHandle);
            if (layer == null)
                return 2;
            if (NativeMethods.GetFeatureSource(FeatureSourceName(layer)) == null)
                return -1;
            AcMapLayer mapLayer = layer as AcMapLayer;
            if (mapLayer != null && mapLayer.GetIdsOfEditSetFeatures().Count > 0)
                return 1;
            return 0;
        }

        /// <summary>The extension the layer shows (its class is an extension of its feature source);
        /// empty when it shows a plain class or no layer is named.</summary>
        internal static string GetExtensionName(string layerHandle)
        {
            MgLayerBase layer = FindLayer(layerHandle);
            if (layer == null)
                return "";
            string className = layer.GetFeatureClassName() ?? "";
            className = className.Substring(className.IndexOf(':') + 1);
            return NativeMethods.FindExtensionModel(FeatureSourceName(layer), className) == null ? "" : className;
        }

        /// <summary>The current map's layers that show the extension (their class is the extension).</summary>
        internal static System.Collections.Generic.IEnumerable<MgLayerBase> LayersShowing(string featureSourceName, string extensionName)
        {
            foreach (MgLayerBase layer in AcMapMap.GetCurrentMap().GetLayers())
            {
                string className = layer.GetFeatureClassName() ?? "";
                if (FeatureSourceName(layer) == featureSourceName && className.Substring(className.IndexOf(':') + 1) == extensionName)
                    yield return layer;
            }
        }

        /// <summary>The handle of a layer of the current map that shows the extension; empty when the
        /// extension is on no layer.</summary>
        internal static string GetLayerIdHandle(string featureSourceName, string extensionName)
        {
            MgLayerBase layer = LayersShowing(featureSourceName, extensionName).FirstOrDefault();
            return layer == null ? "" : layer.GetObjectId();
        }

        /// <summary>Whether the feature source, its class and the layer (when one is named) are there.</summary>
        internal static bool AreParamsValidForAddCalculation(string featureSourceName, string schemaName, string className, string layerHandle)
        {
            if (NativeMethods.GetFeatureSource(featureSourceName) == null || string.IsNullOrEmpty(className))
                return false;
            if (StaticFunctions.GetJoinSecondaryClass(featureSourceName, schemaName, className) == null)
                return false;
            return string.IsNullOrEmpty(layerHandle) || FindLayer(layerHandle) != null;
        }

        /// <summary>
        /// Adds a calculated property to the extension the layer shows, or else to the class's
        /// extension named after it ("class" + "Extension"), made when there is none yet; the feature
        /// source is saved when the property is added.
        /// </summary>
        internal static unsafe bool AddCalculatedProperty(string featureSourceName, string schemaName, string className, string layerHandle)
        {
            string extensionName = GetExtensionName(layerHandle);
            if (extensionName.Length == 0)
                extensionName = className + "Extension";
            MdfModel.Extension* pExtension = StaticFunctions.AddStaticExtensionIfNeccessary(featureSourceName, extensionName);
            if (pExtension == null)
                return false;
            if (string.IsNullOrEmpty(pExtension->Model.FeatureClass))
                pExtension->Model.FeatureClass = schemaName + ":" + className;
            bool bRet = AddCalculatedProperty(featureSourceName, pExtension);
            if (bRet)
                featureSourceName.SaveFdoSchema();
            return bRet;
        }

        private static Editor Editor => Application.DocumentManager.MdiActiveDocument.Editor;

        private static string Ask(string prompt)
        {
            PromptResult res = Editor.GetString(prompt);
            return res.Status == PromptStatus.OK ? res.StringResult : null;
        }

        /// <summary>
        /// The calculation editor: asks on the command line for the new property's name (one the
        /// extension does not have yet) and its expression, and adds it to the extension.
        /// </summary>
        internal static unsafe bool AddCalculatedProperty(string featureSourceName, MdfModel.Extension* pExtension)
        {
            if (pExtension == null)
                return false;
            string name = Ask(Resource.String("PromptCalculationName"));
            if (string.IsNullOrEmpty(name))
                return false;
            if (pExtension->Model.CalculatedPropertys.Any(p => p.Name == name))
            {
                Editor.WriteMessage(string.Format(Resource.String("ErrorCalculationExists"), name));
                return false;
            }
            string expression = Ask(Resource.String("PromptCalculationExpression"));
            if (string.IsNullOrEmpty(expression))
                return false;
            pExtension->Model.CalculatedPropertys.Add(new FS.CalculatedProperty { Name = name, Expression = expression });
            return true;
        }

        /// <summary>Asks for the calculated property's new expression and sets it.</summary>
        internal static unsafe bool ModifyCalculatedProperty(string featureSourceName, MdfModel.Extension* pExtension, string propName)
        {
            FS.CalculatedProperty property = pExtension->Model.CalculatedPropertys.FirstOrDefault(p => p.Name == propName);
            if (property == null)
                return false;
            string expression = Ask(Resource.String("PromptCalculationExpression"));
            if (string.IsNullOrEmpty(expression))
                return false;
            property.Expression = expression;
            return true;
        }

        /// <summary>Adds the survey calculations X, Y and Z of the geometry (those not there yet);
        /// true when one was added.</summary>
        internal static unsafe bool AddCalculatedSurveyProperties(string featureSourceName, string geometryName, MdfModel.Extension* pExtension)
        {
            if (pExtension == null)
                return false;
            bool added = false;
            foreach (string function in new[] { "X", "Y", "Z" })
            {
                if (pExtension->Model.CalculatedPropertys.Any(p => p.Name == function))
                    continue;
                pExtension->Model.CalculatedPropertys.Add(new FS.CalculatedProperty { Name = function, Expression = function + "(" + geometryName + ")" });
                added = true;
            }
            return added;
        }
    }

    /// <summary>The names the helper turns into the model: an extension of a feature source, and the
    /// feature source written back.</summary>
    internal static class ExtensionNames
    {
        public static unsafe MdfModel.Extension* ToExtension(this string extensionName, string featureSourceName)
        {
            return NativeMethods.FindExtension(featureSourceName, extensionName);
        }

        public static bool SaveFdoSchema(this string featureSourceName)
        {
            return NativeMethods.SaveFeatureSource(featureSourceName);
        }
    }
}
