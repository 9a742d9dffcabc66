/*
 * Carries the file name, line, 1-based field number and description of an ASCII parse error, and
 * builds its Message from a localized format string. When the file name is null, the format
 * without a file is used and only the field and description are passed to it, so the line is left
 * out of the text.
 */
using System;

namespace Autodesk.Gis.Map.Shared.AsciiImport
{
    public class AsciiParseException : Exception
    {
        // file name, line number, and field number, and description
        private string mFileName;
        private int mLine;
        private int mField;
        private string mMsg;

        public AsciiParseException(string fileName, int line, int field, string msg)
        {
            mFileName = fileName;
            mLine = line;
            mField = field;
            mMsg = msg;
        }

        /// <summary>
        /// Message returns this same text, so both give the localized form of the error.
        /// </summary>
        public override string ToString()
        {
            string str = null;
            if (mFileName != null)
            {
                str = String.Format(LocalizedStrings.GetString("ParseExceptionWFile"), mFileName, mLine, mField, mMsg);
            }
            else
            {
                str = String.Format(LocalizedStrings.GetString("ParseExceptionWoFile"), mField, mMsg);
            }
            return str;
        }

        public override string Message
        {
            get
            {
                return ToString();
            }
        }

        public string FileName
        {
            get
            {
                return mFileName;
            }
        }

        public int Line
        {
            get
            {
                return mLine;
            }
        }
        public int Field
        {
            get
            {
                return mField;
            }
        }
        public string Description
        {
            get
            {
                return mMsg;
            }
        }
    }
}
