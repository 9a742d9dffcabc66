/*
 * Adapts survey equipment and field-note objects so they can be shown and edited in a property
 * grid. Each of the four classes keeps a wrapped object, returns it through the SurveyObject
 * override, and reports a localized resource string from ToString. Every SurveyProperty member
 * reads and writes through the base class's string-keyed indexer. Attributes on each member supply
 * its order, localized category and description, editability, and the converter or editor the grid
 * uses. The identifying member of each class (OriginalId, or Note for field notes) passes each new
 * value to CheckKeyValue before storing it.
 */
using System.Text;
using System.ComponentModel;
using Autodesk.Gis.Map.Survey;

namespace Autodesk.Gis.Map.Survey.UI.Utils
{
    /// <summary>
    /// Exposes a GPS antenna's identification and position values. PropertyOrder numbers 0 to 3
    /// appear only on the four identification members, and the five position and height members
    /// carry none.
    /// </summary>
    [TypeConverter(typeof(PropertySorterConverter))]
    public class SurveyGPSAntennaDetailsExp : SurveyBaseExp
    {
        /// <summary>
        /// The wrapped object, assigned once in the constructor and handed back unchanged by
        /// SurveyObject. Nothing in this class reads its contents.
        /// </summary>
        private object objToExp;

        /// <summary>
        /// Stores the given reference as it is. No particular type is required, and the argument is
        /// not inspected.
        /// </summary>
        public SurveyGPSAntennaDetailsExp(object obj)
        {
            objToExp = obj;
        }

        #region Overrides
        /// <summary>
        /// Returns the same reference that was passed to the constructor.
        /// </summary>
        public override object SurveyObject
        {
            get { return objToExp; }
        }

        /// <summary>
        /// Builds the display text by looking up a resource key, so the text shown for this object
        /// comes from the resources and not from the class name.
        /// </summary>
        public override string ToString()
        {
            string name = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("SurveyGPSAntennaDetailsName");
            return name;
        }
        #endregion

        /// <summary>
        /// OriginalId is first in the order and is the only member of this class whose setter runs
        /// an extra step before storing.
        /// </summary>
        [PropertyOrder(0)]
        [GlobalizedCategoryAttribute("SurveyGPSAntennaDetailsCat")]
        [GlobalizedDescriptionAttribute("SurveyGPSAntennaDetailsOriginalIdDesc")]
        [ReadOnly(false)]
        [TypeConverter(typeof(StringDataConverter))]
        public SurveyProperty OriginalId
        {
            get { return this["OriginalId"]; }
            set
            {
                // CheckKeyValue runs before the store. If it throws, the indexer is never written
                // and the earlier OriginalId value is kept.
                CheckKeyValue(value);
                this["OriginalId"] = value;
            }
        }

        /// <summary>
        /// Model, Manufacturer and SerialNumber pass values straight through. The getter and setter
        /// must use the same key literal, or reads and writes would go to different entries.
        /// </summary>
        [PropertyOrder(1)]
        [GlobalizedCategoryAttribute("SurveyGPSAntennaDetailsCat")]
        [GlobalizedDescriptionAttribute("SurveyGPSAntennaDetailsModelDesc")]
        [ReadOnly(false)]
        [TypeConverter(typeof(StringDataConverter))]
        public SurveyProperty Model
        {
            get { return this["Model"]; }
            set { this["Model"] = value; }
        }

        [PropertyOrder(2)]
        [GlobalizedCategoryAttribute("SurveyGPSAntennaDetailsCat")]
        [GlobalizedDescriptionAttribute("SurveyGPSAntennaDetailsManufacturerDesc")]
        [ReadOnly(false)]
        [TypeConverter(typeof(StringDataConverter))]
        public SurveyProperty Manufacturer
        {
            get { return this["Manufacturer"]; }
            set { this["Manufacturer"] = value; }
        }

        [PropertyOrder(3)]
        [GlobalizedCategoryAttribute("SurveyGPSAntennaDetailsCat")]
        [GlobalizedDescriptionAttribute("SurveyGPSAntennaDetailsSerialNumberDesc")]
        [ReadOnly(false)]
        [TypeConverter(typeof(StringDataConverter))]
        public SurveyProperty SerialNumber
        {
            get { return this["SerialNumber"]; }
            set { this["SerialNumber"] = value; }
        }

        /// <summary>
        /// The position and height members use DoubleDataConverter for grid text and have no
        /// PropertyOrder. Unlike the identification members, their category attribute is given a
        /// second argument of 0.
        /// </summary>
        [GlobalizedCategoryAttribute("SurveyGPSAntennaDetailsCat", 0)]
        [GlobalizedDescriptionAttribute("SurveyGPSAntennaDetailsLongitudeDesc")]
        [ReadOnly(false)]
        [TypeConverter(typeof(DoubleDataConverter))]
        public SurveyProperty Longitude
        {
            get { return this["Longitude"]; }
            set { this["Longitude"] = value; }
        }

        [GlobalizedCategoryAttribute("SurveyGPSAntennaDetailsCat", 0)]
        [GlobalizedDescriptionAttribute("SurveyGPSAntennaDetailsLatitudeDesc")]
        [ReadOnly(false)]
        [TypeConverter(typeof(DoubleDataConverter))]
        public SurveyProperty Latitude
        {
            get { return this["Latitude"]; }
            set { this["Latitude"] = value; }
        }

        [GlobalizedCategoryAttribute("SurveyGPSAntennaDetailsCat", 0)]
        [GlobalizedDescriptionAttribute("SurveyGPSAntennaDetailsAltitudeDesc")]
        [ReadOnly(false)]
        [TypeConverter(typeof(DoubleDataConverter))]
        public SurveyProperty Altitude
        {
            get { return this["Altitude"]; }
            set { this["Altitude"] = value; }
        }

        /// <summary>
        /// The property name, the indexer key and the description resource key all share one
        /// spelling. Keep them identical when editing, so the member stays tied to its stored value
        /// and its text.
        /// </summary>
        [GlobalizedCategoryAttribute("SurveyGPSAntennaDetailsCat", 0)]
        [GlobalizedDescriptionAttribute("SurveyGPSAntennaDetailsEllipsiodalHeightDesc")]
        [ReadOnly(false)]
        [TypeConverter(typeof(DoubleDataConverter))]
        public SurveyProperty EllipsiodalHeight
        {
            get { return this["EllipsiodalHeight"]; }
            set { this["EllipsiodalHeight"] = value; }
        }

        /// <summary>
        /// Last member of the antenna class. Like the other heights, it reads and writes a
        /// double-converted value under its own key.
        /// </summary>
        [GlobalizedCategoryAttribute("SurveyGPSAntennaDetailsCat", 0)]
        [GlobalizedDescriptionAttribute("SurveyGPSAntennaDetailsOrthometricHeightDesc")]
        [ReadOnly(false)]
        [TypeConverter(typeof(DoubleDataConverter))]
        public SurveyProperty OrthometricHeight
        {
            get { return this["OrthometricHeight"]; }
            set { this["OrthometricHeight"] = value; }
        }
    }

    /// <summary>
    /// Follows the antenna class's pattern but has only the four identification members, ordered 0
    /// to 3, with no position or height data.
    /// </summary>
    [TypeConverter(typeof(PropertySorterConverter))]
    public class SurveyGPSReceiverDetailsExp : SurveyBaseExp
    {
        /// <summary>
        /// Wrapped receiver object, returned unchanged by SurveyObject.
        /// </summary>
        private object objToExp;

        /// <summary>
        /// Keeps the reference exactly as given. The class never inspects it.
        /// </summary>
        public SurveyGPSReceiverDetailsExp(object obj)
        {
            objToExp = obj;
        }

        #region Overrides
        /// <summary>
        /// Gives back the constructor argument.
        /// </summary>
        public override object SurveyObject
        {
            get { return objToExp; }
        }

        /// <summary>
        /// The label comes from the resource key for receiver details, not from the type name.
        /// </summary>
        public override string ToString()
        {
            string name = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("SurveyGPSReceiverDetailsName");
            return name;
        }
        #endregion

        /// <summary>
        /// The receiver's OriginalId is the only member here that goes through CheckKeyValue on
        /// assignment.
        /// </summary>
        [PropertyOrder(0)]
        [GlobalizedCategoryAttribute("SurveyGPSReceiverDetailsCat")]
        [GlobalizedDescriptionAttribute("SurveyGPSReceiverDetailsOriginalIdDesc")]
        [ReadOnly(false)]
        [TypeConverter(typeof(StringDataConverter))]
        public SurveyProperty OriginalId
        {
            get { return this["OriginalId"]; }
            set
            {
                // The check comes before the write. If CheckKeyValue throws, the stored OriginalId
                // stays as it was.
                CheckKeyValue(value);
                this["OriginalId"] = value;
            }
        }

        [PropertyOrder(1)]
        [GlobalizedCategoryAttribute("SurveyGPSReceiverDetailsCat")]
        [GlobalizedDescriptionAttribute("SurveyGPSReceiverDetailsModelDesc")]
        [ReadOnly(false)]
        [TypeConverter(typeof(StringDataConverter))]
        public SurveyProperty Model
        {
            get { return this["Model"]; }
            set { this["Model"] = value; }
        }

        [PropertyOrder(2)]
        [GlobalizedCategoryAttribute("SurveyGPSReceiverDetailsCat")]
        [GlobalizedDescriptionAttribute("SurveyGPSReceiverDetailsManufacturerDesc")]
        [ReadOnly(false)]
        [TypeConverter(typeof(StringDataConverter))]
        public SurveyProperty Manufacturer
        {
            get { return this["Manufacturer"]; }
            set { this["Manufacturer"] = value; }
        }

        [PropertyOrder(3)]
        [GlobalizedCategoryAttribute("SurveyGPSReceiverDetailsCat")]
        [GlobalizedDescriptionAttribute("SurveyGPSReceiverDetailsSerialNumberDesc")]
        [ReadOnly(false)]
        [TypeConverter(typeof(StringDataConverter))]
        public SurveyProperty SerialNumber
        {
            get { return this["SerialNumber"]; }
            set { this["SerialNumber"] = value; }
        }
    }

    /// <summary>
    /// SurveyInstrumentDetailsExp(s) helper class  
    /// </summary>
    [TypeConverter(typeof(PropertySorterConverter))]
    public class SurveyInstrumentDetailsExp : SurveyBaseExp
    {
        /// <summary>
        /// Wrapped instrument object, set only by the constructor.
        /// </summary>
        private object objToExp;

        /// <summary>
        /// Accepts any object reference and stores it without inspection.
        /// </summary>
        public SurveyInstrumentDetailsExp(object obj)
        {
            objToExp = obj;
        }

        #region Overrides

        /// <summary>
        /// Returns the constructor argument.
        /// </summary>
        public override object SurveyObject
        {
            get { return objToExp; }            
        }

        /// <summary>
        /// Display text is the localized instrument-details name from resources.
        /// </summary>
        public override string ToString()
        {
            string name = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("SurveyInstrumentDetailsName");
            return name;
        }
        #endregion

        /// <summary>
        /// The identification block is ordered 0 to 3, and OriginalId is the only one validated on
        /// set.
        /// </summary>
        [PropertyOrder(0)]
        [GlobalizedCategoryAttribute("SurveyInstrumentDetailsCat")]
        [GlobalizedDescriptionAttribute("SurveyInstrumentDetailsOriginalIdDesc")]
        [ReadOnly(false)]
        [TypeConverter(typeof(StringDataConverter))]
        public SurveyProperty OriginalId
        {
            get { return this["OriginalId"]; }
            set 
            {
                // Validation comes before assignment, so a failing check leaves the previous
                // OriginalId in place.
                CheckKeyValue(value);
                this["OriginalId"] = value; 
            }
        }

        /// <summary>
        /// Model, Manufacturer and SerialNumber use StringDataConverter and pass values to the
        /// indexer without checks.
        /// </summary>
        [PropertyOrder(1)]
        [GlobalizedCategoryAttribute("SurveyInstrumentDetailsCat")]
        [GlobalizedDescriptionAttribute("SurveyInstrumentDetailsModelDesc")]
        [ReadOnly(false)]
        [TypeConverter(typeof(StringDataConverter))]
        public SurveyProperty Model
        {
            get { return this["Model"]; }
            set { this["Model"] = value; }
        }

        [PropertyOrder(2)]
        [GlobalizedCategoryAttribute("SurveyInstrumentDetailsCat")]
        [GlobalizedDescriptionAttribute("SurveyInstrumentDetailsManufacturerDesc")]
        [ReadOnly(false)]
        [TypeConverter(typeof(StringDataConverter))]
        public SurveyProperty Manufacturer
        {
            get { return this["Manufacturer"]; }
            set { this["Manufacturer"] = value; }
        }

        [PropertyOrder(3)]
        [GlobalizedCategoryAttribute("SurveyInstrumentDetailsCat")]
        [GlobalizedDescriptionAttribute("SurveyInstrumentDetailsSerialNumberDesc")]
        [ReadOnly(false)]
        [TypeConverter(typeof(StringDataConverter))]
        public SurveyProperty SerialNumber
        {
            get { return this["SerialNumber"]; }
            set { this["SerialNumber"] = value; }
        }

        /// <summary>
        /// The measurement members from here on have no PropertyOrder and use DoubleDataConverter.
        /// Their category attribute passes 0 as a second argument, as in the antenna class.
        /// </summary>
        [GlobalizedCategoryAttribute("SurveyInstrumentDetailsCat", 0)]
        [GlobalizedDescriptionAttribute("SurveyInstrumentDetailsHorizontalAnglePrecisionDesc")]
        [ReadOnly(false)]
        [TypeConverter(typeof(DoubleDataConverter))]
        public SurveyProperty HorizontalAnglePrecision
        {
            get { return this["HorizontalAnglePrecision"]; }
            set { this["HorizontalAnglePrecision"] = value; }
        }

        [GlobalizedCategoryAttribute("SurveyInstrumentDetailsCat", 0)]
        [GlobalizedDescriptionAttribute("SurveyInstrumentDetailsZenithAnglePrecisionDesc")]
        [ReadOnly(false)]
        [TypeConverter(typeof(DoubleDataConverter))]
        public SurveyProperty ZenithAnglePrecision
        {
            get { return this["ZenithAnglePrecision"]; }
            set { this["ZenithAnglePrecision"] = value; }
        }

        /// <summary>
        /// RefractiveIndex and RefractionCoefficient are separate members with separate keys. A
        /// value written to one is not seen through the other.
        /// </summary>
        [GlobalizedCategoryAttribute("SurveyInstrumentDetailsCat", 0)]
        [GlobalizedDescriptionAttribute("SurveyInstrumentDetailsRefractiveIndexDesc")]
        [ReadOnly(false)]
        [TypeConverter(typeof(DoubleDataConverter))]
        public SurveyProperty RefractiveIndex
        {
            get { return this["RefractiveIndex"]; }
            set { this["RefractiveIndex"] = value; }
        }

        [GlobalizedCategoryAttribute("SurveyInstrumentDetailsCat", 0)]
        [GlobalizedDescriptionAttribute("SurveyInstrumentDetailsStadiaFactorDesc")]
        [ReadOnly(false)]
        [TypeConverter(typeof(DoubleDataConverter))]
        public SurveyProperty StadiaFactor
        {
            get { return this["StadiaFactor"]; }
            set { this["StadiaFactor"] = value; }
        }

        [GlobalizedCategoryAttribute("SurveyInstrumentDetailsCat", 0)]
        [GlobalizedDescriptionAttribute("SurveyInstrumentDetailsHorizontalCollimationDesc")]
        [ReadOnly(false)]
        [TypeConverter(typeof(DoubleDataConverter))]
        public SurveyProperty HorizontalCollimation
        {
            get { return this["HorizontalCollimation"]; }
            set { this["HorizontalCollimation"] = value; }
        }

        [GlobalizedCategoryAttribute("SurveyInstrumentDetailsCat", 0)]
        [GlobalizedDescriptionAttribute("SurveyInstrumentDetailsVerticalCollimationDesc")]
        [ReadOnly(false)]
        [TypeConverter(typeof(DoubleDataConverter))]
        public SurveyProperty VerticalCollimation
        {
            get { return this["VerticalCollimation"]; }
            set { this["VerticalCollimation"] = value; }
        }

        [GlobalizedCategoryAttribute("SurveyInstrumentDetailsCat", 0)]
        [GlobalizedDescriptionAttribute("SurveyInstrumentDetailsEdmVerticalOffsetDesc")]
        [ReadOnly(false)]
        [TypeConverter(typeof(DoubleDataConverter))]
        public SurveyProperty EdmVerticalOffset
        {
            get { return this["EdmVerticalOffset"]; }
            set { this["EdmVerticalOffset"] = value; }
        }

        /// <summary>
        /// EdmAccuracyPPM and EdmAccuracyConstant are stored under distinct keys. The grid converts
        /// each one through DoubleDataConverter on its own.
        /// </summary>
        [GlobalizedCategoryAttribute("SurveyInstrumentDetailsCat", 0)]
        [GlobalizedDescriptionAttribute("SurveyInstrumentDetailsEdmAccuracyPPMDesc")]
        [ReadOnly(false)]
        [TypeConverter(typeof(DoubleDataConverter))]
        public SurveyProperty EdmAccuracyPPM
        {
            get { return this["EdmAccuracyPPM"]; }
            set { this["EdmAccuracyPPM"] = value; }
        }

        [GlobalizedCategoryAttribute("SurveyInstrumentDetailsCat", 0)]
        [GlobalizedDescriptionAttribute("SurveyInstrumentDetailsEdmAccuracyConstantDesc")]
        [ReadOnly(false)]
        [TypeConverter(typeof(DoubleDataConverter))]
        public SurveyProperty EdmAccuracyConstant
        {
            get { return this["EdmAccuracyConstant"]; }
            set { this["EdmAccuracyConstant"] = value; }
        }

        [GlobalizedCategoryAttribute("SurveyInstrumentDetailsCat", 0)]
        [GlobalizedDescriptionAttribute("SurveyInstrumentDetailsCarrierWavelengthDesc")]
        [ReadOnly(false)]
        [TypeConverter(typeof(DoubleDataConverter))]
        public SurveyProperty CarrierWavelength
        {
            get { return this["CarrierWavelength"]; }
            set { this["CarrierWavelength"] = value; }
        }

        [GlobalizedCategoryAttribute("SurveyInstrumentDetailsCat", 0)]
        [GlobalizedDescriptionAttribute("SurveyInstrumentDetailsRefractionCoefficientDesc")]
        [ReadOnly(false)]
        [TypeConverter(typeof(DoubleDataConverter))]
        public SurveyProperty RefractionCoefficient
        {
            get { return this["RefractionCoefficient"]; }
            set { this["RefractionCoefficient"] = value; }
        }

        /// <summary>
        /// ApplyRefractionCoefficient is the only member in this file that uses
        /// BooleanDataConverter. It is stored under its own key, separate from the
        /// RefractionCoefficient value.
        /// </summary>
        [GlobalizedCategoryAttribute("SurveyInstrumentDetailsCat", 0)]
        [GlobalizedDescriptionAttribute("SurveyInstrumentDetailsApplyRefractionCoefficientDesc")]
        [ReadOnly(false)]
        [TypeConverter(typeof(BooleanDataConverter))]
        public SurveyProperty ApplyRefractionCoefficient
        {
            get { return this["ApplyRefractionCoefficient"]; }
            set { this["ApplyRefractionCoefficient"] = value; }
        }
        /// <summary>
        /// Sphericity follows the same double-converted, unordered pattern as the other measurement
        /// members.
        /// </summary>
        [GlobalizedCategoryAttribute("SurveyInstrumentDetailsCat", 0)]
        [GlobalizedDescriptionAttribute("SurveyInstrumentDetailsSphericityDesc")]
        [ReadOnly(false)]
        [TypeConverter(typeof(DoubleDataConverter))]
        public SurveyProperty Sphericity
        {
            get { return this["Sphericity"]; }
            set { this["Sphericity"] = value; }
        }

        /// <summary>
        /// Last instrument member. Adding another member here means choosing a new key, a
        /// description resource and a converter, following the members above.
        /// </summary>
        [GlobalizedCategoryAttribute("SurveyInstrumentDetailsCat", 0)]
        [GlobalizedDescriptionAttribute("SurveyInstrumentDetailsPrismEccentricityDesc")]
        [ReadOnly(false)]
        [TypeConverter(typeof(DoubleDataConverter))]
        public SurveyProperty PrismEccentricity
        {
            get { return this["PrismEccentricity"]; }
            set { this["PrismEccentricity"] = value; }
        }
    }

    /// <summary>
    /// Wraps a field note and exposes a single member, Note. The class-level converter is the same
    /// one the equipment classes use.
    /// </summary>
    [TypeConverter(typeof(PropertySorterConverter))]
    public class SurveyFieldNoteExp : SurveyBaseExp
    {
        /// <summary>
        /// Wrapped field-note object, returned unchanged by SurveyObject.
        /// </summary>
        private object objToExp;

        /// <summary>
        /// Stores the reference without inspecting it.
        /// </summary>
        public SurveyFieldNoteExp(object obj)
        {
            objToExp = obj;
        }

        #region Overrides
        /// <summary>
        /// Returns the reference passed to the constructor.
        /// </summary>
        public override object SurveyObject
        {
            get{return objToExp;}
        }

        /// <summary>
        /// Display text is the localized field-note name from resources.
        /// </summary>
        public override string ToString()
        {
            string name = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("SurveyFieldNoteName");
            return name;
        }
        #endregion

        /// <summary>
        /// Note has no TypeConverter. Instead it names StringCollectionEditor as its UITypeEditor,
        /// which the property grid uses when the value is edited.
        /// </summary>
        [PropertyOrder(0)]
        [GlobalizedCategoryAttribute("SurveyFieldNoteCat")]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteNoteDesc")]
        [ReadOnly(false)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note
        {
            get { return this["Note"]; }
            set
            {
                // CheckKeyValue runs before the indexer write. If it throws, the stored Note is
                // left unchanged, just as OriginalId is in the equipment classes.
                CheckKeyValue(value);
                this["Note"] = value;
            }
        }
        
    }
}
