using System;
using System.Text;
using System.Runtime.InteropServices;
using Autodesk.Gis.Map.Survey.Resources;
using DG=Autodesk.Gis.Map.Survey;

namespace Autodesk.Gis.Map.Survey.ImportExport
{    
    /// <summary>
    /// Wraps one survey record for import and export code. Every setter and SetNull call
    /// CheckReadOnly first, so a wrapper built read-only refuses writes before the record is
    /// touched.
    /// </summary>
    [StructLayout(LayoutKind.Auto, CharSet = CharSet.Auto)]
    public sealed class SurveyIo : SurveyIoObject
    {
        /// <summary>
        /// Set once in a constructor and never null afterwards, so no member below checks it again.
        /// </summary>
        DG.Survey objBaseIo;

        #region Constructors

        /// <summary>
        /// Accepts any object so callers can pass the record untyped. Anything that is not a
        /// survey, including null, fails the cast and the constructor throws instead of leaving a
        /// wrapper with no record.
        /// </summary>
        public SurveyIo(object a)
            : base(SurveyObjectType.Survey)
        {
            objBaseIo = a as DG.Survey;
            if (objBaseIo == null)
            {
                throw new System.Exception(LocalizedStrings.GetString("dlInvalidBaseObject"));
            }
        }

        /// <summary>
        /// Same check as the one-argument constructor. The flag goes unchanged to the base class
        /// with the object type, and the base class decides what it means.
        /// </summary>
        public SurveyIo(object a, bool b)
            : base(SurveyObjectType.Survey, b)
        {
            objBaseIo = a as DG.Survey;
            if (objBaseIo == null)
            {
                throw new System.Exception(LocalizedStrings.GetString("dlInvalidBaseObject"));
            }
        }
        #endregion

        #region Base object

        /// <summary>
        /// Hands the base class the underlying record as an untyped object, so shared import and
        /// export code can reach it without knowing the concrete type.
        /// </summary>
        protected override object SurveyObject
        {
            get { return (object)this.objBaseIo; }
        }
        /// <summary>
        /// Saving is passed straight to the record. Nothing here checks read-only state, so any
        /// guard on saving has to come from the caller or the base class.
        /// </summary>
        protected override void Save()
        {
            this.objBaseIo.Save();
        }
        #endregion

        #region functions

        /// <summary>
        /// Reading the null state is allowed even on a read-only wrapper, because only writes are
        /// refused.
        /// </summary>
        public override bool IsNull(string name)
        {
            return this.objBaseIo.IsNull(name);
        }

        /// <summary>
        /// The read-only check has to run before the record is cleared. If the two were swapped, a
        /// read-only wrapper would clear the field and only then throw.
        /// </summary>
        public override void SetNull(string name)
        {
            CheckReadOnly();
            this.objBaseIo.SetNull(name);
        }


        #endregion

        #region Properties
        /// <summary>
        /// Gets or Sets the Vertical Accuracy of the Survey.
        /// </summary>
        public string VerticalAccuracy
        {
            // Getters call the record directly with no read-only check, so exporting from a
            // read-only wrapper still works.
            get { return objBaseIo.VerticalAccuracy; }
            set
            {
                // Runs before the assignment in every setter, so a refused write leaves the record
                // unchanged. New properties should follow the same order.
                CheckReadOnly();
                objBaseIo.VerticalAccuracy = value;
            }
        }

        /// <summary>
        /// Gets or Sets the Type of the Survey.
        /// </summary>
        public string Type
        {
            get { return objBaseIo.Type; }
            set
            {
                CheckReadOnly();
                objBaseIo.Type = value;
            }
        }

        /// <summary>
        /// Gets or Sets the Temperature of the Survey.
        /// </summary>
        public Double Temperature
        {
            get { return objBaseIo.Temperature; }
            set
            {
                CheckReadOnly();
                objBaseIo.Temperature = value;
            }
        }

        /// <summary>
        /// Gets or Sets the SuveyorFirm of the Survey.
        /// </summary>
        public string SuveyorFirm
        {
            get { return objBaseIo.SuveyorFirm; }
            set
            {
                CheckReadOnly();
                objBaseIo.SuveyorFirm = value;
            }
        }

        /// <summary>
        /// Gets or Sets the SurveyorRegistration of the Survey.
        /// </summary>
        public string SurveyorRegistration
        {
            get { return objBaseIo.SurveyorRegistration; }
            set
            {
                CheckReadOnly();
                objBaseIo.SurveyorRegistration = value;
            }
        }

        /// <summary>
        /// Gets or Sets the SurveyorReference of the Survey.
        /// </summary>
        public string SurveyorReference
        {
            get { return objBaseIo.SurveyorReference; }
            set
            {
                CheckReadOnly();
                objBaseIo.SurveyorReference = value;
            }
        }

        /// <summary>
        /// Gets or Sets the Surveyor of the Survey.
        /// </summary>
        public string Surveyor
        {
            get { return objBaseIo.Surveyor; }
            set
            {
                CheckReadOnly();
                objBaseIo.Surveyor = value;
            }
        }

        /// <summary>
        /// Gets or Sets the SurveyStatus of the Survey.
        /// </summary>
        public string SurveyStatus
        {
            get { return objBaseIo.SurveyStatus; }
            set
            {
                CheckReadOnly();
                objBaseIo.SurveyStatus = value;
            }
        }

        /// <summary>
        /// Gets or Sets the SurveyPurpose of the Survey.
        /// </summary>
        public string SurveyPurpose
        {
            get { return objBaseIo.SurveyPurpose; }
            set
            {
                CheckReadOnly();
                objBaseIo.SurveyPurpose = value;
            }
        }

        /// <summary>
        /// Gets or Sets the SurveyFormat of the Survey.
        /// </summary>
        public string SurveyFormat
        {
            get { return objBaseIo.SurveyFormat; }
            set
            {
                CheckReadOnly();
                objBaseIo.SurveyFormat = value;
            }
        }

        /// <summary>
        /// Gets or Sets the SubmissionDate of the Survey.
        /// </summary>
        public DateTime SubmissionDate
        {
            get { return objBaseIo.SubmissionDate; }
            set
            {
                CheckReadOnly();
                objBaseIo.SubmissionDate = value;
            }
        }

        /// <summary>
        /// Gets or Sets the State of the Survey.
        /// </summary>
        public string State
        {
            get { return objBaseIo.State; }
            set
            {
                CheckReadOnly();
                objBaseIo.State = value;
            }
        }

        /// <summary>
        /// Gets or Sets the StartTime of the Survey.
        /// </summary>
        public DateTime StartTime
        {
            get { return objBaseIo.StartTime; }
            set
            {
                CheckReadOnly();
                objBaseIo.StartTime = value;
            }
        }

        /// <summary>
        /// Gets or Sets the SeaLevelCorrectionFactor of the Survey.
        /// </summary>
        public double SeaLevelCorrectionFactor
        {
            get { return objBaseIo.SeaLevelCorrectionFactor; }
            set
            {
                CheckReadOnly();
                objBaseIo.SeaLevelCorrectionFactor = value;
            }
        }

        /// <summary>
        /// Gets or Sets the ScaleFactor of the Survey.
        /// </summary>
        public double ScaleFactor
        {
            get { return objBaseIo.ScaleFactor; }
            set
            {
                CheckReadOnly();
                objBaseIo.ScaleFactor = value;
            }
        }

        /// <summary>
        /// Gets or Sets the Purpose of the Survey.
        /// </summary>
        public string Purpose
        {
            get { return objBaseIo.Purpose; }
            set
            {
                CheckReadOnly();
                objBaseIo.Purpose = value;
            }
        }

        /// <summary>
        /// Gets or Sets the Pressure of the Survey.
        /// </summary>
        public Double Pressure
        {
            get { return objBaseIo.Pressure; }
            set
            {
                CheckReadOnly();
                objBaseIo.Pressure = value;
            }
        }

        /// <summary>
        /// Gets or Sets the Name of the Survey.
        /// </summary>
        public string Name
        {
            get { return objBaseIo.Name; }
            set
            {
                CheckReadOnly();
                objBaseIo.Name = value;
            }
        }

        /// <summary>
        /// Gets or Sets the Jurisdiction of the Survey.
        /// </summary>
        public string Jurisdiction
        {
            get { return objBaseIo.Jurisdiction; }
            set
            {
                CheckReadOnly();
                objBaseIo.Jurisdiction = value;
            }
        }

        /// <summary>
        /// Gets or Sets the HorizontalAccuracy of the Survey.
        /// </summary>
        public string HorizontalAccuracy
        {
            get { return objBaseIo.HorizontalAccuracy; }
            set
            {
                CheckReadOnly();
                objBaseIo.HorizontalAccuracy = value;
            }
        }

        /// <summary>
        /// Gets or Sets the HeadOfPower of the Survey.
        /// </summary>
        public string HeadOfPower
        {
            get { return objBaseIo.HeadOfPower; }
            set
            {
                CheckReadOnly();
                objBaseIo.HeadOfPower = value;
            }
        }

        /// <summary>
        /// Gets or Sets the EndTime of the Survey.
        /// </summary>
        public DateTime EndTime
        {
            get { return objBaseIo.EndTime; }
            set
            {
                CheckReadOnly();
                objBaseIo.EndTime = value;
            }
        }

        /// <summary>
        /// Gets or Sets the DocumentStatus of the Survey.
        /// </summary>
        public string DocumentStatus
        {
            get { return objBaseIo.DocumentStatus; }
            set
            {
                CheckReadOnly();
                objBaseIo.DocumentStatus = value;
            }
        }

        /// <summary>
        /// Gets or Sets the Description of the Survey.
        /// </summary>
        public string Description
        {
            get { return objBaseIo.Description; }
            set
            {
                CheckReadOnly();
                objBaseIo.Description = value;
            }
        }

        /// <summary>
        /// Gets or Sets the Date of the Survey.
        /// </summary>
        public DateTime DateTime
        {
            // This property is named after the System.DateTime type it returns. Inside this class,
            // the plain name DateTime now refers to the property first, so code added here that
            // needs the type may have to write System.DateTime.
            get { return objBaseIo.DateTime; }
            set
            {
                CheckReadOnly();
                objBaseIo.DateTime = value;
            }
        }

        /// <summary>
        /// Gets or Sets the County of the Survey.
        /// </summary>
        public string County
        {
            get { return objBaseIo.County; }
            set
            {
                CheckReadOnly();
                objBaseIo.County = value;
            }
        }

        /// <summary>
        /// Gets or Sets the CommunityTitleSchemeNo of the Survey.
        /// </summary>
        public int CommunityTitleSchemeNo
        {
            get { return objBaseIo.CommunityTitleSchemeNo; }
            set
            {
                CheckReadOnly();
                objBaseIo.CommunityTitleSchemeNo = value;
            }
        }

        /// <summary>
        /// Gets or Sets the CommunityTitleSchemeName of the Survey.
        /// </summary>
        public string CommunityTitleSchemeName
        {
            get { return objBaseIo.CommunityTitleSchemeName; }
            set
            {
                CheckReadOnly();
                objBaseIo.CommunityTitleSchemeName = value;
            }
        }

        /// <summary>
        /// Gets or Sets the CombinedFactor of the Survey.
        /// </summary>
        public Double CombinedFactor
        {
            get { return objBaseIo.CombinedFactor; }
            set
            {
                CheckReadOnly();
                objBaseIo.CombinedFactor = value;
            }
        }

        /// <summary>
        /// Gets or Sets the Class of the Survey.
        /// </summary>
        public string Class
        {
            get { return objBaseIo.Class; }
            set
            {
                CheckReadOnly();
                objBaseIo.Class = value;
            }
        }

        /// <summary>
        /// Gets or Sets the ApplySeaLevelCorrection of the Survey.
        /// </summary>
        public bool ApplySeaLevelCorrection
        {
            get { return objBaseIo.ApplySeaLevelCorrection; }
            set
            {
                CheckReadOnly();
                objBaseIo.ApplySeaLevelCorrection = value;
            }
        }

        /// <summary>
        /// Gets or Sets the ApplyAtmosphericCorrection of the Survey.
        /// </summary>
        public bool ApplyAtmosphericCorrection
        {
            get { return objBaseIo.ApplyAtmosphericCorrection; }
            set
            {
                CheckReadOnly();
                objBaseIo.ApplyAtmosphericCorrection = value;
            }
        }
        #endregion
    }
}
