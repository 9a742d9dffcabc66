using System;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using System.Windows.Interop;
using System.Xml.Serialization;


namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// A class to store text with unique identifiers.
    /// </summary>
    [XmlType]
    internal class XlateStringRef : ElementBase
    {
        private string m_uid;

        [XmlAttribute]
        public bool xlate;

        /// <summary>
        /// Get or set unique identifier
        /// </summary>
        [XmlAttribute]
        public string UID
        {
            get { return m_uid; }

            set
            {
                // While unowned (during load), the stored identifier is kept. Once owned, any
                // assignment, even null, gets a new identifier from the table and the given value
                // is dropped.
                if (Parent == null)
                {
                    m_uid = value; // happens at deserialization
                }
                else
                {
                    m_uid = CustomizationSection.UIDTable.IssueStringID(this);
                }
            }
        }

        private string prvtText;

        /// <summary>
        /// Handle da text.
        /// </summary>
        [XmlText]
        public string Text
        {
            get { return prvtText; }
            set 
            { 
                prvtText = value; 
                if (prvtText == null)
				    return;
                // Text is stored trimmed, so surrounding spaces never survive; null stays null.
                prvtText = prvtText.Trim();
            }
        }
			
        public XlateStringRef()
            : base(null)
        {
        }

        public XlateStringRef(XlateString xStr, PopMenuItem par)
            : base(par)
        {
            prvtText = xStr.Text;
            xlate = xStr.xlate;
            m_uid = xStr.UID;
        }

        public XlateStringRef(string text, PopMenuItem par)
            :base(par)
        {
            Text = text;
            xlate = true;
            // Assigning null here still gets a new identifier when the parent is not null.
            UID = null;
        }


        /// <summary>
        /// AutoCAD variables, DIESEL functions, special characters are translated.
        /// Ampersands and anything bracketed by ()s are removed.
        /// </summary>
        /// <param name="name"></param>
        /// <returns></returns>
        public static string GetDisplayName(string name)
        {
            if (name == null)
                return null;


            string filteredName = name;

            // Diesel is evaluated only when host services exist; otherwise the raw expression goes
            // through the mnemonic filtering below.
            if (ContainsDiesel(name) && (CustomizationSection.HostServices != null))
            {
                // bug380210: new static lib without Acedmgd
                filteredName = CustomizationSection.HostServices.
                    GetDieselEvalString(filteredName);
            }

            // remove mnemonic chars
            filteredName = Regex.Replace(filteredName, @"&(?!&)",  ""); //(&)

            // Removes any single character in brackets, such as "(F)", so "Open(O)" becomes
            // "Open".
            filteredName = Regex.Replace(filteredName, @"\(.\)", ""); //(&)

            return filteredName;
        }

            

        /// <summary>
        /// Determines if a string contains diesel.
        /// </summary>
        /// <param name="str"></param>
        /// <returns>true if diesel, false if not, or str == null</returns>
        public static bool ContainsDiesel(string str)
        {
            if (str == null)
                return false;
            // Only the first character counts; a "$" later in the text is not treated as diesel.
            return (str.StartsWith("$") || str.StartsWith("!") || str.StartsWith("~"));
        }


        
        /// <summary>
        /// Used by Legacy code to fix legacy names in 6.x.
        /// </summary>
        /// <param name="name"></param>
        /// <param name="mnemonicIndex"></param>
        /// <param name="mnemonicChar"></param>
        /// <param name="diesel"></param>
        /// <returns></returns>
        public static string FixupLegacyName(string name,  
											 int mnemonicIndex,
											 string mnemonicChar,
											 string diesel)
        {
            // A mnemonic is added only when the name has no "&" yet. An index that is in range
            // wins over the character.
            if ((name != null) && (name.IndexOf("&") == -1))
            {
                //place it by index if we can
                if ((mnemonicIndex != -1) && (mnemonicIndex < name.Length))
                {
                    name = name.Insert(mnemonicIndex, "&");
                }
                //else try and get it by Char
                else if (!Util.IsEmpty(mnemonicChar))
                {
                    // The first match ignoring case is used. For "Save" with "a", the result is
                    // "S&ave".
                    mnemonicIndex = name.ToUpper().IndexOf(mnemonicChar.ToUpper());
                    if (mnemonicIndex >= 0)
                    {
                        name = name.Insert(mnemonicIndex, "&");
                    }
                }
            }
             
            //handle legacy diesel
			if (diesel != null)
			{
				// The diesel prefix is applied even when the name is null, giving just the prefix.
				name = diesel + name;
			}
            return name;
        }

        public bool HasDiesel
        {
            get {return ContainsDiesel(Text);}
        }
	}//end class
}//end namespace
