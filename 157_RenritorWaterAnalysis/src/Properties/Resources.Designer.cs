using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Globalization;
using System.Resources;
using JetBrains.Annotations;

namespace Renritor.WaterAnalysis.Properties
{
    [DebuggerNonUserCode]
    [GeneratedCode("Renritor.ResXFileCodeGenerator.TBSimpleResXFileCodeGenerator", "1.0.0.0")]
    internal class Resources
    {
        #region Inner classes

        public static class KeyNames
        {
            public const string MapCommandLaunchSSA = "MapCommandLaunchSSA";

            public const string WarnMessage_NotValidDocument = "WarnMessage_NotValidDocument";

            public const string WarnMessage_SSANotInstall = "WarnMessage_SSANotInstall";
        }

        #endregion

        #region Static variables

        private static global::System.Resources.ResourceManager resourceMan;

        private static global::System.Globalization.CultureInfo resourceCulture;

        #endregion

        #region Constructors

        internal Resources()
        {
        }

        #endregion

        #region Properties

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        [NotNull]
        internal static global::System.Resources.ResourceManager ResourceManager
        {
            [DebuggerNonUserCode]
            get
            {
                if (ReferenceEquals(resourceMan, null))
                {
                    var temp = new global::System.Resources.ResourceManager("Renritor.WaterAnalysis.Properties.Resources", typeof (Resources).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        [NotNull]
        internal static global::System.Globalization.CultureInfo Culture
        {
            [DebuggerNonUserCode]
            get
            {
                return resourceCulture;
            }
            [DebuggerNonUserCode]
            set
            {
                resourceCulture = value;
            }
        }

        [global::JetBrains.Annotations.NotNull]
        internal static string MapCommandLaunchSSA
        {
            get
            {
                return ResourceManager.GetString("MapCommandLaunchSSA", resourceCulture);
            }
        }

        [global::JetBrains.Annotations.NotNull]
        internal static string WarnMessage_NotValidDocument
        {
            get
            {
                return ResourceManager.GetString("WarnMessage_NotValidDocument", resourceCulture);
            }
        }

        [global::JetBrains.Annotations.NotNull]
        internal static string WarnMessage_SSANotInstall
        {
            get
            {
                return ResourceManager.GetString("WarnMessage_SSANotInstall", resourceCulture);
            }
        }

        #endregion
    }
}
