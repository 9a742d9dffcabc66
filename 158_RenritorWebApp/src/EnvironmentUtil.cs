/*
 * Finds the folder of the running assembly once and caches it in a static field for later callers.
 */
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
                    // CodeBase is a file URI, so it is converted to a local path before the
                    // directory is taken.
                    mTBWebLocalFolder = System.IO.Path.GetDirectoryName(new System.Uri(exeAssembly.CodeBase).LocalPath);
                }

                return mTBWebLocalFolder;
            }
        }
    }
}
