/*
 * Wraps any survey project object so a property grid can show and edit its fields. Each plain
 * property reads and writes through the base class indexer, keyed by a string equal to its own
 * name. Renaming a property without changing that key would show one name while storing under
 * another. The units, coordinate system and application groups come from the base class's
 * GetCurstomValue as their own wrapper types and have no setters. Attributes on each property set
 * its category, localized description, sort position, and converter or editor.
 */
using System;
using System.ComponentModel;
using System.Runtime.InteropServices;
using System.Text;   


using Autodesk.Gis.Map.Survey.Resources;

namespace Autodesk.Gis.Map.Survey.UI.Utils
{
    /// <summary>
    /// Exposes a survey project to the property grid.
    /// </summary>
    [TypeConverter(typeof(PropertySorterConverter))]
    [StructLayout(LayoutKind.Auto, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
    public class SurveyProjectExp : Autodesk.Gis.Map.Survey.UI.Utils.SurveyBaseExp
    {
        /// <summary>
        /// The project object given to the constructor, held as a plain object and returned
        /// unchanged by SurveyObject.
        /// </summary>
        object objToExp;
        /// <summary>
        /// Stores the argument as given, with no null or type check. A null or unrelated object
        /// only shows up where SurveyObject is later used.
        /// </summary>
        public SurveyProjectExp(object a)
        {
            objToExp = a;
        }
        /// <summary>
        /// Overrides the base member so base class code can reach the wrapped project. It returns
        /// the same reference that was passed to the constructor.
        /// </summary>
        public override object SurveyObject
        {
            get
            {
                object surveyObject = objToExp;
                return surveyObject;
            }
        }
        ////// Project properties to be exposed to propertygrid 
        [GlobalizedCategoryAttribute("SurveyProjectCat", 0)]
        [GlobalizedDescriptionAttribute("SurveyProjectVersionInfoDesc")]
        [ReadOnly(false)]
        [TypeConverter(typeof(EnumStringConverter))]
        [CollectionString("1.0, 1.1, 1.2")]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty VersionInfo
        {
            // Both the getter and the setter use the literal key "VersionInfo". If they used
            // different strings, edits would go to a different entry than the one the grid reads
            // back. CollectionString lists the three versions 1.0, 1.1 and 1.2 for use with
            // EnumStringConverter.
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty prop = base[@"VersionInfo"];
                return prop;
            }

            set
            {
                base[@"VersionInfo"] = value;
            }
        }

        /// <summary>
        /// PropertyOrder 3 places this after Name (0), FileName (1) and Description (2). It is
        /// edited through DateTimeEditor rather than one of the string or number converters used
        /// elsewhere.
        /// </summary>
        [GlobalizedCategoryAttribute("SurveyProjectCat")]
        [GlobalizedDescriptionAttribute("SurveyProjectTimeStampDesc")]
        [ReadOnly(false)]
        [PropertyOrder(3)]
        [Editor(typeof(DateTimeEditor),typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty TimeStamp
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty prop = base[@"TimeStamp"];
                return prop;
            }

            set
            {
                base[@"TimeStamp"] = value;
            }
        }

        /// <summary>
        /// CollectionString lists the four state words abandoned, destroyed, existing and proposed,
        /// in the same comma-separated form as the VersionInfo list.
        /// </summary>
        [GlobalizedCategoryAttribute("SurveyProjectCat", 0)]
        [GlobalizedDescriptionAttribute("SurveyProjectStateDesc")]
        [ReadOnly(false)]
        [CollectionString("abandoned, destroyed, existing, proposed")]
        [TypeConverter(typeof(EnumStringConverter))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty State
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty prop = base[@"State"];
                return prop;
            }

            set
            {
                base[@"State"] = value;
            }
        }

        /// <summary>
        /// This property is named ReadOnly but is itself marked ReadOnly(false), so the grid keeps
        /// the flag editable. BooleanDataConverter handles its text form.
        /// </summary>
        [GlobalizedCategoryAttribute("SurveyProjectCat", 0)]
        [GlobalizedDescriptionAttribute("SurveyProjectReadOnlyDesc")]
        [ReadOnly(false)]
        [TypeConverter(typeof(BooleanDataConverter))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty ReadOnly
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty prop = base[@"ReadOnly"];
                return prop;
            }

            set
            {
                base[@"ReadOnly"] = value;
            }
        }
        /// <summary>
        /// PropertyOrder 0 gives the name the lowest order value of all the properties here.
        /// </summary>
        [GlobalizedCategoryAttribute("SurveyProjectCat")]
        [GlobalizedDescriptionAttribute("SurveyProjectNameDesc")]
        [ReadOnly(false)]
        [PropertyOrder(0)]
        [TypeConverter(typeof(StringDataConverter))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Name
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty prop = base[@"Name"];
                return prop;
            }

            // CheckKeyValue runs before the store. If it throws, the indexer assignment is never
            // reached and the previous name stays in place.
            set
            {
                base.CheckKeyValue(value);
                base[@"Name"] = value;
            }
        }

        [GlobalizedCategoryAttribute("SurveyProjectCat", 0)]
        [GlobalizedDescriptionAttribute("SurveyProjectLanguageDesc")]
        [ReadOnly(false)]
        [TypeConverter(typeof(StringDataConverter))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Language
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty prop = base[@"Language"];
                return prop;
            }

            set
            {
                base[@"Language"] = value;
            }
        }

        /// <summary>
        /// Unlike Name and CRC, the setter runs no check before storing. Text conversion is left to
        /// IntDataConverter.
        /// </summary>
        [GlobalizedCategoryAttribute("SurveyProjectCat", 0)]
        [GlobalizedDescriptionAttribute("SurveyProjectLandXmlIdDesc")]
        [ReadOnly(false)]
        [TypeConverter(typeof(IntDataConverter))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty LandXmlId
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty prop = base[@"LandXmlId"];
                return prop;
            }

            set
            {
                base[@"LandXmlId"] = value;
            }
        }

        /// <summary>
        /// PropertyOrder 1 places the file name right after Name and ahead of Description.
        /// </summary>
        [GlobalizedCategoryAttribute("SurveyProjectCat")]
        [GlobalizedDescriptionAttribute("SurveyProjectFileNameDesc")]
        [ReadOnly(false)]
        [PropertyOrder(1)]
        [TypeConverter(typeof(StringDataConverter))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty FileName
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty prop = base[@"FileName"];
                return prop;
            }

            set
            {
                base[@"FileName"] = value;
            }
        }

        [GlobalizedCategoryAttribute("SurveyProjectCat")]
        [GlobalizedDescriptionAttribute("SurveyProjectDescriptionDesc")]
        [ReadOnly(false)]
        [PropertyOrder(2)]
        [TypeConverter(typeof(StringDataConverter))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Description
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty prop = base[@"Description"];
                return prop;
            }

            set
            {
                base[@"Description"] = value;
            }
        }

        [GlobalizedCategoryAttribute("SurveyProjectCat", 0)]
        [GlobalizedDescriptionAttribute("SurveyProjectCRCDesc")]
        [ReadOnly(false)]
        [TypeConverter(typeof(StringDataConverter))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty CRC
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty prop = base[@"CRC"];
                return prop;
            }

            // CheckValueForType is given System.Int32 before the value is stored. As with Name, if
            // the check throws, the entry under "CRC" is not overwritten.
            set
            {
                base.CheckValueForType(value, typeof(System.Int32));
                base[@"CRC"] = value;
            }
        }

        /// <summary>
        /// PropertyOrder int.MaxValue is shared by Units, CoordinateSystem and Application. All
        /// three get the largest possible order value, after every numbered property.
        /// </summary>
        [GlobalizedCategoryAttribute("SurveyProjectCat")]
        [GlobalizedDescriptionAttribute("SurveyProjectUnitsDesc")]
        [ReadOnly(false)]
        [PropertyOrder(int.MaxValue)]
        [TypeConverter(typeof(PropertySorterConverter))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyUnitsExp Units
        {
            // There is only a getter, so the grid cannot replace the units object as a whole,
            // though the object it returns can still be edited. The value is fetched by passing
            // the expected type and the key "Units" to GetCurstomValue.
            get
            {
                // The as cast gives null instead of throwing when the returned object is not a
                // SurveyUnitsExp, so callers may get null here.
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyUnitsExp unitsProp =
                    base.GetCurstomValue(typeof(Autodesk.Gis.Map.Survey.UI.Utils.SurveyUnitsExp), "Units") as Autodesk.Gis.Map.Survey.UI.Utils.SurveyUnitsExp;
                return unitsProp;
            }
        }


        [GlobalizedCategoryAttribute("SurveyProjectCat")]
        [GlobalizedDescriptionAttribute("SurveyProjectCoordinateSystemDesc")]
        [ReadOnly(false)]
        [PropertyOrder(int.MaxValue)]
        [TypeConverter(typeof(PropertySorterConverter))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyCoordinateSystemExp CoordinateSystem
        {
            get
            {
                // Same pattern as Units: key "CoordinateSystem" and the SurveyCoordinateSystemExp
                // type. If the fetched object is of another type, the as cast gives null.
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyCoordinateSystemExp survyCSProp =
                    base.GetCurstomValue(typeof(Autodesk.Gis.Map.Survey.UI.Utils.SurveyCoordinateSystemExp), "CoordinateSystem") as Autodesk.Gis.Map.Survey.UI.Utils.SurveyCoordinateSystemExp;
                return survyCSProp;
            }
        }

        [GlobalizedCategoryAttribute("SurveyProjectCat")]
        [GlobalizedDescriptionAttribute("SurveyProjectApplicationDesc")]
        [ReadOnly(false)]
        [PropertyOrder(int.MaxValue)]
        [TypeConverter(typeof(PropertySorterConverter))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyApplicationExp Application
        {
            get
            {
                // Same pattern again with key "Application". A result that is not a
                // SurveyApplicationExp becomes null rather than an exception.
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyApplicationExp application =
                    base.GetCurstomValue(typeof(Autodesk.Gis.Map.Survey.UI.Utils.SurveyApplicationExp), "Application") as Autodesk.Gis.Map.Survey.UI.Utils.SurveyApplicationExp;
                return application;
            }
        }

        /// <summary>
        /// Returns the localized resource string for SurveyProjectName and ignores the wrapped
        /// project's data. Every instance therefore gives the same text, whatever its Name property
        /// holds.
        /// </summary>
        public override string ToString()
        {
            string name = LocalizedStrings.GetString("SurveyProjectName");
            return name;
        }
    }

}
