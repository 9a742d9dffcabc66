using System.Collections;

namespace Autodesk.Spatial.Studio.Fdo
{
    public partial class FdoExpressionParser
    {
        /// <summary>
        /// An enumerator which translate into a private enumerator in the C++
        /// code, so they re mapped.
        /// </summary>
        public enum ParsingResult
        {
            /// <summary>
            /// These values mirror the native parser's enumeration one to one, so renumbering
            /// breaks the mapping.
            /// </summary>
            Success = 0,
            SyntaxError = 1,
            InvalidProperties = 2,
            AdvancedSyntax = 3
        };

        /// <summary>
        /// This stores the list of problems from the import expression.
        /// </summary>
        static public ArrayList Problems;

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
            // Linear search using a case-sensitive, culture-sensitive compare; an entry that is
            // not a string becomes null and matches only a null name.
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
            // Frees native strings handed back by the parser; pass only pointers it allocated, and
            // free each one once.
            free(s);
        }
    }
}
