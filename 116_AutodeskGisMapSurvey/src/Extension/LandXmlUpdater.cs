/*
 * Copies project and survey data in both directions between LandXML document objects from the
 * LandXML10, LandXML11 and LandXML12 namespaces and the model objects SurveyProjectIo and
 * SurveyIo, through static UpdateFromTo overloads whose first argument is the source and second
 * the target. Reading from LandXML copies a field only when it is present, meaning a non-null
 * reference or a true Specified flag; writing to LandXML copies only when IsNull reports the model
 * property as set, and raises the Specified flag where one exists. Enum attributes pass through
 * UnivTypeConverter. Absent source fields leave the target's value as it was, so calls merge.
 */
using Autodesk.Gis.Map.Survey.ImportExport.LandXML10;
using Autodesk.Gis.Map.Survey.ImportExport;
using Autodesk.Gis.Map.Survey.ImportExport.Utils;
using System;
using System.Xml;

namespace Autodesk.Gis.Map.Survey.Extension
{
    public abstract partial class LandXmlUpdater
    {
        /// <summary>
        /// The constructor is private and the class is abstract, so no instance can be created from
        /// outside; every member shown is static and is called on the type itself.
        /// </summary>
        private LandXmlUpdater()
        {
            ;
        }

        /// <summary>
        /// Reads the root LandXML element of the LandXML10 namespace into the project. The date and
        /// time attributes arrive as separate strings and are joined before a single conversion to
        /// DateTime: date D and time T give "D T", date alone gives "D " with a trailing space, and
        /// time alone is passed as it is. If neither is present, TimeStamp is left untouched.
        /// </summary>
        public static void UpdateFromTo(LandXML landXmlData, SurveyProjectIo surveyProject)
        {
            // Null here marks that neither part has been found yet; it stays null only when both
            // attributes are missing, and the check further down then skips the TimeStamp
            // assignment.
            string timeString = null;
            if (landXmlData.date != null)
            {
                // The space is appended now so that a time read next is separated from the date;
                // if no time follows, the trailing space stays in the string handed to the
                // converter.
                timeString = landXmlData.date + " ";
            }

            if (landXmlData.time != null)
            {
                if (timeString != null)
                {
                    timeString = timeString + landXmlData.time;
                }
                else
                {
                    timeString = landXmlData.time;
                }
            }

            if (timeString != null)
            {
                // The joined text is parsed by UnivTypeConverter, so which date and time layouts
                // are accepted is decided there, not in this method.
                surveyProject.TimeStamp = (DateTime)UnivTypeConverter.ConvertToType(typeof(DateTime), timeString);
            }

            // version, language and crc are reference fields, so null alone means the attribute
            // was absent and the project keeps its current value.
            if(landXmlData.version != null)
            {
                surveyProject.VersionInfo = landXmlData.version;
            }

            if (landXmlData.language != null)
            {
                surveyProject.Language = landXmlData.language;
            }

            if (landXmlData.crc != null)
            {
                surveyProject.CRC = landXmlData.crc;
            }

            // LandXMLId and readOnly are value fields that hold a default even when absent, so the
            // Specified flag, not the value, decides whether anything is copied.
            if(landXmlData.LandXMLIdSpecified)
            {
                surveyProject.LandXmlId = landXmlData.LandXMLId;
            }

            if (landXmlData.readOnlySpecified)
            {
                surveyProject.ReadOnly = landXmlData.readOnly;
            }
        }
        /// <summary>
        /// Writes the project back into a LandXML10 root element. Each IsNull call names, as a
        /// string, the property read in the same block; that string and the property must be kept
        /// in step when either is renamed.
        /// </summary>
        public static void UpdateFromTo(SurveyProjectIo surveyProject, LandXML landXmlData)
        {
            if(!surveyProject.IsNull("TimeStamp"))
            {
                // One TimeStamp is split into two attributes through XmlConvert with fixed
                // patterns, using a 24-hour clock and no fractional seconds: a time of
                // 13:20:05.750 is written as "13:20:05". The import overload above joins the two
                // parts again with a space.
                landXmlData.date = XmlConvert.ToString(surveyProject.TimeStamp, "yyyy-MM-dd");
                landXmlData.time = XmlConvert.ToString(surveyProject.TimeStamp, "HH:mm:ss");
            }

            if (!surveyProject.IsNull("VersionInfo"))
            {
                landXmlData.version = surveyProject.VersionInfo;
            }

            if (!surveyProject.IsNull("Language"))
            {
                landXmlData.language = surveyProject.Language;
            }

            if (!surveyProject.IsNull("CRC"))
            {
                landXmlData.crc = surveyProject.CRC;
            }

            if(!surveyProject.IsNull("LandXmlId"))
            {
                landXmlData.LandXMLId = surveyProject.LandXmlId;
                // The flag is raised together with the value; a false flag would mark LandXMLId as
                // absent to readers such as the import overload, which checks only the flag.
                landXmlData.LandXMLIdSpecified = true;
            }

            if(!surveyProject.IsNull("ReadOnly"))
            {
                landXmlData.readOnly = surveyProject.ReadOnly;
                // As with LandXMLId, readOnly is a value field, so the flag is what tells later
                // readers that it was set.
                landXmlData.readOnlySpecified = true;
            }

        }

        /// <summary>
        /// Same mapping as the LandXML10 root import, for the root type of the LandXML11 namespace;
        /// the root import overloads differ only in their parameter type, so a change to one
        /// mapping is normally needed in each.
        /// </summary>
        public static void UpdateFromTo(ImportExport.LandXML11.LandXML landXmlData, SurveyProjectIo surveyProject)
        {
            string timeString = null;
            if (landXmlData.date != null)
            {
                timeString = landXmlData.date + " ";
            }

            if (landXmlData.time != null)
            {
                if (timeString != null)
                {
                    timeString = timeString + landXmlData.time;
                }
                else
                {
                    timeString = landXmlData.time;
                }
            }

            // As in the LandXML10 overload, TimeStamp is assigned only when at least one of date
            // and time was present.
            if (timeString != null)
            {
                surveyProject.TimeStamp = (DateTime)UnivTypeConverter.ConvertToType(typeof(DateTime), timeString);
            }

            if (landXmlData.version != null)
            {
                surveyProject.VersionInfo = landXmlData.version;
            }

            if (landXmlData.language != null)
            {
                surveyProject.Language = landXmlData.language;
            }

            if (landXmlData.crc != null)
            {
                surveyProject.CRC = landXmlData.crc;
            }

            if (landXmlData.LandXMLIdSpecified)
            {
                surveyProject.LandXmlId = landXmlData.LandXMLId;
            }

            if (landXmlData.readOnlySpecified)
            {
                surveyProject.ReadOnly = landXmlData.readOnly;
            }

        }


        /// <summary>
        /// Writes the project into a LandXML11 root element with the same rules as the LandXML10
        /// export: a field is copied only when IsNull reports it set, and value fields raise their
        /// Specified flag.
        /// </summary>
        public static void UpdateFromTo(SurveyProjectIo surveyProject, ImportExport.LandXML11.LandXML landXmlData)
        {
            if (!surveyProject.IsNull("TimeStamp"))
            {
                // The same split as in the LandXML10 export: date as yyyy-MM-dd and time as
                // HH:mm:ss, dropping fractional seconds.
                landXmlData.date = XmlConvert.ToString(surveyProject.TimeStamp, "yyyy-MM-dd");
                landXmlData.time = XmlConvert.ToString(surveyProject.TimeStamp, "HH:mm:ss");
            }

            if (!surveyProject.IsNull("VersionInfo"))
            {
                landXmlData.version = surveyProject.VersionInfo;
            }

            if (!surveyProject.IsNull("Language"))
            {
                landXmlData.language = surveyProject.Language;
            }

            if (!surveyProject.IsNull("CRC"))
            {
                landXmlData.crc = surveyProject.CRC;
            }

            if (!surveyProject.IsNull("LandXmlId"))
            {
                landXmlData.LandXMLId = surveyProject.LandXmlId;
                // Without this flag, the LandXML11 import overload would ignore LandXMLId.
                landXmlData.LandXMLIdSpecified = true;
            }

            if (!surveyProject.IsNull("ReadOnly"))
            {
                landXmlData.readOnly = surveyProject.ReadOnly;
                landXmlData.readOnlySpecified = true;
            }

        }
        /// <summary>
        /// Root import for the LandXML12 namespace, with the same joining of date and time and the
        /// same presence checks as the other root imports.
        /// </summary>
        public static void UpdateFromTo(ImportExport.LandXML12.LandXML landXmlData, SurveyProjectIo surveyProject)
        {
            string timeString = null;
            if (landXmlData.date != null)
            {
                timeString = landXmlData.date + " ";
            }

            if (landXmlData.time != null)
            {
                if (timeString != null)
                {
                    timeString = timeString + landXmlData.time;
                }
                else
                {
                    timeString = landXmlData.time;
                }
            }

            if (timeString != null)
            {
                // A date-only or time-only string reaches the converter here exactly as built
                // above, including the trailing space in the date-only case.
                surveyProject.TimeStamp = (DateTime)UnivTypeConverter.ConvertToType(typeof(DateTime), timeString);
            }

            if (landXmlData.version != null)
            {
                surveyProject.VersionInfo = landXmlData.version;
            }

            if (landXmlData.language != null)
            {
                surveyProject.Language = landXmlData.language;
            }

            if (landXmlData.crc != null)
            {
                surveyProject.CRC = landXmlData.crc;
            }

            if (landXmlData.LandXMLIdSpecified)
            {
                surveyProject.LandXmlId = landXmlData.LandXMLId;
            }

            if (landXmlData.readOnlySpecified)
            {
                surveyProject.ReadOnly = landXmlData.readOnly;
            }

        }


        /// <summary>
        /// Root export for the LandXML12 namespace; the fields written and the Specified flags
        /// raised match the other root exports.
        /// </summary>
        public static void UpdateFromTo(SurveyProjectIo surveyProject, ImportExport.LandXML12.LandXML landXmlData)
        {
            if (!surveyProject.IsNull("TimeStamp"))
            {
                // TimeStamp is split into a date string and a time string with the same fixed
                // patterns as the other root exports.
                landXmlData.date = XmlConvert.ToString(surveyProject.TimeStamp, "yyyy-MM-dd");
                landXmlData.time = XmlConvert.ToString(surveyProject.TimeStamp, "HH:mm:ss");
            }

            if (!surveyProject.IsNull("VersionInfo"))
            {
                landXmlData.version = surveyProject.VersionInfo;
            }

            if (!surveyProject.IsNull("Language"))
            {
                landXmlData.language = surveyProject.Language;
            }

            if (!surveyProject.IsNull("CRC"))
            {
                landXmlData.crc = surveyProject.CRC;
            }

            if (!surveyProject.IsNull("LandXmlId"))
            {
                landXmlData.LandXMLId = surveyProject.LandXmlId;
                landXmlData.LandXMLIdSpecified = true;
            }

            if (!surveyProject.IsNull("ReadOnly"))
            {
                landXmlData.readOnly = surveyProject.ReadOnly;
                landXmlData.readOnlySpecified = true;
            }

        }

        /// <summary>
        /// Reads a LandXML10 Project into the project model. name and desc are copied when
        /// non-null; state is an enumeration on the LandXML side and is turned into a string by the
        /// converter only when stateSpecified is true, since an unspecified enum field still holds
        /// its default member.
        /// </summary>
        public static void UpdateFromTo(ImportExport.LandXML10.Project landXmlData, SurveyProjectIo surveyProject)
        {
            if (landXmlData.name != null)
            {
                surveyProject.Name = landXmlData.name;
            }

            if (landXmlData.desc != null)
            {
                surveyProject.Description = landXmlData.desc;
            }

            // Holds the converter's result for the state block; it starts as null so that nothing
            // is assigned unless a conversion ran and produced a value.
            object convertedValue = null;

            if (landXmlData.stateSpecified)
            {
                convertedValue = UnivTypeConverter.ConvertToType(typeof(string), landXmlData.state);
                // A null result from the converter leaves the existing State value unchanged.
                if (convertedValue != null)
                {
                    surveyProject.State = (string)convertedValue;
                }
            }
        }
        /// <summary>
        /// Writes the project's name, description and state into a LandXML10 Project. State is held
        /// as a string in the model and must be converted to a member of the LandXML enumeration
        /// before it can be stored.
        /// </summary>
        public static void UpdateFromTo(SurveyProjectIo surveyProject, ImportExport.LandXML10.Project landXmlData)
        {
            if (!surveyProject.IsNull("Name"))
            {
                landXmlData.name = surveyProject.Name;
            }

            if (!surveyProject.IsNull("Description"))
            {
                landXmlData.desc = surveyProject.Description;
            }

            if (!surveyProject.IsNull("State"))
            {
                object convertedValue = null;

                // The unqualified stateType resolves to the LandXML10 type through the using
                // directive at the top of the file, which is the type the Project field of this
                // namespace expects.
                convertedValue = UnivTypeConverter.ConvertToType(typeof(stateType), surveyProject.State);
                // When the conversion yields null, neither state nor stateSpecified is touched, so
                // the flag keeps whatever value it already had.
                if (convertedValue != null)
                {
                    landXmlData.state = (stateType)convertedValue;
                    landXmlData.stateSpecified = true;
                }
            }

        }

        /// <summary>
        /// Project import for the LandXML11 namespace; identical in logic to the LandXML10 Project
        /// import, with state converted to a string only when stateSpecified is true.
        /// </summary>
        public static void UpdateFromTo(ImportExport.LandXML11.Project landXmlData, SurveyProjectIo surveyProject)
        {
            if (landXmlData.name != null)
            {
                surveyProject.Name = landXmlData.name;
            }

            if (landXmlData.desc != null)
            {
                surveyProject.Description = landXmlData.desc;
            }

            object convertedValue = null;

            if (landXmlData.stateSpecified)
            {
                // The enumeration member is passed to the converter, which produces the text
                // stored in State.
                convertedValue = UnivTypeConverter.ConvertToType(typeof(string), landXmlData.state);
                if (convertedValue != null)
                {
                    surveyProject.State = (string)convertedValue;
                }
            }
        }
        /// <summary>
        /// Project export for the LandXML11 namespace, following the same rules as the LandXML10
        /// Project export.
        /// </summary>
        public static void UpdateFromTo(SurveyProjectIo surveyProject, ImportExport.LandXML11.Project landXmlData)
        {
            if (!surveyProject.IsNull("Name"))
            {
                landXmlData.name = surveyProject.Name;
            }

            if (!surveyProject.IsNull("Description"))
            {
                landXmlData.desc = surveyProject.Description;
            }

            if (!surveyProject.IsNull("State"))
            {
                object convertedValue = null;

                // The enumeration type is written out in full here because the unqualified name
                // stateType would resolve to the LandXML10 type.
                convertedValue = UnivTypeConverter.ConvertToType(typeof(ImportExport.LandXML11.stateType), surveyProject.State);
                if (convertedValue != null)
                {
                    landXmlData.state = (ImportExport.LandXML11.stateType)convertedValue;
                    landXmlData.stateSpecified = true;
                }
            }

        }
        /// <summary>
        /// Project import for the LandXML12 namespace, with the same checks as the other Project
        /// imports.
        /// </summary>
        public static void UpdateFromTo(ImportExport.LandXML12.Project landXmlData, SurveyProjectIo surveyProject)
        {
            if (landXmlData.name != null)
            {
                surveyProject.Name = landXmlData.name;
            }

            if (landXmlData.desc != null)
            {
                surveyProject.Description = landXmlData.desc;
            }

            object convertedValue = null;

            if (landXmlData.stateSpecified)
            {
                convertedValue = UnivTypeConverter.ConvertToType(typeof(string), landXmlData.state);
                if (convertedValue != null)
                {
                    surveyProject.State = (string)convertedValue;
                }
            }
        }
        /// <summary>
        /// Project export for the LandXML12 namespace; State is converted to the LandXML12
        /// enumeration before being stored.
        /// </summary>
        public static void UpdateFromTo(SurveyProjectIo surveyProject, ImportExport.LandXML12.Project landXmlData)
        {
            if (!surveyProject.IsNull("Name"))
            {
                landXmlData.name = surveyProject.Name;
            }

            if (!surveyProject.IsNull("Description"))
            {
                landXmlData.desc = surveyProject.Description;
            }

            if (!surveyProject.IsNull("State"))
            {
                object convertedValue = null;

                // Fully qualified for the same reason as in the LandXML11 export: the using
                // directive makes the short name refer to the LandXML10 enumeration.
                convertedValue = UnivTypeConverter.ConvertToType(typeof(ImportExport.LandXML12.stateType), surveyProject.State);
                if (convertedValue != null)
                {
                    landXmlData.state = (ImportExport.LandXML12.stateType)convertedValue;
                    landXmlData.stateSpecified = true;
                }
            }

        }


        /// <summary>
        /// Reads a LandXML10 Survey into a SurveyIo. The accuracy fields and desc are copied when
        /// non-null; date, startTime and endTime are text that is converted to DateTime, and state
        /// is converted from its enumeration to a string, each only when its Specified flag is
        /// true.
        /// </summary>
        public static void UpdateFromTo(ImportExport.LandXML10.Survey landXmlData, SurveyIo surveyProject)
        {

            if (landXmlData.horizontalAccuracy != null)
            {
                surveyProject.HorizontalAccuracy = landXmlData.horizontalAccuracy;
            }

            if (landXmlData.verticalAccuracy != null)
            {
                surveyProject.VerticalAccuracy = landXmlData.verticalAccuracy;
            }

            if (landXmlData.desc != null)
            {
                surveyProject.Description = landXmlData.desc;
            }

            // One variable carries the converter result for each block in turn.
            object convertedValue = null;

            if (landXmlData.dateSpecified)
            {
                convertedValue = UnivTypeConverter.ConvertToType(typeof(DateTime), landXmlData.date);

                if (convertedValue != null)
                {
                    surveyProject.DateTime = (DateTime)convertedValue;
                }
            }

            // Reset before each block so that its null test depends only on the conversion made
            // inside that block.
            convertedValue = null;

            if (landXmlData.startTimeSpecified)
            {
                convertedValue = UnivTypeConverter.ConvertToType(typeof(DateTime), landXmlData.startTime);

                if (convertedValue != null)
                {
                    surveyProject.StartTime = (DateTime)convertedValue;
                }
            }

            convertedValue = null;

            if (landXmlData.endTimeSpecified)
            {
                convertedValue = UnivTypeConverter.ConvertToType(typeof(DateTime), landXmlData.endTime);

                if (convertedValue != null)
                {
                    surveyProject.EndTime = (DateTime)convertedValue;
                }
            }

            convertedValue = null;

            // An unspecified state is skipped, because the enumeration field then holds its
            // default member rather than a value from the document.
            if (landXmlData.stateSpecified)
            {
                convertedValue = UnivTypeConverter.ConvertToType(typeof(string), landXmlData.state);

                if (convertedValue != null)
                {
                    surveyProject.State = (string)convertedValue;
                }
            }
        }
        /// <summary>
        /// Writes a SurveyIo into a LandXML10 Survey. Each field is written only when IsNull
        /// reports it set, and the date, time and state fields also raise their Specified flags so
        /// they count as present.
        /// </summary>
        public static void UpdateFromTo(SurveyIo surveyProject, ImportExport.LandXML10.Survey landXmlData)
        {

            if (!surveyProject.IsNull("HorizontalAccuracy"))
            {
                landXmlData.horizontalAccuracy = surveyProject.HorizontalAccuracy;
            }

            if (!surveyProject.IsNull("VerticalAccuracy"))
            {
                landXmlData.verticalAccuracy = surveyProject.VerticalAccuracy;
            }

            if (!surveyProject.IsNull("Description"))
            {
                landXmlData.desc = surveyProject.Description;
            }

            if (!surveyProject.IsNull("DateTime"))
            {
                // Only the calendar day is written, through XmlConvert with the yyyy-MM-dd
                // pattern; the time of day in DateTime is not carried into this attribute and so
                // cannot come back on import.
                landXmlData.date = XmlConvert.ToString(surveyProject.DateTime, "yyyy-MM-dd");
                landXmlData.dateSpecified = true;
            }

            if (!surveyProject.IsNull("StartTime"))
            {
                object convertedValue = null;

                // Unlike DateTime, StartTime is turned into text by UnivTypeConverter rather than
                // XmlConvert, so its textual form is whatever that converter produces.
                convertedValue = UnivTypeConverter.ConvertToType(typeof(string), surveyProject.StartTime);

                if (convertedValue != null)
                {
                    landXmlData.startTime = (string)convertedValue;
                    landXmlData.startTimeSpecified = true;
                }
            }

            if (!surveyProject.IsNull("EndTime"))
            {
                object convertedValue = null;

                // EndTime follows the same path as StartTime, and its flag is raised only when the
                // conversion returned a value.
                convertedValue = UnivTypeConverter.ConvertToType(typeof(string), surveyProject.EndTime);

                if (convertedValue != null)
                {
                    landXmlData.endTime = (string)convertedValue;
                    landXmlData.endTimeSpecified = true;
                }
            }

            if (!surveyProject.IsNull("State"))
            {
                object convertedValue = null;

                // stateType here is the LandXML10 enumeration, reached through the using
                // directive.
                convertedValue = UnivTypeConverter.ConvertToType(typeof(stateType), surveyProject.State);

                if (convertedValue != null)
                {
                    landXmlData.state = ((stateType)convertedValue);
                    landXmlData.stateSpecified = true;
                }
            }
        }


        /// <summary>
        /// Survey import for the LandXML11 namespace, with the same presence checks and conversions
        /// as the LandXML10 Survey import.
        /// </summary>
        public static void UpdateFromTo(ImportExport.LandXML11.Survey landXmlData, SurveyIo surveyProject)
        {

            if (landXmlData.horizontalAccuracy != null)
            {
                surveyProject.HorizontalAccuracy = landXmlData.horizontalAccuracy;
            }

            if (landXmlData.verticalAccuracy != null)
            {
                surveyProject.VerticalAccuracy = landXmlData.verticalAccuracy;
            }

            if (landXmlData.desc != null)
            {
                surveyProject.Description = landXmlData.desc;
            }

            object convertedValue = null;

            if (landXmlData.dateSpecified)
            {
                convertedValue = UnivTypeConverter.ConvertToType(typeof(DateTime), landXmlData.date);

                if (convertedValue != null)
                {
                    surveyProject.DateTime = (DateTime)convertedValue;
                }
            }

            // Cleared between blocks so that an earlier conversion result cannot satisfy the next
            // null test.
            convertedValue = null;

            if (landXmlData.startTimeSpecified)
            {
                convertedValue = UnivTypeConverter.ConvertToType(typeof(DateTime), landXmlData.startTime);

                if (convertedValue != null)
                {
                    surveyProject.StartTime = (DateTime)convertedValue;
                }
            }

            convertedValue = null;

            if (landXmlData.endTimeSpecified)
            {
                convertedValue = UnivTypeConverter.ConvertToType(typeof(DateTime), landXmlData.endTime);

                if (convertedValue != null)
                {
                    surveyProject.EndTime = (DateTime)convertedValue;
                }
            }

            convertedValue = null;

            if (landXmlData.stateSpecified)
            {
                convertedValue = UnivTypeConverter.ConvertToType(typeof(string), landXmlData.state);

                if (convertedValue != null)
                {
                    surveyProject.State = (string)convertedValue;
                }
            }
        }
        /// <summary>
        /// Survey export for the LandXML11 namespace; date keeps only the calendar day, and start
        /// and end times are converted to text by UnivTypeConverter.
        /// </summary>
        public static void UpdateFromTo(SurveyIo surveyProject, ImportExport.LandXML11.Survey landXmlData)
        {

            if (!surveyProject.IsNull("HorizontalAccuracy"))
            {
                landXmlData.horizontalAccuracy = surveyProject.HorizontalAccuracy;
            }

            if (!surveyProject.IsNull("VerticalAccuracy"))
            {
                landXmlData.verticalAccuracy = surveyProject.VerticalAccuracy;
            }

            if (!surveyProject.IsNull("Description"))
            {
                landXmlData.desc = surveyProject.Description;
            }

            if (!surveyProject.IsNull("DateTime"))
            {
                landXmlData.date = XmlConvert.ToString(surveyProject.DateTime, "yyyy-MM-dd");
                landXmlData.dateSpecified = true;
            }

            if (!surveyProject.IsNull("StartTime"))
            {
                object convertedValue = null;

                convertedValue = UnivTypeConverter.ConvertToType(typeof(string), surveyProject.StartTime);

                if (convertedValue != null)
                {
                    landXmlData.startTime = (string)convertedValue;
                    landXmlData.startTimeSpecified = true;
                }
            }

            if (!surveyProject.IsNull("EndTime"))
            {
                object convertedValue = null;

                convertedValue = UnivTypeConverter.ConvertToType(typeof(string), surveyProject.EndTime);

                if (convertedValue != null)
                {
                    landXmlData.endTime = (string)convertedValue;
                    landXmlData.endTimeSpecified = true;
                }
            }

            if (!surveyProject.IsNull("State"))
            {
                object convertedValue = null;

                // Qualified in full because the short name would resolve to the LandXML10
                // enumeration.
                convertedValue = UnivTypeConverter.ConvertToType(typeof(ImportExport.LandXML11.stateType), surveyProject.State);

                if (convertedValue != null)
                {
                    landXmlData.state = ((ImportExport.LandXML11.stateType)convertedValue);
                    landXmlData.stateSpecified = true;
                }
            }
        }


        /// <summary>
        /// Survey import for the LandXML12 namespace, matching the other Survey imports field for
        /// field.
        /// </summary>
        public static void UpdateFromTo(ImportExport.LandXML12.Survey landXmlData, SurveyIo surveyProject)
        {

            if (landXmlData.horizontalAccuracy != null)
            {
                surveyProject.HorizontalAccuracy = landXmlData.horizontalAccuracy;
            }

            if (landXmlData.verticalAccuracy != null)
            {
                surveyProject.VerticalAccuracy = landXmlData.verticalAccuracy;
            }

            if (landXmlData.desc != null)
            {
                surveyProject.Description = landXmlData.desc;
            }

            object convertedValue = null;

            if (landXmlData.dateSpecified)
            {
                convertedValue = UnivTypeConverter.ConvertToType(typeof(DateTime), landXmlData.date);

                if (convertedValue != null)
                {
                    surveyProject.DateTime = (DateTime)convertedValue;
                }
            }

            convertedValue = null;

            if (landXmlData.startTimeSpecified)
            {
                convertedValue = UnivTypeConverter.ConvertToType(typeof(DateTime), landXmlData.startTime);

                if (convertedValue != null)
                {
                    surveyProject.StartTime = (DateTime)convertedValue;
                }
            }

            convertedValue = null;

            if (landXmlData.endTimeSpecified)
            {
                convertedValue = UnivTypeConverter.ConvertToType(typeof(DateTime), landXmlData.endTime);

                if (convertedValue != null)
                {
                    surveyProject.EndTime = (DateTime)convertedValue;
                }
            }

            convertedValue = null;

            if (landXmlData.stateSpecified)
            {
                convertedValue = UnivTypeConverter.ConvertToType(typeof(string), landXmlData.state);

                if (convertedValue != null)
                {
                    surveyProject.State = (string)convertedValue;
                }
            }
        }
        /// <summary>
        /// Survey export for the LandXML12 namespace, matching the other Survey exports field for
        /// field.
        /// </summary>
        public static void UpdateFromTo(SurveyIo surveyProject, ImportExport.LandXML12.Survey landXmlData)
        {

            if (!surveyProject.IsNull("HorizontalAccuracy"))
            {
                landXmlData.horizontalAccuracy = surveyProject.HorizontalAccuracy;
            }

            if (!surveyProject.IsNull("VerticalAccuracy"))
            {
                landXmlData.verticalAccuracy = surveyProject.VerticalAccuracy;
            }

            if (!surveyProject.IsNull("Description"))
            {
                landXmlData.desc = surveyProject.Description;
            }

            if (!surveyProject.IsNull("DateTime"))
            {
                landXmlData.date = XmlConvert.ToString(surveyProject.DateTime, "yyyy-MM-dd");
                landXmlData.dateSpecified = true;
            }

            if (!surveyProject.IsNull("StartTime"))
            {
                object convertedValue = null;

                convertedValue = UnivTypeConverter.ConvertToType(typeof(string), surveyProject.StartTime);

                if (convertedValue != null)
                {
                    landXmlData.startTime = (string)convertedValue;
                    landXmlData.startTimeSpecified = true;
                }
            }

            if (!surveyProject.IsNull("EndTime"))
            {
                object convertedValue = null;

                convertedValue = UnivTypeConverter.ConvertToType(typeof(string), surveyProject.EndTime);

                if (convertedValue != null)
                {
                    landXmlData.endTime = (string)convertedValue;
                    landXmlData.endTimeSpecified = true;
                }
            }

            if (!surveyProject.IsNull("State"))
            {
                object convertedValue = null;

                // Qualified in full to target the LandXML12 enumeration rather than the LandXML10
                // one named by the using directive.
                convertedValue = UnivTypeConverter.ConvertToType(typeof(ImportExport.LandXML12.stateType), surveyProject.State);

                if (convertedValue != null)
                {
                    landXmlData.state = ((ImportExport.LandXML12.stateType)convertedValue);
                    landXmlData.stateSpecified = true;
                }
            }
        }

        /// <summary>
        /// Reads a LandXML10 SurveyHeader into a SurveyIo. Text fields are copied when non-null;
        /// the purpose and type enumerations become strings through the converter, and the start
        /// and end times become DateTime values, each only when its Specified flag is true; the
        /// numeric and boolean correction fields are copied as they are when their flags are set.
        /// </summary>
        public static void UpdateFromTo(ImportExport.LandXML10.SurveyHeader landXmlData, SurveyIo surveyProject)
        {

            if (landXmlData.name != null)
            {
                surveyProject.Name = landXmlData.name;
            }

            if (landXmlData.desc != null)
            {
                surveyProject.Description = landXmlData.desc;
            }
            object convertedValue = null;

            // purpose is an enumeration, so its presence is judged by purposeSpecified rather than
            // by a null test.
            if (landXmlData.purposeSpecified)
            {
                convertedValue = UnivTypeConverter.ConvertToType(typeof(string), landXmlData.purpose);

                if (convertedValue != null)
                {
                    surveyProject.Purpose = (string)convertedValue;
                }
            }

            convertedValue = null;

            if (landXmlData.startTimeSpecified)
            {
                convertedValue = UnivTypeConverter.ConvertToType(typeof(DateTime), landXmlData.startTime);

                if (convertedValue != null)
                {
                    surveyProject.StartTime = (DateTime)convertedValue;
                }
            }

            convertedValue = null;

            if (landXmlData.endTimeSpecified)
            {
                convertedValue = UnivTypeConverter.ConvertToType(typeof(DateTime), landXmlData.endTime);

                if (convertedValue != null)
                {
                    surveyProject.EndTime = (DateTime)convertedValue;
                }
            }

            if (landXmlData.surveyor != null)
            {
                surveyProject.Surveyor = landXmlData.surveyor;
            }

            if (landXmlData.surveyorFirm != null)
            {
                // The target property is named SuveyorFirm and is used here under that name.
                surveyProject.SuveyorFirm = landXmlData.surveyorFirm;
            }

            if (landXmlData.surveyorReference != null)
            {
                surveyProject.SurveyorReference = landXmlData.surveyorReference;
            }

            if (landXmlData.surveyorRegistration != null)
            {
                surveyProject.SurveyorRegistration = landXmlData.surveyorRegistration;
            }

            if (landXmlData.surveyPurpose != null)
            {
                surveyProject.SurveyPurpose = landXmlData.surveyPurpose;
            }

            convertedValue = null;

            // type is an enumeration like purpose and is stored in the model as the converter's
            // string.
            if (landXmlData.typeSpecified)
            {
                convertedValue = UnivTypeConverter.ConvertToType(typeof(string), landXmlData.type);

                if (convertedValue != null)
                {
                    surveyProject.Type = (string)convertedValue;
                }
            }

            // class is a C# keyword, so the field is reached through the @ prefix.
            if (landXmlData.@class != null)
            {
                surveyProject.Class = landXmlData.@class;
            }

            if (landXmlData.county != null)
            {
                surveyProject.County = landXmlData.county;
            }

            // The correction flags and factors are value fields copied without conversion or range
            // checks, each gated by its own Specified flag so an absent attribute never overwrites
            // the model with a default.
            if (landXmlData.applyAtmosphericCorrectionSpecified)
            {
                surveyProject.ApplyAtmosphericCorrection = landXmlData.applyAtmosphericCorrection;
            }

            if (landXmlData.pressureSpecified)
            {
                surveyProject.Pressure = landXmlData.pressure;
            }

            if (landXmlData.temperatureSpecified)
            {
                surveyProject.Temperature = landXmlData.temperature;
            }

            if (landXmlData.applySeaLevelCorrectionSpecified)
            {
                surveyProject.ApplySeaLevelCorrection = landXmlData.applySeaLevelCorrection;
            }

            if (landXmlData.scaleFactorSpecified)
            {
                surveyProject.ScaleFactor = landXmlData.scaleFactor;
            }

            if (landXmlData.seaLevelCorrectionFactorSpecified)
            {
                surveyProject.SeaLevelCorrectionFactor = landXmlData.seaLevelCorrectionFactor;
            }

            if (landXmlData.combinedFactorSpecified)
            {
                surveyProject.CombinedFactor = landXmlData.combinedFactor;
            }

        }
        /// <summary>
        /// Writes a SurveyIo into a LandXML10 SurveyHeader. Purpose and Type strings must convert
        /// to members of the LandXML10 purposeType and surveyType enumerations, and each value
        /// field that is written also raises its Specified flag.
        /// </summary>
        public static void UpdateFromTo(SurveyIo surveyProject, ImportExport.LandXML10.SurveyHeader landXmlData)
        {
            if (!surveyProject.IsNull("Name"))
            {
                landXmlData.name = surveyProject.Name;
            }

            if (!surveyProject.IsNull("Description"))
            {
                landXmlData.desc = surveyProject.Description;
            }
            if (!surveyProject.IsNull("Purpose"))
            {
                object convertedValue = null;

                // If the Purpose string yields no enumeration member, the converter's null result
                // leaves purpose and purposeSpecified as they were.
                convertedValue = UnivTypeConverter.ConvertToType(typeof(ImportExport.LandXML10.purposeType), surveyProject.Purpose);

                if (convertedValue != null)
                {
                    landXmlData.purpose = ((ImportExport.LandXML10.purposeType)convertedValue);
                    landXmlData.purposeSpecified = true;
                }
            }

            if (!surveyProject.IsNull("StartTime"))
            {
                object convertedValue = null;

                // StartTime and EndTime are converted to text by UnivTypeConverter, the same path
                // used by the Survey exports.
                convertedValue = UnivTypeConverter.ConvertToType(typeof(string), surveyProject.StartTime);

                if (convertedValue != null)
                {
                    landXmlData.startTime = (string)convertedValue;
                    landXmlData.startTimeSpecified = true;
                }
            }

            if (!surveyProject.IsNull("EndTime"))
            {
                object convertedValue = null;

                convertedValue = UnivTypeConverter.ConvertToType(typeof(string), surveyProject.EndTime);

                if (convertedValue != null)
                {
                    landXmlData.endTime = (string)convertedValue;
                    landXmlData.endTimeSpecified = true;
                }
            }

            if (!surveyProject.IsNull("Surveyor"))
            {
                landXmlData.surveyor = surveyProject.Surveyor;
            }

            // The string passed to IsNull matches the property spelling SuveyorFirm.
            if (!surveyProject.IsNull("SuveyorFirm"))
            {
                landXmlData.surveyorFirm = surveyProject.SuveyorFirm;
            }

            if (!surveyProject.IsNull("SurveyorReference"))
            {
                landXmlData.surveyorReference = surveyProject.SurveyorReference;
            }

            if (!surveyProject.IsNull("SurveyorRegistration"))
            {
                landXmlData.surveyorRegistration = surveyProject.SurveyorRegistration;
            }

            if (!surveyProject.IsNull("SurveyPurpose"))
            {
                landXmlData.surveyPurpose = surveyProject.SurveyPurpose;
            }

            if (!surveyProject.IsNull("Type"))
            {
                object convertedValue = null;

                // The Type string is converted into the surveyType enumeration; a null result
                // leaves type and typeSpecified unchanged.
                convertedValue = UnivTypeConverter.ConvertToType(typeof(ImportExport.LandXML10.surveyType), surveyProject.Type);

                if (convertedValue != null)
                {
                    landXmlData.type = ((ImportExport.LandXML10.surveyType)convertedValue);
                    landXmlData.typeSpecified = true;
                }
            }

            if (!surveyProject.IsNull("Class"))
            {
                landXmlData.@class = surveyProject.Class;
            }

            if (!surveyProject.IsNull("County"))
            {
                landXmlData.county = surveyProject.County;
            }

            // Each of the remaining value fields is written together with its Specified flag;
            // setting only the value would leave the flag as it was, and a false flag would mark
            // the field as absent to the SurveyHeader import.
            if (!surveyProject.IsNull("ApplyAtmosphericCorrection"))
            {
                landXmlData.applyAtmosphericCorrection = surveyProject.ApplyAtmosphericCorrection;
                landXmlData.applyAtmosphericCorrectionSpecified = true;
            }

            if (!surveyProject.IsNull("Pressure"))
            {
                landXmlData.pressure = surveyProject.Pressure;
                landXmlData.pressureSpecified = true;
            }

            if (!surveyProject.IsNull("Temperature"))
            {
                landXmlData.temperature = surveyProject.Temperature;
                landXmlData.temperatureSpecified = true;
            }

            if (!surveyProject.IsNull("ApplySeaLevelCorrection"))
            {
                landXmlData.applySeaLevelCorrection = surveyProject.ApplySeaLevelCorrection;
                landXmlData.applySeaLevelCorrectionSpecified = true;
            }

            if (!surveyProject.IsNull("ScaleFactor"))
            {
                landXmlData.scaleFactor = surveyProject.ScaleFactor;
                landXmlData.scaleFactorSpecified = true;
            }

            if (!surveyProject.IsNull("SeaLevelCorrectionFactor"))
            {
                landXmlData.seaLevelCorrectionFactor = surveyProject.SeaLevelCorrectionFactor;
                landXmlData.seaLevelCorrectionFactorSpecified = true;
            }

            if (!surveyProject.IsNull("CombinedFactor"))
            {
                // combinedFactor is copied as stored in the model, with no link checked between it
                // and scaleFactor or seaLevelCorrectionFactor.
                landXmlData.combinedFactor = surveyProject.CombinedFactor;
                landXmlData.combinedFactorSpecified = true;
            }
        }
    }
}
