/*
 * Wraps a survey instrument record, held as an untyped object, so import and export code can read
 * and write its settings by type. The constructor keeps the object only if it is a
 * SurveyInstrumentDetails and otherwise throws a localized exception, which lets every member
 * dereference it without checks. Getters pass values straight through. Setters and SetNull run the
 * base class's read-only check before forwarding, so a failing check leaves the record unchanged.
 * Nothing here converts or validates numbers: angle precisions, collimations, EDM offsets and
 * coefficients reach the record exactly as supplied.
 */
using System;
using Autodesk.Gis.Map.Survey.Resources;

namespace Autodesk.Gis.Map.Survey.ImportExport
{
    /// <summary>
    /// SurveyInstrumentDetailsIo
    /// </summary>
    public sealed class SurveyInstrumentDetailsIo : SurveyIoObject
    {
        /// <summary>
        /// The wrapped instrument, set once by a constructor; no member reassigns it.
        /// </summary>
        private SurveyInstrumentDetails objBaseIo = null;
        /// <summary>
        /// SurveyInstrumentDetailsIo constructor
        /// </summary>
        public SurveyInstrumentDetailsIo(object baseObject) : base(SurveyObjectType.Instrument)
        {
            // The as cast turns a null argument and a wrong type into the same null, so both end
            // in the exception below.
            objBaseIo = baseObject as SurveyInstrumentDetails;
            if (objBaseIo == null)
            {
                throw new System.Exception(LocalizedStrings.GetString("dlInvalidBaseObject"));
            }
        }
        /// <summary>
        /// SurveyInstrumentDetailsIo
        /// </summary>
        public SurveyInstrumentDetailsIo(object baseObject, bool readOnly) : base(SurveyObjectType.Instrument, readOnly)
        {
            // Same check as in the other constructor; only the read-only flag passed to the base
            // differs.
            objBaseIo = baseObject as SurveyInstrumentDetails;
            if (objBaseIo == null)
            {
                throw new System.Exception(LocalizedStrings.GetString("dlInvalidBaseObject"));
            }
        }
        /// <summary>
        /// SurveyObject
        /// </summary>
        protected override object SurveyObject
        {
            get
            {
                return objBaseIo;
            }

        }
        /// <summary>
        /// Save
        /// </summary>
        protected override void Save()
        {
            // All state lives in the wrapped record, so saving is simply delegated to it.
            objBaseIo.Save();
        }
        /// <summary>
        /// IsNull
        /// </summary>
        public override bool IsNull(string propertyName)
        {
            // Property names are passed through unchanged; the wrapped record decides which names
            // it accepts.
            return objBaseIo.IsNull(propertyName);
        }
        /// <summary>
        /// SetNull
        /// </summary>
        public override void SetNull(string propertyName)
        {
            // Must stay before the forward call: if the check throws, the named property is not
            // cleared.
            CheckReadOnly();
            objBaseIo.SetNull(propertyName);
        }
        /// <summary>
        /// ZenithAnglePrecision
        /// </summary>
        public double ZenithAnglePrecision
        {
            get
            {
                return objBaseIo.ZenithAnglePrecision;
            }
            // Every setter follows this order, check and then write, and writes immediately rather
            // than waiting for Save.
            set
            {
                CheckReadOnly();
                objBaseIo.ZenithAnglePrecision = value;
            }
        }
        /// <summary>
        /// VerticalCollimation
        /// </summary>
        public double VerticalCollimation
        {
            get
            {
                return objBaseIo.VerticalCollimation;
            }
            set
            {
                CheckReadOnly();
                objBaseIo.VerticalCollimation = value;
            }
        }
        /// <summary>
        /// StadiaFactor
        /// </summary>
        public double StadiaFactor
        {
            get
            {
                return objBaseIo.StadiaFactor;
            }
            set
            {
                CheckReadOnly();
                objBaseIo.StadiaFactor = value;
            }
        }
        /// <summary>
        /// OriginalId
        /// </summary>
        public string OriginalId
        {
            get
            {
                return objBaseIo.OriginalId;
            }
            // Identifier strings, including null, pass through unchanged.
            set
            {
                CheckReadOnly();
                objBaseIo.OriginalId = value;
            }
        }
        /// <summary>
        /// SerialNumber
        /// </summary>
        public string SerialNumber
        {
            get
            {
                return objBaseIo.SerialNumber;
            }
            set
            {
                CheckReadOnly();
                objBaseIo.SerialNumber = value;
            }
        }
        /// <summary>
        /// RefractiveIndex
        /// </summary>
        public double RefractiveIndex
        {
            get
            {
                return objBaseIo.RefractiveIndex;
            }
            // No range check on the index; a zero or negative value is forwarded like any other.
            set
            {
                CheckReadOnly();
                objBaseIo.RefractiveIndex = value;
            }
        }
        /// <summary>
        /// Model
        /// </summary>
        public string Model
        {
            get
            {
                return objBaseIo.Model;
            }
            set
            {
                CheckReadOnly();
                objBaseIo.Model = value;
            }
        }
        /// <summary>
        /// Manufacturer
        /// </summary>
        public string Manufacturer
        {
            get
            {
                return objBaseIo.Manufacturer;
            }
            set
            {
                CheckReadOnly();
                objBaseIo.Manufacturer = value;
            }
        }
        /// <summary>
        /// HorizontalCollimation
        /// </summary>
        public double HorizontalCollimation
        {
            get
            {
                return objBaseIo.HorizontalCollimation;
            }
            set
            {
                CheckReadOnly();
                objBaseIo.HorizontalCollimation = value;
            }
        }
        /// <summary>
        /// HorizontalAnglePrecision
        /// </summary>
        public double HorizontalAnglePrecision
        {
            get
            {
                return objBaseIo.HorizontalAnglePrecision;
            }
            set
            {
                CheckReadOnly();
                objBaseIo.HorizontalAnglePrecision = value;
            }
        }
        /// <summary>
        /// EdmVerticalOffset
        /// </summary>
        public double EdmVerticalOffset
        {
            get
            {
                return objBaseIo.EdmVerticalOffset;
            }
            set
            {
                CheckReadOnly();
                objBaseIo.EdmVerticalOffset = value;
            }
        }
        /// <summary>
        /// EdmAccuracyPPM
        /// </summary>
        public double EdmAccuracyPPM
        {
            get
            {
                return objBaseIo.EdmAccuracyPPM;
            }
            // EdmAccuracyPPM and EdmAccuracyConstant are separate doubles; this wrapper does not
            // combine them into one accuracy figure.
            set
            {
                CheckReadOnly();
                objBaseIo.EdmAccuracyPPM = value;
            }
        }
        /// <summary>
        /// EdmAccuracyConstant
        /// </summary>
        public double EdmAccuracyConstant
        {
            get
            {
                return objBaseIo.EdmAccuracyConstant;
            }
            set
            {
                CheckReadOnly();
                objBaseIo.EdmAccuracyConstant = value;
            }
        }
        /// <summary>
        /// CarrierWavelength
        /// </summary>
        public double CarrierWavelength
        {
            get
            {
                return objBaseIo.CarrierWavelength;
            }
            set
            {
                CheckReadOnly();
                objBaseIo.CarrierWavelength = value;
            }
        }
        /// <summary>
        /// RefractionCoefficient
        /// </summary>
        public double RefractionCoefficient
        {
            get
            {
                return objBaseIo.RefractionCoefficient;
            }
            // Setting the coefficient does not touch ApplyRefractionCoefficient; this wrapper
            // writes the two independently.
            set
            {
                CheckReadOnly();
                objBaseIo.RefractionCoefficient = value;
            }
        }
        /// <summary>
        /// ApplyRefractionCoefficient
        /// </summary>
        public bool ApplyRefractionCoefficient
        {
            get
            {
                return objBaseIo.ApplyRefractionCoefficient;
            }
            // A plain bool flag written straight through; this wrapper never reads it itself.
            set
            {
                CheckReadOnly();
                objBaseIo.ApplyRefractionCoefficient = value;
            }
        }
        /// <summary>
        /// Sphericity
        /// </summary>
        public double Sphericity
        {
            get
            {
                return objBaseIo.Sphericity;
            }
            // Like the other doubles, this is written without validation, so NaN or infinity would
            // also be forwarded.
            set
            {
                CheckReadOnly();
                objBaseIo.Sphericity = value;
            }
        }
        /// <summary>
        /// PrismEccentricity
        /// </summary>
        public double PrismEccentricity
        {
            get
            {
                return objBaseIo.PrismEccentricity;
            }
            set
            {
                CheckReadOnly();
                objBaseIo.PrismEccentricity = value;
            }
        }
    }
}
