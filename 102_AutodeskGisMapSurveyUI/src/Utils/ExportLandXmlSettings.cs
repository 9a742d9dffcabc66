/*
 * Holds the options for a LandXML export as SurveyProperty values meant for a property grid, where
 * attributes give each entry its order, localized category, description, editor or converter, and
 * choice list. Every property is a plain field-backed get and set except FileName, whose setter
 * forces the path to end in .xml. Defaults are version 1.2, meter for elevation and linear units,
 * and radians for angles. IsUnitsValid, hidden from the grid by Browsable(false), checks that all
 * three unit values are set.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.IO;
using System.Threading;
namespace Autodesk.Gis.Map.Survey.UI.Utils 
{ 
    [TypeConverter(typeof(PropertySorterConverter))]
	internal class ExportLandXmlSettings
	{
		/// <summary>
		/// Starts as an empty SurveyProperty, so the .xml normalisation only happens once a value
		/// is assigned through FileName.
		/// </summary>
		private SurveyProperty filePath = new SurveyProperty();
        /// <summary>
        /// The string argument is the starting value, which is also the first entry of the Version
        /// choice list.
        /// </summary>
        private SurveyProperty version = new SurveyProperty(false, "1.2");
        private SurveyProperty name = new SurveyProperty();
        private SurveyProperty description = new SurveyProperty();
        private SurveyProperty timeStamp = new SurveyProperty();
        private SurveyProperty landXmlId = new SurveyProperty();
        private SurveyProperty readOnly = new SurveyProperty();
        private SurveyProperty language = new SurveyProperty();
        private SurveyProperty state = new SurveyProperty();
        /// <summary>
        /// Each unit default also appears in that property's choice list.
        /// </summary>
        private SurveyProperty elevationUnit = new SurveyProperty(false, "meter");
        private SurveyProperty linearUnit = new SurveyProperty(false, "meter");
        private SurveyProperty angularUnit = new SurveyProperty(false, "radians");
        public ExportLandXmlSettings()
		{
		}

        /// <summary>
        /// Gets LandXML file name
        /// </summary>
        [PropertyOrder(0)]
        [Editor(typeof(SaveFileDialogEditor), typeof(UITypeEditor))]
        [TitleValue("LandXmlExportTitle")]
        [GlobalizedCategory("ExpFileLandXmlCat", 1)]
        [GlobalizedDescription("FileExpLandXmlDesc")]
        [KeyValue("LandXML")]
        public SurveyProperty FileName
        {
            get { return this.filePath; }
            set 
            {
                // A property whose IsNull is set is stored unchanged, skipping the extension
                // handling.
                if (!value.IsNull)
                {
                    string fName = value.Value.ToString();
                    // The extension test ignores case under the current culture, and a name ending
                    // in a backslash is left without .xml appended.
                    if (!fName.EndsWith("\\") && !fName.EndsWith(".xml", true, Thread.CurrentThread.CurrentCulture))
                    {
                        // For example, "survey" becomes "survey.xml" here.
                        fName = fName + ".xml";
                        value.Value = fName;
                    }
                    // ChangeExtension also rewrites an existing extension, so "site.XML" passes
                    // the check above and is stored as "site.xml".
                    value.Value = Path.ChangeExtension(fName, ".xml");
                }
                // The field keeps the caller's SurveyProperty object, whose Value was updated in
                // place above.
                this.filePath = value; 
            }
        }

        [PropertyOrder(1)]
        [GlobalizedCategory("ExpFileLandXmlCat", 1)]
        [GlobalizedDescription("VerExpLandXmlDesc")]
        [TypeConverter(typeof(EnumStringConverter))]
        [CollectionString("1.2, 1.1, 1.0", false)]
        public SurveyProperty Version
        {
            get { return version; }
            set { version = value; }
        }

        /// <summary>
        /// Name, Description and Language take free text through StringDataConverter, while the
        /// other project entries use an editor, integer, boolean or choice converter.
        /// </summary>
        [PropertyOrder(2)]
        [GlobalizedCategory("SurveyProjectCat", 2)]
        [GlobalizedDescription("SurveyProjectNameDesc")]
        [TypeConverter(typeof(StringDataConverter))]
        public SurveyProperty Name
        {
            get { return name; }
            set { name = value; }
        }

        [PropertyOrder(3)]
        [GlobalizedCategory("SurveyProjectCat", 2)]
        [GlobalizedDescription("SurveyProjectDescriptionDesc")]
        [TypeConverter(typeof(StringDataConverter))]
        public SurveyProperty Description
        {
            get { return description; }
            set { description = value; }
        }

        /// <summary>
        /// DateTimeEditor supplies the grid editor for this value.
        /// </summary>
        [PropertyOrder(4)]
        [GlobalizedCategory("SurveyProjectCat", 2)]
        [GlobalizedDescription("SurveyProjectTimeStampDesc")]
        [Editor(typeof(DateTimeEditor), typeof(UITypeEditor))]
        public SurveyProperty TimeStamp
        {
            get { return timeStamp; }
            set { timeStamp = value; }
        }


        /// <summary>
        /// IntDataConverter converts the text typed into the grid for this identifier.
        /// </summary>
        [PropertyOrder(5)]
        [GlobalizedCategory("SurveyProjectCat", 2)]
        [GlobalizedDescription("SurveyProjectLandXmlIdDesc")]
        [TypeConverter(typeof(IntDataConverter))]
        public SurveyProperty LandXmlId
        {
            get { return landXmlId; }
            set { landXmlId = value; }
        }

        [PropertyOrder(6)]
        [GlobalizedCategory("SurveyProjectCat", 2)]
        [GlobalizedDescription("SurveyProjectReadOnlyDesc")]
        [TypeConverter(typeof(BooleanDataConverter))]
        public SurveyProperty ReadOnly
        {
            get { return readOnly; }
            set { readOnly = value; }
        }

        [PropertyOrder(7)]
        [GlobalizedCategory("SurveyProjectCat", 2)]
        [GlobalizedDescription("SurveyProjectLanguageDesc")]
        [TypeConverter(typeof(StringDataConverter))]
        public SurveyProperty Language
        {
            get { return language; }
            set { language = value; }
        }

        /// <summary>
        /// The state entry has a four-value choice list, and unlike the other lists its
        /// CollectionString has no second argument.
        /// </summary>
        [PropertyOrder(8)]
        [GlobalizedCategory("SurveyProjectCat", 2)]
        [GlobalizedDescription("SurveyProjectStateDesc")]
        [TypeConverter(typeof(EnumStringConverter))]
        [CollectionString("abandoned, destroyed, existing, proposed")]
        public SurveyProperty State
        {
            get { return state; }
            set { state = value; }
        }

        [PropertyOrder(9)]
        [GlobalizedCategory("SurveyUnitsCat", 3)]
        [GlobalizedDescription("SurveyUnitsElevationUnitDesc")]
        [TypeConverter(typeof(EnumStringConverter))]
        [CollectionString("meter, kilometer, feet, miles", false)]
        public SurveyProperty ElevationUnit
        {
            get { return elevationUnit; }
            set { elevationUnit = value; }
        }

        [PropertyOrder(10)]
        [GlobalizedCategory("SurveyUnitsCat", 3)]
        [GlobalizedDescription("SurveyUnitsLinearUnitDesc")]
        [TypeConverter(typeof(EnumStringConverter))]
        [CollectionString("foot, USSurveyFoot, inch, mile, millimeter, centimeter, meter, kilometer", false)]
        public SurveyProperty LinearUnit
        {
            get { return linearUnit; }
            set { linearUnit = value; }
        }

        [PropertyOrder(2)]
        [GlobalizedCategory("SurveyUnitsCat", 3)]
        [GlobalizedDescription("SurveyUnitsAngularUnitDesc")]
        [TypeConverter(typeof(EnumStringConverter))]
        [CollectionString("radians, grads, \"decimal degrees\", \"decimal dd.mm.ss\"", false)]
        public SurveyProperty AngularUnit
        {
            get { return angularUnit; }
            set { angularUnit = value; }
        }

        [Browsable(false)]
        public bool IsUnitsValid
        {
            // Only the three unit fields are checked; a setter can replace any of them with a
            // null-valued property, which makes this false.
            get { return !(elevationUnit.IsNull || linearUnit.IsNull || angularUnit.IsNull); }
        }
    }
}
