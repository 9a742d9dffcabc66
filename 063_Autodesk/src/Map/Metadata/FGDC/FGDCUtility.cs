/*
 * Supports the FGDC metadata editor. It holds an empty document and a full template, converts
 * between DateTime values and FGDC date strings, and decides how each property tree node is
 * edited. InitializePropertyTreeNode runs first: it sets a node's node type and data type from its
 * descriptor type, then from its element name. InitializeEditingControl later acts on those
 * choices. It fills a combo box, sets numeric limits on latitude and longitude editors, or
 * attaches menu buttons and a dialog handler to a custom editor. Folder nodes are made read-only.
 */
using Autodesk.Map.Metadata.Common.UI;
using System;

namespace Autodesk.Map.Metadata.FGDC
{
    public class FGDCUtility
    {

        #region Constants

        /// <summary>
        /// A metadata root with no content, the smallest document the editor can hold.
        /// </summary>
        public const string FGDC_EMPTY_METADATA_XML = "<metadata></metadata>";
        /// <summary>
        /// Skeleton document whose elements are all empty, so the editor has a node for each field.
        /// Shared blocks such as citeinfo, cntinfo and timeinfo appear at each place they are used.
        /// dsgpolyo and dsgpolyx each hold four grngpoin points. The spref/horizsys/geograph part
        /// holds the latres, longres and geogunit elements the horizontal geographic editor reads
        /// and writes.
        /// </summary>
        public const string FGDC_TEMPLATE_MEATDATA_XML = "<metadata><idinfo><citation><citeinfo><origin /><pubdate /><pubtime /><title /><edition /><geoform /><serinfo><sername /><issue /></serinfo><pubinfo><pubplace /><publish /></pubinfo><othercit /><onlink /><lworkcit><citeinfo><origin /><pubdate /><pubtime /><title /><edition /><geoform /><serinfo><sername /><issue /></serinfo><pubinfo><pubplace /><publish /></pubinfo><othercit /><onlink /></citeinfo></lworkcit></citeinfo></citation><descript><abstract /><purpose /><supplinf /></descript><timeperd><timeinfo><sngdate><caldate /><time /></sngdate></timeinfo><current /></timeperd><status><progress /><update /></status><spdom><bounding><westbc /><eastbc /><northbc /><southbc /></bounding><dsgpoly><dsgpolyo><grngpoin><gringlat /><gringlon /></grngpoin><grngpoin><gringlat /><gringlon /></grngpoin><grngpoin><gringlat /><gringlon /></grngpoin><grngpoin><gringlat /><gringlon /></grngpoin></dsgpolyo><dsgpolyx><grngpoin><gringlat /><gringlon /></grngpoin><grngpoin><gringlat /><gringlon /></grngpoin><grngpoin><gringlat /><gringlon /></grngpoin><grngpoin><gringlat /><gringlon /></grngpoin></dsgpolyx></dsgpoly></spdom><keywords><theme><themekt /><themekey /></theme><place><placekt /><placekey /></place><stratum><stratkt /><stratkey /></stratum><temporal><tempkt /><tempkey /></temporal></keywords><accconst /><useconst /><ptcontac><cntinfo><cntperp><cntper /><cntorg /></cntperp><cntpos /><cntaddr><addrtype /><address /><city /><state /><postal /><country /></cntaddr><cntvoice /><cnttdd /><cntfax /><cntemail /><hours /><cntinst /></cntinfo></ptcontac><browse><browsen /><browsed /><browset /></browse><datacred /><secinfo><secsys /><secclass /><sechandl /></secinfo><native /><crossref><citeinfo><origin /><pubdate /><pubtime /><title /><edition /><geoform /><serinfo><sername /><issue /></serinfo><pubinfo><pubplace /><publish /></pubinfo><othercit /><onlink /><lworkcit><citeinfo><origin /><pubdate /><pubtime /><title /><edition /><geoform /><serinfo><sername /><issue /></serinfo><pubinfo><pubplace /><publish /></pubinfo><othercit /><onlink /></citeinfo></lworkcit></citeinfo></crossref></idinfo><dataqual><attracc><attraccr /><qattracc><attraccv /><attracce /></qattracc></attracc><logic /><complete /><posacc><horizpa><horizpar /><qhorizpa><horizpav /><horizpae /></qhorizpa></horizpa><vertacc><vertaccr /><qvertpa><vertaccv /><vertacce /></qvertpa></vertacc></posacc><lineage><srcinfo><srccite><citeinfo><origin /><pubdate /><pubtime /><title /><edition /><geoform /><serinfo><sername /><issue /></serinfo><pubinfo><pubplace /><publish /></pubinfo><othercit /><onlink /><lworkcit><citeinfo><origin /><pubdate /><pubtime /><title /><edition /><geoform /><serinfo><sername /><issue /></serinfo><pubinfo><pubplace /><publish /></pubinfo><othercit /><onlink /></citeinfo></lworkcit></citeinfo></srccite><srcscale /><typesrc /><srctime><timeinfo><sngdate><caldate /><time /></sngdate></timeinfo><srccurr /></srctime><srccitea /><srccontr /></srcinfo><procstep><procdesc /><srcused /><procdate /><proctime /><srcprod /><proccont><cntinfo><cntperp><cntper /><cntorg /></cntperp><cntpos /><cntaddr><addrtype /><address /><city /><state /><postal /><country /></cntaddr><cntvoice /><cnttdd /><cntfax /><cntemail /><hours /><cntinst /></cntinfo></proccont></procstep></lineage><cloud /></dataqual><spdoinfo><indspref /><direct /><ptvctinf><sdtsterm><sdtstype /><ptvctcnt /></sdtsterm></ptvctinf></spdoinfo><spref><horizsys><geograph><latres /><longres /><geogunit /></geograph><geodetic><horizdn /><ellips /><semiaxis /><denflat /></geodetic></horizsys><vertdef><altsys><altdatum /><altres /><altunits /><altenc /></altsys><depthsys><depthdn /><depthres /><depthdu /><depthem /></depthsys></vertdef></spref><eainfo><detailed><enttyp><enttypl /><enttypd /><enttypds /></enttyp><attr><attrlabl /><attrdef /><attrdefs /><attrdomv><edom><edomv /><edomvd /><edomvds /></edom></attrdomv><begdatea /><enddatea /><attrvai><attrva /><attrvae /></attrvai><attrmfrq /></attr></detailed><overview><eaover /><eadetcit /></overview></eainfo><distinfo><distrib><cntinfo><cntperp><cntper /><cntorg /></cntperp><cntpos /><cntaddr><addrtype /><address /><city /><state /><postal /><country /></cntaddr><cntvoice /><cnttdd /><cntfax /><cntemail /><hours /><cntinst /></cntinfo></distrib><resdesc /><distliab /><stdorder><nondig /><fees /><ordering /><turnarnd /></stdorder><custom /><techpreq /><availabl><timeinfo><sngdate><caldate /><time /></sngdate></timeinfo></availabl></distinfo><metainfo><metd /><metrd /><metfrd /><metc><cntinfo><cntperp><cntper /><cntorg /></cntperp><cntpos /><cntaddr><addrtype /><address /><city /><state /><postal /><country /></cntaddr><cntvoice /><cnttdd /><cntfax /><cntemail /><hours /><cntinst /></cntinfo></metc><metstdn /><metstdv /><mettc /><metac /><metuc /><metsi><metscs /><metsc /><metshd /></metsi><metextns><onlink /><metprof /></metextns></metainfo></metadata>";

        #endregion

        #region Public utility methods
        /// <summary>
        /// Converts date to string
        /// </summary>
        /// <param name="date">The date to convert</param>
        /// <returns>Formatted string</returns>
        public static string ConvertDateToString(DateTime date)
        {
            // Writes a four-digit year, two-digit month and two-digit day with no separators. This
            // is the eight-character form that the full-date path of ConvertStringToDate reads
            // back.
            return date.ToString("yyyyMMdd");
        }

        /// <summary>
        /// Converts string to date
        /// </summary>
        /// <param name="str">The string to convert</param>
        /// <returns>Date-formatted object</returns>
        public static DateTime ConvertStringToDate(string str)
        {
            try
            {

                #region Preprocess string
                // The string is lower-cased so prefixes match in any case. The three prefix checks
                // run in order on whatever text remains. The flag starts true, so a string with no
                // prefix takes the year-month-day path, the same as one starting with "bc".
                bool bc = true;
                str = str.ToLower();
                if (str.StartsWith("bc"))
                {
                    str = str.Substring(2);
                    bc = true;
                }
                if (str.StartsWith("cc"))
                {
                    str = str.Substring(2);
                    bc = false;
                }
                if (str.StartsWith("cd"))
                {
                    str = str.Substring(2);
                    bc = false;
                }
                #endregion

                #region Parse string
                // Fields are read by position: characters 0–3 give the year, 4–5 the month and 6–7
                // the day. Missing parts default to 1: "0312" gives year 312, month 1, day 1, and
                // a six-character string gets day 1. The day is read only when the length is
                // exactly 8, so longer strings also get day 1. A string shorter than four
                // characters is parsed whole as the year.
                if (bc)
                {
                    int year;
                    if (str.Length >= 4) { year = Convert.ToInt32(str.Substring(0, 4)); }
                    else { year = Convert.ToInt32(str); }
                    int month;
                    if (str.Length >= 6) { month = Convert.ToInt32(str.Substring(4, 2)); }
                    else { month = 1; }
                    int day;
                    if (str.Length == 8) { day = Convert.ToInt32(str.Substring(6, 2)); }
                    else { day = 1; }
                    return new DateTime(year, month, day);
                }
                else
                {
                    // After a "cc" or "cd" prefix, the whole remainder must be a year, giving the
                    // first of January of that year.
                    return new DateTime(Convert.ToInt32(str), 1, 1);
                }
                #endregion
            }
            catch (Exception e)
            {
                // Each failure, such as non-digit text, a month or day out of range, or a null
                // input, is rethrown as a plain Exception. Its message is the localized error text
                // followed by the original message.
                throw new Exception(string.Format(ResourceMgr.Instance.GetString("ErrorFormatException") + e.Message));
            }
        }

        /// <summary>
        /// Initializes DataGridView node. This method is another extension for
        /// PropertyTreeControl.InitializeDataRelatedField, which is also intended
        /// for use by external libraries
        /// </summary>
        /// <param name="node">node to initialize</param>
        public static void InitializePropertyTreeNode(PropertyTreeNode node)
        {
            // Other node types skip both steps below and get only the folder check at the end.
            MetadataPropertyTreeNode nd = node as MetadataPropertyTreeNode;
            if (nd != null)
            {
                string nodeName = nd.Name;
                if (nd.Descriptor.Type != null)
                {
                    // An enum becomes a combo box only when DefaultValue is non-empty. That value
                    // is the comma-separated option list that InitializeEditingControl splits into
                    // items. Otherwise the node keeps its current types.
                    if (nd.Descriptor.Type.Equals("Enum"))
                    {
                        if (nd.Descriptor.DefaultValue != null &&
                            nd.Descriptor.DefaultValue != string.Empty)
                        {
                            nd.NodeType = PropertyTreeNodeType.Data;
                            nd.DataType = PropertyTreeNodeDataType.Combobox;
                        }
                    }
                    else if (nd.Descriptor.Type.Equals("Text"))
                    {
                        nd.NodeType = PropertyTreeNodeType.Data;
                        nd.DataType = PropertyTreeNodeDataType.Text;
                    }
                    else if (nd.Descriptor.Type.Equals("FGDClongitude") ||
                        nd.Descriptor.Type.Equals("FGDClatitude") ||
                        nd.Descriptor.Type.Equals("Double"))
                    {
                        nd.NodeType = PropertyTreeNodeType.Data;
                        nd.DataType = PropertyTreeNodeDataType.Double;
                    }
                }
                // The name checks run after the type checks, so a listed name overrides the
                // descriptor's choice. The timeinfo branch sets nothing, so such a node keeps the
                // descriptor result. cntinfo, citeinfo, horizsys, spdoinfo, attrdomv and stdorder
                // become custom data nodes, which InitializeEditingControl gives a dialog handler.
                if (nodeName == "timeinfo")
                {
                }
                else if (nodeName == "cntinfo")
                {
                    nd.NodeType = PropertyTreeNodeType.Data;
                    nd.DataType = PropertyTreeNodeDataType.Custom;
                }
                else if (nodeName == "citeinfo")
                {
                    nd.NodeType = PropertyTreeNodeType.Data;
                    nd.DataType = PropertyTreeNodeDataType.Custom;
                }
                else if (nodeName == "horizsys")
                {
                    nd.NodeType = PropertyTreeNodeType.Data;
                    nd.DataType = PropertyTreeNodeDataType.Custom;
                }
                else if (nodeName == "spdoinfo")
                {
                    nd.NodeType = PropertyTreeNodeType.Data;
                    nd.DataType = PropertyTreeNodeDataType.Custom;
                }
                else if (nodeName == "attrdomv")
                {
                    nd.NodeType = PropertyTreeNodeType.Data;
                    nd.DataType = PropertyTreeNodeDataType.Custom; 
                }
                else if (nodeName == "stdorder")
                {
                    nd.NodeType = PropertyTreeNodeType.Data;
                    nd.DataType = PropertyTreeNodeDataType.Custom;
                }
            }

            // Applies to any PropertyTreeNode, so a folder is read-only whatever its descriptor
            // says.
            if (node.NodeType == PropertyTreeNodeType.Folder)
            {
                node.ReadOnly = true;
            }
        }

        /// <summary>
        /// Initializes editing control. This method is another extension for
        /// PropertyTreeControl.InitializeDataRelatedField, which is also intended
        /// for use by external libraries
        /// </summary>
        /// <param name="ctrl">ctrl editing control</param>
        /// <param name="node">node being editted</param>
        /// <param name="initialFormattedValue">inital node value</param>
        /// <param name="cellStyle">cell style</param>
        public static void InitializeEditingControl(System.Windows.Forms.Control ctrl, PropertyTreeNode node, 
            object initialFormattedValue, 
            System.Windows.Forms.DataGridViewCellStyle cellStyle)
        {
            MetadataPropertyTreeNode nd = node as MetadataPropertyTreeNode;

            if (nd != null)
            {
                // The control is cast directly, so a combo box node needs a
                // DataGridViewComboBoxEditingControl. Items are rebuilt from DefaultValue on each
                // call: "a,b,c" gives three items, with no trimming of spaces. The text is then
                // set to the node's current value.
                if (nd.DataType == PropertyTreeNodeDataType.Combobox)
                {
                    System.Windows.Forms.DataGridViewComboBoxEditingControl combo = (System.Windows.Forms.DataGridViewComboBoxEditingControl)ctrl;
                    combo.Items.Clear();
                    string[] values = nd.Descriptor.DefaultValue.Split(new char[] {','});
                    combo.Items.AddRange(values);
                    combo.Text = nd.Value;
                }

                string nodeName = nd.Name;
                if (nd.Descriptor.Type != null)
                {
                    // Longitude is limited to -180 through 180 and latitude to -90 through 90. The
                    // number of decimal places comes from the metadata configuration.
                    if (nd.Descriptor.Type.Equals("FGDClongitude"))
                    {
                        DataGridViewDoubleEditingControl dbl = ctrl as DataGridViewDoubleEditingControl;
                        dbl.MinValue = -180;
                        dbl.MaxValue = 180;
                        dbl.Precision = MetadataService.Instance.MetadataConfiguration.LongitudePrecision;
                        dbl.Text = nd.Value;
                    }
                    else if (nd.Descriptor.Type.Equals("FGDClatitude"))
                    {
                        DataGridViewDoubleEditingControl dbl = ctrl as DataGridViewDoubleEditingControl;
                        dbl.MinValue = -90;
                        dbl.MaxValue = 90;
                        dbl.Precision = MetadataService.Instance.MetadataConfiguration.LatitudePrecision;
                        dbl.Text = nd.Value;
                    }
                }
                // Buttons are cleared before adding, so repeated initialization does not pile them
                // up. cntinfo and citeinfo get a down-arrow item followed by an omit item, and
                // DefaultButton 1 points at the omit item, the second one added. Every other
                // custom node gets only the omit item at index 0, plus an FGDCCustomEditorHandler
                // for its own name.
                if (ctrl is DataGridViewCustomEditingControl)
                {
                    DataGridViewCustomEditingControl custom =
                        ctrl as DataGridViewCustomEditingControl;

                    if (nodeName == "cntinfo")
                    {
                        custom.CustomButtons.Clear();
                        custom.CustomButtons.Add(new DownArrowMenuStripItem(custom));
                        custom.CustomButtons.Add(new OmitMenuStripItem(custom));
                        custom.DefaultButton = 1;
                        custom.Handler = new Custom.Dialog.ComplexListLabelEditor("cntinfo");
                    }
                    else if (nodeName == "citeinfo")
                    {
                        custom.CustomButtons.Clear();
                        custom.CustomButtons.Add(new DownArrowMenuStripItem(custom));
                        custom.CustomButtons.Add(new OmitMenuStripItem(custom));
                        custom.DefaultButton = 1;
                        custom.Handler = new Custom.Dialog.ComplexListLabelEditor("citeinfo");
                    }
                    else
                    {
                        custom.CustomButtons.Clear();
                        custom.CustomButtons.Add(new OmitMenuStripItem(custom));
                        custom.DefaultButton = 0;
                        custom.Handler = new Custom.Dialog.FGDCCustomEditorHandler(nodeName);
                    }
                        
                    // Invalidate requests a repaint so the updated buttons are drawn.
                    custom.Invalidate();
                }
            }
        }
        
        #endregion
    }
}
