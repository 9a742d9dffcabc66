using System;
using System.Xml.Serialization;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// A translatable text: the text, whether it is to be translated, and its string identifier
    /// (XLS_nnnn) issued by the owning section's UID table.
    /// </summary>
    [XmlType]
    public class XlateString
    {
        private string _text;

        [XmlAttribute]
        public bool xlate;

        [XmlAttribute]
        public string UID;

        public XlateString() { }

        public XlateString(string text) : this(text, null) { }

        public XlateString(string text, string uid)
        {
            Text = text;
            UID = uid;
            xlate = true;
        }

        public XlateString(XlateString source)
        {
            if (source != null)
            {
                _text = source._text;
                xlate = source.xlate;
                UID = source.UID;
            }
        }

        [XmlText]
        public string Text
        {
            get { return _text; }
            set { _text = value; }
        }

        public override string ToString()
        {
            return _text;
        }

        /// <summary>The text of a possibly absent string.</summary>
        public static string ToString(XlateString str)
        {
            return str == null ? null : str.Text;
        }

        /// <summary>
        /// Gives an element's string a new text. A string that is absent, or that has no
        /// identifier yet while its owner belongs to a section, gets one from the section's table.
        /// </summary>
        internal static XlateString Assign(ElementBase owner, XlateString str, string value)
        {
            if (str == null)
            {
                if (value == null)
                    return null;
                str = new XlateString(value);
            }
            else
            {
                str.Text = value;
            }
            if (str.UID == null && owner != null)
            {
                CustomizationSection cs = owner.CustomizationSection;
                if (cs != null && cs.UIDTable != null)
                    str.UID = cs.UIDTable.IssueStringID(str);
            }
            return str;
        }
    }
}
