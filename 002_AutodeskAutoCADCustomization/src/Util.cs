using System;
using System.Collections;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Globalization;
using System.IO;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// Shared helper methods and property bag categories.
    /// </summary>
	public class Util
    {
        #region PropertyBag categories
        /// <summary>
        /// The leading tabs are meant to order categories in the property grid, so more tabs put a
        /// category nearer the top.
        /// </summary>
        internal static string PROP_CAT_General { get { return "\t\t\t" + LocalAPIResources.GetString("PROP_CAT_General"); } }//General
        internal static string PROP_CAT_Display_Name { get { return "\t\t\t" + LocalAPIResources.GetString("PROP_CAT_Display"); } }//Display Name
        internal static string PROP_CAT_Appearance { get { return "\t\t" + LocalAPIResources.GetString("PROP_CAT_Appearance"); } }//Appearance
        internal static string PROP_CAT_Resize { get { return "\t\t" + LocalAPIResources.GetString("PROP_CAT_Resize"); } }//Resize
        internal static string PROP_CAT_Macro { get { return "\t" + LocalAPIResources.GetString("PROP_CAT_Macro"); } }//Macro
        internal static string PROP_CAT_Advanced { get { return LocalAPIResources.GetString("PROP_CAT_Advanced"); } }//Advanced
        internal static string PROP_CAT_Images { get { return LocalAPIResources.GetString("PROP_CAT_Images"); } }//Images
        internal static string PROP_CAT_Access { get { return LocalAPIResources.GetString("PROP_CAT_Access"); } }//Access
        internal static string PROP_CAT_Size { get { return LocalAPIResources.GetString("PROP_CAT_Size"); } }//Size
        internal static string PROP_CAT_Display { get { return LocalAPIResources.GetString("PROP_CAT_Display"); } }//Display
        internal static string PROP_CAT_DefaultGroup { get { return LocalAPIResources.GetString("PROP_CAT_DefaultGroup"); } }//Default Group, Default Group located to the right of the shortcuts collection
        internal static string PROP_CAT_Shortcut { get { return LocalAPIResources.GetString("PROP_CAT_Shortcut"); } }//Shortcut, Shortcut menu located to the right of the shortcuts collection
        internal static string PROP_CAT_Slide { get { return LocalAPIResources.GetString("PROP_CAT_Slide"); } }//Slide
        /// <summary>
        /// This name is fixed rather than localized.
        /// </summary>
        internal static string PROP_CAT_Internal { get { return "~ Internal Use Only ~"; } }//Internal Use Only
        internal static string PROP_CAT_PartialFileBehavior { get { return "\t\t" + LocalAPIResources.GetString("PROP_CAT_PartialFileBehavior"); } }//Partial File Behavior
        #endregion

		/// <summary>
		/// is string empty
		/// </summary>
		/// <param name="s"></param>
		/// <returns>true if s is empty or null</returns>
		public static bool IsEmpty(string s)
		{
			return ((s == null) || (s == ""));
		}

        /// <summary>
        /// Case insensitive compare of two strings.
        /// </summary>
        /// <param name="s1">first string</param>
        /// <param name="s2">second</param>
        /// <returns>true if the strings are equal ignoring case</returns>
        public static bool IsEqualNoCase(string s1, string s2)
        {
            return (String.Compare(s1, s2, true, CultureInfo.InvariantCulture) == 0);
        }



        /// <summary>
        /// CaseInsensivive string compare
        /// </summary>
        /// <param name="list"></param>
        /// <param name="o">items to search for</param>
        /// <returns>-1 if not found otherwise the index of the string</returns>
        internal static int CaseInsensitiveIndexOf(IList list, string o)
        {
            int count = list.Count;
            for (int i=0 ; i < count; i++) 
            {
                // This compare uses the current culture, unlike IsEqualNoCase, which uses the
                // invariant culture. Every list item must be a string or null, or the cast throws.
                if (String.Compare((string)list[i], (string)o, true) == 0)
                {
                    return i; 
                }
            }
            return -1;      
        }

        /// <summary>
        /// A simple case insensitive comparer used by collections.
        /// </summary>
        internal class CaseInsensitiveComparer : 
        System.Collections.IEqualityComparer, 
        System.Collections.IComparer
        {
            public bool Equals (object x, object y)
            {
                if (x == null && y == null)
                    return true;
                if ((x == null) || (y == null))
                    return false;
                // Strings are compared ignoring case; anything else uses its own Equals.
                if ((x is string) && (y is string))
                    return (string.Compare((string)x, (string)y, true) == 0);
                else
                    return x.Equals(y);
            }

            public int GetHashCode (object obj)
            {
                if (obj != null)
                    return obj.ToString().ToLower().GetHashCode();
                return 0;
            }

            public int Compare (object x, object y)
            {
                // and compare two objects
                if ((x is string) && (y is string))
                {
                    int result = String.Compare((string)x, (string)y, true);
                    return result;
                }
                // Objects that are not strings all compare as equal.
                return 0;
            }
        }


        /// <summary>
        /// A method to return if a string is an image path
        /// </summary>
        /// <param name="s"></param>
        /// <returns>true if string is a valid image path</returns>
        internal static bool IsImagePath(string s)
        {
            // A path with no dot is rejected before Path.GetExtension, which throws
            // ArgumentException on invalid path characters. Passing null throws here.
            if (s.IndexOf(".") == -1)
                return false;
            try
            {
                string s2 = Path.GetExtension(s).ToLower();
                // Only these three extensions count, matched ignoring case.
                if (s2 == ".bmp" ||
                    s2 == ".rle" ||
                    s2 == ".dib")
                    return true;
            }
            catch (System.ArgumentException)
            {//bug 74608
                return false;
            }
            return false;
        }

        /// <summary>
        /// Gets the x size of the topmost screen
        /// </summary>
        /// <returns></returns>
        internal static int ScreenWidth()
        {
            //only gets the screen width of the topmost monitor
            //if there are multiple monitors this number will
            //be wrong.
            return Screen.PrimaryScreen.WorkingArea.Width;
        }

        /// <summary>
        /// Gets the y size of the topmost screen
        /// </summary>
        /// <returns></returns>
        internal static int ScreenHeight()
        {
            return Screen.PrimaryScreen.WorkingArea.Height;
        }


        /// <summary>
        /// Both on Text Displays and Toggle Displays, when the user selects for Return characters
        /// to be shown as spaces, it shows the space in their textboxes; however, we still need to save
        /// these as \n or \r when we render them.  Thus, we will call this function wherever we show
        /// text but before we render it (in the Properties as we set them and in the actual displays when
        /// we render text).
        /// </summary>
        /// <param name="s">The string we want processed</param>
        /// <returns>The same string with \r, \n, and \\r replaced with spaces</returns>
        internal static string ReplaceNewLineWithSpace(string s)
        {
            if (IsEmpty(s))
                return s;

            string newText = s;
            // The escaped two-character sequences are replaced before raw CR. For "a\\nb", the
            // result is "a b". Raw CR and LF characters are replaced as well.
            newText = newText.Replace("\\r", " ");
            newText = newText.Replace("\\n", " ");
            newText = newText.Replace("\r", " ");
            newText = newText.Replace("\n", " ");

            return newText;
        }

    }//end class
}//end namespace
