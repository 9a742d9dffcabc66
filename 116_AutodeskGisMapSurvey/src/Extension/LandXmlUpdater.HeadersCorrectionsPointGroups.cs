/*
 * Copies survey header, instrument correction and point group fields between LandXML 1.0, 1.1 and
 * 1.2 schema objects and the SurveyIo, SurveyInstrumentDetailsIo and SurveyPointGroupIo objects,
 * in both directions. Each pair is a static UpdateFromTo overload picked by the argument types, so
 * the order and types of the two arguments decide the direction and the schema version. Most
 * import overloads copy only what the LandXML object marks present, either a non-null reference or
 * a true Specified flag. Export overloads copy only what the Io object's IsNull reports as set,
 * and they raise the paired Specified flag. Fields a source lacks leave the target untouched, so
 * each call merges into the target's existing state rather than replacing it. Most enum and time
 * values pass through UnivTypeConverter.ConvertToType, and a null result from it also leaves the
 * target unchanged.
 */
namespace Autodesk.Gis.Map.Survey.Extension
{
    using System;
    using System.Xml;

    // 1. LandXML11 SurveyHeader 
    public abstract partial class LandXmlUpdater
    {
        /// <summary>
        /// Imports a LandXML 1.1 survey header into SurveyIo. Reference fields are copied when
        /// non-null and value fields when their Specified flag is true, so an absent element never
        /// overwrites a value the target already holds.
        /// </summary>
        public static void UpdateFromTo(ImportExport.LandXML11.SurveyHeader source, ImportExport.SurveyIo target)
        {
            if (source.name != null) target.Name = source.name;
            if (source.desc != null) target.Description = source.desc;
            // val is reused by every conversion block below; each block assigns it before testing
            // it, so a result from an earlier field cannot carry over into a later one.
            object val = null;
            if (source.purposeSpecified)
            {
                // purpose is a purposeType enum in the schema object, as the reverse overload
                // shows, and is turned into its string form for SurveyIo. A null result from the
                // converter skips the assignment and keeps the target's previous Purpose.
                val = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(string), source.purpose);
                if (val != null) target.Purpose = (string)val;
            }
            if (source.startTimeSpecified)
            {
                // startTime is held as text in the schema object (the reverse overload writes it
                // as a string) and is parsed to DateTime here; if the converter yields null,
                // StartTime keeps its earlier value. endTime below follows the same rule.
                val = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(DateTime), source.startTime);
                if (val != null) target.StartTime = (DateTime)val;
            }
            if (source.endTimeSpecified)
            {
                val = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(DateTime), source.endTime);
                if (val != null) target.EndTime = (DateTime)val;
            }
            if (source.surveyor != null) target.Surveyor = source.surveyor;
            // SuveyorFirm is the SurveyIo property name as it stands; the reverse overload uses
            // the same spelling as its IsNull key.
            if (source.surveyorFirm != null) target.SuveyorFirm = source.surveyorFirm;
            if (source.surveyorReference != null) target.SurveyorReference = source.surveyorReference;
            if (source.surveyorRegistration != null) target.SurveyorRegistration = source.surveyorRegistration;
            if (source.surveyPurpose != null) target.SurveyPurpose = source.surveyPurpose;
            if (source.typeSpecified)
            {
                val = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(string), source.type);
                if (val != null) target.Type = (string)val;
            }
            if (source.@class != null) target.Class = source.@class;
            if (source.county != null) target.County = source.county;
            // The correction flags and factors are gated only by their Specified flags, because
            // that flag is their sole presence marker; copying without the check would overwrite
            // the target with whatever the unset field contains.
            if (source.applyAtmosphericCorrectionSpecified) target.ApplyAtmosphericCorrection = source.applyAtmosphericCorrection;
            if (source.pressureSpecified) target.Pressure = source.pressure;
            if (source.temperatureSpecified) target.Temperature = source.temperature;
            if (source.applySeaLevelCorrectionSpecified) target.ApplySeaLevelCorrection = source.applySeaLevelCorrection;
            if (source.scaleFactorSpecified) target.ScaleFactor = source.scaleFactor;
            if (source.seaLevelCorrectionFactorSpecified) target.SeaLevelCorrectionFactor = source.seaLevelCorrectionFactor;
            if (source.combinedFactorSpecified) target.CombinedFactor = source.combinedFactor;
            if (source.jurisdiction != null) target.Jurisdiction = source.jurisdiction;
            if (source.submissionDateSpecified)
            {
                // submissionDate is parsed from text to DateTime the same way as the start and end
                // times; the reverse overload writes it back as date-only text.
                val = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(DateTime), source.submissionDate);
                if (val != null) target.SubmissionDate = (DateTime)val;
            }
            if (source.documentStatus != null) target.DocumentStatus = source.documentStatus;
            // LandXML 1.1 carries the head of power as a plain string on the header; the 1.2 code
            // paths route it through a separate HeadOfPower object instead.
            if (source.headOfPower != null) target.HeadOfPower = source.headOfPower;
            if (source.surveyFormat != null) target.SurveyFormat = source.surveyFormat;
            if (source.surveyStatus != null) target.SurveyStatus = source.surveyStatus;
            if (source.communityTitleSchemeNoSpecified) target.CommunityTitleSchemeNo = source.communityTitleSchemeNo;
            if (source.communityTitleSchemeName != null) target.CommunityTitleSchemeName = source.communityTitleSchemeName;
        }

        // Reverse direction: SurveyIo to LandXML11
        public static void UpdateFromTo(ImportExport.SurveyIo source, ImportExport.LandXML11.SurveyHeader target)
        {
            // Exports SurveyIo into a LandXML 1.1 header. Each IsNull key names the SurveyIo
            // property read on the same line, and the two must stay in step, because a mismatched
            // key would gate one property on another property's state. Properties that IsNull
            // reports as unset leave the target field and its Specified flag as they were.
            if (!source.IsNull("Name")) target.name = source.Name;
            if (!source.IsNull("Description")) target.desc = source.Description;
            if (!source.IsNull("Purpose"))
            {
                object val = null;
                // The string Purpose is converted to the schema's purposeType enum. Only a
                // non-null result sets the field and purposeSpecified; otherwise the target's
                // purpose and flag are left as found, so a failed conversion never marks the
                // element present.
                val = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(Autodesk.Gis.Map.Survey.ImportExport.LandXML11.purposeType), source.Purpose);
                if (val != null)
                {
                    target.purpose = (Autodesk.Gis.Map.Survey.ImportExport.LandXML11.purposeType)val;
                    target.purposeSpecified = true;
                }
            }
            if (!source.IsNull("StartTime"))
            {
                object val = null;
                // StartTime is formatted to text by the converter rather than by an explicit
                // pattern, so its layout is whatever ConvertToType produces for a DateTime;
                // SubmissionDate below uses a fixed date-only pattern instead.
                val = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(String), source.StartTime);
                if (val != null)
                {
                    target.startTime = (string)val;
                    target.startTimeSpecified = true;
                }
            }
            if (!source.IsNull("EndTime"))
            {
                object val = null;
                val = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(String), source.EndTime);
                if (val != null)
                {
                    target.endTime = (string)val;
                    target.endTimeSpecified = true;
                }
            }
            if (!source.IsNull("Surveyor")) target.surveyor = source.Surveyor;
            // The key and the property both use the SuveyorFirm spelling, matching the import
            // overload above.
            if (!source.IsNull("SuveyorFirm")) target.surveyorFirm = source.SuveyorFirm;
            if (!source.IsNull("SurveyorReference")) target.surveyorReference = source.SurveyorReference;
            if (!source.IsNull("SurveyorRegistration")) target.surveyorRegistration = source.SurveyorRegistration;
            if (!source.IsNull("SurveyPurpose")) target.surveyPurpose = source.SurveyPurpose;
            if (!source.IsNull("Type"))
            {
                object val = null;
                val = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(Autodesk.Gis.Map.Survey.ImportExport.LandXML11.surveyType), source.Type);
                if (val != null)
                {
                    target.type = (Autodesk.Gis.Map.Survey.ImportExport.LandXML11.surveyType)val;
                    target.typeSpecified = true;
                }
            }
            if (!source.IsNull("Class")) target.@class = source.Class;
            if (!source.IsNull("County")) target.county = source.County;
            // Value fields need both the assignment and the Specified flag. The import overloads
            // read these values only when the flag is true, so setting the value alone would make
            // it invisible on a round trip back into SurveyIo.
            if (!source.IsNull("ApplyAtmosphericCorrection"))
            {
                target.applyAtmosphericCorrection = source.ApplyAtmosphericCorrection;
                target.applyAtmosphericCorrectionSpecified = true;
            }
            if (!source.IsNull("Pressure"))
            {
                target.pressure = source.Pressure;
                target.pressureSpecified = true;
            }
            if (!source.IsNull("Temperature"))
            {
                target.temperature = source.Temperature;
                target.temperatureSpecified = true;
            }
            if (!source.IsNull("ApplySeaLevelCorrection"))
            {
                target.applySeaLevelCorrection = source.ApplySeaLevelCorrection;
                target.applySeaLevelCorrectionSpecified = true;
            }
            if (!source.IsNull("ScaleFactor"))
            {
                target.scaleFactor = source.ScaleFactor;
                target.scaleFactorSpecified = true;
            }
            if (!source.IsNull("SeaLevelCorrectionFactor"))
            {
                target.seaLevelCorrectionFactor = source.SeaLevelCorrectionFactor;
                target.seaLevelCorrectionFactorSpecified = true;
            }
            if (!source.IsNull("CombinedFactor"))
            {
                target.combinedFactor = source.CombinedFactor;
                target.combinedFactorSpecified = true;
            }
            if (!source.IsNull("Jurisdiction")) target.jurisdiction = source.Jurisdiction;
            if (!source.IsNull("SubmissionDate"))
            {
                // XmlConvert.ToString with the "yyyy-MM-dd" pattern keeps only year, month and
                // day: a value whose time is 15:30 is written with its date part alone, and the
                // 15:30 is dropped.
                target.submissionDate = XmlConvert.ToString(source.SubmissionDate, "yyyy-MM-dd");
                target.submissionDateSpecified = true;
            }
            if (!source.IsNull("DocumentStatus")) target.documentStatus = source.DocumentStatus;
            if (!source.IsNull("HeadOfPower")) target.headOfPower = source.HeadOfPower;
            if (!source.IsNull("SurveyFormat")) target.surveyFormat = source.SurveyFormat;
            if (!source.IsNull("SurveyStatus")) target.surveyStatus = source.SurveyStatus;
            if (!source.IsNull("CommunityTitleSchemeNo"))
            {
                target.communityTitleSchemeNo = source.CommunityTitleSchemeNo;
                target.communityTitleSchemeNoSpecified = true;
            }
            if (!source.IsNull("CommunityTitleSchemeName")) target.communityTitleSchemeName = source.CommunityTitleSchemeName;
        }

        // 2. LandXML12 SurveyHeader 
        public static void UpdateFromTo(ImportExport.LandXML12.SurveyHeader source, ImportExport.SurveyIo target)
        {
            // Imports a LandXML 1.2 header with the same present-only rules as the 1.1 overload.
            // It differs only in having no headOfPower string to copy; 1.2 supplies that value
            // through the HeadOfPower overload further down.
            if (source.name != null) target.Name = source.name;
            if (source.desc != null) target.Description = source.desc;
            // As in the 1.1 import, val is reassigned by each conversion block before it is
            // tested.
            object val = null;
            if (source.purposeSpecified)
            {
                val = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(string), source.purpose);
                if (val != null) target.Purpose = (string)val;
            }
            if (source.startTimeSpecified)
            {
                val = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(DateTime), source.startTime);
                if (val != null) target.StartTime = (DateTime)val;
            }
            if (source.endTimeSpecified)
            {
                val = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(DateTime), source.endTime);
                if (val != null) target.EndTime = (DateTime)val;
            }
            if (source.surveyor != null) target.Surveyor = source.surveyor;
            if (source.surveyorFirm != null) target.SuveyorFirm = source.surveyorFirm;
            if (source.surveyorReference != null) target.SurveyorReference = source.surveyorReference;
            if (source.surveyorRegistration != null) target.SurveyorRegistration = source.surveyorRegistration;
            if (source.surveyPurpose != null) target.SurveyPurpose = source.surveyPurpose;
            if (source.typeSpecified)
            {
                val = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(string), source.type);
                if (val != null) target.Type = (string)val;
            }
            if (source.@class != null) target.Class = source.@class;
            if (source.county != null) target.County = source.county;
            if (source.applyAtmosphericCorrectionSpecified) target.ApplyAtmosphericCorrection = source.applyAtmosphericCorrection;
            if (source.pressureSpecified) target.Pressure = source.pressure;
            if (source.temperatureSpecified) target.Temperature = source.temperature;
            if (source.applySeaLevelCorrectionSpecified) target.ApplySeaLevelCorrection = source.applySeaLevelCorrection;
            if (source.scaleFactorSpecified) target.ScaleFactor = source.scaleFactor;
            if (source.seaLevelCorrectionFactorSpecified) target.SeaLevelCorrectionFactor = source.seaLevelCorrectionFactor;
            if (source.combinedFactorSpecified) target.CombinedFactor = source.combinedFactor;
            if (source.jurisdiction != null) target.Jurisdiction = source.jurisdiction;
            if (source.submissionDateSpecified)
            {
                val = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(DateTime), source.submissionDate);
                if (val != null) target.SubmissionDate = (DateTime)val;
            }
            if (source.documentStatus != null) target.DocumentStatus = source.documentStatus;
            if (source.surveyFormat != null) target.SurveyFormat = source.surveyFormat;
            if (source.surveyStatus != null) target.SurveyStatus = source.surveyStatus;
            if (source.communityTitleSchemeNoSpecified) target.CommunityTitleSchemeNo = source.communityTitleSchemeNo;
            if (source.communityTitleSchemeName != null) target.CommunityTitleSchemeName = source.communityTitleSchemeName;
        }

        // Reverse direction: SurveyIo to LandXML12
        public static void UpdateFromTo(ImportExport.SurveyIo source, ImportExport.LandXML12.SurveyHeader target)
        {
            // Exports to a LandXML 1.2 header. It matches the 1.1 export except that HeadOfPower
            // is not written here; the SurveyIo-to-HeadOfPower overload writes it.
            if (!source.IsNull("Name")) target.name = source.Name;
            if (!source.IsNull("Description")) target.desc = source.Description;
            if (!source.IsNull("Purpose"))
            {
                object val = null;
                // The 1.2 purposeType lives in a different namespace from the 1.1 enum, so it is a
                // separate type even where its names match, and each schema version needs its own
                // conversion target and cast.
                val = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(Autodesk.Gis.Map.Survey.ImportExport.LandXML12.purposeType), source.Purpose);
                if (val != null)
                {
                    target.purpose = (Autodesk.Gis.Map.Survey.ImportExport.LandXML12.purposeType)val;
                    target.purposeSpecified = true;
                }
            }
            if (!source.IsNull("StartTime"))
            {
                object val = null;
                val = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(String), source.StartTime);
                if (val != null)
                {
                    target.startTime = (string)val;
                    target.startTimeSpecified = true;
                }
            }
            if (!source.IsNull("EndTime"))
            {
                object val = null;
                val = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(String), source.EndTime);
                if (val != null)
                {
                    target.endTime = (string)val;
                    target.endTimeSpecified = true;
                }
            }
            if (!source.IsNull("Surveyor")) target.surveyor = source.Surveyor;
            if (!source.IsNull("SuveyorFirm")) target.surveyorFirm = source.SuveyorFirm;
            if (!source.IsNull("SurveyorReference")) target.surveyorReference = source.SurveyorReference;
            if (!source.IsNull("SurveyorRegistration")) target.surveyorRegistration = source.SurveyorRegistration;
            if (!source.IsNull("SurveyPurpose")) target.surveyPurpose = source.SurveyPurpose;
            if (!source.IsNull("Type"))
            {
                object val = null;
                val = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(Autodesk.Gis.Map.Survey.ImportExport.LandXML12.surveyType), source.Type);
                if (val != null)
                {
                    target.type = (Autodesk.Gis.Map.Survey.ImportExport.LandXML12.surveyType)val;
                    target.typeSpecified = true;
                }
            }
            if (!source.IsNull("Class")) target.@class = source.Class;
            if (!source.IsNull("County")) target.county = source.County;
            if (!source.IsNull("ApplyAtmosphericCorrection"))
            {
                target.applyAtmosphericCorrection = source.ApplyAtmosphericCorrection;
                target.applyAtmosphericCorrectionSpecified = true;
            }
            if (!source.IsNull("Pressure"))
            {
                target.pressure = source.Pressure;
                target.pressureSpecified = true;
            }
            if (!source.IsNull("Temperature"))
            {
                target.temperature = source.Temperature;
                target.temperatureSpecified = true;
            }
            if (!source.IsNull("ApplySeaLevelCorrection"))
            {
                target.applySeaLevelCorrection = source.ApplySeaLevelCorrection;
                target.applySeaLevelCorrectionSpecified = true;
            }
            if (!source.IsNull("ScaleFactor"))
            {
                target.scaleFactor = source.ScaleFactor;
                target.scaleFactorSpecified = true;
            }
            if (!source.IsNull("SeaLevelCorrectionFactor"))
            {
                target.seaLevelCorrectionFactor = source.SeaLevelCorrectionFactor;
                target.seaLevelCorrectionFactorSpecified = true;
            }
            if (!source.IsNull("CombinedFactor"))
            {
                target.combinedFactor = source.CombinedFactor;
                target.combinedFactorSpecified = true;
            }
            if (!source.IsNull("Jurisdiction")) target.jurisdiction = source.Jurisdiction;
            if (!source.IsNull("SubmissionDate"))
            {
                // Uses the same date-only formatting as the 1.1 export, so any time of day in
                // SubmissionDate is dropped here too.
                target.submissionDate = XmlConvert.ToString(source.SubmissionDate, "yyyy-MM-dd");
                target.submissionDateSpecified = true;
            }
            if (!source.IsNull("DocumentStatus")) target.documentStatus = source.DocumentStatus;
            if (!source.IsNull("SurveyFormat")) target.surveyFormat = source.SurveyFormat;
            if (!source.IsNull("SurveyStatus")) target.surveyStatus = source.SurveyStatus;
            if (!source.IsNull("CommunityTitleSchemeNo"))
            {
                target.communityTitleSchemeNo = source.CommunityTitleSchemeNo;
                target.communityTitleSchemeNoSpecified = true;
            }
            if (!source.IsNull("CommunityTitleSchemeName")) target.communityTitleSchemeName = source.CommunityTitleSchemeName;
        }

        // 3. LandXML10 Corrections
        public static void UpdateFromTo(ImportExport.LandXML10.Corrections source, ImportExport.SurveyInstrumentDetailsIo target)
        {
            // Imports LandXML 1.0 instrument corrections. Each of the four fields is gated by its
            // Specified flag, so absent corrections leave the SurveyInstrumentDetailsIo values
            // unchanged.
            if (source.refractionCoefficientSpecified) target.RefractionCoefficient = source.refractionCoefficient;
            if (source.applyRefractionCoefficientSpecified) target.ApplyRefractionCoefficient = source.applyRefractionCoefficient;
            if (source.sphericitySpecified) target.Sphericity = source.sphericity;
            if (source.prismEccentricitySpecified) target.PrismEccentricity = source.prismEccentricity;
        }

        // Reverse direction: SurveyInstrumentDetailsIo to LandXML10.Corrections
        public static void UpdateFromTo(ImportExport.SurveyInstrumentDetailsIo source, ImportExport.LandXML10.Corrections target)
        {
            // Exports the four correction values. Each value that IsNull reports as set is written
            // together with its Specified flag, which the import overloads rely on to read it
            // back.
            if (!source.IsNull("RefractionCoefficient"))
            {
                target.refractionCoefficient = source.RefractionCoefficient;
                target.refractionCoefficientSpecified = true;
            }
            if (!source.IsNull("ApplyRefractionCoefficient"))
            {
                target.applyRefractionCoefficient = source.ApplyRefractionCoefficient;
                target.applyRefractionCoefficientSpecified = true;
            }
            if (!source.IsNull("Sphericity"))
            {
                target.sphericity = source.Sphericity;
                target.sphericitySpecified = true;
            }
            if (!source.IsNull("PrismEccentricity"))
            {
                target.prismEccentricity = source.PrismEccentricity;
                target.prismEccentricitySpecified = true;
            }
        }

        //  4. LandXML11 Corrections
        public static void UpdateFromTo(ImportExport.LandXML11.Corrections source, ImportExport.SurveyInstrumentDetailsIo target)
        {
            // The LandXML 1.1 import repeats the 1.0 rules field for field; the two versions
            // differ only in the schema type they accept.
            if (source.refractionCoefficientSpecified) target.RefractionCoefficient = source.refractionCoefficient;
            if (source.applyRefractionCoefficientSpecified) target.ApplyRefractionCoefficient = source.applyRefractionCoefficient;
            if (source.sphericitySpecified) target.Sphericity = source.sphericity;
            if (source.prismEccentricitySpecified) target.PrismEccentricity = source.prismEccentricity;
        }

        // Reverse direction: SurveyInstrumentDetailsIo to LandXML11.Corrections
        public static void UpdateFromTo(ImportExport.SurveyInstrumentDetailsIo source, ImportExport.LandXML11.Corrections target)
        {
            // The 1.1 export mirrors the 1.0 export and raises each Specified flag as the value is
            // written.
            if (!source.IsNull("RefractionCoefficient"))
            {
                target.refractionCoefficient = source.RefractionCoefficient;
                target.refractionCoefficientSpecified = true;
            }
            if (!source.IsNull("ApplyRefractionCoefficient"))
            {
                target.applyRefractionCoefficient = source.ApplyRefractionCoefficient;
                target.applyRefractionCoefficientSpecified = true;
            }
            if (!source.IsNull("Sphericity"))
            {
                target.sphericity = source.Sphericity;
                target.sphericitySpecified = true;
            }
            if (!source.IsNull("PrismEccentricity"))
            {
                target.prismEccentricity = source.PrismEccentricity;
                target.prismEccentricitySpecified = true;
            }
        }

        //  5. LandXML12 Corrections
        public static void UpdateFromTo(ImportExport.LandXML12.Corrections source, ImportExport.SurveyInstrumentDetailsIo target)
        {
            // The LandXML 1.2 import uses the same four Specified-gated copies as the 1.0 and 1.1
            // imports.
            if (source.refractionCoefficientSpecified) target.RefractionCoefficient = source.refractionCoefficient;
            if (source.applyRefractionCoefficientSpecified) target.ApplyRefractionCoefficient = source.applyRefractionCoefficient;
            if (source.sphericitySpecified) target.Sphericity = source.sphericity;
            if (source.prismEccentricitySpecified) target.PrismEccentricity = source.prismEccentricity;
        }

        // Reverse direction: SurveyInstrumentDetailsIo to LandXML12.Corrections
        public static void UpdateFromTo(ImportExport.SurveyInstrumentDetailsIo source, ImportExport.LandXML12.Corrections target)
        {
            // The 1.2 export writes each set correction with its Specified flag, as the earlier
            // versions do.
            if (!source.IsNull("RefractionCoefficient"))
            {
                target.refractionCoefficient = source.RefractionCoefficient;
                target.refractionCoefficientSpecified = true;
            }
            if (!source.IsNull("ApplyRefractionCoefficient"))
            {
                target.applyRefractionCoefficient = source.ApplyRefractionCoefficient;
                target.applyRefractionCoefficientSpecified = true;
            }
            if (!source.IsNull("Sphericity"))
            {
                target.sphericity = source.Sphericity;
                target.sphericitySpecified = true;
            }
            if (!source.IsNull("PrismEccentricity"))
            {
                target.prismEccentricity = source.PrismEccentricity;
                target.prismEccentricitySpecified = true;
            }
        }
        //  6. LandXML12 HeadOfPower
        public static void UpdateFromTo(ImportExport.LandXML12.HeadOfPower source, ImportExport.SurveyIo target)
        {
            // Fills SurveyIo.HeadOfPower from the name of a LandXML 1.2 HeadOfPower element, and a
            // null name keeps the current value. This is how 1.2 data reaches the property that
            // the 1.1 header import sets directly.
            if (source.name != null) target.HeadOfPower = source.name;
        }

        // Reverse direction: SurveyIo to LandXML12.HeadOfPower
        public static void UpdateFromTo(ImportExport.SurveyIo source, ImportExport.LandXML12.HeadOfPower target)
        {
            // Writes name only when HeadOfPower is set; otherwise the element's name is left as it
            // was.
            if (!source.IsNull("HeadOfPower")) target.name = source.HeadOfPower;
        }
        //  7. LandXML10 CgPoints
        public static void UpdateFromTo(ImportExport.LandXML10.CgPoints source, ImportExport.SurveyPointGroupIo target)
        {
            // Imports a LandXML 1.0 point group. Name, description and code are copied when
            // non-null; state and DTMAttribute are converted from their schema enums to strings
            // only when their Specified flags are true.
            if (source.name != null) target.Name = source.name;
            if (source.desc != null) target.Description = source.desc;
            object val = null;
            if (source.stateSpecified)
            {
                val = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(string), source.state);
                if (val != null) target.State = (string)val;
            }
            if (source.code != null) target.Code = source.code;
            // zoneNumber has no presence gate. It is held as text in the schema object, since the
            // reverse overload writes a string, and is converted to short on every call: text such
            // as "17" becomes 17. If the converter returns null, ZoneNumber keeps its previous
            // value.
            val = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(short), source.zoneNumber);
            if (val != null) target.ZoneNumber = (short)val;
            if (source.DTMAttributeSpecified)
            {
                val = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(string), source.DTMAttribute);
                if (val != null) target.DTMAttribute = (string)val;
            }
        }

        // Reverse direction: SurveyPointGroupIo to LandXML10.CgPoints
        public static void UpdateFromTo(ImportExport.SurveyPointGroupIo source, ImportExport.LandXML10.CgPoints target)
        {
            // Exports a point group to LandXML 1.0, using IsNull as the presence test for each
            // property.
            if (!source.IsNull("Name")) target.name = source.Name;
            if (!source.IsNull("Description")) target.desc = source.Description;
            if (!source.IsNull("State"))
            {
                object val = null;
                // State becomes the 1.0 stateType enum. Only a non-null conversion sets state and
                // stateSpecified, so a null result leaves the target's field and flag as they
                // were.
                val = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(Autodesk.Gis.Map.Survey.ImportExport.LandXML10.stateType), source.State);
                if (val != null)
                {
                    target.state = (Autodesk.Gis.Map.Survey.ImportExport.LandXML10.stateType)val;
                    target.stateSpecified = true;
                }
            }
            if (!source.IsNull("Code")) target.code = source.Code;
            if (!source.IsNull("ZoneNumber"))
            {
                object val = null;
                // ZoneNumber is turned back into text for the string field, so 17 is written as
                // "17". No Specified flag is raised because the field is a string.
                val = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(string), source.ZoneNumber);
                if (val != null) target.zoneNumber = (string)val;
            }
            if (!source.IsNull("DTMAttribute"))
            {
                object val = null;
                // DTMAttribute follows the same convert-then-flag rule as state, using the 1.0
                // DTMAttributeType enum.
                val = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(Autodesk.Gis.Map.Survey.ImportExport.LandXML10.DTMAttributeType), source.DTMAttribute);
                if (val != null)
                {
                    target.DTMAttribute = (Autodesk.Gis.Map.Survey.ImportExport.LandXML10.DTMAttributeType)val;
                    target.DTMAttributeSpecified = true;
                }
            }
        }
        //  8. LandXML11 CgPoints
        public static void UpdateFromTo(ImportExport.LandXML11.CgPoints source, ImportExport.SurveyPointGroupIo target)
        {
            // Imports a LandXML 1.1 point group. Its steps match the 1.0 import, including the
            // ungated zoneNumber conversion.
            if (source.name != null) target.Name = source.name;
            if (source.desc != null) target.Description = source.desc;
            object val = null;
            if (source.stateSpecified)
            {
                val = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(string), source.state);
                if (val != null) target.State = (string)val;
            }
            if (source.code != null) target.Code = source.code;
            // As in the 1.0 import, zoneNumber is converted to short on every call without a
            // presence check, and a null conversion result leaves ZoneNumber unchanged.
            val = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(short), source.zoneNumber);
            if (val != null) target.ZoneNumber = (short)val;
            // DTMAttribute is copied only when flagged present, and it is converted from the 1.1
            // enum to its string form.
            if (source.DTMAttributeSpecified)
            {
                val = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(string), source.DTMAttribute);
                if (val != null) target.DTMAttribute = (string)val;
            }
        }
    }
}
