/*
 * Wraps a survey object, held as a plain object, as a SurveyBaseExp so that its data can be shown
 * and edited property by property, with resource-keyed categories, descriptions, type converters
 * and editors attached through attributes. Scalar fields are SurveyProperty values read and
 * written through the inherited string indexer, each keyed by a literal equal to the property's
 * own name; only Name runs CheckKeyValue before storing. Nested parts (units, coordinate system,
 * field notes, equipment) are getter-only and come from the inherited GetCurstomValue, which is
 * given a wrapper type and a member name. Field notes alone are cached here: the first non-empty
 * array is wrapped once, in a class picked by its length, and then reused.
 */
using System;
using System.ComponentModel;
using System.Runtime.InteropServices;
using Autodesk.Gis.Map.Survey;
using Autodesk.Gis.Map.Survey.Resources;
using Autodesk.Gis.Map.Survey.UI.Utils.Internals;

namespace Autodesk.Gis.Map.Survey.UI.Utils
{
   /// <summary>
   /// This class encapsulates SurveyInfo instance, provide correct clone functionalities,
   /// add new properties that are not in the IDL interface.
   /// </summary>
   [StructLayout(LayoutKind.Auto, CharSet = CharSet.Auto)]
   [TypeConverter(typeof(PropertySorterConverter))]
   public class SurveyExp : SurveyBaseExp
   {  
      #region member variables
      /// <summary>
      /// The wrapped survey object, typed as object. It is set only by the constructor and handed
      /// back unchanged by SurveyObject, so nothing in this class depends on its concrete type.
      /// </summary>
      private object objToExp = null;
      /// <summary>
      /// Cache for the FieldNotes wrapper. It stays null until FieldNotes first finds a non-empty
      /// note array, and the FieldNotes getter is the only place that assigns it, so once filled it
      /// is never rebuilt for this instance.
      /// </summary>
      private SurveyFieldNoteExpBase objCustomFieldNotes = null;

      #endregion member variables

      #region user defined constructor and abstract(virtual) method 
      ///<summary>
      /// Constructor for SurveyExp.
      /// </summary>
      ///<param name="surveyObj">
      /// Survey object
      ///</param>
      public SurveyExp(object surveyObj)
      {
         // Stored as given, with no null or type check; a null argument simply makes SurveyObject
         // return null later.
         this.objToExp = surveyObj;
      }

      /// <summary>
      /// return Survey Object which this class encapsulates.
      /// </summary>
      public override object SurveyObject
      {
         get
         {
            // Satisfies the abstract SurveyObject member of the base class by returning the exact
            // reference passed to the constructor, not a copy or a new wrapper.
            object objTmp = this.objToExp;
            return objTmp;
         }
      }
      /// <summary>
      /// Get the string "Survey".
      /// </summary>
      /// <returns></returns>
      public override string ToString()
      {
         // The text comes from the localized resource key "SurveyName", not from any value of the
         // wrapped survey, so every SurveyExp returns the same string for the current resources.
         string strName = LocalizedStrings.GetString("SurveyName");
         return strName;
      }
 
      #endregion user defined constructor and abstract(virtual) method

      #region Properies

      /// <summary>
      /// Get/Set Units
      /// </summary>
      [TypeConverter(typeof(PropertySorterConverter))]
      [PropertyOrder(int.MaxValue)]
      [ReadOnly(false)]
      [GlobalizedCategoryAttribute("SurveyCat")]
      [GlobalizedDescription("SurveyUnitsDesc")]
      public SurveyUnitsExp Units
      {
         get
         {
            // Asks the base class for a SurveyUnitsExp built from the member "Units". The as cast
            // turns a result of any other type into null instead of throwing. There is no setter,
            // so this class never replaces the returned wrapper, and the lookup runs again on
            // every read because nothing here caches it.
            SurveyUnitsExp expTmp =
               this.GetCurstomValue(typeof(SurveyUnitsExp), "Units") as SurveyUnitsExp;
            return expTmp;
         }
      }
      /// <summary>
      /// Get/Set CoordinateSystem
      /// </summary>
      [TypeConverter(typeof(PropertySorterConverter))]
      [PropertyOrder(int.MaxValue)]
      [GlobalizedCategoryAttribute("SurveyCat")]
      [GlobalizedDescription("SurveyCoordinateSystemDesc")]
      [ReadOnly(false)]
      public SurveyCoordinateSystemExp CoordinateSystem
      {
         get
         {
            // Same pattern as Units: a fresh GetCurstomValue call per read, with the member name
            // "CoordinateSystem" and an as cast that yields null on a type mismatch. This property
            // also has only a getter.
            SurveyCoordinateSystemExp expTmp =
               this.GetCurstomValue(
               typeof(SurveyCoordinateSystemExp), "CoordinateSystem") 
               as SurveyCoordinateSystemExp;
            return expTmp;
         }
      }
      /// <summary>
      /// Get/Set FieldNotes.
      /// </summary>
      [GlobalizedCategoryAttribute("SurveyCat")]
      [PropertyOrder(int.MaxValue)]
      [GlobalizedDescription("SurveyFieldNotesDesc")]
      [ReadOnly(false)]
      public SurveyFieldNoteExpBase FieldNotes
      {
         get
         {
            // Reuses the cached wrapper when one exists. Because the cache is filled only for a
            // non-empty array, a survey without notes repeats the lookup below on each read.
            if (null == this.objCustomFieldNotes)
            {
               // Requests the notes as an array of SurveyFieldNoteExp under the member name
               // "FieldNotes"; a result that is not that array type becomes null through the as
               // cast.
               SurveyFieldNoteExp [] fieldNotes =
                  this.GetCurstomValue(typeof(SurveyFieldNoteExp[]), "FieldNotes") 
                  as SurveyFieldNoteExp[];
               // Null array: nothing is cached and the getter returns null.
               if (null != fieldNotes)
               {
                  int nCount = fieldNotes.Length;
                  // Empty array: no wrapper class is built for zero notes, so the cache stays null
                  // and the getter returns null.
                  if (0 != nCount)
                  {
                     // The wrapper class is chosen by the exact note count,
                     // SurveyFieldNoteExpBase1 through SurveyFieldNoteExpBase50, and each receives
                     // the whole array. The tests are separate ifs, not else-ifs, but since nCount
                     // is one value at most one of them matches. For example, 3 notes fall through
                     // the first two tests and build SurveyFieldNoteExpBase3. Adding a larger
                     // class means adding its own test and moving the catch-all test at the end.
                     if (1 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase1(fieldNotes);
                     }
                     if (2 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase2(fieldNotes);
                     }
                     if (3 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase3(fieldNotes);
                     }
                     if (4 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase4(fieldNotes);
                     }
                     if (5 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase5(fieldNotes);
                     }
                     if (6 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase6(fieldNotes);
                     }
                     if (7 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase7(fieldNotes);
                     }
                     if (8 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase8(fieldNotes);
                     }
                     if (9 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase9(fieldNotes);
                     }
                     if (10 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase10(fieldNotes);
                     }
                     if (11 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase11(fieldNotes);
                     }
                     if (12 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase12(fieldNotes);
                     }
                     if (13 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase13(fieldNotes);
                     }
                     if (14 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase14(fieldNotes);
                     }
                     if (15 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase15(fieldNotes);
                     }
                     if (16 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase16(fieldNotes);
                     }
                     if (17 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase17(fieldNotes);
                     }
                     if (18 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase18(fieldNotes);
                     }
                     if (19 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase19(fieldNotes);
                     }
                     if (20 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase20(fieldNotes);
                     }
                     if (21 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase21(fieldNotes);
                     }
                     if (22 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase22(fieldNotes);
                     }
                     if (23 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase23(fieldNotes);
                     }
                     if (24 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase24(fieldNotes);
                     }
                     if (25 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase25(fieldNotes);
                     }
                     if (26 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase26(fieldNotes);
                     }
                     if (27 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase27(fieldNotes);
                     }
                     if (28 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase28(fieldNotes);
                     }
                     if (29 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase29(fieldNotes);
                     }
                     if (30 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase30(fieldNotes);
                     }
                     if (31 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase31(fieldNotes);
                     }
                     if (32 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase32(fieldNotes);
                     }
                     if (33 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase33(fieldNotes);
                     }
                     if (34 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase34(fieldNotes);
                     }
                     if (35 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase35(fieldNotes);
                     }
                     if (36 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase36(fieldNotes);
                     }
                     if (37 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase37(fieldNotes);
                     }
                     if (38 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase38(fieldNotes);
                     }
                     if (39 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase39(fieldNotes);
                     }
                     if (40 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase40(fieldNotes);
                     }
                     if (41 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase41(fieldNotes);
                     }
                     if (42 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase42(fieldNotes);
                     }
                     if (43 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase43(fieldNotes);
                     }
                     if (44 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase44(fieldNotes);
                     }
                     if (45 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase45(fieldNotes);
                     }
                     if (46 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase46(fieldNotes);
                     }
                     if (47 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase47(fieldNotes);
                     }
                     if (48 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase48(fieldNotes);
                     }
                     if (49 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase49(fieldNotes);
                     }
                     if (50 == nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase50(fieldNotes);
                     }
                     // Counts above 50 reuse SurveyFieldNoteExpBase50 and still pass the full
                     // array; with 73 notes, every test above fails and this one builds
                     // SurveyFieldNoteExpBase50 from all 73 elements.
                     if (50 < nCount)
                     {
                        this.objCustomFieldNotes =
                           new SurveyFieldNoteExpBase50(fieldNotes);
                     }
                  }
               }
            }

            // Returns null when the array was null or empty; otherwise returns the wrapper built
            // on the first successful read, even if the underlying notes change later.
            return this.objCustomFieldNotes;
         }
      }
      /// <summary>
      /// Get/Set VerticalAccuracy.
      /// </summary>
      [ReadOnly(false)]
      [TypeConverter(typeof(StringDataConverter))]
      [GlobalizedCategoryAttribute("SurveyCat", 0)]
      [GlobalizedDescription("SurveyVerticalAccuracyDesc")]
      public SurveyProperty VerticalAccuracy
      {
         get
         {
            // Read and write both go through the inherited indexer with the same literal key. The
            // key strings are the only link to the stored data, so renaming the property alone
            // keeps working, but changing one literal without the other makes the getter and
            // setter pass different keys.
            SurveyProperty vaTmp = this["VerticalAccuracy"];
            return vaTmp;
         }
         set
         {
            this["VerticalAccuracy"] = value;
         }
      }
      /// <summary>
      /// Get/Set Type.
      /// </summary>
      [GlobalizedCategoryAttribute("SurveyCat", 0)]
      [ReadOnly(false)]
      [CollectionString("compiled, computed, surveyed")]
      [TypeConverter(typeof(EnumStringConverter))]
      [GlobalizedDescription("SurveyTypeDesc")]
      public SurveyProperty Type
      {
         get
         {
            // Inside this class the simple name Type binds to this property rather than
            // System.Type, so added code that needs the reflection type must qualify it; typeof
            // expressions are unaffected. The comma-separated text in CollectionString is attached
            // together with EnumStringConverter, and editing that text changes what the attribute
            // carries for this property.
            SurveyProperty type = this["Type"];
            return type;
         }
         set
         {
            this["Type"] = value;
         }
      }
      /// <summary>
      /// Get/Set Temperature.
      /// </summary>
      [TypeConverter(typeof(DoubleDataConverter))]
      [GlobalizedCategoryAttribute("SurveyCat", 0)]
      [ReadOnly(false)]
      [GlobalizedDescription("SurveyTemperatureDesc")]
      public SurveyProperty Temperature
      {
         get
         {
            // Stored under the key "Temperature". DoubleDataConverter is attached as its type
            // converter, unlike the string-valued properties such as Surveyor.
            SurveyProperty tempTmp = this["Temperature"];
            return tempTmp;
         }
         set
         {
            this["Temperature"] = value;
         }
      }
      /// <summary>
      /// Get/Set SuveyorFirm.
      /// </summary>
      [GlobalizedCategoryAttribute("SurveyCat", 0)]
      [TypeConverter(typeof(StringDataConverter))]
      [ReadOnly(false)]
      [GlobalizedDescription("SurveySuveyorFirmDesc")]
      public SurveyProperty SuveyorFirm
      {
         get
         {
            // The key "SuveyorFirm" is spelled exactly as the property is named, and both
            // accessors must keep the same spelling because the literal is passed to the indexer
            // as written.
            SurveyProperty sfTmp = this["SuveyorFirm"];
            return sfTmp;
         }
         set
         {
            this["SuveyorFirm"] = value;
         }
      }
      /// <summary>
      /// Get/Set SurveyorRegistration.
      /// </summary>
      [TypeConverter(typeof(StringDataConverter))]
      [ReadOnly(false)]
      [GlobalizedCategoryAttribute("SurveyCat", 0)]
      [GlobalizedDescription("SurveySurveyorRegistrationDesc")]
      public SurveyProperty SurveyorRegistration
      {
         get
         {
            // Uses the key "SurveyorRegistration" with StringDataConverter and no PropertyOrder
            // attribute, so it carries no explicit position among the ordered entries.
            SurveyProperty regTmp = this["SurveyorRegistration"];
            return regTmp;
         }
         set
         {
            this["SurveyorRegistration"] = value;
         }
      }
      /// <summary>
      /// Get/Set SurveyorReference.
      /// </summary>
      [GlobalizedCategoryAttribute("SurveyCat", 0)]
      [TypeConverter(typeof(StringDataConverter))]
      [GlobalizedDescription("SurveySurveyorReferenceDesc")]
      [ReadOnly(false)]
      public SurveyProperty SurveyorReference
      {
         get
         {
            // Keyed "SurveyorReference"; getter and setter pass the same literal to the inherited
            // indexer.
            SurveyProperty refTmp = this["SurveyorReference"];
            return refTmp;
         }
         set
         {
            this["SurveyorReference"] = value;
         }
      }
      /// <summary>
      /// Get/Set Surveyor.
      /// </summary>
      [ReadOnly(false)]
      [TypeConverter(typeof(StringDataConverter))]
      [GlobalizedCategoryAttribute("SurveyCat", 0)]
      [GlobalizedDescription("SurveySurveyorDesc")]
      public SurveyProperty Surveyor
      {
         get
         {
            // Keyed "Surveyor", with StringDataConverter as its type converter.
            SurveyProperty surTmp = this["Surveyor"];
            return surTmp;
         }
         set
         {
            this["Surveyor"] = value;
         }
      }
      /// <summary>
      /// Get/Set SurveyStatus.
      /// </summary>
      [GlobalizedCategoryAttribute("SurveyCat", 0)]
      [TypeConverter(typeof(StringDataConverter))]
      [ReadOnly(false)]
      [GlobalizedDescription("SurveySurveyStatusDesc")]
      public SurveyProperty SurveyStatus
      {
         get
         {
            // Keyed "SurveyStatus". It is a separate entry from DocumentStatus and from State,
            // which each use their own key.
            SurveyProperty statusTmp = this["SurveyStatus"];
            return statusTmp;
         }
         set
         {
            this["SurveyStatus"] = value;
         }
      }
      /// <summary>
      /// Get/Set SurveyPurpose.
      /// </summary>
      [TypeConverter(typeof(StringDataConverter))]
      [ReadOnly(false)]
      [GlobalizedCategoryAttribute("SurveyCat", 0)]
      [GlobalizedDescription("SurveySurveyPurposeDesc")]
      public SurveyProperty SurveyPurpose
      {
         get
         {
            // Keyed "SurveyPurpose", a free-text string entry distinct from Purpose, which uses a
            // different key and the EnumStringConverter with a fixed CollectionString list.
            SurveyProperty purposeTmp = this["SurveyPurpose"];
            return purposeTmp;
         }
         set
         {
            this["SurveyPurpose"] = value;
         }
      }
      /// <summary>
      /// Get/Set SurveyFormat.
      /// </summary>
      [ReadOnly(false)]
      [TypeConverter(typeof(StringDataConverter))]
      [GlobalizedCategoryAttribute("SurveyCat", 0)]
      [GlobalizedDescription("SurveySurveyFormatDesc")]
      public SurveyProperty SurveyFormat
      {
         get
         {
            // Keyed "SurveyFormat", another StringDataConverter entry with a plain get and set.
            SurveyProperty formatTmp = this["SurveyFormat"];
            return formatTmp;
         }
         set
         {
            this["SurveyFormat"] = value;
         }
      }
      /// <summary>
      /// Get/Set SubmissionDate.
      /// </summary>
      [ReadOnly(false)]
      [GlobalizedCategoryAttribute("SurveyCat", 0)]
      [GlobalizedDescription("SurveySubmissionDateDesc")]
      [Editor(typeof(DateTimeEditor), typeof(System.Drawing.Design.UITypeEditor))]
      public SurveyProperty SubmissionDate
      {
         get
         {
            // Keyed "SubmissionDate". Instead of a TypeConverter attribute it declares
            // DateTimeEditor as its UITypeEditor, in the same way as StartTime, EndTime and
            // DateTime.
            SurveyProperty submissionTmp = this["SubmissionDate"];
            return submissionTmp;
         }
         set
         {
            this["SubmissionDate"] = value;
         }
      }
      /// <summary>
      /// Get/Set State.
      /// </summary>
      [TypeConverter(typeof(EnumStringConverter))]
      [CollectionString("abandoned, destroyed, existing, proposed")]
      [PropertyOrder(2)]
      [GlobalizedCategoryAttribute("SurveyCat")]
      [GlobalizedDescription("SurveyStateDesc")]
      [ReadOnly(false)]
      public SurveyProperty State
      {
         get
         {
            // Keyed "State". PropertyOrder(2) places it after Name (0) and Description (1) among
            // the entries that carry explicit orders, and its CollectionString list is attached
            // with EnumStringConverter.
            SurveyProperty state = this["State"];
            return state;
         }
         set
         {
            this["State"] = value;
         }
      }
      /// <summary>
      /// Get/Set StartTime.
      /// </summary>
      [Editor(typeof(DateTimeEditor), typeof(System.Drawing.Design.UITypeEditor))]
      [PropertyOrder(3)]
      [GlobalizedCategoryAttribute("SurveyCat")]
      [GlobalizedDescription("SurveyStartTimeDesc")]
      [ReadOnly(false)]
      public SurveyProperty StartTime
      {
         get
         {
            // Keyed "StartTime", with PropertyOrder(3) and DateTimeEditor; EndTime follows it at
            // order 4.
            SurveyProperty start = this["StartTime"];
            return start;
         }
         set
         {
            this["StartTime"] = value;
         }
      }
      /// <summary>
      /// Get/Set SeaLevelCorrectionFactor.
      /// </summary>
      [TypeConverter(typeof(DoubleDataConverter))]
      [GlobalizedCategoryAttribute("SurveyCat", 0)]
      [ReadOnly(false)]
      [GlobalizedDescription("SurveySeaLevelCorrectionFactorDesc")]
      public SurveyProperty SeaLevelCorrectionFactor
      {
         get
         {
            // Keyed "SeaLevelCorrectionFactor" with DoubleDataConverter. Nothing here links it to
            // ApplySeaLevelCorrection; each of the two reads and writes only its own key.
            SurveyProperty factorTmp = this["SeaLevelCorrectionFactor"];
            return factorTmp;
         }
         set
         {
            this["SeaLevelCorrectionFactor"] = value;
         }
      }
      /// <summary>
      /// Get/Set ScaleFactor.
      /// </summary>
      [GlobalizedCategoryAttribute("SurveyCat", 0)]
      [TypeConverter(typeof(DoubleDataConverter))]
      [GlobalizedDescription("SurveyScaleFactorDesc")]
      [ReadOnly(false)]
      public SurveyProperty ScaleFactor
      {
         get
         {
            // Keyed "ScaleFactor" with DoubleDataConverter, and no relation in this class to
            // CombinedFactor.
            SurveyProperty factorTmp = this["ScaleFactor"];
            return factorTmp;
         }
         set
         {
            this["ScaleFactor"] = value;
         }
      }
      /// <summary>
      /// Get/Set Purpose.
      /// </summary>
      [TypeConverter(typeof(EnumStringConverter))]
      [CollectionString("normal, check, backsight, foresight, traverse, sideshot, resection, levelLoop, digitalLevel, remoteElevation, recipricalObservation, topo, cutSheets, asbuilt")]
      [ReadOnly(false)]
      [GlobalizedCategoryAttribute("SurveyCat", 0)]
      [GlobalizedDescription("SurveyPurposeDesc")]
      public SurveyProperty Purpose
      {
         get
         {
            // Keyed "Purpose". The CollectionString text holds the comma-separated words exactly
            // as written, and it is paired with EnumStringConverter the same way as Type and
            // State.
            SurveyProperty purTmp = this["Purpose"];
            return purTmp;
         }
         set
         {
            this["Purpose"] = value;
         }
      }
      /// <summary>
      /// Get/Set Pressure.
      /// </summary>
      [ReadOnly(false)]
      [TypeConverter(typeof(DoubleDataConverter))]
      [GlobalizedCategoryAttribute("SurveyCat", 0)]
      [GlobalizedDescription("SurveyPressureDesc")]
      public SurveyProperty Pressure
      {
         get
         {
            // Keyed "Pressure", a double-converted entry in the same category as Temperature.
            SurveyProperty pressureTmp = this["Pressure"];
            return pressureTmp;
         }
         set
         {
            this["Pressure"] = value;
         }
      }
      /// <summary>
      /// Get/Set Name.
      /// </summary>
      [GlobalizedCategoryAttribute("SurveyCat")]
      [ReadOnly(false)]
      [TypeConverter(typeof(StringDataConverter))]
      [PropertyOrder(0)]
      [GlobalizedDescription("SurveyNameDesc")]
      public SurveyProperty Name
      {
         get
         {
            // Keyed "Name" and given PropertyOrder(0), the lowest explicit order in this class.
            SurveyProperty name = this["Name"];
            return name;
         }
         set
         {
            // Runs CheckKeyValue on the incoming value before it is stored; if that call throws,
            // the assignment on the next line never runs and the stored name stays unchanged. No
            // other setter in this class makes this check.
            this.CheckKeyValue(value);
            this["Name"] = value;
         }
      }
      /// <summary>
      /// Get/Set Jurisdiction.
      /// </summary>
      [TypeConverter(typeof(StringDataConverter))]
      [ReadOnly(false)]
      [GlobalizedCategoryAttribute("SurveyCat", 0)]
      [GlobalizedDescription("SurveyJurisdictionDesc")]
      public SurveyProperty Jurisdiction
      {
         get
         {
            // Keyed "Jurisdiction", a StringDataConverter entry.
            SurveyProperty jurisdictionTmp = this["Jurisdiction"];
            return jurisdictionTmp;
         }
         set
         {
            this["Jurisdiction"] = value;
         }
      }
      /// <summary>
      /// Get/Set HorizontalAccuracy.
      /// </summary>
      [TypeConverter(typeof(StringDataConverter))]
      [ReadOnly(false)]
      [GlobalizedCategoryAttribute("SurveyCat", 0)]
      [GlobalizedDescription("SurveyHorizontalAccuracyDesc")]
      public SurveyProperty HorizontalAccuracy
      {
         get
         {
            // Keyed "HorizontalAccuracy". It uses StringDataConverter, as VerticalAccuracy does,
            // rather than DoubleDataConverter.
            SurveyProperty hTmp = this["HorizontalAccuracy"];
            return hTmp;
         }
         set
         {
            this["HorizontalAccuracy"] = value;
         }
      }
      /// <summary>
      /// Get/Set HeadOfPower.
      /// </summary>
      [GlobalizedCategoryAttribute("SurveyCat", 0)]
      [TypeConverter(typeof(StringDataConverter))]
      [GlobalizedDescription("SurveyHeadOfPowerDesc")]
      [ReadOnly(false)]
      public SurveyProperty HeadOfPower
      {
         get
         {
            // Keyed "HeadOfPower", read and written with the same literal.
            SurveyProperty headTmp = this["HeadOfPower"];
            return headTmp;
         }
         set
         {
            this["HeadOfPower"] = value;
         }
      }
      /// <summary>
      /// Get/Set EndTime.
      /// </summary>
      [ReadOnly(false)]
      [PropertyOrder(4)]
      [Editor(typeof(DateTimeEditor), typeof(System.Drawing.Design.UITypeEditor))]
      [GlobalizedCategoryAttribute("SurveyCat")]
      [GlobalizedDescription("SurveyEndTimeDesc")]
      public SurveyProperty EndTime
      {
         get
         {
            // Keyed "EndTime", with PropertyOrder(4) and DateTimeEditor. This class does not check
            // it against StartTime; each is stored independently.
            SurveyProperty end = this["EndTime"];
            return end;
         }
         set
         {
            this["EndTime"] = value;
         }
      }
      /// <summary>
      /// Get/Set DocumentStatus.
      /// </summary>
      [GlobalizedCategoryAttribute("SurveyCat", 0)]
      [TypeConverter(typeof(StringDataConverter))]
      [ReadOnly(false)]
      [GlobalizedDescription("SurveyDocumentStatusDesc")]
      public SurveyProperty DocumentStatus
      {
         get
         {
            // Keyed "DocumentStatus", a separate string entry from SurveyStatus.
            SurveyProperty docTmp = this["DocumentStatus"];
            return docTmp;
         }
         set
         {
            this["DocumentStatus"] = value;
         }
      }
      /// <summary>
      /// Get/Set Description.
      /// </summary>
      [TypeConverter(typeof(StringDataConverter))]
      [PropertyOrder(1)]
      [GlobalizedCategoryAttribute("SurveyCat")]
      [GlobalizedDescription("SurveyDescriptionDesc")]
      [ReadOnly(false)]
      public SurveyProperty Description
      {
         get
         {
            // Keyed "Description", with PropertyOrder(1), so it comes directly after Name among
            // the explicitly ordered entries.
            SurveyProperty description = this["Description"];
            return description;
         }
         set
         {
            this["Description"] = value;
         }
      }
      /// <summary>
      /// Get/Set DateTime.
      /// </summary>
      [ReadOnly(false)]
      [GlobalizedCategoryAttribute("SurveyCat", 0)]
      [GlobalizedDescription("SurveyDateTimeDesc")]
      [Editor(typeof(DateTimeEditor), typeof(System.Drawing.Design.UITypeEditor))]
      public SurveyProperty DateTime
      {
         get
         {
            // Inside this class the simple name DateTime binds to this property, not to
            // System.DateTime, so any added code here that needs the framework type must write
            // System.DateTime in full.
            SurveyProperty time = this["DateTime"];
            return time;
         }
         set
         {
            this["DateTime"] = value;
         }
      }
      /// <summary>
      /// Get/Set County.
      /// </summary>
      [ReadOnly(false)]
      [TypeConverter(typeof(StringDataConverter))]
      [GlobalizedCategoryAttribute("SurveyCat", 0)]
      [GlobalizedDescription("SurveyCountyDesc")]
      public SurveyProperty County
      {
         get
         {
            // Keyed "County", a StringDataConverter entry.
            SurveyProperty county = this["County"];
            return county;
         }
         set
         {
            this["County"] = value;
         }
      }
      /// <summary>
      /// Get/Set CommunityTitleSchemeNo.
      /// </summary>
      [GlobalizedCategoryAttribute("SurveyCat", 0)]
      [TypeConverter(typeof(IntDataConverter))]
      [ReadOnly(false)]
      [GlobalizedDescription("SurveyCommunityTitleSchemeNoDesc")]
      public SurveyProperty CommunityTitleSchemeNo
      {
         get
         {
            // Keyed "CommunityTitleSchemeNo". It is the only property in this class that uses
            // IntDataConverter.
            SurveyProperty schemeTmp = this["CommunityTitleSchemeNo"];
            return schemeTmp;
         }
         set
         {
            this["CommunityTitleSchemeNo"] = value;
         }
      }
      /// <summary>
      /// Get/Set CommunityTitleSchemeName.
      /// </summary>
      [ReadOnly(false)]
      [TypeConverter(typeof(StringDataConverter))]
      [GlobalizedCategoryAttribute("SurveyCat", 0)]
      [GlobalizedDescription("SurveyCommunityTitleSchemeNameDesc")]
      public SurveyProperty CommunityTitleSchemeName
      {
         get
         {
            // Keyed "CommunityTitleSchemeName"; it shares a prefix with CommunityTitleSchemeNo but
            // reads and writes its own key.
            SurveyProperty schemeTmp = this["CommunityTitleSchemeName"];
            return schemeTmp;
         }
         set
         {
            this["CommunityTitleSchemeName"] = value;
         }
      }
      /// <summary>
      /// Get/Set CombinedFactor.
      /// </summary>
      [ReadOnly(false)]
      [GlobalizedCategoryAttribute("SurveyCat", 0)]
      [TypeConverter(typeof(DoubleDataConverter))]
      [GlobalizedDescription("SurveyCombinedFactorDesc")]
      public SurveyProperty CombinedFactor
      {
         get
         {
            // Keyed "CombinedFactor" with DoubleDataConverter. The value is stored as given and
            // not computed here from ScaleFactor or SeaLevelCorrectionFactor.
            SurveyProperty combinedFactorTmp = this["CombinedFactor"];
            return combinedFactorTmp;
         }
         set
         {
            this["CombinedFactor"] = value;
         }
      }
      /// <summary>
      /// Get/Set Class.
      /// </summary>
      [TypeConverter(typeof(StringDataConverter))]
      [ReadOnly(false)]
      [GlobalizedCategoryAttribute("SurveyCat", 0)]
      [GlobalizedDescription("SurveyClassDesc")]
      public SurveyProperty Class
      {
         get
         {
            // Keyed "Class", a StringDataConverter entry with a plain get and set.
            SurveyProperty classTmp = this["Class"];
            return classTmp;
         }
         set
         {
            this["Class"] = value;
         }
      }
      /// <summary>
      /// Get/Set ApplySeaLevelCorrection.
      /// </summary>
      [GlobalizedCategoryAttribute("SurveyCat", 0)]
      [TypeConverter(typeof(BooleanDataConverter))]
      [ReadOnly(false)]
      [GlobalizedDescription("SurveyApplySeaLevelCorrectionDesc")]
      public SurveyProperty ApplySeaLevelCorrection
      {
         get
         {
            // Keyed "ApplySeaLevelCorrection" with BooleanDataConverter. Setting it does not touch
            // SeaLevelCorrectionFactor in this class.
            SurveyProperty correctionTmp = this["ApplySeaLevelCorrection"];
            return correctionTmp;
         }
         set
         {
            this["ApplySeaLevelCorrection"] = value;
         }
      }
      /// <summary>
      /// Get/Set ApplyAtmosphericCorrection.
      /// </summary>
      [GlobalizedCategoryAttribute("SurveyCat", 0)]
      [TypeConverter(typeof(BooleanDataConverter))]
      [ReadOnly(false)]
      [GlobalizedDescription("SurveyApplyAtmosphericCorrectionDesc")]
      public SurveyProperty ApplyAtmosphericCorrection
      {
         get
         {
            // Keyed "ApplyAtmosphericCorrection" with BooleanDataConverter; this class does not
            // link it to Temperature or Pressure.
            SurveyProperty correctionTmp = this["ApplyAtmosphericCorrection"];
            return correctionTmp;
         }
         set
         {
            this["ApplyAtmosphericCorrection"] = value;
         }
      }

      /// <summary>
      /// Get/Set SurveyEquipment.
      /// </summary>
      [TypeConverter(typeof(PropertySorterConverter))]
      [GlobalizedCategoryAttribute("SurveyCat")]
      [GlobalizedDescription("SurveyEquipmentDesc")]
      [PropertyOrder(int.MaxValue)]
      public SurveyBaseExp Equipment
      {
         get
         {
            // Equipment resolves to the first of three lookups that succeeds: GPS antenna details,
            // then GPS receiver details, then instrument details. Each result is assignable to the
            // SurveyBaseExp local, so the three wrapper types must derive from it. A survey
            // holding more than one kind still yields only the first match in this order.
            SurveyBaseExp expTmp = 
               this.GetCurstomValue(
               typeof(SurveyGPSAntennaDetailsExp), "GPSAntennaDetails") 
               as SurveyGPSAntennaDetailsExp;
            // The receiver lookup runs only when the antenna lookup returned null or an object of
            // another type.
            if (null == expTmp)
            {
               expTmp = 
                  this.GetCurstomValue(
                  typeof(SurveyGPSReceiverDetailsExp), "GPSReceiverDetails") 
                  as SurveyGPSReceiverDetailsExp;
               // Instrument details are tried last, and only when both GPS lookups failed.
               if (null == expTmp)
               {
                  expTmp =
                     this.GetCurstomValue(
                     typeof(SurveyInstrumentDetailsExp), "InstrumentDetails")
                     as SurveyInstrumentDetailsExp;
               }
            }
            // Null when none of the three lookups matched. Nothing is cached, so the lookups run
            // again on every read.
            return expTmp;
         }
      }
      #endregion Properties
   }
}
