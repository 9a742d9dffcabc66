/*
 * Exposes a GPS antenna record to import and export code through a thin typed wrapper. The
 * constructors accept any object but keep it only when it is a SurveyGPSAntennaDetails; otherwise
 * they throw with a localized message. Every later member can therefore use the stored reference
 * directly. Each getter returns the wrapped value as is. Each setter, and SetNull, first runs the
 * base class's read-only check and then writes through with no conversion or range check, so
 * latitude, longitude and the heights reach the wrapped object exactly as given.
 */
using System;
using Autodesk.Gis.Map.Survey.Resources;

namespace Autodesk.Gis.Map.Survey.ImportExport
{
    /// <summary>
    /// SurveyGPSAntennaDetailsIo
    /// </summary>
    public sealed class SurveyGPSAntennaDetailsIo : SurveyIoObject
    {
        /// <summary>
        /// Holds the wrapped antenna; after construction it is never null.
        /// </summary>
        private SurveyGPSAntennaDetails objBaseIo = null;
        /// <summary>
        /// SurveyGPSAntennaDetailsIo constructor
        /// </summary>
        public SurveyGPSAntennaDetailsIo(object baseObject) : base(SurveyObjectType.GPSAntenna)
        {
            objBaseIo = baseObject as SurveyGPSAntennaDetails;
            if (objBaseIo == null)
            {
                throw new System.Exception(LocalizedStrings.GetString("dlInvalidBaseObject"));
            }
        }
        /// <summary>
        /// SurveyGPSAntennaDetailsIo
        /// </summary>
        public SurveyGPSAntennaDetailsIo(object baseObject, bool readOnly) : base(SurveyObjectType.GPSAntenna, readOnly)
        {
            // By this point the base constructor has already run with the read-only flag; a failed
            // cast still aborts construction with the exception below.
            objBaseIo = baseObject as SurveyGPSAntennaDetails;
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
            // Forwards unchanged to the wrapped record; this wrapper stores nothing of its own
            // that would need flushing.
            objBaseIo.Save();
        }
        /// <summary>
        /// IsNull
        /// </summary>
        public override bool IsNull(string propertyName)
        {
            // Answers from the wrapped object without a read-only check, so null tests also work
            // on read-only wrappers.
            return objBaseIo.IsNull(propertyName);
        }
        /// <summary>
        /// SetNull
        /// </summary>
        public override void SetNull(string propertyName)
        {
            // Runs before the write so that, if the check throws, the property keeps its current
            // value.
            CheckReadOnly();
            objBaseIo.SetNull(propertyName);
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
        /// OrthometricHeight
        /// </summary>
        public double OrthometricHeight
        {
            get
            {
                return objBaseIo.OrthometricHeight;
            }
            // No range or unit check happens here; the value reaches the wrapped object as given.
            set
            {
                CheckReadOnly();
                objBaseIo.OrthometricHeight = value;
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
            set
            {
                CheckReadOnly();
                objBaseIo.OriginalId = value;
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
        /// Longitude
        /// </summary>
        public double Longitude
        {
            get
            {
                return objBaseIo.Longitude;
            }
            // Like every setter here, this writes to the wrapped object immediately; nothing is
            // buffered until Save.
            set
            {
                CheckReadOnly();
                objBaseIo.Longitude = value;
            }
        }
        /// <summary>
        /// Latitude
        /// </summary>
        public double Latitude
        {
            get
            {
                return objBaseIo.Latitude;
            }
            set
            {
                CheckReadOnly();
                objBaseIo.Latitude = value;
            }
        }
        /// <summary>
        /// EllipsiodalHeight
        /// </summary>
        public double EllipsiodalHeight
        {
            get
            {
                return objBaseIo.EllipsiodalHeight;
            }
            set
            {
                CheckReadOnly();
                objBaseIo.EllipsiodalHeight = value;
            }
        }
        /// <summary>
        /// Altitude
        /// </summary>
        public double Altitude
        {
            get
            {
                return objBaseIo.Altitude;
            }
            set
            {
                CheckReadOnly();
                objBaseIo.Altitude = value;
            }
        }
    }
}
