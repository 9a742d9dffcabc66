/*
 * Turns an exception and its chain of inner exceptions into an XML string rooted at
 * RuntimeInformation, with one element per exception holding its message and its formatted stack
 * frames. GetXmlStack builds the document on the first call and caches it in _doc, so later calls
 * return the same text. BuildDocTree writes the header, then BuildDocTreeInner recurses down
 * InnerException, nesting each inner element inside its outer one. Frames come from
 * FormatStackTrace, which reduces each StackFrame to a MOFO of module, type, signature, offset and
 * optional source. If building throws, a fallback document holding the raw stack-trace text
 * replaces the partial one.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Text;
using System.Xml;
using System.Diagnostics;

namespace Autodesk.Cer.XmlStack
{
    public class StackDump
    {
        private const string CURRENT_VERSION = "1.0";

        private Exception _exception;
        private XmlDocument _doc;
        private bool _bucketByXml;
        private bool _obfuscated;

        /// <summary>
        /// Both flags are only stored here and written as attributes on the root element; nothing
        /// else in the class reads them.
        /// </summary>
        public StackDump(Exception ex, bool bucketByXml, bool obfuscated)
        {
            if (ex == null)
            {
                throw new ArgumentException("Parameter of .ctor of StackDump is a null reference.");
            }

            _exception = ex;
            _bucketByXml = bucketByXml;
            _obfuscated = obfuscated;
        }

        /// <summary>
        /// On failure the partly built _doc is discarded and BuildDocTreeError fills a fresh one,
        /// so the caller gets error XML rather than an exception; that fallback then stays cached
        /// in _doc for later calls, and it is not itself guarded by a try.
        /// </summary>
        public string GetXmlStack()
        {
            string retStr = null;

            try
            {
                if (_doc == null)
                {
                    _doc = new XmlDocument();
                    BuildDocTree();
                }
                retStr = _doc.DocumentElement.OuterXml;
            }
            catch (Exception ex)
            {
                _doc = new XmlDocument();
                BuildDocTreeError(ex);
                retStr = _doc.DocumentElement.OuterXml;
            }

            return retStr;
        }

        private void BuildDocTree()
        {
            XmlElement root = BuildDocTreeHeader();

            BuildDocTreeInner(root, _exception, 0);
        }

        /// <summary>
        /// Repeats the header in the fresh document, then stores the original exception's
        /// StackTrace text and the failure's own stack trace as CDATA, without splitting either
        /// into frames.
        /// </summary>
        private void BuildDocTreeError(Exception ex)
        {
            XmlElement root = BuildDocTreeHeader();

            XmlElement exception = _doc.CreateElement("Exception");
            XmlCDataSection exCDATA = _doc.CreateCDataSection(_exception.StackTrace.Trim());
            exception.AppendChild(exCDATA);

            XmlElement error = _doc.CreateElement("Error");
            error.SetAttribute("msg", "XML-based stacks parsing failed.");
            XmlCDataSection errorCDATA = _doc.CreateCDataSection(ex.StackTrace.Trim());
            error.AppendChild(errorCDATA);

            root.AppendChild(exception);
            root.AppendChild(error);
        }

        /// <summary>
        /// Must run first on an empty document, because the root appended here becomes
        /// DocumentElement, which GetXmlStack reads. bool.ToString writes the flags as "True" or
        /// "False".
        /// </summary>
        private XmlElement BuildDocTreeHeader()
        {
            XmlElement root = _doc.CreateElement("RuntimeInformation");
            _doc.AppendChild(root);

            root.SetAttribute("version", CURRENT_VERSION);
            root.SetAttribute("XmlBasedBucketing", _bucketByXml.ToString());
            root.SetAttribute("DeobfuscationRequired", _obfuscated.ToString());

            return root;
        }

        /// <summary>
        /// level only chooses the element name: 0 gives Exception, any deeper level gives
        /// InnerException. Each call appends its element to doc and passes that element on as the
        /// next parent, so a chain A→B→C yields Exception &gt; InnerException &gt; InnerException,
        /// each placed after its own StackTrace.
        /// </summary>
        private void BuildDocTreeInner(XmlElement doc, Exception ex, uint level)
        {
            List<MOFO> stackTrace = null;
            Exception currEx = ex;
            stackTrace = DumpExceptionStackTrace(currEx);

            XmlElement exception = _doc.CreateElement((level == 0) ? "Exception" : "InnerException");
            exception.SetAttribute("type", ex.GetType().ToString());
            doc.AppendChild(exception);

            XmlElement exceptionMessage = _doc.CreateElement("Message");
            // Only CRLF pairs are removed; a lone "\n" stays in the text.
            exceptionMessage.InnerText = ex.Message.Replace("\r\n", "");
            exception.AppendChild(exceptionMessage);

            XmlElement stacktrace = _doc.CreateElement("StackTrace");
            exception.AppendChild(stacktrace);

            foreach (MOFO frame in stackTrace)
            {
                XmlElement method = _doc.CreateElement("Method");

                XmlElement module = _doc.CreateElement("Module");
                module.AppendChild(_doc.CreateCDataSection(frame.Module));

                XmlElement obj = _doc.CreateElement("Object");
                obj.AppendChild(_doc.CreateCDataSection(frame.Object));

                XmlElement function = _doc.CreateElement("Function");
                function.AppendChild(_doc.CreateCDataSection(frame.Function));

                XmlElement offset = _doc.CreateElement("Offset");
                offset.AppendChild(_doc.CreateCDataSection(frame.Offset));

                method.AppendChild(module);
                method.AppendChild(obj);
                method.AppendChild(function);
                method.AppendChild(offset);

                // Source is empty when the frame has no file information, so the element is left
                // out rather than written empty.
                if (!string.IsNullOrEmpty(frame.Source))
                {
                    var source = _doc.CreateElement("Source");
                    source.AppendChild(_doc.CreateCDataSection(frame.Source));
                    method.AppendChild(source);
                }

                stacktrace.AppendChild(method);
            }

            currEx = currEx.InnerException;
            if (currEx != null)
            {
                BuildDocTreeInner(exception, currEx, level + 1);
            }
        }

        private static List<MOFO> DumpExceptionStackTrace(Exception ex)
        {
            // Passing true asks for file names and line numbers, which are filled in only when
            // debug symbols can be found; otherwise GetFileName returns null.
            var exceptionStackTrace = new StackTrace(ex, true);

            return FormatStackTrace(exceptionStackTrace);
        }

        private static List<MOFO> FormatStackTrace(StackTrace _stackTrace)
        {
            string module, obj, offset, function, source;
            StringBuilder binder;
            List<MOFO> retVal = new List<MOFO>();

            for (int i = 0; i < _stackTrace.FrameCount; i++)
            {
                StackFrame sf = _stackTrace.GetFrame(i);
                MethodBase mb = sf.GetMethod();

                // Drops the extension, e.g. "MyLib.dll" becomes "MyLib"; a method with no
                // declaring type gets "<Module>" as its object.
                module = Path.GetFileNameWithoutExtension(mb.Module.Name);
                obj = (mb.DeclaringType == null) ? "<Module>" : mb.DeclaringType.FullName;

                // Builds a signature such as "Parse(System.String, System.Int32)"; sep keeps the
                // comma off the last parameter.
                binder = new StringBuilder(mb.Name + "(");
                ParameterInfo[] parameters = mb.GetParameters();
                for (int j = 0; j < parameters.Length; j++)
                {
                    string sep = (j + 1 == parameters.Length) ? "" : ", ";

                    if (mb.DeclaringType != null && mb.DeclaringType.IsGenericType)
                    {
                        // If the container is a generic type then for some of its members
                        // it lacks the access to type parameters (T) of the type itself,
                        // so the details on T are missing
                        binder.Append(parameters[j].ParameterType.Name + sep);
                    }
                    else
                    {
                        binder.Append(parameters[j].ParameterType.FullName + sep);
                    }
                }
                binder.Append(")");

                // GetILOffset returns -1 when the offset is unknown, and -1 formatted as hex is
                // "FFFFFFFF", so the native offset is used instead. A known IL offset of 26
                // becomes "1A" and later "0x1A".
                var offsetInt = sf.GetILOffset();
                offset = offsetInt.ToString("X");

                if (offset.Equals("FFFFFFFF", StringComparison.OrdinalIgnoreCase))
                {
                    offset = sf.GetNativeOffset().ToString("X");
                }

                string debugSymFileName = sf.GetFileName();
                // Yields text such as "Foo.cs @ 42", or an empty string when no file name is
                // known.
                source = debugSymFileName == null ? string.Empty : sf.GetFileName() + " @ " + sf.GetFileLineNumber();

                function = binder.ToString();

                retVal.Add(new MOFO()
                {
                    Module = module,
                    Object = obj,
                    Function = function,
                    Offset = "0x" + offset,
                    Source = source
                });
            }

            return retVal;
        }
    }

    /// <summary>
    /// Holds one formatted frame as strings ready for CDATA, with Offset already carrying the 0x
    /// prefix and Source empty when no file is known.
    /// </summary>
    internal class MOFO
    {
        public string Module { get; set; }
        public string Object { get; set; }
        public string Function { get; set; }
        public string Offset { get; set; }
        public string Source { get; set; }
    }
}
