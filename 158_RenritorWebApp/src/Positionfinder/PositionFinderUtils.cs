/*
 * Helpers for position-finder pages. GetAttribute pulls one value out of a comma-separated
 * name=value string. GetPositionFinderEntryMeta checks that an entry ID is numeric, then fetches
 * the entry's metadata through a short-lived WebPageSearchLogic, bracketed by the client's Begin
 * and Finish. GetMessage turns that metadata into a bracketed text prefix.
 */
using System;
using System.Web.UI;
using Renritor.Forms.Logic;
using Renritor.Web.App.Properties;
using System.Text.RegularExpressions;

namespace Renritor.Web.App.Positionfinder
{
    public class PositionFinderUtils
    {
        public static string GetAttribute(string attributes, string attributeName)
        {
            if (attributes == null)
            {
                return null;
            }

            // assoc <value>[^,]+)(,|$) is important 
            // as in the value could be also the "," but
            // only if the value is the last of the sequence.
            // Otherwise the value may not contain "," 
            string sPattern = @"(?<![^,\s])(?:" + attributeName + @")=(?<value>[^,=]+)(,|$)";
            // The lookbehind accepts the name only at the start of the string or after a comma or
            // whitespace, and matching ignores case. Example: attributes "Name=Road, ID=42" with
            // name "id" yields "42", while "GRID=5" does not match "id" because an R precedes it.
            Regex regAttr = new Regex(sPattern, RegexOptions.IgnoreCase);
            Match matchAttr = regAttr.Match(attributes);
            if (matchAttr.Success)
            {
                return matchAttr.Groups["value"].Value;
            }
            return null;
        }
        public static string ShowApplicationExceptionMessage(System.Exception ex, string message)
        {
            // Never returns normally; the given exception is thrown.
            throw (ex);
        }
        public static TBPositionFinderMeta GetPositionFinderEntryMeta(
            string tbDocumentID,
            string positionFinderEntryID,
            string entryIDNotValidMessage,
            string fidNotValidMessage,
            Client client,
            System.Web.UI.Page webPage)
        {
            // The ID is checked before the client, so a missing or non-numeric ID throws even when
            // no client is given; a null client then yields null without any lookup.
            if (positionFinderEntryID == null ||
                positionFinderEntryID == string.Empty)
            {
                throw new ArgumentNullException("PositionFinderEntryId", entryIDNotValidMessage);
            }
            long id;
            string message;
            try
            {
                id = System.Convert.ToInt64(positionFinderEntryID);
            }
            catch (System.Exception ex)
            {
                // The concatenated text serves as the format string, with the entry ID and the
                // conversion error as its arguments.
                message = String.Format(fidNotValidMessage + Resources.PositionFinderUtilsTryToConvert, positionFinderEntryID, ex.Message);
                throw new ArgumentException(message);
            }
            if (client == null)
            {
                return null;
            }
            client.Begin(webPage);
            // Dispose and Finish run even if the lookup throws.
            WebPageSearchLogic Logic = null;
            try
            {
                Logic = (WebPageSearchLogic)client.CreateInstance(typeof(WebPageSearchLogic));
                TBPositionFinderMeta meta = Logic.PositionFinderEntryMeta(tbDocumentID, id);
                return meta;
            }
            finally
            {
                if (Logic != null)
                {
                    Logic.Dispose();
                }
                client.Finish(webPage);
            }
        }

        public static string GetMessage(TBPositionFinderMeta tbPositionFinderMeta)
        {
            if (tbPositionFinderMeta == null)
            {
                return null;
            }
            // Appending to the null string treats it as empty, so the result reads like
            // "TBDocumentID[d] PositionFinderID[7] Name[n] GUIType[t]: ".
            string message = null;
            message += "TBDocumentID[" + tbPositionFinderMeta.DocumentID + "] ";
            message += "PositionFinderID[" + tbPositionFinderMeta.PositionFinderEntryID + "] ";
            message += "Name[" + tbPositionFinderMeta.PositionFinderEntryName + "] ";
            message += "GUIType[" + tbPositionFinderMeta.GUIType.ToString() + "]: ";
            return message;
        }

    }
}
