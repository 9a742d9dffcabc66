using System.Reflection;

namespace Renritor.Web.App
{
    class EnvironmentUtil
    {
        const int CODE_BASE_PREFIX_LENGTH = 8;

        private static string mTBWebLocalFolder;
        public static string TBWebBinFolder
        {
            get
            {
                if (string.IsNullOrEmpty(mTBWebLocalFolder))
                {
                    Assembly exeAssembly = Assembly.GetExecutingAssembly();
                    var tbWebDll = exeAssembly.CodeBase;
                    tbWebDll = tbWebDll.Replace("/", "\\");
                    tbWebDll = tbWebDll.Substring(CODE_BASE_PREFIX_LENGTH);
                    // Caches the folder part, e.g. "C:\x\bin". An empty result is recomputed on
                    // the next call.
                    mTBWebLocalFolder = tbWebDll.Substring(0, tbWebDll.LastIndexOf('\\'));
                }

                return mTBWebLocalFolder;
            }
        }
    }
}
