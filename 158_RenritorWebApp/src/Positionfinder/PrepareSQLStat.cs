using System;
using System.Collections.Generic;

using Renritor.Forms.Logic;

namespace Renritor.Web.App.Positionfinder
{
    class PrepareSQLStat
    {
        #region Create
        public PrepareSQLStat()
        {
        }
        #endregion

        #region Public Methods
        //print sql tidy
        public static string tidySQL(string sSql)
        {
            // Windows breaks become a space first; otherwise the "\r" and "\n" steps would turn
            // each into two spaces.
            sSql = sSql.Trim();         // remove leading and trailing whitespace
            sSql = sSql.Replace("\r\n", " ");   // Windows line breaks
            sSql = sSql.Replace("\r", " ");     // old Macintosh line breaks
            sSql = sSql.Replace("\n", " ");     // Unix line breaks
            // Only one trailing ";" is removed, and only if no whitespace follows it.
            if (sSql.EndsWith(";"))
            {
                sSql = sSql.Remove(sSql.Length - 1, 1);
            } // remove ";" in the end
            return sSql;
        }

        /// <summary>
        /// Returns null for null SQL; sWildcard must not be empty, or Replace throws.
        /// </summary>
        public static string replaceWildcard(string sSql, string sWildcard, string sValue)
        {
            if (sSql == null)
            {
                return null;
            }
            sSql = sSql.Replace(sWildcard, sValue);
            // After the case-sensitive replace, one more match is looked up in upper case, so the
            // wildcard must be upper case to be found this way; only the first such match is
            // replaced.
            if (sSql.IndexOf("$") != -1)
            {
                string sU = sSql.ToUpper();
                int index = sU.IndexOf(sWildcard);
                if (index != -1)
                {
                    sSql = sSql.Substring(0, index) + sValue +
                           sSql.Substring(index + sWildcard.Length);
                }
            }
            return sSql;
        }

        public static string SQLEncodeLikeSimple(string LikeValue)
        {
            if (LikeValue == null || LikeValue == string.Empty)
            {
                return null;
            }
            // Quotes are doubled first so the later replacements cannot add or split them.
            LikeValue = LikeValue.Replace("'", "''");
            LikeValue = LikeValue.Replace("*", "%");
            LikeValue = LikeValue.Replace("^", "_");
            // "--" becomes a single-character wildcard, so a value like "a--b" matches any "a?b".
            LikeValue = LikeValue.Replace("--", "_");
            return LikeValue;
        }
        #endregion
    }
}
