/*
 * Loads material mapping rules from a semicolon-separated text file and looks up a material id
 * with U and V texture repeats for surface, layer, material, style, subassembly class and link
 * code names. Each rule's mask is turned into a lowercase, anchored regular expression when it is
 * loaded, and the match methods lowercase their input before testing it. ReadConfiguration clears
 * the rules first, so a missing name or file leaves none and the match methods fall through to
 * their default or null. MaterialMatchData carries each result.
 */
using System;
using System.Globalization;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Text.RegularExpressions;

namespace ObreRel.Civil3D.Export
{
    /// <summary>
    /// Summary description for SurfaceMaterialMatcher.
    /// </summary>
    public class SurfaceMaterialMatcher
    {
        private List<SurfaceMaterialMask> masks = new List<SurfaceMaterialMask>();

        internal class SurfaceMaterialMask
        {
            internal string Mask;
            internal int MaterialId;
            internal string MatchType;
            internal double UMapRepeat;
            internal double VMapRepeat;

            internal Regex Expression;

            internal SurfaceMaterialMask(string mask, int materialId, string matchType, double uMapRepeat, double vMapRepeat)
            {
                Mask = mask;
                MaterialId = materialId;
                MatchType = matchType;
                UMapRepeat = uMapRepeat;
                VMapRepeat = vMapRepeat;

                Expression = GetRegex();
            }

            /// <summary>
            /// The mask becomes ^mask$ in lower case; without wildcards it is also wrapped in \b.
            /// With wildcards, # becomes a digit, ? any single character and * any run, so EP*
            /// gives ^ep.*$ and L# gives ^l\d$. Other characters keep their regex meaning, so a dot
            /// in a mask matches any character.
            /// </summary>
            internal Regex GetRegex()
            {
                // An empty mask gives an empty pattern, which matches every input.
                if (string.IsNullOrEmpty(Mask))
                    return new Regex("");

                string canonicalMask = "^" + Mask + "$";

                if (canonicalMask.IndexOf('#') == -1 && 
                    canonicalMask.IndexOf('*') == -1 &&
                    canonicalMask.IndexOf('?') == -1)
                    return new Regex("\\b" + canonicalMask.ToLowerInvariant() + "\\b");

                string result1 = canonicalMask.ToLowerInvariant().Replace("#", "\\d");
                string result2 = result1.Replace("?", ".");

                return new Regex(result2.Replace("*", ".*"));
            }
        }

        #region Class Methods
        
        public string ConfigurationFile { get; set; }
        
        public bool ReadConfiguration(string fileName)
        {
            ConfigurationFile = fileName;

            masks.Clear();

            if (string.IsNullOrEmpty(ConfigurationFile))
                return false;

            if (!File.Exists(fileName))
                return false;

            TextReader tr = null;
            try
            {
                tr = new StreamReader(ConfigurationFile, Encoding.ASCII, true, 128);

                char[] delimiter = new char[1] { ';' };

                string aLine;
                while ((aLine = tr.ReadLine()) != null)
                {
                    // Blank lines and lines whose trimmed text starts with a semicolon are treated
                    // as comments.
                    if (string.IsNullOrEmpty(aLine) || (aLine.Trim().StartsWith(";")))
                        continue;

                    // Line format : Mask ;MaterialID; U-Map-Repeat ;V-Map-Repeat ;MatchType ;Description

                    string[] substrings = aLine.Split(delimiter, StringSplitOptions.RemoveEmptyEntries);

                    // Empty fields are removed by the split, so later fields shift left:
                    // A;;5;1;1;link still yields five usable fields, while a line with fewer than
                    // five is ignored.
                    if (substrings.Length < 5)
                        continue;

                    string mask = substrings[0].Trim();

                    // Lowercased so that it compares equal to the lowercase literals used by the
                    // match methods.
                    string matchType = substrings[4].ToLowerInvariant().Trim();

                    int materialId = -1;
                    double uMapRepeat = 1.0;
                    double vMapRepeat = 1.0;

                    // A line whose id or repeats fail invariant-culture parsing is dropped, and
                    // reading goes on with the next line.
                    try
                    {
                        materialId = Int32.Parse(substrings[1].Trim(), CultureInfo.InvariantCulture);
                        uMapRepeat = Double.Parse(substrings[2].Trim(), CultureInfo.InvariantCulture);
                        vMapRepeat = Double.Parse(substrings[3].Trim(), CultureInfo.InvariantCulture);
                    }
                    catch
                    {
                        // just skip to next line
                        continue;
                    }

                    masks.Add(new SurfaceMaterialMask(mask, materialId, matchType, uMapRepeat, vMapRepeat));
                }

                tr.Close();
            }
            catch
            {
                // Any other failure returns false, keeping the masks added before it.
                return false;
            }
            finally
            {
                if (tr != null)
                    tr.Close();
            }

            return true;
        }

        /// <summary>
        /// Shows one row per rule: mask, material id, and U and V repeat in invariant format, then
        /// the match type in upper case.
        /// </summary>
        public void FillListView(ListView listView)
        {
            listView.Items.Clear();

            for (int i = 0; i < masks.Count; i++)
            {
                ListViewItem item = new ListViewItem(masks[i].Mask);
                item.SubItems.Add(masks[i].MaterialId.ToString(CultureInfo.InvariantCulture));
                item.SubItems.Add(masks[i].UMapRepeat.ToString(CultureInfo.InvariantCulture));
                item.SubItems.Add(masks[i].VMapRepeat.ToString(CultureInfo.InvariantCulture));
                item.SubItems.Add(masks[i].MatchType.ToUpperInvariant());
                listView.Items.Add(item);
            }
        }

        /// <summary>
        /// Tries rule types in a fixed priority of surface, material, layer, then style, so a
        /// surface rule wins over a layer rule listed earlier; within one type, the first rule in
        /// file order wins. Returns defaultData when nothing matches.
        /// </summary>
        public MaterialMatchData Match(string surfaceName, string layerName, string materialName, string styleName, MaterialMatchData defaultData)
        {
            for (int i = 0; i < masks.Count; i++)
            {
                if (masks[i].MatchType == "surface" && masks[i].Expression.IsMatch(surfaceName.ToLowerInvariant()))
                {
                    return new MaterialMatchData(masks[i].MaterialId, masks[i].UMapRepeat, masks[i].VMapRepeat);
                }
            }
            for (int i = 0; i < masks.Count; i++)
            {
                if (masks[i].MatchType == "material" && masks[i].Expression.IsMatch(materialName.ToLowerInvariant()))
                {
                    return new MaterialMatchData(masks[i].MaterialId, masks[i].UMapRepeat, masks[i].VMapRepeat);
                }
            }
            for (int i = 0; i < masks.Count; i++)
            {
                if (masks[i].MatchType == "layer" && masks[i].Expression.IsMatch(layerName.ToLowerInvariant()))
                {
                    return new MaterialMatchData(masks[i].MaterialId, masks[i].UMapRepeat, masks[i].VMapRepeat);
                }
            }
            for (int i = 0; i < masks.Count; i++)
            {
                if (masks[i].MatchType == "style" && masks[i].Expression.IsMatch(styleName.ToLowerInvariant()))
                {
                    return new MaterialMatchData(masks[i].MaterialId, masks[i].UMapRepeat, masks[i].VMapRepeat);
                }
            }
            return defaultData;
        }

        /// <summary>
        /// Only subassembly rules apply; null means no match, which ExportCorridor treats as the
        /// cue to match by link codes.
        /// </summary>
        public MaterialMatchData MatchClass(string className)
        {
            for (int i = 0; i < masks.Count; i++)
            {
                if (masks[i].MatchType == "subassembly" && masks[i].Expression.IsMatch(className.ToLowerInvariant()))
                {
                    return new MaterialMatchData(masks[i].MaterialId, masks[i].UMapRepeat, masks[i].VMapRepeat);
                }
            }
            return null;
        }

        /// <summary>
        /// Only link rules apply, first in file order wins, and null means no match.
        /// </summary>
        public MaterialMatchData MatchLink(string linkCode)
        {
            for (int i = 0; i < masks.Count; i++)
            {
                if (masks[i].MatchType == "link" && masks[i].Expression.IsMatch(linkCode.ToLowerInvariant()))
                {
                    return new MaterialMatchData(masks[i].MaterialId, masks[i].UMapRepeat, masks[i].VMapRepeat);
                }
            }
            return null;
        }
        
        #endregion
    }

    /// <summary>
    /// Each successful lookup builds a new instance from the matching rule's id and repeats.
    /// </summary>
    public class MaterialMatchData
    {
        public int MaterialId { get; set; }
        public double URepeat { get; set; }
        public double VRepeat { get; set; }

        public MaterialMatchData()
        {
        }

        public MaterialMatchData(int materialId, double uRepeat, double vRepeat)
        {
            MaterialId = materialId;
            URepeat = uRepeat;
            VRepeat = vRepeat;
        }
    }
}
