/*
 * Gives import and export code typed access to a GPS receiver record held as an untyped object. A
 * constructor casts the object to SurveyGPSReceiverDetails and throws a localized exception when
 * that fails, so the stored reference is always usable afterwards. The four string properties,
 * IsNull, SetNull and Save each forward to that record. Writes first pass through the base class's
 * read-only check; reads do not.
 */
using System;
using Autodesk.Gis.Map.Survey.Resources;

namespace Autodesk.Gis.Map.Survey.ImportExport
{
    /// <summary>
    /// SurveyGPSReceiverDetailsIo
    /// </summary>
    public sealed class SurveyGPSReceiverDetailsIo : SurveyIoObject
    {
        /// <summary>
        /// Non-null after construction, and the only state this wrapper keeps.
        /// </summary>
        private SurveyGPSReceiverDetails objBaseIo = null;
        /// <summary>
        /// SurveyGPSReceiverDetailsIo constructor
        /// </summary>
        public SurveyGPSReceiverDetailsIo(object baseObject) : base(SurveyObjectType.GPSReceiver)
        {
            // A null argument and a wrong type are not told apart: the as cast gives null for
            // both, and the same message is thrown.
            objBaseIo = baseObject as SurveyGPSReceiverDetails;
            if (objBaseIo == null)
            {
                throw new System.Exception(LocalizedStrings.GetString("dlInvalidBaseObject"));
            }
        }
        /// <summary>
        /// SurveyGPSReceiverDetailsIo
        /// </summary>
        public SurveyGPSReceiverDetailsIo(object baseObject, bool readOnly) : base(SurveyObjectType.GPSReceiver, readOnly)
        {
            objBaseIo = baseObject as SurveyGPSReceiverDetails;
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
            objBaseIo.Save();
        }
        /// <summary>
        /// IsNull
        /// </summary>
        public override bool IsNull(string propertyName)
        {
            return objBaseIo.IsNull(propertyName);
        }
        /// <summary>
        /// SetNull
        /// </summary>
        public override void SetNull(string propertyName)
        {
            // Runs before the forward call, so an exception from the check stops the property from
            // being cleared.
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
            // Strings are stored as given, including null or empty; nothing here trims or
            // validates them.
            set
            {
                CheckReadOnly();
                objBaseIo.SerialNumber = value;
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
    }
}
