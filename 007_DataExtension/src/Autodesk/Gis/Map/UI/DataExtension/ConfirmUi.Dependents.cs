using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using FS = Autodesk.Gis.ObjectModels.FeatureSource;

namespace Autodesk.Gis.Map.UI.DataExtension
{
    /// <summary>The confirmations' members for dependents: the layers that show an extension,
    /// the calculations a deletion takes with it, and a join's presentation name.</summary>
    public partial class ConfirmUi
    {
        /// <summary>The names of the current map's layers that show the extension.</summary>
        public static string[] FindDependentLayers(string sFeatureSourceName, string sExtensionName)
        {
            return AcMapCalculationHelper.LayersShowing(sFeatureSourceName, sExtensionName).Select(l => l.GetName()).ToArray();
        }

        /// <summary>
        /// Prepares deleting the calculated properties named in lstProp: names that are no calculated
        /// property of the extension are dropped; every calculation whose expression uses one to be
        /// deleted is deleted too, added to lstProp and to lstIndirectDelete, and the property it uses
        /// goes into lstIndirectProp.
        /// </summary>
        public static unsafe void DeleteCalculatedProperties(string sFeatureSourceName, MdfModel.Extension* pExtension,
            ArrayList lstProp, Hashtable lstIndirectDelete, Hashtable lstIndirectProp)
        {
            List<FS.CalculatedProperty> calculations = pExtension->Model.CalculatedPropertys.ToList();
            for (int i = lstProp.Count - 1; i >= 0; i--)
                if (!calculations.Any(c => c.Name == (string)lstProp[i]))
                    lstProp.RemoveAt(i);
            for (int i = 0; i < lstProp.Count; i++)
            {
                string name = (string)lstProp[i];
                Regex uses = new Regex(@"(?<![\w])" + Regex.Escape(name) + @"(?![\w])");
                foreach (FS.CalculatedProperty calculation in calculations)
                {
                    if (lstProp.Contains(calculation.Name) || !uses.IsMatch(calculation.Expression ?? ""))
                        continue;
                    lstProp.Add(calculation.Name);
                    lstIndirectDelete[calculation.Name] = name;
                    lstIndirectProp[name] = calculation.Name;
                }
            }
        }

        /// <summary>The name a join shows (its name); the internal name is the same.</summary>
        public static unsafe string JoinPresentationName(MdfModel.Extension* pExtension, string sInternalName,
            ref string pPresentationName, ref string pInternalName)
        {
            MdfModel.AttributeRelate* relate = Module1.FindAttributeRelate(pExtension, sInternalName);
            pInternalName = sInternalName;
            pPresentationName = relate == null ? sInternalName : relate->Model.Name;
            return pPresentationName;
        }
    }
}
