namespace Autodesk.UUDM.Embedded.Properties {
    using System;
    
    
    /// <summary>
    ///   A strongly-typed resource class, for looking up localized strings, etc.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class Resources {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        internal Resources() {
        }
        
        /// <summary>
        ///   Returns the cached ResourceManager instance used by this class.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Autodesk.UUDM.Embedded.Properties.Resources", typeof(Resources).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   Overrides the current thread's CurrentUICulture property for all
        ///   resource lookups using this strongly typed resource class.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to BadArgumentForBlockType.
        /// </summary>
        internal static string BadArgumentForBlockType {
            get {
                return ResourceManager.GetString("BadArgumentForBlockType", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to DataNotCompressedSqliteDatabase.
        /// </summary>
        internal static string DataNotCompressedSqliteDatabase {
            get {
                return ResourceManager.GetString("DataNotCompressedSqliteDatabase", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to DataNotSqliteDatabase.
        /// </summary>
        internal static string DataNotSqliteDatabase {
            get {
                return ResourceManager.GetString("DataNotSqliteDatabase", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to IndicatedNumberOfZeroBytesTooLarge.
        /// </summary>
        internal static string IndicatedNumberOfZeroBytesTooLarge {
            get {
                return ResourceManager.GetString("IndicatedNumberOfZeroBytesTooLarge", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to InvalidPageSize.
        /// </summary>
        internal static string InvalidPageSize {
            get {
                return ResourceManager.GetString("InvalidPageSize", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to UnexpectedEndOfStream.
        /// </summary>
        internal static string UnexpectedEndOfStream {
            get {
                return ResourceManager.GetString("UnexpectedEndOfStream", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to UnknownAlgorithm.
        /// </summary>
        internal static string UnknownAlgorithm {
            get {
                return ResourceManager.GetString("UnknownAlgorithm", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to UnknownBlockType.
        /// </summary>
        internal static string UnknownBlockType {
            get {
                return ResourceManager.GetString("UnknownBlockType", resourceCulture);
            }
        }
    }
}
