/*
 * Static wrappers that expose common System.String operations as plain methods taking and
 * returning strings, including two that build strings from null-terminated char pointers.
 */
using System;


namespace Autodesk.Gis.Map
{
    public class MapMgdStringUtils
    {
        // managed string utility routine wrapper
        public static String replace(String s1, String s2, String s3)
        {
            // Searches the third argument, not the first: every occurrence of s1 inside s3 is
            // replaced with s2.
            return s3.Replace(s1, s2);
        }

        public static Boolean IsNullOrEmpty(String s1)
        {
            return String.IsNullOrEmpty(s1);
        }

        public static String Substring(String s1, int startIndex)
        {
            return s1.Substring(startIndex);
        }

        public static String Substring(String s1, int startIndex, int length)
        {
            return s1.Substring(startIndex, length);
        }

        public static int Length(String s1)
        {
            return s1.Length;
        }

        public static String[] Split(String s1, String s2)
        {
            char[] delimiter = new char[1];

            // Only the first character of s2 becomes the separator, so "ab" splits on 'a' alone;
            // an empty s2 throws from the indexing.
            delimiter[0] = s2.ToCharArray()[0];
	        
            return s1.Split(delimiter);
        }

        public static Boolean Equal(String s1, String s2)
        {
            // String == compares contents ordinally, so two distinct instances with the same
            // characters are equal, and two nulls are equal.
            return (s1 == s2);
        }

        public static Boolean StartsWith(String s1, String s2)
        {
            return s1.StartsWith(s2);
        }

        public static unsafe String newString(char* s1)
        {
            // Copies characters from the pointer up to the first null character.
            return new String(s1);
        }

        public static void Append(String s1, String s2)
        {
		    String.Concat(s1, s2);
	    }

        public static String Concat(String s1, String s2)
        {
            return (s1 + s2);
        }

	    public static unsafe String makeString(char* s1, int i, char* s2)
        {
            String ws1 = new String(s1);
            String ws2 = new String(s2);
		    // The integer's text sits between the two strings, e.g. "row", 5, "col" gives
		    // "row5col".
		    return ws1 + i + ws2;
	    }

        public static int CompareTo(String s1, String s2)
        {
            // Uses culture-sensitive comparison and returns negative, zero or positive; a null s2
            // sorts before any string.
            return s1.CompareTo(s2);
        }

        public static String Format3(String s0, String s1, String s2, String s3)
        {
            return String.Format(s0, s1, s2, s3);
        }

        public static String Format5(String s0, String s1, String s2, String s3,
                                     String s4, String s5)
        {
            return String.Format(s0, s1, s2, s3, s4, s5);
        }
    }
}
