/*
 * Reads a delimited text file line by line and turns each line into one object per configured
 * column type. At construction, Init looks at each type and picks a public TryParse(string, out)
 * method, else a constructor taking a string, else plain assignment for String itself; Parse then
 * uses that choice for each token. Setting FileName opens the file through Reset, ReadNext skips
 * lines until one parses fully, and GetRow returns that row. Errors either throw
 * AsciiParseException at once or, with AccumulateExceptions set, are collected in Exceptions while
 * the bad line is skipped.
 */
using System;
using System.Collections;
using System.IO;
using System.Reflection;

namespace Autodesk.Gis.Map.Shared.AsciiImport
{
    public class AsciiParser
    {
        private char[] mDelimiters;
        private Type[] mTypes;
        private bool mAccumulateExceptions;
        private ArrayList mExceptions;
        private char mCommentChar;
        private string mFileName;
        private MethodInfo[] mFieldParsers;
        private ConstructorInfo[] mFieldConstructors;
        private bool[] mFieldAssign;
        private object[] mObjects;
        private StreamReader mReader;
        private int mLine;
        /// <summary>
        /// Uses '#' as the comment character.
        /// </summary>
        public AsciiParser(char delimiter, Type[] types)
        {
            Init(delimiter, '#', types);
        }
        public AsciiParser(char delimiter, char commentChar, Type[] types)
        {
            Init(delimiter, commentChar, types);
        }
        /// <summary>
        /// Setting the name resets the parser: the previous reader is closed, the new file is
        /// opened, and the line count, current row and collected errors are cleared. Setting null
        /// only closes the reader.
        /// </summary>
        public string FileName
        {
            get
            {
                return mFileName;
            }
            set
            {
                mFileName = value;
                Reset();
            }
        }
        public bool AccumulateExceptions
        {
            get
            {
                return mAccumulateExceptions;
            }
            set
            {
                mAccumulateExceptions = value;
            }
        }
        /// <summary>
        /// Returns a copy of the errors collected since the last Reset, in the order they were
        /// recorded.
        /// </summary>
        public Exception[] Exceptions
        {
            get
            {
                return (Exception[])mExceptions.ToArray(typeof(Exception));
            }
        }
        public char CommentChar
        {
            get
            {
                return mCommentChar;
            }
            set
            {
                mCommentChar = value;
            }
        }
        // returns true if more to read, false if at EOF
        public bool ReadNext()
        {
            // There is nothing to read if FileName was never set or end of file was already
            // reached.
            if (mReader == null) return false;
            string line;
            // Lines that tokenize to nothing, such as blank or comment-only lines, and lines
            // rejected while errors are accumulated, are skipped by looping. mLine counts every
            // physical line read, so the first line of the file is reported as 1. At end of file
            // the reader is closed, so later calls return false until FileName is set again.
            do
            {
                line = mReader.ReadLine();
                mLine++;
                if (line == null)
                {
                    mReader.Dispose();
                    mReader = null;
                    mObjects = null;
                    return false;
                }
            } while (!Parse(line));
            return true;
        }
        // must call after ReadNext which returns true since row
        // can be null upon syntax error when not accumulating exceptions
        public object[] GetRow()
        {
            return mObjects;
        }
        // parse string into Objects (AsciiParser debugging convenience)
        public bool Parse(string coordLine)
        {
            // The comment character is read on every call, so a change to CommentChar takes effect
            // from the next line parsed.
            char[] commentChars = new char[1] { mCommentChar };
            string[] tokens = null;
            AsciiTokenizer strParse = new AsciiTokenizer(coordLine);
            strParse.CommentChars = commentChars;

            // When accumulating, a tokenizer error is recorded and tokens stays null, so the line
            // is rejected below; otherwise HandleError throws a new exception carrying this
            // parser's file name and line.
            try
            {
                tokens = strParse.Tokenize(mDelimiters);
            }
            catch (AsciiParseException e)
            {
                HandleError(e.Field, e.Description);
            }

            if (tokens == null || tokens.GetLength(0) == 0)
            {
                return false;
            }

            int curToken = 0;
            ArrayList objs = new ArrayList();
            // Get input from each field.
            for (int i = 0; i < mTypes.GetLength(0); i++)
            {
                object obj = null;
                // Fields past the last token are treated as empty, and tokens past the last type
                // are ignored. Example: types {Double, String} with tokens {"3.5"} give 3.5 and
                // "".
                string token = (curToken < tokens.GetLength(0)) ? tokens[curToken] : null;
                if (token == null || token.Length == 0)
                {
                    // Only Double (0) and String ("") have defaults. For any other type the error
                    // is reported with a 1-based field number. When accumulating, nothing is added
                    // and curToken is not advanced, so the row comes out short and is rejected by
                    // the count check below.
                    obj = GetDefaultObject(mTypes[i]);
                    if (obj != null)
                    {
                        objs.Add(obj);
                        curToken++;
                    }
                    else
                    {
                        string message = String.Format(LocalizedStrings.GetString("TypeNoDefault"), mTypes[i].Name);
                        HandleError(i + 1, message);
                    }
                }
                else
                {
                    bool ok = false;
                    // TryParse is invoked with a null target, and its out value comes back in
                    // parseArg[1].
                    if (mFieldParsers[i] != null)
                    {
                        object[] parseArg = new object[2] { token, null };
                        ok = (bool)mFieldParsers[i].Invoke(null, parseArg);
                        if (ok)
                        {
                            obj = parseArg[1];
                        }
                    }
                    else if (mFieldConstructors[i] != null)
                    {
                        object[] conArg = new object[1] { token };
                        // Any exception from the constructor counts as a conversion failure rather
                        // than propagating.
                        try
                        {
                            obj = mFieldConstructors[i].Invoke(conArg);
                            ok = true;
                        }
                        catch (Exception)
                        {
                            ok = false;
                        }
                    }
                    else if (mFieldAssign[i])
                    {
                        obj = token;
                        ok = true;
                    }

                    // A type with none of the three conversions leaves ok false, so any non-empty
                    // token for it fails.
                    if (ok)
                    {
                        objs.Add(obj);
                        curToken++;
                    }
                    else
                    {
                        // A wrongly typed token ends this line at once, even when accumulating, so
                        // later fields are not checked.
                        String message = String.Format(LocalizedStrings.GetString("TokenWrongType"), token, mTypes[i].Name);
                        HandleError(i + 1, message);
                        return false;
                    }
                }
            }
            // The line is rejected without touching mObjects.
            if (objs.Count < mTypes.GetLength(0))
            {
                return false;
            }
            // commit parse, fail ReadNext(), retrieve results with GetRow()
            mObjects = objs.ToArray();
            return true;
        }
        /// <summary>
        /// Reflection runs once per column here rather than once per line in Parse.
        /// </summary>
        protected void Init(char delimiter, char commentChar, Type[] types)
        {
            mCommentChar = commentChar;
            mAccumulateExceptions = false;
            mDelimiters = new char[1];
            mDelimiters[0] = delimiter;
            mTypes = types;
            mFieldParsers = new MethodInfo[mTypes.GetLength(0)];
            mFieldConstructors = new ConstructorInfo[mTypes.GetLength(0)];
            mFieldAssign = new bool[mTypes.GetLength(0)];
            for (int i = 0; i < mTypes.GetLength(0); i++)
            {
                mFieldAssign[i] = false;

                MethodInfo[] arMethods = mTypes[i].GetMethods();
                MethodInfo parseMethod = null;
                for (int m = 0; m < arMethods.GetLength(0); m++)
                {
                    MethodInfo method = arMethods[m];
                    string name = method.Name;
                    // Any public method named TryParse(string, out T) qualifies (Mono's runtime
                    // also has TryParse(ReadOnlySpan<char>, out T)). If several do, the last one
                    // GetMethods returns is used.
                    if (name == "TryParse")
                    {
                        ParameterInfo[] pars = method.GetParameters();
                        if (pars.GetLength(0) == 2 && pars[0].ParameterType == typeof(string))
                        {
                            parseMethod = method;
                        }
                    }
                }
                if (parseMethod != null)
                {
                    mFieldParsers[i] = parseMethod;
                }
                else
                {
                    // Checked only when no TryParse was found, so a type offering both uses
                    // TryParse.
                    Type[] conTypes = new Type[1] { System.Type.GetType("System.String") };
                    ConstructorInfo conInfo = mTypes[i].GetConstructor(conTypes);
                    if (conInfo != null)
                    {
                        mFieldConstructors[i] = conInfo;
                    }
                    else
                    {
                        // assignment is last choice of conversion
                        if (mTypes[i].FullName == "System.String")
                        {
                            mFieldAssign[i] = true;
                        }
                    }
                }
            }
            // No file is named at construction, so Reset only clears state here, and ReadNext
            // returns false until FileName is set.
            Reset();
        }
        protected void Reset()
        {
            if (mReader != null)
            {
                mReader.Dispose();
                mReader = null;
            }
            if (mFileName != null)
            {
                // If the file cannot be opened, the StreamReader constructor throws out of the
                // FileName setter.
                mReader = new StreamReader(mFileName);
            }
            mLine = 0;
            mObjects = null;
            mExceptions = new ArrayList();
        }
        /// <summary>
        /// Supplies the value for an empty or missing token; null means the type has no default and
        /// the field is an error.
        /// </summary>
        private object GetDefaultObject(Type objType)
        {
            if (objType.FullName == "System.Double")
            {
                Double val = 0;
                return val;
            }
            if (objType.FullName == "System.String")
            {
                string val = "";
                return val;
            }
            return null;
        }
        /// <summary>
        /// The exception takes the current file name and line count, so a direct call to Parse
        /// outside ReadNext reports whatever line ReadNext last reached.
        /// </summary>
        private void HandleError(int field, string msg)
        {
            AsciiParseException e = new AsciiParseException(mFileName,
                mLine, field, msg);
            if (mAccumulateExceptions)
            {
                mExceptions.Add(e);
            }
            else
            {
                throw (e);
            }
        }
    }
}
