using System;
using System.Diagnostics;
using System.IO;

namespace Autodesk.UUDM.Embedded
{
    /// <summary>
    /// Where the embedded database keeps the files of this session: a folder for this process
    /// under the temporary folder, removed when the session ends abnormally.
    /// </summary>
    public static class EmbeddedConstants
    {
        public static string SessionTempPath
        {
            get { return Path.Combine(Path.GetTempPath(), "UUDM", Process.GetCurrentProcess().Id.ToString()); }
        }

        /// <summary>Deletes the session's folder and its files; a failure leaves them and returns false.</summary>
        public static bool TryDeleteSessionTempPath()
        {
            try
            {
                if (Directory.Exists(SessionTempPath))
                    Directory.Delete(SessionTempPath, true);
                return true;
            }
            catch (IOException)
            {
                return false;
            }
            catch (UnauthorizedAccessException)
            {
                return false;
            }
        }
    }
}
