using System;


using System.Collections;

using Autodesk.Gis.Map.ObjectData;

namespace Autodesk.Gis.Map.UI.DataExtension {
/// <summary>
/// This class is a static helper class that exposes a number of methods
/// to help managed your source's fields.
/// </summary>
public partial class AcMapCalculationHelper
{
    /// <summary>
    /// This method creates a new calculated property in the extension
    /// that you provide for the specified source. It is done by calling the
    /// appropriated UI and NOT the API. So, 
    /// the user (of
    /// your application) must have the privilege to create the UI for AcMap
    /// DataExtension.
    /// </summary>
    /// <param name="featureSourceName">
    /// The name of the FDO provider that you are using. Usually you should use
    /// the fdo_provider connection string.
    /// </param>
    /// <param name="extensionName">
    /// The name of the extension that will have a new calculated property.
    /// </param>
    /// <returns>
    /// True if the property was added "correctly". It does not mean that
    /// the source will be updated. It means that the source was updated correctly,
    /// since the application does support or not the support of UI. The 
    /// function returns false when some error occurred, such as extension
    /// or source does not exist, lack of privilege, etc.
    /// </returns>
    public static bool AddCalculatedProperty(string featureSourceName, string extensionName)
    {
        // First we must check if we have a Extension or not. If no
        // Extension, should create a new one
        bool bRet;
        // Pointer work on the extension model needs an unsafe block; pExtension is not checked for
        // null here, so the overload receiving it decides what happens when the extension is
        // missing.
        unsafe
        {
            MdfModel.Extension* pExtension = extensionName.ToExtension(featureSourceName);
            bRet = AddCalculatedProperty(featureSourceName, pExtension);
            // The schema is saved only after a successful add, so a cancelled or failed UI leaves
            // the stored schema untouched.
            if (bRet)
                featureSourceName.SaveFdoSchema();
        }
        return bRet;
    }

    /// <summary>
    /// This method removes the extension named as specified if it exists and
    /// has neither calculations nor joins.
    /// </summary>
    /// <param name="featureSourceName">
    /// The name of the FDO provider that you are using.
    /// </param>
    /// <param name="extensionName">
    /// The name of the extension that will be removed if it is not used.
    /// </param>
    /// <returns>
    /// True if the extension was removed, false otherwise.
    /// </returns>
    public static bool RemoveExtensionIfIsTheCase(string featureSourceName, string extensionName)
    {
        // Stays false when the extension name does not resolve, so a missing extension reads as
        // "not removed".
        bool bRet = false;
        unsafe
        {
            MdfModel.Extension* pExtension = extensionName.ToExtension(featureSourceName);
            if (pExtension != null)
                bRet = RemoveExtensionIfIsTheCase(featureSourceName, pExtension);
        }
        return bRet;
    }

    /// <summary>
    /// This method will remove the extension if there are no calculations
    /// and no joins in it. If there are some, the extension will not be
    /// affected by this call.
    /// </summary>
    /// <param name="pExtension">
    /// The MdfModel.Extension pointer that will be removed if there are
    /// no calculation in it.
    /// </param>
    /// <returns>
    /// True if the extension was removed, false otherwise.
    /// </returns>
    unsafe static internal bool RemoveExtensionIfIsTheCase(string featureSourceName, MdfModel.Extension* pExtension)
    {
        // Just check for calculations...
        MdfModel.CalculatedPropertyCollection* plstCalculation = 
            pExtension->getCalculatedProperties();
        // A calculation counts only when its expression is non-empty and differs from its own
        // name; an entry whose expression is just its name is a plain pass-through and does not
        // keep the extension alive.
        for (int i = 0; i < plstCalculation->Count; i++)
        {
            MdfModel.CalculatedProperty* pCalculation = plstCalculation->GetAt(i);
            string strExpression = new string(pCalculation->getExpressionText());
            string strBaseProp = new string(
                ((MdfModel.Property*)pCalculation)->getName());
            // One real calculation is enough to keep the extension, so the scan stops at the first
            // match.
            if (strExpression != null && strExpression.Length > 0 &&
                strExpression != strBaseProp) // Found one!!!
                return false;
        }
        // If extension is not used, remove it
        if (pExtension->getJoins()->Count == 0)
        {
            string strExtName = new string(pExtension->getName());
            // Reached only when there are no real calculations and no joins; the extension is
            // deleted through the API rather than just emptied.
            DataExtensionApi.DeleteExtension(featureSourceName, strExtName);
            // True tells callers the extension is gone, so they must not save a schema for it
            // afterwards.
            return true;
        }

        return false;
    }

    /// <summary>
    /// This method creates a new calculated property in the extension
    /// that you provide for the specified source. It is done by calling the
    /// appropriated UI and NOT the API. So, 
    /// the user (of
    /// your application) must have the privilege to create the UI for AcMap
    /// DataExtension.
    /// </summary>
    /// <param name="featureSourceName">
    /// The name of the FDO provider that you are using. Usually you should use
    /// the fdo_provider connection string.
    /// </param>
    /// <param name="geometryName">
    /// The name of the geometry (usually "Geometry") of the source that will 
    /// have the calculated survey properties.
    /// </param>
    /// <param name="extensionName">
    /// The name of the extension that will have a new calculated properties.
    /// </param>
    /// <returns>
    /// True if the properties were added "correctly". It does not mean that
    /// the source will be updated. It means that the source was updated correctly,
    /// since the application does support or not the support of UI. The 
    /// function returns false when some error occurred, such as extension
    /// or source does not exist, lack of privilege, etc.
    /// </returns>
    public static bool AddCalculatedSurveyProperties(string featureSourceName, string geometryName, string extensionName)
    {
        // First we must check if we have a Extension or not. If no
        // Extension, should create a new one
        bool bRet;
        unsafe
        {
            // As in AddCalculatedProperty, a null extension is handed on, and the schema is saved
            // only on success.
            MdfModel.Extension* pExtension = extensionName.ToExtension(featureSourceName);
            bRet = AddCalculatedSurveyProperties(featureSourceName, geometryName,
                pExtension);
            if (bRet)
                featureSourceName.SaveFdoSchema();
        }
        return bRet;
     }

    /// <summary>
    /// This method removes a calculated property from the extension
    /// of the specified source, together with the calculations that depend
    /// on it, after the user has confirmed the deletion.
    /// </summary>
    /// <param name="featureSourceName">
    /// The name of the FDO provider that you are using. Usually you should use
    /// the fdo_provider connection string.
    /// </param>
    /// <param name="extensionName">
    /// The name of the extension from which this calculated property will be removed.
    /// </param>
    /// <param name="propName">
    /// The property name that will be removed from the calculation.
    /// </param>
    /// <returns>
    /// True if the property was removed, false if the extension does not exist
    /// or the user cancelled the deletion.
    /// </returns>
    public static bool RemoveCalculatedProperty(string featureSourceName, string extensionName, string propName)
    {
        bool bRet = false;
        unsafe
        {
            MdfModel.Extension* pExtension = extensionName.ToExtension(featureSourceName);
            if (pExtension != null)
            {
                // The list starts with the requested name; the confirmation step may grow it with
                // dependent calculations or empty it.
                ArrayList lstProp = new ArrayList();
                lstProp.Add(propName);
                Hashtable lstIndirectDelete = new Hashtable();
                Hashtable lstIndirectProp = new Hashtable();
                // Fills lstIndirectDelete with calculations that would be deleted indirectly and
                // lstIndirectProp with the properties they hang on.
                ConfirmUi.DeleteCalculatedProperties(featureSourceName, pExtension,
                    lstProp, lstIndirectDelete, lstIndirectProp);
                // An empty list means nothing is left to delete, so no question is asked and the
                // loop below does nothing.
                if (lstProp.Count > 0)
                {
                    string strDependentProps = "";
                    string strIndirectProp;
                    string strFormat;
                    // With no dependents the bullet list shows the requested properties; otherwise
                    // it shows the properties causing the cascade, and the third format argument
                    // lists the dependents, left empty in the first case.
                    if (lstIndirectDelete.Count == 0)
                    {
                        strFormat = Resource.String(
                            "ConfirmUi.DeleteCalculation.Message." +
                            "WithoutDependentCalculations");

                        // Show message confirmation
                        strIndirectProp = ConfirmUi.HumanReadableEnumeration(
                            lstProp, "BulletList");
                    }
                    else
                    {
                        strFormat = Resource.String(
                            "ConfirmUi.DeleteCalculation.Message." +
                            "WithtDependentCalculations");

                        // Show message confirmation
                        string[] lstKeys = new string[lstIndirectProp.Count];
                        // Hashtable keys are copied into arrays so HumanReadableEnumeration gets a
                        // plain list; their order follows the hashtable, not insertion.
                        lstIndirectProp.Keys.CopyTo(lstKeys, 0);
                        strIndirectProp = ConfirmUi.HumanReadableEnumeration(
                            lstKeys, "BulletList");

                        string[] lstKeys2 = new string[lstIndirectDelete.Count];
                        lstIndirectDelete.Keys.CopyTo(lstKeys2, 0);
                        strDependentProps = ConfirmUi.HumanReadableEnumeration(
                            lstKeys2, "BulletList");
                    }
                    // This is a resource id, looked up when the box is shown, not the caption text
                    // itself.
                    string strCaption = "ConfirmUi.DeleteCalculation.Title";
                    string strExtName = new string(pExtension->getName());
                    // Button2 makes "No" the default, so pressing Enter cancels the deletion; any
                    // answer but Yes returns false with nothing removed.
                    if (System.Windows.Forms.MessageBox.Show(
                        String.Format(strFormat, strExtName, strIndirectProp,
                        strDependentProps),
                        Resource.String(strCaption), 
                        System.Windows.Forms.MessageBoxButtons.YesNo, 
                        System.Windows.Forms.MessageBoxIcon.None,
                        System.Windows.Forms.MessageBoxDefaultButton.Button2) !=
                        System.Windows.Forms.DialogResult.Yes)
                        return false;
                }
                // Removal happens only after confirmation, and covers every name the confirmation
                // step left in the list, dependents included.
                foreach (string strCalcName in lstProp)
                    pExtension->removeCalculatedProperty(strCalcName);   
                
                // If the now-unused extension was deleted there is nothing left to save; otherwise
                // the change is written out.
                if (!RemoveExtensionIfIsTheCase(featureSourceName, pExtension))
                    featureSourceName.SaveFdoSchema();
                // True even when the extension itself was deleted, since the property is gone
                // either way.
                bRet = true;
            }
        }
        return bRet;
    }

    /// <summary>
    /// This method edit a new calculated property in the extension
    /// that you provide for the specified source. It is done by calling the
    /// appropriated UI and NOT the API. So, 
    /// the user (of
    /// your application) must have the privilege to create the UI for AcMap
    /// DataExtension.
    /// </summary>
    /// <param name="featureSourceName">
    /// The name of the FDO provider that you are using.
    /// </param>
    /// <param name="extensionName">
    /// The name of the extension that will have a calculated propertie changed.
    /// </param>
    /// <param name="propName">
    /// The property name that will be edited
    /// </param>
    /// <returns>
    /// True if the property was edited "correctly". It does not mean that
    /// the source will be updated. It means that the source was updated correctly,
    /// since the application does support or not the support of UI. The 
    /// function returns false when some error occurred, such as extension
    /// or source does not exist, lack of privilege, etc.
    /// </returns>
    public static bool EditCalculatedProperty(string featureSourceName, string extensionName, string propName)
    {
        bool bRet = false;
        unsafe
        {
            MdfModel.Extension* pExtension = extensionName.ToExtension(featureSourceName);
            if (pExtension != null)
            {
                // Saving follows only a successful edit, so a cancelled dialog writes nothing.
                bRet = ModifyCalculatedProperty(featureSourceName, pExtension, propName);
                if (bRet)
                    featureSourceName.SaveFdoSchema();
            }
        }
        return bRet;
    }

    /// <summary>
    /// This method verifies if the specified property is a calculated
    /// property for the specifieds Extension Name and provider.
    /// </summary>
    /// <param name="featureSourceName">
    /// The name of the FDO provider that you are using. Usually you should use
    /// the fdo_provider connection string.
    /// </param>
    /// <param name="extensionName">
    /// The name of the extension that will be checked for calculation.
    /// </param>
    /// <param name="propName">
    /// The name of the propery that will be checked if is a calculation or not.
    /// </param>
    /// <returns>
    /// True if the property is a calculation for this extension and provider.
    /// </returns>
    public static bool IsCalculatedProperty(string featureSourceName, string extensionName,
        string propName)
    {
        bool bRet = false;
        unsafe
        {
            MdfModel.Extension* pExtension = extensionName.ToExtension(featureSourceName);
            if (pExtension != null)
            {
                MdfModel.CalculatedPropertyCollection* plstCalculation =
                    pExtension->getCalculatedProperties();
                for (int i = 0; i < plstCalculation->Count; i++)
                {
                    MdfModel.CalculatedProperty* pCalc = plstCalculation->GetAt(i);
                    string expression = new string(pCalc->getExpressionText());
                    string prop = new string(
                        ((MdfModel.Property*)pCalc)->getName());
                    // The same "real calculation" rule as elsewhere: a pass-through entry named
                    // propName is not reported as calculated.
                    if (expression != null && expression.Length > 0
                        && expression != prop && propName == prop)
                    {
                        bRet = true;
                        break;
                    }
                }
            }
        }
        return bRet;
    }

    /// <summary>
    /// This method tells if extension (table) contains Join or not.
    /// </summary>
    /// <param name="featureSourceName">
    /// The source to be checked.
    /// </param>
    /// <param name="extensionName">
    /// The name of the extension (table) to be checked.
    /// </param>
    /// <returns>
    /// True if extension contains Join.
    /// </returns>
    public static bool IsExtensionWithJoin(string featureSourceName, string extensionName)
    {
        bool bRet = false;

        unsafe
        {
            MdfModel.Extension* pExtension = extensionName.ToExtension(featureSourceName);
            if (pExtension != null)
            {
                if (pExtension->getJoins()->Count > 0)
                    bRet = true;
            }
        }
        return bRet;
    }

    /// <summary>
    /// This method tells if extension (table) contains any Calculations or not.
    /// </summary>
    /// <param name="featureSourceName">
    /// The source to be checked.
    /// </param>
    /// <param name="extensionName">
    /// The name of the extension (table) to be checked.
    /// </param>
    /// <returns>
    /// True if extension contains calculation.
    /// </returns>
    public static bool IsExtensionWithCalculation(string featureSourceName, string extensionName)
    {
        bool bRet = false;

        unsafe
        {
            MdfModel.Extension* pExtension = extensionName.ToExtension(featureSourceName);
            if (pExtension != null)
            {
                MdfModel.CalculatedPropertyCollection* plstCalculation = 
                    pExtension->getCalculatedProperties();
                // Unlike the other checks, any entry counts here, including pass-through ones
                // whose expression equals their name.
                if (plstCalculation->Count > 0)
                    bRet = true;
            }
        }
        return bRet;
    }

    /// <summary>
    /// This method removes a list of calculated property in the extension
    /// of a specific connection.
    /// </summary>
    /// <param name="featureSourceName">
    /// The name of the FDO provider that you are using. Usually you should use
    /// the fdo_provider connection string.
    /// </param>
    /// <param name="extensionName">
    /// The name of the extension from which the calculated properties will be removed.
    /// </param>
    /// <returns>
    /// True if some calculated properties were found and removed, false
    /// otherwise or when the extension does not exist.
    /// </returns>
    public static bool RemoveAllCalculatedProperties(string featureSourceName, string extensionName)
    {
        bool bRet = false;
        unsafe
        {
            MdfModel.Extension* pExtension = extensionName.ToExtension(featureSourceName);
            if (pExtension != null)
            {
                ArrayList lstProps = new ArrayList();
                MdfModel.CalculatedPropertyCollection* plstCalculation = 
                    pExtension->getCalculatedProperties();
                // Names are gathered first and removed afterwards, because removing while indexing
                // the collection would shift later entries.
                for (int i = 0; i < plstCalculation->Count; i++)
                {
                    MdfModel.CalculatedProperty* pCalc = plstCalculation->GetAt(i);
                    string expression = new string(pCalc->getExpressionText());
                    string prop = new string(((MdfModel.Property*)pCalc)->getName());
                    if (expression != null && expression.Length > 0
                        && expression != prop ) // Found one!!!
                        lstProps.Add(prop);
                }
                // Pass-through entries are kept; this method neither saves the schema nor deletes
                // an empty extension, so callers handle both.
                if (lstProps.Count > 0)
                {
                    bRet = true;
                    foreach(string str in lstProps)
                        pExtension->removeCalculatedProperty(str);
                }
            }
        }
        return bRet;
    }

}
}
