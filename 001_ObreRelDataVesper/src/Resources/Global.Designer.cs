using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Globalization;
using System.Resources;

namespace ObreRel.Data.Vesper.Resources {
    [DebuggerNonUserCode]
    [GeneratedCode("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
    internal class Global {
        private static ResourceManager resourceMan;
        private static CultureInfo resourceCulture;

        internal Global() { }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        internal static ResourceManager ResourceManager {
            get {
                if (ReferenceEquals(resourceMan, null)) {
                    ResourceManager temp = new ResourceManager("ObreRel.Data.Vesper.Resources.Global", typeof(Global).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        internal static CultureInfo Culture {
            get { return resourceCulture; }
            set { resourceCulture = value; }
        }

        internal static string EventInfoReadHeader {
            get { return ResourceManager.GetString("EventInfoReadHeader", resourceCulture); }
        }

        internal static string EventInfoWriteHeader {
            get { return ResourceManager.GetString("EventInfoWriteHeader", resourceCulture); }
        }

        internal static string EventInfoWriteIndex {
            get { return ResourceManager.GetString("EventInfoWriteIndex", resourceCulture); }
        }

        internal static string ExceptionBadHeader {
            get { return ResourceManager.GetString("ExceptionBadHeader", resourceCulture); }
        }

        internal static string ExceptionErrorArgumentInfoNull {
            get { return ResourceManager.GetString("ExceptionErrorArgumentInfoNull", resourceCulture); }
        }

        internal static string ExceptionErrorInformationAccess {
            get { return ResourceManager.GetString("ExceptionErrorInformationAccess", resourceCulture); }
        }

        internal static string ExceptionErrorPermissionDenied {
            get { return ResourceManager.GetString("ExceptionErrorPermissionDenied", resourceCulture); }
        }

        internal static string ExceptionErrorSerializationInfoNull {
            get { return ResourceManager.GetString("ExceptionErrorSerializationInfoNull", resourceCulture); }
        }

        internal static string ExceptionNotImplemented {
            get { return ResourceManager.GetString("ExceptionNotImplemented", resourceCulture); }
        }

        internal static string ExceptionReading {
            get { return ResourceManager.GetString("ExceptionReading", resourceCulture); }
        }

        internal static string ExceptionReadingElement {
            get { return ResourceManager.GetString("ExceptionReadingElement", resourceCulture); }
        }

        internal static string ExceptionReadingHeader {
            get { return ResourceManager.GetString("ExceptionReadingHeader", resourceCulture); }
        }

        internal static string ExceptionReadingIndex {
            get { return ResourceManager.GetString("ExceptionReadingIndex", resourceCulture); }
        }

        internal static string ExceptionUnsupportedElement {
            get { return ResourceManager.GetString("ExceptionUnsupportedElement", resourceCulture); }
        }

        internal static string ExceptionWriting {
            get { return ResourceManager.GetString("ExceptionWriting", resourceCulture); }
        }

        internal static string ExceptionWritingElement {
            get { return ResourceManager.GetString("ExceptionWritingElement", resourceCulture); }
        }

        internal static string ExceptionWritingHeader {
            get { return ResourceManager.GetString("ExceptionWritingHeader", resourceCulture); }
        }

        internal static string ExceptionWritingIndex {
            get { return ResourceManager.GetString("ExceptionWritingIndex", resourceCulture); }
        }
    }
}
