/*
 * Converts text settings between MDF map conventions and AutoCAD text: it scales a font height by
 * map scale and units, reads a window's DPI, and translates alignment words to and from AutoCAD
 * AttachmentPoint values. All members are static, and apart from one compiled regex they share no
 * state. MapMdfAlignment and GetRenritorAlignment work in opposite directions, while
 * IsKnownMdfAlignment and ConvertToMdfAlignment check or normalize a single alignment word.
 * Comparisons of alignment words are case-sensitive everywhere except the enum parse inside
 * MapMdfAlignment.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Text;
using System.Text.RegularExpressions;

using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;


using TbpReader;

namespace Renritor.Map.Gws
{
   internal partial class MapTextHelper
   {
      private const double Tolerance = 1e-06;

      public static unsafe double GetCurrentMetersPerUnit(Database database)
      {
         // The managed Database's native pointer is reinterpreted as a NativeDatabase pointer and
         // passed to the pointer overload, so the Database must remain alive and undisposed for
         // the duration of the call.
         IntPtr unmanagedObject = database.UnmanagedObject;
         return GetCurrentMetersPerUnit((NativeDatabase*)unmanagedObject.ToPointer());
      }

      //
      // /////////////////////////////////////////////////////////////
      //

      public static double GetFontHeight(double specifiedHeight,
                   MdfModel.MdfUnit specifiedUnit, 
                   bool deviceSpace, 
                   double mapScale, 
                   double unitsPerMeter, 
                   double dpi)
      {
         // The height is first converted into AutoCAD units from the given MdfUnit, and all later
         // arithmetic uses that converted value.
         specifiedHeight = MapUtils.GetHeightInAutoCADUnits(specifiedUnit, specifiedHeight);

         double mapFontHeightInMeters, returnHeight;

         double centimetersPerDeviceUnit;
         // In device space the height is multiplied by mapScale / unitsPerMeter, otherwise by 1 /
         // unitsPerMeter; for example a converted height of 3 with mapScale 5000 and unitsPerMeter
         // 2 gives 3 × 2500 = 7500 in device space and 3 × 0.5 = 1.5 otherwise. A zero
         // unitsPerMeter gives infinity, or NaN for a zero height, rather than an exception,
         // because this is double division.
         if (deviceSpace)
         {
            centimetersPerDeviceUnit = (mapScale / unitsPerMeter);
         }
         else
         {
            centimetersPerDeviceUnit = (1 / unitsPerMeter);
         }

         double centimetersPerMapUnite = centimetersPerDeviceUnit;

         mapFontHeightInMeters = centimetersPerMapUnite * specifiedHeight;
         returnHeight = mapFontHeightInMeters;
         return returnHeight;
      }

      //
      // //////////////////////////////////////////////////////////////
      //

      public static double GetDpi(IntPtr windowHandle)
      {
         double returnDpi;
         try
         {
            // Graphics.FromHwnd creates a Graphics for the given window, and its vertical DPI is
            // taken as the result; the using block disposes it straight away.
            using (Graphics g = Graphics.FromHwnd(windowHandle))
            {
               returnDpi = (double)g.DpiY;
            }
         }
         catch (ExternalException)
         {
            // Only ExternalException is caught, in which case the common 96 DPI default is
            // returned and other exceptions propagate.
            returnDpi = 96.0;
         }

         return returnDpi;
      }

      //
      // ///////////////////////////////////////////////////////////////////////////
      //

      public static AttachmentPoint MapMdfAlignment(string horizontalAlignment, string verticalAlignment)
      {
         // An AttachmentPoint name is built by joining a vertical prefix (Top, Middle or Bottom)
         // with the horizontal word; for example vertical "Capline" and horizontal "Right" give
         // "TopRight".
         StringBuilder sb = null;
         sb = new StringBuilder();
         // Baseline maps to Bottom, not to a Base member, and Halfline, empty and unrecognized
         // values all become Middle; these checks are case-sensitive, so "top" also becomes
         // Middle.
         if (string.IsNullOrEmpty(verticalAlignment))
         {
            sb.Append("Middle");
         }
         else if (verticalAlignment.Equals("Baseline"))
         {
            sb.Append("Bottom");
         }
         else if (verticalAlignment.Equals("Bottom"))
         {
            sb.Append("Bottom");
         }
         else if (verticalAlignment.Equals("Top") || verticalAlignment.Equals("Capline"))
         {
            sb.Append("Top");
         }
         else if (verticalAlignment.Equals("Halfline"))
         {
            sb.Append("Middle");
         }
         else
         {
            sb.Append("Middle");
         }

         // The horizontal word is appended unchanged, so its casing does not matter because the
         // parse below ignores case.
         if (string.IsNullOrEmpty(horizontalAlignment))
         {
            sb.Append("Center");
         }
         else
         {
            sb.Append(horizontalAlignment);
         }

         AttachmentPoint returnPoint;
         try
         {
            // An unknown horizontal word such as "Justify" produces a name like "TopJustify",
            // which Enum.Parse rejects with ArgumentException, and the result falls back to
            // MiddleCenter.
            returnPoint = (AttachmentPoint)Enum.Parse(typeof(AttachmentPoint), sb.ToString(), true);
         }
         catch (ArgumentException)
         {
            returnPoint = AttachmentPoint.MiddleCenter;
         }

         return returnPoint;
      }

      //
      // /////////////////////////////////////////////////////////////////////////
      //

      /// <summary>
      /// 
      /// A known MDF horizontal alignment is:
      /// 
      ///    Left
      ///    Center
      ///    Right
      /// 
      /// A known MDF vertical alignment is:
      /// 
      ///    Baseline
      ///    Bottom
      ///    Capline
      ///    Halfline
      ///    Top
      /// 
      /// </summary>
      public static bool IsKnownMdfAlignment(string mdfAlignment, bool isHorizontal, bool requireQuoted)
      {
         // Overload that discards the recognized word and returns only whether the alignment is
         // known.
         string mdfAlignmentString = null;
         return IsKnownMdfAlignment(mdfAlignment, isHorizontal, requireQuoted, ref mdfAlignmentString);
      }

      //
      // ///////////////////////////////////////////////////////////////////////
      //
      private static Regex myQuotedStringPattern = new Regex(
         "^'[\\w]+'$"
         , RegexOptions.IgnoreCase | RegexOptions.Compiled
            | RegexOptions.Singleline | RegexOptions.CultureInvariant
      );

      public static bool IsKnownMdfAlignment(
         string mdfAlignment,
         bool isHorizontal,
         bool requireQuoted,
         ref string mdfAlignmentString
      )
      {
         MatchCollection matches = null;
         Match firstMatch = null;

         // The ref output is reset first, so every false return leaves it null and a true return
         // leaves it holding the canonical word.
         mdfAlignmentString = null;

         if(string.IsNullOrEmpty(mdfAlignment))
         {
            return false;
         }

         // Surrounding whitespace is removed before any check, so "  'Top'  " is treated as
         // "'Top'".
         mdfAlignment = mdfAlignment.Trim();

         if (requireQuoted)
         {
            // The anchored pattern accepts the whole value only when it is a single-quoted run of
            // letters, digits or underscores such as 'Left', so there is at most one match; an
            // unquoted word gives zero matches and returns false.
            matches = myQuotedStringPattern.Matches(mdfAlignment);

            int numberOfMatches =
             null != matches ? matches.Count : 0;
            if (1 != numberOfMatches)
            {
               return false;
            }

            firstMatch = matches[0];

            char[] charsToTrim = new char[1];
            charsToTrim[0] = '\'';

            // The pattern allows exactly one quote at each end, so trimming quote characters
            // leaves the bare word, e.g. "'Top'" becomes "Top".
            mdfAlignment = firstMatch.Value.Trim(charsToTrim);
         }

         // Only the word list for the requested axis is checked, and case-sensitively, so "'top'"
         // or "Top" tested as horizontal returns false even after the quote pattern accepted it.
         if (isHorizontal)
         {
            if (mdfAlignment.Equals("Center"))
            {
               mdfAlignmentString = "Center";
            }
            else if (mdfAlignment.Equals("Left"))
            {
               mdfAlignmentString = "Left";
            }
            else if (mdfAlignment.Equals("Right"))
            {
               mdfAlignmentString = "Right";
            }
         }
         else
         {
            if (mdfAlignment.Equals("Baseline"))
            {
               mdfAlignmentString = "Baseline";
            }
            else if (mdfAlignment.Equals("Bottom"))
            {
               mdfAlignmentString = "Bottom";
            }
            else if (mdfAlignment.Equals("Capline"))
            {
               mdfAlignmentString = "Capline";
            }
            else if (mdfAlignment.Equals("Halfline"))
            {
               mdfAlignmentString = "Halfline";
            }
            else if (mdfAlignment.Equals("Top"))
            {
               mdfAlignmentString = "Top";
            }
         }

         return (null != mdfAlignmentString);
      }

      //
      // /////////////////////////////////////////////////////////////////////////
      //

      public static void GetRenritorAlignment(AttachmentPoint attachmentPoint, ref string hAlignment, ref string vAlignment)
      {
         // Splits an AttachmentPoint into a horizontal and a vertical word: Middle points map to
         // Halfline and Base points to Baseline, and Capline is never produced.
         switch(attachmentPoint)
         {
            case AttachmentPoint.TopLeft:
               {
                  hAlignment = "Left"; vAlignment = "Top";
               }
               break;

            case AttachmentPoint.TopCenter:
               {
                  hAlignment = "Center"; vAlignment = "Top";
               }
               break;

            case AttachmentPoint.TopRight:
               {
                  hAlignment = "Right"; vAlignment = "Top";
               }
               break;

            case AttachmentPoint.MiddleLeft:
               {
                  hAlignment = "Left"; vAlignment = "Halfline";
               }
               break;

            case AttachmentPoint.MiddleCenter:
               {
                  hAlignment = "Center"; vAlignment = "Halfline";
               }
               break;

            case AttachmentPoint.MiddleRight:
               {
                  hAlignment = "Right"; vAlignment = "Halfline";
               }
               break;

            // Because MapMdfAlignment turns Baseline into Bottom, an alignment of Left/Baseline
            // sent through both methods comes back here as Left/Bottom.
            case AttachmentPoint.BottomLeft:
               {
                  hAlignment = "Left"; vAlignment = "Bottom";
               }
               break;

            case AttachmentPoint.BottomCenter:
               {
                  hAlignment = "Center"; vAlignment = "Bottom";
               }
               break;

            case AttachmentPoint.BottomRight:
               {
                  hAlignment = "Right"; vAlignment = "Bottom";
               }
               break;

            case AttachmentPoint.BaseLeft:
               {
                  hAlignment = "Left"; vAlignment = "Baseline";
               }
               break;

            case AttachmentPoint.BaseCenter:
               {
                  hAlignment = "Center"; vAlignment = "Baseline";
               }
               break;

            case AttachmentPoint.BaseRight:
               {
                  hAlignment = "Right"; vAlignment = "Baseline";
               }
               break;

            // The Align, Mid and Fit variants have no left or right side, so each is reported as
            // Center with the vertical word matching its name.
            case AttachmentPoint.BaseAlign:
               {
                  hAlignment = "Center"; vAlignment = "Baseline";
               }
               break;

            case AttachmentPoint.BottomAlign:
               {
                  hAlignment = "Center"; vAlignment = "Bottom";
               }
               break;

            case AttachmentPoint.MiddleAlign:
               {
                  hAlignment = "Center"; vAlignment = "Halfline";
               }
               break;

            case AttachmentPoint.TopAlign:
               {
                  hAlignment = "Center"; vAlignment = "Top";
               }
               break;

            case AttachmentPoint.BaseMid:
               {
                  hAlignment = "Center"; vAlignment = "Baseline";
               }
               break;

            case AttachmentPoint.BottomMid:
               {
                  hAlignment = "Center"; vAlignment = "Bottom";
               }
               break;

            case AttachmentPoint.MiddleMid:
               {
                  hAlignment = "Center"; vAlignment = "Halfline";
               }
               break;

            case AttachmentPoint.TopMid:
               {
                  hAlignment = "Center"; vAlignment = "Top";
               }
               break;

            case AttachmentPoint.BaseFit:
               {
                  hAlignment = "Center"; vAlignment = "Baseline";
               }
               break;

            case AttachmentPoint.BottomFit:
               {
                  hAlignment = "Center"; vAlignment = "Bottom";
               }
               break;

            case AttachmentPoint.MiddleFit:
               {
                  hAlignment = "Center"; vAlignment = "Halfline";
               }
               break;

            case AttachmentPoint.TopFit:
               {
                  hAlignment = "Center"; vAlignment = "Top";
               }
               break;

            // Any other value falls back to Center/Halfline, matching the MiddleCenter fallback
            // used in MapMdfAlignment.
            default:
               {
                  hAlignment = "Center"; vAlignment = "Halfline";
               }
               break;
         };
      }

      //
      // ///////////////////////////////////////////////////////////////////////////////
      //

      public static string ConvertToMdfAlignment(string renritorAlignment, bool isHorizontal)
      {
         // Null or empty input gets the same defaults as an unrecognized word, Center for
         // horizontal and Halfline for vertical, so the result is always one of the known MDF
         // words.
         if (string.IsNullOrEmpty(renritorAlignment))
         {
            return isHorizontal ? "Center" : "Halfline";
         }

         if (isHorizontal)
         {
            // Comparisons are case-sensitive, so for example "left" is not recognized and becomes
            // Center.
            if (renritorAlignment.Equals("Center"))
            {
               return "Center";
            }
            else if (renritorAlignment.Equals("Left"))
            {
               return "Left";
            }
            else if (renritorAlignment.Equals("Right"))
            {
               return "Right";
            }
            else
            {
               return "Center";
            }
         }
         else
         {
            if (renritorAlignment.Equals("Baseline"))
            {
               return "Baseline";
            }
            else if (renritorAlignment.Equals("Bottom"))
            {
               return "Bottom";
            }
            else if (renritorAlignment.Equals("Capline"))
            {
               return "Capline";
            }
            else if (renritorAlignment.Equals("Halfline"))
            {
               return "Halfline";
            }
            else if (renritorAlignment.Equals("Top"))
            {
               return "Top";
            }
            else
            {
               return "Halfline";
            }
         }
      }
   }
}
