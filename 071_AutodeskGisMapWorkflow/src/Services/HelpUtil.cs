/*
 * Keeps one help callback, a help file name and an id in static fields. Initialize replaces all
 * three. ShowHelp calls the callback with the file name and id only when the callback is set and
 * both strings are non-empty.
 */
namespace Autodesk.Gis.Map.Workflow.Services
{
    public class HelpUtil
    {
        private static OnInputEditorHelp _functionee = null;
        private static string _helpFileName = null;
        private static string _id = null;

        public static void Initialize(OnInputEditorHelp implementation, string helpFileName, string id)
        {
            _functionee = implementation;
            _helpFileName = helpFileName;
            _id = id;
        }

        public static void ShowHelp()
        {
            if (_functionee != null && !string.IsNullOrEmpty(_helpFileName) && !string.IsNullOrEmpty(_id))
            {
                _functionee.Invoke(_helpFileName, _id);
            }
        }
    }
}
