/*
 * Asks the user to confirm deleting a data extension or changing its join, and builds localized
 * lists of names for those messages. Both confirmations look up the layers that depend on the
 * extension and put them into the message as one readable list through HumanReadableEnumeration.
 * All text comes from resource keys, so the wording and list punctuation follow the current
 * resources. The Yes/No boxes default to No.
 */
namespace Autodesk.Gis.Map.UI.DataExtension {
    using System;
    using System.Collections;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Text;
    using System.Windows.Forms;

    public partial class ConfirmUi
    {
        [return: MarshalAs(UnmanagedType.U1)]
        public static unsafe bool DeleteExtension(string sFeatureSourceName, string sExtensionName)
        {
            // If no extension is found, the method returns false without showing a dialog, so
            // callers treat it as "do not delete".
            if (NativeMethods.FindExtension(sFeatureSourceName, sExtensionName) == null)
                return false;

            string  sTitle = Resource.String("ConfirmUi.DeleteExtension.Title");
            string[]    saDependents = FindDependentLayers(sFeatureSourceName, sExtensionName);
            string  sMessage;

            // The message names the extension and its layers only when something depends on it.
            // Otherwise a generic message is shown.
            if (saDependents.Length > 0)
            {
                string  sLayers = HumanReadableEnumeration(saDependents, "Inline");
                sMessage = string.Format(Resource.String("ConfirmUi.DeleteExtension.Message.WithDependentLayers"), sExtensionName, sLayers);
            }
            else
            {
                sMessage = Resource.String("ConfirmUi.DeleteExtension.Message.WithoutDependentLayers");
            }
            // Button2 is the default, so pressing Enter answers No. Only an explicit Yes returns
            // true.
            return MessageBox.Show(sMessage, sTitle, MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button2) == DialogResult.Yes;
        }

        [return: MarshalAs(UnmanagedType.U1)]
        public static bool ModifyJoin(string sFeatureSourceName, string sExtensionName, string sJoin)
        {
            string[]    saDependents = FindDependentLayers(sFeatureSourceName, sExtensionName);

            // A join change is confirmed only when layers depend on the extension.
            if (saDependents.Length > 0)
            {
                string  sCaption = Resource.String("ConfirmUi.ModifyJoin.Caption");
                string  sLayers = HumanReadableEnumeration(saDependents, "Inline");
                string  sMessage = string.Format(Resource.String("ConfirmUi.ModifyJoin.Message"), sExtensionName, sLayers);
                return MessageBox.Show(sMessage, sCaption, MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button2) == DialogResult.Yes;
            }
            // With no dependent layers, the change goes ahead without a prompt.
            return true;
        }

        public static string HumanReadableEnumeration(ArrayList saItems, string sStyle)
        {
            // ToArray with typeof(string) throws if any element is not a string.
            string[] array = (string[]) saItems.ToArray(typeof(string));
            return HumanReadableEnumeration(array, sStyle);
        }

        public static string HumanReadableEnumeration(string[] saItems)
        {
            return HumanReadableEnumeration(saItems, "Inline");
        }

        /// <summary>
        /// The list is built as Prefix, then the items, then Suffix. For [A,B,C] the result is
        /// Prefix A Separator B SeparatorLast C Suffix. For [A,B] it is Prefix A Separator2 B
        /// Suffix. A single item gets no separator, and an empty array gives Prefix followed by
        /// Suffix.
        /// </summary>
        public static string HumanReadableEnumeration(string[] saItems, string sStyle)
        {
            // Style names a resource group, so "Inline" reads the keys HumanList.Inline.Prefix and
            // so on.
            sStyle  = "HumanList." + sStyle;
            string  sPrefix = Resource.String(sStyle + ".Prefix");
            string  sSep = Resource.String(sStyle + ".Separator");
            string  sSepLast = Resource.String(sStyle + ".SeparatorLast");
            string  sSep2 = Resource.String(sStyle + ".Separator2");
            string  sSuffix = Resource.String(sStyle + ".Suffix");
            StringBuilder   sb = new StringBuilder(sPrefix);
            int nItems = saItems.Length;

            for (int i = 0; i < nItems; ++i)
            {
                sb.Append(saItems[i]);
                // The last item never gets a separator after it.
                if (i < nItems - 1)
                    if (nItems == 2)
                        sb.Append(sSep2);
                    else
                        sb.Append(i < nItems - 2 ? sSep : sSepLast);
            }
            sb.Append(sSuffix);
            return sb.ToString();
        }

        /// <summary>
        /// The ref locals are discarded, so only the returned name reaches the caller.
        /// </summary>
        public static unsafe string JoinPresentationName(MdfModel.Extension* pExtension, string sInternalName)
        {
            string pPresentationName = null;
            string pInternalName = null;
            return JoinPresentationName(pExtension, sInternalName, ref pPresentationName, ref pInternalName);
        }
    }
}
