using System.Collections;

namespace Autodesk.Spatial.Studio.Fdo
{
    public partial class FdoFilterParser
    {
        /// <summary>
        /// Static and shared; whatever name is assigned here is the user variable that the filter
        /// parser compares against.
        /// </summary>
        static public string USER_VARIABLE_NAME;

        /// <summary>
        /// An enumerator which translate into a private enumerator in the C++
        /// code, so they re mapped.
        /// </summary>
        public enum ParsingResult
        {
            /// <summary>
            /// Kept numerically identical to the native filter parser's results; the values must
            /// not be reordered.
            /// </summary>
            Success = 0,
            SyntaxError = 1,
            InvalidProperties = 2,
            AdvancedSyntax = 3
        };

        /// <summary>
        /// A list which allows us to store the problems which are present within the
        /// filter string
        /// </summary>
        static public System.Collections.ArrayList Problems;

        /// <summary>
        /// Protected data storage
        /// </summary>
        static bool AllowAdvanced;

        /// <summary>
        /// Checks to see if the name is in the arra list string
        /// </summary>
        /// <param name="name">The name to search for</param>
        /// <param name="list">The array</param>
        static bool NameFoundInList(string name, ArrayList list)
        {
            // Returns on the first exact match; since string.Compare is case sensitive, "Name" and
            // "name" count as different entries.
            bool result = false;
            string item;
            for (int i = 0; i < list.Count; i++)
            {
                item = list[i] as string;
                if (0 == string.Compare(name, item))
                {
                    result = true;
                    break;
                }
            }
            return result;
        }

        /// <summary>
        /// This method will release the memory allocated for a char pointer
        /// </summary>
        /// <param name="s">The char pointer to free</param>
        unsafe static void FreeString(char* s)
        {
            // Same contract as the other FreeString: only for native allocations, and never twice
            // for one pointer.
            free(s);
        }
    }
}
