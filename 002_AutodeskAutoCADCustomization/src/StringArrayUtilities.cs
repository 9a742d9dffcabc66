using System;
using System.Collections.Specialized;
using System.Globalization;

namespace Autodesk.AutoCAD.Customization
{
    internal class StringArrayUtilities
    {
        private StringArrayUtilities() { }

        public static bool Contains(string[] a, string b, bool ignoreCase)
        {
            if (a == null)
                return false;
            for (int i = 0; i < a.Length; i++)
            {
                // The compare uses the invariant culture, and a null array counts as containing
                // nothing.
                if (string.Compare(a[i], b, ignoreCase, CultureInfo.InvariantCulture) == 0)
                    return true;
            }
            return false;
        }

        public static bool Contains(StringCollection a, string b, bool ignoreCase)
        {
            if (a == null)
                return false;
            for (int i = 0; i < a.Count; i++)
            {
                if (string.Compare(a[i], b, ignoreCase, CultureInfo.InvariantCulture) == 0)
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Returns true if the arrays have the same length and every string of the
        /// first array is found in the second one, in any order.
        /// If ignoreCase == true, case is ignored.
        /// </summary>
        /// <param name="a">The first array</param>
        /// <param name="b">The second array</param>
        /// <param name="ignoreCase">Whether or not to ignore case when comparing</param>
        /// <returns></returns>
        public static bool Equals(string[] a, string[] b, bool ignoreCase)
        {
            if (a == null && b == null)
                return true;

            // A null array and an empty array count as equal.
            if (a == null && b != null)
            {
                if (b.Length == 0) //an empty array counts as null
                    return true;
                else
                    return false;
            }

            if (b == null && a != null)
            {
                if (a.Length == 0)//an empty array counts as null
                    return true;
                else
                    return false;
            }

            if (a.Length != b.Length)
                return false;
            
            // Only containment is checked, so duplicates can fool it: {"a","a"} equals {"a","b"},
            // but not the other way round.
            for (int i = 0; i < a.Length; i++)
            {
                if (!Contains(b, a[i], ignoreCase))
                {
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Neither conversion accepts null; a null collection or array throws.
        /// </summary>
        public static string[] FromCollection (StringCollection col)
        {
            string[] arr = new string[col.Count];
            col.CopyTo(arr, 0);
            return arr;
        }

        public static StringCollection ToCollection(string[] arr)
        {
            StringCollection col = new StringCollection();
            for (int i=0; i < arr.Length; i++)
                col.Add(arr[i]);
            return col;
        }

        /// <summary>
        /// This always makes a new array one element longer; a null input gives a one-element
        /// array.
        /// </summary>
        public static string[] Add(string[] a, string b)
        {
            int size = 1;
            if (a != null)
                size = a.Length + 1;
            string[] newArray = new string[size];
            if (a != null)
                Array.Copy(a, 0, newArray, 0, size - 1);
            newArray[size - 1] = b;
            return newArray;
        }
    }
}
